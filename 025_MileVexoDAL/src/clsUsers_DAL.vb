Imports Util.o.SQLT
Imports MileVex.o.VO
Imports Util.o.Log
Imports Util.o.GenericLib
Imports System.Data.SqlClient

''' <summary>
''' Reads user data from SQL Server: login checks, user and person ids, domains, passwords, emails,
''' group memberships, privilege flags, per-user settings and a user list. Each public Read_ method
''' creates its own clsSQLT, opens a connection with SQLConnectionString, runs one SQL text, reads
''' the result and closes everything in Finally, so no connection outlives a call. Failures are
''' written to the log at logPath instead of being thrown. Each method signals a failure only
''' through its return value (Nothing, an empty string, 0 or -1), so callers must check that value.
''' </summary>
Public Class clsUsers_DAL

    ''' <summary>
    ''' Every Read_ method passes this to Go_SqlOpenConnection. The constructor leaves it empty, so
    ''' it must be assigned through SQLConnectionString before any read.
    ''' </summary>
    Private _SQLConnectionString As String
    ''' <summary>
    ''' Every WriteLog call in this class writes here, both for clsSQLT errors and for caught
    ''' exceptions.
    ''' </summary>
    Private _logPath As String

    ' Last Error
    Private _ErrNumber As Int64
    Private _ErrDescriprion As String


    Public Property SQLConnectionString() As String
        Get
            SQLConnectionString = _SQLConnectionString
        End Get
        Set(value As String)
            _SQLConnectionString = value
        End Set
    End Property

    Public Property logPath() As String
        Get
            logPath = _logPath
        End Get
        Set(value As String)
            _logPath = value
        End Set
    End Property

    Public Property ErrNumber() As Int64
        Get
            ErrNumber = _ErrNumber
        End Get
        Set(value As Int64)
            _ErrNumber = value
        End Set
    End Property

    Public Property ErrDescriprion() As String
        Get
            ErrDescriprion = _ErrDescriprion
        End Get
        Set(value As String)
            _ErrDescriprion = value
        End Set
    End Property

    ''' <summary>
    ''' Loads the DEFGERAIS row from UTIL_DEF for the user and turns its VALOR_STR text into flags,
    ''' one per character. The result is 1-based: index 0 is never set, and index n is True only
    ''' when the nth character is "1". Example: "1011" gives nregs 4 and a five-element array with
    ''' (1)=True, (2)=False, (3)=True and (4)=True. A missing row or a database failure still
    ''' returns a one-element array holding False. Nothing is returned only when an exception is
    ''' caught.
    ''' </summary>
    Public Function Read_DefinicoesGeraisUser(ByVal Id_Utiliza As Int64) As Boolean()

        Dim nregs As Int64
        Dim SQLT_Connection As New clsSQLT
        Dim dbReader As SqlDataReader
        Dim DefStr As String = ""

        ' This stays the result if an exception jumps to Catch before the final assignment.
        Read_DefinicoesGeraisUser = Nothing

        Try
            Dim Results() As Boolean = Nothing

            ' This one-slot default is kept when no row is found or the query fails, so callers
            ' get an array rather than Nothing in those cases.
            ReDim Results(0)

            ' Id_Utiliza is numeric, so it is inserted as a bare number. NOLOCK reads without
            ' waiting on locks held by other sessions.
            Dim MSQL As String = "SELECT VALOR_STR FROM UTIL_DEF (NOLOCK) WHERE NOME='DEFGERAIS' AND ID_UTILIZA = " & Id_Utiliza

            SQLT_Connection.Go_SqlOpenConnection(_SQLConnectionString)

            ' The command is created only on an open connection. Otherwise the clsSQLT error is
            ' logged and the method falls through to return the default array.
            If SQLT_Connection.dbConnection.State = ConnectionState.Open Then
                If SQLT_Connection.Go_SqlCreateCommand(False) = True Then
                    dbReader = SQLT_Connection.Go_ExecuteCommand(MSQL)

                    ' clsSQLT reports execution failures through ErrorNumber instead of throwing,
                    ' so the reader is used only when ErrorNumber is 0.
                    If SQLT_Connection.ErrorNumber = 0 Then
                        If dbReader.HasRows Then
                            ' Only the first row is read; any further DEFGERAIS rows for the user
                            ' are ignored.
                            dbReader.Read()
                            DefStr = dbReader.Item("VALOR_STR")

                            ' The length counts the trimmed text, and the array bound follows it
                            ' so each character position has a slot at the same index.
                            nregs = Len(Trim(DefStr))

                            ' ReDim without Preserve replaces the default array, and all new slots
                            ' start False.
                            ReDim Results(nregs)
                        End If
                        dbReader.Close()
                    Else
                        WriteLog(SQLT_Connection.ErrorNumber & " - " & SQLT_Connection.ErrorDescription, clsMain.eLogtype.LogType_Error, False, _logPath)
                    End If

                    SQLT_Connection.Go_SqlCloseCommand(False)
                Else
                    WriteLog(SQLT_Connection.ErrorNumber & " - " & SQLT_Connection.ErrorDescription, clsMain.eLogtype.LogType_Error, False, _logPath)
                End If

                SQLT_Connection.Go_SqlCloseConnection()
            Else
                WriteLog(SQLT_Connection.ErrorNumber & " - " & SQLT_Connection.ErrorDescription, clsMain.eLogtype.LogType_Error, False, _logPath)
            End If

            ' This is skipped when no row came back, which leaves the one-element default.
            If nregs > 0 Then
                For ctr As Int64 = 1 To nregs
                    ' Val turns the single character into a number, so "1" gives True, while "0",
                    ' any other digit or a non-numeric character gives False.
                    Results(ctr) = Val(Mid$(DefStr, ctr, 1)) = 1
                Next
            End If

            Read_DefinicoesGeraisUser = Results

        Catch ex As Exception
            WriteLog(ex.ToString, clsMain.eLogtype.LogType_Error, False, _logPath)

        Finally
            ' The closes are repeated here so they also run when an exception leaves the Try
            ' before the normal close calls; on the normal path they follow the earlier closes.
            SQLT_Connection.Go_SqlCloseCommand(False)
            SQLT_Connection.Go_SqlCloseConnection()
            SQLT_Connection = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns a flag array indexed by privilege id, True for each ID_PRIV granted to the user
    ''' through any group linked in GR_UTIL. DISTINCT and ORDER BY deliver each id once, in
    ''' ascending order. ReDim Preserve sets the upper bound to each id in turn, so the final upper
    ''' bound is the user's highest privilege id. Example: ids 2 and 5 give a six-element array with
    ''' only (2) and (5) True. No rows or a database failure give a one-element array holding False;
    ''' Nothing means an exception was caught.
    ''' </summary>
    Public Function Read_PrivilegiosUser(ByVal Id_Utiliza As Int64) As Boolean()

        Dim nregs As Int64
        Dim SQLT_Connection As New clsSQLT
        Dim dbReader As SqlDataReader
        Dim DefStr As String = ""

        Read_PrivilegiosUser = Nothing

        Try
            Dim Results() As Boolean = Nothing

            ReDim Results(0)

            ' Joins group-privilege links to the user's group memberships, so a privilege granted
            ' through several groups appears once.
            Dim MSQL As String = "SELECT distinct ID_PRIV FROM R_GRU_PR (NOLOCK) INNER JOIN GR_UTIL (NOLOCK) ON R_GRU_PR.ID_GRUPO=GR_UTIL.ID_GRUPO" &
                                  " WHERE GR_UTIL.ID_UTILIZA = " & Id_Utiliza &
                                  " order by ID_PRIV "

            SQLT_Connection.Go_SqlOpenConnection(_SQLConnectionString)

            If SQLT_Connection.dbConnection.State = ConnectionState.Open Then
                If SQLT_Connection.Go_SqlCreateCommand(False) = True Then
                    dbReader = SQLT_Connection.Go_ExecuteCommand(MSQL)

                    If SQLT_Connection.ErrorNumber = 0 Then
                        If dbReader.HasRows Then
                            While dbReader.Read()
                                ' The id serves both as the value read and as the new upper bound.
                                ' Item returns an Object, which is converted to Int64 here.
                                nregs = dbReader.Item("ID_PRIV")

                                ' Preserve keeps the flags already set for lower ids while the
                                ' array is resized.
                                ReDim Preserve Results(nregs)
                                Results(nregs) = True
                            End While
                        End If
                        dbReader.Close()
                    Else
                        WriteLog(SQLT_Connection.ErrorNumber & " - " & SQLT_Connection.ErrorDescription, clsMain.eLogtype.LogType_Error, False, _logPath)
                    End If

                    SQLT_Connection.Go_SqlCloseCommand(False)
                Else
                    WriteLog(SQLT_Connection.ErrorNumber & " - " & SQLT_Connection.ErrorDescription, clsMain.eLogtype.LogType_Error, False, _logPath)
                End If

                SQLT_Connection.Go_SqlCloseConnection()
            Else
                WriteLog(SQLT_Connection.ErrorNumber & " - " & SQLT_Connection.ErrorDescription, clsMain.eLogtype.LogType_Error, False, _logPath)
            End If

            If Len(DefStr) > 0 Then
                For ctr As Int64 = 1 To nregs
                    Results(ctr) = Val(Mid$(DefStr, ctr, 1)) = 1
                Next
            End If

            Read_PrivilegiosUser = Results

        Catch ex As Exception
            WriteLog(ex.ToString, clsMain.eLogtype.LogType_Error, False, _logPath)

        Finally
            SQLT_Connection.Go_SqlCloseCommand(False)
            SQLT_Connection.Go_SqlCloseConnection()
            SQLT_Connection = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Checks a login by reading the UTILIZA row whose LOGIN matches Username. It returns that
    ''' row's ID_UTILIZA when the stored PASSWORD equals UserPassword. Every other outcome returns
    ''' 0: no such login, a mismatch, a database failure or a caught exception. Callers therefore
    ''' cannot tell these cases apart.
    ''' </summary>
    Public Function Read_UserAccess(ByVal Username As String, UserPassword As String) As Int64

        Dim SQLT_Connection As New clsSQLT

        Read_UserAccess = 0

        Try
            Dim dbReader As SqlDataReader
            Dim MSQL As String

            MSQL = "SELECT ID_UTILIZA, LOGIN, PASSWORD FROM UTILIZA" &
                   " where login = '" & Replace(Username, "'", "''") & "'"

            SQLT_Connection.Go_SqlOpenConnection(_SQLConnectionString)

            If SQLT_Connection.dbConnection.State = ConnectionState.Open Then
                If SQLT_Connection.Go_SqlCreateCommand(False) = True Then
                    dbReader = SQLT_Connection.Go_ExecuteCommand(MSQL)

                    If SQLT_Connection.ErrorNumber = 0 Then
                        If dbReader.HasRows Then

                            ' Only the first matching row is compared.
                            dbReader.Read()

                            ' The password is compared in code after the row is read, not in the
                            ' WHERE clause, using VB's = rules, which follow the Option Compare
                            ' setting for text.
                            If dbReader.Item("PASSWORD") = UserPassword Then
                                Read_UserAccess = dbReader.Item("ID_UTILIZA")
                            End If

                        End If
                        dbReader.Close()
                    Else
                        WriteLog(SQLT_Connection.ErrorNumber & " - " & SQLT_Connection.ErrorDescription, clsMain.eLogtype.LogType_Error, False, _logPath)
                    End If

                    SQLT_Connection.Go_SqlCloseCommand(False)
                Else
                    WriteLog(SQLT_Connection.ErrorNumber & " - " & SQLT_Connection.ErrorDescription, clsMain.eLogtype.LogType_Error, False, _logPath)
                End If

                SQLT_Connection.Go_SqlCloseConnection()
            Else
                WriteLog(SQLT_Connection.ErrorNumber & " - " & SQLT_Connection.ErrorDescription, clsMain.eLogtype.LogType_Error, False, _logPath)
            End If

        Catch ex As Exception
            WriteLog(ex.ToString, clsMain.eLogtype.LogType_Error, False, _logPath)

        Finally
            SQLT_Connection.Go_SqlCloseCommand(False)
            SQLT_Connection.Go_SqlCloseConnection()
            SQLT_Connection = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Maps a login to its ID_UTILIZA with three outcomes: the id when a row exists, 0 when the
    ''' login has no row, and -1 when the connection, command or query failed or an exception was
    ''' caught. If several rows share the login, only the first is used.
    ''' </summary>
    Public Function Read_IdUtilizaFromLogin(ByVal Login As String) As Int64

        Dim SQLT_Connection As New clsSQLT

        ' -1 survives every failure path because only the successful-query branches assign another
        ' value.
        Read_IdUtilizaFromLogin = -1

        Try
            Dim dbReader As SqlDataReader
            Dim MSQL As String

            MSQL = "SELECT ID_UTILIZA FROM UTILIZA" &
                   " where login = '" & Replace(Login, "'", "''") & "'"

            SQLT_Connection.Go_SqlOpenConnection(_SQLConnectionString)

            If SQLT_Connection.dbConnection.State = ConnectionState.Open Then
                If SQLT_Connection.Go_SqlCreateCommand(False) = True Then
                    dbReader = SQLT_Connection.Go_ExecuteCommand(MSQL)

                    If SQLT_Connection.ErrorNumber = 0 Then
                        If dbReader.HasRows Then

                            dbReader.Read()
                            Read_IdUtilizaFromLogin = dbReader.Item("ID_UTILIZA")

                        Else
                            ' 0 marks a missing login, which keeps it apart from a failed query,
                            ' where -1 remains.
                            Read_IdUtilizaFromLogin = 0
                        End If
                        dbReader.Close()
                    Else
                        WriteLog(SQLT_Connection.ErrorNumber & " - " & SQLT_Connection.ErrorDescription, clsMain.eLogtype.LogType_Error, False, _logPath)
                    End If

                    SQLT_Connection.Go_SqlCloseCommand(False)
                Else
                    WriteLog(SQLT_Connection.ErrorNumber & " - " & SQLT_Connection.ErrorDescription, clsMain.eLogtype.LogType_Error, False, _logPath)
                End If

                SQLT_Connection.Go_SqlCloseConnection()
            Else
                WriteLog(SQLT_Connection.ErrorNumber & " - " & SQLT_Connection.ErrorDescription, clsMain.eLogtype.LogType_Error, False, _logPath)
            End If

        Catch ex As Exception
            WriteLog(ex.ToString, clsMain.eLogtype.LogType_Error, False, _logPath)

        Finally
            SQLT_Connection.Go_SqlCloseCommand(False)
            SQLT_Connection.Go_SqlCloseConnection()
            SQLT_Connection = Nothing
        End Try

    End Function


    ''' <summary>
    ''' Looks up ID_PESSOA for a user id with the same convention: the value when the row exists, 0
    ''' when it does not, and -1 on any failure. A NULL ID_PESSOA cannot be converted to Int64, so
    ''' the assignment throws, the Catch logs it and -1 is returned.
    ''' </summary>
    Public Function Read_IdPessoaFromIdUtiliza(ByVal Id_Utiliza As Int64) As Int64

        Dim SQLT_Connection As New clsSQLT

        Read_IdPessoaFromIdUtiliza = -1

        Try
            Dim dbReader As SqlDataReader
            Dim MSQL As String

            MSQL = "SELECT ID_PESSOA FROM UTILIZA" &
                   " where ID_UTILIZA  = " & Id_Utiliza

            SQLT_Connection.Go_SqlOpenConnection(_SQLConnectionString)

            If SQLT_Connection.dbConnection.State = ConnectionState.Open Then
                If SQLT_Connection.Go_SqlCreateCommand(False) = True Then
                    dbReader = SQLT_Connection.Go_ExecuteCommand(MSQL)

                    If SQLT_Connection.ErrorNumber = 0 Then
                        If dbReader.HasRows Then

                            dbReader.Read()
                            Read_IdPessoaFromIdUtiliza = dbReader.Item("ID_PESSOA")

                        Else
                            Read_IdPessoaFromIdUtiliza = 0
                        End If
                        dbReader.Close()
                    Else
                        WriteLog(SQLT_Connection.ErrorNumber & " - " & SQLT_Connection.ErrorDescription, clsMain.eLogtype.LogType_Error, False, _logPath)
                    End If

                    SQLT_Connection.Go_SqlCloseCommand(False)
                Else
                    WriteLog(SQLT_Connection.ErrorNumber & " - " & SQLT_Connection.ErrorDescription, clsMain.eLogtype.LogType_Error, False, _logPath)
                End If

                SQLT_Connection.Go_SqlCloseConnection()
            Else
                WriteLog(SQLT_Connection.ErrorNumber & " - " & SQLT_Connection.ErrorDescription, clsMain.eLogtype.LogType_Error, False, _logPath)
            End If

        Catch ex As Exception
            WriteLog(ex.ToString, clsMain.eLogtype.LogType_Error, False, _logPath)

        Finally
            SQLT_Connection.Go_SqlCloseCommand(False)
            SQLT_Connection.Go_SqlCloseConnection()
            SQLT_Connection = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns the user's DOMINIO_AD for a login, or an empty string when the login is not found or
    ''' any step fails. The caller sees the same empty string in both cases.
    ''' </summary>
    Public Function Read_DomainFromLogin(ByVal Login As String) As String

        Dim SQLT_Connection As New clsSQLT

        Read_DomainFromLogin = ""

        Try
            Dim dbReader As SqlDataReader
            Dim MSQL As String

            ' rtrim in the query removes trailing spaces, so padding stored with the value does
            ' not reach the caller.
            MSQL = "SELECT rtrim(DOMINIO_AD) DOMINIO_AD FROM UTILIZA" &
                   " where login = '" & Replace(Login, "'", "''") & "'"

            SQLT_Connection.Go_SqlOpenConnection(_SQLConnectionString)

            If SQLT_Connection.dbConnection.State = ConnectionState.Open Then
                If SQLT_Connection.Go_SqlCreateCommand(False) = True Then
                    dbReader = SQLT_Connection.Go_ExecuteCommand(MSQL)

                    If SQLT_Connection.ErrorNumber = 0 Then
                        If dbReader.HasRows Then

                            dbReader.Read()
                            ' A NULL DOMINIO_AD cannot convert to String, so it ends in the Catch
                            ' and the empty default is returned.
                            Read_DomainFromLogin = dbReader.Item("DOMINIO_AD")

                        End If
                        dbReader.Close()
                    Else
                        WriteLog(SQLT_Connection.ErrorNumber & " - " & SQLT_Connection.ErrorDescription, clsMain.eLogtype.LogType_Error, False, _logPath)
                    End If

                    SQLT_Connection.Go_SqlCloseCommand(False)
                Else
                    WriteLog(SQLT_Connection.ErrorNumber & " - " & SQLT_Connection.ErrorDescription, clsMain.eLogtype.LogType_Error, False, _logPath)
                End If

                SQLT_Connection.Go_SqlCloseConnection()
            Else
                WriteLog(SQLT_Connection.ErrorNumber & " - " & SQLT_Connection.ErrorDescription, clsMain.eLogtype.LogType_Error, False, _logPath)
            End If

        Catch ex As Exception
            WriteLog(ex.ToString, clsMain.eLogtype.LogType_Error, False, _logPath)

        Finally
            SQLT_Connection.Go_SqlCloseCommand(False)
            SQLT_Connection.Go_SqlCloseConnection()
            SQLT_Connection = Nothing
        End Try

    End Function

    ' esta função vai buscar o nº de registos dos utilizadores identificados na tabela DYNAMIC_LOGINS
    Public Function Read_CtrRegUserConnected() As Int64

        Dim SQLT_Connection As New clsSQLT

        ' Counts DYNAMIC_LOGINS rows with ISSERVER=0. -1 remains when the connection, command or
        ' query fails or an exception is caught. COUNT(*) always yields one row, so a successful
        ' query returns 0 or more and never the -1 default.
        Read_CtrRegUserConnected = -1

        Try
            Dim dbReader As SqlDataReader
            Dim MSQL As String

            MSQL = "SELECT COUNT(*) AS CTR FROM DYNAMIC_LOGINS (NOLOCK) WHERE ISSERVER=0"

            SQLT_Connection.Go_SqlOpenConnection(_SQLConnectionString)

            If SQLT_Connection.dbConnection.State = ConnectionState.Open Then
                If SQLT_Connection.Go_SqlCreateCommand(False) = True Then
                    dbReader = SQLT_Connection.Go_ExecuteCommand(MSQL)

                    If SQLT_Connection.ErrorNumber = 0 Then
                        If dbReader.HasRows Then
                            dbReader.Read()
                            Read_CtrRegUserConnected = dbReader.Item("CTR")
                        End If
                        dbReader.Close()
                    Else
                        WriteLog(SQLT_Connection.ErrorNumber & " - " & SQLT_Connection.ErrorDescription, clsMain.eLogtype.LogType_Error, False, _logPath)
                    End If

                    SQLT_Connection.Go_SqlCloseCommand(False)
                Else
                    WriteLog(SQLT_Connection.ErrorNumber & " - " & SQLT_Connection.ErrorDescription, clsMain.eLogtype.LogType_Error, False, _logPath)
                End If

                SQLT_Connection.Go_SqlCloseConnection()
            Else
                WriteLog(SQLT_Connection.ErrorNumber & " - " & SQLT_Connection.ErrorDescription, clsMain.eLogtype.LogType_Error, False, _logPath)
            End If

        Catch ex As Exception
            WriteLog(ex.ToString, clsMain.eLogtype.LogType_Error, False, _logPath)

        Finally
            SQLT_Connection.Go_SqlCloseCommand(False)
            SQLT_Connection.Go_SqlCloseConnection()
            SQLT_Connection = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns the stored password text for a user id, or an empty string when the id has no row or
    ''' any step fails.
    ''' </summary>
    Public Function Read_PasswordFromIdUtiliza(ByVal Id_Utiliza As Int64) As String

        Dim SQLT_Connection As New clsSQLT

        Read_PasswordFromIdUtiliza = ""

        Try
            Dim dbReader As SqlDataReader
            Dim MSQL As String

            MSQL = "SELECT Password FROM UTILIZA where ID_UTILIZA = " & Id_Utiliza

            SQLT_Connection.Go_SqlOpenConnection(_SQLConnectionString)

            If SQLT_Connection.dbConnection.State = ConnectionState.Open Then
                If SQLT_Connection.Go_SqlCreateCommand(False) = True Then
                    dbReader = SQLT_Connection.Go_ExecuteCommand(MSQL)

                    If SQLT_Connection.ErrorNumber = 0 Then
                        If dbReader.HasRows Then

                            dbReader.Read()
                            ' The query selects "Password" but the reader is asked for "PASSWORD".
                            ' SqlDataReader falls back to a case-insensitive name match, so both
                            ' refer to the same column.
                            Read_PasswordFromIdUtiliza = dbReader.Item("PASSWORD")

                        End If
                        dbReader.Close()
                    Else
                        WriteLog(SQLT_Connection.ErrorNumber & " - " & SQLT_Connection.ErrorDescription, clsMain.eLogtype.LogType_Error, False, _logPath)
                    End If

                    SQLT_Connection.Go_SqlCloseCommand(False)
                Else
                    WriteLog(SQLT_Connection.ErrorNumber & " - " & SQLT_Connection.ErrorDescription, clsMain.eLogtype.LogType_Error, False, _logPath)
                End If

                SQLT_Connection.Go_SqlCloseConnection()
            Else
                WriteLog(SQLT_Connection.ErrorNumber & " - " & SQLT_Connection.ErrorDescription, clsMain.eLogtype.LogType_Error, False, _logPath)
            End If

        Catch ex As Exception
            WriteLog(ex.ToString, clsMain.eLogtype.LogType_Error, False, _logPath)

        Finally
            SQLT_Connection.Go_SqlCloseCommand(False)
            SQLT_Connection.Go_SqlCloseConnection()
            SQLT_Connection = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Builds a flag array over privilege ids for a user with two queries on the same clsSQLT. The
    ''' first sizes the array to MAX(ID_PRIV) in PRIV. The second sets True for each privilege the
    ''' user holds through group membership. ReDim Preserve takes each returned id as the new upper
    ''' bound, so the first size survives only when the user has no privileges. Example: MAX 10 and
    ''' user ids 2 and 5 give 11 slots, then 3, then 6, so the result has six elements with (2) and
    ''' (5) True.
    ''' </summary>
    Public Function Read_UserPriv(ByVal IdUtiliza) As Boolean()

        Dim SQLT_Connection As New clsSQLT
        Dim dbReader As SqlDataReader

        Read_UserPriv = Nothing

        Try
            Dim allPriv() As Boolean = Nothing
            Dim nregs As Int64
            Dim MSQL As String

            ' ler de forma a saber quantos registos existem... para ficar com o array
            ' do tamanho do nr de registos
            ReDim allPriv(0)

            ' An empty PRIV table makes MAX return NULL, which cannot convert to Int64. The
            ' exception goes to Catch and the method returns Nothing.
            MSQL = "SELECT MAX(ID_PRIV) as MIDPRIV FROM PRIV (NOLOCK) "

            SQLT_Connection.Go_SqlOpenConnection(_SQLConnectionString)

            If SQLT_Connection.dbConnection.State = ConnectionState.Open Then
                If SQLT_Connection.Go_SqlCreateCommand(False) = True Then
                    dbReader = SQLT_Connection.Go_ExecuteCommand(MSQL)

                    If SQLT_Connection.ErrorNumber = 0 Then
                        If dbReader.HasRows Then
                            dbReader.Read()

                            nregs = dbReader.Item("MIDPRIV")
                            ReDim allPriv(nregs)
                        End If
                        dbReader.Close()
                    Else
                        WriteLog(SQLT_Connection.ErrorNumber & " - " & SQLT_Connection.ErrorDescription, clsMain.eLogtype.LogType_Error, False, _logPath)
                    End If

                    SQLT_Connection.Go_SqlCloseCommand(False)
                Else
                    WriteLog(SQLT_Connection.ErrorNumber & " - " & SQLT_Connection.ErrorDescription, clsMain.eLogtype.LogType_Error, False, _logPath)
                End If

                ' The first connection is closed and a new one is opened on the same object before
                ' the second query. Unlike the first open, this one is not followed by a State
                ' check.
                SQLT_Connection.Go_SqlCloseConnection()
                SQLT_Connection.Go_SqlOpenConnection(_SQLConnectionString)

                ' GROUP BY returns each privilege id once, in ascending order, even when several
                ' of the user's groups grant it.
                MSQL = "SELECT R_GRU_PR.ID_PRIV FROM R_GRU_PR (NOLOCK) INNER JOIN GR_UTIL (NOLOCK) ON R_GRU_PR.ID_GRUPO=GR_UTIL.ID_GRUPO" &
                        " WHERE GR_UTIL.ID_UTILIZA=" & IdUtiliza & " " &
                        "group by R_GRU_PR.ID_PRIV " &
                        "ORDER BY R_GRU_PR.ID_PRIV "

                If SQLT_Connection.Go_SqlCreateCommand(False) = True Then

                    dbReader = SQLT_Connection.Go_ExecuteCommand(MSQL)

                    If SQLT_Connection.ErrorNumber = 0 Then

                        If dbReader.HasRows Then

                            While dbReader.Read
                                nregs = dbReader.Item("ID_PRIV")
                                ReDim Preserve allPriv(nregs)
                                allPriv(nregs) = True
                            End While
                        End If

                        dbReader.Close()
                    Else
                        WriteLog(SQLT_Connection.ErrorNumber & " - " & SQLT_Connection.ErrorDescription, clsMain.eLogtype.LogType_Error, False, _logPath)
                    End If

                    SQLT_Connection.Go_SqlCloseCommand(False)
                Else
                    WriteLog(SQLT_Connection.ErrorNumber & " - " & SQLT_Connection.ErrorDescription, clsMain.eLogtype.LogType_Error, False, _logPath)
                End If

                SQLT_Connection.Go_SqlCloseConnection()
            Else
                WriteLog(SQLT_Connection.ErrorNumber & " - " & SQLT_Connection.ErrorDescription, clsMain.eLogtype.LogType_Error, False, _logPath)
            End If


            ' Reached after both queries. If the first open failed, this is still the one-element
            ' default.
            Read_UserPriv = allPriv

        Catch ex As Exception
            WriteLog(ex.ToString, clsMain.eLogtype.LogType_Error, False, _logPath)

        Finally
            SQLT_Connection.Go_SqlCloseCommand(False)
            SQLT_Connection.Go_SqlCloseConnection()
            SQLT_Connection = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Lists the groups the user belongs to as ID and Nome pairs, taken from GR_UTIL joined to
    ''' GRUPOS. Entries start at index 1, and index 0 stays a default sGroups value. With no groups
    ''' the result has one element; with three groups it has four.
    ''' </summary>
    Public Function Read_UserGroup(ByVal IdUtiliza) As clsUserProp_VO.sGroups()

        Dim SQLT_Connection As New clsSQLT
        Dim dbReader As SqlDataReader
        ' Declared with one element so the returned array is never Nothing, even on failures.
        Dim UserGroup(0) As clsUserProp_VO.sGroups
        Dim ctr As Integer

        Try
            Dim MSQL As String = "SELECT GR_UTIL.ID_GRUPO, GRUPOs.DES" &
                                 " FROM GR_UTIL (NOLOCK) INNER JOIN GRUPOS (NOLOCK) ON GR_UTIL.ID_GRUPO = GRUPOS.ID_GRUPO" &
                                 " WHERE GR_UTIL.ID_UTILIZA=" & IdUtiliza

            SQLT_Connection.Go_SqlOpenConnection(_SQLConnectionString)

            If SQLT_Connection.dbConnection.State = ConnectionState.Open Then
                If SQLT_Connection.Go_SqlCreateCommand(False) = True Then

                    dbReader = SQLT_Connection.Go_ExecuteCommand(MSQL)

                    If SQLT_Connection.ErrorNumber = 0 Then

                        If dbReader.HasRows Then

                            While dbReader.Read

                                ' ctr starts at 0, so the first row goes to index 1.
                                ctr = ctr + 1

                                ReDim Preserve UserGroup(0 To ctr)

                                UserGroup(ctr).ID = dbReader.Item("ID_GRUPO")
                                UserGroup(ctr).Nome = dbReader.Item("DES")
                            End While
                        End If

                        dbReader.Close()
                    Else
                        WriteLog(SQLT_Connection.ErrorNumber & " - " & SQLT_Connection.ErrorDescription, clsMain.eLogtype.LogType_Error, False, _logPath)
                    End If

                    SQLT_Connection.Go_SqlCloseCommand(False)
                Else
                    WriteLog(SQLT_Connection.ErrorNumber & " - " & SQLT_Connection.ErrorDescription, clsMain.eLogtype.LogType_Error, False, _logPath)
                End If

                SQLT_Connection.Go_SqlCloseConnection()
            Else
                WriteLog(SQLT_Connection.ErrorNumber & " - " & SQLT_Connection.ErrorDescription, clsMain.eLogtype.LogType_Error, False, _logPath)
            End If

        Catch ex As Exception
            WriteLog(ex.ToString, clsMain.eLogtype.LogType_Error, False, _logPath)

        Finally
            ' Assigned in Finally so the caller gets the rows read so far even when an exception
            ' stops the loop midway.
            Read_UserGroup = UserGroup
            SQLT_Connection.Go_SqlCloseCommand(False)
            SQLT_Connection.Go_SqlCloseConnection()
            SQLT_Connection = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns a DataTable of users with their person id and name, filtered by the fields of
    ''' cUserFind. Nothing means the query did not run or an exception was caught. When no users
    ''' match, the result is an empty table.
    ''' </summary>
    Public Function Read_Utilizadores_Lst(ByVal cUserFind As clsUserProp_VO.clsUserFind_VO) As DataTable

        Dim SQLT_Connection As New clsSQLT
        Dim dbReader As SqlDataReader
        Dim dtResult As New DataTable

        Read_Utilizadores_Lst = Nothing

        Try
            Dim MSQL As String = "SELECT UTILIZA.ID_UTILIZA, UTILIZA.INACTIVO, PESSOAS.ID_PESSOA, PESSOAS.NOME" &
                                 " FROM UTILIZA (NOLOCK) INNER JOIN PESSOAS ON UTILIZA.ID_PESSOA = PESSOAS.ID_PESSOA"

            ' Each filter prefixes WHERE when it is the first and AND otherwise, so filters can be
            ' added or removed independently. Example: Inactivo 1 and Id_Utiliza 7 produce " WHERE
            ' INACTIVO = 1 AND  ID_UTILIZA = 7". Inactivo -1 and Id_Utiliza 0 leave the list
            ' unfiltered.
            Dim aditionalClause As String = ""

            ' criar a cláusula
            If cUserFind.Inactivo >= 0 Then
                ' A negative Inactivo turns this filter off; a value of 0 or more is compared
                ' directly with the column.
                aditionalClause = aditionalClause & IIf(aditionalClause <> "", " AND ", " WHERE ")
                aditionalClause = aditionalClause & " INACTIVO = " & cUserFind.Inactivo
            End If

            ' An Id_Utiliza of 0 or less means no id filter.
            If cUserFind.Id_Utiliza > 0 Then
                aditionalClause = aditionalClause & IIf(aditionalClause <> "", " AND ", " WHERE ")
                aditionalClause = aditionalClause & " ID_UTILIZA = " & cUserFind.Id_Utiliza
            End If

            MSQL = MSQL & aditionalClause

            SQLT_Connection.Go_SqlOpenConnection(_SQLConnectionString)

            If SQLT_Connection.dbConnection.State = ConnectionState.Open Then
                If SQLT_Connection.Go_SqlCreateCommand(False) = True Then

                    dbReader = SQLT_Connection.Go_ExecuteCommand(MSQL)

                    If SQLT_Connection.ErrorNumber = 0 Then

                        ' Load reads every row from the reader into dtResult and creates its
                        ' columns from the result set.
                        dtResult.Load(dbReader)

                        Read_Utilizadores_Lst = dtResult

                        dbReader.Close()
                    Else
                        WriteLog(SQLT_Connection.ErrorNumber & " - " & SQLT_Connection.ErrorDescription, clsMain.eLogtype.LogType_Error, False, _logPath)
                    End If

                    SQLT_Connection.Go_SqlCloseCommand(False)
                Else
                    WriteLog(SQLT_Connection.ErrorNumber & " - " & SQLT_Connection.ErrorDescription, clsMain.eLogtype.LogType_Error, False, _logPath)
                End If

                SQLT_Connection.Go_SqlCloseConnection()
            Else
                WriteLog(SQLT_Connection.ErrorNumber & " - " & SQLT_Connection.ErrorDescription, clsMain.eLogtype.LogType_Error, False, _logPath)
            End If

        Catch ex As Exception
            WriteLog(ex.ToString, clsMain.eLogtype.LogType_Error, False, _logPath)

        Finally
            SQLT_Connection.Go_SqlCloseCommand(False)
            SQLT_Connection.Go_SqlCloseConnection()
            SQLT_Connection = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns the email of the person linked to a user id through ID_PESSOA, or an empty string
    ''' when no row exists or any step fails.
    ''' </summary>
    Public Function Read_EmailFromIdUtiliza(ByVal Id_Utiliza As Int64) As String

        Dim SQLT_Connection As New clsSQLT

        Read_EmailFromIdUtiliza = ""

        Try
            Dim dbReader As SqlDataReader
            Dim MSQL As String

            MSQL = "SELECT EMAIL FROM UTILIZA inner join pessoas  on utiliza.id_pessoa = pessoas.id_pessoa" &
                  " where ID_UTILIZA  = " & Id_Utiliza

            SQLT_Connection.Go_SqlOpenConnection(_SQLConnectionString)

            If SQLT_Connection.dbConnection.State = ConnectionState.Open Then
                If SQLT_Connection.Go_SqlCreateCommand(False) = True Then
                    dbReader = SQLT_Connection.Go_ExecuteCommand(MSQL)

                    If SQLT_Connection.ErrorNumber = 0 Then
                        If dbReader.HasRows Then
                            dbReader.Read()
                            ' A NULL EMAIL cannot convert to String; that throws into the Catch,
                            ' and the empty default is returned.
                            Read_EmailFromIdUtiliza = dbReader.Item("EMAIL")
                        Else
                            Read_EmailFromIdUtiliza = ""
                        End If
                        dbReader.Close()
                    Else
                        WriteLog(SQLT_Connection.ErrorNumber & " - " & SQLT_Connection.ErrorDescription, clsMain.eLogtype.LogType_Error, False, _logPath)
                    End If

                    SQLT_Connection.Go_SqlCloseCommand(False)
                Else
                    WriteLog(SQLT_Connection.ErrorNumber & " - " & SQLT_Connection.ErrorDescription, clsMain.eLogtype.LogType_Error, False, _logPath)
                End If

                SQLT_Connection.Go_SqlCloseConnection()
            Else
                WriteLog(SQLT_Connection.ErrorNumber & " - " & SQLT_Connection.ErrorDescription, clsMain.eLogtype.LogType_Error, False, _logPath)
            End If

        Catch ex As Exception
            WriteLog(ex.ToString, clsMain.eLogtype.LogType_Error, False, _logPath)

        Finally
            SQLT_Connection.Go_SqlCloseCommand(False)
            SQLT_Connection.Go_SqlCloseConnection()
            SQLT_Connection = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Starts with an empty connection string, an empty log path and a cleared last error, so
    ''' SQLConnectionString must be assigned before any Read_ call can open a connection.
    ''' </summary>
    Sub New()
        On Error Resume Next

        ' Classe de acesso a dados relativos à classe users

        ' Class variables
        _SQLConnectionString = ""
        _logPath = ""

        ' Last Error
        _ErrNumber = 0
        _ErrDescriprion = ""

    End Sub

End Class
