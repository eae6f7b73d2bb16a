' Shared global state for the Outlook email add-in, plus database helpers that fill combo boxes
' with clients, active users and folders. Each query helper puts a new cSQL in ClsSQL using the PP
' settings, runs its text from mySQL through JExecuteSQL, and reads rows from the shared tmpRS. It
' then closes and drops the helper in Finally. The client and folder loaders first call
' DefGerais_Server_106, which picks between two SQL variants and resets ClsSQL and tmpRS itself,
' so it is called before the loader sets up its own helper. ConnectDB sets ID_UTILIZADOR_CORRENTE,
' which IsUtiliza_Adv reads.
Imports System.Data.SqlClient
Imports Selnefen.MileVex.ValdeRiaLog


Partial Public Module Principal


#Region "Constantes"
    Public Const PR_SENDER_ADDRTYPE As Integer = &HC1E001E
    Public Const PR_EMAIL As Integer = &H39FE001E
    Public Const PR_SMTP_ADDRESS As UInteger = &H39FE001EUI
    Public Const ApplicationName As String = "MileVex Emails"
#End Region

#Region "Variáveis Globais"
    Public currProgresso As Double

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

    '****VARIAVEIS GLOBAIS DO MileVex Emails ENVIADOS******
    Public AuxConnStr As String


    Public myIdRegraSentItems As Long
    Public myVersion As String

    ''' <summary>
    ''' In VB.NET the trailing As clause applies to every name in the list, so all three are String;
    ''' the same holds for the grouped declarations further down.
    ''' </summary>
    Public ENTRY_IDSTORE, EntryID, Entry_FolderName As String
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

    ''' <summary>
    ''' Parallel set of the myTag fields with a 2Edit suffix, plus folder name, rule name and client
    ''' id, so both sets can hold different values at the same time.
    ''' </summary>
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
    ''' <summary>
    ''' Declared without bounds, so these arrays are Nothing until something ReDims them.
    ''' </summary>
    Public myArrayIdRegra() As Long
    Public myArrayEmailsClassificados() As String

    Public iCounterCLassificados As Long

    Public eEmailClassificado As Boolean
#End Region
    '**********************

    Public myApp, myFolder, myItem As Object
    ''' <summary>
    ''' Module-wide helper replaced by each query function and set to Nothing when it finishes, so a
    ''' function must not rely on it after calling another query function.
    ''' </summary>
    Public ClsSQL As cSQL
    Public myTmpFeriados() As myFeriados
    Public myFolders() As myFoldersOutlook

    ''' <summary>
    ''' Native routine from JLIB2000: it takes the input string by value and returns its results
    ''' through the ByRef theTXTOut and retLen arguments.
    ''' </summary>
    Public Declare Function JHTML2TXT Lib "JLIB2000" _
        (ByVal theHTMLin As String, ByRef theTXTOut As String, ByRef retLen As Long) As Long

    Public Cli_ItemSelected, Pas_ItemSelected, Tar_ItemSelected, Proc_ItemSelected, Act_ItemSelected As Integer

    ''' <summary>
    ''' mySQL holds the text of the last query built here, and it is passed to the log when the SQL
    ''' helper reports an error.
    ''' </summary>
    Public mySQL, myStr As String
    ''' <summary>
    ''' Shared reader that every query function overwrites, including DefGerais_Server_106 when it
    ''' is called inside another loader.
    ''' </summary>
    Public tmpRS As SqlDataReader
    Public dbCommand As SqlCommand

    Public arraymensagem() As tLista
    Public myArrayEmail() As TContactos
    Public Count_To, Count_CC, Count_BCC As Integer
    Public myArrayTo() As String
    Public myArrayCc() As String
    Public myArrayBcc() As String
    Public myFrom, mySubject, myDataEmail, myFromName, myTo, myCC, myBCC, myBody, myAttach_FileName, Caminho As String
    Public idoc As Long
    Public idVisual As Int32
    Public ext As String
    Public myTmpRule() As String
    Public CountTmpRule As Long
    Public myContactosCounter As Long
    Public myTmpContactos() As myContactos
    Public myTmpAttachments() As myAttachments
    ''' <summary>
    ''' Connection settings (data source, database, credentials, integrated security) read by every
    ''' query function and by ConnectDB.
    ''' </summary>
    Public PP As ProgramProperties
    Public tFound As Boolean
    Public myHostName As String
    Public myIPAddress As String


    Public OrdenaItem As Integer
    Public myEmailDetail As String
    Public myRelatorio() As String
    Public Counter As Integer
    Public myEmail2Classify() As t_ArrayEmail

#Region "Verificar Parameter 106 Integração com o Server: USA SIGNAL REST API"
    ''' <summary>
    ''' Returns True only when character 106 of the trimmed DES column of the ESCRITOR row named
    ''' DEFGERAIS evaluates to 1; any error, missing row or short value gives False.
    ''' </summary>
    Public Function DefGerais_Server_106() As Boolean

        tmpRS = Nothing
        DefGerais_Server_106 = False

        Try
            ClsSQL = New cSQL
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            mySQL = "SELECT DES FROM ESCRITOR (NOLOCK) WHERE NOME='DEFGERAIS'"
            tmpRS = ClsSQL.JExecuteSQL(mySQL, True, False)
            ' A non-empty ErrorDescription means the query failed; Exit Function still passes
            ' through Finally, so the connection is closed.
            If Not ClsSQL.ErrorDescription = "" Then
                Call M_Log.ProcessError("DefGerais_Server_106 Module:Principal", 0, ClsSQL.ErrorDescription, mySQL, True)
                Exit Function
            End If

            If IsNothing(tmpRS) = False Then
                If tmpRS.HasRows = True Then
                    tmpRS.Read()

                    ' Mid is 1-based and Trim runs first, so leading spaces shift the positions.
                    ' If the trimmed DES has only 80 characters, Mid returns "" and Val("") is 0,
                    ' giving False. A "1" at position 106 gives True, and any letter gives Val 0
                    ' and therefore False.
                    If Val(Mid(Trim(tmpRS.Item("DES")), 106, 1)) = 1 Then 'USA SIGNAL REST API
                        DefGerais_Server_106 = True
                    End If

                End If
            End If


        Catch ex As Exception
            Call M_Log.ProcessError("DefGerais_Server_106", 0, ex.Message, ex.ToString(), True)
        Finally
            ' Runs on every path, so the shared ClsSQL is always Nothing after this function
            ' returns; callers create their own helper afterwards.
            ClsSQL.SqlCloseConnection()
            ClsSQL = Nothing
        End Try

    End Function
#End Region

    ''' <summary>
    ''' Stores the Outlook object in myApp, clears the host and IP fields, and resolves the current
    ''' user id only when Go_ConnectionTest succeeds.
    ''' </summary>
    Public Sub ConnectDB(ByRef theOutlookObj As Object)
        Dim tmpCSQL As cSQL
        tmpCSQL = New cSQL

        Try
            myHostName = ""
            myIPAddress = ""
            mySQL = ""
            myApp = theOutlookObj

            If Go_ConnectionTest() Then
                Dim tmpStr As String = "PP.DataSource=" & PP.DataSource & _
                    ControlChars.NewLine & vbTab & "PP.Database= " & PP.Database & _
                    ControlChars.NewLine & vbTab & "PP.UserName=" & PP.UserName & _
                    ControlChars.NewLine & vbTab & "PP.Password= " & PP.Password & _
                    ControlChars.NewLine & vbTab & "myIntegratedSecurity=" & CStr(PP.IntegratedSecurity)

                ' Uses a local cSQL, so the shared ClsSQL is left untouched by this setup.
                tmpCSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                ID_UTILIZADOR_CORRENTE = Get_IDUtilizador_from_Dynamic_Logins()

                ' A 0 from the dynamic-logins lookup means no user was found there, so the USERAD
                ' lookup is tried as a fallback.
                If ID_UTILIZADOR_CORRENTE = 0 Then
                    ID_UTILIZADOR_CORRENTE = Get_IDUtilizador_from_USERAD()
                End If
                ' The resolved id is written through the error logger with code 0 even on success;
                ' a 0 here means neither lookup found the user.
                Call M_Log.ProcessError("ConnectDB", 0, "ID_UTILIZADOR_CORRENTE=" & CStr(ID_UTILIZADOR_CORRENTE), "", True)
            Else
                ' When the connection test fails, ID_UTILIZADOR_CORRENTE keeps whatever value it
                ' had before.
                Call M_Log.ProcessError("ConnectDB", -1, "Connection not established", "", True)
            End If
        Catch ex As Exception
            Call M_Log.ProcessError("ConnectDB", Err.Number, Err.Description, ex.ToString(), True)
        End Try
    End Sub

    ''' <summary>
    ''' Only clears the shared ClsSQL reference; each query function closes its own connection in
    ''' its Finally block.
    ''' </summary>
    Public Sub DisconnectDB()
        ClsSQL = Nothing
    End Sub

    ''' <summary>
    ''' Returns the ID_ADV of the lawyer linked to the current user through ID_PESSOA, or 0 when
    ''' there is no such row or the query throws.
    ''' </summary>
    Public Function IsUtiliza_Adv() As Long
        tmpRS = Nothing
        IsUtiliza_Adv = 0
        Try

            ClsSQL = New cSQL
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            'Verifica se o utilizador pertence a um advogado

            mySQL = "Select ID_ADV FROM UTILIZA INNER JOIN ADV ON UTILIZA.ID_PESSOA=ADV.ID_PESSOA "
            mySQL &= "WHERE (UTILIZA.ID_UTILIZA = " & CStr(ID_UTILIZADOR_CORRENTE) & ")"

            tmpRS = ClsSQL.JExecuteSQL(mySQL, True, False)

            If Not IsNothing(tmpRS) Then
                If tmpRS.HasRows Then
                    tmpRS.Read()
                    ' Only the first row is read. A DBNull ID_ADV makes CLng throw; the Catch logs
                    ' it and the result stays 0.
                    IsUtiliza_Adv = CLng(tmpRS.Item("ID_ADV"))
                End If
            End If

        Catch ex As Exception
            Call M_Log.ProcessError("IsUtiliza_Adv Principal", 0, ex.Message, ex.ToString(), True)
        Finally
            ClsSQL.SqlCloseConnection()
            ClsSQL = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Clears the combo and loads either top-level clients (CONTENCIOSO=0) or opposing parties
    ''' (CONTENCIOSO=1 under myIdParent), excluding any client listed in HISTORIC. Returns True when
    ''' at least one row came back.
    ''' </summary>
    Public Function CarregaClientes(ByRef myCmb As ComboBox, ByVal myIdParent As Long, Optional ByVal EParteContraria As Boolean = False, Optional ByVal OrdenaNome As Boolean = False, Optional ByVal OrdenaNumero As Boolean = False) As Boolean
        CarregaClientes = False

        Dim tmpSQL As String
        Dim Server_106 As Boolean

        tmpRS = Nothing
        tmpSQL = ""

        myCmb.Items.Clear()

        ' Called before ClsSQL is created here, because DefGerais_Server_106 sets the shared
        ' ClsSQL to Nothing when it finishes.
        Server_106 = DefGerais_Server_106()

        Try
            ClsSQL = New cSQL
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

            If EParteContraria = True Then
                ' Both branches give the same filter when myIdParent is 0, since CStr(0) also
                ' yields ID_PARENT=0.
                If myIdParent = 0 Then
                    tmpSQL = " AND (CLIENTES.ID_PARENT=0) AND CLIENTES.CONTENCIOSO=1"
                Else
                    tmpSQL = " AND (CLIENTES.ID_PARENT=" & CStr(myIdParent) & ") AND CLIENTES.CONTENCIOSO=1"
                End If

                ' The prompt is set as the combo's Text, not added as an item, so no 0-valued
                ' entry exists in this list.
                myCmb.Text = "< Seleccionar Parte Contrária >"
            Else
                ' For ordinary clients myIdParent is ignored and only top-level clients
                ' (ID_PARENT=0) are listed.
                tmpSQL = " AND (CLIENTES.ID_PARENT=0) AND CLIENTES.CONTENCIOSO=0"
                myCmb.Text = "< Seleccionar Cliente >"
            End If

            mySQL = ""

            If (Server_106 = True) Then
                ' With the setting on, the inner join with PASTAS keeps only clients having at
                ' least one folder, DISTINCT collapses the one-row-per-folder duplicates, and no
                ' block check is made.
                mySQL = "SELECT DISTINCT CLIENTES.ID_CLIENTE AS CLI_IDCLIENTE, NOME, CLIENTES.NUMERO AS CLI_NUMERO " & _
                    "FROM CLIENTES WITH (NOLOCK) " & _
                    "INNER JOIN PESSOAS ON CLIENTES.ID_PESSOA=PESSOAS.ID_PESSOA " & _
                    "INNER JOIN PASTAS ON CLIENTES.ID_CLIENTE=PASTAS.ID_CLIENTE " & _
                    "WHERE CLIENTES.ID_CLIENTE NOT IN (SELECT ID_CLIENTE FROM HISTORIC WHERE ID_CLIENTE>0)"

            Else
                ' Without the setting, BLOQUEIO is left-joined so unblocked clients (ID_BLOQUE=0)
                ' and clients whose block type is R, RW or RWD are both kept.
                mySQL = "SELECT DISTINCT CLIENTES.ID_CLIENTE AS CLI_IDCLIENTE,CLIENTES.NUMERO AS CLI_NUMERO, NOME, " & _
                        "CLIENTES.ID_BLOQUE AS CLI_IDBLOQUE, CLIENTES.ID_ADV  " & _
                        "FROM CLIENTES WITH (NOLOCK) " & _
                        "INNER JOIN PESSOAS ON CLIENTES.ID_PESSOA=PESSOAS.ID_PESSOA " & _
                        "LEFT OUTER JOIN BLOQUEIO ON CLIENTES.ID_BLOQUE=BLOQUEIO.ID_BLOQUE  " & _
                        "WHERE CLIENTES.ID_CLIENTE NOT IN (SELECT ID_CLIENTE FROM HISTORIC WHERE ID_CLIENTE>0) " & _
                        "AND (CLIENTES.ID_BLOQUE=0 OR (CLIENTES.ID_BLOQUE>0 AND BLOQUEIO.TIPO IN ('R','RW','RWD')))  "
            End If
            ' tmpSQL always starts with " AND", so it extends the WHERE clause of either query.
            mySQL &= tmpSQL



            tmpRS = ClsSQL.JExecuteSQL(mySQL, True, False)

            If Not ClsSQL.ErrorDescription = "" Then
                Call M_Log.ProcessError("CarregaClientes Module:Principal", 0, ClsSQL.ErrorDescription, mySQL, True)
                Exit Function
            End If


            If IsNothing(tmpRS) = False Then
                If tmpRS.HasRows = True Then
                    CarregaClientes = True


                    While tmpRS.Read()
                        myStr = ""
                        ' NOME passes through M_Cifrar.Cifrar with False before display. With
                        ' OrdenaNome the text is "<name> - 120"; otherwise it is "120 - <name>". A
                        ' null NOME shows only the number, "120".
                        If OrdenaNome = True Then
                            If Not IsDBNull(tmpRS.Item("NOME")) Then
                                myStr = Trim(M_Cifrar.Cifrar(CStr(tmpRS.Item("NOME")), False)) & " - " & Trim(CStr(tmpRS.Item("CLI_NUMERO")))
                            Else
                                myStr = Trim(CStr(tmpRS.Item("CLI_NUMERO")))
                            End If
                        Else
                            If Not IsDBNull(tmpRS.Item("NOME")) Then
                                myStr = Trim(CStr(tmpRS.Item("CLI_NUMERO"))) & " - " & Trim(M_Cifrar.Cifrar(CStr(tmpRS.Item("NOME")), False))
                            Else
                                myStr = Trim(CStr(tmpRS.Item("CLI_NUMERO")))
                            End If
                        End If
                        ' The item value is the CLI_IDCLIENTE object exactly as the reader returns
                        ' it, not converted to Long as in Fill_cmbClientes.
                        myCmb.Items.Add(New ValueDescriptionPair(tmpRS.Item("CLI_IDCLIENTE"), myStr))

                    End While
                End If
            End If


        Catch ex As Exception
            Call M_Log.ProcessError("CarregaClientes Principal", 0, ex.Message, ex.ToString(), True)
            ' The helper is closed and set to Nothing here, so the Nothing check in Finally avoids
            ' closing it twice.
            ClsSQL.SqlCloseConnection()
            ClsSQL = Nothing
        Finally
            If Not ClsSQL Is Nothing Then ClsSQL.SqlCloseConnection()
            ClsSQL = Nothing
        End Try
        Exit Function

    End Function

    ''' <summary>
    ''' Adds one item per active user (INACTIVO=0), valued by ID_PESSOA rather than ID_UTILIZA.
    ''' Items are not cleared first, so rows are appended to whatever the combo already holds.
    ''' </summary>
    Public Function Fill_cmbExecutante(ByRef myCmb As ComboBox) As Boolean
        Fill_cmbExecutante = False
        mySQL = ""
        Try
            ClsSQL = New cSQL
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            mySQL = "SELECT PESSOAS.ID_PESSOA as P_IDPESSOA, PESSOAS.NOME, UTILIZA.ID_UTILIZA as U_IDUTILIZA" & _
                " FROM UTILIZA  inner join pessoas on utiliza.id_pessoa=pessoas.id_pessoa " & _
                " WHERE (PESSOAS.ID_PESSOA=UTILIZA.ID_PESSOA AND UTILIZA.INACTIVO=0) "

            tmpRS = ClsSQL.JExecuteSQL(mySQL, True, False)

            If Not ClsSQL.ErrorDescription = "" Then
                Call M_Log.ProcessError("Fill_cmbExecutante Module:Principal", 0, ClsSQL.ErrorDescription, mySQL, True)
                Exit Function
            End If

            If IsNothing(tmpRS) = False Then
                If tmpRS.HasRows = True Then
                    myCmb.Text = "< Seleccionar Executante >"
                    Fill_cmbExecutante = True
                    While tmpRS.Read()
                        myStr = ""
                        ' Users with a null NOME are skipped entirely rather than shown blank.
                        If Not IsDBNull(tmpRS.Item("NOME")) Then
                            myStr = Trim(M_Cifrar.Cifrar(CStr(tmpRS.Item("NOME")), False))
                            myCmb.Items.Add(New ValueDescriptionPair(tmpRS.Item("P_IDPESSOA"), myStr))
                        End If
                    End While
                End If
            End If

        Catch ex As Exception
            Call M_Log.ProcessError("Fill_cmbExecutante Principal", 0, ex.Message, ex.ToString(), True)
            ClsSQL.SqlCloseConnection()
            ClsSQL = Nothing
        Finally
            If Not ClsSQL Is Nothing Then ClsSQL.SqlCloseConnection()
            ClsSQL = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Fills the combo with clients filtered by IDPARENT and CONTENCIOSO, and returns True once at
    ''' least one row is read.
    ''' </summary>
    Public Function Fill_cmbClientes(ByRef myCmb As ComboBox, ByVal IDPARENT As Long, ByVal CONTENCIOSO As Int32, Optional Order As Integer = 0) As Boolean
        Fill_cmbClientes = False
        Dim Server_106 As Boolean = False
        Dim tmpNum As String

        tmpRS = Nothing
        myCmb.Items.Clear()

        Server_106 = DefGerais_Server_106()
        Try
            ClsSQL = New cSQL
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            mySQL = ""

            ' With the setting on, IDPARENT and CONTENCIOSO filter the list as well. Only clients
            ' with at least one folder that are not in HISTORIC are returned.
            If Server_106 = True Then
                mySQL = "SELECT DISTINCT CLIENTES.ID_CLIENTE AS CLI_IDCLIENTE, NOME, CLIENTES.NUMERO AS CLI_NUMERO " & _
                    "FROM CLIENTES WITH (NOLOCK) INNER JOIN PESSOAS (NOLOCK) ON CLIENTES.ID_PESSOA=PESSOAS.ID_PESSOA " & _
                    "INNER JOIN PASTAS ON CLIENTES.ID_CLIENTE=PASTAS.ID_CLIENTE " & _
                    "WHERE CLIENTES.ID_CLIENTE NOT IN (SELECT ID_CLIENTE FROM HISTORIC WHERE ID_CLIENTE>0)" & _
                    " AND (CLIENTES.CONTENCIOSO = " & CStr(CONTENCIOSO) & ") AND (CLIENTES.ID_PARENT = " & CStr(IDPARENT) & ")"
            Else
                ' Like the other branch, this requires at least one folder through the PASTAS
                ' join. Blocked clients are kept only when their ID_BLOQUE belongs to a block of
                ' type R, RW or RWD.
                mySQL = "SELECT DISTINCT CLIENTES.ID_CLIENTE AS CLI_IDCLIENTE,CLIENTES.NUMERO AS CLI_NUMERO, NOME, " & _
                        "CLIENTES.ID_BLOQUE AS CLI_IDBLOQUE, CLIENTES.ID_ADV " & _
                        " FROM CLIENTES  INNER JOIN PESSOAS ON CLIENTES.ID_PESSOA=PESSOAS.ID_PESSOA INNER JOIN PASTAS ON CLIENTES.ID_CLIENTE=PASTAS.ID_CLIENTE WHERE"

                mySQL &= " (CLIENTES.CONTENCIOSO = " & CStr(CONTENCIOSO) & ") AND (CLIENTES.ID_PARENT = " & CStr(IDPARENT) & ")"
                mySQL &= " AND CLIENTES.ID_CLIENTE NOT IN (SELECT ID_CLIENTE FROM HISTORIC WHERE ID_CLIENTE>0) " & _
                        "AND " & _
                        " (CLIENTES.ID_BLOQUE = 0 OR  CLIENTES.ID_BLOQUE in " & _
                        "(select BLOQUEIO.ID_BLOQUE from BLOQUEIO where bloqueio.tipo in ('R','RW','RWD') ) ) "
            End If

            ' The "< Seleccionar >" item with value 0 is added before the query runs, so it is
            ' present even when the query fails or returns nothing.
            myStr = "< Seleccionar >"
            myCmb.Text = myStr
            Dim tmpStr(0) As String
            myCmb.Items.Add(New ValueDescriptionPair(0, myStr))

            tmpRS = ClsSQL.JExecuteSQL(mySQL, True, False)

            If Not ClsSQL.ErrorDescription = "" Then
                Call M_Log.ProcessError("Fill_cmbClientes Module:Principal", 0, ClsSQL.ErrorDescription, mySQL, True)
                Exit Function
            End If


            If IsNothing(tmpRS) = False Then
                If tmpRS.HasRows = True Then
                    ' The combo is enabled only when rows exist; it is never disabled here, so an
                    ' empty result leaves its Enabled state unchanged.
                    myCmb.Enabled = True
                    While tmpRS.Read()
                        Fill_cmbClientes = True
                        myStr = ""
                        Dim tmpNome As String = ""
                        tmpNum = ""
                        ' A null NOME or number becomes an empty part. With Order 0, NOME null and
                        ' number "120", the text is " - 120"; any nonzero Order puts the number
                        ' first.
                        If Not IsDBNull(tmpRS.Item("NOME")) Then
                            tmpNome = Trim(M_Cifrar.Cifrar(tmpRS.Item("NOME").ToString(), False))
                        End If

                        If Not IsDBNull(tmpRS.Item("CLI_NUMERO")) Then
                            tmpNum = Trim(tmpRS.Item("CLI_NUMERO").ToString())
                        End If

                        If Order = 0 Then
                            myStr = tmpNome & " - " & tmpNum
                        Else
                            myStr = tmpNum & " - " & tmpNome
                        End If
                        Dim X As Long = 0
                        ' CLng makes the item value a Long, so selected values compare as numbers.
                        X = CLng(tmpRS.Item("CLI_IDCLIENTE"))
                        myCmb.Items.Add(New ValueDescriptionPair(X, myStr))
                    End While

                End If
            End If


        Catch ex As Exception
            Call M_Log.ProcessError("CarregaClientes Principal", 0, ex.Message, ex.ToString(), True)
            ClsSQL.SqlCloseConnection()
            ClsSQL = Nothing
        Finally
            If Not ClsSQL Is Nothing Then ClsSQL.SqlCloseConnection()
            ClsSQL = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Loads the folders of one client, excluding folders in HISTORIC. The placeholder item and
    ''' True result appear only when at least one folder row is read.
    ''' </summary>
    Public Function CarregaPastas(ByRef myCmb As ComboBox, ByVal myIdCliente As Integer, Optional ByVal OrdenaNome As Boolean = False, Optional ByVal OrdenaNumero As Boolean = False) As Boolean
        ' This local variable shadows the module-wide ClsSQL, so the reset done inside
        ' DefGerais_Server_106 does not affect this helper.
        Dim ClsSQL As cSQL
        CarregaPastas = False
        ClsSQL = New cSQL

        myCmb.Items.Clear()
        tmpRS = Nothing

        Dim Pastas_n As Integer = 0

        Try
            Dim Server_106 As Boolean = DefGerais_Server_106() 'Integração com o Server: USA SIGNAL REST API

            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

            If Server_106 = True Then
                ' With the setting on, the client and HISTORIC conditions sit in the join's ON
                ' clause and no block check is made.
                mySQL = "SELECT PASTAS.NUMERO as PASTAS_NUMERO, DES, PASTAS.ID_PASTA  AS PASTAS_IDPASTA FROM PASTAS WITH (NOLOCK)  " & _
                "INNER JOIN CLIENTES ON PASTAS.ID_CLIENTE=CLIENTES.ID_CLIENTE  AND PASTAS.ID_PASTA NOT IN (SELECT ID_PASTA FROM HISTORIC WHERE ID_PASTA>0) and (PASTAS.ID_CLIENTE = " & CStr(myIdCliente) & ")"
            Else
                ' Without the setting, only unblocked folders or folders whose block type is R, RW
                ' or RWD are listed.
                mySQL = "SELECT PASTAS.NUMERO as PASTAS_NUMERO, DES, PASTAS.ID_PASTA  AS PASTAS_IDPASTA FROM PASTAS WITH (NOLOCK)  " & _
               "INNER JOIN CLIENTES ON PASTAS.ID_CLIENTE=CLIENTES.ID_CLIENTE  WHERE (PASTAS.ID_CLIENTE = " & CStr(myIdCliente) & ") AND (PASTAS.ID_BLOQUE=0 OR PASTAS.ID_BLOQUE in (select bloqueio.id_bloque from bloqueio where BLOQUEIO.TIPO IN ('R','RW','RWD') )  )   AND PASTAS.ID_PASTA NOT IN (SELECT ID_PASTA FROM HISTORIC WHERE ID_PASTA>0)"
            End If

            tmpRS = ClsSQL.JExecuteSQL(mySQL, True, False)
            If Not ClsSQL.ErrorDescription = "" Then
                Call M_Log.ProcessError("CarregaPastas Module:Principal", 0, ClsSQL.ErrorDescription, mySQL, True)
                Exit Function
            End If


            If IsNothing(tmpRS) = False Then
                While tmpRS.Read()
                    If tmpRS.HasRows = True Then
                        Pastas_n += 1
                        ' The "< Seleccionar Pasta >" item with value 0 is added just before the
                        ' first folder, so an empty result leaves the combo with no items.
                        If Pastas_n = 1 Then
                            myStr = "< Seleccionar Pasta >"
                            myCmb.Items.Add(New ValueDescriptionPair(0, myStr))
                        End If

                        CarregaPastas = True
                        myStr = ""
                        ' With OrdenaNome, DES comes first, for example "Contrato - 0042";
                        ' otherwise the number comes first. CStr on a null DES throws, and the
                        ' Catch keeps whatever items were added so far.
                        If OrdenaNome = True Then
                            myStr = Trim(CStr(tmpRS.Item("DES"))) & " - " & Trim(CStr(tmpRS.Item("PASTAS_NUMERO")))
                        Else
                            myStr = Trim(CStr(tmpRS.Item("PASTAS_NUMERO"))) & " - " & Trim(CStr(tmpRS.Item("DES")))
                        End If
                        myCmb.Items.Add(New ValueDescriptionPair(tmpRS.Item("PASTAS_IDPASTA"), myStr))
                    End If
                End While
            End If

        Catch ex As Exception
            Call M_Log.ProcessError("CarregaPastas Principal", 0, ex.Message, ex.ToString(), True)
        Finally
            ' Unlike the other loaders, this ends through JEndExecuteSQL with the reader. It runs
            ' on every exit path, including the early Exit Function after a query error.
            ClsSQL.JEndExecuteSQL(tmpRS)
            ClsSQL = Nothing
        End Try

    End Function

End Module
