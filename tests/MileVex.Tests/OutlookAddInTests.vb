Imports NUnit.Framework
Imports System.IO
Imports System.Windows.Forms
Imports MileVex.ValdeRia
Imports Outlook = Microsoft.Office.Interop.Outlook

' 030 PribeTec, the Outlook add-in, started on the stand-in Outlook as its host starts it (the
' factory, the add-in's startup, its ribbon) and driven through its own windows and handlers.
<TestFixture>
Public Class OutlookAddInTests
    Inherits TestBase

    ''' <summary>
    ''' Outlook application that every test in the class uses for its folders, explorer selection,
    ''' contacts, Send and Receive. It is created once in StartAddIn and never replaced, so items
    ''' added by one test stay in its folders for the tests after it.
    ''' </summary>
    Private App As Outlook.Application
    ''' <summary>
    ''' Ribbon whose buttons the tests click to open the add-in's windows. It is only available
    ''' after StartAddIn has run the add-in's startup.
    ''' </summary>
    Private Ribbon As PribeTec.Ribbon1

    ''' <summary>
    ''' Runs once before any test. The rows it seeds are never deleted, so each test can rely on
    ''' user 3001, client 3001 and folder 3001, and on the sent-items rule 3001.
    ''' </summary>
    <OneTimeSetUp>
    Public Sub StartAddIn()
        ' Person 3001 becomes the logged-in user and the lawyer, and person 3002 becomes the
        ' client. The names pass through Cifra before insertion, as the password does in the next
        ' row.
        Exec("INSERT INTO PESSOAS (ID_PESSOA, NOME, EMAIL) VALUES (3001, " & Cifra("Rita Sousa") & ", 'rita@escritorio.example'), (3002, " & Cifra("Lopes Lda") & ", 'geral@lopes.example')")
        ' User 3001 is active (INACTIVO 0). Its login is the default user of LogIn, and the
        ' password given to Cifra here is the one the tests pass as the right password.
        Exec("INSERT INTO UTILIZA (ID_UTILIZA, ID_PESSOA, EMAIL1, INACTIVO, LOGIN, PASSWORD) VALUES (3001, 3001, 'rita@escritorio.example', 0, 'rita', " & Cifra("Segredo1") & ")")
        ' Puts user 3001 in group 3001, the group that is granted privilege 13 below.
        Exec("INSERT INTO GR_UTIL (ID_GRUPO, ID_UTILIZA) VALUES (3001, 3001)")
        Exec("INSERT INTO ADV (ID_ADV, ID_PESSOA, INACTIVO) VALUES (3001, 3001, 0)")
        Exec("INSERT INTO R_GRU_PR (ID_GRUPO, ID_PRIV) VALUES (3001, 13)")
        ' Client 3001, numbered C3001, with person 3002 and lawyer 3001. The search test finds it
        ' by this number.
        Exec("INSERT INTO CLIENTES (ID_CLIENTE, ID_PESSOA, NUMERO, CONTENCIOSO, ID_PARENT, ID_ADV, ID_BLOQUE) VALUES (3001, 3002, 'C3001', 0, 0, 3001, 0)")
        ' Folder 3001, numbered P3001, under client 3001. The filter test searches for this
        ' number, and every filing assertion checks ID_PASTA 3001.
        Exec("INSERT INTO PASTAS (ID_PASTA, ID_CLIENTE, NUMERO, DES) VALUES (3001, 3001, 'P3001', 'Arrendamento')")
        ' Rule 3001 has TAG_ITEMSENT 1 and files mail sent to this address into folder 3001. The
        ' sending test and the classified-emails test depend on it.
        Exec("INSERT INTO REGRAS_MILEVEXEMAILS (ID_REGRAOUTLOOK, REGRA_NOME, ID_UTILIZADOR, TAG_EMAILDE, TAG_IDPASTA, TAG_CRIADILIGENCIA, TAG_ITEMSENT, TAG_ITEMSENTDURATION, TAG_ITEMTYPE) " &
             "VALUES (3001, 'Enviados Lopes', 3001, 'contas@lopes.example', 3001, 1, 1, 0, 2)")
        App = New Outlook.Application()
        ' Answers OK to any message box raised while the add-in and ribbon start. It is stopped
        ' once the ribbon has loaded, so its scope is startup only.
        Dim t = AnswerMessageBoxes(DialogResult.OK)
        ' The add-in gets a factory over App, as its host would supply, and Nothing as its second
        ' argument.
        Dim addIn As New PribeTec.PribeTec(New Microsoft.Office.Tools.Outlook.Factory(App), Nothing)
        ' Startup runs before the ribbon is built, in the host's order. The ribbon below is then
        ' obtained through PribeTec.Globals.Factory.
        addIn.HostStartup()
        Ribbon = New PribeTec.ThisRibbonCollection(PribeTec.Globals.Factory.GetRibbonFactory()).Ribbon1
        Ribbon.HostLoad()
        t.Stop()
    End Sub

    ''' <summary>Logs in through the ribbon's Login window, in the domain when one is given.</summary>
    Private Sub LogIn(password As String, Optional user As String = "rita", Optional domain As String = "")
        ' Answers OK to the boxes a refused or accepted login may raise, so the click returns
        ' instead of waiting on a dialog.
        Dim t = AnswerMessageBoxes(DialogResult.OK)
        Ribbon.btnLogin.PerformClick()
        ' The login window is found among the open forms, and Single throws unless exactly one is
        ' open at this point.
        Dim login = Application.OpenForms.OfType(Of PribeTec.WinForm_Login).Single()
        ' With the default empty domain no domain is chosen. The user and password are then
        ' checked without the directory.
        login.cmbDominios.Text = domain
        login.txtNome.Text = user
        login.txtPwd.Text = password
        login.cmdOk.PerformClick()
        t.Stop()
    End Sub

    ''' <summary>
    ''' Builds a mail in memory with both its received and sent times set to now and a fixed body.
    ''' The subject is copied into the conversation topic, and the sender name and address both come
    ''' from the one argument. Every address in to becomes a To recipient. The mail is placed in no
    ''' folder; callers add it to the inbox, Send it or Receive it.
    ''' </summary>
    Private Function Mail(subject As String, from As String, ParamArray [to]() As String) As Outlook.MailItem
        Dim m As New Outlook.MailItem(App) With {.Subject = subject, .ConversationTopic = subject, .SenderName = from, .SenderEmailAddress = from, .ReceivedTime = Now, .SentOn = Now, .Body = "Texto"}
        For Each a In [to]
            m.Recipients.Add(a).Type = Outlook.OlMailRecipientType.olTo
        Next
        Return m
    End Function

    <Test>
    Public Sub Login_WithTheRightPassword_OpensTheSession_AndAWrongOneDoesNot_NorInTheDirectory()
        ' The wrong password is tried first, so the asserts after it check the state of a refused
        ' login.
        LogIn("errada")
        Assert.IsFalse(Principal.Login_OK)
        Assert.AreEqual(0, Principal.ID_UTILIZADOR_CORRENTE, "a refused login leaves no one logged in")
        LogIn("Segredo1")
        Assert.IsTrue(Principal.Login_OK)
        Assert.AreEqual(3001, Principal.ID_UTILIZADOR_CORRENTE)
        ' The login is returned upper-cased, even though it was typed in lower case.
        Assert.AreEqual("RITA", Principal.GetLoginUtilizador)

        ' With a domain chosen, the login is checked against the directory (ADServer).
        Using login As New PribeTec.WinForm_Login
            ' ValidateLogin is called on a window that is never shown, with the domain, user and
            ' password passed straight in.
            Assert.IsTrue(login.ValidateLogin("ESCRITORIO", "ana", "Segredo1"))
            Assert.IsFalse(login.ValidateLogin("ESCRITORIO", "ana", "errada"))
        End Using
        ' A user marked inactive is refused in the domain as with a password. Other fixtures' "ana"
        ' rows are set aside meanwhile.
        Exec("UPDATE UTILIZA SET LOGIN = 'ana.fora' WHERE LOGIN = 'ana'")
        ' The inactive user has a domain and no password column value. It joins the same group as
        ' user 3001 in the next row, so INACTIVO is the only thing that can cause the refusal.
        Exec("INSERT INTO UTILIZA (ID_UTILIZA, ID_PESSOA, INACTIVO, LOGIN, DOMINIO_AD) VALUES (3002, 3001, 1, 'ana', 'ESCRITORIO')")
        Exec("INSERT INTO GR_UTIL (ID_GRUPO, ID_UTILIZA) VALUES (3001, 3002)")
        ' The setting is turned on only for this login. The Finally block turns it off and removes
        ' user 3002 even when the assert fails, so later tests see the seeded state.
        Principal.PP.DefGeraisServer_49 = True
        Try
            LogIn("Segredo1", "ana", "ESCRITORIO")
            Assert.IsFalse(Principal.Login_OK)
        Finally
            Principal.PP.DefGeraisServer_49 = False
            Exec("DELETE FROM UTILIZA WHERE ID_UTILIZA = 3002")
            Exec("UPDATE UTILIZA SET LOGIN = 'ana' WHERE LOGIN = 'ana.fora'")
        End Try
    End Sub

    <Test>
    Public Sub RuleCreatedInItsWindow_ThenProcessRulesNow_FilesTheMatchingMail()
        LogIn("Segredo1")
        ' Both inbox mails share one subject, and only this one comes from the address the rule
        ' will use. The later count of 1 together with the DE_ENDERECO check therefore shows that
        ' only the matching mail was filed.
        Dim hit = Mail("Pedido de parecer", "geral@lopes.example")
        App.Session.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderInbox).Items.Add(hit)
        App.Session.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderInbox).Items.Add(Mail("Pedido de parecer", "outro@outro.example"))

        ' Answers OK to the boxes of the rule window and of the rules run. It stays active until
        ' the run ends.
        Dim t = AnswerMessageBoxes(DialogResult.OK)
        Dim rule As New PribeTec.WinForm_CriaRules
        rule.Show()
        rule.cmbPastaOutlook.Text = "Mailbox\Inbox"
        ' The refresh handler runs before the client and folder lists are read. Single throws
        ' unless exactly one item of value 3001 is present afterwards.
        Handle(rule, "BTNAtualizar_Click")
        rule.cmbClientesRule.SelectedItem = rule.cmbClientesRule.Items.Cast(Of ValueDescriptionPair).Single(Function(v) v.Value = 3001)
        rule.cmbPastasRule.SelectedItem = rule.cmbPastasRule.Items.Cast(Of ValueDescriptionPair).Single(Function(v) v.Value = 3001)
        rule.txtEnderecoRule.Text = "geral@lopes.example"
        rule.cmbRecipienteType.SelectedIndex = 0
        ' The address is saved into the window before classifying. The stored rule must carry it
        ' in TAG_EMAILDE.
        Handle(rule, "btnSaveEnderecoEmail_Click")
        rule.chkCriarDiligencia.Checked = True
        Handle(rule, "cmdClassificar_Click")
        ' The new rule must have TAG_ITEMSENT 0, a rule on received mail, unlike the seeded rule
        ' 3001, which is on sent mail.
        Assert.AreEqual(1, Scalar("SELECT COUNT(*) FROM REGRAS_MILEVEXEMAILS WHERE ID_UTILIZADOR = 3001 AND TAG_EMAILDE = 'geral@lopes.example' AND TAG_IDPASTA = 3001 AND TAG_ITEMSENT = 0 AND TAG_CRIADILIGENCIA = 1"))

        ' Processes the rules now over the inbox the test filled. The filed mail is looked up by
        ' its subject, joined through its task to folder 3001.
        Ribbon.btnRegrasGo.PerformClick()
        t.Stop()
        Assert.AreEqual(1, Scalar("SELECT COUNT(*) FROM EMAILS E INNER JOIN TAREFAS T ON E.ID_DET = T.ID_DET WHERE E.ASSUNTO = 'Pedido de parecer' AND T.ID_PASTA = 3001"))
        Assert.AreEqual("geral@lopes.example", Scalar("SELECT DE_ENDERECO FROM EMAILS WHERE ASSUNTO = 'Pedido de parecer'"))
    End Sub

    <Test>
    Public Sub ReceivingAMailFromARulesAddress_FilesIt_WhenTheUsersEntranceRulesAreOn()
        ' Gives user 3001 setting number 1 with value 1, which the test name calls the user's
        ' entrance rules. The setting must exist before LogIn for the received mail to be filed.
        Exec("INSERT INTO DEF_MILEVEXEMAILS (ID_UTILIZADOR, NR_REGRAJEMAILS, VALOR_REGRAJEMAILS) VALUES (3001, 1, 1)")
        ' Rule 3002 is on received mail (TAG_ITEMSENT 0) from this address into folder 3001.
        Exec("INSERT INTO REGRAS_MILEVEXEMAILS (ID_REGRAOUTLOOK, REGRA_NOME, ID_UTILIZADOR, TAG_EMAILDE, TAG_IDPASTA, TAG_CRIADILIGENCIA, TAG_ITEMSENT, TAG_ITEMTYPE) " &
             "VALUES (3002, 'Tribunal', 3001, 'secretaria@tribunal.example', 3001, 1, 0, 1)")
        LogIn("Segredo1")
        ' A meeting request arriving in the same batch does not stop the mail after it.
        App.Receive(New Outlook.AppointmentItem With {.Subject = "Reuniao"}, Mail("Notificacao de sentenca", "secretaria@tribunal.example"))
        Assert.AreEqual(1, Scalar("SELECT COUNT(*) FROM EMAILS E INNER JOIN TAREFAS T ON E.ID_DET = T.ID_DET WHERE E.ASSUNTO = 'Notificacao de sentenca' AND T.ID_PASTA = 3001"))
    End Sub

    <Test>
    Public Sub SendingAMailToARulesAddress_FilesItWithItsAttachmentAndItsMsg()
        LogIn("Segredo1")
        ' Sent by the user to the address of the seeded sent-items rule 3001, so folder 3001 is
        ' the expected target.
        Dim sent = Mail("Nota de honorarios", "rita@escritorio.example", "contas@lopes.example")
        sent.ReceivedTime = Nothing ' a mail being sent has not been received
        File.WriteAllText(WorkDir & "nota.txt", "Honorarios de dezembro")
        sent.Attachments.Add(WorkDir & "nota.txt")
        ' Send returns True for the mail. The filing is checked afterwards in the database.
        Assert.IsTrue(App.Send(sent))

        ' ENVIADO 1 marks the stored mail as sent. A null id means it was not filed into folder
        ' 3001.
        Dim id = Scalar("SELECT E.ID_EMAIL FROM EMAILS E INNER JOIN TAREFAS T ON E.ID_DET = T.ID_DET WHERE E.ASSUNTO = 'Nota de honorarios' AND T.ID_PASTA = 3001 AND E.ENVIADO = 1")
        Assert.IsNotNull(id)
        Dim docs = Column("SELECT D.FULLPATH FROM DOC D INNER JOIN R_DEMAIL R ON R.ID_DOC = D.ID_DOC WHERE R.ID_EMAIL = " & id & " ORDER BY D.ID_DOC")
        ' Two documents are linked to the mail. In ID_DOC order the attachment comes first and the
        ' saved message second, as the next two asserts read them.
        Assert.AreEqual(2, docs.Count)
        Assert.AreEqual("Honorarios de dezembro", File.ReadAllText(Principal.PP.DocPath & docs(0)))
        StringAssert.Contains("Subject: Nota de honorarios", File.ReadAllText(Principal.PP.DocPath & docs(1)))
        ' The saved message's path is also the mail's FULLPATH_MSG.
        Assert.AreEqual(docs(1), Scalar("SELECT FULLPATH_MSG FROM EMAILS WHERE ID_EMAIL = " & id))
        ' TDATA begins with today's date as eight digits of year, month and day. Only this prefix
        ' is checked, since the send time is not fixed.
        StringAssert.StartsWith(Today.ToString("yyyyMMdd"), CStr(Scalar("SELECT TDATA FROM EMAILS WHERE ID_EMAIL = " & id)))
    End Sub

    <Test>
    Public Sub ClassifiedEmails_ListsASentMail_ExportsTheGridToExcel_AndOpensItsMsg()
        LogIn("Segredo1")
        ' The seeded sent-items rule files this mail, which gives the classified-emails list a row
        ' to show.
        Assert.IsTrue(App.Send(Mail("Parecer final", "rita@escritorio.example", "contas@lopes.example")))
        Dim t = AnswerMessageBoxes(DialogResult.OK)
        Ribbon.btnEmailsClassificados.PerformClick()
        Dim f = Application.OpenForms.OfType(Of PribeTec.WinForm_Movimentos).Single()
        ' The list is refreshed before it is searched. Single then requires exactly one grid row
        ' with a cell equal to the subject.
        Handle(f, "cmdActualizar_Click")
        Dim row = f.UltraGrid1.Rows.Cast(Of DataGridViewRow).Single(Function(r) r.Cells.Cast(Of DataGridViewCell).Any(Function(c) "Parecer final".Equals(c.Value)))
        Handle(f, "cmdExportar_Click")
        ' Simulates a left double click on that row's header: column -1, the row's index, two
        ' clicks. The handler is expected to open the mail into myItem.
        CallMember(f, "UltraGrid1_RowHeaderMouseDoubleClick", f.UltraGrid1, New DataGridViewCellMouseEventArgs(-1, row.Index, 0, 0, New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0)))
        t.Stop()
        Assert.AreEqual("Parecer final", f.myItem.Subject)
        ' The export writes exactly one file matching the pattern into the EXPORTAR folder under
        ' the data folder, or Single throws.
        Dim xls = Directory.GetFiles(Path.Combine(DataFolder(), "EXPORTAR"), "EmailsClassificados_*.xls").Single()
        Using fs = File.OpenRead(xls)
            Dim sheet = New NPOI.HSSF.UserModel.HSSFWorkbook(fs).GetSheetAt(0)
            ' Rows 5 to LastRowNum are searched. For example, LastRowNum 7 gives Range(5, 3),
            ' which is rows 5, 6 and 7. Rows before 5 are not looked at.
            Assert.IsTrue(Enumerable.Range(5, sheet.LastRowNum - 4).Any(Function(i) sheet.GetRow(i).Cells.Any(Function(c) c.ToString() = "Parecer final")))
        End Using
    End Sub

    <Test>
    Public Sub NewTask_WithAParticipantFromExportContacts_IsSavedInTheFolderAndInOutlook()
        ' The office's regional format, which the task window's date and time pickers are read in.
        Dim culture = CType(Globalization.CultureInfo.CurrentCulture.Clone(), Globalization.CultureInfo)
        ' With these patterns the pickers' text reads as four-digit year, month and day, and as
        ' 24-hour hours and minutes.
        culture.DateTimeFormat.ShortDatePattern = "yyyy-MM-dd" : culture.DateTimeFormat.LongTimePattern = "HH:mm"
        ' The culture is saved here and put back once the window has been used, before the
        ' asserts.
        Dim before = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = culture
        LogIn("Segredo1")
        Dim contact = DirectCast(App.CreateItem(Outlook.OlItemType.olContactItem), Outlook.ContactItem)
        ' The contact is saved into Outlook so the export-contacts window can list it under its
        ' FileAs text.
        contact.FileAs = "Joao Lopes" : contact.Email1Address = "joao@lopes.example" : contact.Save()
        Dim tasks As String = "SELECT COUNT(*) FROM TAREFAS WHERE ID_PASTA = 3001"
        ' The task count before the window is used. The test expects exactly one more task in
        ' folder 3001 afterwards.
        Dim count As Integer = CInt(Scalar(tasks))

        Dim t = AnswerMessageBoxes(DialogResult.OK)
        Ribbon.btnNovaTarefa.PerformClick()
        Dim f = Application.OpenForms.OfType(Of PribeTec.WinForm_Task).Single()
        f.txtPara.Text = "rita@escritorio.example"
        f.cmdGetContactos.PerformClick()
        Dim contacts = Application.OpenForms.OfType(Of PribeTec.WinForm_ExportarContactos).Single()
        For Each i As ListViewItem In contacts.ListView1.Items
            ' Ticks only the contact saved above and unticks every other listed item, so exactly
            ' one participant is added.
            i.Checked = (i.Text = "Joao Lopes")
        Next
        contacts.cmdOk.PerformClick()
        Handle(f, "BTNAtualizar_Click")
        f.cmbClientes.SelectedItem = f.cmbClientes.Items.Cast(Of ValueDescriptionPair).Single(Function(v) v.Value = 3001)
        f.cmbPastas.SelectedItem = f.cmbPastas.Items.Cast(Of ValueDescriptionPair).Single(Function(v) v.Value = 3001)
        f.txtDescricao.Text = "Reuniao com cliente"
        ' With the calendar box ticked, saving also creates an appointment with the description as
        ' its subject.
        f.chkCalendar.Checked = True
        f.cmdGravar.PerformClick()
        t.Stop()
        Threading.Thread.CurrentThread.CurrentCulture = before

        Assert.AreEqual(count + 1, CInt(Scalar(tasks)))
        Dim appt = App.Session.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderCalendar).Items.Cast(Of Outlook.AppointmentItem).Single(Function(a) a.Subject = "Reuniao com cliente")
        ' The participants come in order: the address typed in the To box first, then the contact
        ' picked from the list.
        Assert.AreEqual({"rita@escritorio.example", "joao@lopes.example"}, appt.Recipients.Cast(Of Outlook.Recipient).Select(Function(r) r.Address).ToArray())
    End Sub

    ''' <summary>Opens the ribbon's "Classificar Email" on the selected mails and picks the client's folder.</summary>
    Private Function OpenClassify(ParamArray selected() As Outlook.MailItem) As PribeTec.WinForm_ClassificarEmail
        ' Each mail is added to the inbox before being selected, so the ribbon acts on items in a
        ' folder.
        For Each m In selected
            App.Session.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderInbox).Items.Add(m)
        Next
        App.ActiveExplorer().Selection.SetItems(selected)
        Ribbon.btnClassificarEmail.PerformClick()
        ' Processes pending window messages so the classify window can appear before the open
        ' forms are searched.
        Application.DoEvents()
        Dim f = Application.OpenForms.OfType(Of PribeTec.WinForm_ClassificarEmail).SingleOrDefault()
        ' Returns Nothing when no window opened, as happens when nothing was selected.
        If f Is Nothing Then Return Nothing
        ' Client 3001 and its folder 3001 are chosen, so each caller only has to set its own
        ' options and classify.
        f.cmbClientes.SelectedItem = f.cmbClientes.Items.Cast(Of ValueDescriptionPair).Single(Function(v) v.Value = 3001)
        f.cmbPastas.SelectedItem = f.cmbPastas.Items.Cast(Of ValueDescriptionPair).Single(Function(v) v.Value = 3001)
        Return f
    End Function

    <Test>
    Public Sub ClassifyOneMail_WithOneTickedAttachment_FilesItUnderANewTask_AndNothingSelectedIsRefused()
        LogIn("Segredo1")
        ' Answers Yes to the boxes raised while classifying.
        Dim t = AnswerMessageBoxes(DialogResult.Yes)
        ' With no mail selected no classify window opens, so OpenClassify returns Nothing.
        Assert.IsNull(OpenClassify())

        Dim m = Mail("Escritura de compra", "geral@lopes.example", "rita@escritorio.example")
        File.WriteAllText(WorkDir & "escritura.txt", "Escritura")
        File.WriteAllText(WorkDir & "rascunho.txt", "Rascunho")
        m.Attachments.Add(WorkDir & "escritura.txt")
        m.Attachments.Add(WorkDir & "rascunho.txt")
        Dim f = OpenClassify(m)
        Assert.AreEqual("Escritura de compra", f.txtAssunto.Text)
        ' Unticks the second attachment, so only the first one should be filed.
        f.cmbFicheiros.SetItemChecked(1, False)
        f.CheckBox1.Checked = True
        f.cmdClassificar.PerformClick()
        t.Stop()

        Dim id = Scalar("SELECT E.ID_EMAIL FROM EMAILS E INNER JOIN TAREFAS T ON E.ID_DET = T.ID_DET WHERE E.ASSUNTO = 'Escritura de compra' AND T.ID_PASTA = 3001")
        Assert.IsNotNull(id)
        Dim docs As New List(Of String)
        Using cn = Cnn(), cmd As New System.Data.SqlClient.SqlCommand("SELECT D.DES, D.FULLPATH FROM DOC D INNER JOIN R_DEMAIL R ON R.ID_DOC = D.ID_DOC WHERE R.ID_EMAIL = " & id & " ORDER BY D.ID_DOC", cn), r = cmd.ExecuteReader()
            ' Each document is recorded as its description and the first 9 characters of its file.
            ' "Escritura" is exactly 9 characters, so the filed attachment gives
            ' "escritura.txt|Escritura".
            While r.Read() : docs.Add(r.GetString(0) & "|" & File.ReadAllText(Principal.PP.DocPath & r.GetString(1)).Substring(0, 9)) : End While
        End Using
        CollectionAssert.Contains(docs, "escritura.txt|Escritura")
        Assert.IsFalse(docs.Any(Function(d) d.StartsWith("rascunho.txt")))
    End Sub

    <Test>
    Public Sub ClassifyTwoSelectedMails_FilesBoth_AsSentMailWhenTicked()
        LogIn("Segredo1")
        Dim t = AnswerMessageBoxes(DialogResult.Yes)
        Dim f = OpenClassify(Mail("Renda de janeiro", "geral@lopes.example"), Mail("Renda de fevereiro", "geral@lopes.example"))
        ' The subject list holds one entry per selected mail.
        Assert.AreEqual(2, f.cmbAssunto.Items.Count)
        ' Ticking sent mail makes both mails stored with ENVIADO 1, which the count of 2 checks.
        f.chkCorreioEnviado.Checked = True
        f.cmdClassificar.PerformClick()
        t.Stop()
        Assert.AreEqual(2, Scalar("SELECT COUNT(*) FROM EMAILS E INNER JOIN TAREFAS T ON E.ID_DET = T.ID_DET WHERE E.ASSUNTO IN ('Renda de janeiro', 'Renda de fevereiro') AND T.ID_PASTA = 3001 AND E.ENVIADO = 1"))
    End Sub

    <Test>
    Public Sub ClassifyByFilter_FilesTheSelectedMailWithItsAttachmentUnderANewTaskOfTheFoundFolder()
        LogIn("Segredo1")
        Dim m = Mail("Contrato revisto", "geral@lopes.example", "rita@escritorio.example")
        File.WriteAllText(WorkDir & "contrato.txt", "Clausula 1")
        m.Attachments.Add(WorkDir & "contrato.txt")
        App.Session.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderInbox).Items.Add(m)
        App.ActiveExplorer().Selection.SetItems(m)

        Dim t = AnswerMessageBoxes(DialogResult.OK)
        Ribbon.btnClassificarEmailFiltro.PerformClick()
        Dim f = Application.OpenForms.OfType(Of PribeTec.WinForm_ClassificaEmailFiltro).Single()
        ' Searches by the folder number, and the first result row is then clicked.
        f.txtFiltro.Text = "P3001"
        Handle(f, "cmdSearch_Click")
        ' A click on cell column 0, row 0 chooses the first folder found before classifying.
        CallMember(f, "UltraGridFiltro_CellContentClick", f.UltraGridFiltro, New DataGridViewCellEventArgs(0, 0))
        Handle(f, "cmdClassificar_Click")
        t.Stop()

        Dim id = Scalar("SELECT E.ID_EMAIL FROM EMAILS E INNER JOIN TAREFAS T ON E.ID_DET = T.ID_DET WHERE E.ASSUNTO = 'Contrato revisto' AND T.ID_PASTA = 3001")
        Assert.IsNotNull(id)
        ' Unlike the sending test, the stored TDATA must match the mail's SentOn exactly, to the
        ' second.
        Assert.AreEqual(m.SentOn.ToString("yyyyMMddHHmmss"), Scalar("SELECT TDATA FROM EMAILS WHERE ID_EMAIL = " & id))
        Dim path = Scalar("SELECT D.FULLPATH FROM DOC D INNER JOIN R_DEMAIL R ON R.ID_DOC = D.ID_DOC WHERE R.ID_EMAIL = " & id & " AND D.DES = 'contrato.txt'")
        Assert.AreEqual("Clausula 1", File.ReadAllText(Principal.PP.DocPath & path))
    End Sub

    <Test>
    Public Sub RulesProcess_CountsThisRunsMailsOnly()
        ' Rule 3004 leaves TAG_ITEMSENT out and files mail from this address into folder 3001.
        Exec("INSERT INTO REGRAS_MILEVEXEMAILS (ID_REGRAOUTLOOK, REGRA_NOME, ID_UTILIZADOR, TAG_EMAILDE, TAG_IDPASTA, TAG_CRIADILIGENCIA, TAG_ITEMTYPE) VALUES (3004, 'Cartorio', 3001, 'notario@cartorio.example', 3001, 1, 1)")
        LogIn("Segredo1")
        App.Session.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderInbox).Items.Add(Mail("Escritura marcada", "notario@cartorio.example"))
        Dim messages As New List(Of String)
        Using ReadMessageBoxes(messages)
            Ribbon.btnRegrasGo.PerformClick()
            ' The second run is on the same inbox. It must report nothing to file, so a mail filed
            ' by the first run is not counted again.
            Ribbon.btnRegrasGo.PerformClick()
        End Using
        Assert.AreEqual({"1 emails classificados.", "Não existem emails a classificar, de acordo com as regras existentes."}, messages.ToArray())
    End Sub

    <Test>
    Public Sub RuleKeyedOnTheCaseNumberInTheSubject_AndARuleOnACase_FileOnTheCase()
        ' PROC is a reserved word in SQL Server, so the table name is bracketed. The case number
        ' 3001/26.1T8LSB is the one that appears in the first mail's subject.
        Exec("INSERT INTO [PROC] (ID_PROC, ID_PASTA, NUMERO, DES) VALUES (3001, 3001, '3001/26.1T8LSB', 'Despejo')")
        ' Rule 3005 names no folder and sets TAG_NPROC, so the case must be found from the number
        ' in the subject.
        Exec("INSERT INTO REGRAS_MILEVEXEMAILS (ID_REGRAOUTLOOK, REGRA_NOME, ID_UTILIZADOR, TAG_EMAILDE, TAG_NPROC, TAG_CRIADILIGENCIA, TAG_ITEMTYPE) VALUES (3005, 'Citius', 3001, 'citius@tribunais.example', '1', 1, 1)")
        ' Rule 3006 names both folder 3001 and case 3001.
        Exec("INSERT INTO REGRAS_MILEVEXEMAILS (ID_REGRAOUTLOOK, REGRA_NOME, ID_UTILIZADOR, TAG_EMAILDE, TAG_IDPASTA, TAG_IDPROCESSO, TAG_CRIADILIGENCIA, TAG_ITEMTYPE) VALUES (3006, 'Despejo', 3001, 'inquilino@casa.example', 3001, 3001, 1, 1)")
        LogIn("Segredo1")
        Dim inbox = App.Session.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderInbox)
        inbox.Items.Add(Mail("Notificacao 3001/26.1T8LSB", "citius@tribunais.example"))
        inbox.Items.Add(Mail("Pagamento da renda", "inquilino@casa.example"))
        Using AnswerMessageBoxes(DialogResult.OK)
            Ribbon.btnRegrasGo.PerformClick()
        End Using
        For Each subject In {"Notificacao 3001/26.1T8LSB", "Pagamento da renda"}
            ' Each mail is checked through ACTOS on case 3001 instead of through TAREFAS on the
            ' folder.
            Assert.AreEqual(1, Scalar("SELECT COUNT(*) FROM EMAILS E INNER JOIN ACTOS A ON E.ID_DET = A.ID_DET WHERE E.ASSUNTO = '" & subject & "' AND A.ID_PROC = 3001"), subject)
        Next
    End Sub

    <Test>
    Public Sub ANewClassifyWindow_StartsWithNoFolderChosen()
        LogIn("Segredo1")
        Dim t = AnswerMessageBoxes(DialogResult.Yes)
        ' The first window has client and folder chosen by OpenClassify and is closed unused.
        OpenClassify(Mail("Primeira janela", "geral@lopes.example")).Close()
        Dim second = Mail("Segunda janela", "geral@lopes.example")
        App.Session.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderInbox).Items.Add(second)
        App.ActiveExplorer().Selection.SetItems(second)
        Ribbon.btnClassificarEmail.PerformClick()
        ' The second window is classified with nothing chosen. The count of 0 shows that the first
        ' window's choice did not carry over to it.
        Application.OpenForms.OfType(Of PribeTec.WinForm_ClassificarEmail).Single().cmdClassificar.PerformClick()
        t.Stop()
        Assert.AreEqual(0, Scalar("SELECT COUNT(*) FROM EMAILS E INNER JOIN TAREFAS T ON E.ID_DET = T.ID_DET WHERE E.ASSUNTO = 'Segunda janela' AND T.ID_PASTA = 3001"))
    End Sub

    <Test>
    Public Sub SearchWindow_FindsAClientByNumber_AndHandsItToTheClassifyWindow()
        LogIn("Segredo1")
        Dim t = AnswerMessageBoxes(DialogResult.OK)
        Dim f = OpenClassify(Mail("Procura de cliente", "geral@lopes.example"))
        ' Clears the client so the choice can only come from the search window.
        f.cmbClientes.SelectedIndex = -1
        Handle(f, "cmdPesquisar_Click")
        Dim search = Application.OpenForms.OfType(Of PribeTec.WinForm_Pesquisa1).Single()
        search.chkClientePc.SelectedIndex = 2
        ' The click handler runs after the index change so the chosen search option takes effect.
        CallMember(search, "chkClientePC_Click", search.chkClientePc, EventArgs.Empty)
        ' A number with no client is searched first, then the seeded number.
        search.txtPesquisa.Text = "C9999"
        Handle(search, "cmdPesquisa_Click_1")
        search.txtPesquisa.Text = "C3001"
        Handle(search, "cmdPesquisa_Click_1")
        Dim rows = search.UltraGrid1.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(1).Value) & "|" & CStr(r.Cells(2).Value)).ToArray()
        ' Exactly one row is expected, showing cells 1 and 2 as number and name.
        Assert.AreEqual({"C3001|Lopes Lda"}, rows)
        Handle(search, "cmdOk_Click")
        t.Stop()
        Assert.AreEqual(3001, CType(f.cmbClientes.SelectedItem, ValueDescriptionPair).Value)
        f.Close()
    End Sub

End Class
