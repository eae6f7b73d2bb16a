''' <summary>
''' The export's error log: one record in the dated log file of the folder the caller set
''' (Log_LogPath), with the caller's user id and login (Log_IdUser, Log_LoginUser).
''' </summary>
Module M_Log

    Public Sub ProcessError(ByVal ErrorDescription As String)
        Dim objLog As New Util.o.Log.clsMain
        Try
            objLog._AppName = Reflection.Assembly.GetExecutingAssembly().GetName().Name
            If Trim(xls_Log_LogPath) <> "" Then objLog._FilePath = xls_Log_LogPath
            objLog._pv_AppUser = xls_Log_IdUser
            objLog._UserName = xls_Log_LoginUser
            objLog._LogType = Util.o.Log.clsMain.eLogtype.Erro
            objLog._LogDesc = Replace(Replace(ErrorDescription, vbCr, ""), vbLf, "|")
            objLog.Go_WriteLog()
        Catch ex As Exception
            MsgBox("Erro : " & ex.ToString, MsgBoxStyle.Critical, "Atenção")
        End Try
    End Sub

End Module
