Imports System.IO
Imports System.Windows.Forms
Imports System.Drawing

Imports Microsoft.Office.Core
Imports Outlook = Microsoft.Office.Interop.Outlook

Imports Selnefen.MileVex
Imports Selnefen.MileVex.JEmails
Imports Selnefen.MileVex.ValdeRiaLog

Partial Public NotInheritable Class PribeTec

#Region "SUB NewForms"
    ''' <summary>
    ''' Startup order matters: properties are loaded and Login_OK cleared first, then myApp is set,
    ''' because ConnectDB takes myApp. The ActiveExplorer is read last, and the entrance and exit
    ''' rule flags are decided only when an explorer exists. Any exception is logged, so startup
    ''' stops at the failing step and the fields after it keep the values they already had.
    ''' </summary>
    Private Sub PribeTec_Startup(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Startup
        Try
            '*** Inicializa dados

            Fill_ProgramProperties()

            ' Login_OK starts False here. Within this class it is set to True only in
            ' BuildTopMenu, when the user holds privilege 13. Explorer_Activate re-enables the
            ' buttons only when Login_OK is True.
            Login_OK = False

            '*** Define um objecto multi-uso como o Add-In
            myApp = Application

            '*** DB 
            ProcessError("MileVexEmails_Startup", 0, "StarUp -" & myApp.ToString, "", True)
            ' This must come after the myApp assignment above, since ConnectDB receives myApp.
            ConnectDB(myApp)

            '*** Tenta obter a explorer 
            ProcessError("MileVexEmails_Startup", 0, "ActiveExplorer", "", True)
            ' Explorer is the object whose Activate event is handled by Explorer_Activate.
            ' Assigning it here is what connects that handler. If Outlook has no active window,
            ' this is Nothing and Activate never fires.
            Explorer = myApp.ActiveExplorer

            ' When there is no explorer, the two rule flags are not touched in this branch. The
            ' only step taken is logging.
            If (Explorer Is Nothing) Then
                ProcessError("MileVexEmails_Startup", 0, "ActiveExplorer = NOTHING", "", True)
            Else
                ProcessError("MileVexEmails_Startup", 0, "ActiveExplorer - OK", "", True)

                ' Both flags are cleared before they are evaluated. A user id of 0 or less leaves
                ' them False, and then Application_ItemSend and Application_NewMailEx both return
                ' without doing anything.
                myCheckRulesOnEntrance = False
                myCheckRulesOnExit = False

                If ID_UTILIZADOR_CORRENTE > 0 Then

                    ' Each flag is set from its own per-user check. A user can have rules checked
                    ' on incoming mail, on outgoing mail, on both, or on neither.
                    If CheckRulesOnEntrance(ID_UTILIZADOR_CORRENTE) = True Then
                        myCheckRulesOnEntrance = True
                    End If

                    If CheckRulesOnExit(ID_UTILIZADOR_CORRENTE) = True Then
                        myCheckRulesOnExit = True
                    End If

                End If

            End If


        Catch myError As Exception
            '*** guarda em log
            ValdeRiaLog.M_Log.ProcessError("MileVexEmails_Startup", 0, myError.Message, myError.ToString, True)
        End Try
    End Sub
#End Region

#Region "SUB BuildTopMenu"
    ''' <summary>
    ''' Builds the "MileVex" popup on the active menu bar with seven buttons, adds one icon button
    ''' to the "Standard" command bar, and adds a "DB CNN KO" caption when the connection failed. It
    ''' then disables every feature button unless the user id is positive and privilege 13 is held.
    ''' The Login button is never disabled, so the user can always identify. If myApp.ActiveExplorer
    ''' is Nothing, the exception is logged and no menu is built.
    ''' </summary>
    Public Sub BuildTopMenu()
        Try

            ProcessError("BuildTopMenu", 0, "BuildTopMenu", "", True)

            ' _menuBar is kept so the "DB CNN KO" caption can be added directly to the menu bar
            ' further down.
            _menuBar = myApp.ActiveExplorer.CommandBars.ActiveMenuBar

            ' The fifth argument (Temporary = True) makes Office drop the popup when the
            ' application closes. RemoveTopMenu also deletes it explicitly on shutdown.
            _topMenu = _menuBar.Controls.Add(MsoControlType.msoControlPopup, , , , True)

            _topMenu.Caption = "MileVex"
            _topMenu.Visible = True
            _topMenu.TooltipText = "Operações de interacção entre o Outlook e o MileVex"

            ' Each button field is passed ByRef and receives the new control. Those fields are the
            ' ones the Click handlers below are bound to with Handles, so this assignment is what
            ' attaches each handler.
            BuildMenuOption(_topMenu, Login, "Login", "Identificação do Utilizador", My.Resources.tools16x16, MsoButtonStyle.msoButtonIconAndCaption)
            BuildMenuOption(_topMenu, ClassificaEmail, "Classificar Email", "Classificar email do Outlook para o MileVex", My.Resources.classificar_email_16x16, MsoButtonStyle.msoButtonIconAndCaption)
            BuildMenuOption(_topMenu, ClassificaEmailFiltro, "Classificar Email - Filtro", "Classificação de email do Outlook para o MileVex", My.Resources.classificar_email_16x16, MsoButtonStyle.msoButtonIconAndCaption)
            BuildMenuOption(_topMenu, RegrasEmail, "Regras", "Criar Regras de classificação automática no MileVex para emails recebidos", My.Resources.regras_16x16, MsoButtonStyle.msoButtonIconAndCaption)
            ' The final True sets BeginGroup, which draws a separator above this button. The same
            ' applies to "Emails Classificados".
            BuildMenuOption(_topMenu, TarefasCalendarioEmail, "Nova Tarefa - Calendário", "Criar Tarefas no Outlook que fiquem lançadas no MileVex e no Calendário de ambos os programas", My.Resources.calendario_16x16, MsoButtonStyle.msoButtonIconAndCaption, True)
            BuildMenuOption(_topMenu, SharedCalendar, "Calendário Partilhado", "Acesso ao Calendário Partilhado com filtro por Executante", My.Resources.partilhar_calendario_16x16, MsoButtonStyle.msoButtonIconAndCaption)
            BuildMenuOption(_topMenu, EmailsClassificados, "Emails Classificados", "Consulta de Emails Classificados para o MileVex", My.Resources.consultar_16x16, MsoButtonStyle.msoButtonIconAndCaption, True)

            '***** toolbar button
            For Each _toolBar In Application.ActiveExplorer.CommandBars
                If TypeOf _toolBar Is CommandBar Then
                    If _toolBar.Name = "Standard" Then Exit For
                End If
            Next

            ' The toolbar button shows only an icon (msoButtonIcon), so the caption here appears
            ' as its accessible name. Its click opens the same form as the menu's "Classificar
            ' Email".
            BuildMenuOption(_toolBar, ToolBarClassificaEmailBtn, "MileVex - Classificar Email", "MileVex - Classificar email recebido", My.Resources.classificar_email_16x16, MsoButtonStyle.msoButtonIcon, True)

            ' When the connection test failed, a caption-only control is added to the menu bar
            ' itself, outside the popup. It acts as a visible warning, and it has no handler of
            ' its own.
            If PP.ConnectionOK = False Then
                BuildMenuOption(_menuBar, ToolBarInfoDB, "DB CNN KO", "", My.Resources.JG, MsoButtonStyle.msoButtonCaption, True)
            End If

            Dim vTemPrivilegio13 As Boolean = False

            ProcessError("BuildTopMenu", 0, "VERIFICAR PRIVILÉGIOS - ID_UTILIZADOR_CORRENTE=" & ID_UTILIZADOR_CORRENTE, "", True)
            If (ID_UTILIZADOR_CORRENTE > 0) Then

                ' Privilege 13 is the single gate for all email features. Login_OK is raised only
                ' when it is held.
                vTemPrivilegio13 = TemPrivilegio(ID_UTILIZADOR_CORRENTE, 13)

                If vTemPrivilegio13 = True Then
                    Login_OK = True
                End If

                ProcessError("BuildTopMenu", 0, "priv13=" & vTemPrivilegio13, "", True)
            End If

            ' This covers three cases. With id 0, the buttons are disabled and "não identificado"
            ' is logged. With id 5 and no privilege 13, the buttons are disabled and the "Priv13"
            ' message is logged with user (5). With a negative id, neither check above runs,
            ' vTemPrivilegio13 stays False, and the "Priv13" message is logged with that negative
            ' id.
            If (ID_UTILIZADOR_CORRENTE = 0) Or vTemPrivilegio13 = False Then

                '*** Desabilita botões se NÃO tiver privilégio
                ClassificaEmail.Enabled = False
                ClassificaEmailFiltro.Enabled = False
                RegrasEmail.Enabled = False
                TarefasCalendarioEmail.Enabled = False
                ' BuildTopMenu does not create ExportarContactos, so the field can be Nothing and
                ' must be tested before it is used.
                If (ExportarContactos Is Nothing) = False Then
                    ExportarContactos.Enabled = False
                End If
                SharedCalendar.Enabled = False
                ToolBarClassificaEmailBtn.Enabled = False
                EmailsClassificados.Enabled = False

                If (ID_UTILIZADOR_CORRENTE = 0) Then
                    ProcessError("BuildTopMenu", 0, "Utilizador MileVex não identificado", "", True)
                ElseIf vTemPrivilegio13 = False Then
                    ProcessError("BuildTopMenu", 0, "Utilizador MileVex sem acesso a emails. Privilégio não atribuido (Priv13). user (" & ID_UTILIZADOR_CORRENTE & ")", "", True)
                End If

            End If


        Catch myError As Exception
            '*** guarda em log
            ValdeRiaLog.M_Log.ProcessError("BuildTopMenu", 0, myError.Message, myError.ToString, True)
        End Try
    End Sub

    ''' <summary>
    ''' Creates one temporary button on theCommandBar and configures it. The bar is typed Object and
    ''' accessed late-bound, so a popup, menu bar or toolbar all work. The new control is handed
    ''' back through the ByRef theCommandBarButton. If Add fails, the error is logged and the
    ''' caller's field keeps its previous value, usually Nothing.
    ''' </summary>
    Public Sub BuildMenuOption(ByVal theCommandBar As Object,
                               ByRef theCommandBarButton As CommandBarButton,
                               ByVal theCaption As String,
                               ByVal theTooltip As String,
                               ByRef theBitmap As Bitmap,
                               Optional ByVal theStyle As MsoButtonStyle = MsoButtonStyle.msoButtonIconAndCaption,
                               Optional ByVal theBeginGroup As Boolean = False
                              )
        Try

            ' Type.Missing leaves Id, Parameter and Before at their defaults, so the button is
            ' appended at the end of the bar. The last argument makes it temporary.
            theCommandBarButton = theCommandBar.Controls.Add(MsoControlType.msoControlButton, Type.Missing, Type.Missing, Type.Missing, True)

            theCommandBarButton.Caption = theCaption
            theCommandBarButton.Visible = True
            theCommandBarButton.Enabled = True
            theCommandBarButton.TooltipText = theTooltip
            theCommandBarButton.Style = theStyle
            theCommandBarButton.BeginGroup = theBeginGroup

            ' The icon is optional. A Nothing bitmap leaves the button without a picture.
            If (theBitmap Is Nothing) = False Then
                ' Picture is a property passed ByRef. VB copies the converted IPictureDisp back
                ' into the property after LoadImage2Picture returns, which is how the icon gets
                ' applied.
                LoadImage2Picture(theCommandBarButton.Picture, theBitmap)
            End If

        Catch myError As Exception
            '*** guarda em log
            ValdeRiaLog.M_Log.ProcessError("BuildMenuOption", 0, myError.Message, myError.ToString, True)
        End Try
    End Sub

#End Region

#Region "SUB Shutdown"
    ''' <summary>
    ''' Cleanup runs only while myExplorer_Closed is False. When it is True, the whole block is
    ''' skipped. The order is fixed: the DB is disconnected, then the menu controls are deleted
    ''' while the Outlook COM objects are still usable, then Outlook is quit and its reference
    ''' released.
    ''' </summary>
    Private Sub PribeTec_Shutdown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shutdown

        If myExplorer_Closed = False Then
            Try
                DisconnectDB()
                RemoveTopMenu()

                '***** close processes
                myApp.quit()
                Runtime.InteropServices.Marshal.ReleaseComObject(myApp)
                ' Collecting and then waiting for finalizers lets the runtime callable wrappers of
                ' leftover COM references release their objects.
                GC.Collect()
                GC.WaitForPendingFinalizers()
            Catch myError As Exception
                '*** guarda em log
                ValdeRiaLog.M_Log.ProcessError("Explorer_Close", 0, myError.Message, myError.ToString, True)
            End Try
        End If

    End Sub
#End Region

#Region "SUB RemoveTopMenu"
    ''' <summary>
    ''' Deleting _topMenu also removes the buttons created inside it. The toolbar button lives on a
    ''' different bar, so it has to be deleted separately. Errors here are shown in a message box
    ''' instead of being written to the log.
    ''' </summary>
    Private Sub RemoveTopMenu()
        Try

            If (_topMenu Is Nothing) = False Then
                _topMenu.Delete()
            End If

            If (ToolBarClassificaEmailBtn Is Nothing) = False Then
                ToolBarClassificaEmailBtn.Delete()
            End If

        Catch theError As System.Exception
            MessageBox.Show(theError.Message)
        End Try
    End Sub
#End Region

#Region "SUB Form Call"
    ''' <summary>
    ''' Every click creates a new, non-modal form instance. Show returns at once, and Refresh forces
    ''' the first paint immediately.
    ''' </summary>
    Private Sub ClassificaEmail_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles ClassificaEmail.Click
        Try

            '*** Acesso ao modulo de classificação de Email a enviar

            Dim vWinForm_ClassificaMensagem As New WinForm_ClassificarEmail
            vWinForm_ClassificaMensagem.Show()
            vWinForm_ClassificaMensagem.Refresh()

        Catch myError As Exception
            '*** guarda em log
            ValdeRiaLog.M_Log.ProcessError("ClassificaEmail_Click", 0, myError.Message, myError.ToString, True)
        End Try
    End Sub

    Private Sub ClassificaEmailFiltro_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles ClassificaEmailFiltro.Click
        Try

            '*** Acesso ao modulo de classificação de Email a enviar

            Dim vWinForm_ClassificaEmailFiltro As New WinForm_ClassificaEmailFiltro
            vWinForm_ClassificaEmailFiltro.Show()
            vWinForm_ClassificaEmailFiltro.Refresh()

        Catch myError As Exception
            '*** guarda em log
            ValdeRiaLog.M_Log.ProcessError("ClassificaEmailFiltro_Click", 0, myError.Message, myError.ToString, True)
        End Try
    End Sub

    ''' <summary>
    ''' This is the toolbar counterpart of ClassificaEmail_Click and opens the same classification
    ''' form.
    ''' </summary>
    Private Sub toolBarClassificaEmailBtn_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles ToolBarClassificaEmailBtn.Click
        Try

            '*** Acesso ao modulo de classificação de Email a enviar

            Dim vWinForm_ClassificaMensagem As New WinForm_ClassificarEmail
            vWinForm_ClassificaMensagem.Show()
            vWinForm_ClassificaMensagem.Refresh()

        Catch myError As Exception
            '*** guarda em log
            ValdeRiaLog.M_Log.ProcessError("toolBarClassificaEmailBtn_Click", 0, myError.Message, myError.ToString, True)
        End Try
    End Sub

    ''' <summary>
    ''' This click only delegates to TrataFeriados. BuildTopMenu does not create the FeriadosJG
    ''' button.
    ''' </summary>
    Private Sub FeriadosJG_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles FeriadosJG.Click
        Try

            '*** tratamento de FERIADOS DAS COMARCAS MILEVEX

            TrataFeriados()

        Catch myError As Exception
            '*** guarda em log
            ValdeRiaLog.M_Log.ProcessError("FeriadosJG_Click", 0, myError.Message, myError.ToString, True)
        End Try
    End Sub

    ''' <summary>
    ''' The rules form is opened non-modally, like the other menu forms.
    ''' </summary>
    Private Sub RegrasEmail_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles RegrasEmail.Click
        Try

            '*** Acesso ao modulo para Definição de Regras de Classificação automáticas de emails recebidos

            Dim myForm As New WinForm_Rule
            myForm.Show()
            myForm.Refresh()


        Catch myError As Exception
            '*** guarda em log
            ValdeRiaLog.M_Log.ProcessError("RegrasEmail_Click", 0, myError.Message, myError.ToString, True)
        End Try
    End Sub


    Private Sub TarefasCalendarioEmail_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles TarefasCalendarioEmail.Click
        Try

            '*** Acesso ao Modulo de criação de Tarefas de Email a enviar

            Dim vWinForm_Task As New WinForm_Task
            vWinForm_Task.Show()
            vWinForm_Task.Refresh()

        Catch myError As Exception
            '*** guarda em log
            ValdeRiaLog.M_Log.ProcessError("TarefasCalendarioEmail_Click", 0, myError.Message, myError.ToString, True)
        End Try
    End Sub
#End Region

#Region "Application_ItemSend"

    '************************************************************************
    '*** Se Email enviado corresponder a uma Regra de classificação      ***
    '*** -> classifica no MileVex (Diligência, Documentos e Mensagem)   ***
    '************************************************************************

    Private Sub Application_ItemSend(ByVal Item As Object, ByRef Cancel As Boolean) Handles Application.ItemSend

        ' The handler runs for every outgoing item. It tries each exit rule in myArrayIdRegra in
        ' turn, from index 1. When a rule matches, it obtains a task id (myIdDet), records the
        ' email, its recipients, its attachments, the .msg file and the encrypted body, and then
        ' stops after that first rule. It returns at once for a Nothing item, when no user is
        ' identified, or when exit rules are disabled.
        Dim r As Long
        Dim myItemAddress As String
        Dim myItemCcAddress As String
        Dim vAddrEmail As String
        Dim myIdDet As Long = 0

        Dim i As Object
        Dim n As Object
        Dim myNomeDoc As String
        Dim myExtensao As String
        Dim myMainString As String
        Dim mySecondString As String
        Dim myFullPath As String
        Dim myDataHoje As String

        Dim vMessage As String

        ' The topic is cleared first so a send that stops early never reuses the previous item's
        ' subject.
        myItemConversationTopic = ""

        If (Item Is Nothing) = True Then
            Exit Sub
        End If

        If ID_UTILIZADOR_CORRENTE = 0 Then
            Exit Sub
        End If

        If myCheckRulesOnExit = False Then
            Exit Sub
        End If

        '*** Loop em todos os Rules...
        '*** para verificar se existe alguma... (pelo endereço de Email para onde foi enviado)

        For r = 1 To UBound(myArrayIdRegra)

            ' Item is late-bound, so any item without ConversationTopic raises here. This handler
            ' has no Try block, so that exception is not caught in this method.
            myItemConversationTopic = Item.conversationtopic.ToString

            ' SearchCriteriaFor loads the rule into the myTag* fields that the recipient scan
            ' below reads. They include the item type, the three match strings, the process and
            ' folder ids, and the creation and association flags.
            SearchCriteriaFor(myArrayIdRegra(r))

            Dim myRecips As Outlook.Recipients = Item.Recipients
            myItemAddress = ""
            myItemCcAddress = ""
            ' Recipient types follow OlMailRecipientType: 0 is the originator, 1 is To, 2 is Cc
            ' and 3 is Bcc. Rules with myTagItemType 2 are tested against To addresses and rules
            ' with 3 against Cc. The variable names are the reverse of their contents:
            ' myItemCcAddress holds the To address and myItemAddress holds the Cc address.
            For Each myRecip As Outlook.Recipient In myRecips
                If (myRecip.Type = 0) Then
                    vAddrEmail = myRecip.Address
                End If
                If (myRecip.Type = 1) Then '*** Para

                    myItemCcAddress = myRecip.Address

                    If (myTagItemType = 2) Then
                        myItemCcAddress = Trim(myItemCcAddress)

                        If myTagEmailDe <> "" Then
                            If myItemCcAddress = myTagEmailDe Then
                                myIDPROC = myTagIdProc
                                myIDPASTA = myTagIdPasta

                                ' A match counts only when it gives a positive process or folder
                                ' id. Exit For leaves the recipient loop and stops scanning
                                ' recipients.
                                If (myIDPROC > 0) Or (myIDPASTA > 0) Then
                                    Exit For
                                End If

                            End If
                        ElseIf myTagEmailDeDomain <> "" Then
                            ProcessError("Application_ItemSend", 0, "Email Domain " & myTagEmailDeDomain, "", True)
                            If InStr(myItemCcAddress, myTagEmailDeDomain, CompareMethod.Text) > 0 Then
                                ProcessError("Application_ItemSend", 0, myItemCcAddress & "->" & myTagEmailDeDomain, "", True)

                                myIDPROC = myTagIdProc
                                ProcessError("Application_ItemSend", 0, "ID_PROC=" & myTagIdProc, "", True)

                                myIDPASTA = myTagIdPasta
                                ProcessError("Application_ItemSend", 0, "ID_PASTA=" & myTagIdPasta, "", True)

                                If (myIDPROC > 0) Or (myIDPASTA > 0) Then
                                    ProcessError("Application_ItemSend", 0, "PASSO SEGUINTE -> GRAVAR EMAIL E DILIGÊNCIA", "", True)
                                    Exit For
                                End If

                            End If
                        ElseIf myTagEmailDeUser <> "" Then
                            If InStr(myItemCcAddress, myTagEmailDeUser, CompareMethod.Text) > 0 Then
                                myIDPROC = myTagIdProc
                                myIDPASTA = myTagIdPasta

                                If (myIDPROC > 0) Or (myIDPASTA > 0) Then
                                    Exit For
                                End If

                            End If

                        End If
                    End If
                End If
                If (myRecip.Type = 2) Then '*** Cc
                    myItemAddress = myRecip.Address

                    If (myTagItemType = 3) Then

                        myItemAddress = Trim(myItemAddress)

                        If myTagEmailDe <> "" Then
                            If myItemAddress = myTagEmailDe Then
                                myIDPROC = myTagIdProc
                                myIDPASTA = myTagIdPasta

                                If (myIDPROC > 0) Or (myIDPASTA > 0) Then
                                    Exit For
                                End If

                            End If
                        ElseIf myTagEmailDeDomain <> "" Then
                            If InStr(myItemAddress, myTagEmailDeDomain, CompareMethod.Text) > 0 Then
                                myIDPROC = myTagIdProc
                                myIDPASTA = myTagIdPasta

                                If (myIDPROC > 0) Or (myIDPASTA > 0) Then
                                    Exit For
                                End If

                            End If
                        ElseIf myTagEmailDeUser <> "" Then
                            If InStr(myItemAddress, myTagEmailDeUser, CompareMethod.Text) > 0 Then
                                myIDPROC = myTagIdProc
                                myIDPASTA = myTagIdPasta

                                If (myIDPROC > 0) Or (myIDPASTA > 0) Then
                                    Exit For
                                End If
                            End If
                        End If

                    End If
                End If

            Next

            ' With no process and no folder found, this rule is abandoned and the next rule is
            ' tried.
            If (myIDPROC = 0) And (myIDPASTA = 0) Then
                Continue For
            End If

            '***
            '### CRIA TAREFA / Diligência
            '### Associa a DILIGENCIA EXISTENTE

            If myTagItemSentDuration = 1 Then
                '*** tem de apresentar a interface com a opção da duração 
                ProcessError("Application_ItemSend", 0, "tem duração -> chama WinForm_Duration", "", True)
                Dim myForm As New WinForm_Duration
                myForm.ShowDialog()
                myForm.Refresh()
            End If

            Dim myReceivedtime As Date = Now()
            Dim vAno As Integer = 0
            Dim vMes As Integer = 0
            Dim vDia As Integer = 0
            Dim vHoras As Integer = 0
            Dim vMinutos As Integer = 0
            Dim vSegundos As Integer = 0

            vAno = myReceivedtime.Year
            vMes = myReceivedtime.Month
            vDia = myReceivedtime.Day
            vHoras = myReceivedtime.Hour
            vMinutos = myReceivedtime.Minute
            vSegundos = myReceivedtime.Second

            Dim vData As String = ""
            ' This builds a 14-digit stamp in yyyyMMddHHmmss form. For example, 7 March 2021 at
            ' 09:05:04 gives "20210307090504". The stamp identifies the record in
            ' Grava_EmailClassificado and GravaEmailRule.
            vData = Format(vAno, "0000") & Format(vMes, "00") & Format(vDia, "00") & Format(vHoras, "00") & Format(vMinutos, "00") & Format(vSegundos, "00")

            If myIDPROC > 0 Then


                ' Creation takes priority over association. The fourth argument of
                ' Grava_EmailClassificado is False for a process and True for a folder.
                If myTagCriaDiligencia = 1 Then
                    '*** Cria Tarefa
                    '*** Vai buscar IdDet quando faz Gravação do documento 
                    '*** Associa Tarefa criada com a Tarefa Efectiva já criada

                    myIdDet = Grava_EmailClassificado(myIDPROC, myItemConversationTopic, vData, False, 0, 0, 0)

                ElseIf myTagAssociaDiligencia = 1 Then

                    myIdDet = GetIdDet_DiligenciaExistente(0, myIDPROC)

                End If

            End If

            ' The folder branch runs after the process branch. When both ids are positive, its
            ' myIdDet replaces the one obtained from the process.
            If myIDPASTA > 0 Then
                If myTagCriaDiligencia = 1 Then

                    ProcessError("Application_ItemSend", 0, "Criar tarefa", "", True)

                    myIdDet = Grava_EmailClassificado(myIDPASTA, myItemConversationTopic, vData, True, 0, 0, 0)

                ElseIf myTagAssociaDiligencia = 1 Then

                    myIdDet = GetIdDet_DiligenciaExistente(myIDPASTA, 0)

                End If
            End If

            ' Everything below depends on a positive myIdDet. Without one, the rule is skipped
            ' without writing anything. The inserts that follow all key on myIdEmailRule.
            If myIdDet > 0 Then
                GravaEmailRule(myIdDet, vData, "", Trim(myItemConversationTopic), "", 1)
            Else
                Continue For
            End If

            '*** Associação dos destinatários (Para, Cc e CcOculta) para DE_PARA
            For i = 1 To Item.Recipients.Count
                If (Trim(Item.Recipients.Item(i).Address) <> "") Then
                    If (Item.Recipients.Item(i).Type = 1) Then '*** Para

                        Dim vEmail As String = ""
                        ' Exchange entries ("EX") carry an internal address. When GetExchangeUser
                        ' resolves, its PrimarySmtpAddress is stored instead. Otherwise the raw
                        ' Address is stored.
                        If (Item.Recipients.Item(i).AddressEntry.Type = "EX") AndAlso (Item.Recipients.Item(i).AddressEntry.GetExchangeUser() IsNot Nothing) Then
                            vEmail = Item.Recipients.Item(i).AddressEntry.GetExchangeUser().PrimarySmtpAddress
                        Else
                            vEmail = Item.Recipients.Item(i).Address
                        End If

                        GravaDeParaCcBcc(vEmail, 1, myIdEmailRule)

                    ElseIf (Item.Recipients.Item(i).Type = 2) Then '*** Cc

                        Dim vEmail As String = ""
                        If (Item.Recipients.Item(i).AddressEntry.Type = "EX") AndAlso (Item.Recipients.Item(i).AddressEntry.GetExchangeUser() IsNot Nothing) Then
                            vEmail = Item.Recipients.Item(i).AddressEntry.GetExchangeUser().PrimarySmtpAddress
                        Else
                            vEmail = Item.Recipients.Item(i).Address
                        End If

                        GravaDeParaCcBcc(vEmail, 2, myIdEmailRule)

                    ElseIf (Item.Recipients.Item(i).Type = 3) Then '*** CcOculta

                        Dim vEmail As String = ""
                        If (Item.Recipients.Item(i).AddressEntry.Type = "EX") AndAlso (Item.Recipients.Item(i).AddressEntry.GetExchangeUser() IsNot Nothing) Then
                            vEmail = Item.Recipients.Item(i).AddressEntry.GetExchangeUser().PrimarySmtpAddress
                        Else
                            vEmail = Item.Recipients.Item(i).Address
                        End If

                        GravaDeParaCcBcc(vEmail, 3, myIdEmailRule)

                    End If
                End If
            Next

            '*** Cria os docs...
            If Item.Attachments.Count >= 1 Then

                '*** Cria directoria com data de dia
                Dim myPathX As String = ""

                ' PP.DocPath is concatenated directly, so it must end with a path separator. Files
                ' are grouped by year and month, for example DocPath & "2021\03".
                myPathX = PP.DocPath &
             Format(Year(Now()), "0000") & "\" &
             Format(Month(Now), "00")

                If Directory.Exists(myPathX) = False Then
                    Directory.CreateDirectory(myPathX)
                End If

                ' Attachments is 1-based, so the 0-based counter is shifted with n + 1 at every
                ' access.
                For n = 0 To Item.Attachments.Count - 1

                    idoc = 0
                    ' Each attachment gets its own ID_DOC. The file is saved under that number
                    ' with the original extension. For example, ID 1234 and "contrato.pdf" in
                    ' March 2021 give "2021\03\00001234.pdf".
                    idoc = JGetNextValue("DOC", "ID_DOC")

                    '*** nome do documento
                    myNomeDoc = Format(Year(Now), "0000") & "\" & Format(Month(Now), "00") & "\" & Item.Attachments.Item(n + 1).FileName
                    myExtensao = ""
                    myExtensao = Get_FileExtension(myNomeDoc)

                    mySecondString = ""
                    myMainString = Format(Year(Now), "0000") & "\" & Format(Month(Now), "00") & "\"
                    myMainString = myMainString & Format(idoc, "00000000") & "." & myExtensao

                    mySecondString = myMainString

                    '*** guarda documento original num diretório com a mesma extensão
                    Item.Attachments.Item(n + 1).SaveAsFile(PP.DocPath & mySecondString)

                    idVisual = 0

                    ClsSQL = New cSQL
                    ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

                    myDataHoje = ""
                    myDataHoje = Format(Year(Now), "0000") & "-" & Format(Month(Now), "00") & "-" & Format(Day(Now), "00")

                    mySQL = ""
                    ' FULLPath stores the path relative to PP.DocPath, while DES keeps the
                    ' original file name. Single quotes in the path are doubled by Replace, and in
                    ' the name by PreparaSQLString.
                    mySQL = "insert into DOC(ID_DOC,ID_DET,FULLPath,ID_VISUAL,DES,DATA,PADRAO,TRACKING,ID_DOC_FINAL,AUTO_TAGS,AUTO_OPENXML,KEYWORDS,ID_T_DOC) values(" & idoc & "," & myIdDet & ",'" & Replace(mySecondString, "'", "''") & "'," & idVisual & ",'" & PreparaSQLString(Item.Attachments.Item(n + 1).FileName) & "','" & myDataHoje & "',0,0,0,0,0,'',0)"

                    ClsSQL.JExecuteSQL(mySQL, True, False)

                    ' A failed insert is only logged, and processing continues with the next
                    ' statement and the next attachment.
                    If (ClsSQL.ErrorDescription <> "") Then

                        ProcessError("Application_ItemSend", 0, ClsSQL.ErrorDescription, mySQL, True)

                    End If

                    ClsSQL.SqlCloseConnection()

                    '*** grava Docs de Email

                    ClsSQL = New cSQL
                    ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

                    mySQL = ""
                    mySQL = "insert into R_DEMAIL(ID_EMAIL,ID_DOC) values(" & myIdEmailRule & "," & idoc & ")"
                    ClsSQL.JExecuteSQL(mySQL, True, False)

                    If (ClsSQL.ErrorDescription <> "") Then

                        ProcessError("Application_ItemSend", 0, ClsSQL.ErrorDescription, mySQL, True)

                    End If

                    ClsSQL.SqlCloseConnection()

                Next n
            End If

            myFullPath = ""
            myNomeDoc = Format(Year(Now), "0000") & "\" & Format(Month(Now), "00") & "\"

            myFullPath = PP.DocPath & myNomeDoc

            '*** verifica Directory
            If Directory.Exists(myFullPath) = False Then
                Directory.CreateDirectory(myFullPath)
            End If

            myDataHoje = ""
            myDataHoje = Format(Year(Now), "0000") & "-" & Format(Month(Now), "00") & "-" & Format(Day(Now), "00")

            '*** Get Next Doc of Doc Table
            idoc = 0
            ' A separate ID_DOC is drawn for the message itself. If JGetNextValue returns zero or
            ' less, no .msg file is saved or registered.
            idoc = JGetNextValue("DOC", "ID_DOC")

            If idoc > 0 Then

                '*** Nome Documento + Path
                myNomeDoc = myNomeDoc & Format(idoc, "00000000") & "." & "msg"

                myMainString = ""
                myMainString = PP.DocPath & myNomeDoc

                '*** guarda a mensagem com o nome composto agora, com a extensão
                Item.SaveAs(myMainString, Outlook.OlSaveAsType.olMSG)

                ClsSQL = New cSQL
                ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

                mySQL = ""
                mySQL = "insert into DOC(ID_DOC,ID_DET,FULLPath,ID_VISUAL,DES,DATA,PADRAO,TRACKING,ID_DOC_FINAL,AUTO_TAGS,AUTO_OPENXML,KEYWORDS,ID_T_DOC) values(" & idoc & "," & myIdDet & ",'" & myNomeDoc & "'," & 0 & ",'" & Trim(PreparaSQLString(Item.ConversationTopic.ToString())) & "','" & myDataHoje & "',0,0,0,0,0,'',0)"

                ClsSQL.JExecuteSQL(mySQL, True, False)

                If (ClsSQL.ErrorDescription <> "") Then

                    ProcessError("Application_ItemSend", 0, ClsSQL.ErrorDescription, mySQL, True)

                End If

                ClsSQL.SqlCloseConnection()

                '*** grava Docs de Email

                ClsSQL = New cSQL
                ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

                mySQL = ""
                mySQL = "insert into R_DEMAIL(ID_EMAIL,ID_DOC) values(" & myIdEmailRule & "," & idoc & ")"
                ClsSQL.JExecuteSQL(mySQL, True, False)

                If (ClsSQL.ErrorDescription <> "") Then

                    ProcessError("Application_ItemSend", 0, ClsSQL.ErrorDescription, mySQL, True)

                End If

                ClsSQL.SqlCloseConnection()

                '*** acrescenta nome Doc
                ClsSQL = New cSQL
                ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

                mySQL = ""
                ' The relative .msg path is written back onto the email record, so the saved
                ' message can be found from EMAILS.
                mySQL = "UPDATE EMAILS SET FULLPATH_MSG ='" & myNomeDoc & "' WHERE ID_EMAIL=" & myIdEmailRule

                ClsSQL.JExecuteSQL(mySQL, True, False)

                If (ClsSQL.ErrorDescription <> "") Then

                    ProcessError("Application_ItemSend", 0, ClsSQL.ErrorDescription, mySQL, True)

                End If

                ClsSQL.SqlCloseConnection()

            End If

            '*** grava Corpo de Email
            If Trim(Item.Body) <> "" Then

                vMessage = ""
                vMessage = Trim(Item.Body)
                ' Quotes are doubled before encryption, so the stored ciphertext is computed from
                ' the escaped text.
                vMessage = Replace(vMessage, "'", "''")

                '*** 2020.04.05 - Cifrar String de Corpo de Mensagem
                vMessage = Trim(Selnefen.MileVex.JEmails.M_Cifrar.Cifrar(vMessage, False))

                mySQL = "SELECT * FROM EMAILS WHERE ID_EMAIL=" & myIdEmailRule

                ' This overload selects the EMAILS row and writes vMessage into its MENSAGEM
                ' column. The connection is closed here only when the call returns 0.
                If ClsSQL.JExecuteSQL(mySQL, "EMAILS", "MENSAGEM", vMessage) = 0 Then
                    ClsSQL.SqlCloseConnection()
                End If


            End If

            ' Only the first rule that produced a task is applied, so a sent email is recorded at
            ' most once.
            If myIdDet > 0 Then
                Exit For
            End If
        Next

    End Sub

#End Region

#Region "Application_NewMailEx"
    ''' <summary>
    ''' NewMailEx delivers one comma-separated string of entry ids for a batch of new items. Each id
    ''' is resolved, and only mail items are passed to VerificaRules. Nothing runs unless entrance
    ''' rules were enabled at startup.
    ''' </summary>
    Private Sub Application_NewMailEx(ByVal EntryIDCollection As String) Handles Application.NewMailEx
        Try

            '********************************************************
            '*** Se Email recebido for verificado com o definido ***
            '*** Na janela do Programa                            ***
            '********************************************************

            Dim mItem As Outlook.MailItem

            If myCheckRulesOnEntrance = True Then

                Dim myDB As Object = Split(EntryIDCollection, ",")

                For xId As Integer = 0 To UBound(myDB)

                    ' TryCast gives Nothing for non-mail items, such as meeting requests or
                    ' delivery reports, and those are skipped.
                    mItem = TryCast(Application.Session.GetItemFromID(myDB(xId)), Outlook.MailItem)
                    If mItem Is Nothing Then Continue For

                    ' Both values are reset for each item, so nothing VerificaRules puts in them
                    ' carries over to the next item.
                    Dim vHOver As Integer = 0
                    Dim vEmailAcaoJudicial As String = ""

                    VerificaRules(mItem, vHOver, vEmailAcaoJudicial)

                Next

            End If

        Catch myError As Exception
            '*** guarda em log
            ValdeRiaLog.M_Log.ProcessError("PribeTec- Application- NewMailEx", 0, myError.Message, myError.ToString, True)
        End Try
    End Sub

#End Region

#Region "SUB Export Contacts"

    ''' <summary>
    ''' Opens the contact export form. The button behind it is disabled and enabled only when it
    ''' exists.
    ''' </summary>
    Private Sub ExportarContactos_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles ExportarContactos.Click
        Try

            '*** Exportação de Contactos para a MileVex

            Dim vWinForm_ExportarContactos As New WinForm_ExportarContactos
            vWinForm_ExportarContactos.Show()
            vWinForm_ExportarContactos.Refresh()

        Catch myError As Exception
            '*** guarda em log
            ValdeRiaLog.M_Log.ProcessError("ExportarContactos_Click", 0, myError.Message, myError.ToString, True)
        End Try
    End Sub

    Private Sub SharedCalendar_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles SharedCalendar.Click
        Try

            '*** Acesso ao Calendário Partilhado

            Dim vWinForm_SharedCalendar As New WinForm_SharedCalendar
            vWinForm_SharedCalendar.Show()
            vWinForm_SharedCalendar.Refresh()

        Catch myError As Exception
            '*** guarda em log
            ValdeRiaLog.M_Log.ProcessError("SharedCalendar_Click", 0, myError.Message, myError.ToString, True)
        End Try
    End Sub

#End Region

#Region "SUB Emails Classificados"
    ''' <summary>
    ''' Opens the form for browsing classified email records, non-modally.
    ''' </summary>
    Private Sub EmailsClassificados_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles EmailsClassificados.Click
        Try

            '*** Acesso ao formulário de consulta de movimentos de email Classificados

            Dim vWinForm_Movimentos As New WinForm_Movimentos
            vWinForm_Movimentos.Show()
            vWinForm_Movimentos.Refresh()

        Catch myError As Exception
            '*** guarda em log
            ValdeRiaLog.M_Log.ProcessError("EmailsClassificados_Click", 0, myError.Message, myError.ToString, True)
        End Try
    End Sub
#End Region

#Region "SUB Login"

    ''' <summary>
    ''' The Login button is never disabled, so the user can always reach this form.
    ''' </summary>
    Private Sub Login_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles Login.Click
        Try

            '*** Apresentar o Login de Utilizadores

            Dim vWinForm_Login As New WinForm_Login
            vWinForm_Login.Show()
            vWinForm_Login.Refresh()

        Catch myError As Exception
            '*** guarda em log
            ValdeRiaLog.M_Log.ProcessError("Login_Click", 0, myError.Message, myError.ToString, True)
        End Try
    End Sub

#End Region

#Region "SUB Explorer Activation"

    ''' <summary>
    ''' This re-enables the same buttons that BuildTopMenu disables. A button added to one list must
    ''' also be added to the other. It runs each time the explorer window is activated. Any
    ''' exception is ignored without being logged.
    ''' </summary>
    Private Sub Explorer_Activate() Handles Explorer.Activate
        Try
            If ID_UTILIZADOR_CORRENTE > 0 And Login_OK = True Then

                '*** Activa botões (foram desativados passos de Login..) 
                ClassificaEmail.Enabled = True
                ClassificaEmailFiltro.Enabled = True
                RegrasEmail.Enabled = True
                TarefasCalendarioEmail.Enabled = True
                If (ExportarContactos Is Nothing) = False Then
                    ExportarContactos.Enabled = True
                End If
                SharedCalendar.Enabled = True
                ToolBarClassificaEmailBtn.Enabled = True
                EmailsClassificados.Enabled = True

            End If


        Catch myError As Exception
        End Try
    End Sub

#End Region

#Region "Convert a image file to Picture that will be used as an action image in the menu options"
    ''' <summary>
    ''' Converts a .NET Image into the OLE IPictureDisp that CommandBarButton.Picture expects. A
    ''' conversion error is swallowed, and the button then keeps its previous picture.
    ''' </summary>
    Private Sub LoadImage2Picture(ByRef thePicture As stdole.IPictureDisp, ByVal theImage As Image)
        Try
            Dim axHostConverter As New AXHostConverter
            thePicture = axHostConverter.ImageToPictureDisp(theImage)

            axHostConverter = Nothing
            Exit Sub
        Catch myError As Exception
        End Try
    End Sub

    ''' <summary>
    ''' GetIPictureDispFromPicture is a protected shared member of AxHost, so it can only be reached
    ''' from a derived class. This subclass exists only for the conversion and is never hosted as a
    ''' control.
    ''' </summary>
    Private Class AXHostConverter
        Inherits System.Windows.Forms.AxHost

        Public Sub AxHostConverter()
        End Sub

        Public Sub New()
            ' AxHost's constructor requires a CLSID string. A new random GUID is passed only to
            ' satisfy it, since no ActiveX control is created.
            MyBase.New(System.Guid.NewGuid().ToString())
        End Sub

        Public Function ImageToPictureDisp(ByVal theImage As Image) As stdole.IPictureDisp
            Dim aximage As stdole.IPictureDisp
            ' The result is cast to the stdole interface so it can be assigned directly to Office
            ' picture properties.
            aximage = CType(System.Windows.Forms.AxHost.GetIPictureDispFromPicture(theImage), stdole.IPictureDisp)
            Return aximage
        End Function
    End Class
#End Region

#Region "Application"

#End Region


End Class
