' Builds a document export list by joining each DOC row through DET, ACTOS, [PROC] and PASTAS up
' to its CLIENTES record and the client's PESSOAS name, optionally narrowed by the ids in a
' clsDocFind_VO. SQLConnectionString and logPath must be set before Read_Doc_ExportList is called.
' Failures are written to the log and the function returns Nothing. On success it returns the rows
' loaded into a DataTable.
Imports MileVex.o.VO.clsDoc_VO
Imports MileVex.o.VO.clsDoc_VO.clsDocFind_VO
Imports System.Data
Imports System.Data.SqlClient
Imports Util.o.SQLT

Public Class clsDoc_DAL
    Private _SQLConnectionString As String
    Private _logPath As String
    ''' <summary>
    ''' Read_Doc_ExportList sets neither error field; its failures go to the log file instead.
    ''' </summary>
    Private _ErrNumber As Long
    Private _ErrDescriprion As String

    Public Property SQLConnectionString() As String
        Get
            SQLConnectionString = _SQLConnectionString
        End Get
        Set(ByVal value As String)
            _SQLConnectionString = value
        End Set
    End Property

    Public Property logPath() As String
        Get
            logPath = _logPath
        End Get
        Set(ByVal value As String)
            _logPath = value
        End Set
    End Property

    Public Property ErrNumber() As Long
        Get
            ErrNumber = _ErrNumber
        End Get
        Set(ByVal value As Long)
            _ErrNumber = value
        End Set
    End Property

    Public Property ErrDescriprion() As String
        Get
            ErrDescriprion = _ErrDescriprion
        End Get
        Set(ByVal value As String)
            _ErrDescriprion = value
        End Set
    End Property

    ''' <summary>
    ''' Each filter id counts only when it is above zero, so a clsDocFind_VO with all three at 0
    ''' returns every document reachable through the joins.
    ''' </summary>
    Public Function Read_Doc_ExportList(ByVal cDocFind As clsDocFind_VO) As DataTable
        Dim dt As New DataTable
        Dim db As New clsSQLT

        ' The result stays Nothing on every failure path, and only a read without a helper error
        ' replaces it with the filled table.
        Read_Doc_ExportList = Nothing

        Try
            Dim sysSql As String
            Dim reader As SqlDataReader
            Dim Qry_Where As String
            '----------------------------------------------------------------
            sysSql = "SELECT rtrim(CLIENTES.NUMERO) AS CLIENTES_NUMERO, PESSOAS.NOME AS CLIENTES_NOME, CLIENTES.ID_CLIENTE as CLIENTES_ID_CLIENTE, " & _
                "PASTAS.NUMERO PASTAS_NUMERO, PASTAS.DES PASTAS_DES, PASTAS.ID_PASTA PASTAS_ID_PASTA, [PROC].NUMERO as PROC_NUMERO, [PROC].DES as PROC_DES, [PROC].ID_PROC as PROC_ID_PROC, " & _
                "DOC.ID_DOC,  rtrim(DOC.FULLPATH) as DOC_FULLPATH, rtrim(DOC.DES) as DOC_DES , DOC.DATA, DOC.PADRAO, DOC.KEYWORDS, DOC.ID_T_DOC  " & _
                "FROM DOC " & _
                "INNER JOIN DET ON DOC.ID_DET = DET.ID_DET " & _
                "INNER JOIN ACTOS ON DET.ID_DET = ACTOS.ID_DET  " & _
                "INNER JOIN [PROC] on ACTOS.ID_Proc = [PROC].ID_Proc " & _
                "INNER JOIN PASTAS on [PROC].ID_Pasta = PASTAS.ID_Pasta " & _
                "INNER JOIN CLIENTES (NOLOCK) ON PASTAS.ID_CLIENTE = CLIENTES.ID_CLIENTE " & _
                "INNER JOIN PESSOAS (NOLOCK) ON CLIENTES.ID_PESSOA = PESSOAS.ID_PESSOA " & _
                " WHERE ID_DOC > 0 "
            '----------------------------------------------------------------
            Qry_Where = ""

            ' The fixed WHERE ID_DOC > 0 lets every filter start with AND. For example, ID_Cliente
            ' 5, ID_Pasta 0 and ID_Proc 12 append " AND  CLIENTES.ID_CLIENTE = 5 AND
            ' [PROC].ID_PROC = 12" and skip the PASTAS filter.
            If cDocFind.ID_Cliente > 0 Then
                Qry_Where &= " AND " : Qry_Where &= " CLIENTES.ID_CLIENTE = " & cDocFind.ID_Cliente
            End If

            If cDocFind.ID_Pasta > 0 Then
                Qry_Where &= " AND " : Qry_Where &= " PASTAS.ID_PASTA = " & cDocFind.ID_Pasta
            End If

            If cDocFind.ID_Proc > 0 Then
                Qry_Where &= " AND " : Qry_Where &= " [PROC].ID_PROC = " & cDocFind.ID_Proc
            End If

            sysSql &= Qry_Where
            '----------------------------------------------------------------
            db.Go_SqlOpenConnection(Me._SQLConnectionString)
            '----------------------------------------------------------------
            If db.dbConnection.State = Data.ConnectionState.Open Then
                ' The three WriteLog branches separate a failed execution, a failed command
                ' creation and a connection that did not open, and each logs the helper's error
                ' number and text.
                If db.Go_SqlCreateCommand(False, 240) Then
                    reader = db.Go_ExecuteCommand(sysSql, clsSQLT.sExecuteType.READERt)
                    If db.ErrorNumber = 0 Then
                        ' Load copies every remaining row into dt, and the query's aliases, such
                        ' as CLIENTES_NOME and DOC_FULLPATH, become the column names.
                        dt.Load(reader)
                        Read_Doc_ExportList = dt
                        reader.Close()
                    Else
                        WriteLog(Me._logPath, db.ErrorNumber & " - " & db.ErrorDescription, True, False)
                    End If
                    db.Go_SqlCloseCommand(False)
                Else
                    WriteLog(Me._logPath, db.ErrorNumber & " - " & db.ErrorDescription, True, False)
                End If
                '-----
                db.Go_SqlCloseConnection()
            Else
                WriteLog(Me._logPath, db.ErrorNumber & " - " & db.ErrorDescription, True, False)
            End If
            '----------------------------------------------------------------
        Catch ex As Exception
            WriteLog(Me._logPath, ex.ToString, True, False)
        Finally
            ' The Finally repeats the closes, so the command and connection are also released when
            ' an exception skips the closes above.
            db.Go_SqlCloseCommand(False)
            db.Go_SqlCloseConnection()
            db = Nothing
        End Try
    End Function

    Public Sub New()
        On Error Resume Next
        _SQLConnectionString = ""
        _logPath = ""
        _ErrNumber = 0
        _ErrDescriprion = ""
    End Sub
End Class
