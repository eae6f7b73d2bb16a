''' <summary>
''' Writes an error description to a daily log file in a Log folder beside the executing assembly.
''' It fills a Util.o.Log.clsMain with the application name and version, the host name and the IP
''' address. A blank description writes nothing, and the function returns False in every case.
''' </summary>
Public Module modLog
    Public Function ProcessError(ByVal ErrorDescription As String) As Boolean
        Dim lvLog As New Util.o.Log.clsMain
        Dim lvGen As New Util.o.GenericLib.General

        ProcessError = False

        Try
            lvLog._AppName = System.Reflection.Assembly.GetExecutingAssembly().GetName().Name
            ' The version is built as Major.Minor.Build, leaving out Revision.
            lvLog._AppVersion = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Major & "." & System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Minor & "." & System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Build
            ' There is one file per day, named by its yyyyMMdd digits.
            lvLog._FileName = Format(Now, "yyyyMMdd") & ".log"
            lvLog._FilePath = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\Log\"
            lvLog._HostName = System.Net.Dns.GetHostName()
            lvLog._IPAddress = lvGen.Get_IPAddress()
            lvLog._pv_AppUser = ""
            lvLog._LogType = Util.o.Log.clsMain.eLogtype.Normal
            lvLog._RegShowLogInfo = Util.o.Log.clsMain.eRegShowLogInfo.NoRegistryAccess
            If Trim(ErrorDescription) <> "" Then
                lvLog._LogDesc = ErrorDescription
                lvLog.Go_WriteLog()
            End If
        Catch ex As Exception
            ' A failure while logging is shown in a critical message box instead of being raised
            ' to the caller.
            MsgBox("Erro : " & ex.ToString, MsgBoxStyle.Critical, "Atenção")
        Finally
            lvLog = Nothing
        End Try
    End Function
End Module
