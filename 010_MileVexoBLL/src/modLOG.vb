''' <summary>
''' Writes one log entry through Util.o.Log.clsMain. It fills in the executing assembly's name and
''' major.minor.build version, a daily file name built from the current date (yyyyMMdd.log), and the
''' log folder, which defaults to a Log subfolder beside the assembly when Logpath is empty. It also
''' records the IP, host and user name from GenericLib.General, plus the screen-display flag. Blank
''' or whitespace-only text writes nothing, and any exception is shown in a critical message box
''' instead of reaching the caller.
''' </summary>
Module ModLog
    Public Sub WriteLog(ByVal Logpath As String, ByVal InfoText As String, ByVal LogType As Util.o.Log.clsMain.eLogtype, ByVal ShowInScreen As Boolean)
        Dim ObjLOG As Util.o.Log.clsMain
        Dim cGeneral As Util.o.GenericLib.General

        ObjLOG = New Util.o.Log.clsMain
        cGeneral = New Util.o.GenericLib.General

        Try
            ObjLOG._AppName = System.Reflection.Assembly.GetExecutingAssembly.GetName.Name
            ObjLOG._AppVersion = System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.Major & "." & System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.Minor & "." & System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.Build
            ObjLOG._FileName = Format(Now, "yyyyMMdd") & ".log"

            If Logpath = "" Then Logpath = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\Log\"

            ObjLOG._LogType = LogType
            ObjLOG._FilePath = Logpath
            ObjLOG._IPAddress = cGeneral.Get_IPAddress()
            ObjLOG._HostName = cGeneral.Get_HostName()
            ObjLOG._UserName = cGeneral.Get_UserName()
            ObjLOG._pv_AppUser = ""
            ObjLOG._RegShowLogInfo = ShowInScreen

            If Trim(InfoText) <> "" Then
                ObjLOG._LogDesc = InfoText
                ObjLOG.Go_WriteLog()
            End If

        Catch ex As Exception
            MsgBox("Erro : " & ex.ToString, vbCritical, "Atenção")
        Finally
            ObjLOG = Nothing
            cGeneral = Nothing
        End Try

    End Sub


End Module
