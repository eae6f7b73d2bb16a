''' <summary>
''' Writes time-stamped entries to a per-day log file under _LogPath and routes error reports into
''' that log. ProcessError prefixes the function name and passes the text to Write_Generic_Logs,
''' which writes through WriteFile.
''' </summary>
Module M_Log

    Public Function Write_Generic_Logs(ByVal theText As String) As Boolean
        Dim WRK_String As String
        ' ****************************************************************************
        ' * Entrada : theText - Texto a escrever
        ' * Saida   : True/False
        ' ****************************************************************************
        Try

            Write_Generic_Logs = False

            WRK_String = ""
            Dim dNow As Date = Date.Now
            ' The entry prefix takes the form "yyyy.MM.dd HH:mm:ss".
            WRK_String = WRK_String & Format(dNow.Year, "0000") & "."
            WRK_String = WRK_String & Format(dNow.Month, "00") & "."
            WRK_String = WRK_String & Format(dNow.Day, "00") & " "
            WRK_String = WRK_String & Format(dNow.Hour, "00") & ":" & Format(dNow.Minute, "00") & ":" & Format(dNow.Second, "00")

            Dim MyModName As String = "InjuncoesExport2XML"

        ' The path is _LogPath & yyyy\MM\yyyyMMdd_InjuncoesExport2XML.log. OverWriteFile is left
        ' False, so WriteFile takes its WriteAllText branch and creates the month folder on
        ' demand.
        If WriteFile(_LogPath & Trim(Format(Today.Year, "0000")) & "\" & Trim(Format(Today.Month, "00")) & "\" & Trim(Format(Today.Year, "0000")) & Format(Today.Month, "00") & Format(Today.Day, "00") & "_" & MyModName & ".log", _
                        WRK_String & " - " & theText) Then
                    Write_Generic_Logs = True
                End If
            Exit Function

    Catch ex As Exception
            Write_Generic_Logs = False
        End Try
    End Function

    Public Sub ProcessError(ByVal FunctionName As String, ByVal ErrorMessage As String)
        Try

            Write_Generic_Logs("Erro (" & FunctionName & ") : " & ErrorMessage)
            Exit Sub

        Catch ex As Exception
            ' Shown only when the logging call itself throws.
            MsgBox("Erro (ProcessError) : " & ex.ToString)
        End Try

    End Sub

End Module
