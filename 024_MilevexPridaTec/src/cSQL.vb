' Wraps SQL Server access for the application. It keeps connection settings, builds the connection
' string from them and runs text commands as readers, scalars, row-count writes or a
' DataAdapter-based single-field update. Most calls share one lazily opened main connection. The
' three-argument reader overload instead hands out readers on a growing array of extra
' connections, which JEndExecuteSQL later trims. Every execute method first clears the error
' state; on failure it logs the exception, sets ErrorNumber to -1 and returns an empty or zero
' result instead of throwing. Helpers turn strings, numbers and dates into SQL literal text, with
' dates passing through a DATE(yyyy,mm,dd) token that SQLPrepareDate2String rewrites into a quoted
' ISO string.
Option Compare Text

Imports System.Data.SqlClient
Imports System.Data.Sql


''' <summary>
''' Option Compare Text makes the Like tests and the = string comparisons in this class
''' case-insensitive. The InStr calls in FindDateToken pass CompareMethod.Binary, so only upper-case
''' "DATE(" is found.
''' </summary>
Public Class cSQL

    ''' <summary>
    ''' Seconds each SqlCommand may run before timing out; applied to every command the class
    ''' creates.
    ''' </summary>
    Public Const CMDTIMEOUT_VALUE As Integer = 60

    ''' <summary>
    ''' ErrorNumber is 0 after a successful call and -1 after a caught failure. ClearErro resets
    ''' both error fields at the start of each execute, so they describe only the latest call.
    ''' </summary>
    Private m_ErrorNumber As Long
    Private m_ErrorDescription As String

    Private m_Server As String
    Private m_Database As String
    Private m_Login As String
    Private m_Password As String
    Private m_UseIntegratedSecurity As Boolean

    ''' <summary>
    ''' Replacement date used by PrepareDateToSQL for empty or non-date input.
    ''' </summary>
    Private Const DATA_VAZIA = "1900-01-01"
    ''' <summary>
    ''' Fixed two decimals and no thousands grouping, e.g. 1234.5 formats as 1234.50 with the
    ''' culture's decimal mark.
    ''' </summary>
    Private Const F_SQL = "###########0.00"

    Public Property Server As String
        Get
            Return m_Server
        End Get
        Set(value As String)
            m_Server = value
        End Set
    End Property

    Public Property Database As String
        Get
            Return m_Database
        End Get
        Set(value As String)
            m_Database = value
        End Set
    End Property

    Public Property Login As String
        Get
            Return m_Login
        End Get
        Set(value As String)
            m_Login = value
        End Set
    End Property

    Public Property Password As String
        Get
            Return m_Password
        End Get
        Set(value As String)
            m_Password = value
        End Set
    End Property

    Public Property UseIntegratedSecurity As Boolean
        Get
            Return m_UseIntegratedSecurity
        End Get
        Set(value As Boolean)
            m_UseIntegratedSecurity = value
        End Set
    End Property


    Private m_dbPath As String

    ''' <summary>
    ''' The Jdb* properties expose the adapter, connection, command and dataset created by the
    ''' latest JExecuteSQL call. Each call replaces m_dbCommand, so a reference read earlier still
    ''' points to the older object.
    ''' </summary>
    Public Property JdbDataAdapter As SqlClient.SqlDataAdapter
        Get
            Return m_dbDataAdapter
        End Get
        Set(value As SqlClient.SqlDataAdapter)
            m_dbDataAdapter = value
        End Set
    End Property


    Public Property JdbConnection As SqlClient.SqlConnection
        Get
            Return m_dbConnection
        End Get
        Set(value As SqlClient.SqlConnection)
            m_dbConnection = value
        End Set
    End Property


    Public Property JdbDataReader As SqlClient.SqlDataReader
        Get
            Return m_dbDataReader
        End Get
        Set(value As SqlClient.SqlDataReader)
            m_dbDataReader = value
        End Set
    End Property

    Public Property JdbCommand As SqlClient.SqlCommand
        Get
            Return m_dbCommand
        End Get
        Set(value As SqlClient.SqlCommand)
            m_dbCommand = value
        End Set
    End Property

    Public Property JdbDataSet As Data.DataSet
        Get
            Return m_dbDataSet
        End Get
        Set(value As Data.DataSet)
            m_dbDataSet = value
        End Set
    End Property


    Private m_dbDataAdapter As SqlClient.SqlDataAdapter
    Private m_dbConnection As SqlClient.SqlConnection
    Private m_dbDataReader As SqlClient.SqlDataReader
    Private m_dbCommand As SqlClient.SqlCommand
    Private m_dbDataSet As Data.DataSet

    ''' <summary>
    ''' Extra read connections live in slots 1 to dbMaxConnectionsRead; slot 0 is allocated by ReDim
    ''' but never filled.
    ''' </summary>
    Dim dbConnectionRead() As SqlClient.SqlConnection
    ''' <summary>
    ''' Highest slot in use. 0 means no extra read connection exists yet, and SqlOpenConnection
    ''' resets it to 0.
    ''' </summary>
    Dim dbMaxConnectionsRead As Long


    Private m_dbConnectionString As String

    ''' <summary>
    ''' Setting this property ignores the assigned value. It rebuilds the string from the current
    ''' server, database and credentials, or uses SSPI Windows authentication when
    ''' UseIntegratedSecurity is True. The class assigns True to it only to trigger that rebuild.
    ''' </summary>
    Public Property jdbConnectionString As String
        Get
            Return m_dbConnectionString
        End Get
        Set(value As String)
            If UseIntegratedSecurity = False Then
                m_dbConnectionString = "Data Source=" & m_Server & ";Initial Catalog=" & m_Database & ";User ID=" & m_Login & ";Password=" & m_Password
            Else
                m_dbConnectionString = "Data Source=" & m_Server & ";Initial Catalog=" & m_Database & ";Integrated Security=SSPI;"
            End If

        End Set
    End Property

    Public ReadOnly Property ErrorNumber As Long
        Get
            Return m_ErrorNumber
        End Get
    End Property

    Public ReadOnly Property ErrorDescription As String
        Get
            Return m_ErrorDescription
        End Get
    End Property

    ''' <summary>
    ''' Returns the number as text with two decimals and a period as decimal mark in any culture,
    ''' e.g. 3.456 becomes "3.46". Returns "" if formatting throws.
    ''' </summary>
    Public Function PrepareDoubleToSQL(theDouble As Double) As String
        Dim retVal As String = ""
        Try
            retVal = Format(theDouble, F_SQL)
            retVal = retVal.Replace(",", ".")
        Catch ex As Exception

        End Try

        Return retVal
    End Function

    ''' <summary>
    ''' With onlyDate False it returns a token for SQLPrepareDate2String, e.g. "2024-03-05" gives
    ''' "DATE(2024,03,05)". With onlyDate True it returns the date itself, converted to text in the
    ''' current culture. Empty or unparsable input is treated as 1900-01-01, and any exception
    ''' yields "".
    ''' </summary>
    Public Function PrepareDateToSQL(theDate As String, Optional onlyDate As Boolean = False) As String
        Dim retVal As String = ""
        Try
            If theDate = "" Then theDate = DATA_VAZIA
            If Not IsDate(theDate) Then
                theDate = DATA_VAZIA
            End If
            If onlyDate = True Then
                retVal = DateSerial(Year(theDate), Month(theDate), CDate(theDate).Day)
            Else
                retVal = "DATE(" & Format(Year(theDate), "0000") & "," & Format(Month(theDate), "00") & "," & Format(CDate(theDate).Day, "00") & ")"
            End If

        Catch ex As Exception

        End Try
        Return retVal
    End Function

    ''' <summary>
    ''' Doubles each single quote so the text can sit inside a quoted SQL literal, e.g. O'Neil
    ''' becomes O''Neil.
    ''' </summary>
    Function PrepareStringToSQL(ByVal theStr As String) As String
        On Error Resume Next
        PrepareStringToSQL = Replace(theStr, "'", "''")
    End Function

    ''' <summary>
    ''' Replaces DATE(yyyy,mm,dd) tokens with quoted ISO dates, e.g. "WHERE D &gt; DATE(2024,03,05)"
    ''' becomes "WHERE D &gt; '2024-03-05'". Each recursion handles one distinct token.
    ''' </summary>
    Function SQLPrepareDate2String(ByVal xSQL As String) As String
        Dim anoStr As Long
        Dim diaStr As Long
        Dim mesStr As Long
        Dim ii As Long
        Dim theDateStr As String
        Dim xPos As Long
        Dim xPosFim As Long
        Dim theDate As String

        SQLPrepareDate2String = xSQL

        ' Receives the 1-based position of the first well-formed token, or 0. A result of 0 skips
        ' the block and ends the recursion.
        xPos = FindDateToken(SQLPrepareDate2String)
        If xPos > 0 Then
            ' Estou a contar com : DATE(yyyy,mm,dd)
            anoStr = Val(Mid$(SQLPrepareDate2String, xPos + 5, 4))
            ' The commas and the closing parenthesis are searched from the token start.
            ' FindDateToken has already matched the fixed 16-character layout, so they fall at
            ' known places inside the token.
            ii = InStr(CInt(xPos), SQLPrepareDate2String, ",")
            mesStr = Val(Mid$(SQLPrepareDate2String, ii + 1, 2))
            ii = InStr(CInt(ii + 1), SQLPrepareDate2String, ",")
            diaStr = Val(Mid$(SQLPrepareDate2String, ii + 1, 2))
            xPosFim = InStr(CInt(xPos), SQLPrepareDate2String, ")")
            theDateStr = Mid$(SQLPrepareDate2String, xPos, xPosFim - xPos + 1)
            theDate = "'" & Format(anoStr, "0000") & "-" & Format(mesStr, "00") & "-" & Format(diaStr, "00") & "'"
            ' Binary compare with a count of -1 replaces every identical copy of the token at
            ' once. The recursive call then handles the next distinct token until none is left.
            SQLPrepareDate2String = Replace(SQLPrepareDate2String, theDateStr, theDate, 1, -1, CompareMethod.Binary)
            SQLPrepareDate2String = SQLPrepareDate2String(SQLPrepareDate2String)
        End If


    End Function

    ''' <summary>
    ''' Finds the first "DATE(" followed by four digits, a comma, two digits, a comma, two digits
    ''' and ")". A match preceded by a letter, digit or underscore is skipped, so an identifier that
    ''' merely ends in DATE is not taken as a token.
    ''' </summary>
    Private Function FindDateToken(ByVal theSQL As String) As Long
        Dim p As Long = InStr(1, theSQL, "DATE(", CompareMethod.Binary)
        Do While p > 0
            If Mid$(theSQL, p, 16) Like "DATE(####,##,##)" Then
                If p = 1 OrElse Not (Mid$(theSQL, p - 1, 1) Like "[A-Za-z0-9_]") Then Return p
            End If
            p = InStr(p + 1, theSQL, "DATE(", CompareMethod.Binary)
        Loop
        Return 0
    End Function

    ''' <summary>
    ''' Reads MAX of the ID column through the scalar-string overload and adds 1, e.g. a maximum of
    ''' 41 gives 42. When the scalar read fails, that overload returns "0", so the result is 1. The
    ''' string is converted implicitly to Integer.
    ''' </summary>
    Public Function GetNewID(theIDFieldName As String, theIDTableName As String) As Integer
        Dim z_ret As Integer = 0
        z_ret = JExecuteSQL(True, "SELECT MAX(" & theIDFieldName & ") AS TOTAL FROM " & theIDTableName)
        z_ret = z_ret + 1
        Return z_ret
    End Function

    ''' <summary>
    ''' True only for a non-null reader that has at least one row.
    ''' </summary>
    Public Function IsRsOK(theOleDbDataReader As SqlClient.SqlDataReader) As Boolean

        Dim z_ret As Boolean = False
        If Not IsNothing(theOleDbDataReader) Then
            If theOleDbDataReader.HasRows Then
                z_ret = True
            End If
        End If

        Return z_ret
    End Function

    ''' <summary>
    ''' Closing the reader also closes its connection when it came from the three-argument
    ''' JExecuteSQL, which uses CommandBehavior.CloseConnection. The loop then drops closed
    ''' connections from the top of the array downward and stops at the first one not closed. For
    ''' example, slots 1-3 with 3 closed and 2 open leave two slots. Errors are swallowed.
    ''' </summary>
    Public Sub JEndExecuteSQL(theOleDbDataReader As SqlClient.SqlDataReader)
        Try
            If Not IsNothing(theOleDbDataReader) Then theOleDbDataReader.Close()
            For i As Long = dbMaxConnectionsRead To 1 Step -1
                If dbConnectionRead(i).State <> 0 Then Exit For
                dbMaxConnectionsRead = dbMaxConnectionsRead - 1
                ReDim Preserve dbConnectionRead(0 To dbMaxConnectionsRead)
            Next

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Opens a reader on the shared main connection, opening it first if needed. Default behaviour
    ''' leaves that connection open when the reader closes. Returns Nothing on failure.
    ''' </summary>
    Public Function JExecuteSQL(theSQLCommand_ToReadFast As String, TotalDataReadears As Integer) As SqlClient.SqlDataReader
        ClearErro()
        Dim dbRs As SqlClient.SqlDataReader = Nothing
        Try
            SQLOpenConnectionBefore()
            m_dbCommand = New SqlClient.SqlCommand(theSQLCommand_ToReadFast, m_dbConnection)
            m_dbCommand.CommandTimeout = CMDTIMEOUT_VALUE
            dbRs = m_dbCommand.ExecuteReader(CommandBehavior.Default)
        Catch ex As Exception
            m_ErrorNumber = -1
            m_ErrorDescription = ex.ToString
            Util.o.Log.M_Log.WriteLog(ex.ToString(), Util.o.Log.clsMain.eLogtype.Erro, False)
        End Try
        Return dbRs
    End Function



    ''' <summary>
    ''' Returns a reader on one of the extra read connections. A new slot is added when none exists
    ''' or forceNewConnection is True; otherwise the highest slot is reused and reopened if closed.
    ''' The reader closes its connection when it is closed, so callers pass it to JEndExecuteSQL
    ''' afterwards.
    ''' </summary>
    Public Function JExecuteSQL(theSQLCommand_ToReadFast As String, forceNewConnection As Boolean, NaoUsar As Boolean) As SqlClient.SqlDataReader
        ClearErro()
        Dim dbRs As SqlClient.SqlDataReader = Nothing
        Try
            If dbMaxConnectionsRead = 0 Or forceNewConnection = True Then
                dbMaxConnectionsRead = dbMaxConnectionsRead + 1
                ReDim Preserve dbConnectionRead(0 To dbMaxConnectionsRead)
                ' Rebuilds m_dbConnectionString from the current settings before the new
                ' connection is created; the True value itself is discarded.
                jdbConnectionString = True
                dbConnectionRead(dbMaxConnectionsRead) = New SqlClient.SqlConnection(m_dbConnectionString)
            End If
            ' State 0 is ConnectionState.Closed.
            If dbConnectionRead(dbMaxConnectionsRead).State = 0 Then dbConnectionRead(dbMaxConnectionsRead).Open()
            m_dbCommand = New SqlClient.SqlCommand(theSQLCommand_ToReadFast, dbConnectionRead(dbMaxConnectionsRead))
            m_dbCommand.CommandTimeout = CMDTIMEOUT_VALUE
            dbRs = m_dbCommand.ExecuteReader(CommandBehavior.CloseConnection)

        Catch ex As Exception
            m_ErrorNumber = -1
            m_ErrorDescription = ex.ToString
            Util.o.Log.M_Log.WriteLog(ex.ToString(), Util.o.Log.clsMain.eLogtype.Erro, False)
        End Try
        Return dbRs
    End Function

    ''' <summary>
    ''' Runs a non-query on the main connection and returns ExecuteNonQuery's count. That is the
    ''' number of affected rows, or -1 for statements that report none; the method returns 0 on
    ''' failure.
    ''' </summary>
    Public Function JExecuteSQL(theSQLCommand_ToUpdateOrWrite As String, updateOrWrite As Boolean) As Integer
        ClearErro()
        Dim z_ret As Integer = 0
        Try
            SQLOpenConnectionBefore()
            m_dbCommand = New SqlClient.SqlCommand(theSQLCommand_ToUpdateOrWrite, m_dbConnection)
            m_dbCommand.CommandTimeout = CMDTIMEOUT_VALUE
            z_ret = m_dbCommand.ExecuteNonQuery()
        Catch ex As Exception
            m_ErrorNumber = -1
            m_ErrorDescription = ex.ToString
            Util.o.Log.M_Log.WriteLog(ex.ToString(), Util.o.Log.clsMain.eLogtype.Erro, False)
        End Try
        Return z_ret
    End Function

    ''' <summary>
    ''' Returns the first column of the first row as text. Returns "0" when the command fails, since
    ''' z_ret starts as 0 converted to a string.
    ''' </summary>
    Public Function JExecuteSQL(isBLOB As Boolean, theSQLCommand_ToReadBLOB As String) As String
        ClearErro()
        Dim z_ret As String = 0
        Try
            SQLOpenConnectionBefore()
            m_dbCommand = New SqlClient.SqlCommand(theSQLCommand_ToReadBLOB, m_dbConnection)
            m_dbCommand.CommandTimeout = CMDTIMEOUT_VALUE
            z_ret = CStr(m_dbCommand.ExecuteScalar)
        Catch ex As Exception
            m_ErrorNumber = -1
            m_ErrorDescription = ex.ToString
            Util.o.Log.M_Log.WriteLog(ex.ToString(), Util.o.Log.clsMain.eLogtype.Erro, False)
        End Try
        Return z_ret
    End Function

    ''' <summary>
    ''' Loads the rows the select returns, sets one field on the first row only, and writes it back
    ''' through an UPDATE that SqlCommandBuilder generates. AddWithKey loads the key information the
    ''' builder needs to match the row. The return value is 0 on every path, so callers must check
    ''' ErrorNumber.
    ''' </summary>
    Public Function JExecuteSQL(theSQLCommand_ToUpdateBLOB As String, theBLOBTableName As String, theBLOBFieldName As String, theBLOBFieldValue As String) As Integer
        ClearErro()
        Dim z_ret As Integer = 0
        Try
            SQLOpenConnectionBefore()
            m_dbDataSet = New Data.DataSet()

            m_dbDataAdapter = New SqlClient.SqlDataAdapter(theSQLCommand_ToUpdateBLOB, m_dbConnection)
            Dim ds2msaccess As SqlClient.SqlCommandBuilder = New SqlClient.SqlCommandBuilder(m_dbDataAdapter)
            m_dbDataAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
            m_dbDataAdapter.Fill(m_dbDataSet, theBLOBTableName)

            ' With no row found, nothing is written and the function returns 0 without setting an
            ' error.
            If m_dbDataSet.Tables(theBLOBTableName).Rows.Count = 0 Then Exit Function
            m_dbDataSet.Tables(theBLOBTableName).Rows(0).Item(theBLOBFieldName) = theBLOBFieldValue
            m_dbDataAdapter.Update(m_dbDataSet, theBLOBTableName)
            m_dbDataSet.Tables(theBLOBTableName).AcceptChanges()
        Catch ex As Exception
            m_ErrorNumber = -1
            m_ErrorDescription = ex.ToString
            Util.o.Log.M_Log.WriteLog(ex.ToString(), Util.o.Log.clsMain.eLogtype.Erro, False)
        End Try
        Return z_ret
    End Function

    ''' <summary>
    ''' Closes every open extra read connection and the main connection, but keeps the array and its
    ''' count. Later read calls therefore reuse and reopen the top slot. Errors are swallowed.
    ''' </summary>
    Public Sub SqlCloseConnection()
        Try
            Dim i As Long
            For i = 1 To dbMaxConnectionsRead
                If dbConnectionRead(i).State = ConnectionState.Open Then dbConnectionRead(i).Close()
            Next
            If Not (m_dbConnection Is Nothing) Then m_dbConnection.Close()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Opens the main connection only when it does not exist or is closed. Returns True only when a
    ''' new one was opened, so False can also mean it was already open.
    ''' </summary>
    Private Function SQLOpenConnectionBefore() As Boolean
        Try
            SQLOpenConnectionBefore = False
            If IsNothing(m_dbConnection) Then
                SQLOpenConnectionBefore = SqlOpenConnection()
            Else
                If m_dbConnection.State = 0 Then
                    SQLOpenConnectionBefore = SqlOpenConnection()
                End If
            End If
        Catch ex As Exception
            m_ErrorNumber = -1
            m_ErrorDescription = ex.ToString
            Util.o.Log.M_Log.WriteLog(ex.ToString(), Util.o.Log.clsMain.eLogtype.Erro, False)
        End Try
    End Function

    ''' <summary>
    ''' Each call builds a fresh connection from the current settings and replaces m_dbConnection.
    ''' It also zeroes the read-connection count, so the next extra read connection starts again at
    ''' slot 1.
    ''' </summary>
    Private Function SqlOpenConnection() As Boolean
        dbMaxConnectionsRead = 0
        SqlOpenConnection = False

        jdbConnectionString = True

        Try
            m_dbConnection = New SqlClient.SqlConnection(m_dbConnectionString)
            m_dbConnection.Open()
            SqlOpenConnection = True
        Catch ex As Exception
            m_ErrorNumber = -1
            m_ErrorDescription = ex.ToString
            Util.o.Log.M_Log.WriteLog(ex.ToString(), Util.o.Log.clsMain.eLogtype.Erro, False)
        End Try
    End Function

    ''' <summary>
    ''' Returns MAX(TabField)+1 using a forced new read connection, e.g. 41 gives 42. A non-numeric
    ''' result, such as NULL on an empty table, gives 1. Any error jumps to Erro, which resumes at
    ''' Sair, so the reader and its connection are still released.
    ''' </summary>
    Public Function JGetNextValue(TabName As String, TabField As String) As Long
        On Error GoTo Erro

        Dim theMaxValue As Long = 1
        Dim theSQL As String = "SELECT MAX(" & TabField & ") as MAXVAL FROM " & TabName
        theMaxValue = 1
        Dim theRs As SqlClient.SqlDataReader = JExecuteSQL(theSQL, True, True)
        If Not IsNothing(theRs) Then
            Do While theRs.Read
                If IsNumeric(theRs("MAXVAL")) Then
                    theMaxValue = Val(theRs("MAXVAL")) + 1
                Else
                    theMaxValue = 1
                End If
            Loop
        End If
Sair:
        JEndExecuteSQL(theRs)
        theRs = Nothing

        Return theMaxValue
Erro:
        Resume Sair
    End Function


    Private Sub ClearErro()
        m_ErrorNumber = 0
        m_ErrorDescription = ""
    End Sub

    ''' <summary>
    ''' Only stores the settings. An already open main connection keeps the old ones until it is
    ''' reopened, because the connection string is rebuilt only when a connection is created. The
    ''' Long result is never set, so it is always 0.
    ''' </summary>
    Public Function SetSQLServer(theServer As String, theDatabase As String, theLogin As String, thePassword As String, Optional useIntegratedSecurity As Boolean = False) As Long
        Try
            m_Server = theServer
            m_Database = theDatabase
            m_Login = theLogin
            m_Password = thePassword
            m_UseIntegratedSecurity = useIntegratedSecurity
        Catch ex As Exception
        End Try

    End Function

End Class
