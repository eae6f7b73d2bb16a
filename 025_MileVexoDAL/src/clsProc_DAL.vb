Imports System.Data.SqlClient
Imports Util.o.SQLT

Imports MileVex.o.VO
Imports Util.o.Log


''' <summary>
''' Data access for process records. Callers set SQLConnectionString and logPath, then call
''' Read_Proc_Lst. It builds one SQL query from the search object and returns the rows as a
''' DataTable. On any failure it logs the problem and returns Nothing.
''' </summary>
Public Class clsProc_DAL

#Region "Propriedades principais"


    '******************************************************************************************************************
    '******************************************************************************************************************
    '* CLASSE DE PROCESSOS
    '******************************************************************************************************************
    '******************************************************************************************************************


    Private _SQLConnectionString As String
    ''' <summary>
    ''' Passed to clsSQLT.Go_SqlOpenConnection on every read. New leaves it empty, so it must be set
    ''' before Read_Proc_Lst is called.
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
    ''' Destination handed to every WriteLog call in this class, including the exception handler.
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
    ''' ErrNumber and ErrDescriprion are only reset in New. Read_Proc_Lst reports its failures
    ''' through the log and leaves both untouched.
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
    ''' Each row holds a process, its folder's client and HISTORIC_ID_PROC, which is null when the
    ''' process has no history row. A process with several history rows appears once per row.
    ''' Nothing means the connection, command or query failed or an exception was raised. An empty
    ''' table means the query ran and matched nothing.
    ''' </summary>
    Public Function Read_Proc_Lst(ByVal cProcFind As clsProc_VO.clsProcFind_VO) As System.Data.DataTable

        Dim dtResults As New DataTable
        Dim cSQLT As New clsSQLT

        Read_Proc_Lst = Nothing


        Try

            Dim cmdResults As SqlDataReader

            ' The always-present condition ID_PROC>0 lets every optional filter below be appended
            ' as " AND ..." without tracking which one comes first.
            Dim mstrSQL As String = "SELECT [PROC].ID_PROC AS PROC_ID_PROC,[PROC].DES AS PROC_NOME, rtrim([PROC].NUMERO) AS PROC_NUMERO, [PROC].ID_PASTA AS PROC_ID_PASTA, " & _
                "PASTAS.ID_CLIENTE AS PASTAS_ID_ID_CLIENTE,  HISTORIC.ID_PROC AS HISTORIC_ID_PROC  " & _
                " FROM [PROC] (NOLOCK) " & _
                "INNER JOIN PASTAS ON [PROC].ID_PASTA = PASTAS.ID_PASTA " & _
                "LEFT OUTER JOIN HISTORIC (NOLOCK) ON [PROC].ID_PROC=HISTORIC.ID_PROC " & _
                " WHERE ([PROC].ID_PROC>0)  "

            Dim filtro As String
            filtro = ""

            ' With Historico False, any process with a history row is excluded, so
            ' HISTORIC_ID_PROC is null in every returned row.
            If Not cProcFind.Historico Then
                filtro &= " AND "
                filtro &= " [PROC].ID_PROC not IN ( select ID_PROC from historic where id_Proc > 0 )"
            End If

            ' A zero or negative Id_Adv or Id_Pasta means that column is not filtered.
            If cProcFind.Id_Adv > 0 Then
                filtro &= " AND "
                filtro &= " [PROC].ID_ADV = " & cProcFind.Id_Adv
            End If

            If cProcFind.Id_Pasta > 0 Then
                filtro &= " AND "
                filtro &= " [PROC].ID_PASTA = " & cProcFind.Id_Pasta
            End If

            ' freeFilter is appended verbatim after one space, so it must bring its own leading
            ' AND or OR.
            If cProcFind.freeFilter <> "" Then
                filtro &= " " & cProcFind.freeFilter
            End If

            ' The number and description searches are ORed together and then ANDed as one
            ' bracketed group. For example, orNumero "12" with orDes "abc" appends " and (
            ' [PROC].NUMERO like '%12%' or [PROC].DES like '%abc%')".
            Dim filtroOR As String
            filtroOR = ""

            If cProcFind.orNumero <> "" Then

                If filtroOR <> "" Then
                    filtroOR &= " or "
                End If
                ' Single quotes are doubled so the search text stays inside the string literal.
                ' The leading and trailing % make this a contains match.
                filtroOR &= " [PROC].NUMERO like '%" & Replace(cProcFind.orNumero, "'", "''") & "%'"
            End If

            If cProcFind.orDes <> "" Then

                If filtroOR <> "" Then
                    filtroOR &= " or "
                End If
                filtroOR &= " [PROC].DES like '%" & Replace(cProcFind.orDes, "'", "''") & "%'"
            End If

            If filtroOR <> "" Then
                filtro &= " and (" & filtroOR & ")"
            End If

            mstrSQL &= filtro


            ' Each stage runs only if the previous one succeeded: open the connection, create the
            ' command, run the reader. A failing stage logs clsSQLT's error number and description
            ' and leaves the result Nothing.
            Call cSQLT.Go_SqlOpenConnection(_SQLConnectionString)
            If cSQLT.dbConnection.State = ConnectionState.Open Then
                If cSQLT.Go_SqlCreateCommand(False, 240) Then
                    cmdResults = cSQLT.Go_ExecuteCommand(mstrSQL, clsSQLT.sExecuteType.SqlReader)
                    If cSQLT.ErrorNumber = 0 Then
                        ' DataTable.Load consumes the whole reader before it is closed, so the
                        ' returned table needs no open connection.
                        dtResults.Load(cmdResults)
                        Read_Proc_Lst = dtResults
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
            ' These closes also run after an exception. On the normal path they follow the closes
            ' already made inside the Try block.
            cSQLT.Go_SqlCloseCommand(False)
            cSQLT.Go_SqlCloseConnection()
            cSQLT = Nothing

        End Try

    End Function

    ''' <summary>
    ''' Starts with empty strings and zero error state. SQLConnectionString must still be assigned
    ''' before any read.
    ''' </summary>
    Public Sub New()
        On Error Resume Next

        _SQLConnectionString = ""
        _logPath = ""
        _ErrNumber = 0
        _ErrDescriprion = ""

    End Sub

End Class
