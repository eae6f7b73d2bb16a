''' <summary>
''' Writes error details to a log through ZaldaDex.ClsJLog, using the application's LOG subfolder as
''' the path and theAppName as the file name. The result is never set to True, so it always returns
''' False; a failure while logging is shown in a message box instead.
''' </summary>
Module M_Log

    Function ProcessError(ByVal FunctionName As String, ByVal ErrorNumber As Long, ByVal ErrorDescription As String, ByVal ExceptionDescription As String, Optional ByVal theAppName As String = "") As Boolean
        Dim JLOG As New ZaldaDex.ClsJLog

        ProcessError = False
        Try

            JLOG.LogFileName = theAppName
            JLOG.LogFilePath = My.Application.Info.DirectoryPath & "\LOG\"
            JLOG.LogProcessType = ZaldaDex.ClsJLog.eTipoErrorProcess.WriteLog

            JLOG.Go_ProcessLog(FunctionName, ErrorNumber, ErrorDescription, ExceptionDescription)

        Catch ex As Exception
            MsgBox("Erro (ProcessError) : " & Err.Number & " - " & Err.Description & vbCrLf & ex.ToString, vbOKOnly + vbCritical, "Atenção")
        Finally
            JLOG = Nothing
        End Try
    End Function
End Module
