#If JEMAILS Then
Namespace Global.Selnefen.MileVex.ValdeRiaLog
#Else
Namespace Global.MileVex.ValdeRiaLog
#End If

    ''' <summary>
    ''' The log of the e-mail filing library and its Outlook add-in: one line per call, with the
    ''' routine, number, description, detail and user, in LogPath &amp; LogFileName_yyyyMMdd.log. It
    ''' traces the filing steps as well as errors, so it never shows a message; WriteLog False skips
    ''' the line. Writing failures are ignored, so logging never stops the caller.
    ''' </summary>
    Public Module M_Log

        Public LogPath As String = ""
        Public LogFileName As String = "MileVexEmails"

        Public Function ProcessError(ByVal FunctionName As String, ByVal ErrorNumber As Long, ByVal ErrorDescription As String, Optional ByVal ExceptionDescription As String = "", Optional ByVal WriteLog As Boolean = True, Optional ByVal UserName As String = "") As Boolean
            Try
                If WriteLog AndAlso LogPath <> "" Then
                    IO.Directory.CreateDirectory(LogPath)
                    IO.File.AppendAllText(LogPath & LogFileName & "_" & Format(Now, "yyyyMMdd") & ".log",
                        Format(Now, "yyyy-MM-dd HH:mm:ss") & " " & UserName & " (" & FunctionName & ") " & ErrorNumber & " : " & ErrorDescription & " " & ExceptionDescription & vbCrLf)
                End If
            Catch
            End Try
            Return False
        End Function

    End Module

End Namespace
