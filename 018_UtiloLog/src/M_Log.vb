''' <summary>
''' The shared log call of the parts that hold no log module of their own (024's cSQL, 037): one
''' record in the dated file of the given folder, or of the Log folder beside this assembly.
''' </summary>
Public Module M_Log

    Public Sub WriteLog(ByVal InfoText As String, ByVal LogType As clsMain.eLogtype, ByVal ShowInScreen As Boolean)
        WriteLog("", InfoText, LogType, ShowInScreen)
    End Sub

    Public Sub WriteLog(ByVal Logpath As String, ByVal InfoText As String, ByVal LogType As clsMain.eLogtype, ByVal ShowInScreen As Boolean)
        Dim objLog As New clsMain
        Try
            InfoText = Replace(Replace(Replace(InfoText, vbCrLf, "|"), vbLf, "|"), vbCr, "|")
            objLog._AppName = Reflection.Assembly.GetCallingAssembly().GetName().Name
            objLog._FilePath = IIf(Trim(Logpath) <> "", Logpath, IO.Path.GetDirectoryName(GetType(clsMain).Assembly.Location) & "\Log\")
            objLog._LogType = LogType
            objLog._HostName = Net.Dns.GetHostName()
            objLog._UserName = Environment.UserName
            objLog._RegShowLogInfo = IIf(ShowInScreen, clsMain.eRegShowLogInfo.LogAndShow, clsMain.eRegShowLogInfo.OnlyLog)
            If Trim(InfoText) <> "" Then
                objLog._LogDesc = InfoText
                objLog.Go_WriteLog()
            End If
        Catch ex As Exception
            MsgBox("Erro : " & ex.ToString, MsgBoxStyle.Critical, "Atenção")
        Finally
            objLog = Nothing
        End Try
    End Sub

End Module
