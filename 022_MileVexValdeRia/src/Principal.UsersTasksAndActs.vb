' Reads and writes the application's SQL Server tables on behalf of the current user. It deletes
' stored email rows, resolves the current user's id (either from a dynamic-login row keyed on
' Windows user and computer name, or from an Active Directory mapping), checks group-based
' privileges, and creates task and act records. Each database method builds its own cSQL
' connection from the PP settings, runs literal SQL text with single quotes doubled, and logs
' failures through ProcessError instead of throwing. The id-resolution functions fill module-level
' state (GetLoginUtilizador, ID_PESSOA_IDUSERCORRENTE, PP flags) that the privilege check and the
' task and act creators later read. It also finds the Outlook user's address and reformats compact
' date strings.
Imports System.Data.SqlClient
Imports MileVex.ValdeRiaLog.M_Log
Partial Module Principal

    ''' <summary>
    ''' Deletes EMAILS rows whose TDATA and ASSUNTO equal the given values exactly and whose ID_DET
    ''' is 0, so rows already linked to a detail are kept.
    ''' </summary>
    Public Sub RemoveEmail_BD(ByVal myDate As String, ByVal mySubject As String, ByVal SenderEmailAddress As String)
        Dim My_ClsSQL As New cSQL()
        Dim theCommand As String = ""
        ' Returns before connecting if either the date or the subject is empty, so a blank value
        ' can never widen the delete to more rows.
        If myDate = "" Or mySubject = "" Then Exit Sub
        Try
            My_ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            ' Doubling single quotes keeps the values inside their literals; a subject such as
            ' O'Neil is sent as O''Neil.
            theCommand = " DELETE FROM EMAILS WHERE  TDATA='" & Replace(myDate, "'", "''") _
                & "' AND (ASSUNTO='" & Replace(mySubject, "'", "''") & "')  AND ID_DET=0 "
            My_ClsSQL.JExecuteSQL(theCommand, True)
        Catch ex As Exception
            ' After logging, the connection is closed here and My_ClsSQL is set to Nothing, so the
            ' Finally block skips a second close.
            ProcessError("RemoveEmail_BD Principal", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
            My_ClsSQL.SqlCloseConnection()
            theCommand = ""
            My_ClsSQL = Nothing
        Finally
            If Not My_ClsSQL Is Nothing Then
                My_ClsSQL.SqlCloseConnection()
            End If
            theCommand = ""
            My_ClsSQL = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Returns the JG_ID_UTILIZA of the non-server DYNAMIC_LOGINS row for this Windows user and
    ''' computer, or 0 when nothing matches or a query fails. On a match it also sets
    ''' PP.UserName_JG, GetLoginUtilizador and ID_PESSOA_IDUSERCORRENTE.
    ''' </summary>
    Public Function Get_IDUtilizador_from_Dynamic_Logins() As Long
        Dim My_ClsSQL As New cSQL()
        Get_IDUtilizador_from_Dynamic_Logins = 0
        Dim theCommand As String = ""
        Dim lREader2 As SqlClient.SqlDataReader = Nothing
        Dim ID_UTILIZA As Long
        Try
            My_ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            theCommand = "SELECT DES FROM ESCRITOR WHERE RTRIM(NOME)='DEFGERAIS'"
            lREader2 = My_ClsSQL.JExecuteSQL(theCommand, True, False)
            If My_ClsSQL.ErrorDescription <> "" Then
                ProcessError("Get_IDUtilizador_from_Dynamic_Logins Module:Principal", 0, My_ClsSQL.ErrorDescription, theCommand, True, "")
            Else
                If Not IsNothing(lREader2) Then
                    lREader2.Read()
                    If lREader2.HasRows Then
                        ' Only the 49th character of the DEFGERAIS DES text is tested; a "1" there
                        ' sets the flag. This method only ever sets it to True, so an earlier True
                        ' is kept.
                        If Val(Mid(lREader2.Item("DES"), 49, 1)) = 1 Then
                            PP.DefGeraisServer_49 = True
                        End If
                    End If
                    ' A failure of the settings query above is logged but does not stop the login
                    ' lookup that follows.
                    My_ClsSQL.JEndExecuteSQL(lREader2)
                End If
            End If

            theCommand = "SELECT ID_LOGIN,JG_ID_UTILIZA,JG_USERNAME FROM DYNAMIC_LOGINS (NOLOCK) " _
                & "WHERE USERNAME='" & Replace(PP.WinUserName, "'", "''") & "' AND HOSTNAME='" & Replace(PP.ComputerName, "'", "''") _
                & "' AND ISSERVER=0"
            lREader2 = My_ClsSQL.JExecuteSQL(theCommand, True, False)
            If My_ClsSQL.ErrorDescription <> "" Then
                ProcessError("Get_IDUTilizador_from_Dynamic_Logins Module:Principal", 0, My_ClsSQL.ErrorDescription, theCommand, True, "")
                ' Leaves with the 0 assigned at the start, because ID_UTILIZA has not been set
                ' yet.
                Exit Function
            End If
            If Not IsNothing(lREader2) Then
                If lREader2.HasRows Then
                    ' If several rows match, only the first one read is used.
                    lREader2.Read()
                    ID_UTILIZA = lREader2.Item("JG_ID_UTILIZA")
                    PP.UserName_JG = RTrim(lREader2.Item("JG_USERNAME"))
                    GetLoginUtilizador = PP.UserName_JG
                End If
                My_ClsSQL.JEndExecuteSQL(lREader2)
                ' The person lookup runs only for a positive id. When no login row matched,
                ' ID_UTILIZA stays 0 and ID_PESSOA_IDUSERCORRENTE is left as it was.
                If ID_UTILIZA > 0 Then
                    theCommand = "SELECT ID_PESSOA FROM UTILIZA WHERE ID_UTILIZA=" & ID_UTILIZA
                    lREader2 = My_ClsSQL.JExecuteSQL(theCommand, True, False)
                    ' This step checks ErrorNumber rather than ErrorDescription before reading.
                    If My_ClsSQL.ErrorNumber = 0 Then
                        lREader2.Read()
                        If lREader2.HasRows Then
                            ID_PESSOA_IDUSERCORRENTE = lREader2.Item("ID_PESSOA")
                        End If
                    End If
                    My_ClsSQL.JEndExecuteSQL(lREader2)
                End If

            Else
                ' A Nothing reader is logged only when cSQL also reports a nonzero error number.
                If My_ClsSQL.ErrorNumber <> 0 Then
                    ProcessError("Get_IDUtilizador_from_Dynamic_Logins (SQL Err)", My_ClsSQL.ErrorNumber, My_ClsSQL.ErrorDescription, "", True, Trim(GetLoginUtilizador))
                End If
            End If
        Catch ex As Exception
            ProcessError("GetIDUtilizador Principal", 0, ex.Message, ex.ToString, True, "")
        End Try
        ' The Catch path also reaches this line, returning whatever ID_UTILIZA held when the
        ' exception occurred.
        Get_IDUtilizador_from_Dynamic_Logins = ID_UTILIZA
    End Function
    ''' <summary>
    ''' Resolves the user through UTILIZA joined to PESSOAS, matching LOGIN and DOMINIO_AD with
    ''' IS_AD=1. The lookup runs only when the DEFGERAIS flag at position 74 is True; otherwise the
    ''' result is 0. The person id comes from the same joined row, so no second query is needed.
    ''' </summary>
    Public Function Get_IDUtilizador_from_USERAD() As Long
        Dim My_ClsSQL As New cSQL()
        Get_IDUtilizador_from_USERAD = 0
        Dim theCommand As String = ""
        Dim lREader2 As SqlClient.SqlDataReader = Nothing
        Dim ID_UTILIZA As Long
        Try
            My_ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            theCommand = "SELECT DES FROM ESCRITOR WHERE RTRIM(NOME)='DEFGERAIS'"
            lREader2 = My_ClsSQL.JExecuteSQL(theCommand, True, False)
            If My_ClsSQL.ErrorDescription <> "" Then
                ProcessError("Get_IDUtilizador_from_USERAD Module:Principal", 0, My_ClsSQL.ErrorDescription, theCommand, True, "")
            Else
                If Not IsNothing(lREader2) Then
                    lREader2.Read()
                    If lREader2.HasRows Then
                        ' A "1" as the 74th character of DES turns on the Active Directory lookup
                        ' below. Any other character leaves the flag as it was.
                        If Val(Mid(lREader2.Item("DES"), 74, 1)) = 1 Then
                            PP.DefGeraisServer_74 = True
                        End If
                    End If
                    My_ClsSQL.JEndExecuteSQL(lREader2)
                End If
            End If
            ' The flag may already be True from an earlier call, in which case the lookup runs
            ' even if the settings query above failed.
            If PP.DefGeraisServer_74 = True Then
                theCommand = "SELECT ID_UTILIZA,nome, utiliza.ID_PESSOA FROM UTILIZA inner join pessoas on utiliza.id_pessoa = pessoas.id_PESSOA WHERE LOGIN='" & Replace(PP.WinUserName, "'", "''") _
                    & "' AND DOMINIO_AD='" & Replace(PP.WinUserDomain, "'", "''") & "' AND IS_AD=1"
                lREader2 = My_ClsSQL.JExecuteSQL(theCommand, True, False)
                If My_ClsSQL.ErrorDescription <> "" Then
                    ProcessError("Get_IDUtilizador_from_USERAD Module:Principal", 0, My_ClsSQL.ErrorDescription, theCommand, True, "")
                    Exit Function
                End If
                If Not IsNothing(lREader2) Then
                    If lREader2.HasRows Then
                        lREader2.Read()
                        ID_UTILIZA = lREader2.Item("ID_UTILIZA")
                        ' The stored NOME is passed through Cifrar with False and then
                        ' right-trimmed to become the user name shown by GetLoginUtilizador.
                        PP.UserName_JG = RTrim(Cifrar(CStr(lREader2.Item("NOME")), False))
                        ID_PESSOA_IDUSERCORRENTE = lREader2.Item("ID_PESSOA")
                        GetLoginUtilizador = PP.UserName_JG

                    End If
                    My_ClsSQL.JEndExecuteSQL(lREader2)
                Else
                    If My_ClsSQL.ErrorNumber <> 0 Then
                        ProcessError("Get_IDUtilizador_from_USERAD (SQL Err)", My_ClsSQL.ErrorNumber, My_ClsSQL.ErrorDescription, "", True, "")
                    End If
                End If
            End If
        Catch ex As Exception
            ProcessError("GetIDUtilizador Principal", 0, ex.Message, ex.ToString, True, "")
        End Try
        Get_IDUtilizador_from_USERAD = ID_UTILIZA
    End Function
    ''' <summary>
    ''' True when at least one R_GRU_PR row for the privilege joins a GR_UTIL row for the user, that
    ''' is, when one of the user's groups holds the privilege.
    ''' </summary>
    Public Function TemPrivilegio(ByVal IdUtilizador As Long, ByVal idprivilegio As Long) As Boolean
        Dim My_ClsSQL As New cSQL()
        Dim TemIt As Boolean
        Dim theCommand As String
        Dim lREader As SqlClient.SqlDataReader = Nothing
        ' The id 999999 returns True straight away, without any database access.
        If IdUtilizador = 999999 Then
            TemPrivilegio = True
            Exit Function
        End If
        Try
            My_ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            TemIt = False
            theCommand = "SELECT *  FROM R_GRU_PR  INNER JOIN GR_UTIL ON R_GRU_PR.ID_GRUPO=GR_UTIL.ID_GRUPO " _
                    & " WHERE  (R_GRU_PR.ID_PRIV = " & Trim(Str(idprivilegio)) & ") AND (GR_UTIL.ID_UTILIZA=" & Trim(Str(IdUtilizador)) & ")"
            lREader = My_ClsSQL.JExecuteSQL(theCommand, True, False)
            ' The SQL text is written through ProcessError on every call, before any error check;
            ' the HasRows lines below log the same way.
            ProcessError("TemPrivilegio", 0, theCommand, "", True, "")
            If My_ClsSQL.ErrorDescription <> "" Then
                ProcessError("TemPrivilegio Module:Principal", 0, My_ClsSQL.ErrorDescription, theCommand, True, Trim(GetLoginUtilizador))
            Else
                If Not IsNothing(lREader) Then
                    lREader.Read()
                    ProcessError("TemPrivilegio", 0, "HasRows=" & lREader.HasRows, "", True, Trim(GetLoginUtilizador))
                    If lREader.HasRows Then
                        ProcessError("TemPrivilegio", 0, "HasRows=True", "", True, "")
                        TemIt = True
                    End If
                End If
            End If
            ' An exception skips this assignment, so the function then returns False.
            TemPrivilegio = TemIt
        Catch ex As Exception
            ProcessError("TemPrivilegio Principal", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
            My_ClsSQL.JEndExecuteSQL(lREader)
            theCommand = ""
            lREader = Nothing
            My_ClsSQL = Nothing
        Finally
            If Not My_ClsSQL Is Nothing Then
                ' The reader is ended in Finally on the normal path. On the Catch path My_ClsSQL
                ' is already Nothing, so this is skipped.
                My_ClsSQL.JEndExecuteSQL(lREader)
            End If
            theCommand = ""
            lREader = Nothing
            My_ClsSQL = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Sets the module-level myCurrentAdress from the MAPI namespace of myApp. For an Exchange
    ''' entry (type "EX") it takes the Exchange user's primary SMTP address; otherwise it takes the
    ''' entry's Address. It is cleared first, so any failure leaves it empty. The calls are
    ''' late-bound through Object.
    ''' </summary>
    Public Sub GetCurrentAdressEmail()
        myCurrentAdress = ""
        Dim ns As Object
        Try
            ns = myApp.GetNamespace("Mapi")
            If ns.CurrentUser.AddressEntry.Type = "EX" Then
                myCurrentAdress = Trim(ns.CurrentUser.AddressEntry.GetExchangeUser().PrimarySmtpAddress)
            Else
                myCurrentAdress = Trim(ns.CurrentUser.Address)
            End If
            ProcessError("GetCurrentAdressEmail", 0, "GetCurrentAdressEmail=" & myCurrentAdress, "", True, "")
        Catch exParam As Exception
            ProcessError("GetCurrentAdressEmail Principal", 0, exParam.Message, exParam.ToString, True, "")
        Finally
            ns = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Creates a task in two steps. GravarDET stores a detail with type argument 1 and its id goes
    ''' into the module-level Det_NewTarefa. Only when that id is positive is the next ID_TAREFA
    ''' taken from JGetNextValue and a TAREFAS row inserted, linking the folder to the detail. The
    ''' new task id is returned only when the insert reports one row; otherwise the result is 0.
    ''' </summary>
    Public Function CriarTAREFA(ByVal theDES As String, ByVal selectedID_PASTA As Long, Optional ByVal XDataEmail As Date = Nothing) As Long
        Dim My_ClsSQL As New cSQL()
        Dim theCommand As String
        Dim globalTAREFA As Long = 0
        Det_NewTarefa = 0
        Dim theNewTarefaID As Long
        Dim lReader As SqlDataReader = Nothing
        Dim aAno As Integer = 0
        Dim aMes As Integer = 0
        Dim aDia As Integer = 0
        Dim aHa As Integer = 0
        Dim aMi As Integer = 0
        Dim aSe As Integer = 0

        Try
            ' An omitted Date parameter defaults to Nothing, which is Date.MinValue, so a missing
            ' email date falls back to the current time split into parts.
            If XDataEmail <> Nothing Then
                aAno = XDataEmail.Year
                aMes = XDataEmail.Month
                aDia = XDataEmail.Day
                aHa = XDataEmail.Hour
                aMi = XDataEmail.Minute
                aSe = XDataEmail.Second
            Else
                aAno = Now.Year
                aMes = Now.Month
                aDia = Now.Day
                aHa = Now.Hour
                aMi = Now.Minute
                aSe = Now.Second
            End If
            ' Keeps at most the first 250 characters. A shorter description passes through
            ' unchanged.
            theDES = Mid(theDES, 1, 250)
            ' The two GravarDET calls differ only in the fourteenth argument: 0 when
            ' CheckRule4_Data returns True, otherwise the same date-time passed in the eleventh
            ' and thirteenth.
            If CheckRule4_Data() Then
                Det_NewTarefa = GravarDET(0, 0, ID_PESSOA_IDUSERCORRENTE, 0, theDES, 0, 1, 0, 0, 0, DateParts2DataHora(aAno, aMes, aDia, aHa, aMi, aSe), 0, DateParts2DataHora(aAno, aMes, aDia, aHa, aMi, aSe), 0, 0)
            Else
                Det_NewTarefa = GravarDET(0, 0, ID_PESSOA_IDUSERCORRENTE, 0, theDES, 0, 1, 0, 0, 0, DateParts2DataHora(aAno, aMes, aDia, aHa, aMi, aSe), 0, DateParts2DataHora(aAno, aMes, aDia, aHa, aMi, aSe), DateParts2DataHora(aAno, aMes, aDia, aHa, aMi, aSe), 0)
            End If

            If Det_NewTarefa > 0 Then
                theNewTarefaID = JGetNextValue("TAREFAS", "ID_TAREFA")
                If Not My_ClsSQL Is Nothing Then
                    My_ClsSQL.SqlCloseConnection()
                End If
                ' A new cSQL is created and connected here, after the detail exists and the id has
                ' been obtained, and is used only for the insert.
                My_ClsSQL = New cSQL()
                My_ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                theCommand = "INSERT INTO TAREFAS(ID_TAREFA, ID_PASTA, ID_DET) VALUES (" _
                                 & theNewTarefaID & "," _
                                 & selectedID_PASTA & "," _
                                 & Det_NewTarefa & ")"
                ' The two-argument JExecuteSQL result is treated as the affected-row count; only
                ' exactly 1 counts as success.
                Dim ok As Long = My_ClsSQL.JExecuteSQL(theCommand, True)
                If My_ClsSQL.ErrorDescription <> "" Then
                    ProcessError("CriarTarefa Principal", 0, My_ClsSQL.ErrorDescription, theCommand, True, Trim(GetLoginUtilizador))
                End If
                If ok = 1 Then
                    globalTAREFA = theNewTarefaID
                End If
            End If
        Catch ex As Exception
            ProcessError("CriarTarefa Principal", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
            My_ClsSQL.JEndExecuteSQL(lReader)
            My_ClsSQL = Nothing
        Finally
            If Not My_ClsSQL Is Nothing Then
                My_ClsSQL.JEndExecuteSQL(lReader)
            End If
            My_ClsSQL = Nothing
        End Try
        CriarTAREFA = globalTAREFA
    End Function
    ''' <summary>
    ''' Works like CriarTAREFA but stores the detail with type argument 2 and inserts an ACTOS row
    ''' linking a process to it. It uses the module-level ClsSQL rather than a local, so it replaces
    ''' whatever ClsSQL held and leaves it Nothing on exit. The result stays 0 unless the insert
    ''' reports one row.
    ''' </summary>
    Public Function CriarACTO(ByVal theDES As String, ByVal selectedID_PROC As Long, Optional ByVal XDataEmail As Date = Nothing) As Long
        ClsSQL = New cSQL()
        CriarACTO = 0
        Det_NewActo = 0
        Dim theCommand As String
        Dim theNewActoId As Long
        Dim lReader As SqlDataReader = Nothing
        Dim aAno As Integer = 0
        Dim aMes As Integer = 0
        Dim aDia As Integer = 0
        Dim aHa As Integer = 0
        Dim aMi As Integer = 0
        Dim aSe As Integer = 0

        Try
            ' An omitted email date compares equal to Nothing, so the current time is used
            ' instead.
            If XDataEmail <> Nothing Then
                aAno = XDataEmail.Year
                aMes = XDataEmail.Month
                aDia = XDataEmail.Day
                aHa = XDataEmail.Hour
                aMi = XDataEmail.Minute
                aSe = XDataEmail.Second
            Else
                aAno = Now.Year
                aMes = Now.Month
                aDia = Now.Day
                aHa = Now.Hour
                aMi = Now.Minute
                aSe = Now.Second
            End If
            theDES = Mid(theDES, 1, 250)
            ' As in CriarTAREFA, CheckRule4_Data decides whether the fourteenth GravarDET argument
            ' is 0 or the computed date-time.
            If CheckRule4_Data() Then
                Det_NewActo = GravarDET(0, 0, ID_PESSOA_IDUSERCORRENTE, 0, theDES, 0, 2, 0, 0, 0, DateParts2DataHora(aAno, aMes, aDia, aHa, aMi, aSe), 0, DateParts2DataHora(aAno, aMes, aDia, aHa, aMi, aSe), 0, 0)
            Else
                Det_NewActo = GravarDET(0, 0, ID_PESSOA_IDUSERCORRENTE, 0, theDES, 0, 2, 0, 0, 0, DateParts2DataHora(aAno, aMes, aDia, aHa, aMi, aSe), 0, DateParts2DataHora(aAno, aMes, aDia, aHa, aMi, aSe), DateParts2DataHora(aAno, aMes, aDia, aHa, aMi, aSe), 0)
            End If

            If Det_NewActo > 0 Then
                theNewActoId = JGetNextValue("ACTOS", "ID_ACTO")
                ' ClsSQL was created but not connected at the top of the method, so this closes it
                ' before a connected instance replaces it.
                If Not ClsSQL Is Nothing Then
                    ClsSQL.SqlCloseConnection()
                End If
                ClsSQL = New cSQL()
                ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                theCommand = "INSERT INTO ACTOS(ID_ACTO, ID_PROC, ID_DET) VALUES(" _
                                 & theNewActoId & "," _
                                 & selectedID_PROC & "," _
                                 & Det_NewActo & ")"
                Dim ok As Long = ClsSQL.JExecuteSQL(theCommand, True)
                If ClsSQL.ErrorDescription <> "" Then
                    ProcessError("CriarActo Principal", 0, ClsSQL.ErrorDescription, theCommand, True, Trim(GetLoginUtilizador))
                End If
                If ok = 1 Then
                    CriarACTO = theNewActoId
                End If
            End If
        Catch ex As Exception
            ProcessError("CriarActo Principal", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
            ClsSQL.JEndExecuteSQL(lReader)
            ClsSQL = Nothing
        Finally
            If Not ClsSQL Is Nothing Then
                ' Unlike CriarTAREFA, Finally here both closes the connection and ends the reader.
                ClsSQL.SqlCloseConnection()
                ClsSQL.JEndExecuteSQL(lReader)
            End If
            ClsSQL = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Cuts the string into fixed-width pieces by repeatedly taking the right-hand remainder. For
    ''' 20130113191212: the year is 2013; Right 10 gives 0113191212, so the month is 01; Right 8
    ''' gives 13191212, so the day is 13; then the hour is 19, the minute 12 and the second 12. The
    ''' result is "2013/01/13 19:12:12". Lengths other than 14 are not checked. With no As clause,
    ''' the result is returned as an Object holding the string.
    ''' </summary>
    Public Function RetornaData(ByVal strData As String)
        ' Parameter is of the form YearMonthDayhourminuteseconds (20130113191212)
        Dim Ano As String
        Ano = Left(strData, 4)
        Dim data As String
        data = Right(strData, 10)
        Dim mes As String
        mes = Left(data, 2)
        Dim ndata As String
        ndata = Right(data, 8)
        Dim dia As String
        dia = Left(ndata, 2)
        Dim ndata2 As String
        ndata2 = Right(ndata, 6)
        Dim hora As String
        hora = Left(ndata2, 2)
        Dim ndata3 As String
        ndata3 = Right(ndata2, 4)
        Dim minuto As String
        minuto = Left(ndata3, 2)
        Dim segundos As String
        segundos = Right(ndata3, 2)
        RetornaData = Ano & "/" & mes & "/" & dia & " " & hora & ":" & minuto & ":" & segundos
    End Function
End Module
