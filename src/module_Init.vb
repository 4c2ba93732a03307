''' <summary>
''' Loads start-up settings into the shared variables of 共通変数. multi_init calls F_set_ppath4program
''' and then set_parameter. set_parameter hands NicojHLS.ini to read_ini, which parses key=value
''' lines, and then applies defaults for edcb_flag13_ng and forces past_comment to be non-positive.
''' ch_sid_load separately builds ch_list from ch_sid.txt; this is the table TSID2jk searches to
''' turn a service number into a jk channel name.
''' </summary>
Module 初期設定
    ''' <summary>
    ''' 起動時の初期化 / プログラムのフォルダにあるNicojHLS.iniを読み込む
    ''' </summary>
    Sub multi_init()
        F_set_ppath4program()
        ' Runs after F_set_ppath4program; values read here replace the field defaults declared in
        ' 共通変数, such as nicojk_url.
        set_parameter()
    End Sub

    ''' <summary>
    ''' プログラムのフォルダにあるch_sid.txt（1行1サービス：jkid,nid,sid,地域,事業者名）からch_listを作る
    ''' </summary>
    Sub ch_sid_load()
        Dim i As Integer = 0
        Dim line1() As String
        Dim ch_line() As String = file2line("ch_sid.txt", "UTF-8")
        If ch_line Is Nothing Then
            log1write("【警告】ch_sid.txtが見つかりません")
            Exit Sub
        End If
        ' Sized first for every line, then trimmed to the i rows that had exactly five fields.
        ' Three lines with one malformed give 2 entries. With no valid line, ReDim Preserve to -1
        ' leaves an empty array.
        ReDim ch_list(ch_line.Length - 1)
        For Each s As String In ch_line
            line1 = s.Split(",")
            If line1.Length = 5 Then
                ' Val reads only a leading number, so a non-numeric field becomes 0 instead of
                ' raising an error.
                ch_list(i).jkid = Val(line1(0))
                ch_list(i).nid = Val(line1(1))
                ch_list(i).sid = Val(line1(2))
                ch_list(i).chiiki = Trim(line1(3))
                ch_list(i).jigyousha = Trim(line1(4))
                i += 1
            End If
        Next
        ReDim Preserve ch_list(i - 1)
    End Sub

    Sub set_parameter()
        Dim s As String = ""
        Dim retu As Integer = 0
        ' A file_exist result of zero or less counts as missing. Form1.Close does not leave this
        ' method, so the default handling below still runs.
        If file_exist("NicojHLS.ini") <= 0 Then         'iniファイルが見つからない場合エラー
            MsgBox("NicojHLS.iniが見つかりません。")
            Form1.Close()
        Else
            retu = read_ini()
        End If
        If s.Length > 0 Then
            MsgBox(s + "NicojHLS.iniを確認してください。")
            Form1.Close()
        End If
        ' Both Nothing and an empty array get the one-element list {5}, so the list always has at
        ' least one entry once this method returns.
        If edcb_flag13_ng Is Nothing Then
            ReDim Preserve edcb_flag13_ng(0)
            edcb_flag13_ng(0) = 5   '番組表に無い番組はLoad Errorを返さないので、番組表に無くEPGtimerの認識が4（勝手に並び変える）だった場合のみ、LoadErrorを発生するよう設定
        ElseIf edcb_flag13_ng.Length = 0 Then
            ReDim Preserve edcb_flag13_ng(0)
            edcb_flag13_ng(0) = 5
        End If
        ' read_ini stores the negated ini value, and this flips any positive result back. An ini
        ' value of 10 becomes -10; a value of -10 is read as 10 and flipped here to -10.
        If past_comment > 0 Then
            past_comment = 0 - past_comment
        End If
    End Sub

    Function read_ini() As Integer  'ファイルから各種設定項目を読み込む / 取得出来た設定項目数を返す
        Dim i As Integer = 0
        Dim s As String = ""
        Dim j As Integer
        Dim k As Integer
        Dim env As String()
        env = file2line("NicojHLS.ini", "shift_jis")           'テキストファイルの文字列を配列に格納 / 0バイトファイルだった場合はNothingが返される
        If env Is Nothing Then
        ElseIf env.Length > 0 Then
            For j = 0 To env.Length - 1                            'j番目の配列を分割していく
                env(j) = trim8(env(j))
                If env(j).IndexOf(";") >= 0 Then                         ';をコメントとみなす
                    env(j) = env(j).Substring(0, env(j).IndexOf(";"))
                End If
                If env(j).IndexOf("#") >= 0 Then                         '#をコメントとみなす
                    env(j) = env(j).Substring(0, env(j).IndexOf("#"))
                End If
                ' Only sp1(0) and sp1(1) are used, so a value that contains = is cut at that
                ' point; lines without = are skipped.
                Dim sp1 As String() = env(j).Split("=")           '次の配列に=で分割
                If sp1 Is Nothing Then                             '0バイトファイルだった場合の例外処理
                ElseIf sp1.Length > 1 Then                         '=があった場合
                    For k = 0 To sp1.Length - 1                    '前後の余計な文字列を消去しておく
                        sp1(k) = trim8(sp1(k))
                    Next
                    ' Keys match exactly and case-sensitively; edcb_flag13_ng also accepts the
                    ' spelling EDCB_flag13_NG. Unknown keys are ignored and not counted.
                    Select Case sp1(0)
                        Case "nicojk_path" : jklpath = sp1(1) : i += 1
                        Case "reservetxt_path" : reservetxt_path = sp1(1) : i += 1
                        Case "first_comment_on" : first_comment_on = Val(sp1(1)) : i += 1
                        Case "testmode" : testmode = Val(sp1(1)) : i += 1
                        Case "jkl_fullwrite" : jkl_fullwrite = Val(sp1(1)) : i += 1
                        Case "margin_seconds" : margin_seconds = Val(sp1(1)) : i += 1
                        Case "margin_seconds_end" : margin_seconds_end = Val(sp1(1)) : i += 1
                        Case "edcb_flag13_ng", "EDCB_flag13_NG"
                            ' Brackets and parentheses are stripped, so {4,5} and (4,5) both give
                            ' the list 4,5. An empty value splits into one empty item and gives
                            ' the list {0}.
                            sp1(1) = sp1(1).Replace("{", "").Replace("}", "").Replace("(", "").Replace(")", "")
                            Dim sp2() As String
                            sp2 = sp1(1).Split(",")
                            If sp2 Is Nothing Then
                            ElseIf sp2.Length > 0 Then
                                ' The list is resized to exactly the count given, so a repeated
                                ' key replaces the earlier list completely.
                                ReDim Preserve edcb_flag13_ng(sp2.Length - 1)
                                For k = 0 To sp2.Length - 1
                                    edcb_flag13_ng(k) = Val(trim8(sp2(k)))
                                Next
                            End If
                            i += 1
                        Case "past_comment" : past_comment = -Val(sp1(1)) : i += 1
                        Case "icon_blink" : icon_blink = Val(sp1(1)) : i += 1
                        Case "nicojk_url" : nicojk_url = sp1(1) : i += 1
                    End Select
                End If
            Next
        End If
        ' Counts recognised keys, including repeats; set_parameter does not read it further.
        Return i       'iを返す

    End Function

End Module
