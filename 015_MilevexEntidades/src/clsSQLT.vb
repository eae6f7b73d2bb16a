' Runs SQL Server statements through one connection, one command and an optional transaction, all
' held in shared fields, so every caller in the process works on the same objects. The expected
' order is Go_SqlOpenConnection, then Go_SqlCreateCommand (optionally starting a transaction),
' then any number of Go_ExecuteCommand calls, then commit or rollback, Go_SqlCloseCommand and
' Go_SqlCloseConnection. Exceptions are not rethrown; they are recorded in ErrorNumber and
' ErrorDescription, and the Boolean methods return False. Go_GetNextValue uses Go_ExecuteCommand
' to read a column's MAX or MIN and steps one past it.
Imports System.Data.SqlClient

Public Class clsSQLT

    ''' <summary>
    ''' Chooses which ADO.NET execute call Go_ExecuteCommand makes; Indefinido runs nothing and
    ''' yields Nothing.
    ''' </summary>
    Public Enum sExecuteType
        Indefinido = 0
        ExecuteNoReader = 1
        ExecuteScalar = 2
        ExecuteReader = 3
    End Enum

    ''' <summary>
    ''' Every catch here sets -1 and the exception text. Only Go_ExecuteCommand clears them first,
    ''' so after other methods they may still hold an earlier error.
    ''' </summary>
    Public Shared ErrorNumber As Long
    Public Shared ErrorDescription As String

    Public Shared dbConnection As SqlConnection
    Public Shared dbcommand As SqlCommand
    Public Shared dbtransaction As SqlTransaction

    ''' <summary>
    ''' Returns MAX+1 for "+" or MIN-1 for "-". For example, a MAX of 41 gives 42, and an empty
    ''' table gives 1 or -1. It runs on the shared command, so Go_SqlCreateCommand must already have
    ''' been called. It returns 0 when the connection is not open.
    ''' </summary>
    Public Function Go_GetNextValue(ByVal TabName As String, ByVal TabField As String, Optional ByVal Signal As String = "+") As Long

        ' Any runtime error jumps to the handler, which resumes at the cleanup label, so the
        ' caller gets whatever lRet held (0 if no row was read).
        On Error GoTo Err_Go_GetNextValue

        Dim lRet As Long = 0

        Dim oRs As SqlDataReader
        Dim sSQL As String = ""

        If clsSQLT.dbConnection.State <> ConnectionState.Open Then
            GoTo Fin_Go_GetNextValue
        End If
        If Signal = "+" Then
            sSQL = "SELECT MAX(" & TabField & ") as MAXVAL FROM " & TabName
        ElseIf Signal = "-" Then
            sSQL = "SELECT MIN(" & TabField & ") as MAXVAL FROM " & TabName
        End If

        ' The reader must be closed before the shared command runs again, because a connection
        ' allows only one open reader by default.
        oRs = Go_ExecuteCommand(sSQL, sExecuteType.ExecuteReader)

        If Not IsNothing(oRs) Then
            ' An aggregate query returns one row, so this loop runs once.
            While oRs.Read()
                ' MAX or MIN over no rows is NULL, which IsNumeric rejects, so the start value 1
                ' or -1 is used.
                If IsNumeric(oRs.Item("MAXVAL")) Then
                    If Signal = "+" Then
                        lRet = Val(oRs.Item("MAXVAL")) + 1
                    ElseIf Signal = "-" Then
                        lRet = Val(oRs.Item("MAXVAL")) - 1
                    End If
                Else
                    If Signal = "+" Then
                        lRet = 1
                    ElseIf Signal = "-" Then
                        lRet = -1
                    End If
                End If
            End While
        End If

        oRs.Close()

Fin_Go_GetNextValue:
        ' Skips closing when the reader was never opened or is already closed.
        If Not IsNothing(oRs) AndAlso Not oRs.IsClosed Then oRs.Close()
        oRs = Nothing
        Return lRet

Err_Go_GetNextValue:
        Resume Fin_Go_GetNextValue

    End Function

    ''' <summary>
    ''' Replaces the shared connection on every call; returns True only if Open succeeds.
    ''' </summary>
    Public Shared Function Go_SqlOpenConnection(ByVal CnnStr As String) As Boolean

        Dim bResult As Boolean = False

        Try
            clsSQLT.dbConnection = New SqlConnection(CnnStr)
            clsSQLT.dbConnection.Open()

            bResult = True
        Catch ex As Exception
            clsSQLT.ErrorNumber = -1 ' no hay error en la base de datos
            clsSQLT.ErrorDescription = ex.ToString()
        End Try

        Return bResult

    End Function

    Public Shared Sub Go_SqlCloseConnection()

        Try
            If dbConnection.State = ConnectionState.Open Then
                clsSQLT.dbConnection.Close()
            End If
        Catch ex As Exception
            clsSQLT.ErrorNumber = -1 ' no hay error en la base de datos
            clsSQLT.ErrorDescription = ex.ToString()
        End Try

    End Sub

    ''' <summary>
    ''' When WithTransaction is True, the transaction is attached to the command, so later
    ''' Go_ExecuteCommand calls run inside it until commit or rollback. The connection must already
    ''' be open.
    ''' </summary>
    Public Shared Function Go_SqlCreateCommand(Optional ByVal WithTransaction As Boolean = False) As Boolean

        Dim bResult As Boolean = False

        Try
            clsSQLT.dbcommand = New SqlCommand
            If WithTransaction Then
                clsSQLT.dbtransaction = clsSQLT.dbConnection.BeginTransaction("")
                clsSQLT.dbcommand.Transaction = dbtransaction
            End If
            clsSQLT.dbcommand.Connection = dbConnection

            bResult = True
        Catch ex As Exception
            clsSQLT.ErrorNumber = -1 ' no hay error en la base de datos
            clsSQLT.ErrorDescription = ex.ToString()
        End Try

        Return bResult

    End Function

    ''' <summary>
    ''' Only clears the shared reference, so Go_SqlCreateCommand must run again before the next
    ''' Go_ExecuteCommand.
    ''' </summary>
    Public Shared Function Go_SqlCloseCommand(Optional ByVal Transaction As Boolean = False) As Boolean

        Dim bResult As Boolean = False

        Try
            clsSQLT.dbcommand = Nothing
            bResult = True
        Catch ex As Exception
            clsSQLT.ErrorNumber = -1 ' no hay error en la base de datos
            clsSQLT.ErrorDescription = ex.ToString()
        End Try

        Return bResult

    End Function

    ''' <summary>
    ''' Commits the transaction started by Go_SqlCreateCommand(True). Without one, the call fails
    ''' and returns False.
    ''' </summary>
    Public Shared Function Go_SqlCommitTransaction() As Boolean

        Dim bResult As Boolean = False

        Try
            clsSQLT.dbtransaction.Commit()
            bResult = True
        Catch ex As Exception
            clsSQLT.ErrorNumber = -1 ' no hay error en la base de datos
            clsSQLT.ErrorDescription = ex.ToString()
        End Try

        Return bResult

    End Function

    Public Shared Function Go_SqlRollBackTransaction() As Boolean

        Dim bResult As Boolean = False

        Try
            clsSQLT.dbtransaction.Rollback()
            bResult = True
        Catch ex As Exception
            clsSQLT.ErrorNumber = -1 ' no hay error en la base de datos
            clsSQLT.ErrorDescription = ex.ToString()
        End Try

        Return bResult

    End Function

    ''' <summary>
    ''' Returns the affected-row count, an open SqlDataReader that the caller must close, or the
    ''' first column of the first row. It returns Nothing for Indefinido, a closed connection or an
    ''' error.
    ''' </summary>
    Public Shared Function Go_ExecuteCommand(ByVal sSQL As String, ByVal ExecuteType As sExecuteType) As Object

        Dim oResult As Object = Nothing

        Try
            clsSQLT.ErrorNumber = 0
            clsSQLT.ErrorDescription = ""
            ' A closed connection returns Nothing without recording an error.
            If clsSQLT.dbConnection.State = ConnectionState.Open Then
                Select Case ExecuteType
                    Case sExecuteType.Indefinido
                    Case sExecuteType.ExecuteNoReader
                        clsSQLT.dbcommand.CommandText = sSQL
                        oResult = clsSQLT.dbcommand.ExecuteNonQuery
                    Case sExecuteType.ExecuteReader
                        clsSQLT.dbcommand.CommandText = sSQL
                        oResult = clsSQLT.dbcommand.ExecuteReader(CommandBehavior.Default)
                    Case sExecuteType.ExecuteScalar
                        clsSQLT.dbcommand.CommandText = sSQL
                        oResult = clsSQLT.dbcommand.ExecuteScalar
                End Select
            End If
        Catch ex As Exception
            clsSQLT.ErrorNumber = -1 ' no hay error en la base de datos
            clsSQLT.ErrorDescription = ex.ToString()
        End Try

        Return oResult

    End Function

End Class
