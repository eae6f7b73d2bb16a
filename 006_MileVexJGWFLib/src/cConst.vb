''' <summary>
''' Wraps SQL Server access through SqlClient. Connection settings come from SetSQLServer, or a full
''' string is given through jdbConnectionString, and the connection string is rebuilt each time a
''' connection is created. Writes, scalar reads, memo-field updates and the two-argument reader
''' share one main connection, which SQLOpenConnectionBefore opens lazily. The other reader
''' overloads open connections kept in a 1-based array whose top slot is the current one; passing
''' their readers to JEndExecuteSQL pops closed slots off again. Exceptions are swallowed and
''' reported through ErrorNumber (-1) and ErrorDescription, and Dispose closes every connection.
''' </summary>
Public Class cSQL
    Implements IDisposable

    ''' <summary>
    ''' Set to -1 on any caught exception; each JExecuteSQL overload resets it to 0 first, so it
    ''' only reflects the latest call.
    ''' </summary>
    Private m_ErrorNumber As Long
    ''' <summary>
    ''' Holds the full exception text (ex.ToString), not just the message.
    ''' </summary>
    Private m_ErrorDescription As String

    Private m_Server As String
    Private m_Database As String
    Private m_Login As String
    Private m_Password As String
    Private m_UseIntegratedSecurity As Boolean
    Const DATA_VAZIA = "1900-01-01"
    ''' <summary>
    ''' No grouping comma, so 1234.5 formats as "1234.50" (or "1234,50" under a comma-decimal
    ''' culture, fixed by PrepareDoubleToSQL).
    ''' </summary>
    Const F_SQL = "###########0.00"

#Region "Variáveis Privadas Genéricas relativas à DB"

    Dim m_dbPath As String
    Private m_dbDataAdapter As SqlClient.SqlDataAdapter
    Private m_dbConnection As SqlClient.SqlConnection
    Private m_dbDataReader As SqlClient.SqlDataReader
    Private m_dbCommand As SqlClient.SqlCommand
    Private m_dbDataSet As DataSet
    ''' <summary>
    ''' Reader connections, indexed from 1; slot 0 exists after ReDim but is never used. The slot at
    ''' dbMaxConnectionsRead is the one the reader overload reuses.
    ''' </summary>
    Private dbConnectionRead() As SqlClient.SqlConnection
    ''' <summary>
    ''' Number of live slots in dbConnectionRead; 0 means the array may be Nothing.
    ''' </summary>
    Private dbMaxConnectionsRead As Long
    Private m_dbConnectionString As String
    ''' <summary>
    ''' Once non-empty, every later set of jdbConnectionString uses this string and ignores
    ''' SetSQLServer's values.
    ''' </summary>
    Private m_dbGivenConnectionString As String
    ''' <summary>
    ''' Seconds for each SqlCommand's CommandTimeout.
    ''' </summary>
    Const CMDTIMEOUT = 60
#End Region


#Region " SQL "

    Public Property Server() As String
        Get
            Server = m_Server
        End Get
        Set(ByVal value As String)
            m_Server = value
        End Set
    End Property

    Public Property Database() As String
        Get
            Database = m_Database
        End Get
        Set(ByVal value As String)
            m_Database = value
        End Set
    End Property

    Public Property Login() As String
        Get
            Login = m_Login
        End Get
        Set(ByVal value As String)
            m_Login = value
        End Set
    End Property

    Public Property Password() As String
        Get
            Password = m_Password
        End Get
        Set(ByVal value As String)
            m_Password = value
        End Set
    End Property

    Public Property UseIntegratedSecurity() As Boolean
        Get
            UseIntegratedSecurity = m_UseIntegratedSecurity
        End Get
        Set(ByVal value As Boolean)
            m_UseIntegratedSecurity = value
        End Set
    End Property

    Public Property JdbDataAdapter() As SqlClient.SqlDataAdapter
        Get
            JdbDataAdapter = m_dbDataAdapter
        End Get
        Set(ByVal value As SqlClient.SqlDataAdapter)
            m_dbDataAdapter = value
        End Set
    End Property

    Public Property JdbConnection() As SqlClient.SqlConnection
        Get
            JdbConnection = m_dbConnection
        End Get
        Set(ByVal value As SqlClient.SqlConnection)
            m_dbConnection = value
        End Set
    End Property

    Public Property JdbDataReader() As SqlClient.SqlDataReader
        Get
            JdbDataReader = m_dbDataReader
        End Get
        Set(ByVal value As SqlClient.SqlDataReader)
            m_dbDataReader = value
        End Set
    End Property

    Public Property JdbCommand() As SqlClient.SqlCommand
        Get
            JdbCommand = m_dbCommand
        End Get
        Set(ByVal value As SqlClient.SqlCommand)
            m_dbCommand = value
        End Set
    End Property

    Public Property JdbDataSet() As DataSet
        Get
            JdbDataSet = m_dbDataSet
        End Get
        Set(ByVal value As DataSet)
            m_dbDataSet = value
        End Set
    End Property

    Public Property jdbConnectionString() As String
        Get
            jdbConnectionString = m_dbConnectionString
        End Get
        Set(ByVal value As String)
            ' A full connection string, once given, is the one used from then on; any other
            ' value rebuilds the string from SetSQLServer's settings.
            If InStr(value, "=") > 0 Then m_dbGivenConnectionString = value
            ' Setting the property to 1 (as the open methods do) gives "1", which has no "=", so
            ' it only triggers this rebuild.
            If m_dbGivenConnectionString <> "" Then
                m_dbConnectionString = m_dbGivenConnectionString
                Exit Property
            End If
            If Not UseIntegratedSecurity Then
                ' Credentials go into the string as given, with no quoting or escaping.
                m_dbConnectionString = "Data Source=" + m_Server + ";Initial Catalog=" + m_Database + ";User ID=" + m_Login + ";Password=" + m_Password
            Else
                m_dbConnectionString = "Data Source=" + m_Server + ";Initial Catalog=" + m_Database + ";Integrated Security=SSPI;"
            End If
            m_dbConnectionString += ";Connection Timeout=60"
        End Set
    End Property

    Public Sub SqlCloseConnection()
        Try

            ' Closes the reader slots first; the count and array are left as they are, and
            ' SqlOpenConnection later resets the count.
            For ArrayPosition As Long = 1 To dbMaxConnectionsRead
                If dbConnectionRead(ArrayPosition).State = ConnectionState.Open Then
                    dbConnectionRead(ArrayPosition).Close()
                End If

            Next

            If Not m_dbConnection Is Nothing Then
                m_dbConnection.Close()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when this call opened a new connection; an already open connection or a
    ''' failure both give False, and ErrorNumber tells them apart.
    ''' </summary>
    Public Function SQLOpenConnectionBefore() As Boolean
        Try
            SQLOpenConnectionBefore = False
            If IsNothing(m_dbConnection) Then
                SQLOpenConnectionBefore = SqlOpenConnection()
            Else
                ' Only Closed triggers a reopen; any other state is left alone.
                If m_dbConnection.State = ConnectionState.Closed Then
                    SQLOpenConnectionBefore = SqlOpenConnection()
                End If
            End If
        Catch ex As Exception
            m_ErrorNumber = -1
            m_ErrorDescription = ex.ToString
        End Try
    End Function

    Private Function SqlOpenConnection() As Boolean
        ' Forgets the reader slots, so the next three-argument reader call starts a new slot 1.
        dbMaxConnectionsRead = 0
        SqlOpenConnection = False
        jdbConnectionString = 1
        Try
            ' A new SqlConnection object replaces the old main one each time.
            m_dbConnection = New SqlClient.SqlConnection(m_dbConnectionString)
            m_dbConnection.Open()
            SqlOpenConnection = True
        Catch ex As Exception
            m_ErrorNumber = -1
            m_ErrorDescription = ex.ToString
        End Try
    End Function

    Public ReadOnly Property ErrorNumber() As Long
        Get
            ErrorNumber = m_ErrorNumber
        End Get
    End Property

    Public ReadOnly Property ErrorDescription() As String
        Get
            ErrorDescription = m_ErrorDescription
        End Get
    End Property

#End Region

#Region "Métodos de Transformação de Dados"

#Region " Help Functions "


    ''' <summary>
    ''' Example: 3.14159 gives "3.14"; under a comma-decimal culture Format yields "3,14" and the
    ''' Replace turns it into "3.14".
    ''' </summary>
    Public Function PrepareDoubleToSQL(ByVal theDouble As Double) As String
        'FUNÇÃO PARA PRPARAR DOUBLE PARA MANDAR PARA O SQL SERVER
        Dim result As String = ""
        Try
            result = Format(theDouble, F_SQL)
            result = result.Replace(",", ".")
        Catch ex As Exception
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Example: "" becomes "1900-01-01" and returns "DATE(1900,01,01)", a marker that
    ''' SQLPrepareDate2String later rewrites to a quoted ISO literal.
    ''' </summary>
    Public Function PrepareDateToSQL(ByVal theDate As String, Optional ByVal onlyDate As Boolean = False) As String
        'FUNÇÃO PARA PREPARAR DATA PARA MANDAR PARA O SQL SERVER
        Dim result As String = ""
        Try
            If theDate = "" Then
                theDate = DATA_VAZIA
            End If
            If Not IsDate(theDate) Then
                theDate = DATA_VAZIA
            End If
            If onlyDate Then
                ' DateSerial gives a Date, which becomes a string in the current culture's short
                ' date format when stored in result.
                result = DateSerial(Year(CDate(theDate)), Month(CDate(theDate)), CDate(theDate).Day)
            Else
                result = "DATE(" + Format(Year(CDate(theDate)), "0000") + "," + Format(Month(CDate(theDate)), "00") + "," + Format(CDate(theDate).Day, "00") + ")"
            End If
        Catch ex As Exception
        End Try
        Return result
    End Function

    Public Function PrepareStringToSQL(ByVal theStr As String) As String
        'FUNÇÃO PARA PREPARAR STRING PARA MANDAR PARA O SQL SERVER
        On Error Resume Next
        ' Doubling apostrophes lets the value sit inside a quoted literal: a'b becomes a''b. The
        ' caller adds the surrounding quotes.
        PrepareStringToSQL = Replace(theStr, "'", "''")
    End Function

    ''' <summary>
    ''' Rewrites each DATE(yyyy,mm,dd) marker into a quoted ISO date, one marker per recursive call,
    ''' until none remain.
    ''' </summary>
    Public Function SQLPrepareDate2String(ByVal xSQL As String) As String
        'PREPARAR DATA NOS COMANDO SQL PARA STRING ISO
        'CHAMADA
        ':XSQL=SQLPrepareDate2String(XSQL)

        Dim mSQL As String, xAno As Long
        Dim xMes As Long
        Dim xDia As Long
        Dim xpos, xposfim As Long
        Dim xposfim1 As Long
        Dim xposfim2 As Long
        Dim xTextoExtrair As String
        Dim xNovoTexto As String

        mSQL = xSQL
        xpos = InStr(1, mSQL, "DATE(", CompareMethod.Text)
        If xpos > 0 Then
            ' The year is the four characters straight after "DATE(", so it must be written with
            ' four digits.
            xAno = Val(Mid$(mSQL, xpos + 5, 4))
            xposfim1 = InStr(xpos, mSQL, ",", CompareMethod.Text)
            ' Month and day are read as up to two characters after each comma; Val stops at the
            ' first non-digit, so "3)" still gives 3.
            xMes = Val(Mid$(mSQL, xposfim1 + 1, 2))
            xposfim2 = InStr(xposfim1 + 1, mSQL, ",", CompareMethod.Text)
            xDia = Val(Mid$(mSQL, xposfim2 + 1, 2))
            xposfim = InStr(xpos, mSQL, ")", CompareMethod.Text)
            ' Example: "WHERE D>=DATE(1900,01,01)" cuts out "DATE(1900,01,01)" and replaces it
            ' with "'1900-01-01'".
            xTextoExtrair = Mid$(mSQL, xpos, xposfim - xpos + 1)
            xNovoTexto = "'" & Format$(xAno, "0000") & "-" & Format$(xMes, "00") & "-" & Format$(xDia, "00") & "'"
            ' Replaces every exact copy of the marker, so repeated identical dates are done in one
            ' pass.
            mSQL = Replace(mSQL, xTextoExtrair, xNovoTexto, 1, , CompareMethod.Binary)
            mSQL = SQLPrepareDate2String(mSQL)
        End If
        SQLPrepareDate2String = mSQL
    End Function

#End Region

#Region " SQL "

    Public Function GetNewID(ByVal theIDFieldName As String, ByVal theIDTableName As String) As Integer
        Dim NewID As Integer = 0
        ' Uses the scalar overload, whose string result is converted to Integer. On failure it
        ' returns "0", so the new ID is 1. The names are spliced into the SQL unquoted.
        NewID = JExecuteSQL(True, "SELECT MAX(" + theIDFieldName + ") AS TOTAL FROM " + theIDTableName)
        NewID += 1
        GetNewID = NewID
    End Function

    Public Function IsRsOK(ByVal theOleDbDataReader As System.Data.SqlClient.SqlDataReader) As Boolean
        'FUNÇÃO PARA VERIFICAR SE AINDA EXISTEM DADOS A VER
        Dim isDb As Boolean = False

        If Not IsNothing(theOleDbDataReader) Then
            ' HasRows tells whether the result had any rows at all; it does not change as rows are
            ' read.
            If theOleDbDataReader.HasRows Then
                isDb = True
            End If
        End If
        IsRsOK = isDb
    End Function

    Public Sub JEndExecuteSQL(ByVal theOleDbDataReader As SqlClient.SqlDataReader)
        'FUNÇÃO A UTILIZAR PARA FECHAR TODAS AS LIGAÇÕES
        Try
            If Not IsNothing(theOleDbDataReader) Then
                ' Readers from the three-argument overload use CommandBehavior.CloseConnection, so
                ' closing them also closes their slot's connection.
                theOleDbDataReader.Close()
            End If
            ' Pops closed slots from the top down and stops at the first open one. Example: with 3
            ' slots where 3 is closed and 2 is open, the count drops to 2.
            For ArrayPosition As Long = dbMaxConnectionsRead To 1 Step -1
                If dbConnectionRead(ArrayPosition).State = ConnectionState.Closed Then
                    dbMaxConnectionsRead -= 1
                    ReDim Preserve dbConnectionRead(dbMaxConnectionsRead)

                Else
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reads on a connection of its own, so the caller may keep the reader open while it runs
    ''' other commands.
    ''' </summary>
    Public Function JExecuteSQL(ByVal theSQLCommand_ToReadFast As String) As SqlClient.SqlDataReader
        Return JExecuteSQL(theSQLCommand_ToReadFast, True, False)
    End Function

    ''' <summary>
    ''' Uses the shared main connection with default behaviour, so closing the reader leaves that
    ''' connection open. While this reader is open, other commands on the main connection may fail.
    ''' </summary>
    Public Function JExecuteSQL(ByVal theSQLCommand_ToReadFast As String, ByVal TotalDataReadears As Integer) As SqlClient.SqlDataReader
        'FUNÇÃO PARA VER ALGO NA BASE DE DADOS
        ClearErro()
        JExecuteSQL = Nothing
        Try
            SQLOpenConnectionBefore()
            m_dbCommand = New SqlClient.SqlCommand(theSQLCommand_ToReadFast, m_dbConnection)
            m_dbCommand.CommandTimeout = CMDTIMEOUT
            JExecuteSQL = m_dbCommand.ExecuteReader(CommandBehavior.Default)
        Catch ex As Exception
            m_ErrorNumber = -1
            m_ErrorDescription = ex.ToString
        End Try
    End Function

    Public Function JExecuteSQL(ByVal theSQLCommand_ToReadFast As String, ByVal forceNewConnection As Boolean, ByVal NaoUsar As Boolean) As SqlClient.SqlDataReader
        'FUNÇÃO PARA VER ALGO NA BASE DE DADOS
        ClearErro()
        JExecuteSQL = Nothing
        Try
            ' A new slot is added when there is none or when a new one is forced; otherwise the
            ' top slot is reused.
            If dbMaxConnectionsRead = 0 Or forceNewConnection Then
                dbMaxConnectionsRead += 1
                ReDim Preserve dbConnectionRead(dbMaxConnectionsRead)
                ' Rebuilds m_dbConnectionString from the current settings before the new
                ' connection is created.
                jdbConnectionString = 1
                dbConnectionRead(dbMaxConnectionsRead) = New SqlClient.SqlConnection(m_dbConnectionString)
            End If
            If dbConnectionRead(dbMaxConnectionsRead).State = ConnectionState.Closed Then
                dbConnectionRead(dbMaxConnectionsRead).Open()
            End If
            m_dbCommand = New SqlClient.SqlCommand(theSQLCommand_ToReadFast, dbConnectionRead(dbMaxConnectionsRead))
            m_dbCommand.CommandTimeout = CMDTIMEOUT
            JExecuteSQL = m_dbCommand.ExecuteReader(CommandBehavior.CloseConnection)
        Catch ex As Exception
            m_ErrorNumber = -1
            m_ErrorDescription = ex.ToString
        End Try
    End Function

    ''' <summary>
    ''' Returns the affected row count from ExecuteNonQuery; 0 with ErrorNumber -1 means it failed.
    ''' </summary>
    Public Function JExecuteSQL(ByVal theSQLCommand_ToUpdateOrWrite As String, ByVal updateOrWrite As Boolean) As Integer
        'FUNÇÃO PARA ATUALIZAR OU GRAVAR NA BASE DE DADOS
        ClearErro()
        JExecuteSQL = 0
        Try
            SQLOpenConnectionBefore()
            m_dbCommand = New SqlClient.SqlCommand(theSQLCommand_ToUpdateOrWrite, m_dbConnection)
            m_dbCommand.CommandTimeout = CMDTIMEOUT
            JExecuteSQL = m_dbCommand.ExecuteNonQuery
        Catch ex As Exception
            m_ErrorNumber = -1
            m_ErrorDescription = ex.ToString
        End Try
    End Function

    ''' <summary>
    ''' Returns the first column of the first row as a string. On failure it returns "0", because
    ''' the initial 0 was converted to a string.
    ''' </summary>
    Public Function JExecuteSQL(ByVal isBLOB As Boolean, ByVal theSQLCommand_ToReadBLOB As String) As String
        'FUNÇÃO PARA LER UM CAMPO MEMO NA BASE DE DADOS
        ClearErro()
        ' Stored as the string "0", which is what callers get back when the query fails.
        JExecuteSQL = 0
        Try
            SQLOpenConnectionBefore()
            m_dbCommand = New SqlClient.SqlCommand(theSQLCommand_ToReadBLOB, m_dbConnection)
            m_dbCommand.CommandTimeout = CMDTIMEOUT
            JExecuteSQL = CStr(m_dbCommand.ExecuteScalar)
        Catch ex As Exception
            m_ErrorNumber = -1
            m_ErrorDescription = ex.ToString
        End Try
    End Function

    ''' <summary>
    ''' The query must select the target row together with its primary key. AddWithKey loads the key
    ''' so the SqlCommandBuilder can generate the UPDATE that Update runs.
    ''' </summary>
    Public Function JExecuteSQL(ByVal theSQLCommand_ToUpdateBLOB As String, ByVal theBLOBTableName As String, ByVal theBLOBFieldName As String, ByVal theBLOBFieldValue As String) As Integer
        'FUNÇÃO PARA REGISTAR UM CAMPO MEMO NA BASE DE DADOS
        ClearErro()
        ' Nothing later assigns the result, so it is 0 on every path; success shows only through
        ' ErrorNumber staying 0.
        JExecuteSQL = 0
        Try
            SQLOpenConnectionBefore()
            m_dbDataSet = New DataSet
            m_dbDataAdapter = New SqlClient.SqlDataAdapter(theSQLCommand_ToUpdateBLOB, m_dbConnection)
            Dim xSQLCmdBuilder As SqlClient.SqlCommandBuilder
            xSQLCmdBuilder = New SqlClient.SqlCommandBuilder(m_dbDataAdapter)
            m_dbDataAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
            m_dbDataAdapter.Fill(m_dbDataSet, theBLOBTableName)
            ' If the query matched no row, it returns without writing anything.
            If m_dbDataSet.Tables(theBLOBTableName).Rows.Count = 0 Then
                Exit Function
            End If
            ' Only the first returned row is changed.
            m_dbDataSet.Tables(theBLOBTableName).Rows(0).Item(theBLOBFieldName) = theBLOBFieldValue
            m_dbDataAdapter.Update(m_dbDataSet, theBLOBTableName)
            m_dbDataSet.Tables(theBLOBTableName).AcceptChanges()
        Catch ex As Exception
            m_ErrorNumber = -1
            m_ErrorDescription = ex.ToString
        End Try
    End Function

#End Region

#End Region

#Region "Métodos de Gestão de Dados cSQL"

    Public Function JGetNextValue(ByVal TabName As String, ByVal TabField As String) As Long
        'FUNÇÃO PARA PROCURAR PROXIMO CÓDIGO
        On Error GoTo JGetNextValue_ERR
        Dim XSQL As String
        Dim recordset As System.Data.SqlClient.SqlDataReader
        JGetNextValue = 1
        XSQL = "SELECT MAX(" + TabField + ") as MAXVAL FROM " + TabName
        JGetNextValue = 1
        ' Forces a new reader connection so any reader the caller has open on the current slot
        ' stays untouched.
        recordset = JExecuteSQL(XSQL, True, True)
        If Not IsNothing(recordset) Then
            Do While recordset.Read
                If IsNumeric(recordset.Item("MAXVAL")) Then
                    ' Example: a MAX of 41 gives 42. A NULL MAX (empty table) is not numeric, so
                    ' the result stays 1.
                    JGetNextValue = CLng(Val(recordset.Item("MAXVAL")) + 1)
                Else
                    JGetNextValue = 1
                End If
            Loop
            JEndExecuteSQL(recordset)
        End If
        recordset = Nothing
JGetNextValue_EXIT:
        Exit Function
' Any error ends the function quietly, returning 1 or whatever value was already computed.
JGetNextValue_ERR:
        Resume JGetNextValue_EXIT
    End Function

#End Region


#Region "Funções Privadas CJGSQL"

    Private Sub ClearErro()
        m_ErrorNumber = 0
        m_ErrorDescription = ""
    End Sub

#End Region

    ''' <summary>
    ''' Only stores the settings; the connection string is built when the next connection is
    ''' created. The Long result is never assigned, so it is 0.
    ''' </summary>
    Public Function SetSQLServer(ByVal theServer As String, ByVal theDatabase As String, ByVal theLogin As String, ByVal thePassword As String, ByVal useIntegratedSecurity As Boolean) As Long
        Try
            m_Server = theServer
            m_Database = theDatabase
            m_Login = theLogin
            m_Password = thePassword
            m_UseIntegratedSecurity = useIntegratedSecurity
        Catch ex As Exception
        End Try
    End Function

    Public Function GetValueFromID(ByVal theTABLE As String, ByVal theKEY As String, ByVal theKeyValue As Long, ByVal theValueField As String) As Long
        On Error GoTo JGetValueFromID_ERR
        Dim XSQL As String
        Dim recordset As System.Data.SqlClient.SqlDataReader
        GetValueFromID = 0
        ' The key value goes in unquoted as a number. Only the first row is read, and a missing or
        ' non-numeric value leaves 0.
        XSQL = "SELECT " + theValueField + " FROM " + theTABLE + " WHERE " + theKEY + "=" + CStr(theKeyValue)
        recordset = JExecuteSQL(XSQL, True, True)
        If Not IsNothing(recordset) Then
            If recordset.Read() AndAlso IsNumeric(recordset(theValueField)) Then
                GetValueFromID = CLng(Val(recordset(theValueField)))
            End If
            JEndExecuteSQL(recordset)
        End If
        recordset = Nothing
JGetValueFromID_EXIT:
        Exit Function
JGetValueFromID_ERR:
        Resume JGetValueFromID_EXIT
    End Function

    Public Function GetValueFromStr(ByVal theTABLE As String, ByVal theKEY As String, ByVal theKeyValueStr As String, ByVal theValueField As String) As Long
        On Error GoTo JGetValueFromStr_ERR
        Dim XSQL As String
        Dim recordset As System.Data.SqlClient.SqlDataReader
        GetValueFromStr = 0
        ' The key is quoted with apostrophes doubled, so a'b becomes WHERE key='a''b'.
        XSQL = "SELECT " + theValueField + " FROM " + theTABLE + " WHERE " + theKEY + "='" + PrepareStringToSQL(theKeyValueStr) + "'"
        recordset = JExecuteSQL(XSQL, True, True)
        If Not IsNothing(recordset) Then
            ' Val converts the field value to a number, and CLng then turns that into a Long.
            If recordset.Read() AndAlso IsNumeric(recordset(theValueField)) Then
                GetValueFromStr = CLng(Val(recordset(theValueField)))
            End If
            JEndExecuteSQL(recordset)
        End If
        recordset = Nothing
JGetValueFromStr_EXIT:
        Exit Function
JGetValueFromStr_ERR:
        Resume JGetValueFromStr_EXIT
    End Function
    ''' <summary>
    ''' Closes the reader slots and the main connection; errors are swallowed by SqlCloseConnection.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        SqlCloseConnection()
    End Sub

End Class

''' <summary>
''' Holds an object together with a text label. ToString returns the label, so a list control
''' displaying the pair shows the description while Value keeps the object.
''' </summary>
Public Class ValueDescriptionPair
    Private m_Value As Object
    ''' <summary>
    ''' Untyped property, so Value is exposed as Object, exactly as passed to the constructor.
    ''' </summary>
    Public ReadOnly Property Value()
        Get
            Return m_Value
        End Get
    End Property

    Private m_Description As String
    Public ReadOnly Property Description() As String
        Get
            Return m_Description
        End Get
    End Property

    Public Sub New(ByVal NewValue As Object, ByVal NewDescription As String)
        m_Value = NewValue
        m_Description = NewDescription
    End Sub

    Public Overrides Function ToString() As String
        Return m_Description
    End Function
End Class
