' Reads hourly rates, tier numbers and cost lists from a SQL Server database, and writes or
' deletes the cost records behind them (CUSTOS, CUSTOAUX, CUSTOS_EXT, R_DET_CU, MOV), all through
' the clsSQLT helper. Each working method builds its SQL, opens a new connection from
' SQLConnectionString, checks the connection State and treats a non-zero ErrorNumber from clsSQLT
' as failure, logs failures to logPath through WriteLog, and closes the command and connection
' again in Finally. Failures are not rethrown. Reads fall back to Nothing, 0 or an empty string,
' the cost writes return 0, Write_MOV returns -1, and the deletes return False. The cost writes
' insert a TIPO 2 row from the Cobrar fields and a TIPO 1 row from the Custo fields in one
' transaction and commit only when both succeed; Read_lst_Valores later reads the TIPO 2 side
' through the R_DET_CU link. Only the two configuration properties persist between calls, and no
' connection stays open from one call to the next.
Imports System.Threading.Thread
Imports VB = Microsoft.VisualBasic
Imports Util.o.Log
Imports Util.o.SQLT
Public Class clsValores_DAL

#Region ":: Properties  ::"
    ''' <summary>
    ''' Connection string handed to Go_SqlOpenConnection at the start of the database methods. It
    ''' must be set before any of them is called, because each call creates its own clsSQLT, opens a
    ''' connection with this string and closes it before returning; nothing else in the class holds
    ''' a connection between calls.
    ''' </summary>
    Private _SQLConnectionString As String
    Public Property SQLConnectionString() As String
        Get
            Return _SQLConnectionString
        End Get
        Set(ByVal value As String)
            _SQLConnectionString = value
        End Set
    End Property

    ''' <summary>
    ''' Log target passed to WriteLog whenever a method catches an exception or sees a non-zero
    ''' ErrorNumber from clsSQLT. Errors are reported here and through the method's default return
    ''' value, never by rethrowing, so a caller that ignores the return value will not notice a
    ''' failure.
    ''' </summary>
    Private _logPath As String
    Public Property logPath() As String
        Get
            Return _logPath
        End Get
        Set(ByVal value As String)
            _logPath = value
        End Set
    End Property

    Private _ErrNumber As Long
    Public Property ErrNumber() As Long
        Get
            Return _ErrNumber
        End Get
        Set(ByVal value As Long)
            _ErrNumber = value
        End Set
    End Property

    Private _ErrDescriprion As String
    Public Property ErrDescriprion() As String
        Get
            Return _ErrDescriprion
        End Get
        Set(ByVal value As String)
            _ErrDescriprion = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Loads every row of T_VALOR (ID_TIPO, DES) ordered by ID_TIPO into a DataTable, running the
    ''' same query as Read_lst_MetodosCalculo. On success the caller gets the table, which may be
    ''' empty; on any failure it gets Nothing, so callers must test for Nothing as well as for zero
    ''' rows.
    ''' </summary>
    Public Function Read_MetodosCalculo_lst() As DataTable
        Dim sSQL As String
        Dim cDT As New DataTable
        Dim cSQLT As New clsSQLT
        Dim dr As SqlClient.SqlDataReader
    
        ' Preset to Nothing so that every early exit returns Nothing: a connection that is not
        ' open, a command that could not be created, a non-zero error code, or an exception. Only
        ' the success branch below replaces it.
        Read_MetodosCalculo_lst = Nothing

        Try

            sSQL = "SELECT ID_TIPO, DES FROM T_VALOR ORDER BY ID_TIPO"

            ' Opening does not report failure by throwing here; the State check that follows
            ' decides the path, and when the connection is not Open the error fields of clsSQLT
            ' are written to the log.
            cSQLT.Go_SqlOpenConnection(_SQLConnectionString)

            If cSQLT.dbConnection.State = ConnectionState.Open Then
                ' False asks for a command without a transaction, which is enough for a single
                ' read. The write methods pass True and then end in an explicit commit or
                ' rollback.
                If cSQLT.Go_SqlCreateCommand(False) Then

                    ' The reader is trusted only if ErrorNumber is still 0 after this call;
                    ' otherwise the error text is logged and the function keeps its Nothing
                    ' result.
                    dr = cSQLT.Go_ExecuteCommand(sSQL, clsSQLT.sExecuteType.READER)

                    If cSQLT.ErrorNumber = 0 Then

                        ' DataTable.Load consumes the whole reader, so the table already holds the
                        ' full result set when the reader is closed just after.
                        cDT.Load(dr)
                        Read_MetodosCalculo_lst = cDT

                        dr.Close()
                    Else
                        Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                    End If

                    cSQLT.Go_SqlCloseCommand(False)
                Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                End If
                cSQLT.Go_SqlCloseConnection()
            Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
            End If

        Catch ex As Exception
            Call WriteLog(_logPath, ex.ToString)
        Finally
            ' Finally repeats the command and connection close calls, so they also run when an
            ' exception jumps past the inline closes in the Try block.
            cSQLT.Go_SqlCloseCommand()
            cSQLT.Go_SqlCloseConnection()
            ' The helper is a local created per call; releasing it here means no connection or
            ' command object is shared between methods or between calls.
            cSQLT = Nothing
        End Try

    End Function

    ''' <summary>   send REQUEST through SQL; to perform a READ [Capa Dados]; </summary>
    ''' <date>      3/Dez/2012 </date>
    ''' <param name="IdCliente">
    ''' Entrada-> Long ; determinates the record forfilter table in SQL</param>
    Public Function Read_ValorHoraCliente(ByVal IdCliente As Long) As Double
        Dim sSQL As String
        Dim cSQLT As New clsSQLT
        Dim dr As SqlClient.SqlDataReader

        ' Assigning Nothing to a Double gives 0.0, so a client id with no row, a failed query and
        ' an exception all return 0. A stored tariff of 0 cannot be told apart from those cases by
        ' the return value alone.
        Read_ValorHoraCliente = Nothing

        Try

            ' The client id is concatenated into the SQL as a number. The client row is joined to
            ' its PESSOAS row and the person's TARIFARIO is aliased PESSOAS_TARIFARIO, the name
            ' read back below. The NOLOCK hint is applied to CLIENTES only.
            sSQL = "SELECT PESSOAS.TARIFARIO AS PESSOAS_TARIFARIO " & _
                            "FROM CLIENTES WITH (NOLOCK)  " & _
                            "INNER JOIN  PESSOAS ON CLIENTES.ID_PESSOA=PESSOAS.ID_PESSOA " & _
                            "WHERE CLIENTES.ID_CLIENTE=" & IdCliente

            cSQLT.Go_SqlOpenConnection(_SQLConnectionString)
            If cSQLT.dbConnection.State = ConnectionState.Open Then
                If cSQLT.Go_SqlCreateCommand(False) Then

                    dr = cSQLT.Go_ExecuteCommand(sSQL, clsSQLT.sExecuteType.READER)

                    If cSQLT.ErrorNumber = 0 Then

                        ' HasRows guards the single Read, and only the first row is used. The
                        ' value is converted implicitly to Double. A NULL TARIFARIO arrives as
                        ' DBNull, which cannot be converted, so the Catch logs it and the result
                        ' stays 0. Read_ValorHoraPasta avoids this case with COALESCE.
                        If dr.HasRows = True Then
                            dr.Read()
                            Read_ValorHoraCliente = dr.Item("PESSOAS_TARIFARIO")
                        End If
                        dr.Close()
                    Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                    End If
                    cSQLT.Go_SqlCloseCommand(False)
                Else
                    Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                End If
                cSQLT.Go_SqlCloseConnection()
            Else
                Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
            End If

        Catch ex As Exception
            Call WriteLog(_logPath, ex.ToString)
        Finally
            cSQLT.Go_SqlCloseCommand(False)
            cSQLT.Go_SqlCloseConnection()
            cSQLT = Nothing
        End Try
    End Function

    ''' <summary>   send REQUEST through SQL; to perform a READ [Capa Dados]; </summary>
    ''' <date>      3/Dez/2012 </date>
    ''' <param name="IdPasta">
    ''' Entrada-> Long ; determinates the record forfilter table in SQL</param>
    Public Function Read_ValorHoraPasta(ByVal IdPasta As Long) As Double
        Dim sSQL As String
        Dim cSQLT As New clsSQLT
        Dim dr As SqlClient.SqlDataReader

        Read_ValorHoraPasta = Nothing

        Try

            ' COALESCE turns a NULL PASTAS.TARIFARIO into 0 inside the query, so a folder without
            ' a tariff returns 0 without a conversion error. A folder id with no row produces no
            ' rows and also returns 0, through the Nothing preset.
            sSQL = "SELECT COALESCE(PASTAS.TARIFARIO,0) AS PASTAS_TARIFARIO " & _
                            "From PASTAS WITH (NOLOCK) " & _
                            "Where PASTAS.ID_PASTA =" & IdPasta

            cSQLT.Go_SqlOpenConnection(_SQLConnectionString)
            If cSQLT.dbConnection.State = ConnectionState.Open Then
                If cSQLT.Go_SqlCreateCommand(False) Then

                    dr = cSQLT.Go_ExecuteCommand(sSQL, clsSQLT.sExecuteType.READER)

                    If cSQLT.ErrorNumber = 0 Then

                        If dr.HasRows = True Then
                            dr.Read()
                            ' The aliased column name must match the alias in the SELECT; renaming
                            ' one without the other makes the read throw, and the Catch then logs
                            ' it and returns 0.
                            Read_ValorHoraPasta = dr.Item("PASTAS_TARIFARIO")
                        End If
                        dr.Close()
                    Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                    End If
                    cSQLT.Go_SqlCloseCommand(False)
                Else
                    Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                End If
                cSQLT.Go_SqlCloseConnection()
            Else
                Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
            End If

        Catch ex As Exception
            Call WriteLog(_logPath, ex.ToString)
        Finally
            cSQLT.Go_SqlCloseCommand(False)
            cSQLT.Go_SqlCloseConnection()
            cSQLT = Nothing
        End Try
    End Function

    ''' <summary>   send REQUEST through SQL; to perform a READ [Capa Dados]; </summary>
    ''' <date>      3/Dez/2012 </date>
    ''' <param name="IdCliente">
    ''' Entrada-> Long ; determinates the record forfilter table in SQL</param>
    Public Function Read_ValorHoraRespCliente(ByVal IdCliente As Long) As Double
        Dim sSQL As String
        Dim cSQLT As New clsSQLT
        Dim dr As SqlClient.SqlDataReader

        ' Same Double default as the other rate reads: 0 for no row, no matching type combination,
        ' or any failure.
        Read_ValorHoraRespCliente = Nothing

        Try

            ' The rate comes from the ADV row that the client points to through CLIENTES.ID_ADV.
            ' Which of its four tariff columns is used depends on the TIPO and NACIONAL of the
            ' client's person, so all four tariffs are selected and the choice is made in code
            ' below.
            sSQL = "SELECT pessoas.TIPO, pessoas.NACIONAL , adv.TARIFA_NI , adv.TARIFA_Nc, adv.TARIFA_EI , adv.TARIFA_EC " & _
                        "FROM CLIENTES WITH (NOLOCK) " & _
                        "INNER JOIN  PESSOAS On CLIENTES.ID_PESSOA=PESSOAS.ID_PESSOA " & _
                        "inner join ADV on clientes.ID_ADV =adv.ID_ADV " & _
                        "WHERE CLIENTES.ID_CLIENTE=" & IdCliente

            cSQLT.Go_SqlOpenConnection(_SQLConnectionString)
            If cSQLT.dbConnection.State = ConnectionState.Open Then
                If cSQLT.Go_SqlCreateCommand(False) Then

                    dr = cSQLT.Go_ExecuteCommand(sSQL, clsSQLT.sExecuteType.READER)

                    If cSQLT.ErrorNumber = 0 Then

                        If dr.HasRows = True Then
                            dr.Read()
                            ' The two fields select the column. TIPO "I" with NACIONAL 0 gives
                            ' TARIFA_NI, "I" with 1 gives TARIFA_EI, "C" with 0 gives TARIFA_Nc,
                            ' and "C" with 1 gives TARIFA_EC. For example a person with TIPO "C"
                            ' and NACIONAL 1 gets TARIFA_EC. Any other combination matches no
                            ' branch and leaves 0. VB's And evaluates both comparisons rather than
                            ' stopping at the first false one.
                            If dr.Item("TIPO") = "I" And dr.Item("NACIONAL") = 0 Then
                                Read_ValorHoraRespCliente = dr.Item("TARIFA_NI")
                            ElseIf dr.Item("TIPO") = "I" And dr.Item("NACIONAL") = 1 Then
                                Read_ValorHoraRespCliente = dr.Item("TARIFA_EI")
                            ElseIf dr.Item("TIPO") = "C" And dr.Item("NACIONAL") = 0 Then
                                Read_ValorHoraRespCliente = dr.Item("TARIFA_Nc")
                            ElseIf dr.Item("TIPO") = "C" And dr.Item("NACIONAL") = 1 Then
                                Read_ValorHoraRespCliente = dr.Item("TARIFA_EC")
                            End If
                        End If
                        dr.Close()
                    Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                    End If
                    cSQLT.Go_SqlCloseCommand(False)
                Else
                    Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                End If
                cSQLT.Go_SqlCloseConnection()
            Else
                Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
            End If

        Catch ex As Exception
            Call WriteLog(_logPath, ex.ToString)
        Finally
            cSQLT.Go_SqlCloseCommand(False)
            cSQLT.Go_SqlCloseConnection()
            cSQLT = Nothing
        End Try
    End Function

    ''' <summary>   send REQUEST through SQL; to perform a READ [Capa Dados]; </summary>
    ''' <date>      3/Dez/2012 </date>
    ''' <param name="IdPasta">
    ''' Entrada-> Long ; determinates the record forfilter table in SQL</param>
    Public Function Read_ValorHoraRespPasta(ByVal IdPasta As Long) As Double
        Dim sSQL As String
        Dim cSQLT As New clsSQLT
        Dim dr As SqlClient.SqlDataReader

        ' Starts at 0 like the client version, so a folder with no joined row returns 0.
        Read_ValorHoraRespPasta = Nothing

        Try

            ' Same four-way tariff choice as Read_ValorHoraRespCliente, but the ADV row comes from
            ' the folder's own ID_ADV. TIPO and NACIONAL still come from the person of the client
            ' that owns the folder. Because all joins are inner, a folder without an ADV, client
            ' or person row gives no row and returns 0.
            sSQL = "SELECT  pessoas.TIPO, pessoas.NACIONAL , adv.TARIFA_NI , adv.TARIFA_Nc, adv.TARIFA_EI , adv.TARIFA_EC " & _
                    "FROM CLIENTES With (NOLOCK) " & _
                    "INNER JOIN  PESSOAS ON CLIENTES.ID_PESSOA=PESSOAS.ID_PESSOA " & _
                    "inner join PASTAS On clientes.ID_CLIENTE = pastas.ID_CLIENTE " & _
                    "inner join ADV On pastas.ID_ADV =adv.ID_ADV " & _
                    " WHERE PASTAS.ID_PASTA = " & IdPasta
            cSQLT.Go_SqlOpenConnection(_SQLConnectionString)
            If cSQLT.dbConnection.State = ConnectionState.Open Then
                If cSQLT.Go_SqlCreateCommand(False) Then

                    dr = cSQLT.Go_ExecuteCommand(sSQL, clsSQLT.sExecuteType.READER)

                    If cSQLT.ErrorNumber = 0 Then

                        If dr.HasRows = True Then
                            dr.Read()
                            ' Same mapping as in Read_ValorHoraRespCliente. For example TIPO "I"
                            ' with NACIONAL 0 returns the folder's ADV TARIFA_NI.
                            If dr.Item("TIPO") = "I" And dr.Item("NACIONAL") = 0 Then
                                Read_ValorHoraRespPasta = dr.Item("TARIFA_NI")
                            ElseIf dr.Item("TIPO") = "I" And dr.Item("NACIONAL") = 1 Then
                                Read_ValorHoraRespPasta = dr.Item("TARIFA_EI")
                            ElseIf dr.Item("TIPO") = "C" And dr.Item("NACIONAL") = 0 Then
                                Read_ValorHoraRespPasta = dr.Item("TARIFA_Nc")
                            ElseIf dr.Item("TIPO") = "C" And dr.Item("NACIONAL") = 1 Then
                                Read_ValorHoraRespPasta = dr.Item("TARIFA_EC")
                            End If
                        End If
                        dr.Close()
                    Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                    End If
                    cSQLT.Go_SqlCloseCommand(False)
                Else
                    Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                End If
                cSQLT.Go_SqlCloseConnection()
            Else
                Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
            End If

        Catch ex As Exception
            Call WriteLog(_logPath, ex.ToString)
        Finally
            cSQLT.Go_SqlCloseCommand(False)
            cSQLT.Go_SqlCloseConnection()
            cSQLT = Nothing
        End Try
    End Function

    ''' <summary>   send REQUEST through SQL; to perform a READ [Capa Dados]; </summary>
    ''' <date>      3/Dez/2012 </date>
    ''' <param name="IdProc">
    ''' Entrada-> Long ; determinates the record forfilter table in SQL</param>
    Public Function Read_ValorHoraRespProcesso(ByVal IdProc As Long) As Double
        Dim sSQL As String
        Dim cSQLT As New clsSQLT
        Dim dr As SqlClient.SqlDataReader

        Read_ValorHoraRespProcesso = Nothing

        Try

            ' Walks from the process up to its folder and client. The ADV row is the one the
            ' process points to through [PROC].ID_ADV, while the person type still belongs to the
            ' client that owns the folder. PROC is in brackets because it is a reserved word in
            ' T-SQL.
            sSQL = "SELECT  pessoas.TIPO, pessoas.NACIONAL , adv.TARIFA_NI , adv.TARIFA_Nc, adv.TARIFA_EI , adv.TARIFA_EC " & _
                    "FROM CLIENTES With (NOLOCK) " & _
                    "INNER JOIN  PESSOAS ON CLIENTES.ID_PESSOA=PESSOAS.ID_PESSOA " & _
                    "inner join PASTAS On clientes.ID_CLIENTE = pastas.ID_CLIENTE " & _
                    "inner join [PROC] On PASTAS.ID_PASTA = [PROC].ID_PASTA " & _
                    "inner join ADV On [PROC].ID_ADV =adv.ID_ADV " & _
                    " WHERE [PROC].ID_PROC = " & IdProc
            cSQLT.Go_SqlOpenConnection(_SQLConnectionString)
            If cSQLT.dbConnection.State = ConnectionState.Open Then
                If cSQLT.Go_SqlCreateCommand(False) Then

                    dr = cSQLT.Go_ExecuteCommand(sSQL, clsSQLT.sExecuteType.READER)

                    If cSQLT.ErrorNumber = 0 Then

                        If dr.HasRows = True Then
                            dr.Read()
                            ' The tariff is chosen from the process's ADV row by the client's TIPO
                            ' and NACIONAL, with the same four combinations as the folder and
                            ' client versions. Anything else returns 0.
                            If dr.Item("TIPO") = "I" And dr.Item("NACIONAL") = 0 Then
                                Read_ValorHoraRespProcesso = dr.Item("TARIFA_NI")
                            ElseIf dr.Item("TIPO") = "I" And dr.Item("NACIONAL") = 1 Then
                                Read_ValorHoraRespProcesso = dr.Item("TARIFA_EI")
                            ElseIf dr.Item("TIPO") = "C" And dr.Item("NACIONAL") = 0 Then
                                Read_ValorHoraRespProcesso = dr.Item("TARIFA_Nc")
                            ElseIf dr.Item("TIPO") = "C" And dr.Item("NACIONAL") = 1 Then
                                Read_ValorHoraRespProcesso = dr.Item("TARIFA_EC")
                            End If
                        End If
                        dr.Close()
                    Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                    End If
                    cSQLT.Go_SqlCloseCommand(False)
                Else
                    Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                End If
                cSQLT.Go_SqlCloseConnection()
            Else
                Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
            End If

        Catch ex As Exception
            Call WriteLog(_logPath, ex.ToString)
        Finally
            cSQLT.Go_SqlCloseCommand(False)
            cSQLT.Go_SqlCloseConnection()
            cSQLT = Nothing
        End Try
    End Function

    ''' <summary>   send REQUEST through SQL; to perform a READ [Capa Dados]; </summary>
    ''' <date>      3/Dez/2012 </date>
    ''' <param name="IdDet">
    ''' Entrada-> Long ; determinates the record forfilter table in SQL</param>
    Public Function Read_ValorHoraExecutante(ByVal IdDet As Long) As Double
        Dim sSQL As String
        Dim cSQLT As New clsSQLT
        Dim dr As SqlClient.SqlDataReader

        Read_ValorHoraExecutante = Nothing

        Try

            ' TIPO and NACIONAL come from the client that owns a folder reached either through a
            ' task (TAREFAS) or through a process act (ACTOS) whose ID_DET equals IdDet. The four
            ' tariffs come from the UTILIZA row of the person recorded on the DET row. The outer
            ' joins let the folder qualify through either path, and the WHERE keeps only rows
            ' where one of the two carries IdDet.
            sSQL = "SELECT pessoas.TIPO, pessoas.NACIONAL , UTILIZA.TARIFA_NI , UTILIZA.TARIFA_Nc, UTILIZA.TARIFA_EI , UTILIZA.TARIFA_EC " & _
                            "FROM PASTAS WITH (NOLOCK) " & _
                            "INNER JOIN CLIENTES On PASTAS.ID_CLIENTE=CLIENTES.ID_CLIENTE " & _
                            "INNER JOIN PESSOAS On CLIENTES.ID_PESSOA=PESSOAS.ID_PESSOA " & _
                            "LEFT OUTER JOIN TAREFAS ON PASTAS.ID_PASTA=TAREFAS.ID_PASTA " & _
                            "LEFT OUTER JOIN [PROC] ON PASTAS.ID_PASTA=[PROC].ID_PASTA " & _
                            "LEFT OUTER JOIN ACTOS ON [PROC].ID_PROC=ACTOS.ID_PROC " & _
                            "INNER JOIN DET ON DET.ID_DET=@ID_DET " & _
                            "INNER JOIN UTILIZA ON DET.ID_PESSOA=UTILIZA.ID_PESSOA " & _
                            "WHERE TAREFAS.ID_DET=" & IdDet & " OR ACTOS.ID_DET=" & IdDet

            cSQLT.Go_SqlOpenConnection(_SQLConnectionString)
            If cSQLT.dbConnection.State = ConnectionState.Open Then
                If cSQLT.Go_SqlCreateCommand(False) Then
                    ' Binds @ID_DET, which the DET join uses. It must be added after the command
                    ' exists and before it runs. IdDet is also concatenated into the WHERE, so
                    ' both uses see the same value.
                    cSQLT.dbcommand.Parameters.AddWithValue("@ID_DET", IdDet)

                    dr = cSQLT.Go_ExecuteCommand(sSQL, clsSQLT.sExecuteType.READER)

                    If cSQLT.ErrorNumber = 0 Then

                        ' Several rows can come back, one per matching task or act combination.
                        ' Only the first is read, and without an ORDER BY the server decides which
                        ' row comes first.
                        If dr.HasRows = True Then
                            dr.Read()
                            ' Same mapping as the other rate reads, but the four tariffs here are
                            ' the executing person's UTILIZA columns. For example TIPO "I" with
                            ' NACIONAL 1 returns UTILIZA.TARIFA_EI.
                            If dr.Item("TIPO") = "I" And dr.Item("NACIONAL") = 0 Then
                                Read_ValorHoraExecutante = dr.Item("TARIFA_NI")
                            ElseIf dr.Item("TIPO") = "I" And dr.Item("NACIONAL") = 1 Then
                                Read_ValorHoraExecutante = dr.Item("TARIFA_EI")
                            ElseIf dr.Item("TIPO") = "C" And dr.Item("NACIONAL") = 0 Then
                                Read_ValorHoraExecutante = dr.Item("TARIFA_Nc")
                            ElseIf dr.Item("TIPO") = "C" And dr.Item("NACIONAL") = 1 Then
                                Read_ValorHoraExecutante = dr.Item("TARIFA_EC")
                            End If
                        End If
                        dr.Close()
                    Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                    End If
                    cSQLT.Go_SqlCloseCommand(False)
                Else
                    Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                End If
                cSQLT.Go_SqlCloseConnection()
            Else
                Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
            End If

        Catch ex As Exception
            Call WriteLog(_logPath, ex.ToString)
        Finally
            cSQLT.Go_SqlCloseCommand(False)
            cSQLT.Go_SqlCloseConnection()
            cSQLT = Nothing
        End Try
    End Function

    ''' <summary>   send REQUEST through SQL; to perform a READ [Capa Dados]; </summary>
    ''' <date>      10/Abr/2013 </date>
    ''' <param name="IdCusto">
    ''' Entrada-> Long ; determinates the record forfilter table in SQL</param>
    Public Function Read_Custo_Data(ByVal IdCusto As Long) As String
        Dim sSQL As String
        Dim cSQLT As New clsSQLT
        Dim dr As SqlClient.SqlDataReader

        ' An empty string is the fallback for a missing cost id, a failure or an exception, so
        ' callers cannot distinguish those cases from a stored empty value.
        Read_Custo_Data = ""

        Try

            ' Reads only the DATA column of one CUSTOS row. With two rows per cost (TIPO 1 and 2,
            ' as Write_CUSTOS creates), the first row returned is the one used.
            sSQL = "SELECT DATA FROM CUSTOS" & _
                   " WHERE ID_CUSTO = " & IdCusto

            cSQLT.Go_SqlOpenConnection(_SQLConnectionString)
            If cSQLT.dbConnection.State = ConnectionState.Open Then
                If cSQLT.Go_SqlCreateCommand(False) Then

                    dr = cSQLT.Go_ExecuteCommand(sSQL, clsSQLT.sExecuteType.READER)

                    If cSQLT.ErrorNumber = 0 Then

                        If dr.HasRows = True Then
                            dr.Read()
                            ' DATA is converted implicitly to String. The resulting text depends
                            ' on the column's type and, if it holds a date, on the current
                            ' culture's formatting.
                            Read_Custo_Data = dr.Item("DATA")
                        End If
                        dr.Close()
                    Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                    End If
                    cSQLT.Go_SqlCloseCommand(False)
                Else
                    Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                End If
                cSQLT.Go_SqlCloseConnection()
            Else
                Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
            End If

        Catch ex As Exception
            Call WriteLog(_logPath, ex.ToString)
        Finally
            cSQLT.Go_SqlCloseCommand(False)
            cSQLT.Go_SqlCloseConnection()
            cSQLT = Nothing
        End Try

    End Function


#Region "escaloes"
    ''' <summary>   
    ''' send REQUEST through SQL; to perform a READ [Capa Dados]; </summary>
    ''' <date>      06/12/2012 </date>
    ''' <param name="IdCliente">
    ''' Entrada-> Long ; determinates the record forfilter table in SQL</param>
    Public Function Read_RespClienteEscalao(ByVal IdCliente As Long) As Long
        Dim sSQL As String
        Dim cSQLT As New clsSQLT
        Dim dr As SqlClient.SqlDataReader

        ' 0 is the fallback for a client without a row, a failure or an exception. A stored tier
        ' number of 0 looks the same to the caller.
        Read_RespClienteEscalao = 0
        Try

            ' Reads the tier number ESCALAO_NUMERO of the ADV row the client points to through
            ' CLIENTES.ID_ADV. The value is converted implicitly to Long when it is assigned
            ' below.
            sSQL = "SELECT adv.ESCALAO_NUMERO " & _
                        "FROM CLIENTES WITH (NOLOCK) " & _
                        "inner join ADV on clientes.ID_ADV =adv.ID_ADV " & _
                        "WHERE CLIENTES.ID_CLIENTE=" & IdCliente
            cSQLT.Go_SqlOpenConnection(_SQLConnectionString)
            If cSQLT.dbConnection.State = ConnectionState.Open Then
                If cSQLT.Go_SqlCreateCommand(False) Then

                    dr = cSQLT.Go_ExecuteCommand(sSQL, clsSQLT.sExecuteType.READER)

                    If cSQLT.ErrorNumber = 0 Then

                        If dr.HasRows = True Then
                            dr.Read()
                            ' A NULL ESCALAO_NUMERO arrives as DBNull and cannot be converted to
                            ' Long, so the Catch logs it and the function returns the preset 0.
                            Read_RespClienteEscalao = dr.Item("ESCALAO_NUMERO")
                        End If
                        dr.Close()
                    Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                    End If
                    cSQLT.Go_SqlCloseCommand(False)
                Else
                    Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                End If
                cSQLT.Go_SqlCloseConnection()
            Else
                Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
            End If

        Catch ex As Exception
            Call WriteLog(_logPath, ex.ToString)
        Finally
            cSQLT.Go_SqlCloseCommand(False)
            cSQLT.Go_SqlCloseConnection()
            cSQLT = Nothing
        End Try

    End Function

    ''' <summary>   
    ''' send REQUEST through SQL; to perform a READ [Capa Dados]; </summary>
    ''' <date>      06/12/2012 </date>
    ''' <param name="IdPasta">
    ''' Entrada-> Long ; determinates the record forfilter table in SQL</param>
    Public Function Read_RespPastaEscalao(ByVal IdPasta As Long) As Long
        Dim sSQL As String
        Dim cSQLT As New clsSQLT
        Dim dr As SqlClient.SqlDataReader

        Read_RespPastaEscalao = 0
        Try

            ' Same lookup as the client version, but through PASTAS.ID_ADV, so a folder can carry
            ' a tier different from its client's.
            sSQL = "SELECT adv.ESCALAO_NUMERO " & _
                        "FROM PASTAS WITH (NOLOCK) " & _
                        "inner join ADV on PASTAS.ID_ADV =adv.ID_ADV " & _
                        "WHERE PASTAS.ID_PASTA=" & IdPasta
            cSQLT.Go_SqlOpenConnection(_SQLConnectionString)
            If cSQLT.dbConnection.State = ConnectionState.Open Then
                If cSQLT.Go_SqlCreateCommand(False) Then

                    dr = cSQLT.Go_ExecuteCommand(sSQL, clsSQLT.sExecuteType.READER)

                    If cSQLT.ErrorNumber = 0 Then

                        If dr.HasRows = True Then
                            dr.Read()
                            Read_RespPastaEscalao = dr.Item("ESCALAO_NUMERO")
                        End If
                        dr.Close()
                    Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                    End If
                    cSQLT.Go_SqlCloseCommand(False)
                Else
                    Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                End If
                cSQLT.Go_SqlCloseConnection()
            Else
                Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
            End If

        Catch ex As Exception
            Call WriteLog(_logPath, ex.ToString)
        Finally
            cSQLT.Go_SqlCloseCommand(False)
            cSQLT.Go_SqlCloseConnection()
            cSQLT = Nothing
        End Try

    End Function

    ''' <summary>   
    ''' send REQUEST through SQL; to perform a READ [Capa Dados]; </summary>
    ''' <date>      06/12/2012 </date>
    ''' <param name="IdProc">
    ''' Entrada-> Long ; determinates the record forfilter table in SQL</param>
    Public Function Read_RespProcEscalao(ByVal IdProc As Long) As Long
        Dim sSQL As String
        Dim cSQLT As New clsSQLT
        Dim dr As SqlClient.SqlDataReader

        Read_RespProcEscalao = 0
        Try

            ' Tier number of the ADV row that the process itself points to through [PROC].ID_ADV;
            ' the hierarchy above the process is not consulted.
            sSQL = "SELECT adv.ESCALAO_NUMERO " & _
                        "FROM [PROC] WITH (NOLOCK) " & _
                        "inner join ADV on [PROC].ID_ADV =adv.ID_ADV " & _
                        "WHERE [PROC].ID_PROC=" & IdProc
            cSQLT.Go_SqlOpenConnection(_SQLConnectionString)
            If cSQLT.dbConnection.State = ConnectionState.Open Then
                If cSQLT.Go_SqlCreateCommand(False) Then

                    dr = cSQLT.Go_ExecuteCommand(sSQL, clsSQLT.sExecuteType.READER)

                    If cSQLT.ErrorNumber = 0 Then

                        If dr.HasRows = True Then
                            dr.Read()
                            Read_RespProcEscalao = dr.Item("ESCALAO_NUMERO")
                        End If
                        dr.Close()
                    Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                    End If
                    cSQLT.Go_SqlCloseCommand(False)
                Else
                    Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                End If
                cSQLT.Go_SqlCloseConnection()
            Else
                Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
            End If

        Catch ex As Exception
            Call WriteLog(_logPath, ex.ToString)
        Finally
            cSQLT.Go_SqlCloseCommand(False)
            cSQLT.Go_SqlCloseConnection()
            cSQLT = Nothing
        End Try

    End Function

    ''' <summary>   
    ''' send REQUEST through SQL; to perform a READ [Capa Dados]; </summary>
    ''' <date>      06/12/2012 </date>
    ''' <param name="IdUtiliza">
    ''' Entrada-> Long ; determinates the record forfilter table in SQL</param>
    Public Function Read_UtilizaEscalao(ByVal IdUtiliza As Long) As Long
        Dim sSQL As String
        Dim cSQLT As New clsSQLT
        Dim dr As SqlClient.SqlDataReader

        Read_UtilizaEscalao = 0
        Try

            ' Reads the tier number straight from the UTILIZA row, without any join; 0 when the id
            ' has no row.
            sSQL = "SELECT UTILIZA.ESCALAO_NUMERO " & _
                        "FROM UTILIZA WITH (NOLOCK) " & _
                        "WHERE UTILIZA.ID_UTILIZA=" & IdUtiliza
            cSQLT.Go_SqlOpenConnection(_SQLConnectionString)
            If cSQLT.dbConnection.State = ConnectionState.Open Then
                If cSQLT.Go_SqlCreateCommand(False) Then

                    dr = cSQLT.Go_ExecuteCommand(sSQL, clsSQLT.sExecuteType.READER)

                    If cSQLT.ErrorNumber = 0 Then

                        If dr.HasRows = True Then
                            dr.Read()
                            Read_UtilizaEscalao = dr.Item("ESCALAO_NUMERO")
                        End If
                        dr.Close()
                    Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                    End If
                    cSQLT.Go_SqlCloseCommand(False)
                Else
                    Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                End If
                cSQLT.Go_SqlCloseConnection()
            Else
                Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
            End If

        Catch ex As Exception
            Call WriteLog(_logPath, ex.ToString)
        Finally
            cSQLT.Go_SqlCloseCommand(False)
            cSQLT.Go_SqlCloseConnection()
            cSQLT = Nothing
        End Try

    End Function

    ''' <summary>   
    ''' send REQUEST through SQL; to perform a READ [Capa Dados]; </summary>
    ''' <date>      06/12/2012 </date>
    ''' <param name="IdProc">
    ''' Entrada-> Long ; determinates the record forfilter table in SQL</param>
    Public Function Read_EscalaoTaxaProcesso(ByVal IdProc As Long) As Long
        Dim sSQL As String
        Dim cSQLT As New clsSQLT
        Dim dr As SqlClient.SqlDataReader

        Read_EscalaoTaxaProcesso = 0
        Try

            ' Finds the ESCALOES_TAXAS row whose ID_DESC_T_PRO matches a type that PROTIPOS
            ' assigns to the process. If the process has several types, several rows can match,
            ' and only the first one read is returned.
            sSQL = "SELECT ESCALOES_TAXAS.ID_ETAXA " & _
                        "FROM ESCALOES_TAXAS WITH (NOLOCK) " & _
                        "inner join PROTIPOS on ESCALOES_TAXAS.ID_DESC_T_PRO=PROTIPOS.ID_DESC_T " & _
                        "WHERE PROTIPOS.ID_PROC=" & IdProc

            cSQLT.Go_SqlOpenConnection(_SQLConnectionString)
            If cSQLT.dbConnection.State = ConnectionState.Open Then
                If cSQLT.Go_SqlCreateCommand(False) Then

                    dr = cSQLT.Go_ExecuteCommand(sSQL, clsSQLT.sExecuteType.READER)

                    If cSQLT.ErrorNumber = 0 Then

                        If dr.HasRows = True Then
                            dr.Read()
                            ' ID_ETAXA is returned as a Long, which makes it usable as the idTaxa
                            ' argument of the value reads further down, where it becomes part of a
                            ' column name.
                            Read_EscalaoTaxaProcesso = dr.Item("ID_ETAXA")
                        End If
                        dr.Close()
                    Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                    End If
                    cSQLT.Go_SqlCloseCommand(False)
                Else
                    Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                End If
                cSQLT.Go_SqlCloseConnection()
            Else
                Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
            End If

        Catch ex As Exception
            Call WriteLog(_logPath, ex.ToString)
        Finally
            cSQLT.Go_SqlCloseCommand(False)
            cSQLT.Go_SqlCloseConnection()
            cSQLT = Nothing
        End Try

    End Function

    ''' <summary>   
    ''' send REQUEST through SQL; to perform a READ [Capa Dados]; </summary>
    ''' <date>      06/12/2012 </date>
    ''' <param name="IdPasta">
    ''' Entrada-> Long ; determinates the record forfilter table in SQL</param>
    Public Function Read_EscalaoTaxaPasta(ByVal Idpasta As Long) As Long
        Dim sSQL As String
        Dim cSQLT As New clsSQLT
        Dim dr As SqlClient.SqlDataReader

        Read_EscalaoTaxaPasta = 0
        Try

            ' Same as Read_EscalaoTaxaProcesso, but the match runs from
            ' ESCALOES_TAXAS.ID_DESC_T_PAS to the types listed for the folder in PASTIPOS.
            sSQL = "SELECT ESCALOES_TAXAS.ID_ETAXA " & _
                        "FROM ESCALOES_TAXAS WITH (NOLOCK) " & _
                        "inner join PASTIPOS on ESCALOES_TAXAS.ID_DESC_T_PAS=PASTIPOS.ID_DESC_T " & _
                        "WHERE PASTIPOS.ID_PASTA=" & Idpasta

            cSQLT.Go_SqlOpenConnection(_SQLConnectionString)
            If cSQLT.dbConnection.State = ConnectionState.Open Then
                If cSQLT.Go_SqlCreateCommand(False) Then

                    dr = cSQLT.Go_ExecuteCommand(sSQL, clsSQLT.sExecuteType.READER)

                    If cSQLT.ErrorNumber = 0 Then

                        If dr.HasRows = True Then
                            dr.Read()
                            Read_EscalaoTaxaPasta = dr.Item("ID_ETAXA")
                        End If
                        dr.Close()
                    Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                    End If
                    cSQLT.Go_SqlCloseCommand(False)
                Else
                    Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                End If
                cSQLT.Go_SqlCloseConnection()
            Else
                Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
            End If

        Catch ex As Exception
            Call WriteLog(_logPath, ex.ToString)
        Finally
            cSQLT.Go_SqlCloseCommand(False)
            cSQLT.Go_SqlCloseConnection()
            cSQLT = Nothing
        End Try

    End Function

    ''' <summary>   
    ''' send REQUEST through SQL; to perform a READ [Capa Dados]; </summary>
    ''' <date>      06/12/2012 </date>
    ''' <param name="IdCliente">
    ''' Entrada-> Long ; determinates the record forfilter table in SQL</param>
    Public Function Read_EscalaoTaxaCliente(ByVal IdCliente As Long) As Long
        Dim sSQL As String
        Dim cSQLT As New clsSQLT
        Dim dr As SqlClient.SqlDataReader

        Read_EscalaoTaxaCliente = 0
        Try

            ' Same as the folder and process versions, but through ESCALOES_TAXAS.ID_DESC_T_CLI
            ' and the types listed for the client in CLITIPOS.
            sSQL = "SELECT ESCALOES_TAXAS.ID_ETAXA " & _
                        "FROM ESCALOES_TAXAS WITH (NOLOCK) " & _
                        "inner join CLITIPOS on ESCALOES_TAXAS.ID_DESC_T_CLI=CLITIPOS.ID_DESC_T " & _
                        "WHERE CLITIPOS.ID_CLIENTE=" & IdCliente

            cSQLT.Go_SqlOpenConnection(_SQLConnectionString)
            If cSQLT.dbConnection.State = ConnectionState.Open Then
                If cSQLT.Go_SqlCreateCommand(False) Then

                    dr = cSQLT.Go_ExecuteCommand(sSQL, clsSQLT.sExecuteType.READER)

                    If cSQLT.ErrorNumber = 0 Then

                        If dr.HasRows = True Then
                            dr.Read()
                            Read_EscalaoTaxaCliente = dr.Item("ID_ETAXA")
                        End If
                        dr.Close()
                    Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                    End If
                    cSQLT.Go_SqlCloseCommand(False)
                Else
                    Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                End If
                cSQLT.Go_SqlCloseConnection()
            Else
                Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
            End If

        Catch ex As Exception
            Call WriteLog(_logPath, ex.ToString)
        Finally
            cSQLT.Go_SqlCloseCommand(False)
            cSQLT.Go_SqlCloseConnection()
            cSQLT = Nothing
        End Try

    End Function

    ''' <summary>   
    ''' send REQUEST through SQL; to perform a READ [Capa Dados]; </summary>
    ''' <date>      06/12/2012 </date>
    ''' <param name="IdPasta">
    ''' Entrada-> Long ; determinates the record forfilter table in SQL</param>
    Public Function Read_EscalaoAreaPasta(ByVal IdPasta As Long) As Long
        Dim sSQL As String
        Dim cSQLT As New clsSQLT
        Dim dr As SqlClient.SqlDataReader

        Read_EscalaoAreaPasta = 0
        Try

            ' Reads the ESCALOES_PAS column of the folder row itself rather than a linked table; 0
            ' when the folder does not exist or the value cannot be converted.
            sSQL = "SELECT ESCALOES_PAS " & _
                        "FROM PASTAS WITH (NOLOCK) " & _
                        "WHERE ID_PASTA=" & IdPasta
            cSQLT.Go_SqlOpenConnection(_SQLConnectionString)
            If cSQLT.dbConnection.State = ConnectionState.Open Then
                If cSQLT.Go_SqlCreateCommand(False) Then

                    dr = cSQLT.Go_ExecuteCommand(sSQL, clsSQLT.sExecuteType.READER)

                    If cSQLT.ErrorNumber = 0 Then

                        If dr.HasRows = True Then
                            dr.Read()
                            Read_EscalaoAreaPasta = dr.Item("ESCALOES_PAS")
                        End If
                        dr.Close()
                    Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                    End If
                    cSQLT.Go_SqlCloseCommand(False)
                Else
                    Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                End If
                cSQLT.Go_SqlCloseConnection()
            Else
                Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
            End If

        Catch ex As Exception
            Call WriteLog(_logPath, ex.ToString)
        Finally
            cSQLT.Go_SqlCloseCommand(False)
            cSQLT.Go_SqlCloseConnection()
            cSQLT = Nothing
        End Try

    End Function

    ''' <summary>   
    ''' send REQUEST through SQL; to perform a READ [Capa Dados]; </summary>
    ''' <date>      06/12/2012 </date>
    ''' <param name="IdCliente">
    ''' Entrada-> Long ; determinates the record forfilter table in SQL</param>
    Public Function Read_EscalaoAreaCliente(ByVal IdCliente As Long) As Long
        Dim sSQL As String
        Dim cSQLT As New clsSQLT
        Dim dr As SqlClient.SqlDataReader

        Read_EscalaoAreaCliente = 0
        Try

            ' Client counterpart of Read_EscalaoAreaPasta, reading the ESCALOES_CLI column of the
            ' CLIENTES row.
            sSQL = "SELECT ESCALOES_CLI " & _
                        "FROM CLIENTES WITH (NOLOCK) " & _
                        "WHERE ID_CLIENTE=" & IdCliente
            cSQLT.Go_SqlOpenConnection(_SQLConnectionString)
            If cSQLT.dbConnection.State = ConnectionState.Open Then
                If cSQLT.Go_SqlCreateCommand(False) Then

                    dr = cSQLT.Go_ExecuteCommand(sSQL, clsSQLT.sExecuteType.READER)

                    If cSQLT.ErrorNumber = 0 Then

                        If dr.HasRows = True Then
                            dr.Read()
                            Read_EscalaoAreaCliente = dr.Item("ESCALOES_CLI")
                        End If
                        dr.Close()
                    Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                    End If
                    cSQLT.Go_SqlCloseCommand(False)
                Else
                    Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                End If
                cSQLT.Go_SqlCloseConnection()
            Else
                Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
            End If

        Catch ex As Exception
            Call WriteLog(_logPath, ex.ToString)
        Finally
            cSQLT.Go_SqlCloseCommand(False)
            cSQLT.Go_SqlCloseConnection()
            cSQLT = Nothing
        End Try

    End Function

    ''' <summary>   
    ''' send REQUEST through SQL; to perform a READ [Capa Dados]; </summary>
    ''' <date>      06/12/2012 </date>
    ''' <param name="idTaxa">
    ''' Entrada-> Long ; determinates the record forfilter table in SQL</param>
    ''' <param name="idEscalao">
    ''' Entrada-> Long ; determinates the record forfilter table in SQL</param>
    Public Function Read_EscalaoValorServer(ByVal idTaxa As Long, ByVal idEscalao As Long) As Long
        Dim sSQL As String
        Dim cSQLT As New clsSQLT
        Dim dr As SqlClient.SqlDataReader

        Read_EscalaoValorServer = 0

        Try

            ' The rate column is chosen by appending idTaxa to TARIFA. For example idTaxa = 3 and
            ' idEscalao = 5 build SELECT TARIFA3 FROM ESCALOES WITH (NOLOCK) WHERE numero=5. An
            ' idTaxa with no matching column makes the server reject the query; that is logged and
            ' 0 is returned.
            sSQL = "SELECT TARIFA" & idTaxa & " " & _
                        "FROM ESCALOES WITH (NOLOCK) " & _
                        "WHERE numero=" & idEscalao

            cSQLT.Go_SqlOpenConnection(_SQLConnectionString)
            If cSQLT.dbConnection.State = ConnectionState.Open Then
                If cSQLT.Go_SqlCreateCommand(False) Then

                    dr = cSQLT.Go_ExecuteCommand(sSQL, clsSQLT.sExecuteType.READER)

                    If cSQLT.ErrorNumber = 0 Then

                        If dr.HasRows = True Then
                            dr.Read()
                            ' The same built name is used to read the value. It is converted
                            ' implicitly to Long, so a fractional rate is rounded to a whole
                            ' number, with ties going to the even neighbour: 12.5 becomes 12 and
                            ' 13.5 becomes 14.
                            Read_EscalaoValorServer = dr.Item("TARIFA" & idTaxa)
                        End If
                        dr.Close()
                    Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                    End If
                    cSQLT.Go_SqlCloseCommand(False)
                Else
                    Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                End If
                cSQLT.Go_SqlCloseConnection()
            Else
                Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
            End If

        Catch ex As Exception
            Call WriteLog(_logPath, ex.ToString)
        Finally
            cSQLT.Go_SqlCloseCommand(False)
            cSQLT.Go_SqlCloseConnection()
            cSQLT = Nothing
        End Try

    End Function

    ''' <summary>   
    ''' send REQUEST through SQL; to perform a READ [Capa Dados]; </summary>
    ''' <date>      06/12/2012 </date>
    ''' <param name="idTaxa">
    ''' Entrada-> Long ; determinates the record forfilter table in SQL</param>
    ''' <param name="idEscalao">
    ''' Entrada-> Long ; determinates the record forfilter table in SQL</param>
    ''' <param name="IdPasta">
    ''' Entrada-> Long ; determinates the record forfilter table in SQL</param>
    ''' <param name="IdCliente">
    ''' Entrada-> Long ; determinates the record forfilter table in SQL</param>
    Public Function Read_EscalaoValorPastaCliente(ByVal idTaxa As Long, ByVal idEscalao As Long, ByVal IdPasta As Long, ByVal IdCliente As Long) As Long
        Dim sSQL As String
        Dim cSQLT As New clsSQLT
        Dim dr As SqlClient.SqlDataReader

        Read_EscalaoValorPastaCliente = 0

        Try

            ' Uses the same column naming as Read_EscalaoValorServer, but on ESCALOES_CLI,
            ' filtered by folder when IdPasta > 0 and by client otherwise. For example IdPasta =
            ' 0, IdCliente = 7, idTaxa = 2 and idEscalao = 1 build SELECT TARIFA2 FROM
            ' ESCALOES_CLI WITH (NOLOCK) WHERE numero=1 AND ID_CLIENTE =7. IIf evaluates both
            ' branches, which here are just strings.
            sSQL = "SELECT TARIFA" & idTaxa & " " & _
                        "FROM ESCALOES_CLI WITH (NOLOCK) " & _
                        "WHERE numero=" & idEscalao & " " & _
                                IIf(IdPasta > 0,
                                    "AND ID_PASTA =" & IdPasta,
                                    "AND ID_CLIENTE =" & IdCliente)

            cSQLT.Go_SqlOpenConnection(_SQLConnectionString)
            If cSQLT.dbConnection.State = ConnectionState.Open Then
                If cSQLT.Go_SqlCreateCommand(False) Then

                    dr = cSQLT.Go_ExecuteCommand(sSQL, clsSQLT.sExecuteType.READER)

                    If cSQLT.ErrorNumber = 0 Then

                        If dr.HasRows = True Then
                            dr.Read()
                            ' When no row matches the tier and folder or client, the result stays
                            ' 0. That lets a caller see that no specific rate is stored, though a
                            ' stored 0 looks the same.
                            Read_EscalaoValorPastaCliente = dr.Item("TARIFA" & idTaxa)
                        End If
                        dr.Close()
                    Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                    End If
                    cSQLT.Go_SqlCloseCommand(False)
                Else
                    Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                End If
                cSQLT.Go_SqlCloseConnection()
            Else
                Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
            End If

        Catch ex As Exception
            Call WriteLog(_logPath, ex.ToString)
        Finally
            cSQLT.Go_SqlCloseCommand(False)
            cSQLT.Go_SqlCloseConnection()
            cSQLT = Nothing
        End Try

    End Function

#End Region

    ''' <summary>
    ''' Same query and result rules as Read_MetodosCalculo_lst: the full T_VALOR list ordered by
    ''' ID_TIPO as a DataTable, or Nothing on failure.
    ''' </summary>
    Public Function Read_lst_MetodosCalculo() As DataTable
        Dim sSQL As String
        Dim cDT As New DataTable
        Dim cSQLT As New clsSQLT
        Dim dr As SqlClient.SqlDataReader

        Read_lst_MetodosCalculo = Nothing

        Try

            sSQL = "SELECT ID_TIPO, DES" & _
                    " FROM T_VALOR" & _
                   " ORDER BY ID_TIPO"


            cSQLT.Go_SqlOpenConnection(_SQLConnectionString)
            If cSQLT.dbConnection.State = ConnectionState.Open Then
                If cSQLT.Go_SqlCreateCommand(False) Then

                    dr = cSQLT.Go_ExecuteCommand(sSQL, clsSQLT.sExecuteType.READER)

                    If cSQLT.ErrorNumber = 0 Then

                        cDT.Load(dr)
                        Read_lst_MetodosCalculo = cDT

                        dr.Close()
                    Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                    End If
                    cSQLT.Go_SqlCloseCommand(False)

                Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                End If
                cSQLT.Go_SqlCloseConnection()
            Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
            End If

        Catch ex As Exception
            Call WriteLog(_logPath, ex.ToString)
        Finally
            cSQLT.Go_SqlCloseCommand()
            cSQLT.Go_SqlCloseConnection()
            cSQLT = Nothing
        End Try

    End Function

#Region "PRINCIPAIS"

    ''' <summary>
    ''' Lists the cost lines linked to one DET record. Only cValoresFind.IdDet is read from the
    ''' filter object, and the result is Nothing on failure, or a table that may be empty.
    ''' </summary>
    Public Function Read_lst_Valores(ByVal cValoresFind As MileVex.o.VO.clsValores_VO.clsValoresFind_VO) As DataTable
        Dim sSQL As String
        Dim cDT As New DataTable
        Dim cSQLT As New clsSQLT
        Dim dr As SqlClient.SqlDataReader

        Read_lst_Valores = Nothing

        Try

            ' Data is rendered with SQL Server style 111 (yyyy/mm/dd); that text sorts in date
            ' order, so ORDER BY DATA is chronological whether it binds to the alias or the
            ' column. CUSTOAUX is joined on both ID_CUSTO and TIPO, and TIPO = 2 is required, so
            ' only the rows the write methods fill from the Cobrar fields appear. A cost missing
            ' its CUSTOAUX, R_DET_CU or T_MOV row is dropped by the inner joins.
            sSQL = "SELECT " & _
                       "custos.ID_CUSTO, " & _
                        "CONVERT(VARCHAR(10), Data, 111) Data , " & _
                       "CUSTOS.ID_T_MOV , " & _
                       "T_MOV.DES Tipo , " & _
                        "R_DET_CU.DES, " & _
                        "VALOR, " & _
                        "QT, " & _
                        "DURACAOTOTAL, " & _
                        "VALORTOTAL " & _
                    "FROM CUSTOS " & _
                    "INNER JOIN CUSTOAUX ON (CUSTOS.ID_CUSTO = CUSTOAUX.ID_CUSTO And CUSTOS.TIPO = CUSTOAUX.TIPO) " & _
                    "INNER JOIN R_DET_CU ON (CUSTOS.ID_CUSTO = R_DET_CU.ID_CUSTO) " & _
                    "inner join t_mov on CUSTOS.ID_T_MOV = T_MOV.ID_T_MOV " & _
                    "where CUSTOS.TIPO = 2 And R_DET_CU.ID_DET = " & cValoresFind.IdDet & _
                    " ORDER BY DATA, ID_CUSTO "

            cSQLT.Go_SqlOpenConnection(_SQLConnectionString)
            If cSQLT.dbConnection.State = ConnectionState.Open Then
                If cSQLT.Go_SqlCreateCommand(False) Then

                    dr = cSQLT.Go_ExecuteCommand(sSQL, clsSQLT.sExecuteType.READER)

                    If cSQLT.ErrorNumber = 0 Then

                        cDT.Load(dr)
                        Read_lst_Valores = cDT

                        dr.Close()
                    Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                    End If
                    cSQLT.Go_SqlCloseCommand(False)
                Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                End If
                cSQLT.Go_SqlCloseConnection()
            Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
            End If

        Catch ex As Exception
            Call WriteLog(_logPath, ex.ToString)
        Finally
            cSQLT.Go_SqlCloseCommand()
            cSQLT.Go_SqlCloseConnection()
            cSQLT = Nothing
        End Try

    End Function

    ''' <summary> recebe LIST de TIPOS de MOVIMENTOS a partir da tabela T_MOV</summary>
    Public Function Read_TMOV_lst() As DataTable
        ' Loads the movement types from T_MOV (ID_T_MOV, DES) ordered by id. As with the other
        ' list reads, it returns Nothing rather than an empty table when anything fails.
        Dim sSQL As String
        Dim cDT As New DataTable
        Dim cSQLT As New clsSQLT
        Dim dr As SqlClient.SqlDataReader

        Read_TMOV_lst = Nothing

        Try

            sSQL = "SELECT ID_T_MOV, DES" & _
                    " FROM T_MOV" & _
                   " ORDER BY ID_T_MOV"


            cSQLT.Go_SqlOpenConnection(_SQLConnectionString)
            If cSQLT.dbConnection.State = ConnectionState.Open Then
                If cSQLT.Go_SqlCreateCommand(False) Then

                    dr = cSQLT.Go_ExecuteCommand(sSQL, clsSQLT.sExecuteType.READER)

                    If cSQLT.ErrorNumber = 0 Then

                        cDT.Load(dr)
                        Read_TMOV_lst = cDT

                        dr.Close()
                    Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                    End If
                    cSQLT.Go_SqlCloseCommand(False)

                Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                End If
                cSQLT.Go_SqlCloseConnection()
            Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
            End If

        Catch ex As Exception
            Call WriteLog(_logPath, ex.ToString)
        Finally
            cSQLT.Go_SqlCloseCommand()
            cSQLT.Go_SqlCloseConnection()
            cSQLT = Nothing
        End Try

    End Function


#End Region

    ''' <summary>
    ''' Creates one cost as two CUSTOS rows that share a newly drawn ID_CUSTO, inside one
    ''' transaction. The TIPO 2 row gets the Cobrar fields and the TIPO 1 row gets the Custo fields.
    ''' The function returns the new id after both inserts commit, and 0 otherwise.
    ''' </summary>
    Public Function Write_CUSTOS(ByVal cValoresData_VO As MileVex.o.VO.clsValores_VO.clsValoresData_VO) As Long
        Dim sSQL As String
        Dim cSQLT As New clsSQLT

        ' 0 means nothing was committed. The id is assigned only after the commit, so a caller
        ' that receives a positive value can rely on both rows existing.
        Write_CUSTOS = 0

        Try

            sSQL = ""

            cSQLT.Go_SqlOpenConnection(_SQLConnectionString)
            If cSQLT.dbConnection.State = ConnectionState.Open Then
                ' True opens the command with a transaction, which is why the branch below ends in
                ' Go_SqlCommitTransaction or Go_SqlRollBackTransaction; the inserts are not
                ' visible as committed until then.
                If cSQLT.Go_SqlCreateCommand(True) Then
                    Dim IdCusto As Long
                    ' Both rows receive the same movement id taken from CustoIdMov. This method
                    ' does not create the MOV row; Read_IdMOV_lst later reads this column back for
                    ' ids greater than 0.
                    Dim IdMovCusto As Long = cValoresData_VO.CustoIdMov
                    Dim tSucess As Boolean

                    'nova cobranca
                    If cValoresData_VO.IdCusto = 0 Then
                        ' Only a cost whose IdCusto is 0 is inserted. For any other IdCusto the
                        ' block is skipped, tSucess keeps its default False, the transaction is
                        ' rolled back and 0 is returned. The new id comes from Go_GetNextValue on
                        ' CUSTOS.ID_CUSTO, called inside the transaction.
                        IdCusto = cSQLT.Go_GetNextValue("CUSTOS", "ID_CUSTO", "+")

                        sSQL = "INSERT INTO CUSTOS (ID_CUSTO, TIPO,ID_TEMPO, ID_MOV, ID_T_MOV, VALOR, FIXO, IVA, DATA, ID_PASTA, ID_CLIENTE, DURACAOTOTAL, VALORTOTAL, DATAHORA) " & _
                           "VALUES (@ID_CUSTO, @TIPO, @ID_TEMPO, @ID_MOV, @ID_T_MOV, @VALOR, @FIXO, @IVA, @DATA, @ID_PASTA, @ID_CLIENTE, @DURACAOTOTAL, @VALORTOTAL, @DATAHORA )"

                        ' The insert is attempted only when Go_GetNextValue produced a positive
                        ' id.
                        If IdCusto > 0 Then

                            ' Clearing first keeps parameters from an earlier statement on the
                            ' same command out of this insert. The second insert below depends on
                            ' the same reset, because it reuses every parameter name.
                            cSQLT.dbcommand.Parameters.Clear()
                            cSQLT.dbcommand.Parameters.AddWithValue("@ID_CUSTO", IdCusto)
                            ' TIPO 2 is the row built from the Cobrar values: value, fixed part,
                            ' IVA, total duration, total value and timestamp. Read_lst_Valores
                            ' filters on this TIPO. ID_TEMPO is written as 0.
                            cSQLT.dbcommand.Parameters.AddWithValue("@TIPO", 2)
                            cSQLT.dbcommand.Parameters.AddWithValue("@ID_TEMPO", 0)
                            cSQLT.dbcommand.Parameters.AddWithValue("@ID_MOV", IdMovCusto)
                            cSQLT.dbcommand.Parameters.AddWithValue("@VALOR", cValoresData_VO.CobrarValor)
                            cSQLT.dbcommand.Parameters.AddWithValue("@ID_T_MOV", cValoresData_VO.IdTMov)
                            cSQLT.dbcommand.Parameters.AddWithValue("@FIXO", cValoresData_VO.CobrarFixo)
                            cSQLT.dbcommand.Parameters.AddWithValue("@IVA", cValoresData_VO.CobrarIVA)
                            cSQLT.dbcommand.Parameters.AddWithValue("@DATA", cValoresData_VO.Data)
                            cSQLT.dbcommand.Parameters.AddWithValue("@ID_PASTA", cValoresData_VO.IdPasta)
                            cSQLT.dbcommand.Parameters.AddWithValue("@ID_CLIENTE", cValoresData_VO.IdCliente)
                            cSQLT.dbcommand.Parameters.AddWithValue("@DURACAOTOTAL", cValoresData_VO.CobrarDuracaoTotal)
                            cSQLT.dbcommand.Parameters.AddWithValue("@VALORTOTAL", cValoresData_VO.CobrarValorTotal)
                            cSQLT.dbcommand.Parameters.AddWithValue("@DATAHORA", cValoresData_VO.CobrarDataHora)

                            cSQLT.Go_ExecuteCommand(sSQL, clsSQLT.sExecuteType.EXECUTE)
                        End If

                        ' The error code of the first insert decides whether the second row is
                        ' attempted at all; a failed first insert goes straight to the rollback
                        ' below.
                        If cSQLT.ErrorNumber = 0 Then : tSucess = True
                        Else : tSucess = False
                        End If

                        If tSucess = True Then

                            sSQL = "INSERT INTO CUSTOS (ID_CUSTO, TIPO,ID_TEMPO, ID_MOV, ID_T_MOV, VALOR, FIXO, IVA, DATA, ID_PASTA, ID_CLIENTE, DURACAOTOTAL, VALORTOTAL, DATAHORA) " & _
                                   "VALUES (@ID_CUSTO, @TIPO, @ID_TEMPO, @ID_MOV, @ID_T_MOV, @VALOR, @FIXO, @IVA, @DATA, @ID_PASTA, @ID_CLIENTE, @DURACAOTOTAL, @VALORTOTAL, @DATAHORA )"

                            If IdCusto > 0 Then

                                cSQLT.dbcommand.Parameters.Clear()
                                cSQLT.dbcommand.Parameters.AddWithValue("@ID_CUSTO", IdCusto)
                                ' The TIPO 1 row carries the Custo values. SqlClient binds
                                ' parameters by name, so adding @VALOR before @ID_MOV here, in a
                                ' different order from the first insert, does not change what is
                                ' stored.
                                cSQLT.dbcommand.Parameters.AddWithValue("@TIPO", 1)
                                cSQLT.dbcommand.Parameters.AddWithValue("@ID_TEMPO", 0)
                                cSQLT.dbcommand.Parameters.AddWithValue("@VALOR", cValoresData_VO.CustoValor)
                                cSQLT.dbcommand.Parameters.AddWithValue("@ID_MOV", IdMovCusto)
                                cSQLT.dbcommand.Parameters.AddWithValue("@ID_T_MOV", cValoresData_VO.IdTMov)
                                cSQLT.dbcommand.Parameters.AddWithValue("@FIXO", cValoresData_VO.CustoFixo)
                                cSQLT.dbcommand.Parameters.AddWithValue("@IVA", cValoresData_VO.CustoIVA)
                                cSQLT.dbcommand.Parameters.AddWithValue("@DATA", cValoresData_VO.Data)
                                cSQLT.dbcommand.Parameters.AddWithValue("@ID_PASTA", cValoresData_VO.IdPasta)
                                cSQLT.dbcommand.Parameters.AddWithValue("@ID_CLIENTE", cValoresData_VO.IdCliente)
                                cSQLT.dbcommand.Parameters.AddWithValue("@DURACAOTOTAL", cValoresData_VO.CustoDuracaoTotal)
                                cSQLT.dbcommand.Parameters.AddWithValue("@VALORTOTAL", cValoresData_VO.CustoValorTotal)
                                cSQLT.dbcommand.Parameters.AddWithValue("@DATAHORA", cValoresData_VO.CustoDataHora)

                                cSQLT.Go_ExecuteCommand(sSQL, clsSQLT.sExecuteType.EXECUTE)

                                If cSQLT.ErrorNumber = 0 Then : tSucess = True
                                Else : tSucess = False
                                End If
                            End If
                        End If
                    End If

                    ' The commit happens only when the last checked step succeeded; a failure on
                    ' either insert rolls back both, so no single row of the pair is left behind.
                    ' For example, if the first insert succeeds and the second reports an error,
                    ' the first is rolled back and 0 is returned.
                    If tSucess = True Then
                        cSQLT.Go_SqlCommitTransaction()
                        Write_CUSTOS = IdCusto
                    Else : cSQLT.Go_SqlRollBackTransaction()
                    End If

                    cSQLT.Go_SqlCloseCommand(False)

                Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                End If

            End If

        Catch ex As Exception
            Call WriteLog(_logPath, ex.ToString)
        Finally

            ' This close runs on every exit, including an exception thrown between the two
            ' inserts, after which neither the commit nor the id assignment has run and the result
            ' is still 0.
            cSQLT.Go_SqlCloseCommand(False)
            cSQLT.Go_SqlCloseConnection()
            cSQLT = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Adds the two CUSTOAUX rows of an existing cost in one transaction. TIPO 2 gets the CobrarAux
    ''' quantity, total and timestamp, and TIPO 1 gets the CustoAux ones; FACTURADO and EXECUTADO
    ''' are the same for both. The TIPO values pair with the CUSTOS rows from Write_CUSTOS through
    ''' the ID_CUSTO plus TIPO join in Read_lst_Valores.
    ''' </summary>
    Public Function Write_CUSTOAUX(ByVal cValoresData_VO As MileVex.o.VO.clsValores_VO.clsValoresData_VO) As Long
        Dim sSQL As String
        Dim cSQLT As New clsSQLT

        Write_CUSTOAUX = 0

        Try

            sSQL = ""

            cSQLT.Go_SqlOpenConnection(_SQLConnectionString)
            If cSQLT.dbConnection.State = ConnectionState.Open Then
                If cSQLT.Go_SqlCreateCommand(True) Then
                    Dim IdMovCusto As Long
                    Dim tSucess As Boolean

                    'nova cobranca
                    If cValoresData_VO.IdCusto > 0 Then

                        ' Runs only when IdCusto > 0, for example with an id returned by
                        ' Write_CUSTOS. With 0 nothing is inserted, tSucess stays False, the
                        ' transaction is rolled back and 0 is returned.
                        sSQL = "INSERT INTO CUSTOAUX (ID_CUSTO, TIPO,ID_TEMPO, QT, TOTAL, FACTURADO, EXECUTADO, DATAHORA) " & _
                                   "VALUES (@ID_CUSTO, @TIPO, @ID_TEMPO, @QT, @TOTAL, @FACTURADO, @EXECUTADO, @DATAHORA )"

                        cSQLT.dbcommand.Parameters.Clear()
                        cSQLT.dbcommand.Parameters.AddWithValue("@ID_CUSTO", cValoresData_VO.IdCusto)
                        cSQLT.dbcommand.Parameters.AddWithValue("@TIPO", 2)
                        cSQLT.dbcommand.Parameters.AddWithValue("@ID_TEMPO", 0)
                        cSQLT.dbcommand.Parameters.AddWithValue("@QT", cValoresData_VO.CobrarAuxQT)
                        cSQLT.dbcommand.Parameters.AddWithValue("@TOTAL", cValoresData_VO.CobrarAuxTotal)
                        cSQLT.dbcommand.Parameters.AddWithValue("@FACTURADO", cValoresData_VO.AuxFacturado)
                        cSQLT.dbcommand.Parameters.AddWithValue("@EXECUTADO", cValoresData_VO.AuxExecutado)
                        cSQLT.dbcommand.Parameters.AddWithValue("@DATAHORA", cValoresData_VO.CobrarAuxDataHora)

                        cSQLT.Go_ExecuteCommand(sSQL, clsSQLT.sExecuteType.EXECUTE)

                        ' The TIPO 1 insert is attempted only after the TIPO 2 insert reported
                        ' ErrorNumber 0, so a first failure skips straight to the rollback.
                        If cSQLT.ErrorNumber = 0 Then : tSucess = True
                        Else : tSucess = False
                        End If

                        If tSucess = True Then

                            sSQL = "INSERT INTO CUSTOAUX (ID_CUSTO, TIPO,ID_TEMPO, QT, TOTAL, FACTURADO, EXECUTADO, DATAHORA) " & _
                                   "VALUES (@ID_CUSTO, @TIPO, @ID_TEMPO, @QT, @TOTAL, @FACTURADO, @EXECUTADO, @DATAHORA )"

                            cSQLT.dbcommand.Parameters.Clear()
                            cSQLT.dbcommand.Parameters.AddWithValue("@ID_CUSTO", cValoresData_VO.IdCusto)
                            cSQLT.dbcommand.Parameters.AddWithValue("@TIPO", 1)
                            cSQLT.dbcommand.Parameters.AddWithValue("@ID_TEMPO", 0)
                            cSQLT.dbcommand.Parameters.AddWithValue("@QT", cValoresData_VO.CustoAuxQT)
                            cSQLT.dbcommand.Parameters.AddWithValue("@TOTAL", cValoresData_VO.CustoAuxTotal)
                            cSQLT.dbcommand.Parameters.AddWithValue("@FACTURADO", cValoresData_VO.AuxFacturado)
                            cSQLT.dbcommand.Parameters.AddWithValue("@EXECUTADO", cValoresData_VO.AuxExecutado)
                            cSQLT.dbcommand.Parameters.AddWithValue("@DATAHORA", cValoresData_VO.CustoAuxDataHora)

                            cSQLT.Go_ExecuteCommand(sSQL, clsSQLT.sExecuteType.EXECUTE)

                            If cSQLT.ErrorNumber = 0 Then : tSucess = True
                            Else : tSucess = False
                            End If
                        End If
                    End If

                    ' On commit the caller's own IdCusto is returned, not a new id, because these
                    ' rows hang off an existing cost.
                    If tSucess = True Then
                        cSQLT.Go_SqlCommitTransaction()
                        Write_CUSTOAUX = cValoresData_VO.IdCusto
                    Else : cSQLT.Go_SqlRollBackTransaction()
                    End If

                    cSQLT.Go_SqlCloseCommand(False)

                Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                End If

            End If

        Catch ex As Exception
            Call WriteLog(_logPath, ex.ToString)
        Finally

            cSQLT.Go_SqlCloseCommand(False)
            cSQLT.Go_SqlCloseConnection()
            cSQLT = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Stores the two CUSTOS_EXT rows of an existing cost, with TIPO 2 from the CobrarExt fields
    ''' and TIPO 1 from the CustoExt fields. Each row holds a final value, ID_DEFREGMON, a
    ''' conversion value and a total. It uses the same all-or-nothing transaction as Write_CUSTOAUX.
    ''' </summary>
    Public Function Write_CUSTOS_EXT(ByVal cValoresData_VO As MileVex.o.VO.clsValores_VO.clsValoresData_VO) As Long
        Dim sSQL As String
        Dim cSQLT As New clsSQLT

        Write_CUSTOS_EXT = 0

        Try

            sSQL = ""

            cSQLT.Go_SqlOpenConnection(_SQLConnectionString)
            If cSQLT.dbConnection.State = ConnectionState.Open Then
                If cSQLT.Go_SqlCreateCommand(True) Then
                    Dim IdMovCusto As Long
                    Dim tSucess As Boolean

                    'nova cobranca
                    If cValoresData_VO.IdCusto > 0 Then

                        ' IdCusto must be positive; otherwise no insert runs, the transaction is
                        ' rolled back and 0 is returned.
                        sSQL = "INSERT INTO CUSTOS_EXT (ID_CUSTO, TIPO,VALOR,ID_DEFREGMON, VALORCONVERSAO,VALORTOTAL) " & _
                                   "VALUES (@ID_CUSTO, @TIPO, @VALOR, @ID_DEFREGMON, @VALORCONVERSAO, @VALORTOTAL )"

                        cSQLT.dbcommand.Parameters.Clear()
                        cSQLT.dbcommand.Parameters.AddWithValue("@ID_CUSTO", cValoresData_VO.IdCusto)
                        cSQLT.dbcommand.Parameters.AddWithValue("@TIPO", 2)
                        cSQLT.dbcommand.Parameters.AddWithValue("@ID_TEMPO", 0)
                        cSQLT.dbcommand.Parameters.AddWithValue("@VALOR", cValoresData_VO.CobrarExtValorFinal)
                        cSQLT.dbcommand.Parameters.AddWithValue("@ID_DEFREGMON", cValoresData_VO.CobrarExtIdDefRegMon)
                        cSQLT.dbcommand.Parameters.AddWithValue("@VALORCONVERSAO", cValoresData_VO.CobrarExtValorConversao)
                        cSQLT.dbcommand.Parameters.AddWithValue("@VALORTOTAL", cValoresData_VO.CobrarExtValorTotal)


                        cSQLT.Go_ExecuteCommand(sSQL, clsSQLT.sExecuteType.EXECUTE)

                        ' A failed TIPO 2 insert skips the TIPO 1 insert and leads to the
                        ' rollback, so the pair is written together or not at all.
                        If cSQLT.ErrorNumber = 0 Then : tSucess = True
                        Else : tSucess = False
                        End If

                        If tSucess = True Then

                            sSQL = "INSERT INTO CUSTOS_EXT (ID_CUSTO, TIPO,VALOR,ID_DEFREGMON, VALORCONVERSAO,VALORTOTAL) " & _
                                   "VALUES (@ID_CUSTO, @TIPO, @VALOR, @ID_DEFREGMON, @VALORCONVERSAO, @VALORTOTAL )"

                            cSQLT.dbcommand.Parameters.Clear()
                            cSQLT.dbcommand.Parameters.AddWithValue("@ID_CUSTO", cValoresData_VO.IdCusto)
                            cSQLT.dbcommand.Parameters.AddWithValue("@TIPO", 1)
                            cSQLT.dbcommand.Parameters.AddWithValue("@ID_TEMPO", 0)
                            cSQLT.dbcommand.Parameters.AddWithValue("@VALOR", cValoresData_VO.CustoExtValorFinal)
                            cSQLT.dbcommand.Parameters.AddWithValue("@ID_DEFREGMON", cValoresData_VO.CustoExtIdDefRegMon)
                            cSQLT.dbcommand.Parameters.AddWithValue("@VALORCONVERSAO", cValoresData_VO.CustoExtValorConversao)
                            cSQLT.dbcommand.Parameters.AddWithValue("@VALORTOTAL", cValoresData_VO.CustoExtValorTotal)
                            cSQLT.Go_ExecuteCommand(sSQL, clsSQLT.sExecuteType.EXECUTE)

                            If cSQLT.ErrorNumber = 0 Then : tSucess = True
                            Else : tSucess = False
                            End If
                        End If
                    End If

                    If tSucess = True Then
                        cSQLT.Go_SqlCommitTransaction()
                        ' IdCusto is returned only after the commit, so a positive result means
                        ' both rows exist.
                        Write_CUSTOS_EXT = cValoresData_VO.IdCusto
                    Else : cSQLT.Go_SqlRollBackTransaction()
                    End If

                    cSQLT.Go_SqlCloseCommand(False)

                Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                End If

            End If

        Catch ex As Exception
            Call WriteLog(_logPath, ex.ToString)
        Finally

            cSQLT.Go_SqlCloseCommand(False)
            cSQLT.Go_SqlCloseConnection()
            cSQLT = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Links a cost to a DET record by inserting one R_DET_CU row with a description.
    ''' Read_lst_Valores reaches costs only through this link, so a cost stored without it does not
    ''' appear in that list.
    ''' </summary>
    Public Function Write_R_DET_CU(ByVal cValoresData_VO As MileVex.o.VO.clsValores_VO.clsValoresData_VO) As Long
        Dim sSQL As String
        Dim cSQLT As New clsSQLT

        Write_R_DET_CU = 0

        Try

            sSQL = ""

            cSQLT.Go_SqlOpenConnection(_SQLConnectionString)
            If cSQLT.dbConnection.State = ConnectionState.Open Then
                If cSQLT.Go_SqlCreateCommand(True) Then
                    Dim tSucess As Boolean

                    'nova cobranca
                    If cValoresData_VO.IdCusto > 0 And cValoresData_VO.IdDet > 0 Then

                        ' Both ids must be positive. Otherwise nothing is inserted and the method
                        ' rolls back and returns 0.
                        sSQL = "INSERT INTO R_DET_CU (ID_DET, ID_CUSTO,DES) " & _
                                   "VALUES (@ID_DET, @ID_CUSTO, @DES )"

                        cSQLT.dbcommand.Parameters.Clear()
                        cSQLT.dbcommand.Parameters.AddWithValue("@ID_DET", cValoresData_VO.IdDet)
                        cSQLT.dbcommand.Parameters.AddWithValue("@ID_CUSTO", cValoresData_VO.IdCusto)
                        ' The description goes through Cifrar with False before it is stored;
                        ' Write_MOV applies the same call to the text it writes into MOV.DES.
                        cSQLT.dbcommand.Parameters.AddWithValue("@DES", Cifrar(cValoresData_VO.Des, False))
                        cSQLT.Go_ExecuteCommand(sSQL, clsSQLT.sExecuteType.EXECUTE)

                        If cSQLT.ErrorNumber = 0 Then : tSucess = True
                        Else : tSucess = False
                        End If
                    End If

                    ' Even a single insert runs in a transaction, so this method ends like the
                    ' others: commit and return IdCusto, or roll back and return 0.
                    If tSucess = True Then
                        cSQLT.Go_SqlCommitTransaction()
                        Write_R_DET_CU = cValoresData_VO.IdCusto
                    Else : cSQLT.Go_SqlRollBackTransaction()
                    End If

                    cSQLT.Go_SqlCloseCommand(False)

                Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                End If

            End If

        Catch ex As Exception
            Call WriteLog(_logPath, ex.ToString)
        Finally

            cSQLT.Go_SqlCloseCommand(False)
            cSQLT.Go_SqlCloseConnection()
            cSQLT = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Optionally creates a MOV row for the cost. The result has three kinds of value: -1 when a
    ''' movement was requested and not committed, 0 when CustoGerarMovimento is False and nothing is
    ''' written, or the new ID_MOV after the commit.
    ''' </summary>
    Public Function Write_MOV(ByVal cValoresData_VO As MileVex.o.VO.clsValores_VO.clsValoresData_VO) As Long
        Dim sSQL As String
        Dim cSQLT As New clsSQLT

        ' -1 is the failure marker. It remains when the drawn id is not positive, when the insert
        ' reports an error, or when an exception is thrown, because every success path assigns a
        ' value of 0 or more.
        Write_MOV = -1

        Try

            sSQL = ""

            cSQLT.Go_SqlOpenConnection(_SQLConnectionString)
            If cSQLT.dbConnection.State = ConnectionState.Open Then
                If cSQLT.Go_SqlCreateCommand(True) Then
                    Dim IdMovCusto As Long
                    Dim tSucess As Boolean

                    'nova cobranca
                    If cValoresData_VO.CustoGerarMovimento = True Then
                        ' The new movement id comes from Go_GetNextValue on MOV.ID_MOV, drawn
                        ' inside the transaction opened above.
                        IdMovCusto = cSQLT.Go_GetNextValue("MOV", "ID_MOV", "+")

                        sSQL = "INSERT INTO MOV (ID_MOV, ID_T_MOV, ID_PASTA, DATA, VALOR, IVA, IRS, DES, DEBITO, ID_CLIENTE, IC) " & _
                                    "VALUES (@ID_MOV, @ID_T_MOV, @ID_PASTA, @DATA, @VALOR, @IVA, @IRS, @DES, @DEBITO, @ID_CLIENTE, @IC )"

                        If IdMovCusto > 0 Then

                            cSQLT.dbcommand.Parameters.Clear()
                            cSQLT.dbcommand.Parameters.AddWithValue("@ID_MOV", IdMovCusto)
                            cSQLT.dbcommand.Parameters.AddWithValue("@ID_T_MOV", cValoresData_VO.IdTMov)
                            cSQLT.dbcommand.Parameters.AddWithValue("@ID_PASTA", cValoresData_VO.IdPasta)
                            cSQLT.dbcommand.Parameters.AddWithValue("@DATA", cValoresData_VO.Data)
                            ' The movement amount is the billed total CobrarValorTotal. IVA, IRS
                            ' and IC are written as 0 and DEBITO as "D", with the folder, client,
                            ' movement type and date taken from the same VO as the cost rows.
                            cSQLT.dbcommand.Parameters.AddWithValue("@VALOR", cValoresData_VO.CobrarValorTotal)
                            cSQLT.dbcommand.Parameters.AddWithValue("@IVA", 0)
                            cSQLT.dbcommand.Parameters.AddWithValue("@IRS", 0)
                            cSQLT.dbcommand.Parameters.AddWithValue("@DES", Cifrar(cValoresData_VO.Des, False))
                            cSQLT.dbcommand.Parameters.AddWithValue("@DEBITO", "D")
                            cSQLT.dbcommand.Parameters.AddWithValue("@ID_CLIENTE", cValoresData_VO.IdCliente)
                            cSQLT.dbcommand.Parameters.AddWithValue("@IC", 0)

                            cSQLT.Go_ExecuteCommand(sSQL, clsSQLT.sExecuteType.EXECUTE)

                            ' On a successful insert the new id is recorded at once; the commit
                            ' below then sets the same value again.
                            If cSQLT.ErrorNumber = 0 Then : tSucess = True
                                Write_MOV = IdMovCusto
                            Else : tSucess = False
                            End If
                        End If
                    Else
                        ' When no movement is requested, the method counts that as success. The
                        ' empty transaction is committed and IdMovCusto still holds its default 0,
                        ' so the result stays 0.
                        tSucess = True
                        Write_MOV = 0
                    End If

                    ' Worked outcomes: CustoGerarMovimento False gives 0; True with a drawn id of
                    ' 15 and a successful insert gives 15 after the commit; True with a failing
                    ' insert leaves -1 after the rollback.
                    If tSucess = True Then
                        cSQLT.Go_SqlCommitTransaction()
                        Write_MOV = IdMovCusto
                    Else : cSQLT.Go_SqlRollBackTransaction()
                    End If

                    cSQLT.Go_SqlCloseCommand(False)

                Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                End If

            End If

        Catch ex As Exception
            Call WriteLog(_logPath, ex.ToString)
        Finally

            cSQLT.Go_SqlCloseCommand(False)
            cSQLT.Go_SqlCloseConnection()
            cSQLT = Nothing
        End Try
    End Function

#Region "ELIMINAR"

    Public Function Delete_Valor(ByVal cImpostoConsumo As MileVex.o.VO.clsMapasFact_VO.clsMapasFactFind_VO) As DataTable

    End Function

    ''' <summary> recebe de valor de excu&#231;&#227;o do registo &#250;ltimo [nextval]; </summary>
    Public Function Read_IdMOV_lst(ByVal IdCusto As Long) As DataTable
        ' Returns the ID_MOV values of the CUSTOS rows for this cost that point at a movement
        ' (ID_MOV > 0). Write_CUSTOS gives both rows of a cost the same ID_MOV, so a linked cost
        ' yields that id twice. The result is Nothing on failure.
        Dim sSQL As String
        Dim cDT As New DataTable
        Dim cSQLT As New clsSQLT
        Dim dr As SqlClient.SqlDataReader

        Read_IdMOV_lst = Nothing

        Try

            ' Str puts a leading space before a non-negative number, so Str(42) is " 42", and Trim
            ' removes it before the id is concatenated. The delete methods below build their WHERE
            ' clauses the same way.
            sSQL = "SELECT ID_MOV FROM CUSTOS (NOLOCK)" & _
                            " WHERE ID_CUSTO = " & Trim(Str(IdCusto)) & _
                            " AND ID_MOV > 0 "


            cSQLT.Go_SqlOpenConnection(_SQLConnectionString)
            If cSQLT.dbConnection.State = ConnectionState.Open Then
                If cSQLT.Go_SqlCreateCommand(False) Then

                    dr = cSQLT.Go_ExecuteCommand(sSQL, clsSQLT.sExecuteType.READER)

                    If cSQLT.ErrorNumber = 0 Then

                        cDT.Load(dr)
                        Read_IdMOV_lst = cDT

                        dr.Close()
                    Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                    End If
                    cSQLT.Go_SqlCloseCommand(False)
                Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                End If
                cSQLT.Go_SqlCloseConnection()
            Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
            End If

        Catch ex As Exception
            Call WriteLog(_logPath, ex.ToString)
        Finally
            cSQLT.Go_SqlCloseCommand(False)
            cSQLT.Go_SqlCloseConnection()
            cSQLT = Nothing
        End Try

    End Function

    ''' <summary> eliminaMOVIMENTO. </summary>
    Public Function Delete_MOV(ByVal IdMov As Long) As Boolean
        ' Deletes one MOV row by id, for example an id returned by Read_IdMOV_lst. It returns True
        ' whenever ErrorNumber stays 0, including when the id matches no row, since only the error
        ' code is checked.
        Dim sSQL As String
        Dim cSQLT As New clsSQLT

        Delete_MOV = False

        Try

            sSQL = "DELETE FROM MOV" & _
                       " WHERE ID_MOV = " & Trim(Str(IdMov))

            cSQLT.Go_SqlOpenConnection(_SQLConnectionString)
            If cSQLT.dbConnection.State = ConnectionState.Open Then
                ' False means there is no transaction, so the delete commits on its own. A series
                ' of these Delete_ calls for one cost is therefore not atomic, and a failure
                ' part-way leaves the earlier deletes in place.
                If cSQLT.Go_SqlCreateCommand(False) Then

                    cSQLT.Go_ExecuteCommand(sSQL, clsSQLT.sExecuteType.EXECUTE)

                    ' A non-zero error code is logged and gives False. An exception is logged in
                    ' the Catch and also gives False, the preset value.
                    If cSQLT.ErrorNumber = 0 Then : Delete_MOV = True
                    Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                        Delete_MOV = False
                    End If

                    cSQLT.Go_SqlCloseCommand(False)
                Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                End If
                cSQLT.Go_SqlCloseConnection()
            Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
            End If

        Catch ex As Exception
            Call WriteLog(_logPath, ex.ToString)
        Finally
            cSQLT.Go_SqlCloseCommand(False)
            cSQLT.Go_SqlCloseConnection()
            cSQLT = Nothing
        End Try

    End Function

    ''' <summary> eliminaR_PAS_CU. </summary>
    Public Function Delete_R_PAS_CU(ByVal IdCusto As Long) As Boolean
        ' Removes every R_PAS_CU row for the cost id. Like the other deletes, it returns True when
        ' ErrorNumber stays 0, whether or not any rows existed.
        Dim sSQL As String
        Dim cSQLT As New clsSQLT

        Delete_R_PAS_CU = False

        Try

            sSQL = "DELETE FROM R_PAS_CU" & _
                       " WHERE ID_CUSTO = " & Trim(Str(IdCusto))

            cSQLT.Go_SqlOpenConnection(_SQLConnectionString)
            If cSQLT.dbConnection.State = ConnectionState.Open Then
                If cSQLT.Go_SqlCreateCommand(False) Then

                    cSQLT.Go_ExecuteCommand(sSQL, clsSQLT.sExecuteType.EXECUTE)

                    If cSQLT.ErrorNumber = 0 Then : Delete_R_PAS_CU = True
                    Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                        Delete_R_PAS_CU = False
                    End If

                    cSQLT.Go_SqlCloseCommand(False)
                Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                End If
                cSQLT.Go_SqlCloseConnection()
            Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
            End If

        Catch ex As Exception
            Call WriteLog(_logPath, ex.ToString)
        Finally
            cSQLT.Go_SqlCloseCommand(False)
            cSQLT.Go_SqlCloseConnection()
            cSQLT = Nothing
        End Try

    End Function

    ''' <summary> eliminaR_DET_CU. </summary>
    Public Function Delete_R_DET_CU(ByVal IdCusto As Long) As Boolean
        ' Removes every DET link of the cost. After this, Read_lst_Valores no longer finds the
        ' cost, because it reaches costs through R_DET_CU.
        Dim sSQL As String
        Dim cSQLT As New clsSQLT

        Delete_R_DET_CU = False

        Try

            sSQL = "DELETE FROM R_DET_CU" & _
                       " WHERE ID_CUSTO = " & Trim(Str(IdCusto))

            cSQLT.Go_SqlOpenConnection(_SQLConnectionString)
            If cSQLT.dbConnection.State = ConnectionState.Open Then
                If cSQLT.Go_SqlCreateCommand(False) Then

                    cSQLT.Go_ExecuteCommand(sSQL, clsSQLT.sExecuteType.EXECUTE)

                    If cSQLT.ErrorNumber = 0 Then : Delete_R_DET_CU = True
                    Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                        Delete_R_DET_CU = False
                    End If

                    cSQLT.Go_SqlCloseCommand(False)
                Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                End If
                cSQLT.Go_SqlCloseConnection()
            Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
            End If

        Catch ex As Exception
            Call WriteLog(_logPath, ex.ToString)
        Finally
            cSQLT.Go_SqlCloseCommand(False)
            cSQLT.Go_SqlCloseConnection()
            cSQLT = Nothing
        End Try

    End Function

    ''' <summary> eliminaCUSTOAUX. </summary>
    Public Function Delete_CUSTOAUX(ByVal IdCusto As Long) As Boolean
        ' Deletes both the TIPO 1 and the TIPO 2 CUSTOAUX rows of the cost, because the filter is
        ' on ID_CUSTO alone.
        Dim sSQL As String
        Dim cSQLT As New clsSQLT

        Delete_CUSTOAUX = False

        Try

            sSQL = "DELETE FROM CUSTOAUX" & _
                       " WHERE ID_CUSTO = " & Trim(Str(IdCusto))

            cSQLT.Go_SqlOpenConnection(_SQLConnectionString)
            If cSQLT.dbConnection.State = ConnectionState.Open Then
                If cSQLT.Go_SqlCreateCommand(False) Then

                    cSQLT.Go_ExecuteCommand(sSQL, clsSQLT.sExecuteType.EXECUTE)

                    If cSQLT.ErrorNumber = 0 Then : Delete_CUSTOAUX = True
                    Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                        Delete_CUSTOAUX = False
                    End If

                    cSQLT.Go_SqlCloseCommand(False)
                Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                End If
                cSQLT.Go_SqlCloseConnection()
            Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
            End If

        Catch ex As Exception
            Call WriteLog(_logPath, ex.ToString)
        Finally
            cSQLT.Go_SqlCloseCommand(False)
            cSQLT.Go_SqlCloseConnection()
            cSQLT = Nothing
        End Try

    End Function

    ''' <summary> eliminaCUSTOS_EXT. </summary>
    Public Function Delete_CUSTOS_EXT(ByVal IdCusto As Long) As Boolean
        ' Deletes both TIPO rows that Write_CUSTOS_EXT stored for the cost, again filtering on
        ' ID_CUSTO only.
        Dim sSQL As String
        Dim cSQLT As New clsSQLT

        Delete_CUSTOS_EXT = False

        Try

            sSQL = "DELETE FROM CUSTOS_EXT" & _
                       " WHERE ID_CUSTO = " & Trim(Str(IdCusto))

            cSQLT.Go_SqlOpenConnection(_SQLConnectionString)
            If cSQLT.dbConnection.State = ConnectionState.Open Then
                If cSQLT.Go_SqlCreateCommand(False) Then

                    cSQLT.Go_ExecuteCommand(sSQL, clsSQLT.sExecuteType.EXECUTE)

                    If cSQLT.ErrorNumber = 0 Then : Delete_CUSTOS_EXT = True
                    Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                        Delete_CUSTOS_EXT = False
                    End If

                    cSQLT.Go_SqlCloseCommand(False)
                Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                End If
                cSQLT.Go_SqlCloseConnection()
            Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
            End If

        Catch ex As Exception
            Call WriteLog(_logPath, ex.ToString)
        Finally
            cSQLT.Go_SqlCloseCommand(False)
            cSQLT.Go_SqlCloseConnection()
            cSQLT = Nothing
        End Try

    End Function

    ''' <summary> eliminaCUSTOS. </summary>
    Public Function Delete_CUSTOS(ByVal IdCusto As Long) As Boolean
        ' Deletes both CUSTOS rows of the pair created by Write_CUSTOS. The related CUSTOAUX,
        ' CUSTOS_EXT, R_DET_CU and MOV rows are handled by their own delete methods; this one
        ' touches CUSTOS only.
        Dim sSQL As String
        Dim cSQLT As New clsSQLT

        Delete_CUSTOS = False

        Try

            sSQL = "DELETE FROM CUSTOS" & _
                       " WHERE ID_CUSTO = " & Trim(Str(IdCusto))

            cSQLT.Go_SqlOpenConnection(_SQLConnectionString)
            If cSQLT.dbConnection.State = ConnectionState.Open Then
                If cSQLT.Go_SqlCreateCommand(False) Then

                    cSQLT.Go_ExecuteCommand(sSQL, clsSQLT.sExecuteType.EXECUTE)

                    If cSQLT.ErrorNumber = 0 Then : Delete_CUSTOS = True
                    Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                        Delete_CUSTOS = False
                    End If

                    cSQLT.Go_SqlCloseCommand(False)
                Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                End If
                cSQLT.Go_SqlCloseConnection()
            Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
            End If

        Catch ex As Exception
            Call WriteLog(_logPath, ex.ToString)
        Finally
            cSQLT.Go_SqlCloseCommand(False)
            cSQLT.Go_SqlCloseConnection()
            cSQLT = Nothing
        End Try

    End Function

    '''<remarks>  lista com valores univerais(jur&#237;dico)(totais)((SEM dependencia do utilizador));
    '''</remarks> 
    Public Function Read_ValorCobrarPadrao(ByVal IdUtiliza As Long) As DataTable
        ' Loads every column of the UTIL_DEF rows for one user whose NOME starts with VALORES_ but
        ' not with VALORES_CUSTO_, as a DataTable. It returns Nothing on failure and a possibly
        ' empty table on success.
        Dim cSQLT As New clsSQLT
        Dim dr As SqlClient.SqlDataReader
        Dim sSQL As String
        Dim cDT As New DataTable

        Read_ValorCobrarPadrao = Nothing

        Try

            ' A NOME such as VALORES_HORA matches the first pattern and not the second, so it is
            ' returned; a NOME beginning VALORES_CUSTO_ is excluded. SELECT * means the returned
            ' columns follow the table's current definition.
            sSQL = "SELECT * FROM UTIL_DEF WITH (NOLOCK)" & _
                   " WHERE ID_UTILIZA=" & IdUtiliza & _
                   " AND NOME like 'VALORES_%' AND NOME not like 'VALORES_CUSTO_%' "

            cSQLT.Go_SqlOpenConnection(_SQLConnectionString)
            If cSQLT.dbConnection.State = ConnectionState.Open Then
                If cSQLT.Go_SqlCreateCommand(False) Then

                    dr = cSQLT.Go_ExecuteCommand(sSQL, clsSQLT.sExecuteType.READER)

                    If cSQLT.ErrorNumber = 0 Then

                        ' The whole reader is loaded before it is closed; callers index the result
                        ' by UTIL_DEF column names, since no column list is fixed in the query.
                        cDT.Load(dr)
                        Read_ValorCobrarPadrao = cDT
                        dr.Close()
                    Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                    End If

                    cSQLT.Go_SqlCloseCommand(False)
                Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
                End If
                cSQLT.Go_SqlCloseConnection()
            Else : Call WriteLog(_logPath, cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription)
            End If

        Catch ex As Exception
            Call WriteLog(_logPath, ex.ToString)
        Finally
            cSQLT.Go_SqlCloseCommand(False)
            cSQLT.Go_SqlCloseConnection()
            cSQLT = Nothing
        End Try

    End Function

#End Region

End Class
