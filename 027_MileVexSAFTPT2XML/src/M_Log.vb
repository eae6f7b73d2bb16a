Module M_Log
    Public Sub WriteLog(ByVal InfoText As String, ByVal LogType As Util.o.Log.clsMain.eLogtype, ByVal ShowInScreen As Boolean)
        '-----------------------------------------------------------------------------------------------------------------
        ' Permite efectuar a escrita de registos de Log
        ' (InfoText) Registo a Ser escrito em Log
        ' (LogType) Tipo de Log que se esta a escrever
        '-----------------------------------------------------------------------------------------------------------------
        Dim Log As New Util.o.Log.clsMain
        Dim oGen As New Util.o.GenericLib.General
        ' Logging failures are never rethrown; they show a critical message box instead.
        Try
            ' Validação do Texto
            InfoText = Replace(InfoText, vbCrLf, "|")
            InfoText = Replace(InfoText, vbLf, "|")
            InfoText = Replace(InfoText, vbCr, "|")

            ' Informações de Identificação do Log
            Log._AppName = System.Reflection.Assembly.GetExecutingAssembly.GetName.Name
            ' The version is Major.Minor.Build; the revision number is dropped.
            Log._AppVersion = System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.Major & "." & System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.Minor & "." & System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.Build
            ' LogPath is empty until Fill_ProgramProperties_SAFTPT2XML runs, so early entries go
            ' to a Log folder beside the executable.
            Dim PathLog As String = M_Main.PP.LogPath
            ' One log file per calendar day, named yyyyMMdd.log.
            Log._FileName = Format(Now, "yyyyMMdd") & ".log"

            ' Validação do Path do Log
            If PathLog = "" Then PathLog = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\Log\"
            ' Envio de informação para o Log
            Log._LogType = LogType
            Log._FilePath = PathLog
            ' Informações genéricas de Identificação do Computador
            Log._IPAddress = oGen.Get_IPv4Address
            Log._HostName = oGen.Get_HostName
            Log._UserName = oGen.Get_UserName
            Log._pv_AppUser = M_Main.PP.IdUtiliza
            Log._RegShowLogInfo = IIf(ShowInScreen = True, Util.o.Log.clsMain.eRegShowLogInfo.MessageBox, Util.o.Log.clsMain.eRegShowLogInfo.None)

            ' Blank text writes nothing, although machine and user details have already been
            ' gathered.
            If Trim(InfoText) <> "" Then
                Log._LogDesc = InfoText
                Log.Go_WriteLog()
            End If

        Catch ex As Exception
            ' Mensagem de Erro
            MsgBox("Erro : " & ex.ToString, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Atenção")
        Finally
            Log = Nothing
            oGen = Nothing

        End Try
    End Sub
End Module
