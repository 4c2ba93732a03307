''' <summary>
''' Thin wrappers over System.IO that report failure through return values instead of exceptions: 1
''' or 0 for existence and deletion, Nothing or "" for unreadable files, and a log line for a failed
''' write. Relative names used elsewhere, such as NicojHLS.ini and ch_sid.txt, resolve against the
''' program folder once F_set_ppath4program has run.
''' </summary>
Module モジュール_ファイル
    ''' <summary>
    ''' ファイルがあれば1、無ければ0を返す
    ''' </summary>
    Function file_exist(ByVal path As String) As Integer
        If System.IO.File.Exists(path) Then
            Return 1
        End If
        Return 0
    End Function

    ''' <summary>
    ''' ファイルの各行を配列で返す / ファイルが無いか0バイトの場合はNothingを返す
    ''' </summary>
    Function file2line(ByVal path As String, ByVal encstr As String) As String()
        If file_exist(path) = 0 Then Return Nothing
        ' Unlike file2str, nothing here is caught, so an unknown encoding name or a locked file
        ' throws to the caller.
        Dim lines() As String = System.IO.File.ReadAllLines(path, System.Text.Encoding.GetEncoding(encstr))
        If lines.Length = 0 Then Return Nothing
        Return lines
    End Function

    ''' <summary>
    ''' ファイルの全文字列を返す / 読めなければ""を返す
    ''' </summary>
    Function file2str(ByVal path As String, ByVal encstr As String) As String
        Try
            Return System.IO.File.ReadAllText(path, System.Text.Encoding.GetEncoding(encstr))
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' 文字列でファイルを上書きする（BOM無し）
    ''' </summary>
    Sub str2file(ByVal path As String, ByVal s As String, ByVal encstr As String)
        Try
            System.IO.File.WriteAllBytes(path, System.Text.Encoding.GetEncoding(encstr).GetBytes(s))
        Catch ex As Exception
            log1write("【エラー】" & path & " に書き込めませんでした。" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' ファイルを削除する / 無くなれば1、削除できなければ0を返す
    ''' </summary>
    Function deletefile(ByVal path As String) As Integer
        Try
            ' File.Delete does not throw for a file that is already gone, so a missing file also
            ' returns 1.
            System.IO.File.Delete(path)
            Return 1
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' カレントフォルダをプログラムのフォルダにする
    ''' </summary>
    Sub F_set_ppath4program()
        ' multi_init calls this before set_parameter so that the relative ini path is found.
        System.IO.Directory.SetCurrentDirectory(System.AppDomain.CurrentDomain.BaseDirectory)
    End Sub
End Module
