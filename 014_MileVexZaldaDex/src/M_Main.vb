' Writes timestamped log lines into a folder tree grouped by year and month. Write_LogFile builds
' the timestamp and the dated file name, then hands the full path to WriteFile, which creates any
' missing folder and appends the line. Errors are shown in a message box and the function returns
' False.
Imports System.IO

Public Module M_Log

#Region " Write Functions "

    Private Function WriteFile(ByVal PathFile As String, ByVal StrToWrite As String, Optional ByVal OverWriteFile As Boolean = False) As Boolean

        Try
            WriteFile = False

            ' CreateDirectory also builds any missing parent folders.
            If Not System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(PathFile) & "\") Then
                System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(PathFile) & "\")
            End If

            ' Appending is the default; either way each write ends with CRLF, so every call adds
            ' one line.
            If Not OverWriteFile Then
                System.IO.File.AppendAllText(PathFile, StrToWrite & vbCrLf)
            Else
                'Create the file.
                System.IO.File.WriteAllText(PathFile, StrToWrite & vbCrLf)
            End If

            WriteFile = True

        Catch theException As Exception
            MsgBox("Erro (WriteFile) : " & Err.Number & " - " & Err.Description & vbCrLf & _
                                vbCrLf & _
                                theException.ToString, vbCritical, "Atenção")
        End Try

    End Function

    Public Function Write_LogFile(ByVal LogFilePath As String, ByVal LogFileName As String, ByVal theText As String) As Boolean

        Try
            Write_LogFile = False

            Dim tmpLogHour As String = ""

            ' Now is read once, so the timestamp parts all come from the same instant, giving
            ' "yyyy.MM.dd HH.mm.ss".
            Dim dNow As Date = Now
            tmpLogHour = tmpLogHour & Format(dNow.Year, "0000") & "."
            tmpLogHour = tmpLogHour & Format(dNow.Month, "00") & "."
            tmpLogHour = tmpLogHour & Format(dNow.Day, "00") & " "
            tmpLogHour = tmpLogHour & Format(dNow.Hour, "00") & "." & Format(dNow.Minute, "00") & "." & Format(dNow.Second, "00")

            ' Today is read again here and in the folder path, so near midnight the file date can
            ' differ from the line's timestamp.
            LogFileName = Trim(Format(Today.Year, "0000")) & Format(Today.Month, "00") & Format(Today.Day, "00") & "_" & LogFileName

            ' LogFilePath is joined without a separator, so it needs a trailing backslash: "Logs\"
            ' with name "App" gives Logs\yyyy\MM\yyyyMMdd_App.log.
            If (WriteFile(LogFilePath & Trim(Format(Today.Year, "0000")) & "\" & Trim(Format(Today.Month, "00")) & "\" & LogFileName & ".log", tmpLogHour & " - " & theText) = True) Then
                Write_LogFile = True
            End If

        Catch theException As Exception
            MsgBox("Erro (Write_LogFile) : " & Err.Number & " - " & Err.Description & vbCrLf & _
                                vbCrLf & _
                                theException.ToString, vbCritical, "Atenção")
        End Try
    End Function

#End Region

End Module
