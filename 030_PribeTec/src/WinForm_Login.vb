Imports System.DirectoryServices
Imports MileVex.ValdeRia
Imports MileVex.ValdeRiaLog

''' <summary>
''' Login form that checks a user's credentials and, on success, fills the shared globals with the
''' current user's ids, login name and rule flags. On load, the domain combo is enabled and filled
''' only when PP.DefGeraisServer_49 is set. Go_Login runs from the OK button or from Enter in the
''' password box. It validates the user against the directory when the combo has text, or else
''' against the stored password in UTILIZA, and then requires privilege 13 and runs the rule checks.
''' The form disposes itself after every attempt, so callers read Login_OK and the globals
''' afterwards.
''' </summary>
Public Class WinForm_Login

    Private Sub WinForm_Login_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        myVersion = " v" & System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Major & "." & System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Minor & "." & System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Build

        cmbDominios.Enabled = False
        ' The domain list and the Windows user name prefill appear only when this setting is on;
        ' otherwise the combo stays disabled.
        If PP.DefGeraisServer_49 = True Then
            cmbDominios.Enabled = True
            ListDomains(cmbDominios)
            txtNome.Text = PP.WinUserName
        End If

        ' GetLoginUtilizador still holds whatever an earlier login stored, so the title shows that
        ' value before the user has signed in here.
        Me.Text = "MileVex Emails" & myVersion _
               & "- Login [" & Trim(GetLoginUtilizador) & "]"
        Me.Refresh()

    End Sub

    ''' <summary>
    ''' Runs one login attempt and leaves its outcome in Login_OK, ID_UTILIZADOR_CORRENTE,
    ''' ID_PESSOA_IDUSERCORRENTE, GetLoginUtilizador and the two rule flags; messages go to the user
    ''' and errors go to M_Log.
    ''' </summary>
    Private Sub Go_Login()
        Dim Sql As String
        Dim RGenerico As SqlClient.SqlDataReader
        Dim JLogin As String = ""
        Dim JPwd As String = ""
        ClsSQL = New cSQL()
        ' The globals are cleared first so that no id from an earlier attempt survives a failed
        ' one.
        ID_UTILIZADOR_CORRENTE = 0
        ID_PESSOA_IDUSERCORRENTE = 0
        Login_OK = False
        JLogin = txtNome.Text
        JPwd = txtPwd.Text

        Try


            'Verifica se está selecionado um dominio
            If PP.DefGeraisServer_49 = True Then
                If cmbDominios.Text <> "" Then
                    ' On the directory path the database password is never compared; a successful
                    ' ValidateLogin for the chosen domain is enough, and UTILIZA only maps the
                    ' login to ids.
                    If ValidateLogin(cmbDominios.Text, JLogin, JPwd) = True Then

                        ClsSQL.SetSQLServer(PP.DataSource,
                                                      PP.Database,
                                                      PP.UserName,
                                                      PP.Password,
                                                      PP.IntegratedSecurity)
                        'SEE IF USER EXIST
                        Sql = "SELECT ID_UTILIZA, ID_PESSOA FROM UTILIZA WHERE UPPER(LOGIN) = '" & Replace(UCase(Trim(JLogin)), "'", "''") & "' and (inactivo is null or inactivo = 0) "

                        ' The lookup matches on the login trimmed and uppercased, with single
                        ' quotes doubled, so "o'brien " becomes 'O''BRIEN'. Rows marked inactivo =
                        ' 1 are excluded.
                        RGenerico = ClsSQL.JExecuteSQL(Sql, True, False)
                        If ClsSQL.ErrorDescription <> "" Then
                            M_Log.ProcessError("Go_Login WinForm_Login", 0, ClsSQL.ErrorDescription, Sql, True, "")
                        Else
                            If Not IsNothing(RGenerico) Then
                                If RGenerico.HasRows Then
                                    RGenerico.Read()
                                    ID_UTILIZADOR_CORRENTE = RGenerico("ID_UTILIZA")
                                    ID_PESSOA_IDUSERCORRENTE = RGenerico("ID_PESSOA")
                                    ClsSQL.SqlCloseConnection()
                                End If
                            End If
                        End If
                        ' Login_OK becomes True only after the privilege check passes, so a known
                        ' user without privilege 13 is still refused.
                        Login_OK = False
                        If ID_UTILIZADOR_CORRENTE > 0 Then
                            If TemPrivilegio(ID_UTILIZADOR_CORRENTE, 13) Then
                                Login_OK = True
                                GetLoginUtilizador = UCase(Trim(JLogin))
                                Me.Text = "Selnefen Milevex Emails" _
                                        & "- Login [" & GetLoginUtilizador & "]"
                                Me.Refresh()
                                ' CheckRules creates its own cSQL in ClsSQL and sets it to Nothing
                                ' when done, so ClsSQL must not be used again after this call in
                                ' this method.
                                Call CheckRules()

                                ' Both flags are reset before the checks so that a False result
                                ' leaves them False rather than carrying over an earlier user's
                                ' value.
                                myCheckRulesOnEntrance = False
                                myCheckRulesOnExit = False
                                If ID_UTILIZADOR_CORRENTE > 0 Then
                                    If CheckRulesOnEntrance(ID_UTILIZADOR_CORRENTE) = True Then
                                        myCheckRulesOnEntrance = True
                                    End If
                                    If CheckRulesOnExit(ID_UTILIZADOR_CORRENTE) = True Then
                                        myCheckRulesOnExit = True
                                    End If
                                End If
                                ' The title is written again after the rule checks, which may take
                                ' time and refresh other controls.
                                Me.Text = "Selnefen Milevex Emails" & "- Login [" & GetLoginUtilizador & "]"
                                Me.Refresh()
                            Else
                                MsgBox("Utilizador Milevex sem acesso a emails!", MsgBoxStyle.Exclamation, "Atenção")
                            End If
                        Else
                            MsgBox("Utilizador não identificado", MsgBoxStyle.Critical, "Login - MileVexEmails")

                        End If
                    End If
                    ' This generic message also appears after the specific ones above, so a user
                    ' without privilege sees two boxes, and a failed ValidateLogin shows only this
                    ' one.
                    If Login_OK = False Then
                        MsgBox("Login não efectuado!", MsgBoxStyle.Critical, "Login - MileVexEmails")
                    End If

                End If
            End If

            ' The database-password path runs only when the combo text is exactly empty, so the
            ' two paths never both run in one attempt.
            If cmbDominios.Text = "" And Login_OK = False Then
                ClsSQL.SetSQLServer(PP.DataSource,
                        PP.Database,
                        PP.UserName,
                        PP.Password,
                        PP.IntegratedSecurity)
                'SEE IF USER EXIST
                Sql = "SELECT ID_UTILIZA,PASSWORD, ID_PESSOA FROM UTILIZA WHERE UPPER(LOGIN) = '" & Replace(UCase(Trim(JLogin)), "'", "''") & "' and (inactivo is null or inactivo = 0) "

                ' This query also selects PASSWORD, which is compared below.
                RGenerico = ClsSQL.JExecuteSQL(Sql, True, False)
                If ClsSQL.ErrorDescription <> "" Then
                    M_Log.ProcessError("Go_Login WinForm_Login", 0, ClsSQL.ErrorDescription, mySQL, True, "")
                Else
                    If Not IsNothing(RGenerico) Then
                        If RGenerico.HasRows Then
                            RGenerico.Read()
                            ID_UTILIZADOR_CORRENTE = RGenerico("ID_UTILIZA")
                            ID_PESSOA_IDUSERCORRENTE = RGenerico("ID_PESSOA")

                            ' Writes the resolved id to the log through ProcessError as a trace,
                            ' even though this is not an error.
                            M_Log.ProcessError("WinForm_Login:cmdOK_Click", 0, "ID_UTILIZADOR_CORRENTE=" & ID_UTILIZADOR_CORRENTE, "", True, "")

                            If ID_UTILIZADOR_CORRENTE > 0 Then

                                ' The comparison ignores case and outer spaces in the typed
                                ' password: "abc " matches a stored value that comes back from
                                ' Cifrar(..., False) as "ABC".
                                If UCase(Trim(JPwd)) = UCase(Cifrar(RGenerico("PASSWORD"), False)) Then
                                    ' SE PASSWORD CORRECTA
                                    Login_OK = False
                                    If TemPrivilegio(ID_UTILIZADOR_CORRENTE, 13) Then
                                        Login_OK = True
                                        GetLoginUtilizador = UCase(Trim(JLogin))
                                        Me.Text = "Selnefen Milevex Emails" _
                                                & "- Login [" & GetLoginUtilizador & "]"
                                        Me.Refresh()
                                        ' The lookup connection is closed here because CheckRules
                                        ' opens and replaces its own.
                                        ClsSQL.SqlCloseConnection()
                                        Call CheckRules()

                                        myCheckRulesOnEntrance = False
                                        myCheckRulesOnExit = False
                                        If ID_UTILIZADOR_CORRENTE > 0 Then
                                            If CheckRulesOnEntrance(ID_UTILIZADOR_CORRENTE) = True Then
                                                myCheckRulesOnEntrance = True
                                            End If
                                            If CheckRulesOnExit(ID_UTILIZADOR_CORRENTE) = True Then
                                                myCheckRulesOnExit = True
                                            End If
                                        End If
                                        Me.Text = "Selnefen Milevex Emails" & "- Login [" & GetLoginUtilizador & "]"
                                        Me.Refresh()

                                    Else
                                        MsgBox("Utilizador Milevex sem acesso a emails!", MsgBoxStyle.Exclamation, "Atenção")
                                    End If
                                Else
                                    'SE PASSWORD ERRADA
                                    MsgBox("Password incorrecta!", MsgBoxStyle.Critical, "Login - MileVexEmails")
                                End If
                            Else
                                'SE UTILIZADOR CORRENTE ESTIVER INACTIVO
                                MsgBox("Utilizador não identificado", MsgBoxStyle.Critical, "Login - MileVexEmails")
                            End If
                        Else
                            'SE O ÚLTIMO LOGIN USADO NAO EXISTIR
                            MsgBox("Login não existente!", MsgBoxStyle.Critical, "Login - MileVexEmails")
                        End If
                    Else
                        'SE O ÚLTIMO LOGIN USADO NAO EXISTIR
                        MsgBox("Login não existente!", MsgBoxStyle.Critical, "Login - MileVexEmails")
                    End If
                End If

            End If

        Catch ex As Exception
            ' An exception is only logged, with no message box, and the failed-login reset after
            ' the Try still applies.
            M_Log.ProcessError("WinForm_Login: cmdOK_Click", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        End Try
        ' A refused login leaves no one logged in.
        If Not Login_OK Then ID_UTILIZADOR_CORRENTE = 0 : ID_PESSOA_IDUSERCORRENTE = 0
        ' ClsSQL is a shared field, so clearing it here leaves no connection object for later
        ' callers to reuse.
        ClsSQL = Nothing
    End Sub


    Private Sub cmdOk_Click(sender As System.Object, e As System.EventArgs) Handles cmdOk.Click
        ' The form is disposed whatever the outcome; the caller tells success from failure through
        ' Login_OK.
        Go_Login()
        Me.Dispose()
    End Sub


    ''' <summary>
    ''' Reads the user's DEF_MILEVEXEMAILS row with NR_REGRAJEMAILS=2, and only when
    ''' VALOR_REGRAJEMAILS is 1 passes each of the user's rule ids to NewTrata_ReceberEmail_Folder.
    ''' A missing row or a NULL value means no rules are processed.
    ''' </summary>
    Private Sub CheckRules()

        Dim Resultado As Boolean = False
        Dim RUtiliza As SqlClient.SqlDataReader = Nothing
        Dim SQLStr As String = ""
        Dim ID_REGRAOUTLOOK As Long
        Dim i As Integer
        Try
            ClsSQL = New cSQL()
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            SQLStr = "select VALOR_REGRAJEMAILS from DEF_MILEVEXEMAILS where NR_REGRAJEMAILS=2 AND (ID_UTILIZADOR=" & ID_UTILIZADOR_CORRENTE & ")"
            RUtiliza = ClsSQL.JExecuteSQL(SQLStr, True, False)
            If ClsSQL.ErrorDescription <> "" Then
                M_Log.ProcessError("Winform_Login CheckRules", 0, ClsSQL.ErrorDescription, SQLStr, True, Trim(GetLoginUtilizador))
            Else
                If Not IsNothing(RUtiliza) Then
                    If RUtiliza.HasRows Then
                        RUtiliza.Read()
                        If Not IsDBNull(RUtiliza("VALOR_REGRAJEMAILS")) Then
                            ' Any value other than 1, such as 0 or 2, leaves Resultado False.
                            If RUtiliza("VALOR_REGRAJEMAILS") = 1 Then
                                Resultado = True
                            Else
                                Resultado = False
                            End If
                        End If
                    Else
                        Resultado = False
                    End If
                End If
            End If
            ' The first connection is closed before ClsSQL is replaced by a second cSQL for the
            ' rule list.
            ClsSQL.SqlCloseConnection()
            RUtiliza = Nothing
            If Resultado = True Then
                ClsSQL = New cSQL()
                ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                mySQL = "SELECT ID_REGRAOUTLOOK FROM REGRAS_MILEVEXEMAILS" _
                        & " WHERE (ID_UTILIZADOR=" & ID_UTILIZADOR_CORRENTE & ")"
                RUtiliza = ClsSQL.JExecuteSQL(mySQL, False, False)
                If ClsSQL.ErrorDescription <> "" Then
                    M_Log.ProcessError("Winform_Login CheckRules", 0, ClsSQL.ErrorDescription, mySQL, True, Trim(GetLoginUtilizador))
                    GoTo Fim
                Else
                    If Not IsNothing(RUtiliza) Then
                        Do While RUtiliza.Read
                            ID_REGRAOUTLOOK = RUtiliza("ID_REGRAOUTLOOK")
                            i = 0
                            Dim myOutlook As Object = Nothing
                            ' Each rule starts with i = 0 and a fresh Nothing object, so no state
                            ' from the previous rule is passed in.
                            NewTrata_ReceberEmail_Folder(ID_REGRAOUTLOOK, i, myOutlook, False, "", "", "")
                            ' The label is refreshed on every rule because the loop runs on the UI
                            ' thread and the form would not repaint on its own.
                            lblLogin.Text = "A verificar regras do utilizador (...)"
                            lblLogin.Refresh()
                        Loop
                    End If
                End If

            End If
' An SQL error jumps here so that the Finally block still closes and clears the shared ClsSQL and
' mySQL.
Fim:
        Catch ex As Exception
            M_Log.ProcessError("Winform_Login CheckRules", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        Finally
            ClsSQL.SqlCloseConnection()
            ClsSQL = Nothing
            mySQL = ""
            RUtiliza = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Finds the first rule of the current user whose folder name looks like the sent-items folder
    ''' and stores its id in myIdRegraSentItems. It calls SetSQLServer on the existing ClsSQL
    ''' without creating one, so a cSQL instance must already be in that field.
    ''' </summary>
    Private Sub VerificaRegraSentItems()

        Dim GenericSQL As SqlClient.SqlDataReader
        Dim mFolderName As String
        Try
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            mySQL = "SELECT ID_REGRAOUTLOOK,FOLDER_NAME FROM REGRAS_MILEVEXEMAILS" _
                    & " WHERE (ID_UTILIZADOR=" & ID_UTILIZADOR_CORRENTE & ")"
            GenericSQL = ClsSQL.JExecuteSQL(mySQL, True, False)
            If ClsSQL.ErrorDescription <> "" Then
                M_Log.ProcessError("VerificaRegraSentItems WinForm_Login", 0, ClsSQL.ErrorDescription, mySQL, True, Trim(GetLoginUtilizador))
                GoTo Fim
            Else
                If Not IsNothing(GenericSQL) Then
                    Do While GenericSQL.Read
                        mFolderName = ""
                        mFolderName = Trim(GenericSQL("FOLDER_NAME"))
                        ' The match is a case-insensitive substring test, so "Inbox\sent items"
                        ' matches; the loop stops at the first match, and if nothing matches
                        ' myIdRegraSentItems is left unchanged.
                        If InStr(mFolderName, "Itens Enviados", vbTextCompare) > 0 Or InStr(mFolderName, "Sent Items", vbTextCompare) > 0 Then
                            myIdRegraSentItems = 0
                            myIdRegraSentItems = GenericSQL("ID_REGRAOUTLOOK")
                            Exit Do
                        End If
                    Loop
                    ClsSQL.JEndExecuteSQL(GenericSQL)
                End If
            End If
Fim:

        Catch ex As Exception
            M_Log.ProcessError("Winform_Login VerificaRegraSentItems", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        Finally
            ClsSQL.SqlCloseConnection()
            ClsSQL = Nothing
            mySQL = ""
            GenericSQL = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Cancel clears the fields and disposes the form without touching Login_OK or the user
    ''' globals.
    ''' </summary>
    Private Sub cmdCancelar_Click(sender As System.Object, e As System.EventArgs) Handles cmdCancelar.Click
        txtNome.Text = ""
        txtPwd.Text = ""
        Me.Dispose()

    End Sub

    Function IsAuthenticated(ByVal domain As String, ByVal username As String, ByVal pwd As String) As Boolean

        Dim LDAP As String = ""
        Dim domainAndUsername As String = domain & "\" & username

        Dim entry As New System.DirectoryServices.DirectoryEntry(LDAP, domainAndUsername, pwd)

        Try

            ' Reading NativeObject forces the bind, so wrong credentials raise here and not at the
            ' search.
            Dim obj As Object = entry.NativeObject

            Dim search As System.DirectoryServices.DirectorySearcher = New System.DirectoryServices.DirectorySearcher(entry)
            ' The user name goes into the filter exactly as typed, with no trimming or escaping.
            search.Filter = "(SAMAccountName=" & username & ")"
            search.PropertiesToLoad.Add("cn")
            Dim result As System.DirectoryServices.SearchResult = search.FindOne()

            If (result Is Nothing) Then
                Return False
            End If

            LDAP = result.Path
            Dim _filterAttribute As String = CType(result.Properties("cn")(0), String)

        Catch ex As Exception
            Throw New System.Exception("Error authenticating user. " & ex.Message)
        End Try

        Return True

    End Function


    ''' <summary>
    ''' Returns True when a bind with UserName and pwd succeeds and a one-level search under the
    ''' bound root finds any object. Every error is logged and turns into False, so the caller
    ''' cannot tell bad credentials from an unreachable server.
    ''' </summary>
    Function ValidateLogin(Domain As String, UserName As String, pwd As String) As Boolean
        Dim Rval As Boolean = False

        Try
            ' The directory server is the registry value ADServer ("host:port"), else the domain itself.
            Using myDirectoryEntry As New DirectoryEntry("LDAP://" & If(Microsoft.Win32.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\SELNEFEN\MILEVEX", "ADServer", Nothing), Domain), UserName, pwd)
                ' With no filter set, the search matches any child object, so success here proves
                ' only that the bind worked and the root has at least one child.
                Using mydirectorysearcher As DirectorySearcher = New DirectorySearcher(myDirectoryEntry) With {
                    .SearchScope = SearchScope.OneLevel
                }
                    If mydirectorysearcher.FindOne() IsNot Nothing Then Rval = True
                End Using
            End Using
        Catch ex As DirectoryServicesCOMException
            ' Directory COM errors, such as a bind refused for bad credentials, are logged with
            ' their own error code.
            M_Log.ProcessError("ValidateLogin", ex.ErrorCode, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        Catch ex As Exception
            M_Log.ProcessError("ValidateLogin", Err.Number, Err.Description, ex.ToString, True, Trim(GetLoginUtilizador))
        End Try

        Return Rval

    End Function

    ''' <summary>
    ''' Appends a " " placeholder and then each distinct non-blank DOMINIO_AD to CMB, returning the
    ''' number of items counted, or -1 on an exception. With two domains it returns 3. Items are
    ''' appended without clearing, so a second call duplicates them.
    ''' </summary>
    Public Function ListDomains(ByRef CMB As ComboBox) As Integer
        Dim Sql As String
        Dim RGenerico As SqlClient.SqlDataReader

        ListDomains = 0
        Try

            ListDomains += 1
            ' The placeholder is a single space, not an empty string, so choosing it still sends
            ' the login down the directory path in Go_Login.
            CMB.Items.Add(" ")
            ClsSQL = New cSQL()
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

            ' RTRIM(...)<>'' drops empty and space-only domains, and NULLs as well, since that
            ' comparison is not true for NULL.
            Sql = "SELECT DISTINCT DOMINIO_AD FROM UTILIZA WHERE RTRIM(DOMINIO_AD)<>''"

            RGenerico = ClsSQL.JExecuteSQL(Sql, True, False)
            If ClsSQL.ErrorDescription <> "" Then
                M_Log.ProcessError("ListDomains WinForm_Login", 0, ClsSQL.ErrorDescription, Sql, True, Trim(GetLoginUtilizador))
            Else
                If Not IsNothing(RGenerico) Then
                    Do While RGenerico.Read
                        ' The counter rises for every row read, including any row the null guard
                        ' below skips.
                        ListDomains += 1
                        If Not IsDBNull(RGenerico("DOMINIO_AD")) Then
                            CMB.Items.Add(Trim(RGenerico("DOMINIO_AD")))
                        End If
                    Loop
                    ClsSQL.JEndExecuteSQL(RGenerico)
                End If
            End If
        Catch ex As Exception
            ListDomains = -1
            M_Log.ProcessError("ListDomains", Err.Number, Err.Description, ex.ToString, True, Trim(GetLoginUtilizador))
        End Try
    End Function


    Private Sub txtPwd_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles txtPwd.KeyDown
        ' Pressing Enter in the password box does the same as the OK button, including disposing
        ' the form.
        If e.KeyValue = Windows.Forms.Keys.Return Then
            Go_Login()
            Me.Dispose()
        End If
    End Sub
End Class
