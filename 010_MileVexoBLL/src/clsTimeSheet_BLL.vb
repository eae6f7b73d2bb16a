' Builds and runs one SQL Server query for chargeable timesheet cost lines whose cost date falls
' between DataInicio and DataFim, and returns the rows as a DataTable. Callers set
' SQLConnectionString, DataInicio and DataFim first, because the query text and the data-access
' object both read them. The SQL text is passed to clsGeneric.Read_lstData, and the first four
' result columns are renamed before return. Errors are logged and the caller gets Nothing.
Imports MileVex.o.DAL
Imports MileVex.o.VO
Imports MileVex.o.VO.clsUserProp_VO
Imports Util.o.GenericLib
Imports Util.o.Log

Public Class clsTimeSheet_BLL
#Region "Propriedades"
    ''' <summary>
    ''' Copied into each data-access object before it runs a query, so it must be set before any
    ''' Get_ call.
    ''' </summary>
    Private _SQLConnectionString As String

    Public Property SQLConnectionString As String
        Get
            Return _SQLConnectionString
        End Get

        Set(ByVal value As String)
            _SQLConnectionString = value
        End Set
    End Property

    ''' <summary>
    ''' Lower bound of the cost-date filter, compared by calendar day only (the time part is
    ''' ignored). It is inclusive.
    ''' </summary>
    Private _DataInicio As DateTime
    Public Property DataInicio As DateTime
        Get
            Return _DataInicio
        End Get
        Set(value As DateTime)
            _DataInicio = value
        End Set
    End Property

    Private _DataFim As DateTime
    ''' <summary>
    ''' Upper bound of the cost-date filter, inclusive for the whole day because only year, month
    ''' and day are compared.
    ''' </summary>
    Public Property DataFim As DateTime
        Get
            Return _DataFim
        End Get
        Set(value As DateTime)
            _DataFim = value
        End Set
    End Property

    Private _Utilizadores() As Long
    Public Property Utilizadores() As Long()
        Get
            Return _Utilizadores
        End Get
        Set(value As Long())
            _Utilizadores = value
        End Set
    End Property
#End Region
#Region "Funções Públicas"

    ''' <summary>
    ''' Returns each cost row with its linked task or process, folder, client, parent client and
    ''' person names. Returns Nothing if anything throws, after the exception is written to the log.
    ''' </summary>
    Public Function Get_lstValoresCobrar_Timesheet() As DataTable
        Dim rsResults As New DataTable
        Dim DadosSQL As String = ""
        Dim obj_DAO As clsGeneric
        obj_DAO = New clsGeneric
        Get_lstValoresCobrar_Timesheet = Nothing
        Try
            If (IsDate(Me.DataInicio) And IsDate(Me.DataFim)) Then
                ' Some columns are aliased twice under the same name (CUSTOS_DATA, CUSTOAUX_QT).
                ' The parent-client number and name are wrapped in coalesce, so a client with no
                ' parent gives '' there, not NULL.
                DadosSQL = "SELECT CUSTOS.ID_CUSTO AS CUSTOS_ID_CUSTO, CUSTOS.DATA AS CUSTOS_DATA, CUSTOS.VALOR AS CUSTOS_VALOR, CUSTOS.FIXO AS CUSTOS_FIXO, " & _
                  "CUSTOS.DATA AS CUSTOS_DATA, CUSTOS.ID_T_MOV AS CUSTOS_ID_T_MOV, CUSTOS.DATAHORA AS CUSTOS_DATAHORA, CUSTOAUX.TIPO AS CUSTOAUX_TIPO, " & _
                  "CUSTOAUX.DATAHORA AS CUSTOAUX_DATAHORA, CUSTOAUX.QT AS CUSTOAUX_QT, CUSTOAUX.TOTAL AS CUSTOAUX_TOTAL, CUSTOAUX.EXECUTADO AS CUSTOAUX_EXECUTADO, " & _
                  "CUSTOAUX.QT AS CUSTOAUX_QT, CLIENTES.ID_PESSOA AS CLIENTES_ID_PESSOA, R_PAS_CU.DES AS R_PAS_CU_DES, R_DET_CU.DES AS R_DET_CU_DES, DET.ID_DET AS DET_ID_DET, " & _
                  "DET.DES AS DET_DES, DET.ID_DET_T_T AS DET_ID_DET_T_T, ACTOS.ID_ACTO AS ACTOS_ID_ACTO, " & _
                  "TAREFAS.ID_TAREFA AS TAREFAS_ID_TAREFA, [PROC].ID_PROC AS PROC_ID_PROC, [PROC].NUMERO AS PROC_NUMERO, [PROC].DES AS PROC_DES, " & _
                  "[PROC].CONTENCIOSO AS PROC_CONTENCIOSO, PASTAS.ID_PASTA AS PASTAS_ID_PASTA, PASTAS.NUMERO AS PASTAS_NUMERO, PASTAS.DES AS PASTAS_DES, " & _
                  "PASTAS.CONTENCIOSO AS PASTAS_CONTENCIOSO, PASTAS.ID_CENTRO_CUSTO AS PASTAS_ID_CENTRO_CUSTO, PASTAS.ID_DEPARTAMENTO AS PASTAS_ID_DEPARTAMENTO, " &
                  "CLIENTES.ID_CLIENTE AS CLIENTES_ID_CLIENTE, CLIENTES.NUMERO AS CLIENTES_NUMERO, CLIENTES.CONTENCIOSO AS CLIENTES_CONTENCIOSO, CLIENTES.ID_PARENT AS CLIENTES_ID_PARENT, " & _
                  "PESSOAS.NOME AS PESSOAS_NOME, PESSOAS2.NOME AS PESSOAS2_NOME, DET.T1DATAHORA AS DET_T1DATAHORA, DET.T2DATAHORA AS DET_T2DATAHORA, " & _
                  "DET.T3DATAHORA AS DET_T3DATAHORA, DET.T4DATAHORA AS DET_T4DATAHORA, coalesce(PCT.NUMERO,'') as PCT_NUMERO, PCT.CONTENCIOSO as PCT_CONTENCIOSO, coalesce(PCTPESSOA.NOME,'') as PCTPESSOA_NOME "

                ' The chain runs cost to detail (DET) through R_DET_CU, then detail to acts and
                ' tasks, and acts to processes. People are reached both from DET (PESSOAS2) and
                ' from the client (PESSOAS).
                DadosSQL = DadosSQL & " FROM CUSTOS WITH (NOLOCK) LEFT OUTER JOIN CUSTOAUX ON CUSTOS.ID_CUSTO=CUSTOAUX.ID_CUSTO LEFT OUTER JOIN R_PAS_CU (NOLOCK) " &
                  " ON CUSTOS.ID_CUSTO=R_PAS_CU.ID_CUSTO LEFT OUTER JOIN R_DET_CU (NOLOCK)  ON CUSTOS.ID_CUSTO=R_DET_CU.ID_CUSTO " &
                  " LEFT OUTER JOIN DET (NOLOCK)  ON R_DET_CU.ID_DET=DET.ID_DET LEFT OUTER JOIN ACTOS (NOLOCK)  ON DET.ID_DET=ACTOS.ID_DET" &
                  " LEFT OUTER JOIN TAREFAS (NOLOCK)  ON DET.ID_DET=TAREFAS.ID_DET LEFT OUTER JOIN [PROC] (NOLOCK)  ON ACTOS.ID_PROC=[PROC].ID_PROC" &
                  " LEFT OUTER JOIN PASTAS (NOLOCK)  ON (TAREFAS.ID_PASTA=PASTAS.ID_PASTA OR [PROC].ID_PASTA=PASTAS.ID_PASTA OR R_PAS_CU.ID_PASTA=PASTAS.ID_PASTA)" &
                  " LEFT OUTER JOIN CLIENTES (NOLOCK)  ON PASTAS.ID_CLIENTE=CLIENTES.ID_CLIENTE LEFT OUTER JOIN PESSOAS AS PESSOAS2 (NOLOCK) ON DET.ID_PESSOA=PESSOAS2.ID_PESSOA" &
                  " LEFT OUTER JOIN PESSOAS (NOLOCK)  ON CLIENTES.ID_PESSOA=PESSOAS.ID_PESSOA LEFT OUTER JOIN CLIENTES PCT (NOLOCK)  ON CLIENTES.ID_PARENT =PCT.ID_CLIENTE" &
                  " LEFT OUTER JOIN PESSOAS PCTPESSOA (NOLOCK)  ON PCT.ID_PESSOA =PCTPESSOA.ID_PESSOA "

                ' Both CUSTOS.TIPO and CUSTOAUX.TIPO must equal 2, so a cost with no CUSTOAUX row
                ' is dropped despite the outer join. Style 102 formats dates as yyyy.mm.dd, and
                ' the substrings pick out year, month and day to build year*372 + month*31 + day.
                ' For 2024-03-15 that is 752928 + 93 + 15 = 753036. Since month*31+day never
                ' exceeds 403 and the next year starts at +404, the number keeps calendar order.
                DadosSQL = DadosSQL & " WHERE (dbo.custos.tipo = 2) AND (dbo.custoaux.tipo = 2) AND " &
                  "(SUBSTRING(CONVERT(CHAR(14), CUSTOS.DATA, 102), 1, 4) * 372 + SUBSTRING(CONVERT(CHAR(14), CUSTOS.DATA, 102), 6, 2) * 31 + " &
                  "SUBSTRING(CONVERT(CHAR(14), CUSTOS.DATA, 102), 9, 2) >= " & (Year(Me.DataInicio) * 372 + Month(Me.DataInicio) * 31 + Microsoft.VisualBasic.DateAndTime.Day(Me.DataInicio)) & ") AND " &
                  "(SUBSTRING(CONVERT(CHAR(14), CUSTOS.DATA, 102), 1, 4)  * 372 + SUBSTRING(CONVERT(CHAR(14), CUSTOS.DATA, 102), 6, 2) * 31 + " &
                  "SUBSTRING(CONVERT(CHAR(14), CUSTOS.DATA, 102), 9, 2) <= " & (Year(Me.DataFim) * 372 + Month(Me.DataFim) * 31 + Microsoft.VisualBasic.DateAndTime.Day(Me.DataFim)) & ") "
            End If

            ' Read_lstData runs even if DadosSQL was left empty.
            obj_DAO.SQLConnectionString = Me._SQLConnectionString
            rsResults = obj_DAO.Read_lstData(DadosSQL)
            ' Overwrites the first four aliases (cost id, date, value, fixed flag) with X, B, C,
            ' D, so callers must read those columns by the new names or by position.
            rsResults.Columns(0).ColumnName = "X"
            rsResults.Columns(1).ColumnName = "B"
            rsResults.Columns(2).ColumnName = "C"
            rsResults.Columns(3).ColumnName = "D"
            Return rsResults
        Catch ex As Exception
            WriteLog("", ex.ToString, clsMain.eLogtype.Erro, False)
        End Try
    End Function

#End Region

End Class
