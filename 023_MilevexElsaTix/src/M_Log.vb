''' <summary>
''' Writes timestamped lines through M_Generic.WriteFile into one log file per day. ProcessError and
''' ProcessLog add an error or user prefix to each line. Failures inside this logging code are shown
''' in a message box, since they cannot be logged.
''' </summary>
Friend Module M_Log
    ''' <summary>
    ''' Appends "yyyy.MM.dd HH:mm:ss - text" to _LogPath\yyyy\MM\yyyyMMdd_ElsaTixExport.LOG, one
    ''' file per day. _LogPath is joined without a separator, so it must end with a backslash.
    ''' </summary>
    Public Function Write_Generic_Logs(ByVal theText As String) As Boolean

        Try
            Write_Generic_Logs = False
            Dim mTexto As String
            mTexto = ""
            Dim dNow As Date = Now
            mTexto = mTexto & Format(dNow.Year, "0000") & "."
            mTexto = mTexto & Format(dNow.Month, "00") & "."
            mTexto = mTexto & Format(dNow.Day, "00") & " "
            mTexto = mTexto & Format(dNow.Hour, "00") & ":" & Format(dNow.Minute, "00") & ":" & Format(dNow.Second, "00")
            Dim owner As String
            owner = "ElsaTixExport"
            Dim Result As Boolean
            ' The path's year and month folders are created by WriteFile. WriteFile reports
            ' failure as False rather than throwing.
            Result = M_Generic.WriteFile(M_Base._LogPath & Trim(Format(Today.Year, "0000")) & "\" & Trim(Format(Today.Month, "00")) & "\" & Trim(Format(Today.Year, "0000")) & Format(Today.Month, "00") & Format(Today.Day, "00") & "_" & owner & ".LOG", mTexto & " - " & theText)
            If Result = True Then
                Write_Generic_Logs = True
            End If
        Catch ex As Exception
            ' Reached only for errors outside WriteFile, since WriteFile catches its own.
            MsgBox("Erro (Write_Generic_Logs) : " & ex.ToString(), vbCritical, "Atenção")
        End Try
    End Function
    Public Sub ProcessError(ByVal FunctionName As String, ByVal ErrorMessage As String)
        Try
            Write_Generic_Logs("Erro (" & FunctionName & ") : " & ErrorMessage)
        Catch ex As Exception
            MsgBox("Erro (ProcessError) : " & ex.ToString(), vbCritical, "Atenção")
        End Try
    End Sub
    Public Sub ProcessLog(ByVal Menssagem As String)
        Try
            ' Lines here read "Utilizador : <id> - message", with the id from
            ' M_Base.idutilizador_corrente.
            Write_Generic_Logs("Utilizador : " & M_Base.idutilizador_corrente & " - " & Menssagem)
        Catch ex As Exception
            MsgBox("Erro (ProcessLog) : " & ex.ToString(), vbCritical, "Atenção")
        End Try
    End Sub
End Module
