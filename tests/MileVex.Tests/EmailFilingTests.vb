Imports NUnit.Framework
Imports System.IO
Imports System.Windows.Forms
Imports MileVex.ValdeRia
Imports Outlook = Microsoft.Office.Interop.Outlook

' 022 ValdeRia, the e-mail filing library of the Outlook add-in, as 030 calls it: a session on the
' stand-in database and the stand-in Outlook (stubs/Outlook), filing mails against a case or a
' folder, tasks and appointments, contacts, duplicates and the users' rules.
<TestFixture>
Public Class EmailFilingTests
    Inherits TestBase

    ''' <summary>
    ''' One Outlook application is shared by all tests and created in Seed. Items the tests create
    ''' stay in its folders.
    ''' </summary>
    Private App As Outlook.Application

    <OneTimeSetUp>
    Public Sub Seed()
        ' Cifra stores the names in encrypted form, as the library reads them.
        Exec("INSERT INTO PESSOAS (ID_PESSOA, NOME, EMAIL) VALUES (2201, " & Cifra("Ana Filipa") & ", 'ana@escritorio.example'), (2202, " & Cifra("Cliente Correio") & ", 'geral@cliente.example')")
        Exec("INSERT INTO UTILIZA (ID_UTILIZA, ID_PESSOA, EMAIL1, INACTIVO, LOGIN) VALUES (2201, 2201, 'ana@escritorio.example', 0, 'ana')")
        ' The login row carries this machine's user and host names, so the session opened in Seed
        ' resolves to user 2201.
        Using cn = Cnn(), cmd As New System.Data.SqlClient.SqlCommand("INSERT INTO DYNAMIC_LOGINS (ID_LOGIN, USERNAME, HOSTNAME, JG_ID_UTILIZA, JG_USERNAME, ISSERVER) VALUES (2201, @u, @h, 2201, 'ana', 0)", cn)
            cmd.Parameters.AddWithValue("@u", Environment.UserName)
            cmd.Parameters.AddWithValue("@h", Net.Dns.GetHostName())
            cmd.ExecuteNonQuery()
        End Using
        Exec("INSERT INTO CLIENTES (ID_CLIENTE, ID_PESSOA, NUMERO, CONTENCIOSO, ID_PARENT) VALUES (2201, 2202, 'C2201', 0, 0)")
        Exec("INSERT INTO PASTAS (ID_PASTA, ID_CLIENTE, NUMERO, DES) VALUES (2201, 2201, 'P2201', 'Contrato')")
        Exec("INSERT INTO [PROC] (ID_PROC, ID_PASTA, NUMERO, DES) VALUES (2201, 2201, '22/2026', 'Accao')")
        ' The order matters: the application must exist, the program properties must be filled and
        ' only then can ConnectDB open the session.
        App = New Outlook.Application()
        Assert.IsTrue(Principal.Fill_ProgramProperties())
        Dim t = AnswerMessageBoxes(DialogResult.OK)
        Principal.ConnectDB(App)
        ' Stopped once connected, so later message boxes are not answered automatically.
        t.Stop()
    End Sub

    ''' <summary>
    ''' Builds a mail whose sender name and address are the same string. Its received and sent times
    ''' are equal, and every extra argument is added as a recipient.
    ''' </summary>
    Private Function Mail(subject As String, from As String, received As Date, ParamArray [to]() As String) As Outlook.MailItem
        Dim m As New Outlook.MailItem(App) With {.Subject = subject, .SenderName = from, .SenderEmailAddress = from, .ReceivedTime = received, .SentOn = received, .Body = "Texto"}
        For Each a In [to]
            m.Recipients.Add(a)
        Next
        Return m
    End Function

    Private Shared Function Count(sql As String) As Integer
        Return CInt(Scalar(sql))
    End Function

    <Test>
    Public Sub Session_IsTheDynamicLoginsUser_AndTheClientsComboListsItsClients()
        ' Both the id and the login come from the DYNAMIC_LOGINS row seeded for this machine.
        Assert.AreEqual(2201, Principal.ID_UTILIZADOR_CORRENTE)
        Assert.AreEqual("ana", Principal.GetLoginUtilizador)
        Using cmb As New ComboBox
            ' Each item shows the client's name and number joined by " - ".
            Assert.IsTrue(Principal.Fill_cmbClientes(cmb, 0, 0))
            CollectionAssert.Contains(cmb.Items.Cast(Of Object).Select(Function(i) i.ToString()).ToList(), "Cliente Correio - C2201")
            ' Only the clients of lawyer 2201 as substitute (as the task window's Atualizar asks).
            Exec("INSERT INTO ADV_SUB (ID_ADV, ID_CLIENTE) VALUES (2201, 2201)")
            ' The extra arguments restrict the list to the clients lawyer 2201 handles as
            ' substitute, so only the one seeded client remains.
            Assert.IsTrue(Principal.Fill_cmbClientes(cmb, 0, 0, 0, False, 2201, 2))
            Assert.AreEqual({"Cliente Correio - C2201"}, cmb.Items.Cast(Of Object).Select(Function(i) i.ToString()).ToArray())
        End Using
    End Sub

    <Test>
    Public Sub FileMail_AgainstACase_StoresTheMailItsActItsAttachmentAndItsMsg()
        Dim m = Mail("Peticao inicial", "juiz@tribunal.example", New Date(2026, 12, 1, 10, 0, 0), "ana@escritorio.example")
        Dim pdf As String = WorkDir & "peticao.pdf"
        File.WriteAllText(pdf, "%PDF-1.4 peticao")
        m.Attachments.Add(pdf)
        ' These shared flags make the filing create an act, skip association, treat the mail as
        ' received and classify it.
        Principal.myTagCriaDiligencia = 1 : Principal.myTagAssociaDiligencia = 0 : Principal.myTagItemSent = 0 : Principal.myTagClassifica = 1
        ' 2201 is the case id. The last argument is the received time as yyyyMMddHHmmss, the same
        ' value the duplicate check below uses.
        Assert.IsTrue(Principal.TrataGravaEmail(2201, 0, m.Subject, m, 0, m.SenderEmailAddress, "20261201100000"))

        Dim id As Integer = CInt(Scalar("SELECT ID_EMAIL FROM EMAILS WHERE ASSUNTO = 'Peticao inicial'"))
        ' The act ties the mail to case 2201, with ENVIADO 0 for a received mail and the sender's
        ' address stored.
        Assert.AreEqual(1, Count("SELECT COUNT(*) FROM EMAILS E INNER JOIN ACTOS A ON E.ID_DET = A.ID_DET WHERE E.ID_EMAIL = " & id & " AND A.ID_PROC = 2201 AND E.ENVIADO = 0 AND E.DE_ENDERECO = 'juiz@tribunal.example'"))
        ' Ordered by id: the attachment is filed first and the saved message second.
        Dim docs = Column("SELECT D.FULLPATH FROM DOC D INNER JOIN R_DEMAIL R ON R.ID_DOC = D.ID_DOC WHERE R.ID_EMAIL = " & id & " ORDER BY D.ID_DOC")
        Assert.AreEqual(2, docs.Count)
        ' FULLPATH is relative to the program's document folder.
        Assert.AreEqual("%PDF-1.4 peticao", File.ReadAllText(Principal.PP.DocPath & docs(0)))
        StringAssert.Contains("Subject: Peticao inicial", File.ReadAllText(Principal.PP.DocPath & docs(1)))
        Assert.AreEqual(docs(1), Scalar("SELECT FULLPATH_MSG FROM EMAILS WHERE ID_EMAIL = " & id))
        ' The recipient is recorded as a contact of the mail with ID_TIPO 1.
        Assert.AreEqual(1, Count("SELECT COUNT(*) FROM R_CONTACTOSEMAILS WHERE ID_EMAIL = " & id & " AND ID_TIPO = 1 AND EMAIL = 'ana@escritorio.example'"))

        ' The same mail again is a duplicate: it is found and not filed twice; an unfiled copy is removed.
        Principal.CheckEmail_BD("20261201100000", "Peticao inicial", "juiz@tribunal.example")
        ' tFound is shared state set by CheckEmail_BD.
        Assert.IsTrue(Principal.tFound)
        ' Filing the same mail again returns False and adds no row.
        Assert.IsFalse(Principal.TrataGravaEmail(2201, 0, m.Subject, m, 0, m.SenderEmailAddress, "20261201100000"))
        ' A copy with ID_DET 0 has no act or task. RemoveEmail_BD deletes it and leaves only the
        ' filed mail.
        Exec("INSERT INTO EMAILS (ID_EMAIL, ID_DET, TDATA, ASSUNTO) VALUES (2299, 0, '20261201100000', 'Peticao inicial')")
        Principal.RemoveEmail_BD("20261201100000", "Peticao inicial", "juiz@tribunal.example")
        Assert.AreEqual(1, Count("SELECT COUNT(*) FROM EMAILS WHERE ASSUNTO = 'Peticao inicial'"))
    End Sub

    <Test>
    Public Sub TaskAndAppointment_AreCreatedInOutlookAndTheTaskInTheFolder()
        ' Clears attachments left over from earlier calls, so the task is saved without any.
        ReDim Principal.myTmpAttachments(0)
        Dim tasks As String = "SELECT COUNT(*) FROM TAREFAS T INNER JOIN DET D ON T.ID_DET = D.ID_DET WHERE T.ID_PASTA = 2201 AND D.TIPO = 1"
        Dim before As Integer = Count(tasks)
        Principal.GravaTask(2201, True, 2201, "Preparar audiencia", "Ver prova", "2026-12-10", "09:00", "2026-12-09", "09:00", "2026-12-11", "18:00", "rui@escritorio.example")
        ' Single also checks that only one task with this subject exists.
        Dim task = App.Session.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderTasks).Items.Cast(Of Outlook.TaskItem).Single(Function(i) i.Subject = "Preparar audiencia")
        Assert.AreEqual(New Date(2026, 12, 11), task.DueDate)
        Assert.IsTrue(task.Assigned)
        Assert.AreEqual("rui@escritorio.example", task.Recipients(1).Address)
        Assert.AreEqual(before + 1, Count(tasks))

        Principal.CriaAppointment("Audiencia", "Sala 2", New Date(2026, 12, 12, 10, 0, 0), New Date(2026, 12, 12, 11, 0, 0), "rui@escritorio.example")
        ' Single assumes this is the only appointment in the shared calendar.
        Dim appt = App.Session.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderCalendar).Items.Cast(Of Outlook.AppointmentItem).Single()
        ' A fixed format keeps the comparison independent of the machine's culture.
        Assert.AreEqual({"Audiencia", "12/12/2026 10:00"}, {appt.Subject, appt.Start.ToString("dd/MM/yyyy HH:mm")})
        Assert.IsTrue(appt.Sent)
    End Sub

    <Test>
    Public Sub OutlookContacts_AreRead()
        Dim c = DirectCast(App.CreateItem(Outlook.OlItemType.olContactItem), Outlook.ContactItem)
        c.FileAs = "Rui Dias" : c.FirstName = "Rui" : c.Email1Address = "rui@dias.example" : c.MailingAddressCity = "Porto"
        ' Saving puts the contact in the default contacts folder that GetContactosOutlook reads.
        c.Save()
        Principal.GetContactosOutlook()
        ' The contact array starts at index 1, so UBound 1 means exactly one contact was read.
        Assert.AreEqual(1, UBound(Principal.myTmpContactos))
        Assert.AreEqual({"Rui Dias", "rui@dias.example", "Porto"}, {Principal.myTmpContactos(1).myFileAs, Principal.myTmpContactos(1).myEmail, Principal.myTmpContactos(1).myLocalidade})
    End Sub

    <Test>
    Public Sub RuleOnEntrance_FilesTheMatchingMailOfToday_AndLeavesTheOther()
        ' The rule matches the sender's domain and a word in the subject, files the mail to case
        ' 2201 and moves it to "Classificados".
        Exec("INSERT INTO REGRAS_MILEVEXEMAILS (ID_REGRAOUTLOOK, REGRA_NOME, ID_UTILIZADOR, TAG_EMAILDEDOMAIN, TAG_ASSUNTO, TAG_IDPROCESSO, TAG_CRIADILIGENCIA, TAG_ITEMSENT, TAG_ITEMTYPE, TAG_POSFOLDERNAME) " &
             "VALUES (2201, 'Tribunal', 2201, '@tribunal.example', 'Citacao', 2201, 1, 0, 1, 'Classificados')")
        ' The target folder must exist before the rule moves a mail into it.
        App.Session.Folders("Mailbox").Folders.Add("Classificados")
        Dim hit = Mail("Citacao do reu", "oficial@tribunal.example", Now)
        Dim other = Mail("Citacao do reu", "alguem@outro.example", Now)
        ' Both mails arrive in the Inbox, but only the matching one is passed to the rule check.
        App.Receive(other)
        App.Receive(hit)
        Principal.VerificaRules(hit, 0)
        Assert.AreEqual(1, Count("SELECT COUNT(*) FROM EMAILS E INNER JOIN ACTOS A ON E.ID_DET = A.ID_DET WHERE E.ASSUNTO = 'Citacao do reu' AND A.ID_PROC = 2201"))
        Assert.AreEqual("oficial@tribunal.example", Scalar("SELECT DE_ENDERECO FROM EMAILS WHERE ASSUNTO = 'Citacao do reu'"))
        Assert.AreEqual("Classificados", hit.Parent.Name)
        ' The mail from the other domain is left in the Inbox.
        Assert.AreEqual("Inbox", other.Parent.Name)
    End Sub

    <Test>
    Public Sub RuleOnExit_FilesTheSentMailToTheAddress()
        ' The exit rule matches the recipient's address and files to folder 2201 as a sent item.
        Exec("INSERT INTO REGRAS_MILEVEXEMAILS (ID_REGRAOUTLOOK, REGRA_NOME, ID_UTILIZADOR, TAG_EMAILDE, TAG_IDPASTA, TAG_CRIADILIGENCIA, TAG_ITEMSENT, TAG_ITEMTYPE) " &
             "VALUES (2202, 'Cliente', 2201, 'geral@cliente.example', 2201, 1, 1, 2)")
        Dim sent = Mail("Proposta de acordo", "ana@escritorio.example", New Date(2026, 12, 2, 15, 30, 0), "geral@cliente.example")
        Assert.IsTrue(App.Send(sent))
        ' No item is passed. The sent mail is found by its time, 15:30 on 2 December 2026, written
        ' as yyyyMMddHHmmss.
        Principal.VerificaRules(Nothing, 1, "20261202153000")
        ' The mail is filed as a task of folder 2201 with ENVIADO 1.
        Assert.AreEqual(1, Count("SELECT COUNT(*) FROM EMAILS E INNER JOIN TAREFAS T ON E.ID_DET = T.ID_DET WHERE E.ASSUNTO = 'Proposta de acordo' AND T.ID_PASTA = 2201 AND E.ENVIADO = 1"))
    End Sub

End Class
