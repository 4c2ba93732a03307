' Provides general helpers for the other modules. It turns a service number into a jk channel name
' by searching ch_list, so ch_sid_load must have filled ch_list before Array.IndexOf is called. It
' also cleans and extracts parts of strings, converts between DateTime and Unix seconds, and
' fetches a URL, returning the page text or an [ERROR] marker with the status code. No state is
' kept apart from reading ch_list.
Imports System.IO
Imports System.Text
Imports System.Net
Module ライブラリ
    Function TSID2jk(ByVal TSID As Object, ByVal jigyousha As String) As String
        Dim jkid As Integer
        Dim s = ""
        ' Each of these numbers is used only with its matching service name. Otherwise TSID
        ' becomes 999999999, which finds a row only if ch_sid.txt lists that sid.
        Select Case TSID
            Case 291                                                  '事業者違いで同じTSIDになるものに対応 + 関東雑含め
                If jigyousha <> "ＮＨＫ総合１・東京" Then TSID = 999999999
            Case 292 '事業者違いで同じTSIDになるものに対応
                If jigyousha <> "ＮＨＫＥテレ東京" Then TSID = 999999999
            Case 294
                If jigyousha <> "日テレ１" Then TSID = 999999999
            Case 295
                If jigyousha <> "テレビ朝日" Then TSID = 999999999
            Case 296
                If jigyousha <> "ＴＢＳ１" Then TSID = 999999999
            Case 297
                If jigyousha <> "テレビ東京１" Then TSID = 999999999
            Case 298
                If jigyousha <> "フジテレビ" Then TSID = 999999999
        End Select
        Dim i As Integer = Val(TSID)
        ' sidstructure.Equals matches i against each row's sid. If the row with sid 291 has jkid
        ' 1, then TSID 291 with service name ＮＨＫ総合１・東京 gives jk1.
        Dim j As Integer = Array.IndexOf(ch_list, i)
        If j >= 0 Then
            jkid = ch_list(j).jkid
        Else
            jkid = -1
        End If
        ' A row with jkid 0 and a missing row (-1) both give an empty string.
        If jkid > 0 Then
            s = "jk" & jkid
        End If
        Return s
    End Function
    Sub resuArrayRemove(ByRef TargetArray() As nicocommentstructure, ByVal deleteIndex As Integer) '任意のインデックスのエレメントを削除
        ' Moves the elements after deleteIndex one place left, then drops the last slot. For
        ' length 5 and index 1, three elements move from index 2 to index 1 and the array shrinks
        ' to 4. A one-element array ends empty.
        Array.Copy(TargetArray, deleteIndex + 1, TargetArray, deleteIndex, TargetArray.Length - deleteIndex - 1) '実際には中のデータを移動している
        ReDim Preserve TargetArray(TargetArray.Length - 2)
    End Sub
    Function h16_10(ByVal s As String) As Integer
        Dim s1 As Integer = 0
        s = trim8(s)
        ' Convert.ToInt32 with base 16 accepts the 0x prefix, so 0x1F gives 31, and text that is
        ' not valid hex such as 0xZZ gives -1. Any other text goes to Val: 12 gives 12, and
        ' non-numeric text gives 0.
        If s.IndexOf("0x") = 0 Then
            Try
                If s.Length > 0 Then
                    s1 = Convert.ToInt32(s, 16)
                Else
                    s1 = -1
                End If
            Catch ex As Exception
                s1 = -1
            End Try
        Else
            s1 = Val(trim8(s))
        End If
        Return s1
    End Function
    Function time2unix(ByVal t As DateTime) As Integer
        ' Seconds between 1970-01-01 00:00 and t, with no time zone shift: #1/2/1970# gives 86400,
        ' and unix2time(86400) turns it back.
        Return DateDiff("s", #1/1/1970#, t)                       'unixタイムに変換
    End Function
    Function unix2time(ByVal u As Integer) As DateTime
        Dim tu As DateTime = New DateTime(1970, 1, 1, 0, 0, 0, 0) 'unix-time基準時刻を代入
        Return tu.AddSeconds(u)                                   'unix-time基準にu秒を加算
    End Function
    
    ''' <summary>
    ''' startpos is 0-based, and endpos limits where endstr may begin. For a&lt;b&gt;c&lt;/b&gt;
    ''' with &lt;b&gt; and &lt;/b&gt; from 0, the tag starts at 1 and &lt;/b&gt; at 5, so c is
    ''' returned.
    ''' </summary>
    Function Instr_pickup(ByRef strdat As String, ByVal findstr As String, ByVal endstr As String, ByVal startpos As Integer, Optional ByVal endpos As Integer = Integer.MaxValue)
        '文字列strdatの中からstartposの位置からfindstrの文字列を見つけ、見つかったら、そこからendstrの文字列までを抽出します。
        Dim position, position2 As Integer
        Dim s As String = ""
        ' Any exception, such as a startpos past the end of strdat, leaves the result empty.
        Try
            position = strdat.IndexOf(findstr, startpos)
            position2 = strdat.IndexOf(endstr, position + findstr.Length)
            If position >= 0 And position2 > position And position2 <= endpos Then 'position2はendposよりも前又は等しい事
                s = strdat.Substring(position + findstr.Length, position2 - position - findstr.Length)
            End If
        Catch ex As Exception
        End Try
        Return s 'sを返す
    End Function
    Function Instr_pickup_old(ByVal strdat As String, ByVal findstr As String, ByVal endstr As String, ByVal startpos As Integer)
        '文字列strdatの中からstartposの位置からfindstrの文字列を見つけ、見つかったら、そこからendstrの文字列までを抽出します。
        Dim x As Integer
        Dim p As Integer
        Dim s As String = ""
        x = Len(strdat)                                        'strdatの文字数をカウント
        ' startpos is 1-based here, through Mid, and 0 or less searches the whole string. For
        ' a<b>c</b> with <b> and </b>, the text after <b> is c</b>, and c is returned.
        If startpos > 0 Then                                   'startpos>0だったら開始位置を返還
            strdat = Mid(strdat, startpos, x - startpos + 1)   '開始位置が変わった文字列を作成
        End If
        x = Len(strdat)                                        '新しいstrdatの文字数をカウント
        p = InStr(strdat, findstr, CompareMethod.Binary)       '引数 findstr の文字列を探す
        If p > 0 Then
            ' The length given can run past the end of the string; Mid stops at the end, so the
            ' whole remainder is kept.
            strdat = Mid(strdat, p + Len(findstr), x - p + Len(findstr))
            p = InStr(strdat, endstr, CompareMethod.Binary)
            If p > 0 Then
                s = Mid(strdat, 1, p - 1)
            End If
        End If
        Instr_pickup_old = s
    End Function
    Function Check_Exist_URL(ByVal url As String, Optional ByVal html_check_textcode As String = "") As String
        Dim result = ""
        Dim req As HttpWebRequest = CType(HttpWebRequest.Create(url), HttpWebRequest) 'HttpWebRequestの作成
        ' Timeout is in milliseconds, so 12 seconds.
        req.Timeout = 12000
        req.KeepAlive = False                                  'おまじない
        Dim results As String = ""                             'webの内容を代入する配列
        Dim ResStatusCodeNumber As Integer                     'HTTPステータスコード（番号で）を代入する配列
        Dim ResResponseUri As String                           '得られたデータが来ているUrlを取得
        Dim ResStatusDescription As String                     'HTTPステータスコード（詳細英語で）を代入する配列
        Dim resStream As Stream                                'レスポンス・ストリームを作成
        Dim enc2 As Encoding                                   '文字コードを設定する配列を作成
        Dim res As HttpWebResponse = Nothing                   'HttpWebResponseの作成
        Try
            res = CType(req.GetResponse(), HttpWebResponse)    'サーバーからの応答を受ける
            ' The body is decoded with the given encoding name, or with shift_jis when none is
            ' given. Only WebException is caught, so an unknown encoding name reaches the caller.
            If html_check_textcode.Length > 0 Then
                enc2 = Encoding.GetEncoding(html_check_textcode) '文字コードを指定する
            Else
                enc2 = Encoding.GetEncoding("shift_jis")       '文字コードを指定する
            End If
            resStream = res.GetResponseStream()                'レスポンス・ストリームの取得

            Dim st As StreamReader = New StreamReader(resStream, enc2) 'レスポンス・ストリームを取得するStreamReaderを作成
            results = st.ReadToEnd()                           '取得した内容をresults配列に代入する
            st.Close()
            ResResponseUri = res.ResponseUri.ToString          '得られたデータが来ているUrlを取得する
            ResStatusCodeNumber = res.StatusCode               'HTTPステータスコードを取得する
            ResStatusDescription = res.StatusDescription       '「OK」等、HTTPステータスコードの説明を入れる
            res.Close()                                        'HttpWebResponseを閉じる
        Catch ex As WebException
            ' A protocol error carries the server's status, such as 404. Timeouts and connection
            ' failures have no response, so their code stays 0.
            If ex.Status = WebExceptionStatus.ProtocolError Then
                Dim end_res As HttpWebResponse = CType(ex.Response, HttpWebResponse) ' レスポンスオブジェクトを取得
                ResResponseUri = end_res.ResponseUri.ToString  '得られたデータが来たUrl
                ResStatusCodeNumber = end_res.StatusCode       'HTTPステータスコードを取得する
                ResStatusDescription = end_res.StatusDescription '「NOT FOUNT」等、HTTPステータスコードの説明を入れる
                end_res.Close()                                'エラーの応答も閉じる
            Else
                ResResponseUri = ""
                ResStatusCodeNumber = 0
                ResStatusDescription = ex.Message
            End If
        Finally
            If res IsNot Nothing Then res.Close()              '読み込みに失敗しても応答を閉じる
        End Try
        ' A 404 gives [ERROR] 404, a failed connection gives [ERROR] 0, and any status other than
        ' 200, even another 2xx, is reported as an error.
        If ResStatusCodeNumber = 200 Then                      '応答が正常なら、取得したHTMLを返す
            result = results
        Else
            result = "[ERROR] " + CType(ResStatusCodeNumber, String)
        End If
        Return result                                          '応答が正常なら、取得したHTMLを返す
    End Function

    Function trim8(ByVal s As String) As String
        s = Trim(s)
        ' Tabs, CRLF pairs and double quotes are removed anywhere in the text, not only at the
        ' ends: a tab-separated "a" and b becomes ab. The second Trim removes spaces left exposed
        ' by the removal.
        s = s.Replace(Chr(9), "").Replace(vbCrLf, "").Replace(Chr(34), "") 'タブ・改行・引用符削除
        s = Trim(s)
        Return s
    End Function

    Function filenamefix(ByVal s As String) As String
        ' Each character that Windows forbids in file names is replaced with a full-width or
        ' typographic form, so 12:00/ニュース becomes 12：00／ニュース.
        s = s.Replace("\", "￥")
        s = s.Replace("/", "／")
        s = s.Replace(":", "：")
        s = s.Replace("*", "＊")
        s = s.Replace("?", "？")
        s = s.Replace(Chr(34), ChrW(&H201D))
        s = s.Replace("<", "＜")
        s = s.Replace(">", "＞")
        s = s.Replace("|", "｜")
        Return s

    End Function

    Function keta2(ByVal s As Object) As String
        Dim s1 As String = ""
        Dim s2 As Integer
        ' Val reads the leading number and the assignment rounds it to Integer: 7 gives 07, 12
        ' gives 12, and 3.9 rounds to 4 and gives 04.
        s2 = Val(s.ToString)
        If s2 < 10 Then
            s1 = "0" + s2.ToString
        Else
            s1 = s2.ToString
        End If
        Return s1
    End Function

    Function countstr(ByVal html As String, ByVal s As String) As Integer
        Dim results As Integer = 0
        Dim index As Integer = 0
        index = html.IndexOf(s)
        While index >= 0
            results += 1
            ' The search restarts after each whole match, so overlapping matches are not counted:
            ' aa in aaaa counts 2.
            index = html.IndexOf(s, index + s.Length)
        End While
        Return results
    End Function
End Module
