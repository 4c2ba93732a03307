' Stand-in for the TV streaming server (TvRemoteViewer), which can't be had here. It is not the
' real server: it serves the two web-interface pages that Nico2HLS reads, from its own state, and
' writes a playlist FOLDER/mystreamN.m3u8 every second for each stream typed on its standard input.
'   mono TvServerStub.exe FOLDER [PORT=40003] [ID PASS]
'   start N SID NAME   plays stream N of service SID, broadcaster NAME
'   stop N             stops rewriting mystreamN.m3u8 and drops it from the live list
Public Class TvServer
    Private ReadOnly folder As String
    Private ReadOnly auth As String
    Private ReadOnly listener As New HttpListener
    Private ReadOnly streams As New SortedDictionary(Of Integer, String())
    Private ticker As Threading.Timer
    Private sequence As Integer = 0

    Public Sub New(ByVal folder As String, ByVal port As Integer, Optional ByVal id As String = "", Optional ByVal pass As String = "")
        Me.folder = Path.GetFullPath(folder)
        If id.Length > 0 Then auth = "Basic " & Convert.ToBase64String(Encoding.UTF8.GetBytes(id & ":" & pass))
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
    End Sub

    Public Sub Start()
        Directory.CreateDirectory(folder)
        listener.Start()
        listener.BeginGetContext(AddressOf Answer, Nothing)
        ticker = New Threading.Timer(Sub(o) WritePlaylists(), Nothing, 0, 1000)
    End Sub

    Public Sub [Stop]()
        ticker.Dispose()
        listener.Close()
    End Sub

    Public Sub Command(ByVal line As String)
        Dim w() As String = line.Trim().Split(New Char() {" "c}, 4, StringSplitOptions.RemoveEmptyEntries)
        SyncLock streams
            If w.Length = 4 AndAlso w(0) = "start" Then
                streams(CInt(Val(w(1)))) = New String() {w(2), w(3)}
            ElseIf w.Length = 2 AndAlso w(0) = "stop" Then
                streams.Remove(CInt(Val(w(1))))
            Else
                Console.WriteLine("start N SID NAME | stop N")
            End If
        End SyncLock
        WritePlaylists()
    End Sub

    Private Sub WritePlaylists()
        SyncLock streams
            sequence += 1
            For Each n As Integer In streams.Keys
                File.WriteAllText(Path.Combine(folder, "mystream" & n & ".m3u8"),
                    "#EXTM3U" & vbCrLf & "#EXT-X-VERSION:3" & vbCrLf & "#EXT-X-TARGETDURATION:1" & vbCrLf &
                    "#EXT-X-MEDIA-SEQUENCE:" & sequence & vbCrLf & "#EXTINF:1.0," & vbCrLf & "mystream" & n & "-" & sequence & ".ts" & vbCrLf)
            Next
        End SyncLock
    End Sub

    Private Sub Answer(ByVal result As IAsyncResult)
        Dim ctx As HttpListenerContext
        Try
            ctx = listener.EndGetContext(result)
            listener.BeginGetContext(AddressOf Answer, Nothing)
        Catch ex As Exception
            Return                                                  'closed
        End Try
        Dim body As String = ""
        If auth IsNot Nothing AndAlso ctx.Request.Headers("Authorization") <> auth Then
            ctx.Response.StatusCode = 401
            ctx.Response.AddHeader("WWW-Authenticate", "Basic realm=""TvServerStub""")
        ElseIf ctx.Request.Url.AbsolutePath = "/WI_GET_TVRV_STATUS.html" Then
            body = "_fileroot=" & folder & vbCrLf
        ElseIf ctx.Request.Url.AbsolutePath = "/WI_GET_LIVE_STREAM.html" Then
            SyncLock streams
                For Each s As KeyValuePair(Of Integer, String()) In streams
                    ' fields 1, 4 and 9: stream number, service id, broadcaster name
                    body &= String.Join(",", New String() {"0", s.Key, "", "", s.Value(0), "", "", "", "", s.Value(1), ""}) & vbCrLf
                Next
            End SyncLock
        Else
            ctx.Response.StatusCode = 404
        End If
        Dim bytes() As Byte = Encoding.UTF8.GetBytes(body)
        ctx.Response.ContentType = "text/plain; charset=utf-8"
        ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
        ctx.Response.Close()
    End Sub
End Class

Module Program
    Sub Main(ByVal args() As String)
        If args.Length = 0 Then
            Console.WriteLine("usage: TvServerStub.exe FOLDER [PORT=40003] [ID PASS]")
            Return
        End If
        Dim server As New TvServer(args(0), If(args.Length > 1, CInt(args(1)), 40003),
                                   If(args.Length > 3, args(2), ""), If(args.Length > 3, args(3), ""))
        server.Start()
        Console.WriteLine("TvServerStub: " & Path.GetFullPath(args(0)))
        Dim line As String = Console.ReadLine()
        While line IsNot Nothing
            server.Command(line)
            line = Console.ReadLine()
        End While
        server.Stop()
    End Sub
End Module
