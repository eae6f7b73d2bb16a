' Runs any query text supplied by the caller and returns its rows as a DataTable, using the
' connection string and log path set on the instance.
Imports MileVex.o.VO.clsGeneric_VO
Imports MileVex.o.VO.ModGeneric
Imports System.Data
Imports System.Data.SqlClient
Imports Util.o.SQLT

Public Class clsGeneric
    Private _SQLConnectionString As String
    Private _logPath As String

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

    ''' <summary>
    ''' sSQL is executed exactly as given. Nothing comes back when the connection does not open, the
    ''' command cannot be created or the helper reports an error, and only exceptions are written to
    ''' the log.
    ''' </summary>
    Public Function Read_lstData(ByVal sSQL As String) As DataTable
        Dim dt As New DataTable
        Dim reader As SqlDataReader
        Dim db As New clsSQLT

        Read_lstData = Nothing

        Try
            db.Go_SqlOpenConnection(Me._SQLConnectionString)
            If db.dbConnection.State = Data.ConnectionState.Open Then
                If db.Go_SqlCreateCommand(False, 240) Then
                    reader = db.Go_ExecuteCommand(sSQL, clsSQLT.sExecuteType.READERt)
                    If db.ErrorNumber = 0 Then
                        dt.Load(reader)
                        Read_lstData = dt
                    End If
                    reader.Close()
                End If
            End If
        Catch ex As Exception
            WriteLog(Me._logPath, ex.ToString, True, False)
        Finally
            ' The Finally block is the only place this method closes the command and connection.
            db.Go_SqlCloseCommand(False)
            db.Go_SqlCloseConnection()
            db = Nothing
        End Try
    End Function
End Class
