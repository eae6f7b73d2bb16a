' Hooks an add-in into Outlook: startup loads settings, connects to the database and, for an
' identified user, sets flags that gate rule checks on incoming and outgoing mail. BuildTopMenu
' adds a temporary menu and a toolbar button that open forms. These stay disabled unless a user id
' is set and privilege 13 is held, and Explorer_Activate enables them once Login_OK is true.
' Application_ItemSend matches a sent item's To or CC addresses against rule tags and, on a match,
' records the email, its recipients, its attachments and a .msg copy on disk and in the database.
' Application_NewMailEx passes arriving mail to VerificaRules. Shared state lives in fields of
' Principal, so the order of calls matters.
Imports Microsoft.VisualStudio.Tools.Applications.Runtime
Imports System.IO
Imports System.Drawing
Imports System.Windows.Forms
Imports Office = Microsoft.Office.Core
Imports Outlook = Microsoft.Office.Interop.Outlook

''' <summary>
''' Its Startup and Shutdown handlers bind to this class's own events through Handles Me. Its
''' WithEvents fields let Outlook and the command bar controls call the handlers declared further
''' down.
''' </summary>
Public NotInheritable Class PribeTec

    ''' <summary>
    ''' Declared WithEvents so that Application_ItemSend and Application_NewMailEx receive Outlook's
    ''' events. Startup also stores this instance in Principal.myApp, which most of the remaining
    ''' code uses instead.
    ''' </summary>
    Friend WithEvents Application As Microsoft.Office.Interop.Outlook.Application

    ''' <summary>
    ''' Set in Startup from the active explorer; its Close and Activate events drive
    ''' myExplorer_Closed and the re-enabling of menu buttons. When Outlook starts with no explorer
    ''' it stays Nothing, and neither handler runs.
    ''' </summary>
    Public WithEvents Explorer As Microsoft.Office.Interop.Outlook.Explorer

    Public WithEvents myItemSent As Outlook.MailItem

    ''' <summary>
    ''' Receives the sent item's recipient collection on each rule pass of Application_ItemSend and
    ''' is only read inside that pass.
    ''' </summary>
    Private olRecipients As Outlook.Recipients

    ''' <summary>
    ''' Runs once when the add-in loads, and its steps are ordered. Program properties are filled
    ''' first, myApp must be set before ConnectDB receives it, and the two rule flags are decided
    ''' last because they need the current user id. An exception anywhere is logged and swallowed,
    ''' so Outlook keeps loading with whatever flags were set up to that point.
    ''' </summary>
    Private Sub PribeTec_Startup(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Startup
        Try
            MileVex.ValdeRia.Principal.Fill_ProgramProperties()

            ' Reset so that menus start locked. In this class only BuildTopMenu sets it back to
            ' True, and Explorer_Activate requires it before enabling buttons.
            MileVex.ValdeRia.Principal.Login_OK = False

            ' Stored in Principal so that code outside this class reaches the same Outlook
            ' instance.
            MileVex.ValdeRia.Principal.myApp = Me.Application

            MileVex.ValdeRiaLog.M_Log.ProcessError("MileVexEmails_Startup", 0, "StarUp -" & MileVex.ValdeRia.Principal.myApp.ToString, , True)

            ' Takes myApp as its argument, which is why the assignment above comes first.
            MileVex.ValdeRia.Principal.ConnectDB(MileVex.ValdeRia.Principal.myApp)

            MileVex.ValdeRiaLog.M_Log.ProcessError("MileVexEmails_Startup", 0, "ActiveExplorer", , True)
            ' ActiveExplorer returns Nothing when Outlook runs without a window. In that case the
            ' rule flags are not touched here, and the Close and Activate handlers are never
            ' connected.
            Me.Explorer = MileVex.ValdeRia.Principal.myApp.ActiveExplorer()
            If Me.Explorer Is Nothing Then
                MileVex.ValdeRiaLog.M_Log.ProcessError("MileVexEmails_Startup", 0, "ActiveExplorer = NOTHING", , True)
            Else
                MileVex.ValdeRiaLog.M_Log.ProcessError("MileVexEmails_Startup", 0, "ActiveExplorer - OK", , True)

                ' Both flags start False, so a user id of 0 leaves incoming and outgoing checks
                ' off. Application_NewMailEx reads the entrance flag and Application_ItemSend
                ' reads the exit flag.
                MileVex.ValdeRia.Principal.myCheckRulesOnEntrance = False
                MileVex.ValdeRia.Principal.myCheckRulesOnExit = False
                If MileVex.ValdeRia.Principal.ID_UTILIZADOR_CORRENTE > 0 Then
                    MileVex.ValdeRia.Principal.IsUtiliza_Adv()
                    ' Each flag is set only when its check returns True for the current user id,
                    ' so a user can have entrance checks, exit checks, both or neither.
                    If MileVex.ValdeRia.Principal.CheckRulesOnEntrance(MileVex.ValdeRia.Principal.ID_UTILIZADOR_CORRENTE) = True Then
                        MileVex.ValdeRia.Principal.myCheckRulesOnEntrance = True
                    End If
                    If MileVex.ValdeRia.Principal.CheckRulesOnExit(MileVex.ValdeRia.Principal.ID_UTILIZADOR_CORRENTE) = True Then
                        MileVex.ValdeRia.Principal.myCheckRulesOnExit = True
                    End If
                End If
            End If
        Catch ex As Exception
            ' The full exception text goes to the log as detail; nothing is rethrown.
            MileVex.ValdeRiaLog.M_Log.ProcessError("MileVexEmails_Startup", 0, ex.Message, ex.ToString, True)
        End Try
    End Sub

    ''' <summary>
    ''' _menuBar keeps the explorer's active menu bar and _topMenu the popup added to it.
    ''' RemoveTopMenu deletes _topMenu at shutdown, which takes its child buttons with it.
    ''' </summary>
    Private _menuBar As Microsoft.Office.Core.CommandBar
    Private _topMenu As Microsoft.Office.Core.CommandBarPopup


    'Toolbar
    Private _toolBar As Microsoft.Office.Core.CommandBar
    ''' <summary>
    ''' Lives on the Standard toolbar rather than under _topMenu, so RemoveTopMenu deletes it on its
    ''' own. Its Click opens the same form as ClassificaEmail.
    ''' </summary>
    Private WithEvents ToolBarClassificaEmailBtn As Microsoft.Office.Core.CommandBarButton

    ''' <summary>
    ''' Creates each menu control as enabled through BuildMenuOption and only afterwards disables
    ''' the ones the user may not use, so the disable block must stay after the last button is
    ''' built. Because BuildMenuOption takes the button ByRef, each call assigns one of the
    ''' WithEvents fields and so connects that field's Click handler. A failure is logged and leaves
    ''' the later controls unbuilt.
    ''' </summary>
    Public Sub BuildTopMenu()
        Try
            MileVex.ValdeRiaLog.M_Log.ProcessError("BuildTopMenu", 0, "BuildTopMenu", , True)

            ' Reads the explorer through myApp again rather than through the Explorer field. With
            ' no explorer open this chain fails, and the Catch below logs it, leaving the menu
            ' unbuilt.
            Me._menuBar = MileVex.ValdeRia.Principal.myApp.ActiveExplorer().CommandBars.ActiveMenuBar()
            ' Temporary:=True asks Office to discard the popup when Outlook closes, so it is
            ' rebuilt on each run rather than saved with the menu bar.
            Me._topMenu =
                Me._menuBar.Controls.Add(Type:=Microsoft.Office.Core.MsoControlType.msoControlPopup, Temporary:=True)
            Me._topMenu.Caption = "MileVex"
            Me._topMenu.Visible = True
            Me._topMenu.TooltipText = "Operações de interacção entre o Outlook e o MileVex"

            'Identificacao
            BuildMenuOption(_topMenu, Login, "Login", "Identificação do Utilizador", My.Resources.tools16x16)
            'Classificacao
            BuildMenuOption(_topMenu, ClassificaEmail, "Classificar Email", "Classificar email do Outlook para o MileVex",
                            My.Resources.classificar_email_16x16)
            ' Calls that pass True as the last argument draw a separator above their button. The
            ' task entry, the classified-emails entry and the toolbar button each start a new
            ' group, while the rest take the default False.
            BuildMenuOption(_topMenu, ClassificaEmailFiltro, "Classificar Email - Filtro",
                            "Classificação de email do Outlook para o MileVex",
                            My.Resources.classificar_email_16x16)
            'Regras
            BuildMenuOption(_topMenu, RegrasEmail, "Regras",
                            "Criar Regras de classificação automática no MileVex para emails recebidos",
                            My.Resources.regras_16x16)
            'Tarefas e calendario
            BuildMenuOption(_topMenu, TarefasCalendarioEmail, "Nova Tarefa - Calendário",
                            "Criar Tarefas no Outlook que fiquem lançadas no MileVex e no Calendário de ambos os programas",
                            My.Resources.calendario_16x16, Microsoft.Office.Core.MsoButtonStyle.msoButtonIconAndCaption,
                            True)
            'Calnedario partilhado
            BuildMenuOption(_topMenu, SharedCalendar, "Calendário Partilhado",
                            "Acesso ao Calendário Partilhado com filtro por Executante",
                            My.Resources.partilhar_calendario_16x16,
                            Microsoft.Office.Core.MsoButtonStyle.msoButtonIconAndCaption, False)

            'Listar Emails Classificados
            BuildMenuOption(_topMenu, EmailsClassificados, "Emails Classificados",
                            "Consulta de Emails Classificados para o MileVex",
                            My.Resources.consultar_16x16,
                            Microsoft.Office.Core.MsoButtonStyle.msoButtonIconAndCaption, True)

            'ToolBar
            For Each _toolBar In Me.Application.ActiveExplorer().CommandBars
                ' The field _toolBar is the loop variable, so after Exit For it refers to the bar
                ' named Standard, which the next call uses as the parent. The TypeOf test skips
                ' any entry that is not a CommandBar.
                If TypeOf _toolBar Is Office.CommandBar Then
                    If _toolBar.Name = "Standard" Then
                        Exit For
                    End If
                End If

            Next

            ' Uses the icon-only style because it sits on a toolbar. It is disabled together with
            ' the menu entries below when access is missing.
            BuildMenuOption(_toolBar, ToolBarClassificaEmailBtn, "MileVex - Classificar Email",
                            "MileVex - Classificar email recebido",
                            My.Resources.classificar_email_16x16,
                            Microsoft.Office.Core.MsoButtonStyle.msoButtonIcon, True)


            'IF NOT CONNECTED 
            If MileVex.ValdeRia.Principal.PP.ConnectionOK = False Then
                ' Added straight onto the menu bar, caption only, when the connection flag is
                ' False, so the database state shows in the menu. No Click handler for it exists
                ' in this class.
                BuildMenuOption(_menuBar, ToolBarInfoDB, "DB CNN KO", "",
                                My.Resources.JG,
                                Microsoft.Office.Core.MsoButtonStyle.msoButtonCaption, True)
            End If
            ' Starts False so that, with no user id, the privilege check below is skipped and the
            ' disable block still runs.
            Dim priv13 As Boolean = False

            'VERIFICAR PRIVILEGIOS...apenas se o utilizador comum estiver identificado
            MileVex.ValdeRiaLog.M_Log.ProcessError("BuildTopMenu", 0,
                                                 "VERIFICAR PRIVILÉGIOS - ID_UTILIZADOR_CORRENTE=" &
                                                 MileVex.ValdeRia.Principal.ID_UTILIZADOR_CORRENTE, , True)

            If MileVex.ValdeRia.Principal.ID_UTILIZADOR_CORRENTE > 0 Then
                ' Privilege 13 decides mail access. When it is held, Login_OK becomes True, which
                ' Explorer_Activate later needs before it re-enables buttons.
                priv13 = MileVex.ValdeRia.Principal.TemPrivilegio(MileVex.ValdeRia.Principal.ID_UTILIZADOR_CORRENTE, 13)
                If priv13 = True Then
                    MileVex.ValdeRia.Principal.Login_OK = True
                End If
                MileVex.ValdeRiaLog.M_Log.ProcessError("BuildTopMenu", 0, "priv13=" & priv13, , True)
            End If

            ' For example, take user id 7 without privilege 13. The first test (7 = 0) is False
            ' and the second is True, so the mail buttons are disabled and the log names user (7).
            ' Login is not in this list, so identification stays available.
            If MileVex.ValdeRia.Principal.ID_UTILIZADOR_CORRENTE = 0 Or priv13 = False Then
                'TEM PORQUE PODE NÃO TER
                ClassificaEmail.Enabled = False
                ClassificaEmailFiltro.Enabled = False
                RegrasEmail.Enabled = False
                TarefasCalendarioEmail.Enabled = False
                ' No call in this class creates ExportarContactos, so it can be Nothing; the guard
                ' keeps the assignment from failing.
                If ExportarContactos IsNot Nothing Then
                    ExportarContactos.Enabled = False
                End If
                SharedCalendar.Enabled = False
                ToolBarClassificaEmailBtn.Enabled = False
                EmailsClassificados.Enabled = False
                ' Chooses one of two log messages. With id 0 the privilege was never checked, so
                ' the missing-user message is written.
                If MileVex.ValdeRia.Principal.ID_UTILIZADOR_CORRENTE = 0 Then
                    MileVex.ValdeRiaLog.M_Log.ProcessError("BuildTopMenu", 0, "Utilizador MileVex não identificado", , True)
                ElseIf priv13 = False Then
                    MileVex.ValdeRiaLog.M_Log.ProcessError("BuildTopMenu", 0,
                                                         "Utilizador MileVex sem acesso a emails. Privilégio não atribuido (Priv13). user (" &
                                                         MileVex.ValdeRia.Principal.ID_UTILIZADOR_CORRENTE & ")", ,
                                                         True)
                End If
            End If
        Catch ex As Exception
            MileVex.ValdeRiaLog.M_Log.ProcessError("BuildTopMenu", 0, ex.Message, ex.ToString, True)
        End Try
    End Sub

    ''' <summary>
    ''' theCommandBar is taken as Object and used late-bound, so both a CommandBar and a
    ''' CommandBarPopup work as parent. The button is passed ByRef so that the caller's WithEvents
    ''' field receives the new control and its Handles clause takes effect. If Add fails, the field
    ''' keeps its earlier value and the error is logged instead of raised.
    ''' </summary>
    Public Sub BuildMenuOption(ByVal theCommandBar As Object,
                               ByRef theCommandBarButton As Microsoft.Office.Core.CommandBarButton,
                               ByVal theCaption As String, ByVal theTooltip As String, ByRef theBitmap As Bitmap,
                               Optional ByVal theStyle As Microsoft.Office.Core.MsoButtonStyle _
                                   = Microsoft.Office.Core.MsoButtonStyle.msoButtonIconAndCaption,
                               Optional ByVal theBeginGroup As Boolean = False)
        Try
            theCommandBarButton =
                theCommandBar.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlButton, , , , True)
            theCommandBarButton.Caption = theCaption
            theCommandBarButton.Visible = True
            ' Each new button starts visible and enabled; locking by privilege is left to
            ' BuildTopMenu.
            theCommandBarButton.Enabled = True
            theCommandBarButton.TooltipText = theTooltip
            theCommandBarButton.Style = theStyle
            theCommandBarButton.BeginGroup = theBeginGroup
            ' The icon is optional. Passing the Picture property to a ByRef parameter makes VB
            ' read the property, let LoadImage2Picture replace the value, and then assign the
            ' result back to the property.
            If Not theBitmap Is Nothing Then
                LoadImage2Picture(theCommandBarButton.Picture, theBitmap)
            End If
        Catch ex As Exception
            MileVex.ValdeRiaLog.M_Log.ProcessError("BuildMenuOption", 0, ex.Message, ex.ToString, True)
        End Try
    End Sub


    ''' <summary>
    ''' Cleans up only when the explorer has not already raised Close. In order, it disconnects the
    ''' database, removes the menu, quits Outlook through myApp, releases that COM reference and
    ''' forces a collection. It then waits for pending finalizers before returning. Errors are
    ''' logged under the name Explorer_Close.
    ''' </summary>
    Private Sub PribeTec_Shutdown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shutdown
        If Not myExplorer_Closed Then
            Try
                MileVex.ValdeRia.Principal.DisconnectDB()
                RemoveTopMenu()
                MileVex.ValdeRia.Principal.myApp.quit()
                System.Runtime.InteropServices.Marshal.ReleaseComObject(MileVex.ValdeRia.Principal.myApp)
                GC.Collect()
                GC.WaitForPendingFinalizers()
            Catch ex As Exception
                MileVex.ValdeRiaLog.M_Log.ProcessError("Explorer_Close", 0, ex.Message, ex.ToString, True)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Deletes the popup first and then the toolbar button, each only if it was created. An error
    ''' is shown in a message box instead of being logged.
    ''' </summary>
    Private Sub RemoveTopMenu()
        Try
            If _topMenu IsNot Nothing Then
                _topMenu.Delete()
            End If
            If Me.ToolBarClassificaEmailBtn IsNot Nothing Then
                Me.ToolBarClassificaEmailBtn.Delete()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private WithEvents ClassificaEmail As Microsoft.Office.Core.CommandBarButton

    ''' <summary>
    ''' Each click creates a new, modeless instance of the form: Show returns at once and Refresh
    ''' paints it immediately, so several windows can be open together. Every button handler below
    ''' follows the same pattern and logs failures the same way.
    ''' </summary>
    Private Sub ClassificaEmail_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton,
                                      ByRef CancelDefault As Boolean) Handles ClassificaEmail.Click
        Try
            Dim f As New WinForm_ClassificarEmail
            f.Show()
            f.Refresh()
        Catch ex As Exception
            MileVex.ValdeRiaLog.M_Log.ProcessError("ClassificaEmail_Click", 0, ex.Message, ex.ToString, True)
        End Try
    End Sub
    ''' <summary>
    ''' Built in BuildTopMenu with the same icon as ClassificaEmail, and disabled with it when
    ''' access is missing.
    ''' </summary>
    Private WithEvents ClassificaEmailFiltro As Microsoft.Office.Core.CommandBarButton
    ''' <summary>
    ''' Opens the filter form instead of the single-email classification form.
    ''' </summary>
    Private Sub ClassificaEmailFiltro_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton,
                                      ByRef CancelDefault As Boolean) Handles ClassificaEmailFiltro.Click
        Try
            Dim f As New WinForm_ClassificaEmailFiltro
            f.Show()
            f.Refresh()
        Catch ex As Exception
            MileVex.ValdeRiaLog.M_Log.ProcessError("ClassificaEmailFiltro_Click", 0, ex.Message, ex.ToString, True)
        End Try
    End Sub

    ''' <summary>
    ''' Does the same as the menu entry ClassificaEmail: it opens a new WinForm_ClassificarEmail.
    ''' </summary>
    Private Sub toolBarClassificaEmailBtn_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton,
                                                ByRef CancelDefault As Boolean) _
        Handles ToolBarClassificaEmailBtn.Click
        Try
            Dim f As New WinForm_ClassificarEmail
            f.Show()
            f.Refresh()
        Catch ex As Exception
            MileVex.ValdeRiaLog.M_Log.ProcessError("toolBarClassificaEmailBtn_Click", 0, ex.Message, ex.ToString, True)
        End Try
    End Sub

    Private WithEvents RegrasEmail As Microsoft.Office.Core.CommandBarButton
    Private Sub RegrasEmail_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) _
        Handles RegrasEmail.Click
        Try
            Dim f As New WinForm_Rule
            f.Show()
            f.Refresh()
        Catch ex As Exception
            MileVex.ValdeRiaLog.M_Log.ProcessError("RegrasEmail_Click", 0, ex.Message, ex.ToString, True)
        End Try
    End Sub

    ''' <summary>
    ''' Starts a new group in the menu, and its click opens WinForm_Task.
    ''' </summary>
    Private WithEvents TarefasCalendarioEmail As Microsoft.Office.Core.CommandBarButton
    Private Sub TarefasCalendarioEmail_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton,
                                      ByRef CancelDefault As Boolean) Handles TarefasCalendarioEmail.Click
        Try
            Dim f As New WinForm_Task
            f.Show()
            f.Refresh()
        Catch ex As Exception
            MileVex.ValdeRiaLog.M_Log.ProcessError("TarefasCalendarioEmail_Click", 0, ex.Message, ex.ToString, True)
        End Try
    End Sub

    Private WithEvents FeriadosJG As Microsoft.Office.Core.CommandBarButton

    ''' <summary>
    ''' Runs as Outlook sends an item, and Cancel is never set here. Task and meeting requests pass
    ''' untouched, while other items are processed only for an identified user with exit checks on.
    ''' For each rule id, the To or CC addresses are matched against the rule's tags. On a match,
    ''' the email, its recipients, its attachments, a .msg copy and the body are recorded. The loop
    ''' stops at the first rule that yields a positive IDDET.
    ''' </summary>
    Private Sub Application_ItemSend(ByVal Item As Object, ByRef Cancel As Boolean) Handles Application.ItemSend
        Dim myEmailFROM As String
        Dim myEmailTo As String
        Dim myEmailCC As String
        Dim olRecipient As Outlook.Recipient
        Dim iex As Long
        Dim IDDET As Long = 0
        ' Cleared before any early exit so that a topic from an earlier send is not left behind in
        ' Principal.
        MileVex.ValdeRia.Principal.myItemConversationTopic = ""
        If Item Is Nothing Then
            Exit Sub
        End If

        ' Item is Object, so MessageClass is read late-bound. The empty Then branch lets task and
        ' meeting requests through with no recording.
        If Item.MessageClass = "IPM.TaskRequest" Or Item.MessageClass = "IPM.Schedule.Meeting.Request" Then


        Else
            ' A user id of 0 means no one is identified, and the item goes out without any rule
            ' check.
            If MileVex.ValdeRia.Principal.ID_UTILIZADOR_CORRENTE = 0 Then
                Exit Sub
            End If

            If MileVex.ValdeRia.Principal.myCheckRulesOnExit Then
                ' Rule ids are read from index 1 up to the upper bound, so index 0 is never used,
                ' and an array whose upper bound is 0 runs no pass. For example, an upper bound of
                ' 3 tries the ids at 1, 2 and 3 in that order.
                For iex = 1 To UBound(MileVex.ValdeRia.Principal.myArrayIdRegra)


                    ' Taken again on each pass. This topic is what Grava_EmailClassificado,
                    ' GravaEmailRule and the body lookup below use.
                    MileVex.ValdeRia.Principal.myItemConversationTopic = Item.conversationtopic.ToString

                    ' Runs with the current rule id before the recipient scan, whose matching
                    ' reads the myTag fields of Principal.
                    MileVex.ValdeRia.Principal.SearchCriteriaFor(MileVex.ValdeRia.Principal.myArrayIdRegra(iex))
                    ' Reset on each rule so that addresses from an earlier pass do not carry over.
                    myEmailFROM = ""
                    myEmailTo = ""
                    myEmailCC = ""
                    olRecipients = Item.Recipients

                    'Looping through the Recipients 

                    For Each olRecipient In olRecipients
                        ' The sender is taken from a recipient of type originator. When none
                        ' exists, myEmailFROM stays empty and GravaEmailRule receives an empty
                        ' sender.
                        If olRecipient.Type = Outlook.OlMailRecipientType.olOriginator Then
                            myEmailFROM = olRecipient.Address
                        End If
                        ' To addresses are matched only when the rule's item type is 2, and CC
                        ' addresses only when it is 3.
                        If olRecipient.Type = Outlook.OlMailRecipientType.olTo Then
                            myEmailTo = olRecipient.Address

                            ' Of the three tags, only the first non-empty one is tried: the exact
                            ' address, else the domain, else the user name. The CC branch keeps
                            ' the same order.
                            If MileVex.ValdeRia.Principal.myTagItemType = 2 Then
                                myEmailTo = Trim(myEmailTo)

                                'Procuramos o email FROM neste campo TO
                                If MileVex.ValdeRia.Principal.myTagEmailDe <> "" Then

                                    ' An exact match compares the whole trimmed address with <>. A
                                    ' mismatch moves on to the next recipient through Continue
                                    ' For.
                                    If myEmailTo <> MileVex.ValdeRia.Principal.myTagEmailDe Then
                                        Continue For
                                    End If
                                    ' A match copies the rule's ids into the working ids. The scan
                                    ' stops only when at least one of them is positive, so a match
                                    ' whose ids are both 0 keeps looking.
                                    MileVex.ValdeRia.Principal.myIDPROC = MileVex.ValdeRia.Principal.myTagIdProc
                                    MileVex.ValdeRia.Principal.myIDPASTA = MileVex.ValdeRia.Principal.myTagIdPasta
                                    If MileVex.ValdeRia.Principal.myIDPROC > 0 Or MileVex.ValdeRia.Principal.myIDPASTA > 0 Then
                                        Exit For
                                    End If
                                ElseIf MileVex.ValdeRia.Principal.myTagEmailDeDomain <> "" Then 'TENTAR PROCURAR O DOMINIO NO EMAIL(S) 
                                    MileVex.ValdeRiaLog.M_Log.ProcessError("Application_ItemSend", 0,
                                                                         "Email Domain " &
                                                                         MileVex.ValdeRia.Principal.myTagEmailDeDomain, ,
                                                                         True)

                                    ' InStr with CompareMethod.Text ignores case and returns the
                                    ' 1-based start of the tag inside the address, or 0 when the
                                    ' tag is absent. For example, a tag found starting at the
                                    ' fifth character returns 5, which counts as a match, so a
                                    ' domain tag can match anywhere in the address.
                                    If InStr(myEmailTo, MileVex.ValdeRia.Principal.myTagEmailDeDomain,
                                                 CompareMethod.Text) > 0 Then
                                        MileVex.ValdeRiaLog.M_Log.ProcessError("Application_ItemSend", 0,
                                                                             myEmailTo & "->" &
                                                                             MileVex.ValdeRia.Principal.myTagEmailDeDomain,
                                                                             ,
                                                                             True)
                                        MileVex.ValdeRia.Principal.myIDPROC = MileVex.ValdeRia.Principal.myTagIdProc
                                        MileVex.ValdeRiaLog.M_Log.ProcessError("Application_ItemSend", 0,
                                                                             "ID_PROC=" &
                                                                             MileVex.ValdeRia.Principal.myTagIdProc, ,
                                                                             True)

                                        MileVex.ValdeRia.Principal.myIDPASTA = MileVex.ValdeRia.Principal.myTagIdPasta
                                        MileVex.ValdeRiaLog.M_Log.ProcessError("Application_ItemSend", 0,
                                                                             "ID_PASTA=" &
                                                                             MileVex.ValdeRia.Principal.myTagIdPasta, ,
                                                                             True)

                                        If MileVex.ValdeRia.Principal.myIDPROC > 0 Or
                                           MileVex.ValdeRia.Principal.myIDPASTA > 0 Then
                                            MileVex.ValdeRiaLog.M_Log.ProcessError("Application_ItemSend", 0,
                                                                                 "PASSO SEGUINTE -> GRAVAR EMAIL E DILIGÊNCIA",
                                                                                 ,
                                                                                 True)
                                            Exit For
                                        End If
                                    End If
                                ElseIf MileVex.ValdeRia.Principal.myTagEmailDeUser <> "" Then 'TENTA PROCURAR NO USER(S)
                                    ' Applies the same case-insensitive substring test as the
                                    ' domain branch, this time to the user tag.
                                    If InStr(myEmailTo, MileVex.ValdeRia.Principal.myTagEmailDeUser,
                                                 CompareMethod.Text) > 0 Then
                                        MileVex.ValdeRia.Principal.myIDPROC = MileVex.ValdeRia.Principal.myTagIdProc
                                        MileVex.ValdeRia.Principal.myIDPASTA = MileVex.ValdeRia.Principal.myTagIdPasta
                                        If MileVex.ValdeRia.Principal.myIDPROC > 0 Or
                                           MileVex.ValdeRia.Principal.myIDPASTA > 0 Then
                                            Exit For
                                        End If
                                    End If
                                End If
                            End If 'TAG(ITEM TYPE 2 EMAILTO
                        ElseIf olRecipient.Type = Outlook.OlMailRecipientType.olCC Then
                            ' CC recipients follow the To logic, but only for item type 3 and
                            ' without the log lines of the To domain branch.
                            myEmailCC = olRecipient.Address
                            If MileVex.ValdeRia.Principal.myTagItemType = 3 Then
                                myEmailCC = Trim(myEmailCC)
                                If MileVex.ValdeRia.Principal.myTagEmailDe <> "" Then

                                    If myEmailCC <> MileVex.ValdeRia.Principal.myTagEmailDe Then
                                        Continue For
                                    End If
                                    MileVex.ValdeRia.Principal.myIDPROC = MileVex.ValdeRia.Principal.myTagIdProc
                                    MileVex.ValdeRia.Principal.myIDPASTA = MileVex.ValdeRia.Principal.myTagIdPasta
                                    If MileVex.ValdeRia.Principal.myIDPROC > 0 Or
                                       MileVex.ValdeRia.Principal.myIDPASTA > 0 Then
                                        Exit For
                                    End If
                                ElseIf MileVex.ValdeRia.Principal.myTagEmailDeDomain <> "" Then 'TENTAR PROCURAR O DOMINIO NO EMAIL

                                    If InStr(myEmailCC, MileVex.ValdeRia.Principal.myTagEmailDeDomain,
                                                 CompareMethod.Text) > 0 Then

                                        MileVex.ValdeRia.Principal.myIDPROC = MileVex.ValdeRia.Principal.myTagIdProc
                                        MileVex.ValdeRia.Principal.myIDPASTA = MileVex.ValdeRia.Principal.myTagIdPasta
                                        If MileVex.ValdeRia.Principal.myIDPROC > 0 Or
                                           MileVex.ValdeRia.Principal.myIDPASTA > 0 Then
                                            Exit For
                                        End If
                                    End If
                                ElseIf MileVex.ValdeRia.Principal.myTagEmailDeUser <> "" Then 'TENTA PROCURAR NO USER
                                    If InStr(myEmailCC, MileVex.ValdeRia.Principal.myTagEmailDeUser,
                                                 CompareMethod.Text) > 0 Then

                                        MileVex.ValdeRia.Principal.myIDPROC = MileVex.ValdeRia.Principal.myTagIdProc
                                        MileVex.ValdeRia.Principal.myIDPASTA = MileVex.ValdeRia.Principal.myTagIdPasta
                                        If MileVex.ValdeRia.Principal.myIDPROC > 0 Or
                                           MileVex.ValdeRia.Principal.myIDPASTA > 0 Then
                                            Exit For
                                        End If
                                    End If

                                End If
                            End If
                        End If
                    Next olRecipient

                    ' When neither id is positive, the rule did not match and the jump skips all
                    ' recording. IDDET is still 0 at this point, so the loop moves on to the next
                    ' rule id.
                    If MileVex.ValdeRia.Principal.myIDPROC = 0 And
                       MileVex.ValdeRia.Principal.myIDPASTA = 0 Then
                        GoTo NextrulePosItem
                    End If

                    ' When the rule asks for a duration, a modal dialog opens and the send waits
                    ' until it is closed.
                    If MileVex.ValdeRia.Principal.myTagItemSentDuration = 1 Then
                        MileVex.ValdeRiaLog.M_Log.ProcessError("Application_ItemSend", 0, "tem duração -> chama WinForm_Duration", , True)
                        Dim frm As New WinForm_Duration
                        frm.ShowDialog()
                        frm.Refresh()
                    End If

                    'CRIAR DILIGÊNCIA E GRAVAR EMAIL
                    ' A mail being sent has no received time yet, so the send time is used.
                    Dim DataRe As DateTime = Now
                    ' All parts come from one reading of Now, so the key cannot mix two different
                    ' seconds.
                    Dim myI As Integer = 0
                    Dim myM As Integer = 0
                    Dim myD As Integer = 0
                    Dim myH As Integer = 0
                    Dim myMin As Integer = 0
                    Dim mys As Integer = 0

                    myI = DataRe.Year
                    myM = DataRe.Month
                    myD = DataRe.Day
                    myH = DataRe.Hour
                    myMin = DataRe.Minute
                    mys = DataRe.Second
                    Dim myKey As String = ""
                    ' This is a 14-digit key, yyyyMMddHHmmss, built from the send time.
                    ' For example, month 3, day 5 at 9:07:03 gives the four-digit year followed by
                    ' 0305090703.
                    myKey = Format(myI, "0000") & Format(myM, "00") & Format(myD, "00") & Format(myH, "00") &
                            Format(myMin, "00") & Format(mys, "00")

                    ' The process branch runs first and the folder branch second, so when both ids
                    ' are positive the folder result overwrites IDDET. A create flag of 1 records
                    ' a new entry, and the folder call adds True as a fourth argument. Otherwise
                    ' an associate flag of 1 looks up an existing entry, passing (0, process id)
                    ' or (folder id, 0). With neither flag at 1, IDDET stays 0.
                    If MileVex.ValdeRia.Principal.myIDPROC > 0 Then
                        If MileVex.ValdeRia.Principal.myTagCriaDiligencia = 1 Then
                            IDDET = MileVex.ValdeRia.Principal.Grava_EmailClassificado(
                                MileVex.ValdeRia.Principal.myIDPROC, MileVex.ValdeRia.Principal.myItemConversationTopic,
                                myKey)
                        ElseIf MileVex.ValdeRia.Principal.myTagAssociaDiligencia = 1 Then
                            IDDET = MileVex.ValdeRia.Principal.GetIdDet_DiligenciaExistente(0,
                                                                                             MileVex.ValdeRia.
                                                                                                 Principal.myIDPROC)
                        End If
                    End If
                    If MileVex.ValdeRia.Principal.myIDPASTA > 0 Then
                        If MileVex.ValdeRia.Principal.myTagCriaDiligencia = 1 Then
                            MileVex.ValdeRiaLog.M_Log.ProcessError("Application_ItemSend", 0, "Criar tarefa", , True)
                            IDDET = MileVex.ValdeRia.Principal.Grava_EmailClassificado(
                                MileVex.ValdeRia.Principal.myIDPASTA, MileVex.ValdeRia.Principal.myItemConversationTopic,
                                myKey, True)
                        ElseIf MileVex.ValdeRia.Principal.myTagAssociaDiligencia = 1 Then
                            IDDET = MileVex.ValdeRia.Principal.GetIdDet_DiligenciaExistente(
                                MileVex.ValdeRia.Principal.myIDPASTA, 0)
                        End If
                    End If

                    ' GravaEmailRule runs only for a positive IDDET, with the key, an empty third
                    ' argument, the trimmed topic, the sender and 1. The recipient, attachment,
                    ' .msg and body steps below run either way and key their rows on
                    ' myIdEmailRule.
                    If IDDET > 0 Then
                        'GRAVAR EMAIL NO MILEVEX
                        MileVex.ValdeRia.Principal.GravaEmailRule(IDDET, myKey, "",
                                                                   Trim(MileVex.ValdeRia.Principal.
                                                                       myItemConversationTopic), myEmailFROM, 1)
                    End If


                    'GRAVAR DE/PARA CC/BCC
                    Dim x As Object
                    Dim iRecipient As Object
                    ' Recipients is 1-based, hence the loop from 1 to Count. Types 1, 2 and 3 are
                    ' Outlook's To, CC and BCC values and are passed on unchanged, and blank
                    ' addresses are skipped.
                    For iRecipient = 1 To Item.Recipients.Count

                        If Trim(Item.Recipients.Item(iRecipient).Address) <> "" Then
                            If Item.Recipients.Item(iRecipient).Type = 1 Then
                                Dim myEmail As String = ""
                                ' An address entry of type EX is an Exchange address, so its
                                ' primary SMTP address is stored instead of the raw Exchange form.
                                ' Other entries keep their Address.
                                If Item.Recipients.Item(iRecipient).AddressEntry.Type = "EX" Then
                                    myEmail = Item.Recipients.Item(iRecipient).AddressEntry.GetExchangeUser.PrimarySmtpAddress
                                Else
                                    myEmail = Item.Recipients.Item(iRecipient).Address
                                End If

                                MileVex.ValdeRia.Principal.GravaDeParaCcBcc(myEmail, 1,
                                                                             MileVex.ValdeRia.Principal.myIdEmailRule)

                            ElseIf Item.Recipients.Item(iRecipient).Type = 2 Then
                                Dim myEmail As String = ""
                                If Item.Recipients.Item(iRecipient).AddressEntry.Type = "EX" Then
                                    myEmail = Item.Recipients.Item(iRecipient).AddressEntry.GetExchangeUser.PrimarySmtpAddress
                                Else
                                    myEmail = Item.Recipients.Item(iRecipient).Address
                                End If
                                MileVex.ValdeRia.Principal.GravaDeParaCcBcc(myEmail, 2,
                                                                             MileVex.ValdeRia.Principal.myIdEmailRule)
                            ElseIf Item.Recipients.Item(iRecipient).Type = 3 Then
                                Dim myEmail As String = ""
                                If Item.Recipients.Item(iRecipient).AddressEntry.Type = "EX" Then
                                    myEmail = Item.Recipients.Item(iRecipient).AddressEntry.GetExchangeUser.PrimarySmtpAddress
                                Else
                                    myEmail = Item.Recipients.Item(iRecipient).Address
                                End If
                                MileVex.ValdeRia.Principal.GravaDeParaCcBcc(myEmail, 3,
                                                                             MileVex.ValdeRia.Principal.myIdEmailRule)
                            End If
                        End If

                    Next

                    Dim Directory As String = ""
                    Dim FullDirectory As String
                    Dim StrKey As String = ""
                    ' Attachments go under DocPath in a year\month folder, which is created when
                    ' missing. Attachments is 1-based while x runs from 0, hence Item(x + 1).
                    If Item.Attachments.Count >= 1 Then
                        'GRAVAR OS DOCUMENTOS NO MILEVEX

                        Directory = MileVex.ValdeRia.Principal.PP.DocPath &
                                    Format(DateAndTime.Year(Now()), "0000") & "\" &
                                    Format(DateAndTime.Month(Now()), "00")
                        If Not System.IO.Directory.Exists(Directory) Then
                            System.IO.Directory.CreateDirectory(Directory)
                        End If

                        'ANTERIORMENTE TAMBÉM GRAVAVA...NAO SEI PORQUE(OK)
                        For x = 0 To Item.Attachments.Count - 1
                            'GRAVA O DOCUMENTO NO DIRECTORIO PADRÃO
                            'GERAR FICHEIRO NO MILEVEX E KEY
                            MileVex.ValdeRia.Principal.idoc = 0
                            ' Each attachment takes a new document id from JGetNextValue before
                            ' its file is written.
                            MileVex.ValdeRia.Principal.idoc = MileVex.ValdeRia.Principal.JGetNextValue("DOC",
                                                                                                         "ID_DOC")

                            'Save FileName in FullDirectory 
                            FullDirectory = Format(DateAndTime.Year(Now()), "0000") & "\" &
                                            Format(DateAndTime.Month(Now()), "00") & "\" &
                                            Item.Attachments.Item(x + 1).FileName

                            Dim myExtension As String = ""
                            ' The original file name is only used to find the extension; the
                            ' stored file is named after the id.
                            myExtension = MileVex.ValdeRia.Principal.Get_FileExtension(FullDirectory)

                            Dim myFullDir As String = ""
                            'nova versao do nome do ficheiro
                            myFullDir = Format(DateAndTime.Year(Now()), "0000") & "\" &
                                        Format(DateAndTime.Month(Now()), "00") & "\"
                            ' The id is padded to eight digits. For example, id 42 with extension
                            ' x becomes 00000042.x inside the year\month folder, and that relative
                            ' path is what the DOC row stores.
                            myFullDir = myFullDir & Format(MileVex.ValdeRia.Principal.idoc, "00000000") & "." &
                                        myExtension
                            myFullDir = myFullDir
                            ' The file is written to DocPath plus the relative path before its row
                            ' is inserted.
                            Item.Attachments.Item(x + 1).SaveAsFile(MileVex.ValdeRia.Principal.PP.DocPath & myFullDir)

                            MileVex.ValdeRia.Principal.idVisual = 0
                            ' Each SQL step uses a fresh cSQL set up from the PP connection values
                            ' and runs one statement. When ErrorDescription is not empty, it is
                            ' logged with the SQL, and then the connection is closed. A failed
                            ' statement does not stop the loop.
                            MileVex.ValdeRia.Principal.ClsSQL = New MileVex.ValdeRia.cSQL
                            MileVex.ValdeRia.Principal.ClsSQL.SetSQLServer(MileVex.ValdeRia.Principal.PP.DataSource,
                                                                            MileVex.ValdeRia.Principal.PP.Database,
                                                                            MileVex.ValdeRia.Principal.PP.UserName,
                                                                            MileVex.ValdeRia.Principal.PP.Password,
                                                                            MileVex.ValdeRia.Principal.PP.IntegratedSecurity)


                            StrKey = ""
                            ' Builds a dash-separated date for the DATA column: March 5 gives the
                            ' year followed by -03-05.
                            StrKey = Format(DateAndTime.Year(Now()), "0000") & "-" &
                                     Format(DateAndTime.Month(Now()), "00") & "-" &
                                     Format(DateAndTime.Day(Now()), "00")
                            MileVex.ValdeRia.Principal.mySQL = ""
                            ' The columns get the new id, IDDET, the relative path with single
                            ' quotes doubled, and idVisual, which was set to 0 above. They also
                            ' get the attachment name through PreparaSQLString, the date, and
                            ' fixed defaults of 0 and an empty keyword string.
                            MileVex.ValdeRia.Principal.mySQL =
                                "insert into DOC(ID_DOC,ID_DET,FULLPath,ID_VISUAL,DES,DATA,PADRAO,TRACKING,ID_DOC_FINAL,AUTO_TAGS,AUTO_OPENXML,KEYWORDS,ID_T_DOC) values(" &
                                MileVex.ValdeRia.Principal.idoc & "," & IDDET & ",'" & Replace(myFullDir, "'", "''") & "'," &
                                MileVex.ValdeRia.Principal.idVisual & ",'" &
                                MileVex.ValdeRia.Principal.PreparaSQLString(
                                    Item.Attachments.Item(x + 1).FileName) & "','" & StrKey & "',0,0,0,0,0,'',0)"

                            'DOC
                            MileVex.ValdeRia.Principal.ClsSQL.JExecuteSQL(MileVex.ValdeRia.Principal.mySQL, True)
                            If MileVex.ValdeRia.Principal.ClsSQL.ErrorDescription <> "" Then
                                MileVex.ValdeRiaLog.M_Log.ProcessError("Application_ItemSend", 0,
                                                                     MileVex.ValdeRia.Principal.ClsSQL.
                                                                         ErrorDescription,
                                                                     MileVex.ValdeRia.Principal.mySQL, True)
                            End If

                            MileVex.ValdeRia.Principal.ClsSQL.SqlCloseConnection()
                            'EMAIL VINCULADO AO DOC 
                            MileVex.ValdeRia.Principal.ClsSQL = New MileVex.ValdeRia.cSQL
                            MileVex.ValdeRia.Principal.ClsSQL.SetSQLServer(MileVex.ValdeRia.Principal.PP.DataSource,
                                                                            MileVex.ValdeRia.Principal.PP.Database,
                                                                            MileVex.ValdeRia.Principal.PP.UserName,
                                                                            MileVex.ValdeRia.Principal.PP.Password,
                                                                            MileVex.ValdeRia.Principal.PP.IntegratedSecurity)


                            MileVex.ValdeRia.Principal.mySQL = ""
                            ' Links the document to the email row held in myIdEmailRule.
                            MileVex.ValdeRia.Principal.mySQL = "insert into R_DEMAIL(ID_EMAIL,ID_DOC) values(" &
                                                                MileVex.ValdeRia.Principal.myIdEmailRule & "," &
                                                                MileVex.ValdeRia.Principal.idoc & ")"
                            MileVex.ValdeRia.Principal.ClsSQL.JExecuteSQL(MileVex.ValdeRia.Principal.mySQL, True)
                            If MileVex.ValdeRia.Principal.ClsSQL.ErrorDescription <> "" Then
                                MileVex.ValdeRiaLog.M_Log.ProcessError("Application_ItemSend", 0,
                                                                     MileVex.ValdeRia.Principal.ClsSQL.
                                                                         ErrorDescription,
                                                                     MileVex.ValdeRia.Principal.mySQL, True)
                            End If
                            MileVex.ValdeRia.Principal.ClsSQL.SqlCloseConnection()

                            'FIM DO FOR - PROXIMO DOC

                        Next
                    End If

                    'GRAVAR EMAIL ORIGINAL EM .MSG
                    Directory = ""
                    ' The .msg copy uses the same year\month layout. FullDirectory is reset to the
                    ' relative folder here and extended with the file name below.
                    FullDirectory = Format(DateAndTime.Year(Now()), "0000") & "\" &
                                    Format(DateAndTime.Month(Now()), "00") & "\"
                    Directory = MileVex.ValdeRia.Principal.PP.DocPath & FullDirectory

                    If Not System.IO.Directory.Exists(Directory) Then
                        System.IO.Directory.CreateDirectory(Directory)
                    End If


                    StrKey = ""
                    StrKey = Format(DateAndTime.Year(Now()), "0000") & "-" &
                             Format(DateAndTime.Month(Now()), "00") & "-" &
                             Format(DateAndTime.Day(Now()), "00")


                    'VALDERIA INTEGRAÇÃO-> criar Document e relacionar com DET existente
                    MileVex.ValdeRia.Principal.idoc = 0


                    ' A new id is drawn for the message itself, and nothing below runs unless it
                    ' is positive.
                    MileVex.ValdeRia.Principal.idoc = MileVex.ValdeRia.Principal.JGetNextValue("DOC", "ID_DOC")

                    If MileVex.ValdeRia.Principal.idoc > 0 Then
                        ' The path holds only digits, backslashes and the .msg suffix, so it is
                        ' inserted without quote doubling. For example, id 1234 gives the folder
                        ' path followed by 00001234.msg.
                        FullDirectory = FullDirectory & Format(MileVex.ValdeRia.Principal.idoc, "00000000") & ".msg"
                        Dim FullPathFileName As String = ""
                        FullPathFileName = MileVex.ValdeRia.Principal.PP.DocPath & FullDirectory
                        ' Saves the whole outgoing item in Outlook's MSG format before any row
                        ' refers to the file.
                        Item.SaveAs(FullPathFileName, Outlook.OlSaveAsType.olMSG)


                        'INSERT DOC
                        MileVex.ValdeRia.Principal.ClsSQL = New MileVex.ValdeRia.cSQL
                        MileVex.ValdeRia.Principal.ClsSQL.SetSQLServer(MileVex.ValdeRia.Principal.PP.DataSource,
                                                                        MileVex.ValdeRia.Principal.PP.Database,
                                                                        MileVex.ValdeRia.Principal.PP.UserName,
                                                                        MileVex.ValdeRia.Principal.PP.Password,
                                                                        MileVex.ValdeRia.Principal.PP.IntegratedSecurity)
                        MileVex.ValdeRia.Principal.mySQL = ""
                        ' Runs the same DOC insert as for attachments, with ID_VISUAL 0 and the
                        ' trimmed conversation topic as the description.
                        MileVex.ValdeRia.Principal.mySQL =
                            "insert into DOC(ID_DOC,ID_DET,FULLPath,ID_VISUAL,DES,DATA,PADRAO,TRACKING,ID_DOC_FINAL,AUTO_TAGS,AUTO_OPENXML,KEYWORDS,ID_T_DOC) values(" &
                            MileVex.ValdeRia.Principal.idoc & "," & IDDET & ",'" & FullDirectory & "'," & 0 & ",'" &
                            Trim(MileVex.ValdeRia.Principal.PreparaSQLString(
                                Item.conversationtopic.ToString)) & "','" & StrKey & "',0,0,0,0,0,'',0)"

                        MileVex.ValdeRia.Principal.ClsSQL.JExecuteSQL(MileVex.ValdeRia.Principal.mySQL, True)
                        If MileVex.ValdeRia.Principal.ClsSQL.ErrorDescription <> "" Then
                            MileVex.ValdeRiaLog.M_Log.ProcessError("Application_ItemSend", 0,
                                                                 MileVex.ValdeRia.Principal.ClsSQL.ErrorDescription,
                                                                 MileVex.ValdeRia.Principal.mySQL, True)
                        End If
                        MileVex.ValdeRia.Principal.ClsSQL.SqlCloseConnection()

                        'EMAIL VINCULADO AO DOC 
                        MileVex.ValdeRia.Principal.ClsSQL = New MileVex.ValdeRia.cSQL
                        MileVex.ValdeRia.Principal.ClsSQL.SetSQLServer(MileVex.ValdeRia.Principal.PP.DataSource,
                                                                        MileVex.ValdeRia.Principal.PP.Database,
                                                                        MileVex.ValdeRia.Principal.PP.UserName,
                                                                        MileVex.ValdeRia.Principal.PP.Password,
                                                                        MileVex.ValdeRia.Principal.PP.IntegratedSecurity)

                        MileVex.ValdeRia.Principal.mySQL = ""
                        MileVex.ValdeRia.Principal.mySQL = "insert into R_DEMAIL(ID_EMAIL,ID_DOC) values(" &
                                                            MileVex.ValdeRia.Principal.myIdEmailRule & "," &
                                                            MileVex.ValdeRia.Principal.idoc & ")"
                        MileVex.ValdeRia.Principal.ClsSQL.JExecuteSQL(MileVex.ValdeRia.Principal.mySQL, True)
                        If MileVex.ValdeRia.Principal.ClsSQL.ErrorDescription <> "" Then
                            MileVex.ValdeRiaLog.M_Log.ProcessError("Application_ItemSend", 0,
                                                                 MileVex.ValdeRia.Principal.ClsSQL.ErrorDescription,
                                                                 MileVex.ValdeRia.Principal.mySQL, True)

                        End If
                        MileVex.ValdeRia.Principal.ClsSQL.SqlCloseConnection()


                        'UPDATE EMAILS.FULLPATH_MSG
                        MileVex.ValdeRia.Principal.ClsSQL = New MileVex.ValdeRia.cSQL
                        MileVex.ValdeRia.Principal.ClsSQL.SetSQLServer(MileVex.ValdeRia.Principal.PP.DataSource,
                                                                        MileVex.ValdeRia.Principal.PP.Database,
                                                                        MileVex.ValdeRia.Principal.PP.UserName,
                                                                        MileVex.ValdeRia.Principal.PP.Password,
                                                                        MileVex.ValdeRia.Principal.PP.IntegratedSecurity)

                        MileVex.ValdeRia.Principal.mySQL = ""
                        ' Points the email row at the stored .msg through its relative path.
                        MileVex.ValdeRia.Principal.mySQL = "UPDATE EMAILS SET FULLPATH_MSG ='" & FullDirectory &
                                                            "' WHERE ID_EMAIL=" & MileVex.ValdeRia.Principal.myIdEmailRule
                        MileVex.ValdeRia.Principal.ClsSQL.JExecuteSQL(MileVex.ValdeRia.Principal.mySQL, True)
                        If MileVex.ValdeRia.Principal.ClsSQL.ErrorDescription <> "" Then
                            MileVex.ValdeRiaLog.M_Log.ProcessError("Application_ItemSend", 0,
                                                                 MileVex.ValdeRia.Principal.ClsSQL.ErrorDescription,
                                                                 MileVex.ValdeRia.Principal.mySQL, True)
                        End If
                        MileVex.ValdeRia.Principal.ClsSQL.SqlCloseConnection()
                    End If '=====================?FIM do if do Idoc> =0 em BD.append doc

                    ' The body is stored only when it is non-empty after trimming. Quotes are
                    ' doubled before Cifrar, so the encoded text is that of the doubled body.
                    If Trim(Item.Body) <> "" Then
                        Dim myTxtBodyMail As String = ""

                        myTxtBodyMail = Trim(Item.Body)

                        myTxtBodyMail = Replace(myTxtBodyMail, "'", "''")
                        myTxtBodyMail = Trim(MileVex.ValdeRia.M_Cifrar.Cifrar(myTxtBodyMail, False))


                        'UPDATE DO CAMPO MENSAGEM
                        MileVex.ValdeRia.Principal.mySQL = "SELECT * FROM EMAILS WHERE ID_EMAIL=" &
                                                            MileVex.ValdeRia.Principal.myIdEmailRule
                        ' Uses the JExecuteSQL overload that takes a select, a table, a column and
                        ' a value to write the MENSAGEM column of this email's row. It works on
                        ' whichever cSQL instance ClsSQL last held.
                        If MileVex.ValdeRia.Principal.ClsSQL.JExecuteSQL(MileVex.ValdeRia.Principal.mySQL, "EMAILS",
                                                                          "MENSAGEM", myTxtBodyMail) =
                           0 Then
                            MileVex.ValdeRia.Principal.ClsSQL.SqlCloseConnection()
                        End If

                    End If


' Reached after recording or from the jump above. A positive IDDET ends the rule loop; otherwise
' the next rule id is tried.
NextrulePosItem:
                    'se encontrou o IDDET SAI/OU TEM DE TESTAR COM OUTRO
                    If IDDET > 0 Then Exit For

                Next


            End If
        End If

    End Sub

    ''' <summary>
    ''' Outlook passes the entry ids of newly arrived items as one comma-separated string. Each id
    ''' is resolved to an item and passed to VerificaRules, but only when entrance checks are on.
    ''' The Try wraps the whole loop, so one exception ends the rest of the batch.
    ''' </summary>
    Private Sub Application_NewMailEx(ByVal EntryIDCollection As String) Handles Application.NewMailEx
        Try


            If MileVex.ValdeRia.Principal.myCheckRulesOnEntrance = True Then
                Dim myCollection As Object
                Dim NEntryID As Integer
                'string properties' are declared with "AS" but when you read them from OL object they are
                'returned as COM strnig type "_STR" that you have convert back to string when you supply it
                'to another function that requires string type argument as Namespace.GetItemFromID() does

                myCollection = Split(EntryIDCollection, ",")
                NEntryID = 0
                ' Split gives a 0-based array, so the loop runs from 0 to its upper bound. For
                ' example, two ids give an upper bound of 1 and two passes.
                Do While NEntryID <= UBound(myCollection)
                    Dim myMailItem As Outlook.MailItem
                    ' An item that is not a MailItem, such as a meeting request, is skipped, and the
                    ' remaining ids in this batch are still checked.
                    myMailItem = TryCast(Application.Session.GetItemFromID(myCollection(NEntryID)), Outlook.MailItem)
                    Dim iex As Integer = 0
                    Dim vermessage As String = ""
                    ' iex and vermessage are fresh for each item and are not read after the call.
                    If myMailItem IsNot Nothing Then MileVex.ValdeRia.Principal.VerificaRules(myMailItem, iex, vermessage)
                    NEntryID = NEntryID + 1
                Loop

            End If
        Catch ex As Exception
            MileVex.ValdeRiaLog.M_Log.ProcessError("MileVexEmails- Application- NewMailEx", 0, ex.Message, ex.ToString,
                                                 True)
        End Try
    End Sub
    ''' <summary>
    ''' No BuildMenuOption call in this class creates this button, which is why BuildTopMenu and
    ''' Explorer_Activate test it for Nothing.
    ''' </summary>
    Private WithEvents ExportarContactos As Microsoft.Office.Core.CommandBarButton

    Private Sub ExportarContactos_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton,
                                        ByRef CancelDefault As Boolean) Handles ExportarContactos.Click
        Try
            Dim f As New WinForm_ExportarContactos
            f.Show()
            f.Refresh()

        Catch ex As Exception
            MileVex.ValdeRiaLog.M_Log.ProcessError("ExportarContactos_Click", 0, ex.Message, ex.ToString, True)
        End Try
    End Sub
    ''' <summary>
    ''' Set only when the connection flag is False in BuildTopMenu; this class handles no event from
    ''' it.
    ''' </summary>
    Private WithEvents ToolBarInfoDB As Microsoft.Office.Core.CommandBarButton

    ''' <summary>
    ''' Built without a leading separator, and disabled with the other mail buttons when access is
    ''' missing.
    ''' </summary>
    Private WithEvents SharedCalendar As Microsoft.Office.Core.CommandBarButton

    Private Sub SharedCalendar_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton,
                                     ByRef CancelDefault As Boolean) Handles SharedCalendar.Click
        Try
            Dim f As New WinForm_SharedCalendar
            f.Show()
            f.Refresh()
        Catch ex As Exception
            MileVex.ValdeRiaLog.M_Log.ProcessError("SharedCalendar_Click", 0, ex.Message, ex.ToString, True)
        End Try
    End Sub

    ''' <summary>
    ''' Its click opens WinForm_Movimentos. Like the other mail buttons, it stays enabled only with
    ''' a user id and privilege 13.
    ''' </summary>
    Private WithEvents EmailsClassificados As Microsoft.Office.Core.CommandBarButton

    Private Sub EmailsClassificados_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton,
                                          ByRef CancelDefault As Boolean) Handles EmailsClassificados.Click
        Try
            Dim f As New WinForm_Movimentos
            f.Show()
            f.Refresh()
        Catch ex As Exception
            MileVex.ValdeRiaLog.M_Log.ProcessError("EmailsClassificados_Click", 0, ex.Message, ex.ToString, True)
        End Try
    End Sub

    ''' <summary>
    ''' This is the only menu entry that BuildTopMenu leaves enabled, so a user without access can
    ''' still identify themselves.
    ''' </summary>
    Private WithEvents Login As Microsoft.Office.Core.CommandBarButton
    Private Sub Login_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) _
        Handles Login.Click
        Try
            Dim f As New WinForm_Login
            f.Show()
            f.Refresh()
        Catch ex As Exception
            MileVex.ValdeRiaLog.M_Log.ProcessError("Login_Click", 0, ex.Message, ex.ToString, True)
        End Try
    End Sub

    ''' <summary>Set once Outlook's window closes; Shutdown then leaves the database and Outlook alone.</summary>
    Private myExplorer_Closed As Boolean

    ''' <summary>
    ''' Only the explorer captured at startup raises this event; Shutdown reads the flag.
    ''' </summary>
    Private Sub Explorer_Close() Handles Explorer.Close
        myExplorer_Closed = True
    End Sub

    ''' <summary>
    ''' Only ever enables buttons; BuildTopMenu is the only place that disables them. Runs on each
    ''' activation of the explorer and needs both a user id and Login_OK, which in this class
    ''' becomes True only in BuildTopMenu. If the buttons were never built, the assignment fails and
    ''' the empty Catch hides it.
    ''' </summary>
    Private Sub Explorer_Activate() Handles Explorer.Activate
        Try
            If MileVex.ValdeRia.Principal.ID_UTILIZADOR_CORRENTE > 0 And MileVex.ValdeRia.Principal.Login_OK = True Then
                ClassificaEmail.Enabled = True
                ClassificaEmailFiltro.Enabled = True
                RegrasEmail.Enabled = True
                TarefasCalendarioEmail.Enabled = True
                If ExportarContactos IsNot Nothing Then
                    ExportarContactos.Enabled = True
                End If
                SharedCalendar.Enabled = True

                ToolBarClassificaEmailBtn.Enabled = True
                EmailsClassificados.Enabled = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Converts a System.Drawing image into the IPictureDisp that command bar buttons use. On any
    ''' failure the picture is left unchanged and nothing is logged.
    ''' </summary>
    Private Sub LoadImage2Picture(ByRef thePicture As stdole.IPictureDisp, ByVal theImage As Image)
        Try
            ' A new converter is created on each call. It is never sited or shown and is used only
            ' to reach AxHost's protected conversion.
            Dim axConverter As New AXHostConverter

            thePicture = axConverter.ImageToPictureDisp(theImage)

            axConverter = Nothing
        Catch ex As Exception
        End Try
    End Sub

    'The following class is used to call a memeber of System.Windows.Forms.AxHost which is portected
    'So, by building a derived friend class then we perform the conversion
    'this permits to convert the above image to this

    Private Class AXHostConverter
        Inherits System.Windows.Forms.AxHost

        ''' <summary>
        ''' In VB a Sub named like the class is an ordinary method, not a constructor; construction
        ''' goes through New below.
        ''' </summary>
        Public Sub AxHostConverter()
        End Sub
        ''' <summary>
        ''' AxHost's constructor requires a class id string. A fresh GUID fills it, and no control
        ''' is ever created from it.
        ''' </summary>
        Public Sub New()
            MyBase.New(Guid.NewGuid.ToString())
        End Sub
        ''' <summary>
        ''' Returns the result of GetIPictureDispFromPicture as is.
        ''' </summary>
        Public Function ImageToPictureDisp(ByVal theImage As Image) As stdole.IPictureDisp
            Dim myPic As stdole.IPictureDisp

            myPic = GetIPictureDispFromPicture(theImage)
            Return myPic
        End Function
    End Class

End Class
