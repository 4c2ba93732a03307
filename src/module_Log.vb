''' <summary>
''' Prepends each timestamped message to logtext1, so the newest is first.
''' </summary>
Module モジュール_ログ
    Public Sub log1write(ByVal s As String)
        logtext1 = CType(Now, String) + "  " + s + vbCrLf + logtext1
    End Sub
End Module
