''' <summary>
''' Reads live comments from the Niconico Jikkyo comment server on a background thread.
''' Get_NicoJ_entry captures the calling thread's SynchronizationContext, and NicoJ_read posts every
''' comment batch and its closing log line back through it, so NicoComment_Callback and log1write
''' never run on the reader thread. The reader also writes the shared ns(nsid) slot: it stores the
''' open stream there and clears on1 when reading stops.
''' </summary>
Module モジュール_ニコニコ実況
    ''' <summary>
    ''' jk_channelのコメント取得を別スレッドで始める。届いたコメントとログは呼び出したスレッド（フォーム）で
    ''' NicoComment_Callback(num, ...)とlog1writeに渡し、接続が終わったらns(nsid).on1を0にする
    ''' </summary>
    Sub Get_NicoJ_entry(ByVal title As String, ByVal jk_channel As String, ByVal startt As Integer, ByVal endt As Integer, ByVal option1 As String, ByVal option2 As String, ByVal nsid As Integer, ByVal num As Integer)
        ' This must be called on a thread that has a context, such as the form's UI thread,
        ' because the reader posts everything through it.
        Dim ctx As System.Threading.SynchronizationContext = System.Threading.SynchronizationContext.Current
        Dim t As New System.Threading.Thread(Sub() NicoJ_read(jk_channel, nsid, num, ctx))
        t.IsBackground = True
        t.Start()
        log1write("num=" & num & " " & title & "のコメント取得を開始しました")
    End Sub

    ''' <summary>
    ''' getflvでコメントサーバーを調べ、接続してNULで区切られたパケットを読み続ける
    ''' </summary>
    Private Sub NicoJ_read(ByVal jk_channel As String, ByVal nsid As Integer, ByVal num As Integer, ByVal ctx As System.Threading.SynchronizationContext)
        Try
            ' Wrapping the reply in & bounds every key, the first and last included, so
            ' "thread_id=1&ms=h" becomes "&thread_id=1&ms=h&".
            Dim flv As String = "&" & Check_Exist_URL(nicojk_url & "/api/v2/getflv?v=" & jk_channel, "UTF-8") & "&"
            Dim thread_id As String = Instr_pickup(flv, "&thread_id=", "&", 0)
            Dim ms As String = Instr_pickup(flv, "&ms=", "&", 0)
            ' A failed lookup returns "[ERROR] code", which has neither key, so that text becomes
            ' the exception message.
            If thread_id.Length = 0 Or ms.Length = 0 Then
                Throw New Exception(flv.Trim("&"))
            End If
            Dim tc As New System.Net.Sockets.TcpClient(ms, Val(Instr_pickup(flv, "&ms_port=", "&", 0)))
            Dim stream As System.Net.Sockets.NetworkStream = tc.GetStream()
            ns(nsid).ns = stream
            Dim req() As Byte = System.Text.Encoding.UTF8.GetBytes("<thread res_from=""" & past_comment & """ version=""20061206"" thread=""" & thread_id & """ />" & Chr(0))
            stream.Write(req, 0, req.Length)

            Dim buf(65535) As Byte
            Dim packet As New System.IO.MemoryStream
            ' Read returns 0 once the server closes the connection, which ends the loop.
            Dim n As Integer = stream.Read(buf, 0, buf.Length)
            While n > 0
                Dim text As String = ""
                ' A packet may span reads; its bytes stay in packet until a NUL arrives, and only
                ' then is it decoded as UTF-8.
                For i As Integer = 0 To n - 1
                    If buf(i) = 0 Then                                      'NULまでが1パケット
                        text = text & System.Text.Encoding.UTF8.GetString(packet.ToArray()) & vbCrLf
                        packet.SetLength(0)
                    Else
                        packet.WriteByte(buf(i))
                    End If
                Next
                If text.Length > 0 Then
                    ' Each packet becomes one CRLF-ended line, matching the Split in
                    ' NicoComment_Callback.
                    ctx.Post(Sub(o) NicoComment_Callback(num, text), Nothing)
                End If
                n = stream.Read(buf, 0, buf.Length)
            End While
            ctx.Post(Sub(o) log1write("num=" & num & " " & jk_channel & "のコメントサーバーとの接続が終了しました"), Nothing)
        Catch ex As Exception
            ctx.Post(Sub(o) log1write("num=" & num & " " & jk_channel & "のコメント取得が終了しました。" & ex.Message), Nothing)
        End Try
        ' This runs after both a normal end and an exception.
        ns(nsid).on1 = 0
    End Sub
End Module
