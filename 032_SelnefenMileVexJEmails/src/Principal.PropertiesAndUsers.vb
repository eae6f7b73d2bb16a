' Reads the program's settings from the Windows registry and then runs the SQL Server lookups that
' depend on them. Fill_ProgramProperties must run first. It fills the PP connection fields (data
' source, database, user, password), the paths, and the Windows user, domain and host, and every
' other routine builds its connection from those fields. CheckEmail_BD matches a received email
' against stored EMAILS rows and writes its result to the module-level tFound and myEmailDetail.
' RemoveEmail_BD deletes matching rows that have no linked detail. The two Get_IDUtilizador
' functions resolve the current user through DYNAMIC_LOGINS or through Active Directory login and
' domain, and TemPrivilegio checks group privileges. These routines share the module-level reader
' tmpRS and report every failure through ProcessError instead of throwing.
Imports Selnefen.JLib.JGenericas
Imports System.Data.SqlClient
Imports Selnefen.JLib.Geral

Imports System.Data.OleDb
Imports System.Security.Cryptography
Imports System.IO


Imports Selnefen.MileVex.ValdeRiaLog

Partial Public Module Principal


#Region "Operações com Objectos Gerais"



#Region "Abertura de Bases de Dados e carregamento de propriedades gerais"

    ''' <summary>
    ''' Returns True only if every step runs without an exception; res is set True as the last step,
    ''' so any failure leaves it False after ProcessError logs it. Each registry value is read first
    ''' from the native key and then from the Wow6432Node key, and an empty string means the value
    ''' was not found.
    ''' </summary>
    Public Function Fill_ProgramProperties() As Boolean
        Dim RCords As Long
        Dim tmpCode As String
        Dim res As Boolean = False
        Dim LocalEnabled As String


        Dim R As New Registry

        Try


            res = False
            ' The trailing backslash matters because AppPath is also the fallback for RemotePath,
            ' to which "DOC\" is appended directly.
            PP.AppPath = Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location) & "\"
            LocalEnabled = R.Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\SELNEFEN\MILEVEX", "SQLLoginEnabled")
            If LocalEnabled = "" Then
                LocalEnabled = R.Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\Wow6432Node\SELNEFEN\MILEVEX", "SQLLoginEnabled")
            End If

            If LocalEnabled = "" Then
                PP.SQLLoginEnabled = False
            Else
                ' The registry text is assigned as it stands; only an empty result gives False.
                PP.SQLLoginEnabled = LocalEnabled

            End If
            PP.RemotePath = R.Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\SELNEFEN\MILEVEX", "RemotePath")
            If PP.RemotePath = "" Then
                PP.RemotePath = R.Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\Wow6432Node\SELNEFEN\MILEVEX", "RemotePath")
                ' If neither registry key holds RemotePath, the application folder is used
                ' instead. A registry value is expected to end with a backslash in the same way.
                If PP.RemotePath = "" Then
                    PP.RemotePath = PP.AppPath
                End If

            End If
            PP.DocPath = PP.RemotePath & "DOC\"
            PP.DocPath = Get_DocumentsFolder(PP.RemotePath)
            ' AuxConnStr is module-level. The Wow6432Node key is read only when the native key
            ' yields an empty string, and if both are empty the PP connection fields keep their
            ' previous values.
            AuxConnStr = R.Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\SELNEFEN\MILEVEX", "ConnectionString")

            If AuxConnStr <> "" Then
                '' ANALISA DA STRING DE CONEXÃO
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                If Right(AuxConnStr, 1) <> ";" Then AuxConnStr = AuxConnStr & ";"

                ' The key is found case-insensitively in an upper-cased copy, but the value is cut
                ' from the original string, so its case is kept. Example: "Data Source=SRV;Initial
                ' Catalog=DB1;" puts the key at 17, so the value starts at 17+16=33; the remainder
                ' "DB1;" has ";" at 4, so 3 characters "DB1" are taken. The key must be written
                ' with no spaces around "=".
                tmpCode = "INITIAL CATALOG="
                RCords = InStr(UCase(AuxConnStr), tmpCode)
                PP.Database = Mid(AuxConnStr, RCords + Len(tmpCode), InStr(Mid(AuxConnStr, RCords + Len(tmpCode)), ";") - 1)

                '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''


                tmpCode = "DATA SOURCE="
                RCords = InStr(UCase(AuxConnStr), tmpCode)
                ' The same cut applies here; in the example above it gives "SRV".
                PP.DataSource = Mid(AuxConnStr, RCords + Len(tmpCode), InStr(Mid(AuxConnStr, RCords + Len(tmpCode)), ";") - 1)

                '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

                tmpCode = "USER ID="
                RCords = InStr(UCase(AuxConnStr), tmpCode)
                ' A missing key leaves the value as it was. The value runs up to the next ";"; one
                ' is appended above when the string lacks a final one, so the last value is read.
                If RCords > 0 Then PP.UserName = Mid(AuxConnStr, RCords + Len(tmpCode), InStr(Mid(AuxConnStr, RCords + Len(tmpCode)), ";") - 1)

                '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

                tmpCode = "PASSWORD="
                RCords = InStr(UCase(AuxConnStr), tmpCode)
                If RCords > 0 Then PP.Password = Mid(AuxConnStr, RCords + Len(tmpCode), InStr(Mid(AuxConnStr, RCords + Len(tmpCode)), ";") - 1)

                '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

            Else
                'SE  A CONNECTIONSTRING NAO TIVER PREENCHIDA PROCURA DADOS DO SERVIDOR


                AuxConnStr = R.Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\WOW6432Node\SELNEFEN\MILEVEX", "ConnectionString")
                ' This is the 32-bit registry view, reached only when the native ConnectionString
                ' is empty.
                If AuxConnStr <> "" Then

                    '' ANALISA DA STRING DE CONEXÃO
                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    If Right(AuxConnStr, 1) <> ";" Then AuxConnStr = AuxConnStr & ";"
                    tmpCode = "INITIAL CATALOG="
                    RCords = InStr(UCase(AuxConnStr), tmpCode)
                    ' This parsing is the same as in the native-key branch.
                    PP.Database = Mid(AuxConnStr, RCords + Len(tmpCode), InStr(Mid(AuxConnStr, RCords + Len(tmpCode)), ";") - 1)

                    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''


                    tmpCode = "DATA SOURCE="
                    RCords = InStr(UCase(AuxConnStr), tmpCode)
                    PP.DataSource = Mid(AuxConnStr, RCords + Len(tmpCode), InStr(Mid(AuxConnStr, RCords + Len(tmpCode)), ";") - 1)

                    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

                    tmpCode = "USER ID="
                    RCords = InStr(UCase(AuxConnStr), tmpCode)
                    If RCords > 0 Then PP.UserName = Mid(AuxConnStr, RCords + Len(tmpCode), InStr(Mid(AuxConnStr, RCords + Len(tmpCode)), ";") - 1)

                    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

                    tmpCode = "PASSWORD="
                    RCords = InStr(UCase(AuxConnStr), tmpCode)
                    If RCords > 0 Then PP.Password = Mid(AuxConnStr, RCords + Len(tmpCode), InStr(Mid(AuxConnStr, RCords + Len(tmpCode)), ";") - 1)

                    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''


                End If
            End If

            ' The log folder comes from the App Paths entry for Milevex.exe, first its "Path"
            ' value and then its default (unnamed) value. "\LOG\" is appended only when one of
            ' them is found; otherwise the log path stays empty.
            PP.LogPath = R.Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\Milevex.exe", "Path")
            If PP.LogPath = "" Then
                PP.LogPath = R.Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\Milevex.exe", "")
            End If
            If PP.LogPath <> "" Then
                PP.LogPath &= "\LOG\"
            End If


            ' The log target is set only after LogPath is final, so the logger and PP agree.
            M_Log.LOGPATH = PP.LogPath
            M_Log.LOGFILENAME = "PribeTec"


            ' These identity values are the keys used later to match DYNAMIC_LOGINS (user and
            ' host) and UTILIZA (login and AD domain).
            PP.WinUserName = System.Environment.UserName
            PP.WinUserDomain = System.Environment.UserDomainName
            PP.ComputerName = System.Net.Dns.GetHostName()

            res = True
        Catch ex As Exception
            ProcessError("Fill_ProgramProperties Principal", 0, ex.Message, ex.ToString, True)
        Finally
            If R IsNot Nothing Then

                R = Nothing

            End If
        End Try
        Return res
    End Function

#End Region

#Region "Operações com a BD de email"

    ''' <summary>
    ''' tFound and myEmailDetail are module-level and reset here, so callers read them after the
    ''' call. Rows are selected by date and by sender; a row with an empty DE_ENDERECO matches any
    ''' sender. The subject is compared here, not in SQL, and each matching row appends one detail
    ''' block, so several matches accumulate.
    ''' </summary>
    Public Sub CheckEmail_BD(ByVal myDate As String, ByVal mySubject As String, ByVal SenderEmailAddress As String)

        Dim cSQL, cSQL2 As New cSQL
        Dim xSQLString, SQLStr As String

        Dim tmpRS As SqlDataReader
        tFound = False

        xSQLString = ""
        myEmailDetail = ""
        Try

            cSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            ' The date has its quotes doubled and the sender goes through PreparaSQLString and
            ' Trim before both are embedded in the SQL text.
            SQLStr = "select   EMAILS.DE_ENDERECO AS EMAILS_ENDERECO,EMAILS.ID_DET AS EMAILS_IDDET,EMAILS.ASSUNTO AS EMAILS_ASSUNTO,EMAILS.ID_UTILIZA,  " & _
                            "utiliza.LOGIN, DET.TIPO, DET.DES as DET_DES " & _
                    "from   emails WITH (NOLOCK)  " & _
                            "inner join utiliza on Emails.id_utiliza = utiliza.id_utiliza  " & _
                            "INNER JOIN DET ON EMAILS.ID_DET=DET.ID_DET " & _
                    "where  EMAILS.TDATA='" & Replace(myDate, "'", "''") & "' AND  ((EMAILS.DE_ENDERECO = '" & Trim(PreparaSQLString(SenderEmailAddress)) & "') or (EMAILS.DE_ENDERECO = ''))"


            tmpRS = cSQL.JExecuteSQL(SQLStr, True, False)
            If Not IsNothing(tmpRS) Then
                If tmpRS.HasRows Then
                    While tmpRS.Read
                        ' The comparison trims both sides, ignores case and collapses doubled
                        ' quotes in the stored subject. Example: stored "O''Brien Report " and
                        ' received "o'brien REPORT" both become "O'BRIEN REPORT" and match. tFound
                        ' is set even if the detail query below returns nothing.
                        If UCase(Trim(mySubject)) = UCase(Trim(Replace(tmpRS("EMAILS_ASSUNTO"), "''", "'"))) Then
                            tFound = True
                            If tmpRS("TIPO") = 1 Then ' TAREFA
                                ' A second cSQL object runs the detail query so the outer reader
                                ' tmpRS, still being iterated, is left untouched.
                                cSQL2.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                                ' The numeric EMAILS_IDDET is concatenated without quotes. The
                                ' join chain DET→TAREFAS→PASTAS→CLIENTES→PESSOAS yields client and
                                ' folder, and only the first row is read.
                                xSQLString = "SElect PASTAS.NUMERO AS PASTA_NUMERO, PASTAS.DES AS PASTA_DES, CLIENTES.NUMERO as CLI_NUMERO, PESSOAS.NOME AS CLI_NOME from DET WITH (NOLOCK) inner JOIN tarefas  on det.id_det = tarefas.id_det INNER JOIN pastas  on tarefas.id_pasta = pastas.id_pasta INNER JOIN clientes  on pastas.id_cliente = clientes.id_cliente  INNER JOIN PESSOAS  ON CLIENTES.ID_PESSOA=PESSOAS.ID_PESSOA  where (det.id_det =" & tmpRS("EMAILS_IDDET") & ")"
                                Dim tmpRS2 As SqlClient.SqlDataReader
                                tmpRS2 = cSQL2.JExecuteSQL(xSQLString, True, False)
                                If Not IsNothing(tmpRS2) Then
                                    If tmpRS2.HasRows Then
                                        tmpRS2.Read()

                                        ' The client name and the detail description pass through
                                        ' Cifrar(…, False) before display; numbers and folder text
                                        ' are used as stored.
                                        myEmailDetail &= vbCrLf & "************************************" & vbCrLf & "Utilizador : " & Trim(tmpRS("LOGIN").ToString) & vbCrLf & "Cliente:" & Trim(tmpRS2("CLI_NUMERO").ToString) & "-" & Trim(Cifrar(tmpRS2("CLI_NOME").ToString, False)) & vbCrLf & "Pasta:" & Trim(tmpRS2("PASTA_NUMERO").ToString) & "-" & Trim(tmpRS2("PASTA_DES").ToString) & vbCrLf & "Tarefa:" & Trim(Cifrar(tmpRS("DET_DES").ToString, False))

                                        cSQL2.JEndExecuteSQL(tmpRS2)

                                    End If
                                End If

                            Else
                                ' PROCESSO

                                cSQL2.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                                ' PROC is bracketed because it is a reserved word in T-SQL. The
                                ' chain goes from the act through its process and folder to the
                                ' client.
                                xSQLString = "SELECT [PROC].NUMERO AS PROC_NUMERO, [PROC].DES AS PROC_DES, CLIENTES.NUMERO as CLI_NUMERO, PESSOAS.NOME AS CLI_NOME from DET WITH (NOLOCK) INNER JOIN ACTOS WITH (NOLOCK)  on det.id_det = ACTOS.id_det INNER JOIN [PROC] ON ACTOS.ID_PROC=[PROC].ID_PROC INNER JOIN PASTAS ON [PROC].ID_PASTA=PASTAS.ID_PASTA INNER JOIN clientes  on pastas.id_cliente = clientes.id_cliente INNER JOIN PESSOAS  ON CLIENTES.ID_PESSOA=PESSOAS.ID_PESSOA  where (det.id_det =" & tmpRS("EMAILS_IDDET") & ")"
                                Dim tmpRS2 As SqlDataReader
                                tmpRS2 = cSQL2.JExecuteSQL(xSQLString, True, False)
                                ' In this branch an SQL error is logged and the row adds no
                                ' detail, but tFound stays True.
                                If cSQL2.ErrorDescription <> "" Then
                                    ProcessError("CheckEmail_BD Module:Principal", 0, cSQL2.ErrorDescription, xSQLString, True)
                                Else
                                    If Not IsNothing(tmpRS2) Then
                                        If tmpRS2.HasRows Then
                                            tmpRS2.Read()

                                            myEmailDetail &= vbCrLf & "***********************************" & vbCrLf & "Utilizador : " & Trim(tmpRS("LOGIN").ToString) & vbCrLf & "Cliente:" & Trim(tmpRS2("CLI_NUMERO").ToString) & "-" & Trim(Cifrar(tmpRS2("CLI_NOME").ToString, False)) & vbCrLf & "Processo:" & Trim(tmpRS2("PROC_NUMERO").ToString) & "-" & Trim(tmpRS2("PROC_DES").ToString) & vbCrLf & "Acto Processual:" & Trim(Cifrar(tmpRS("DET_DES").ToString, False))

                                            cSQL2.JEndExecuteSQL(tmpRS2)

                                        End If
                                    End If

                                End If
                            End If

                        End If
                    End While
                End If
            End If

        Catch ex As Exception
            ProcessError("CheckEmails_BD Principal", 0, ex.Message, ex.ToString, True)
        Finally
            ' Both connections are closed whatever the outcome, including after an exception.
            cSQL.SqlCloseConnection()
            cSQL2.SqlCloseConnection()


        End Try

    End Sub


    ''' <summary>
    ''' Deletes rows with the given date and exact subject whose ID_DET is 0. The subject comparison
    ''' here is done by SQL Server under the column's collation, not with the trim and case rules of
    ''' CheckEmail_BD. An empty date or subject returns before any SQL runs, so no broad delete can
    ''' be issued.
    ''' </summary>
    Public Sub RemoveEmail_BD(ByVal myDate As String, ByVal mySubject As String, ByVal SenderEmailAddress As String)

        Dim cSQL As New cSQL
        Dim SQLStr As String = ""


        ' tmpRS is the shared module-level reader, so it is reset here.
        tmpRS = Nothing
        If (myDate = "") Or (mySubject = "") Then Exit Sub

        Try
            cSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            SQLStr = " DELETE FROM EMAILS WHERE  TDATA='" & Replace(myDate, "'", "''") & "' AND (ASSUNTO='" & Replace(mySubject, "'", "''") & "')  AND ID_DET=0 "
            ' Failures surface only as exceptions here; cSQL.ErrorDescription is not checked.
            cSQL.JExecuteSQL(SQLStr, True)


        Catch ex As Exception
            ProcessError("RemoveEmail_BD Principal", 0, ex.Message, ex.ToString, True)
            cSQL.SqlCloseConnection()
            SQLStr = ""
            tmpRS = Nothing
            cSQL = Nothing
        Finally
            If cSQL IsNot Nothing Then cSQL.SqlCloseConnection()
            SQLStr = ""
            tmpRS = Nothing
            cSQL = Nothing
        End Try

    End Sub

#End Region

#Region "Utilizador Corrente"

    ''' <summary>
    ''' Returns JG_ID_UTILIZA for the Windows user and host in DYNAMIC_LOGINS where ISSERVER=0, or 0
    ''' when there is no match or an error occurs. On a match it also sets PP.UserName_JG,
    ''' GetLoginUtilizador and ID_PESSOA_IDUSERCORRENTE. It first records one DEFGERAIS setting
    ''' flag.
    ''' </summary>
    Public Function Get_IDUtilizador_from_Dynamic_Logins() As Long
        Dim cSQL As New cSQL
        Dim IdUtilizador As Long = 0
        Dim strSQL As String = ""

        tmpRS = Nothing
        Try

            cSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            strSQL = "SELECT DES FROM ESCRITOR WHERE RTRIM(NOME)='DEFGERAIS'"
            tmpRS = cSQL.JExecuteSQL(strSQL, True, False)
            If cSQL.ErrorDescription <> "" Then
                ProcessError("Get_IDUtilizador_from_Dynamic_Logins Module:Principal", 0, cSQL.ErrorDescription, strSQL, True)
            Else
                If Not IsNothing(tmpRS) Then
                    tmpRS.Read()
                    If tmpRS.HasRows Then

                        ' The flag is character 49 (1-based) of DES: a "1" there makes Val give 1
                        ' and sets the flag. Any other character gives 0 and leaves the flag
                        ' unchanged, so a True from an earlier call persists.
                        If Val(Mid(tmpRS("DES"), 49, 1)) = 1 Then
                            PP.DefGeraisServer_49 = True
                        End If

                    End If
                    cSQL.JEndExecuteSQL(tmpRS)
                End If
            End If


            ' Both values have their quotes doubled. If several rows match, only the first is
            ' used.
            strSQL = "SELECT ID_LOGIN,JG_ID_UTILIZA,JG_USERNAME FROM DYNAMIC_LOGINS (NOLOCK) WHERE USERNAME='" & Replace(PP.WinUserName, "'", "''") & "' AND HOSTNAME='" & Replace(PP.ComputerName, "'", "''") & "' AND ISSERVER=0"
            tmpRS = cSQL.JExecuteSQL(strSQL, True, False)

            If cSQL.ErrorDescription <> "" Then
                ProcessError("Get_IDUTilizador_from_Dynamic_Logins Module:Principal", 0, cSQL.ErrorDescription, strSQL, True)
            Else
                If Not IsNothing(tmpRS) Then

                    If tmpRS.HasRows Then
                        tmpRS.Read()
                        IdUtilizador = tmpRS("JG_ID_UTILIZA")
                        PP.UserName_JG = RTrim(tmpRS("JG_USERNAME"))
                        GetLoginUtilizador = PP.UserName_JG
                    End If
                    cSQL.JEndExecuteSQL(tmpRS)

                    ' The person id is looked up only for a positive user id; this query checks
                    ' ErrorNumber instead of ErrorDescription.
                    If IdUtilizador > 0 Then
                        strSQL = "SELECT ID_PESSOA FROM UTILIZA WHERE ID_UTILIZA=" & IdUtilizador
                        tmpRS = cSQL.JExecuteSQL(strSQL, True, False)

                        If cSQL.ErrorNumber = 0 Then
                            tmpRS.Read()
                            If tmpRS.HasRows Then
                                ID_PESSOA_IDUSERCORRENTE = tmpRS("ID_PESSOA")
                            End If
                        End If
                        cSQL.JEndExecuteSQL(tmpRS)

                    End If
                Else

                    ' This is reached when the reader is Nothing without an ErrorDescription, and
                    ' the error is logged only if cSQL holds an error number.
                    If cSQL.ErrorNumber <> 0 Then
                        ProcessError("Get_IDUtilizador_from_Dynamic_Logins (SQL Err)", cSQL.ErrorNumber, cSQL.ErrorDescription, "", True)
                    End If
                End If


            End If

        Catch ex As Exception
            ProcessError("GetIDUtilizador Principal", 0, ex.Message, ex.ToString, True)
        End Try
        ' Zero means no login row, an SQL error or an exception; callers cannot tell these apart.
        Return IdUtilizador
    End Function


    ''' <summary>
    ''' Like the DYNAMIC_LOGINS lookup, but it maps the Windows login and domain to a UTILIZA row
    ''' with IS_AD=1. It runs only when DEFGERAIS character 74 is "1", and that flag is never
    ''' cleared here. It returns ID_UTILIZA or 0, and on a match sets the person id, the display
    ''' name (through Cifrar) and GetLoginUtilizador.
    ''' </summary>
    Public Function Get_IDUtilizador_from_USERAD() As Long
        Dim cSQL As New cSQL
        Dim IdUtilizador As Long = 0
        Dim strSQL As String = ""

        tmpRS = Nothing

        Try


            cSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            strSQL = "SELECT DES FROM ESCRITOR WHERE RTRIM(NOME)='DEFGERAIS'"
            tmpRS = cSQL.JExecuteSQL(strSQL, True, False)
            If cSQL.ErrorDescription <> "" Then
                ProcessError("Get_IDUtilizador_from_USERAD Module:Principal", 0, cSQL.ErrorDescription, strSQL, True)
            Else
                If Not IsNothing(tmpRS) Then
                    tmpRS.Read()
                    If tmpRS.HasRows Then

                        If Val(Mid(tmpRS("DES"), 74, 1)) = 1 Then
                            PP.DefGeraisServer_74 = True
                        End If

                    End If
                    cSQL.JEndExecuteSQL(tmpRS)

                End If
            End If

            If PP.DefGeraisServer_74 Then
                ' Login and domain are matched as separate columns, so the same login in two
                ' domains gives distinct users.
                strSQL = "SELECT ID_UTILIZA,nome, utiliza.ID_PESSOA FROM UTILIZA inner join pessoas on utiliza.id_pessoa = pessoas.id_PESSOA WHERE LOGIN='" & Replace(PP.WinUserName, "'", "''") & "' AND DOMINIO_AD='" & Replace(PP.WinUserDomain, "'", "''") & "' AND IS_AD=1"
                tmpRS = cSQL.JExecuteSQL(strSQL, True, False)
                If cSQL.ErrorDescription <> "" Then
                    ProcessError("Get_IDUtilizador_from_USERAD Module:Principal", 0, cSQL.ErrorDescription, strSQL, True)
                Else
                    If Not IsNothing(tmpRS) Then
                        If tmpRS.HasRows Then
                            tmpRS.Read()
                            IdUtilizador = tmpRS("ID_UTILIZA")
                            PP.UserName_JG = RTrim(Cifrar(tmpRS("NOME"), False))

                            ID_PESSOA_IDUSERCORRENTE = tmpRS("ID_PESSOA")

                            GetLoginUtilizador = PP.UserName_JG
                        End If

                        cSQL.JEndExecuteSQL(tmpRS)
                    Else

                        If cSQL.ErrorNumber <> 0 Then
                            ProcessError("Get_IDUtilizador_from_USERAD (SQL Err)", cSQL.ErrorNumber, cSQL.ErrorDescription, "", True)
                        End If
                    End If

                End If
            End If
        Catch ex As Exception
            ProcessError("GetIDUtilizador Principal", 0, ex.Message, ex.ToString, True)
        End Try
        Return IdUtilizador

    End Function

    ''' <summary>
    ''' The user id 999999 returns True without querying. Otherwise the privilege is granted when at
    ''' least one group of the user holds it, through R_GRU_PR joined to GR_UTIL. If an exception
    ''' occurs, the function ends without reaching Return and gives the default False.
    ''' </summary>
    Public Function TemPrivilegio(ByVal IdUtilizador As Long, ByVal idprivilegio As Long) As Boolean
        '13=IMPORTAÇÃO DE EMAILS
        Dim cSQL As New cSQL
        Dim strSQL As String
        Dim res As Boolean

        If IdUtilizador = 999999 Then Return True

        Try

            cSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

            res = False
            ' Str puts a leading space before non-negative numbers (Str(13) = " 13"), and Trim
            ' removes it before embedding.
            strSQL = "SELECT *  FROM R_GRU_PR  INNER JOIN GR_UTIL ON R_GRU_PR.ID_GRUPO=GR_UTIL.ID_GRUPO  WHERE  (R_GRU_PR.ID_PRIV = " & Trim(Str(idprivilegio)) & ") AND (GR_UTIL.ID_UTILIZA=" & Trim(Str(IdUtilizador)) & ")"

            tmpRS = cSQL.JExecuteSQL(strSQL, True, False)
            ' Each ProcessError call in this function writes a trace line (the SQL, HasRows and
            ' the result), not only errors.
            ProcessError("TemPrivilegio", 0, strSQL, "", True)
            If cSQL.ErrorDescription <> "" Then
                ProcessError("TemPrivilegio Module:Principal", 0, cSQL.ErrorDescription, strSQL, True)
            Else
                If Not IsNothing(tmpRS) Then
                    ' Read runs before HasRows is tested. HasRows reports whether the result has
                    ' any row, independent of the Read call.
                    tmpRS.Read()
                    ProcessError("TemPrivilegio", 0, "HasRows=" & tmpRS.HasRows, "", True)
                    If tmpRS.HasRows Then
                        ProcessError("TemPrivilegio", 0, "HasRows=True", "", True)
                        res = True
                    End If
                End If
            End If

            ProcessError("TemPrivilegio", 0, "Priv13=" & res, "", True)

            Return res

        Catch ex As Exception
            ProcessError("TemPrivilegio Principal", 0, ex.Message, ex.ToString, True)
            cSQL.JEndExecuteSQL(tmpRS)
            strSQL = ""
            tmpRS = Nothing
            cSQL = Nothing
        Finally
            ' This Finally block also runs after the Return above, so the reader is ended and the
            ' locals cleared on every path.
            If cSQL IsNot Nothing Then cSQL.JEndExecuteSQL(tmpRS)
            strSQL = ""
            tmpRS = Nothing
            cSQL = Nothing
        End Try

    End Function

#End Region


#End Region

End Module
