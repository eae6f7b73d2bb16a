Imports System.Data.SqlClient
Imports Util.o.SQLT

Imports MileVex.o.VO
Imports Util.o.Log


''' <summary>
''' Data access for task types stored in T_DET. Each read method opens its own connection through
''' clsSQLT and runs one query. It returns the rows as a DataTable, or Nothing after logging if any
''' stage fails. SQLConnectionString and logPath must be set first.
''' </summary>
Public Class clsTDiligencias_DAL

#Region "Propriedades principais"


    '******************************************************************************************************************
    '******************************************************************************************************************
    '* CLASSE DE TAREFAS
    '******************************************************************************************************************
    '******************************************************************************************************************


    Private _SQLConnectionString As String
    ''' <summary>
    ''' Passed to clsSQLT.Go_SqlOpenConnection by each of the three read methods. It is empty after
    ''' New.
    ''' </summary>
    Public Property SQLConnectionString() As String
        Get
            Return _SQLConnectionString
        End Get
        Set(ByVal value As String)
            _SQLConnectionString = value
        End Set
    End Property


    Private _logPath As String
    ''' <summary>
    ''' Log destination used by every WriteLog call in this class.
    ''' </summary>
    Public Property logPath() As String
        Get
            Return _logPath
        End Get
        Set(ByVal value As String)
            _logPath = value
        End Set
    End Property


    Private _ErrNumber As Long
    ''' <summary>
    ''' ErrNumber and ErrDescriprion are only reset in New. The read methods log failures and leave
    ''' these untouched.
    ''' </summary>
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
    ''' Lists task types as id, reference and description. Nothing signals a failure; an empty table
    ''' means no match.
    ''' </summary>
    Public Function Read_TDiligencias_Lst(ByVal cDlgFind As clsTDiligencias_VO.clsTDiligenciasFind_VO) As System.Data.DataTable

        Dim dtResults As New DataTable
        Dim cSQLT As New clsSQLT

        Read_TDiligencias_Lst = Nothing

        Try

            Dim cmdResults As SqlDataReader

            ' ID_T_DET>0 is always true for stored ids, so each optional filter can be appended
            ' with a leading AND.
            Dim mstrSQL As String = "SELECT T_DET.ID_T_DET AS T_DET_ID_T_DET,T_DET.REF AS T_DET_REF, T_DET.DES AS T_DET_DES " & _
                "FROM T_DET (NOLOCK)  WHERE (T_DET.ID_T_DET>0) "

            Dim filtro As String
            filtro = ""


            ' A positive TarefaActo restricts the PADRAO column to that value. CInt writes it into
            ' the text as a whole number.
            If cDlgFind.TarefaActo > 0 Then
                filtro &= " AND "
                filtro &= " T_DET.PADRAO = " & CInt(cDlgFind.TarefaActo)
            End If

            Dim filtroOR As String
            filtroOR = ""


            ' The REF search applies only when Des is empty. Des itself is never added to the
            ' query, so a non-empty Des just suppresses the REF filter.
            If cDlgFind.Des = "" AndAlso cDlgFind.REF <> "" Then

                If filtroOR <> "" Then
                    filtroOR &= " or "
                End If
                ' Quotes are doubled and % is added on both sides. For example, REF "A'1" becomes
                ' " T_DET.REF like '%A''1%'", a contains match.
                filtroOR &= " T_DET.REF like '%" & Replace(cDlgFind.REF, "'", "''") & "%'"
            End If


            ' The OR group is bracketed so that OR conditions added later cannot escape the AND
            ' with the PADRAO filter.
            If filtroOR <> "" Then
                filtro &= " AND (" & filtroOR & ")"
            End If

            mstrSQL &= filtro


            ' The same staged open, create and execute sequence is used by all three methods. Each
            ' stage logs clsSQLT's error and leaves the result Nothing when it fails.
            Call cSQLT.Go_SqlOpenConnection(_SQLConnectionString)
            If cSQLT.dbConnection.State = ConnectionState.Open Then
                If cSQLT.Go_SqlCreateCommand(False, 240) Then
                    cmdResults = cSQLT.Go_ExecuteCommand(mstrSQL, clsSQLT.sExecuteType.SqlReader)
                    If cSQLT.ErrorNumber = 0 Then
                        ' Load reads every row before the reader closes, so the returned table is
                        ' independent of the connection.
                        dtResults.Load(cmdResults)
                        Read_TDiligencias_Lst = dtResults
                        cmdResults.Close()
                    Else
                        WriteLog(cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription, clsMain.eLogtype.warning, False, _logPath)
                    End If
                    Call cSQLT.Go_SqlCloseCommand(False)
                Else
                    WriteLog(cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription, clsMain.eLogtype.warning, False, _logPath)
                End If
                Call cSQLT.Go_SqlCloseConnection()
            Else
                WriteLog(cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription, clsMain.eLogtype.warning, False, _logPath)
            End If

        Catch ex As Exception
            WriteLog(ex.ToString(), clsMain.eLogtype.warning, False, _logPath)
        Finally
            ' Repeats the closes so they also run after an exception. On success they follow the
            ' closes done inside the Try.
            cSQLT.Go_SqlCloseCommand(False)
            cSQLT.Go_SqlCloseConnection()
            cSQLT = Nothing

        End Try

    End Function


    ''' <summary>
    ''' Returns the description, reference and deadline values of one task type. Only task types
    ''' whose PADRAO is positive are found; any other id gives an empty table.
    ''' </summary>
    Public Function Read_TDiligencia(ByVal IdTDet As Long) As System.Data.DataTable

        Dim dtResults As New DataTable
        Dim cSQLT As New clsSQLT

        Read_TDiligencia = Nothing

        Try

            Dim cmdResults As SqlDataReader


            ' With no D_PRAZO row, coalesce turns PRAZO and PREAVISO into 0 instead of null.
            ' Several D_PRAZO rows for the same task type produce one result row each.
            Dim mstrSQL As String = " SELECT " & _
                        "T_DET.DES,T_DET.REF, coalesce(D_PRAZO.PRAZO,0) as PRAZO, coalesce(D_PRAZO.PREAVISO,0) PREAVISO " & _
                        "FROM T_DET " & _
                        "LEFT OUTER JOIN D_PRAZO ON T_DET.ID_T_DET = D_PRAZO.ID_DET " & _
                        "WHERE PADRAO > 0 " & _
                        "and T_DET.ID_T_DET=" & IdTDet


            ' Same staged sequence as in Read_TDiligencias_Lst: a failure at any stage is logged
            ' and the method returns Nothing.
            Call cSQLT.Go_SqlOpenConnection(_SQLConnectionString)
            If cSQLT.dbConnection.State = ConnectionState.Open Then
                If cSQLT.Go_SqlCreateCommand(False, 240) Then
                    cmdResults = cSQLT.Go_ExecuteCommand(mstrSQL, clsSQLT.sExecuteType.SqlReader)
                    If cSQLT.ErrorNumber = 0 Then
                        dtResults.Load(cmdResults)
                        Read_TDiligencia = dtResults
                        cmdResults.Close()
                    Else
                        WriteLog(cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription, clsMain.eLogtype.warning, False, _logPath)
                    End If
                    Call cSQLT.Go_SqlCloseCommand(False)
                Else
                    WriteLog(cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription, clsMain.eLogtype.warning, False, _logPath)
                End If
                Call cSQLT.Go_SqlCloseConnection()
            Else
                WriteLog(cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription, clsMain.eLogtype.warning, False, _logPath)
            End If

        Catch ex As Exception
            WriteLog(ex.ToString(), clsMain.eLogtype.warning, False, _logPath)
        Finally
            ' Runs whether or not an exception occurred, so the connection is closed on every path
            ' out of this method.
            cSQLT.Go_SqlCloseCommand(False)
            cSQLT.Go_SqlCloseConnection()
            cSQLT = Nothing

        End Try

    End Function

    ''' <summary>
    ''' Returns the cost lines linked to one task type through RTDETTCU. Cost details come from
    ''' T_CUSTOS, and quantity and status come from TCUSTAUX. Rows are ordered by cost id, then by
    ''' TIPO.
    ''' </summary>
    Public Function Read_TDiligencias_Valores(ByVal IdTDet As Long) As System.Data.DataTable

        Dim dtResults As New DataTable
        Dim cSQLT As New clsSQLT

        Read_TDiligencias_Valores = Nothing

        Try


            Dim cmdResults As SqlDataReader

            ' The left joins keep link rows that have no matching cost or auxiliary record,
            ' leaving those columns null. TCUSTAUX must match on both id and TIPO. The alias
            ' datahoraaux keeps its DATAHORA apart from T_CUSTOS.DATAHORA.
            Dim mstrSQL As String = "SELECT RTDETTCU.ID_T_DET, RTDETTCU.DES, T_CUSTOS.ID_T_CUSTO, T_CUSTOS.TIPO, T_CUSTOS.ID_TEMPO, T_CUSTOS.VALOR, T_CUSTOS.fixo, T_CUSTOS.IVA, " & _
            "T_CUSTOS.id_t_mov, T_CUSTOS.DATAHORA, tcustaux.QT, TOTAL, tcustaux.EXECUTADO, tcustaux.FACTURADO, tcustaux.DATAHORA datahoraaux " & _
                "FROM RTDETTCU  " & _
                "left outer join t_custos on rtdettcu.ID_t_custo = t_custos.id_t_custo " & _
                "left outer join TCUSTAUX on  (t_custos.id_t_custo = TCUSTAUX.ID_T_CUSTO and t_custos.tipo = TCUSTAUX.tipo) " & _
                "WHERE RTDETTCU.ID_T_DET=" & IdTDet & "ORDER BY T_CUSTOS.ID_T_CUSTO, T_CUSTOS.TIPO "


            ' Failure at connection, command or query stage is logged as a warning and leaves the
            ' result Nothing.
            Call cSQLT.Go_SqlOpenConnection(_SQLConnectionString)
            If cSQLT.dbConnection.State = ConnectionState.Open Then
                If cSQLT.Go_SqlCreateCommand(False, 240) Then
                    cmdResults = cSQLT.Go_ExecuteCommand(mstrSQL, clsSQLT.sExecuteType.SqlReader)
                    If cSQLT.ErrorNumber = 0 Then
                        dtResults.Load(cmdResults)
                        Read_TDiligencias_Valores = dtResults
                        cmdResults.Close()
                    Else
                        WriteLog(cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription, clsMain.eLogtype.warning, False, _logPath)
                    End If
                    Call cSQLT.Go_SqlCloseCommand(False)
                Else
                    WriteLog(cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription, clsMain.eLogtype.warning, False, _logPath)
                End If
                Call cSQLT.Go_SqlCloseConnection()
            Else
                WriteLog(cSQLT.ErrorNumber & " - " & cSQLT.ErrorDescription, clsMain.eLogtype.warning, False, _logPath)
            End If

        Catch ex As Exception
            WriteLog(ex.ToString(), clsMain.eLogtype.warning, False, _logPath)
        Finally
            ' Closing here also covers the exception path. The clsSQLT instance is released
            ' afterwards.
            cSQLT.Go_SqlCloseCommand(False)
            cSQLT.Go_SqlCloseConnection()
            cSQLT = Nothing

        End Try

    End Function

    ''' <summary>
    ''' Starts with empty strings and zero error state, so SQLConnectionString must still be
    ''' assigned before any read.
    ''' </summary>
    Public Sub New()
        On Error Resume Next

        _SQLConnectionString = ""
        _logPath = ""
        _ErrNumber = 0
        _ErrDescriprion = ""

    End Sub

End Class
