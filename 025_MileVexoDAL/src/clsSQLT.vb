Imports System.Data.SqlClient

Namespace Global.Util.o.SQLT

    ''' <summary>
    ''' One connection and one command (with its transaction when asked for) per instance, as every
    ''' DAL class opens its own: Go_SqlOpenConnection, Go_SqlCreateCommand, Go_ExecuteCommand (as
    ''' often as needed, with parameters set on dbcommand), then commit or roll back, close the
    ''' command and the connection. Errors are kept in ErrorNumber/ErrorDescription, never thrown.
    ''' </summary>
    Public Class clsSQLT

        ''' <summary>The callers' names: READER, READERt, SqlReader, SELECT and ExecuteReader return a
        ''' reader; EXECUTE, INSERT and NONEt run a statement and return the rows it changed.</summary>
        Public Enum sExecuteType
            READER = 0
            READERt = 0
            SqlReader = 0
            [SELECT] = 0
            ExecuteReader = 0
            EXECUTE = 1
            INSERT = 1
            NONEt = 1
        End Enum

        Public ErrorNumber As Long
        Public ErrorDescription As String = ""

        Public dbConnection As New SqlConnection
        Public dbcommand As SqlCommand
        Public dbtransaction As SqlTransaction

        Private Sub SetError(ByVal ex As Exception)
            ErrorNumber = If(TypeOf ex Is SqlException, CType(ex, SqlException).Number, -1)
            If ErrorNumber = 0 Then ErrorNumber = -1
            ErrorDescription = ex.Message
        End Sub

        Public Function Go_SqlOpenConnection(ByVal CnnStr As String) As Boolean
            Try
                ErrorNumber = 0 : ErrorDescription = ""
                dbConnection = New SqlConnection(CnnStr)
                dbConnection.Open()
                Return True
            Catch ex As Exception
                SetError(ex)
                Return False
            End Try
        End Function

        Public Function Go_SqlCreateCommand(ByVal WithTransaction As Boolean, Optional ByVal TimeOutSeconds As Integer = 30) As Boolean
            Try
                ErrorNumber = 0 : ErrorDescription = ""
                dbcommand = New SqlCommand With {.Connection = dbConnection, .CommandTimeout = TimeOutSeconds}
                If WithTransaction Then
                    dbtransaction = dbConnection.BeginTransaction()
                    dbcommand.Transaction = dbtransaction
                End If
                Return True
            Catch ex As Exception
                SetError(ex)
                Return False
            End Try
        End Function

        ''' <summary>A reader, the number of rows changed, or Nothing after an error.</summary>
        Public Function Go_ExecuteCommand(ByVal sSQL As String, Optional ByVal ExecuteType As sExecuteType = sExecuteType.READER) As Object
            Try
                ErrorNumber = 0 : ErrorDescription = ""
                dbcommand.CommandText = sSQL
                If ExecuteType = sExecuteType.EXECUTE Then Return dbcommand.ExecuteNonQuery()
                Return dbcommand.ExecuteReader()
            Catch ex As Exception
                SetError(ex)
                Return Nothing
            End Try
        End Function

        ''' <summary>MAX + 1 ("+") or MIN - 1 ("-") of the field, read in the open command (and its
        ''' transaction); 1 or -1 on an empty table, 0 after an error.</summary>
        Public Function Go_GetNextValue(ByVal TabName As String, ByVal TabField As String, Optional ByVal Signal As String = "+") As Long
            Dim Value As Object = Nothing
            Using dr As SqlDataReader = Go_ExecuteCommand("SELECT " & IIf(Signal = "-", "MIN", "MAX") & "(" & TabField & ") AS VAL FROM " & TabName)
                If dr Is Nothing Then Return 0
                If dr.Read() Then Value = dr("VAL")
            End Using
            If IsDBNull(Value) OrElse Value Is Nothing Then Return IIf(Signal = "-", -1, 1)
            Return IIf(Signal = "-", CLng(Value) - 1, CLng(Value) + 1)
        End Function

        Public Function Go_SqlCommitTransaction() As Boolean
            Try
                dbtransaction.Commit()
                Return True
            Catch ex As Exception
                SetError(ex)
                Return False
            End Try
        End Function

        Public Function Go_SqlRollBackTransaction() As Boolean
            Try
                dbtransaction.Rollback()
                Return True
            Catch ex As Exception
                SetError(ex)
                Return False
            End Try
        End Function

        ''' <summary>Releases the command; a transaction still pending is rolled back with it.</summary>
        Public Function Go_SqlCloseCommand(Optional ByVal Transaction As Boolean = False) As Boolean
            Try
                If dbcommand IsNot Nothing Then dbcommand.Dispose()
                dbcommand = Nothing
                If dbtransaction IsNot Nothing Then dbtransaction.Dispose()
                dbtransaction = Nothing
                Return True
            Catch ex As Exception
                SetError(ex)
                Return False
            End Try
        End Function

        Public Sub Go_SqlCloseConnection()
            Try
                If dbConnection IsNot Nothing Then dbConnection.Close()
            Catch ex As Exception
                SetError(ex)
            End Try
        End Sub

    End Class

End Namespace
