' Helpers the tests share: a free port, a temporary folder, a message pump, and Form1 shown beside
' the TV server stand-in as the program starts it.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
Module Harness
    Function FreePort() As Integer
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        FreePort = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
    End Function

    Function TempFolder() As String
        TempFolder = Path.Combine(Path.GetTempPath(), "nico2hls-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(TempFolder)
    End Function

    ''' <summary>A comment as the message server sends it, dated one second ago unless date1 is given.</summary>
    Function Chat(ByVal text As String, Optional ByVal mail As String = "", Optional ByVal date1 As String = Nothing) As String
        If date1 Is Nothing Then date1 = time2unix(Now) - 32400 - 1
        Return "<chat thread=""1"" no=""1"" vpos=""0"" date=""" & date1 & """ mail=""" & mail & """ user_id=""u"">" & text & "</chat>"
    End Function

    ''' <summary>Pumps this thread's messages until done() holds or the seconds pass.</summary>
    Function PumpUntil(ByVal done As Func(Of Boolean), Optional ByVal seconds As Integer = 20) As Boolean
        Dim limit As DateTime = DateTime.Now.AddSeconds(seconds)
        While Not done() AndAlso DateTime.Now < limit
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        End While
        Return done()
    End Function

    ''' <summary>
    ''' Starts the TV server stand-in for folder on a free port, saves that port in form_status.txt
    ''' (with the other lines given) and shows a new Form1, which finds the server in Form1_Shown.
    ''' </summary>
    Function ShowForm(ByVal folder As String, ByRef tv As TvServerStub.TvServer, ParamArray status() As String) As Form1
        Dim port As Integer = FreePort()
        tv = New TvServerStub.TvServer(folder, port)
        tv.Start()
        F_set_ppath4program()
        File.WriteAllLines("form_status.txt", {"TextBoxServerIP=" & port}.Concat(status))
        Dim f As New Form1
        f.Show()
        Assert.True(PumpUntil(Function() f.Timer1.Enabled))
        Return f
    End Function
End Module
