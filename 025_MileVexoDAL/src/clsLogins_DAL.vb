' Records and looks up logins in two tables. DYNAMIC_LOGINS rows are found by upper-cased user
' name, host name and server flag. REPORT_LOGINS gets one appended row per reported event, typed
' by an eREPORT_LOGINS_T_REPORT value. Write_DYNAMIC_LOGINS first runs the same lookup as
' Read_DYNAMIC_LOGINS_ID and inserts only when no row is found or a reconnect is asked for, while
' Delete_DYNAMIC_LOGINS removes a row by its ID. New ids for both tables come from the helper's
' Go_GetNextValue, and each method opens its own connection from SQLConnectionString and signals
' failure with 0 or False.
Imports System.Data.SqlClient
Imports MileVex.o.VO.clsLogInOut_VO
Imports MileVex.o.VO.ModGeneric
Imports Util.o.SQLT

Public Class clsLogins_DAL
    Private _SQLConnectionString As String
    Private _logPath As String
    Private _ErrNumber As Long
    ''' <summary>
    ''' No method in this class assigns the error fields; the return values and the log carry
    ''' failures instead.
    ''' </summary>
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
    ''' Returns True whenever the DELETE runs without a helper error, even when no row has that ID,
    ''' because the affected-row count is not checked.
    ''' </summary>
    Public Function Delete_DYNAMIC_LOGINS(ByVal ID_LOGIN As Long) As Boolean
        Dim db As New clsSQLT
        Dim sysSql As String

        Delete_DYNAMIC_LOGINS = False

        Try
            db.Go_SqlOpenConnection(Me._SQLConnectionString)
            If db.dbConnection.State = Data.ConnectionState.Open Then
                ' The DELETE text is built only after the command exists, and ID_LOGIN is
                ' concatenated directly into it.
                If db.Go_SqlCreateCommand(False, 240) Then
                    '-----
                    sysSql = "DELETE FROM DYNAMIC_LOGINS " & _
                             "WHERE  ID_LOGIN = " & ID_LOGIN
                    '-----
                    db.Go_ExecuteCommand(sysSql, clsSQLT.sExecuteType.NONEt)
                    If db.ErrorNumber = 0 Then
                        Delete_DYNAMIC_LOGINS = True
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
            db.Go_SqlCloseCommand(False)
            db.Go_SqlCloseConnection()
            db = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Looks up the login row for a user on a host and returns its ID_LOGIN, or 0 when no row
    ''' matches or any step fails.
    ''' </summary>
    Public Function Read_DYNAMIC_LOGINS_ID(ByVal theUserName As String, _
                                           ByVal theHostname As String, _
                                           ByVal isServer As Boolean) As Integer
        Dim db As New clsSQLT
        Read_DYNAMIC_LOGINS_ID = 0

        Try
            db.Go_SqlOpenConnection(Me._SQLConnectionString)
            If db.dbConnection.State = Data.ConnectionState.Open Then
                If db.Go_SqlCreateCommand(False, 240) Then
                    Dim reader As SqlDataReader
                    Dim sysSql As String
                    '-----
                    sysSql = "SELECT ID_LOGIN FROM DYNAMIC_LOGINS (NOLOCK) " & _
                             "WHERE USERNAME=@USERNAME AND " & _
                                         " HOSTNAME=@HOSTNAME AND " & _
                                         " ISSERVER=" & IIf(isServer = True, "1", "0")
                    ' Clearing first drops any parameters left on the helper's command. Both
                    ' values are trimmed and upper-cased, so " ab " matches a row stored as "AB",
                    ' while the server flag is written into the query text as 1 or 0.
                    db.dbcommand.Parameters.Clear()
                    db.dbcommand.Parameters.AddWithValue("@USERNAME", UCase(Trim(theUserName)))
                    db.dbcommand.Parameters.AddWithValue("@HOSTNAME", UCase(Trim(theHostname)))
                    '-----
                    reader = db.Go_ExecuteCommand(sysSql, clsSQLT.sExecuteType.READERt)
                    If db.ErrorNumber = 0 Then
                        If reader.HasRows Then
                            reader.Read()
                            ' With several matching rows only the first returned is used, and the
                            ' NOLOCK hint lets this read see rows not yet committed by other
                            ' sessions.
                            Read_DYNAMIC_LOGINS_ID = reader("ID_LOGIN")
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
            db.Go_SqlCloseCommand(False)
            db.Go_SqlCloseConnection()
            db = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the ID of a newly inserted DYNAMIC_LOGINS row, or 0 when nothing was inserted. That
    ''' includes the case where a matching row already exists and Reconect is False, because the
    ''' found ID is not passed back.
    ''' </summary>
    Public Function Write_DYNAMIC_LOGINS(ByVal UserName As String, _
                                         ByVal Hostname As String, _
                                         ByVal isServer As Boolean, _
                                         ByVal IpAddress As String, _
                                         ByVal JG_ID_UTILIZA As Long, _
                                         ByVal JG_USERNAME As String, _
                                         ByVal Reconect As Boolean, _
                                         ByVal DateTime4Record As Date) As Long

        Dim db As New clsSQLT
        Write_DYNAMIC_LOGINS = 0

        Try
            Dim reader As SqlDataReader
            Dim sysSql As String
            ' Defaults to 0, so a lookup that fails or cannot create its command is treated like
            ' "no row found" and leads to an insert.
            Dim theID_LOGIN As Long
            '
            sysSql = ""
            db.Go_SqlOpenConnection(Me._SQLConnectionString)
            If db.dbConnection.State = Data.ConnectionState.Open Then
                If db.Go_SqlCreateCommand(False, 240) Then
                    ' Uses the same lookup and the same trimming and upper-casing as
                    ' Read_DYNAMIC_LOGINS_ID, so both methods agree on which row belongs to a
                    ' user, host and flag.
                    sysSql = "SELECT ID_LOGIN FROM DYNAMIC_LOGINS (NOLOCK) " & _
                             "WHERE USERNAME=@USERNAME AND " & _
                                         " HOSTNAME=@HOSTNAME AND " & _
                                         " ISSERVER=" & IIf(isServer = True, "1", "0")
                    db.dbcommand.Parameters.Clear()
                    db.dbcommand.Parameters.AddWithValue("@USERNAME", UCase(Trim(UserName)))
                    db.dbcommand.Parameters.AddWithValue("@HOSTNAME", UCase(Trim(Hostname)))
                    reader = db.Go_ExecuteCommand(sysSql, clsSQLT.sExecuteType.READERt)
                    If db.ErrorNumber = 0 Then
                        If reader.HasRows Then
                            reader.Read()
                            theID_LOGIN = reader("ID_LOGIN")
                        End If
                        reader.Close()
                    Else
                        WriteLog(Me._logPath, db.ErrorNumber & " - " & db.ErrorDescription, True, False)
                    End If
                    db.Go_SqlCloseCommand(False)
                Else
                    WriteLog(Me._logPath, db.ErrorNumber & " - " & db.ErrorDescription, True, False)
                End If
                '----------------------------------------------------------------
                If (theID_LOGIN = 0) Or (Reconect = True) Then
                    theID_LOGIN = db.Go_GetNextValue("DYNAMIC_LOGINS", "ID_LOGIN", "+")
                    sysSql = "INSERT INTO DYNAMIC_LOGINS " & _
                                  "(ID_LOGIN,IPADDRESS,USERNAME,HOSTNAME,JG_ID_UTILIZA,JG_USERNAME,ISSERVER,LOGINDATE,LOGINTIME,LASTACCESSTIME,LASTACCESSDATE) " & _
                                "VALUES (@ID_LOGIN, @IPADDRESS, @USERNAME, @HOSTNAME, @JG_ID_UTILIZA, @JG_USERNAME, @ISSERVER, @LOGINDATE, @LOGINTIME, @LASTACCESSTIME, @LASTACCESSDATE )"

                    ' The insert runs only when Go_GetNextValue returned an ID above zero;
                    ' otherwise nothing is tried and the result stays 0.
                    If theID_LOGIN > 0 Then
                        ' A fresh command is created because the lookup's command was closed
                        ' above, and its parameters are cleared before the eleven insert values
                        ' are added.
                        If db.Go_SqlCreateCommand(False, 240) Then
                            db.dbcommand.Parameters.Clear()

                            db.dbcommand.Parameters.AddWithValue("@ID_LOGIN", theID_LOGIN)
                            db.dbcommand.Parameters.AddWithValue("@IPADDRESS", Trim(IpAddress))
                            db.dbcommand.Parameters.AddWithValue("@USERNAME", UCase(Trim(UserName)))
                            db.dbcommand.Parameters.AddWithValue("@HOSTNAME", UCase(Trim(Hostname)))
                            db.dbcommand.Parameters.AddWithValue("@JG_ID_UTILIZA", JG_ID_UTILIZA)
                            db.dbcommand.Parameters.AddWithValue("@JG_USERNAME", UCase(Trim(JG_USERNAME)))
                            db.dbcommand.Parameters.AddWithValue("@ISSERVER", IIf(isServer = True, 1, 0))
                            ' Date and time are stored as separate text, yyyy-MM-dd and 24-hour
                            ' HH:mm:ss, so a record at 9:05:03 PM gives "21:05:03". The login pair
                            ' and the last-access pair start out equal.
                            db.dbcommand.Parameters.AddWithValue("@LOGINDATE", DateTime4Record.ToString("yyyy-MM-dd"))
                            db.dbcommand.Parameters.AddWithValue("@LOGINTIME", DateTime4Record.ToString("HH:mm:ss"))
                            db.dbcommand.Parameters.AddWithValue("@LASTACCESSTIME", DateTime4Record.ToString("HH:mm:ss"))
                            db.dbcommand.Parameters.AddWithValue("@LASTACCESSDATE", DateTime4Record.ToString("yyyy-MM-dd"))
                            '-----
                            db.Go_ExecuteCommand(sysSql, clsSQLT.sExecuteType.NONEt)
                            ' A failed insert leaves the result at 0 with no log entry, since only
                            ' exceptions are logged on this path.
                            If db.ErrorNumber = 0 Then
                                Write_DYNAMIC_LOGINS = theID_LOGIN
                            End If
                            db.Go_SqlCloseCommand(False)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            WriteLog(Me._logPath, ex.ToString, True, False)
        Finally
            db.Go_SqlCloseCommand(False)
            db.Go_SqlCloseConnection()
            db = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Appends one REPORT_LOGINS row under a new ID and returns that ID, or 0 on failure. Unlike
    ''' Write_DYNAMIC_LOGINS there is no lookup, so every call inserts a row.
    ''' </summary>
    Public Function Write_REPORT_LOGINS(ByVal UserName As String, _
                                        ByVal Hostname As String, _
                                        ByVal isServer As Boolean, _
                                        ByVal IpAddress As String, _
                                        ByVal JG_ID_UTILIZA As Long, _
                                        ByVal DateTime4Record As Date, _
                                        ByVal TReport As eREPORT_LOGINS_T_REPORT) As Long

        Dim db As New clsSQLT
        Write_REPORT_LOGINS = 0

        Try
            Dim sysSql As String
            Dim theID_REPORT As Long
            '-----
            sysSql = ""
            db.Go_SqlOpenConnection(Me._SQLConnectionString)
            If db.dbConnection.State = Data.ConnectionState.Open Then
                If theID_REPORT = 0 Then
                    ' The next ID is taken from Go_GetNextValue before the command is created, and
                    ' a result of 0 or less skips the insert.
                    theID_REPORT = db.Go_GetNextValue("REPORT_LOGINS", "ID_REPORT_LOGIN", "+")
                    sysSql = "INSERT INTO REPORT_LOGINS (ID_REPORT_LOGIN,DATA,HORA,ID_T_REPORT,USERNAME,HOSTNAME,IPADDRESS,ID_UTILIZA) " & _
                                "VALUES (@ID_REPORT, @DATA, @HORA, @ID_T_REPORT, @USERNAME, @HOSTNAME, @IPADDRESS, @ID_UTILIZA )"
                End If
                '----------------------------------------------------------------
                If theID_REPORT > 0 Then
                    If db.Go_SqlCreateCommand(False, 240) Then
                        db.dbcommand.Parameters.Clear()

                        db.dbcommand.Parameters.AddWithValue("@ID_REPORT", theID_REPORT)
                        db.dbcommand.Parameters.AddWithValue("@DATA", DateTime4Record.ToString("yyyy-MM-dd"))
                        db.dbcommand.Parameters.AddWithValue("@HORA", DateTime4Record.ToString("HH:mm:ss"))
                        ' The enum value is passed straight in as ID_T_REPORT, and DATA and HORA
                        ' use the same text formats as the DYNAMIC_LOGINS insert.
                        db.dbcommand.Parameters.AddWithValue("@ID_T_REPORT", TReport)
                        db.dbcommand.Parameters.AddWithValue("@USERNAME", UCase(Trim(UserName)))
                        db.dbcommand.Parameters.AddWithValue("@HOSTNAME", UCase(Trim(Hostname)))
                        ' IpAddress is stored as passed, without trimming, while the user and host
                        ' names are trimmed and upper-cased.
                        db.dbcommand.Parameters.AddWithValue("@IPADDRESS", IpAddress)
                        db.dbcommand.Parameters.AddWithValue("@ID_UTILIZA", JG_ID_UTILIZA)
                        '-----
                        db.Go_ExecuteCommand(sysSql, clsSQLT.sExecuteType.NONEt)
                        ' Helper errors on this insert are not logged, so the caller sees only a 0
                        ' result.
                        If db.ErrorNumber = 0 Then
                            Write_REPORT_LOGINS = theID_REPORT
                        End If
                        db.Go_SqlCloseCommand(False)
                    End If
                End If
            End If
        Catch ex As Exception
            WriteLog(Me._logPath, ex.ToString, True, False)
        Finally
            ' As in every method here, the Finally closes again so the connection is released even
            ' after an exception.
            db.Go_SqlCloseCommand(False)
            db.Go_SqlCloseConnection()
            db = Nothing
        End Try
    End Function

    ''' <summary>
    ''' The constructor leaves every field at its default, Nothing for the strings and 0 for the
    ''' error number.
    ''' </summary>
    Public Sub New()
    End Sub
End Class
