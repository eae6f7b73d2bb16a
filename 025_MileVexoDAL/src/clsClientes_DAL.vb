Imports MileVex.o.VO.clsClientes_VO
Imports Util.o.SQLT

''' <summary>The client list of 010's clsClientes_BLL, which decodes the names and applies the search.</summary>
Public Class clsClientes_DAL
    Property SQLConnectionString As String
    ''' <summary>
    ''' Both properties must be set before Read_Clientes_Lst: the first opens the connection, and
    ''' logPath receives any failure.
    ''' </summary>
    Property logPath As String

    ''' <summary>Every client (id, number, enciphered name) by number; Nothing after an error.</summary>
    Public Function Read_Clientes_Lst(ByVal cClientesFind As clsClientesFind_VO) As DataTable
        Dim SQLT As New clsSQLT
        Read_Clientes_Lst = Nothing
        Try
            ' This opens no transaction and uses a 240-second timeout instead of the default 30;
            ' if opening or creating fails, the result stays Nothing and the error is logged
            ' below.
            If SQLT.Go_SqlOpenConnection(SQLConnectionString) AndAlso SQLT.Go_SqlCreateCommand(False, 240) Then
                ' cClientesFind plays no part in the query: every client is read, ordered by
                ' number.
                Using DR As SqlClient.SqlDataReader = SQLT.Go_ExecuteCommand("SELECT CLIENTES.ID_CLIENTE AS CLIENTES_ID_CLIENTE, rtrim(CLIENTES.NUMERO) AS CLIENTES_NUMERO, PESSOAS.NOME AS CLIENTES_NOME " &
                        "FROM CLIENTES (NOLOCK) INNER JOIN PESSOAS (NOLOCK) ON CLIENTES.ID_PESSOA = PESSOAS.ID_PESSOA ORDER BY CLIENTES.NUMERO", clsSQLT.sExecuteType.READER)
                    ' Go_ExecuteCommand returns Nothing on a SQL error, so the result then stays
                    ' Nothing.
                    If DR IsNot Nothing Then
                        Read_Clientes_Lst = New DataTable
                        Read_Clientes_Lst.Load(DR)
                    End If
                End Using
            End If
            If SQLT.ErrorNumber <> 0 Then WriteLog(logPath, SQLT.ErrorNumber & " - " & SQLT.ErrorDescription)
        Catch ex As Exception
            WriteLog(logPath, ex.ToString)
        Finally
            ' This runs on every path, even after a failed open.
            SQLT.Go_SqlCloseCommand(False)
            SQLT.Go_SqlCloseConnection()
        End Try
    End Function

End Class
