' Builds one log entry per call from the given text and hands it to a logging object, adding app
' name, version, machine, user and a daily file name. Blank text writes nothing, and errors are
' shown rather than raised.
Option Compare Text
Imports Util.o.Log
Imports Util.o.GenericLib
Module M_Log

    Public Sub WriteLog(ByVal InfoText As String, ByVal LogType As clsMain.eLogtype, ByVal ShowInScreen As Boolean)

        Dim objLog As New clsMain
        Dim objGeneric As New General
        Dim strLogPath As String
        Try

            ' CRLF is replaced first, so a Windows line break becomes one "|", not two.
            InfoText = Replace(InfoText, vbCrLf, "|")
            InfoText = Replace(InfoText, vbLf, "|")
            InfoText = Replace(InfoText, vbCr, "|")
            objLog._AppName = System.Reflection.Assembly.GetExecutingAssembly().GetName().Name
            objLog._AppVersion = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Major & "." & System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Minor & "." & System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Build
            strLogPath = PP.LogPath

            ' The file name comes from the current date, so each day writes to a new file.
            objLog._FileName = Format(Now(), "yyyyMMdd") & ".log"
            ' An empty configured path falls back to a Log folder beside the running assembly.
            If strLogPath = "" Then strLogPath = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\Log\"

            objLog._LogType = LogType
            objLog._FilePath = strLogPath
            objLog._IPAddress = objGeneric.Get_IPv4Address
            objLog._HostName = objGeneric.Get_HostName
            objLog._UserName = objGeneric.Get_UserName
            objLog._pv_AppUser = PP.ID_Utilizador


            objLog._RegShowLogInfo = IIf(ShowInScreen = True, clsMain.eRegShowLogInfo.LogAndShow, clsMain.eRegShowLogInfo.OnlyLog)

            ' Whitespace-only text is skipped.
            If Trim(InfoText) <> "" Then
                objLog._LogDesc = InfoText
                objLog.Go_WriteLog()
            End If

        Catch ex As Exception
            ' Callers never see a logging failure, only this message box.
            MsgBox("Erro : " & ex.ToString, MsgBoxStyle.Critical, "Atenção")
        Finally
            objLog = Nothing
            objGeneric = Nothing

        End Try
    End Sub

End Module
