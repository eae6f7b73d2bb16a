''' <summary>
''' Writes one entry to a daily log file through the Util.o.Log library. Each entry is tagged with
''' the application's name and version, the machine's IPv4 address, host name and user, and the id
''' held in _Id_Utiliza.
''' </summary>
Module modLog
    Public Sub WriteLog(Logpath As String, InfoText As String, LogType As Util.o.Log.clsMain.eLogtype, ShowInScreen As Boolean)
        Dim objLog As New Util.o.Log.clsMain
        Dim objGeneral As New Util.o.GenericLib.General
        Try

            ' Line breaks become '|' so each entry stays on one line. CrLf is replaced first so
            ' that a Windows line break yields a single '|' rather than two.
            InfoText = Replace(InfoText, vbCrLf, "|")
            InfoText = Replace(InfoText, vbLf, "|")
            InfoText = Replace(InfoText, vbCr, "|")
            objLog._AppName = Reflection.Assembly.GetExecutingAssembly.GetName().Name
            objLog._AppVersion = Reflection.Assembly.GetExecutingAssembly.GetName().Version.Major & "." & Reflection.Assembly.GetExecutingAssembly.GetName().Version.Minor & "." & Reflection.Assembly.GetExecutingAssembly.GetName().Version.Build
            ' The path falls back from the argument to the shared _LogPath, and then to a Log
            ' folder beside the assembly.
            If Logpath = "" Then Logpath = _LogPath
            objLog._FileName = Format(Now, "yyyyMMdd") & ".log"
            If Logpath = "" Then Logpath = IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location) & "\Log\"
            objLog._LogType = LogType
            objLog._FilePath = Logpath
            objLog._IPAddress = objGeneral.Get_IPv4Address
            objLog._HostName = objGeneral.Get_HostName
            objLog._UserName = objGeneral.Get_UserName
            objLog._pv_AppUser = _Id_Utiliza
            objLog._RegShowLogInfo = IIf(ShowInScreen, Util.o.Log.clsMain.eRegShowLogInfo.MsgBox, Util.o.Log.clsMain.eRegShowLogInfo.NoShow)
            ' Blank text writes nothing.
            If Trim(InfoText) <> "" Then
                objLog._LogDesc = InfoText
                objLog.Go_WriteLog()
            End If
        Catch ex As Exception
            ' If logging itself fails, the error is shown in a message box instead, since the log
            ' cannot record it.
            MsgBox("Erro : " & ex.ToString, vbCritical, "Atenção")
        Finally
            objLog = Nothing
            objGeneral = Nothing
        End Try
    End Sub

End Module
