''' <summary>
''' Fetches pages from a TvRemoteViewer server, sending the configured user name and password.
''' Failures come back as text in place of the page, so callers must tell them apart by content.
''' M_TVRV_URL is joined directly to the page name, so it must end where a file name can follow.
''' </summary>
Module モジュール_TVRV
    Public M_TVRV_URL As String = ""                             'TvRemoteViewerのアドレス TextBoxServerIPから作られる
    Public M_username As String = ""
    Public M_password As String = ""
    Public S_server_status_str As String = ""                    'WI_GET_TVRV_STATUSの結果

    ''' <summary>
    ''' サーバーの状態（_fileroot=など）を返す / 失敗した場合はエラーの文字列を返す
    ''' </summary>
    Function WI_GET_TVRV_STATUS() As String
        Return TVRV_get(M_TVRV_URL & "WI_GET_TVRV_STATUS.html")
    End Function

    ''' <summary>
    ''' 配信中のストリームを1行（CRLF）ずつ返す / 失敗した場合はエラーの文字列を返す
    ''' </summary>
    Function WI_GET_LIVE_STREAM() As String
        ' check_HLS_stream needs at least 11 comma fields per line, so returned error text matches
        ' no stream.
        Return TVRV_get(M_TVRV_URL & "WI_GET_LIVE_STREAM.html")
    End Function

    ''' <summary>
    ''' ID・PASSを付けてurlを取得する。Form1_Shownは接続失敗を日本語のエラー文で判定するので、
    ''' 接続できない場合とURIが無効な場合はその文言を前に付けて返す
    ''' </summary>
    Private Function TVRV_get(ByVal url As String) As String
        Try
            Dim wc As New System.Net.WebClient
            wc.Encoding = System.Text.Encoding.UTF8
            wc.Credentials = New System.Net.NetworkCredential(M_username, M_password)
            Return wc.DownloadString(url)
        Catch ex As System.Net.WebException When ex.Status = System.Net.WebExceptionStatus.ConnectFailure
            Return "リモート サーバーに接続できません。" & ex.Message
        Catch ex As UriFormatException
            Return "無効な URI: " & ex.Message
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function
End Module
