''' <summary>
''' Appends timestamped, tab-separated log lines to a daily file and can also show each line in a
''' message box. Writelog labels the log type, picks the folder, builds the file name and the line,
''' then hands the line to WriteFile. Each line includes the shared globals _AppVersion, _IpAddress
''' and _ComputerName, so set those before logging.
''' </summary>
Module ModLog
    Public Enum eLogType
        Undifined = 0
        ErrorApp = 1
        ErrorSQL = 2
        LogRemove = 3
        LogChange = 4
        LogAdd = 5
    End Enum

    Public Function Writelog(ByVal InfoText As String, Optional ByVal LogType As eLogType = eLogType.Undifined, Optional ByVal ShowInScreen As Boolean = True, Optional SufStr As String = "") As Boolean
        Dim RetVal As Boolean = False
        Try
            Dim logtypestr, pathstr, FileNameStr, TextToFileStr As String
            Select Case LogType
                Case eLogType.ErrorApp
                    logtypestr = "APP"
                Case eLogType.ErrorSQL
                    logtypestr = "SQL"
                Case eLogType.LogRemove
                    logtypestr = "REMOVER"
                Case eLogType.LogChange
                    logtypestr = "ALTERAR"
                Case Else
                    logtypestr = "INDEFINIDO"
            End Select

            pathstr = My.Application.Info.DirectoryPath & "\LOG\"
            If pv_LogFilePath <> "" Then pathstr = pv_LogFilePath

            System.IO.Directory.CreateDirectory(pathstr)
            ' There is one file per day and assembly; SufStr "SYNC" adds "_SYNC" just before
            ' ".log".
            FileNameStr = Format(Now, "yyyy-MM-dd") & "_" & Reflection.Assembly.GetExecutingAssembly().GetName().Name & IIf(SufStr <> "", "_" & SufStr, "") & ".log"

            ' CRLF is replaced first so a Windows line break becomes one "|", not two, and each
            ' entry stays on one line.
            InfoText = Replace(Replace(Replace(InfoText, vbCrLf, "|"), vbCr, "|"), vbLf, "|")
            TextToFileStr = Format(Now, "yyyy-MM-dd HH:mm:ss") & vbTab & _AppVersion & vbTab & _IpAddress & vbTab & _ComputerName & vbTab & logtypestr & vbTab & InfoText
            WriteFile(pathstr & FileNameStr, TextToFileStr, False, True)

            If ShowInScreen Then MsgBox(TextToFileStr, MsgBoxStyle.Exclamation, "Atenção")
            RetVal = True
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "Atenção")
        End Try
        Return RetVal
    End Function

    Public Function WriteFile(ByVal PathFile As String, ByVal StrToWrite As String, Optional ByVal OverWriteFile As Boolean = False, Optional ByVal insertbreakline As Boolean = True)
        ' Write errors are ignored and never reach the caller.
        On Error Resume Next
        ' True replaces the file; False appends, creating the file if it does not exist.
        If OverWriteFile Then
            System.IO.File.WriteAllText(PathFile, StrToWrite & IIf(insertbreakline, vbCrLf, ""))
        Else
            System.IO.File.AppendAllText(PathFile, StrToWrite & IIf(insertbreakline, vbCrLf, ""))
        End If
    End Function

End Module
