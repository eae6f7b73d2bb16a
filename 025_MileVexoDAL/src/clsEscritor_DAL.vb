' Reads one integer setting, the VALOR stored under the name 'ACVCD' in the ESCRITOR table,
' through the clsSQLT helper. The caller sets SQLConnectionString and logPath first. Any failure
' is logged and the read returns 0, so 0 means both "no such row" and "could not read".
Imports MileVex.o.VO.clsEscritor_VO
Imports MileVex.o.VO.ModGeneric
Imports System.Data
Imports System.Data.SqlClient

Imports Util.o.SQLT

Public Class clsEscritor_DAL
    Private _SQLConnectionString As String
    Private _logPath As String
    ''' <summary>
    ''' Read_NrDiasEdicaoValores never sets this field, and errors are reported only through the
    ''' log.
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

    Public Function Read_NrDiasEdicaoValores() As Integer
        Dim db As New clsSQLT
        Read_NrDiasEdicaoValores = 0

        Try
            Dim reader As SqlDataReader
            Dim sysSql As String

            ' The name is a fixed literal, so no parameters are needed. When several rows share
            ' that name, only the first row returned is read.
            sysSql = "SELECT VALOR FROM ESCRITOR WHERE NOME = 'ACVCD'"

            db.Go_SqlOpenConnection(Me._SQLConnectionString)
            If db.dbConnection.State = Data.ConnectionState.Open Then
                If db.Go_SqlCreateCommand(False, 240) Then
                    reader = db.Go_ExecuteCommand(sysSql, clsSQLT.sExecuteType.READERt)
                    If db.ErrorNumber = 0 Then
                        If reader.HasRows Then
                            reader.Read()
                            ' VALOR is converted implicitly to Integer when it is assigned to the
                            ' function result.
                            Read_NrDiasEdicaoValores = reader("VALOR")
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
            ' Closing again in Finally releases the command and connection when an exception
            ' skipped the normal closes.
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
