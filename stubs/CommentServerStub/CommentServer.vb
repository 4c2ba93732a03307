' Stand-in for the live comment service (ニコニコ実況), which can't be had here. It is not the real
' service: it answers the player-info API (BASE/api/v2/getflv?v=jkN) and runs a message server
' that keeps the comments typed on its standard input, one a line: "jkN [mail] text" (with three
' or more words the second is the mail). Each comment goes at once to the channel's clients.
'   mono CommentServerStub.exe [PORT=40080]      BASE is then http://127.0.0.1:PORT
Public Class CommentServer
    Private ReadOnly api As New HttpListener
    Private ReadOnly ms As New TcpListener(IPAddress.Loopback, 0)
    Private ReadOnly comments As New Dictionary(Of Integer, List(Of String))   'thread -> <chat> packets
    Private ReadOnly clients As New List(Of KeyValuePair(Of Integer, NetworkStream))
    Private ReadOnly started As DateTime = DateTime.UtcNow

    Public Sub New(ByVal port As Integer)
        api.Prefixes.Add("http://127.0.0.1:" & port & "/")
    End Sub

    Public Sub Start()
        ms.Start()
        api.Start()
        api.BeginGetContext(AddressOf Answer, Nothing)
        ms.BeginAcceptTcpClient(AddressOf Accept, Nothing)
    End Sub

    Public Sub [Stop]()
        api.Close()
        ms.Stop()
    End Sub

    ''' <summary>"jkN [mail] text": stamps the comment with the time and the channel's next number.</summary>
    Public Sub Post(ByVal line As String)
        Dim w() As String = line.Trim().Split(New Char() {" "c}, 3, StringSplitOptions.RemoveEmptyEntries)
        If w.Length < 2 OrElse Not w(0).StartsWith("jk") OrElse Val(w(0).Substring(2)) <= 0 Then
            Console.WriteLine("jkN [mail] text")
            Return
        End If
        Dim thread As Integer = Val(w(0).Substring(2))
        Dim mail As String = If(w.Length = 3, w(1), "")
        Dim text As String = w(w.Length - 1)
        SyncLock comments
            If Not comments.ContainsKey(thread) Then comments(thread) = New List(Of String)
            ' Every comment carries the fixed user_id "stub" and premium "0", where the live
            ' service gives each poster's own user id and premium status.
            Dim chat As String = "<chat thread=""" & thread & """ no=""" & (comments(thread).Count + 1) &
                """ vpos=""" & CLng((DateTime.UtcNow - started).TotalSeconds * 100) &
                """ date=""" & DateTimeOffset.UtcNow.ToUnixTimeSeconds() & """ mail=""" & Escape(mail) &
                """ user_id=""stub"" premium=""0"">" & Escape(text) & "</chat>"
            comments(thread).Add(chat)
            For Each c As KeyValuePair(Of Integer, NetworkStream) In clients.ToArray()
                If c.Key = thread AndAlso Not Send(c.Value, chat) Then clients.Remove(c)
            Next
        End SyncLock
    End Sub

    Private Shared Function Escape(ByVal s As String) As String
        Return s.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;").Replace("""", "&quot;")
    End Function

    Private Shared Function Send(ByVal stream As NetworkStream, ByVal packet As String) As Boolean
        Try
            Dim bytes() As Byte = Encoding.UTF8.GetBytes(packet & Chr(0))
            stream.Write(bytes, 0, bytes.Length)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Sub Answer(ByVal result As IAsyncResult)
        Dim ctx As HttpListenerContext
        Try
            ctx = api.EndGetContext(result)
            api.BeginGetContext(AddressOf Answer, Nothing)
        Catch ex As Exception
            Return                                                  'closed
        End Try
        Dim v As String = If(ctx.Request.QueryString("v"), "")
        Dim body As String
        If ctx.Request.Url.AbsolutePath = "/api/v2/getflv" AndAlso v.StartsWith("jk") AndAlso Val(v.Substring(2)) > 0 Then
            body = "done=true&thread_id=" & Val(v.Substring(2)) & "&ms=127.0.0.1&ms_port=" & CType(ms.LocalEndpoint, IPEndPoint).Port
        Else
            body = "error=invalid_v1"
        End If
        Dim bytes() As Byte = Encoding.UTF8.GetBytes(body)
        ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
        ctx.Response.Close()
    End Sub

    ''' <summary>Reads the client's &lt;thread res_from="-P" thread="T" /&gt; and sends the last P comments.</summary>
    Private Sub Accept(ByVal result As IAsyncResult)
        Dim client As TcpClient
        Try
            client = ms.EndAcceptTcpClient(result)
            ms.BeginAcceptTcpClient(AddressOf Accept, Nothing)
        Catch ex As Exception
            Return                                                  'closed
        End Try
        Dim stream As NetworkStream = client.GetStream()
        Dim request As New List(Of Byte)
        Dim b As Integer = stream.ReadByte()
        While b > 0
            request.Add(CByte(b))
            b = stream.ReadByte()
        End While
        Dim req As String = Encoding.UTF8.GetString(request.ToArray())
        Dim thread As Integer = Val(Attribute(req, "thread"))
        Dim res_from As Integer = Val(Attribute(req, "res_from"))
        SyncLock comments
            Dim list As List(Of String) = If(comments.ContainsKey(thread), comments(thread), New List(Of String))
            Dim first As Integer = If(res_from < 0, Math.Max(0, list.Count + res_from), Math.Max(0, res_from - 1))
            Send(stream, "<thread resultcode=""0"" thread=""" & thread & """ last_res=""" & list.Count &
                 """ server_time=""" & DateTimeOffset.UtcNow.ToUnixTimeSeconds() & """/>")
            For i As Integer = first To list.Count - 1
                Send(stream, list(i))
            Next
            clients.Add(New KeyValuePair(Of Integer, NetworkStream)(thread, stream))
        End SyncLock
    End Sub

    Private Shared Function Attribute(ByVal xml As String, ByVal name As String) As String
        Dim m As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(xml, "\s" & name & "=""([^""]*)""")
        Return m.Groups(1).Value
    End Function
End Class

Module Program
    Sub Main(ByVal args() As String)
        Dim server As New CommentServer(If(args.Length > 0, CInt(args(0)), 40080))
        server.Start()
        Console.WriteLine("CommentServerStub: jkN [mail] text")
        Dim line As String = Console.ReadLine()
        While line IsNot Nothing
            server.Post(line)
            line = Console.ReadLine()
        End While
        server.Stop()
    End Sub
End Module
