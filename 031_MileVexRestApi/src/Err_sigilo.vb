''' <summary>
''' The program's error events: each is appended, with its number, to the day's log
''' (PP.LogPath, else the LOG folder beside the program) and never stops the caller.
''' </summary>
Module Err_sigilo

    Public Sub TrataEventoErro(ByVal Descricao As String, ByVal Numero As Integer)
        Try
            Dim folder As String = If(PP.LogPath <> "", PP.LogPath, PP.AppPath & "LOG\")
            IO.Directory.CreateDirectory(folder)
            IO.File.AppendAllText(folder & Format(Now, "yyyyMMdd") & ".log", Format(Now, "yyyy-MM-dd HH:mm:ss") & " " & Numero & " " & Descricao & vbCrLf)
        Catch
        End Try
    End Sub

End Module
