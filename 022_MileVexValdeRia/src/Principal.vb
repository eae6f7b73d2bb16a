' Holds shared state for the program and a set of SQL Server lookups that fill Windows Forms combo
' boxes. ConnectDB tests the connection and resolves ID_UTILIZADOR_CORRENTE, which IsUtiliza_Adv
' and Fill_cmbExecutante later read. Most query methods build a fresh cSQL from the settings in
' PP, store it in the module field ClsSQL, run one query, and close and clear it in Finally;
' Fill_cmbClientes uses its own local instance instead. The client lists first read a flag from
' DefGerais_Server_106 and then choose or extend their SQL from it, with Fill_cmbClientes
' assembling its SQL from GetClientesQuery and AddConditions. Name columns pass through Cifrar
' before display, and each combo item is a ValueDescriptionPair of row id and text.
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports Util.o.GenericLib
Imports MileVex.JPM
Imports MileVex.ValdeRiaLog
Partial Public Module Principal

    ''' <summary>
    ''' Custom numeric format with at least one integer digit and exactly two decimals, so 1234.5
    ''' formats as 1234.50 and 0.126 rounds to 0.13.
    ''' </summary>
    Public Const F_SQL As String = "###########0.00"
    Public Const PR_SENDER_ADDRTYPE As Integer = &HC1E001E
    Public Const PR_EMAIL As Integer = &H39FE001E
    Public Const PR_SMTP_ADDRESS As UInteger = &H39FE001E
    Public Const ApplicationName As String = "MileVex Emails"

    ''' <summary>
    ''' The body is empty because calls go to the native export named by EntryPoint. ExactSpelling
    ''' stops the runtime from also trying A/W-suffixed names, SetLastError lets
    ''' Marshal.GetLastWin32Error read the native error afterwards, and the first string is
    ''' marshalled by reference so the native side can write back into it.
    ''' </summary>
    <DllImport("JLIB2000", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True, EntryPoint:="JHTML2TXT")> _
    Public Function JHTML2TXT(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef theHTMLin As String, <MarshalAs(UnmanagedType.AnsiBStr)> ByRef theTXTOut As String, ByRef retLen As Long) As Long
    End Function
    Public currProgresso As Double
    ''' <summary>
    ''' Set by ConnectDB and read by IsUtiliza_Adv and Fill_cmbExecutante. It stays 0 until
    ''' ConnectDB resolves a user, so any of those queries that run earlier are built with 0.
    ''' </summary>
    Public ID_UTILIZADOR_CORRENTE As Long
    Public ID_PESSOA_IDUSERCORRENTE As Long
    Public myCurrentAdress As String

    Public Det_NewActo As Long
    Public Det_NewTarefa As Long
    Public myIDCLIENTE As Long
    Public myIDPASTA As Long
    Public myIDPROC As Long
    Public Vem_ClassificarEmail As Boolean
    Public Vem_Task As Boolean
    Public Login_OK As Boolean
    Public GetLoginUtilizador As String
    Public m_dbCommand As SqlCommand
    Public m_dbConnection As SqlConnection
    Public AuxConnStr As String
    Public myIdRegraSentItems As Long
    Public myVersion As String
    Public ENTRY_IDSTORE As String
    Public EntryID As String
    Public Entry_FolderName As String
    Public myIdEmailRule As Long
    Public myTagAssuntoRule As String
    Public myTagEmailDe As String
    Public myTagEmailDeDomain As String
    Public myTagEmailDeUser As String
    Public myTagIdPasta As Long
    Public myTagIdProc As Long
    Public myTagNProc As String
    Public myTagProcTrib As String
    Public myTagProcNContrato As String
    Public myTagNPasta As String
    Public myTagPasNInterno As String
    Public myTagPasNContrato As String
    Public myTagCriaDiligencia As Byte
    Public myTagAssociaDiligencia As Byte
    Public myTagQualDiligencia As String
    Public myTagItemSentDuration As Byte
    Public myTagItemType As Integer
    Public myTagItemSent As Integer
    Public myTagClassifica As Integer
    Public myTagItemSent_DataTimei As String
    Public myTagItemSent_DataTimef As String
    Public ShowWinForm_Duration As Boolean
    Public CounterEClassificados As Long
    Public myGetEmail2Classificar As Boolean
    Public TemLogin As Boolean
    Public myItemConversationTopic As String
    Public myEmailData As Boolean
    Public myTagFolderName2Edit As String
    Public myTagAssuntoRule2Edit As String
    Public myTagEmailDe2Edit As String
    Public myTagEmailDeDomain2Edit As String
    Public myTagEmailDeUser2Edit As String
    Public myTagIdPasta2Edit As Long
    Public myTagIdProc2Edit As Long
    Public myTagNProc2Edit As String
    Public myTagProcTrib2Edit As String
    Public myTagProcNContrato2Edit As String
    Public myTagNPasta2Edit As String
    Public myTagPasNInterno2Edit As String
    Public myTagPasNContrato2Edit As String
    Public myTagCriaDiligencia2Edit As Byte
    Public myTagAssociaDiligencia2Edit As Byte
    Public myTagQualDiligencia2Edit As String
    Public myTagItemSentDuration2Edit As Byte
    Public myTagItemType2Edit As Integer
    Public myTagItemSent2Edit As Integer
    Public myTagClassifica2Edit As Integer
    Public myTagNomeRegra2Edit As String
    Public myTagIdCliente2Edit As Long
    Public myTagPIRPNCont As String
    Public myTagPIRPasNCont As String
    Public myTagPIRPasNInt As String
    Public myDestFolder As String
    Public myAuxIdRegraForEdit As Long
    Public myDataEmailSimple As String
    Public myCheckRulesOnEntrance As Boolean
    Public myCheckRulesOnExit As Boolean
    Public myArrayIdRegra() As Long
    Public myArrayEmailsClassificados() As String
    Public iCounterCLassificados As Long
    Public eEmailClassificado As Boolean
    Public myContacts2Task As String
    Public CriaTask As Boolean
    Public GET_PROP_FROM_FILE As Boolean
    ''' <summary>
    ''' Row buffer used only by Fill_cmbClientes. Rows are stored from index 1, index 0 stays empty,
    ''' and countCli holds the last filled index.
    ''' </summary>
    Private myArray() As myFillCombo
    Private countCli As Long
    Public myApp As Object
    Public myFolder As Object
    Public myItem As Object
    ''' <summary>
    ''' Shared by every query method that assigns it. Each one replaces it with a new instance and
    ''' sets it back to Nothing when done, so one such method called while another is still using it
    ''' would replace the other's instance.
    ''' </summary>
    Public ClsSQL As cSQL
    '*Vars to Hold Feriados
    Public myTmpFeriados() As myFeriados
    Public myFolders() As myFoldersOutlook
    'SELECIONAR 1 item na lista
    Public Cli_ItemSelected As Integer
    Public Pas_ItemSelected As Integer
    Public Tar_ItemSelected As Integer
    Public Proc_ItemSelected As Integer
    Public Act_ItemSelected As Integer
    Public IDAdV_ItemSelected As Integer
    ''' <summary>
    ''' Overwritten by each query method, so after a failure it still holds the SQL text that
    ''' ProcessError receives.
    ''' </summary>
    Public mySQL As String
    Public myStr As String
    Public dbCommand As SqlCommand
    '*Contactos
    Public arraymensagem() As tLista
    '*Outlook Entry Params
    Public myArrayEmail() As TContactos
    Public Count_To As Integer
    Public Count_CC As Integer
    Public Count_BCC As Integer
    Public myArrayTo() As String
    Public myArrayCc() As String
    Public myArrayBcc() As String
    Public myFrom As String
    Public mySubject As String
    Public myDataEmail As String
    Public myFromName As String
    Public myTo As String
    Public myCC As String
    Public myBCC As String
    Public myBody As String
    Public myAttach_FileName As String
    Public Caminho As String
    Public idoc As Long
    Public idVisual As Integer
    Public ext As String
    '* vars to temporary store rule
    Public myTmpRule() As String
    Public CountTmpRule As Long
    '* vars to temporary store contacts
    Public myContactosCounter As Long
    Public myTmpContactos() As myContactos
    '* vars to temporary store Attachments info
    Public myTmpAttachments() As myAttachments
    'Propriedades gerais do programa
    Public PP As ProgramProperties
    Public tFound As Boolean
    Public myHostName As String
    Public myIPAddress As String
    Public OrdenaItem As Integer
    Public myEmailDetail As String
    Public myRelatorio() As String
    Public Counter As Integer
    Public myEmail2Classify() As t_ArrayEmail

#Region "LIGARMYSQL refazer -- n pode ser assim"
    ''' <summary>
    ''' Connects the program to the database session: it stores the caller's object, checks
    ''' connectivity and resolves the current user id, logging the outcome either way.
    ''' </summary>
    Public Sub ConnectDB(ByRef theOutlookObj As Object)
        ' Local instance only; ClsSQL is not assigned here, so later query methods still create
        ' their own.
        Dim myClassSQL As New cSQL
        Try
            myHostName = ""
            myIPAddress = ""
            mySQL = ""
            ' Stored before the connection test, so myApp is set even when the test fails and the
            ' method exits early.
            myApp = theOutlookObj

            ' On a failed test the error is logged with code -1 and the method returns, leaving
            ' ID_UTILIZADOR_CORRENTE at whatever value it had before.
            If Go_ConnectionTest() Then
                myClassSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            Else
                ProcessError("ConnectDB", -1, "Connection not established", "", True, "")
                Exit Sub
            End If

            'Retorn o ID_UTILIZA(tabela UTILIZA) a partir do User da Rede corrente
            ID_UTILIZADOR_CORRENTE = Get_IDUtilizador_from_Dynamic_Logins()
            ' A result of 0 means the first lookup found no user, so a second lookup is tried. If
            ' that also gives 0, the id stays 0.
            If ID_UTILIZADOR_CORRENTE = 0 Then
                ID_UTILIZADOR_CORRENTE = Get_IDUtilizador_from_USERAD()
            End If
            ' A successful connect is also written through ProcessError with code 0, recording the
            ' resolved id.
            ProcessError("ConnectDB", 0, "ID_UTILIZADOR_CORRENTE=" & ID_UTILIZADOR_CORRENTE, "", True, "")
        Catch ex As Exception
            ' Err.Number and Err.Description are filled from the caught exception by the VB
            ' runtime.
            ProcessError("ConnectDB", Err.Number, Err.Description, ex.ToString, True, "")
        End Try
    End Sub
    Public Sub DisconnectDB()
        ' Only drops the module reference. The query methods that use ClsSQL already close it and
        ' set it to Nothing in their Finally blocks.
        ClsSQL = Nothing
    End Sub

#End Region


    ''' <summary>
    ''' Returns True only when the character at 1-based position 106 of the trimmed DES value gives
    ''' Val = 1. For example, a '1' at position 106 returns True, while a 90-character DES makes Mid
    ''' return an empty string, Val gives 0, and the result is False.
    ''' </summary>
    Public Function DefGerais_Server_106() As Boolean
        Const ProcName As String = "DefGerais_Server_106"
        Dim MyReader As SqlDataReader = Nothing
        DefGerais_Server_106 = False
        Try
            ClsSQL = New cSQL
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            mySQL = "SELECT DES FROM ESCRITOR (NOLOCK) WHERE NOME='DEFGERAIS'"
            MyReader = ClsSQL.JExecuteSQL(mySQL, True, False)
            ' Exit Function still runs the Finally block, so the connection is closed on this path
            ' as well.
            If ClsSQL.ErrorDescription <> "" Then
                ProcessError(ProcName & " " & "Module:Principal", 0, ClsSQL.ErrorDescription, mySQL, True, Trim(GetLoginUtilizador))
                Exit Function
            End If
            ' Only the first returned row is read; any further rows are ignored.
            If Not IsNothing(MyReader) AndAlso MyReader.HasRows() Then
                MyReader.Read()
                If Val(Mid(Trim(MyReader("DES")), 106, 1)) = 1 Then
                    DefGerais_Server_106 = True
                End If
            End If
        Catch exSql As Exception
            ProcessError(ProcName, 0, exSql.Message, exSql.ToString, True, Trim(GetLoginUtilizador))
        Finally
            ' Leaves ClsSQL as Nothing. Callers such as CarregaClientes therefore call this before
            ' creating their own cSQL, not while holding one.
            ClsSQL.SqlCloseConnection()
            ClsSQL = Nothing
        End Try
    End Function


    ''' <summary>
    ''' Returns the ID_ADV linked through ID_PESSOA to the current user, or 0 when there is no such
    ''' row or the query fails.
    ''' </summary>
    Public Function IsUtiliza_Adv() As Long

        Const ProcName As String = "IsUtiliza_Adv Principal"
        Dim MyReader As SqlDataReader = Nothing
        IsUtiliza_Adv = 0
        Try
            ClsSQL = New cSQL
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            mySQL = "Select ID_ADV FROM UTILIZA INNER JOIN ADV ON UTILIZA.ID_PESSOA=ADV.ID_PESSOA" & _
                    " WHERE (UTILIZA.ID_UTILIZA = " & ID_UTILIZADOR_CORRENTE & ")"
            MyReader = ClsSQL.JExecuteSQL(mySQL, True, False)
            If Not IsNothing(MyReader) AndAlso MyReader.HasRows() Then
                MyReader.Read()
                ' Implicit conversion from the reader value. A DBNull here raises an exception
                ' that lands in Catch, and the result stays 0.
                IsUtiliza_Adv = MyReader("ID_ADV")
            End If
        Catch exSql As Exception
            ProcessError(ProcName, 0, exSql.Message, exSql.ToString, True, "")
        Finally
            ClsSQL.SqlCloseConnection()
            ClsSQL = Nothing
        End Try
    End Function

    '*Parte inferior obrig para a inserção de um client num COMBOS
    'OLD P_FillClients
    Public Function CarregaClientes(ByRef myCmb As ComboBox, ByVal myIdParent As Long, _
                                    Optional ByVal EParteContraria As Boolean = False, _
                                    Optional ByVal OrdenaNome As Boolean = False, _
                                    Optional ByVal OrdenaNumero As Boolean = False) As Boolean
        ' Fills myCmb with clients or opposing parties, using the ValueDescriptionPair of client
        ' id and display text. Returns True only when the query returns rows.
        Dim myWhere As String = ""
        Const ProcName As String = "CarregaClientes"
        Dim myDefGeral106 As Boolean = False
        Dim MyReader As SqlDataReader = Nothing
        CarregaClientes = False
        ' The combo is cleared first and the flag is read before Try. This order matters because
        ' DefGerais_Server_106 sets ClsSQL to Nothing when it finishes, and the new ClsSQL below
        ' is created only after that.
        myCmb.Items.Clear()
        myDefGeral106 = DefGerais_Server_106()
        Try
            ClsSQL = New cSQL
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            ' With EParteContraria and myIdParent 0, the filter is ID_PARENT=0 AND CONTENCIOSO=1;
            ' with myIdParent 42 it becomes ID_PARENT=42. Without EParteContraria, myIdParent is
            ' ignored and only top-level clients with CONTENCIOSO=0 are kept.
            If EParteContraria Then
                If myIdParent = 0 Then
                    myWhere = " AND (CLIENTES.ID_PARENT=0) AND CLIENTES.CONTENCIOSO=1"
                Else
                    myWhere = " AND (CLIENTES.ID_PARENT=" & myIdParent & ") AND CLIENTES.CONTENCIOSO=1"
                End If
                myCmb.Text = "< Seleccionar Parte Contrária >"
            Else
                myWhere = " AND (CLIENTES.ID_PARENT=0) AND CLIENTES.CONTENCIOSO=0"
                myCmb.Text = "< Seleccionar Cliente >"
            End If
            mySQL = ""
            ' When the flag is set, the inner join to PASTAS keeps only clients that have at least
            ' one PASTAS row, and DISTINCT removes the repeats. Otherwise the BLOQUEIO filter
            ' keeps unblocked clients and clients whose block type is R, RW or RWD. Both texts
            ' already end inside a WHERE clause, so myWhere can begin with AND.
            If myDefGeral106 Then
                mySQL = "SELECT DISTINCT CLIENTES.ID_CLIENTE AS CLI_IDCLIENTE, NOME, CLIENTES.NUMERO AS CLI_NUMERO" & _
                        " FROM CLIENTES WITH (NOLOCK) INNER JOIN PESSOAS" & _
                        " ON CLIENTES.ID_PESSOA=PESSOAS.ID_PESSOA INNER JOIN PASTAS" & _
                        " ON CLIENTES.ID_CLIENTE=PASTAS.ID_CLIENTE WHERE" & _
                        " CLIENTES.ID_CLIENTE NOT IN (SELECT ID_CLIENTE FROM HISTORIC WHERE ID_CLIENTE>0)"
            Else
                mySQL = "SELECT DISTINCT CLIENTES.ID_CLIENTE AS CLI_IDCLIENTE,CLIENTES.NUMERO AS CLI_NUMERO, NOME," & _
                        " CLIENTES.ID_BLOQUE AS CLI_IDBLOQUE, CLIENTES.ID_ADV " & _
                        " FROM CLIENTES WITH (NOLOCK)" & _
                        " INNER JOIN PESSOAS ON CLIENTES.ID_PESSOA=PESSOAS.ID_PESSOA" & _
                        " LEFT OUTER JOIN BLOQUEIO ON CLIENTES.ID_BLOQUE=BLOQUEIO.ID_BLOQUE " & _
                        " WHERE CLIENTES.ID_CLIENTE NOT IN (SELECT ID_CLIENTE FROM HISTORIC WHERE ID_CLIENTE>0) AND (CLIENTES.ID_BLOQUE=0 OR (CLIENTES.ID_BLOQUE>0 AND BLOQUEIO.TIPO IN ('R','RW','RWD')))  "
            End If
            
            mySQL += myWhere
            MyReader = ClsSQL.JExecuteSQL(mySQL, True, False)
            If ClsSQL.ErrorDescription <> "" Then
                ProcessError(ProcName & " " & "Module:Principal", 0, ClsSQL.ErrorDescription, mySQL, True, "")

                Exit Function
            End If
            If Not IsNothing(MyReader) AndAlso MyReader.HasRows Then
                CarregaClientes = True
                Do While MyReader.Read()
                    myStr = ""
                    ' With OrdenaNome, the text is the Cifrar result of NOME followed by " - " and
                    ' the number (for example "<name> - 105"); otherwise the number comes first. A
                    ' null NOME gives just the number.
                    If OrdenaNome Then
                        If Not IsDBNull(MyReader("NOME")) Then
                            myStr = Trim(Cifrar(MyReader("NOME"), False)) & " - " & Trim(MyReader("CLI_NUMERO"))
                        Else
                            myStr = Trim(MyReader("CLI_NUMERO"))
                        End If
                    Else
                        If Not IsDBNull(MyReader("NOME")) Then
                            myStr = Trim(MyReader("CLI_NUMERO")) & " - " & Trim(Cifrar(MyReader("NOME"), False))
                        Else
                            myStr = Trim(MyReader("CLI_NUMERO"))
                        End If
                    End If
                    myCmb.Items.Add(New ValueDescriptionPair(MyReader("CLI_IDCLIENTE"), myStr))
                Loop
            End If
        Catch exSql As Exception
            ' The connection is closed and cleared here, so the Finally check finds Nothing and
            ' skips a second close. On the normal path, Finally does the close.
            ProcessError(ProcName & " " & "Principal", 0, exSql.Message, exSql.ToString, True, "")
            ClsSQL.SqlCloseConnection()
            ClsSQL = Nothing
        Finally
            If Not ClsSQL Is Nothing Then
                ClsSQL.SqlCloseConnection()
                ClsSQL = Nothing
            End If
        End Try
    End Function
    ''' <summary>
    ''' Does not clear myCmb, so each call appends another set of items.
    ''' </summary>
    Public Function Fill_cmbExecutante(ByRef myCmb As ComboBox) As Boolean
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'myModule    : Diligencias
        'myFunction  : Fill_cmbExecutante()
        'myVersion   : PJ_5.01.27
        'myParams    : Param1 combo to fill
        'myGoal      : Preencher a combo em interface com o ID e o nome dos Funcionários do escritório activos
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        Dim MyReader As SqlDataReader
        Fill_cmbExecutante = False
        mySQL = ""
        Try
            ClsSQL = New cSQL
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            ' Only active users with ID_UTILIZA above 0 are listed. U_IDUTILIZA is selected, but
            ' each item's value is the person id P_IDPESSOA.
            mySQL = "SELECT PESSOAS.ID_PESSOA as P_IDPESSOA, PESSOAS.NOME, UTILIZA.ID_UTILIZA as U_IDUTILIZA FROM UTILIZA " & _
                    " inner join pessoas on utiliza.id_pessoa=pessoas.id_pessoa " & _
                    " WHERE (PESSOAS.ID_PESSOA=UTILIZA.ID_PESSOA AND UTILIZA.INACTIVO=0 and UTILIZA.ID_UTILIZA > 0 ) "
            MyReader = ClsSQL.JExecuteSQL(mySQL, True, False)
            If ClsSQL.ErrorDescription <> "" Then
                ProcessError("Fill_cmbExecutante Module:Principal", 0, ClsSQL.ErrorDescription, mySQL, True, "")
                Exit Function
            End If
            If Not IsNothing(MyReader) AndAlso MyReader.HasRows Then
                myCmb.Text = "< Seleccionar Executante >"
                Fill_cmbExecutante = True
                Do While MyReader.Read()
                    myStr = ""
                    ' Rows with a null name are skipped completely rather than added with empty
                    ' text.
                    If Not IsDBNull(MyReader("NOME")) Then
                        myStr = Trim(Cifrar(MyReader("NOME"), False))
                        myCmb.Items.Add(New ValueDescriptionPair(MyReader("P_IDPESSOA"), myStr))
                        myCmb.Enabled = True
                        myCmb.Refresh()
                    End If
                Loop
            End If
            ' Runs whether or not rows were found and overrides the Enabled = True set in the
            ' loop. Without privilege 20, the combo is left filled but disabled.
            If Not TemPrivilegio(ID_UTILIZADOR_CORRENTE, 20) Then
                'Não pode alterar o Atribuido a
                myCmb.Enabled = False
            End If
        Catch ex As Exception
            ProcessError("Fill_cmbExecutante Principal", 0, ex.Message, ex.ToString, True, "")
            ClsSQL.SqlCloseConnection()
            ClsSQL = Nothing
        Finally
            If Not ClsSQL Is Nothing Then
                ClsSQL.SqlCloseConnection()
                ClsSQL = Nothing
            End If
        End Try
    End Function
    '*Parte inferior obrig para a inserção de um ADV num COMBOS
    Public Function Fill_CmbADV(ByRef myCmb As ComboBox) As Boolean
        Dim sTodos As String
        Const ProcName As String = "Fill_CmbADV Principal"
        Dim ResultadoQuery As SqlDataReader
        Fill_CmbADV = False
        Try
            ClsSQL = New cSQL
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            mySQL = ""
            mySQL = " Select PESSOAS.NOME As PESSOAS_NOME, adv.ID_ADV" & _
                      " From PESSOAS WITH (NOLOCK) INNER Join ADV (NOLOCK) ON PESSOAS.ID_PESSOA=ADV.ID_PESSOA" & _
                      " Where (ADV.inactivo= 0)"
            ResultadoQuery = ClsSQL.JExecuteSQL(mySQL, True, False)

            If ClsSQL.ErrorDescription <> "" Then
                ProcessError("Fill_cmbADV Module:Principal", 0, ClsSQL.ErrorDescription, mySQL, True, Trim(GetLoginUtilizador))
                Exit Function
            End If
            If Not IsNothing(ResultadoQuery) Then
                If ResultadoQuery.HasRows() Then
                    Fill_CmbADV = True
                    myCmb.Items.Add(New ValueDescriptionPair(0, "-Todos-"))
                    Do While ResultadoQuery.Read()
                        sTodos = ""
                        ' Unlike Fill_cmbExecutante, a null name is still added, with empty text.
                        If Not IsDBNull(ResultadoQuery("PESSOAS_NOME")) Then
                            sTodos = Trim(Cifrar(ResultadoQuery("PESSOAS_NOME").ToString, False))
                        End If
                        myCmb.Items.Add(New ValueDescriptionPair(ResultadoQuery("ID_ADV"), sTodos))
                    Loop
                End If
                ' Closing inside Try leaves ClsSQL as Nothing, so the Finally check skips a second
                ' close.
                ClsSQL.SqlCloseConnection()
                ClsSQL = Nothing
            End If
        Catch ex As Exception
            ProcessError(ProcName, 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
            ClsSQL.SqlCloseConnection()
            ClsSQL = Nothing
        Finally
            If Not ClsSQL Is Nothing Then
                ClsSQL.SqlCloseConnection()
                ClsSQL = Nothing
            End If
        End Try
    End Function
    '*Identificar o ID_ADV associado ao ID_UTILIZA passado por param
    Public Function CheckUserIsAdv(ByVal IDUTILIZA As Long) As Long
        ' Same join as IsUtiliza_Adv, but for the id passed in. Returns 0 when no ADV row matches,
        ' when the query reports an error, or when CLng fails on a DBNull.
        Dim ResultadoQuery As SqlDataReader
        CheckUserIsAdv = 0
        Try
            ClsSQL = New cSQL
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            mySQL = ""
            mySQL = "Select id_adv From adv " & _
                " inner Join utiliza on adv.ID_PESSOA=UTILIZA.ID_PESSOA where ID_utiliza =" & IDUTILIZA
            ResultadoQuery = ClsSQL.JExecuteSQL(mySQL, True, False)
            If ClsSQL.ErrorDescription <> "" Then
                ProcessError("CheckUserIsAdv Module:Principal", 0, ClsSQL.ErrorDescription, mySQL, True, "")
                Exit Function
            End If
            If Not IsNothing(ResultadoQuery) Then
                If ResultadoQuery.HasRows() Then
                    ResultadoQuery.Read()
                    CheckUserIsAdv = CLng(ResultadoQuery("ID_ADV"))
                End If
                ClsSQL.SqlCloseConnection()
                ClsSQL = Nothing
            End If

        Catch ex As Exception
            ProcessError("CheckUserIsAdv Principal", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
            ClsSQL.SqlCloseConnection()
            ClsSQL = Nothing
        Finally
            If Not ClsSQL Is Nothing Then
                ClsSQL.SqlCloseConnection()
                ClsSQL = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' The left joins to PASTAS and ADV_SUB can repeat a client once per matching row, and DISTINCT
    ''' collapses those repeats. The text has no WHERE clause, so AddConditions must begin with one.
    ''' </summary>
    Private Function GetClientesQuery() As String
        Return "Select distinct CLIENTES.ID_CLIENTE As CLI_IDCLIENTE, PESSOAS.NOME, CLIENTES.NUMERO As CLI_NUMERO" & _
            " from CLIENTES " & _
            " INNER JOIN PESSOAS On CLIENTES.ID_PESSOA= PESSOAS.ID_PESSOA" & _
            " LEFT OUTER JOIN BLOQUEIO On CLIENTES.ID_BLOQUE=BLOQUEIO.ID_BLOQUE" & _
            " LEFT OUTER JOIN PASTAS On CLIENTES.ID_CLIENTE=PASTAS.ID_CLIENTE" & _
            " LEFT OUTER JOIN ADV_SUB On CLIENTES.ID_CLIENTE=ADV_SUB.ID_CLIENTE"
    End Function

    ''' <summary>
    ''' Appends the WHERE clause and optional filters to query and returns the result; the caller
    ''' passes in the text from GetClientesQuery.
    ''' </summary>
    Private Function AddConditions(ByVal query As String, ByVal CONTENCIOSO As Integer, ByVal IDPARENT As Long, ByVal eHistoric As Boolean, ByVal myDefGeral106 As Boolean, ByVal qualIdAdvR As Long, ByVal qualEntidade As Integer) As String
        ' The first two branches differ from the third only in using an unqualified ID_PARENT. For
        ' example, CONTENCIOSO=0 and IDPARENT=57 take the third branch and yield "WHERE
        ' (CLIENTES.CONTENCIOSO = 0) And (CLIENTES.ID_PARENT = 57)".
        If CONTENCIOSO = 0 And IDPARENT = 0 Then
            query += " WHERE (CLIENTES.CONTENCIOSO=0)" & _
                " And (ID_PARENT = 0)"
        ElseIf CONTENCIOSO = 1 And IDPARENT = 0 Then
            query += " WHERE (CLIENTES.CONTENCIOSO=1)" & _
            " And (ID_PARENT = 0)"
        Else
            query += " WHERE (CLIENTES.CONTENCIOSO = " & CONTENCIOSO & ")" & _
            " And (CLIENTES.ID_PARENT = " & IDPARENT & ")"
        End If

        ' With eHistoric True, clients listed in HISTORIC are kept; otherwise they are excluded.
        If Not eHistoric Then
            query += " And CLIENTES.ID_CLIENTE Not In" & _
            " (Select ID_CLIENTE FROM HISTORIC WHERE ID_CLIENTE>0)"
        End If

        ' Keeps unblocked clients and clients whose block type is R, RW or RWD. Note that here the
        ' flag adds this filter, whereas in CarregaClientes the flag selects the PASTAS query
        ' instead.
        If myDefGeral106 Then
            query += " And (CLIENTES.ID_BLOQUE = 0" & _
           " Or  CLIENTES.ID_BLOQUE In (Select BLOQUEIO.ID_BLOQUE from BLOQUEIO where" & _
           " BLOQUEIO.tipo In ('R','RW','RWD') ) ) "
        End If
        'PARTE 7 e 8 da adaptação p dar acesso a ler
        If qualIdAdvR > 0 Then
            ' Values 1, 0 and 2 pick the main ADV, either ADV, or the ADV_SUB link; any other
            ' value adds nothing. For example, qualIdAdvR 12 with qualEntidade 0 appends "And
            ' (CLIENTES.ID_ADV=12 Or ADV_SUB.ID_ADV=12)". The parentheses stop the Or from
            ' escaping the preceding Ands, since And binds tighter.
            If qualEntidade = 1 Then
                query += " And (CLIENTES.ID_ADV=" & qualIdAdvR & ")"
            ElseIf qualEntidade = 0 Then
                query += " And (CLIENTES.ID_ADV=" & qualIdAdvR & " Or ADV_SUB.ID_ADV=" & qualIdAdvR & ")"
            ElseIf qualEntidade = 2 Then
                query += " And (ADV_SUB.ID_ADV=" & qualIdAdvR & ")"
            End If
        End If

        Return query
    End Function

    'OLD Fill_cmbClienteA2
    'Se eHistoric = True utiliza-se para ir buscar o hsitorico
    Public Function Fill_cmbClientes(ByRef myCmb As ComboBox, ByVal IDPARENT As Long, _
                                     ByVal CONTENCIOSO As Integer, _
                                     Optional ByVal Order As Integer = 0, _
                                     Optional ByVal eHistoric As Boolean = False, _
                                     Optional ByVal qualIdAdvR As Long = 0, _
                                     Optional ByVal qualEntidade As Integer = 0 _
                                     ) As Boolean
        ' Rows are first buffered in myArray and added to myCmb only after the reader and
        ' connection are disposed. Returns False (the function default) when no rows are read.
        Dim myDefGeral106 As Boolean = False
        Dim Resultado As Long
        Dim myCount As Long
        Dim strCLI_Numero As String = ""
        Dim strCLI_Nome As String = ""

        Try
            ' The wait cursor is reset in Finally, so it is restored on both success and failure.
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            myCmb.Items.Clear()
            myCmb.Refresh()
            myDefGeral106 = False
            myDefGeral106 = DefGerais_Server_106()
            countCli = 0
            ' Resets the shared buffer and countCli so rows from an earlier call are not added
            ' again.
            ReDim myArray(0)
            Dim myQuery As String = GetClientesQuery()

            myQuery = AddConditions(myQuery, CONTENCIOSO, IDPARENT, eHistoric, myDefGeral106, qualIdAdvR, qualEntidade)

            ' The Using variable is local and shadows the module field ClsSQL, so the module field
            ' is not touched here. Dispose runs at End Using even if an exception occurs.
            Using ClsSQL As New cSQL
                ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                Using myReader As SqlDataReader = ClsSQL.JExecuteSQL(myQuery, True, False)
                    ' The error is only logged and execution continues; if the reader is Nothing,
                    ' the loop is skipped and no items are added.
                    If ClsSQL.ErrorDescription <> "" Then
                        ProcessError("Fill_cmbClientes Module:Principal", 0, ClsSQL.ErrorDescription, myQuery, True, Trim(GetLoginUtilizador))
                    End If
                    If myReader IsNot Nothing AndAlso myReader.HasRows Then
                        Do While myReader.Read
                            Fill_cmbClientes = True
                            myStr = ""
                            strCLI_Numero = ""
                            strCLI_Nome = ""
                            If Not IsDBNull(myReader("NOME")) Then
                                strCLI_Nome = Trim(Cifrar(myReader("NOME").ToString, False))
                            End If

                            If Not IsDBNull(myReader("CLI_NUMERO")) Then
                                strCLI_Numero = Trim(myReader("CLI_NUMERO").ToString)
                            End If
                            ' Order 0 puts the name first; any other value puts the number first.
                            ' For example, a number of 105 gives "<name> - 105" or "105 - <name>".
                            ' If both columns are null, the text is " - ".
                            If Order = 0 Then
                                myStr = strCLI_Nome & " - " & strCLI_Numero
                            Else
                                myStr = strCLI_Numero & " - " & strCLI_Nome
                            End If
                            Resultado = 0
                            Resultado = myReader("CLI_IDCLIENTE")
                            countCli += 1
                            ' The array grows by one slot per row, so index countCli always exists
                            ' before it is written.
                            ReDim Preserve myArray(countCli)
                            myArray(countCli).myID = Resultado
                            myArray(countCli).myStr = myStr
                        Loop
                        ClsSQL.SqlCloseConnection()
                    End If
                End Using
            End Using

            ' With no rows, the combo stays cleared and its Text is left unchanged.
            If countCli > 0 Then
                Fill_cmbClientes = True
                myStr = "< Seleccionar >"
                myCmb.Text = myStr
                For myCount = 1 To countCli
                    myCmb.Items.Add(New ValueDescriptionPair(myArray(myCount).myID, myArray(myCount).myStr))
                Next
                myCmb.Enabled = True
                myCmb.Refresh()
            End If
        Catch exSql As Exception
            ProcessError("Fill_cmbClientes Principal", 0, exSql.Message, exSql.ToString, True, Trim(GetLoginUtilizador))
        Finally
            ' Restores the default cursor whether the method succeeded or failed.
            System.Windows.Forms.Cursor.Current = Cursors.Default
        End Try
    End Function


End Module
