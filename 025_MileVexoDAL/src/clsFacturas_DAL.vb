' Fetches the latest DATA value in FACTURAS as a string through the clsSQLT helper, after
' SQLConnectionString and logPath have been set. An error at any stage is logged and leaves the
' result as an empty string.
Imports MileVex.o.VO.clsFacturas_VO
Imports MileVex.o.VO.ModGeneric
Imports System.Data
Imports System.Data.SqlClient

Imports Util.o.SQLT

Public Class clsFacturas_DAL
    Private _SQLConnectionString As String
    Private _logPath As String
    ''' <summary>
    ''' Read_MAXDataFacturas never sets this field, and its failures go only to the log.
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
    ''' Returns "" when the connection, the command or the query fails. Otherwise it returns the
    ''' MAX(DATA) value from the aggregate row, turned into text by the implicit String conversion.
    ''' </summary>
    Public Function Read_MAXDataFacturas() As String
        Dim db As New clsSQLT
        Read_MAXDataFacturas = ""

        Try
            Dim reader As SqlDataReader
            Dim sysSql As String

            ' MAX runs over the whole table with no WHERE, so the result is the latest DATA across
            ' every FACTURAS row.
            sysSql = "SELECT MAX(DATA) AS MDATA FROM FACTURAS "

            db.Go_SqlOpenConnection(Me._SQLConnectionString)
            If db.dbConnection.State = Data.ConnectionState.Open Then
                If db.Go_SqlCreateCommand(False, 240) Then
                    reader = db.Go_ExecuteCommand(sysSql, clsSQLT.sExecuteType.READERt)
                    If db.ErrorNumber = 0 Then
                        If reader.HasRows Then
                            reader.Read()
                            ' Only the first row is read, and an aggregate without GROUP BY yields
                            ' a single row.
                            Read_MAXDataFacturas = reader("MDATA")
                        End If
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
        Catch ex As Exception
            WriteLog(Me._logPath, ex.ToString, True, False)
        Finally
            ' The Finally repeats the closes so that an exception between open and close still
            ' releases the command and connection.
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
