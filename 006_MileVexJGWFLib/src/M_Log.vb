Public Module M_Log

  ''' <summary>
  ''' Writes the error to a "Catchs" log named by theAppName in the LOG folder under the application
  ''' directory, not PP.LogPath. Always returns False. If logging itself fails, the error is shown
  ''' in a message box instead.
  ''' </summary>
  Function ProcessError(ByVal FunctionName As String, ByVal ErrorNumber As Long, ByVal ErrorDescription As String, ByVal ExceptionDescription As String, Optional ByVal theAppName As String = "") As Boolean

    'Function to call ZaldaDex object to save a catchs information on a file for debugging purposes

    Dim oLog As ZaldaDex.ClsJLog
    oLog = New ZaldaDex.ClsJLog()
    ProcessError = False

    Try
      oLog.LogFileName = theAppName
      oLog.LogFilePath = My.Application.Info.DirectoryPath & "\LOG\"
      oLog.LogProcessType = ZaldaDex.ClsJLog.eTipoErrorProcess.WriteLog
      oLog.Go_ProcessLog(FunctionName, ErrorNumber, ErrorDescription, ExceptionDescription)
    Catch ex As Exception
      MsgBox("Erro (ProcessError) : " & Err.Number & " - " & Err.Description & vbNewLine & ex.ToString, MsgBoxStyle.Critical, "Atenção")
    Finally
      oLog = Nothing
    End Try

  End Function

  ''' <summary>
  ''' Writes one information line, as ProcessError writes an error, to the theAppName log in the
  ''' LOG folder under the application directory. Returns True when the line was written.
  ''' </summary>
  Public Function Go_Log(ByVal FunctionName As String, ByVal info As String, Optional ByVal theAppName As String = "") As Boolean
    Try
      Go_Log = ZaldaDex.M_Log.Write_LogFile(My.Application.Info.DirectoryPath & "\LOG\", theAppName, "(" & FunctionName & ") : " & info)
    Catch ex As Exception
      Go_Log = False
    End Try
  End Function

End Module
