''' <summary>
''' Writes one log entry to a daily file using settings held in module-level fields, which ClsMain's
''' shared properties read and write, so every ClsMain instance shares them. The caller must set
''' ul_StrLog first; Go_LogInfo does this before calling Go_WriteLog2File. The entry is a
''' "yyyy.MM.dd HH:mm:ss" timestamp, the prefix and the message, separated by tabs and ended by a
''' newline. It is appended to LogPath\yyyy\MM\ in a file named [PrefFileName_]yyyyMMdd.LOG,
''' creating the folder first when needed. Any exception is shown in a message box and not passed
''' back to the caller.
''' </summary>
Module ModMain

    Public ul_StrLog As String
    Public ul_PrefStrLog As String
    Public ul_PrefFileName As String
    Public ul_LogPath As String
    Public ul_ProcessLogInfoType As ClsMain.eProcessLogInfoType

    Public Sub Go_WriteLog2File()
        Dim sSTR As String
        Dim sFILENAME As String
        Dim sPATH As String

        Try


            '///////////////////////////////
            'Cabeçalho + Menssagem
            '///////////////////////////////
            sSTR = ""
            Dim dNow As Date = Date.Now
            sSTR = sSTR & Format(dNow.Year, "0000") & "."
            sSTR = sSTR & Format(dNow.Month, "00") & "."
            sSTR = sSTR & Format(dNow.Day, "00") & " "
            sSTR = sSTR & Format(dNow.Hour, "00") & ":"
            sSTR = sSTR & Format(dNow.Minute, "00") & ":"
            sSTR = sSTR & Format(dNow.Second, "00")

            '///////////////////////////////
            'NOME DO ARQUIVO
            '///////////////////////////////
            sPATH = ul_LogPath
            If (Right(sPATH, "1") <> "\") Then
                sPATH = sPATH & "\"
            End If
            sPATH = sPATH & Trim(Format(DateAndTime.Today.Year, "0000")) & "\" & Trim(Format(DateAndTime.Today.Month, "00")) & "\"


            sFILENAME = (IIf(ul_PrefFileName <> "", ul_PrefFileName & "_", "")) & Trim(Format(DateAndTime.Today.Year, "0000")) & Format(DateAndTime.Today.Month, "00") & Format(DateAndTime.Today.Day, "00") & ".LOG"

            '///////////////////////////////
            'GRAVAR CABEÇALHO
            If (Not (System.IO.Directory.Exists(sPATH))) Then
                System.IO.Directory.CreateDirectory(sPATH)
            End If

            'Registar o Arquivo
            System.IO.File.AppendAllText(sPATH & sFILENAME, sSTR & vbTab & ul_PrefStrLog & vbTab & ul_StrLog & vbNewLine)

        Catch ex As Exception
            MsgBox("Erro (Go_WriteLog2File) : " & ex.ToString, vbCritical, "Atenção")
        End Try

    End Sub
End Module
