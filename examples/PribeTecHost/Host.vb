Imports System.IO
Imports Outlook = Microsoft.Office.Interop.Outlook

''' <summary>
''' Example host of 030 PribeTec, the Outlook add-in, doing Outlook's part and no more: the stand-in
''' Outlook (stubs/Outlook) with an Inbox read from a folder of .eml files (and its contacts from
''' contactos.txt there), the add-in made as VSTO
''' makes it (its factory, Globals, its ribbon collection) and started, and a window with the ribbon's
''' buttons, the mails (the selected ones are Outlook's selection) and
''' "Receive .eml" / "Send .eml", which hand a mail to NewMailEx / ItemSend.
'''   PribeTecHost.exe [folder of .eml files]
''' </summary>
Module Host

    Private App As Outlook.Application
    Private Mails As ListView

    Sub Main(ByVal args() As String)
        Application.EnableVisualStyles()
        ' Outlook runs in the office's regional format (dates yyyy-MM-dd, times HH:mm), in which the
        ' add-in's task window reads its date and time pickers.
        Dim culture = CType(Globalization.CultureInfo.CurrentCulture.Clone(), Globalization.CultureInfo)
        culture.DateTimeFormat.ShortDatePattern = "yyyy-MM-dd" : culture.DateTimeFormat.LongTimePattern = "HH:mm"
        Threading.Thread.CurrentThread.CurrentCulture = culture
        App = New Outlook.Application()
        Dim inbox As Outlook.MAPIFolder = App.Session.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderInbox)
        Dim mailbox As String = If(args.Length > 0, args(0), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "Mailbox"))
        For Each eml In Directory.GetFiles(mailbox, "*.eml")
            inbox.Items.Add(CType(App.Session.OpenSharedItem(eml), Outlook.MailItem))
        Next
        ' The mailbox's contacts: a line "name;e-mail" each in contactos.txt beside the .eml files.
        If File.Exists(Path.Combine(mailbox, "contactos.txt")) Then
            For Each line In File.ReadAllLines(Path.Combine(mailbox, "contactos.txt")).Where(Function(l) l.Contains(";"))
                Dim contact = CType(App.CreateItem(Outlook.OlItemType.olContactItem), Outlook.ContactItem)
                contact.FileAs = line.Split(";"c)(0) : contact.Email1Address = line.Split(";"c)(1)
                contact.Save()
            Next
        End If

        Dim addIn As New PribeTec.PribeTec(New Microsoft.Office.Tools.Outlook.Factory(App), Nothing)
        addIn.HostStartup()
        Dim ribbon As PribeTec.Ribbon1 = New PribeTec.ThisRibbonCollection(PribeTec.Globals.Factory.GetRibbonFactory()).Ribbon1
        ribbon.HostLoad()

        Dim window As New Form With {.Text = "Outlook (example host) - MileVex", .Size = New System.Drawing.Size(900, 500)}
        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 70}
        For Each ribbonTab In ribbon.Tabs
            For Each ribbonGroup In ribbonTab.Groups
                For Each b As Microsoft.Office.Tools.Ribbon.RibbonButton In ribbonGroup.Items
                    Dim ribbonButton = b
                    AddButton(buttons, b.Label, Sub() ribbonButton.PerformClick())
                Next
            Next
        Next
        AddButton(buttons, "Receive .eml", Sub() HandOn(Sub(m) App.Receive(m)))
        AddButton(buttons, "Send .eml", Sub() HandOn(Sub(m) App.Send(m)))

        Mails = New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True}
        Mails.Columns.Add("Folder", 100) : Mails.Columns.Add("From", 200) : Mails.Columns.Add("Subject", 350) : Mails.Columns.Add("Date", 150)
        AddHandler Mails.SelectedIndexChanged, Sub() App.ActiveExplorer().Selection.SetItems(Mails.SelectedItems.Cast(Of ListViewItem).Select(Function(i) i.Tag).ToArray())
        AddHandler window.Activated, Sub() ShowMails()
        ShowMails()
        window.Controls.Add(Mails)
        window.Controls.Add(buttons)
        Application.Run(window)

        App.ActiveExplorer().HostClose()
        addIn.HostShutdown()
    End Sub

    Private Sub AddButton(panel As FlowLayoutPanel, text As String, click As Action)
        Dim b As New Button With {.Text = text, .AutoSize = True}
        AddHandler b.Click, Sub() click()
        panel.Controls.Add(b)
    End Sub

    ''' <summary>Reads a chosen .eml and hands it to Outlook as a mail received or sent.</summary>
    Private Sub HandOn(outlookDoes As Action(Of Outlook.MailItem))
        Using dlg As New OpenFileDialog With {.Filter = "E-mail (*.eml)|*.eml"}
            If dlg.ShowDialog() <> DialogResult.OK Then Exit Sub
            outlookDoes(CType(App.Session.OpenSharedItem(dlg.FileName), Outlook.MailItem))
        End Using
        ShowMails()
    End Sub

    ''' <summary>Lists the mails of every folder of the mailbox.</summary>
    Private Sub ShowMails()
        Mails.Items.Clear()
        For Each folder As Outlook.MAPIFolder In App.Session.Folders("Mailbox").Folders
            For Each mail In folder.Items.OfType(Of Outlook.MailItem)()
                Mails.Items.Add(New ListViewItem({folder.Name, mail.SenderEmailAddress, mail.Subject, mail.SentOn.ToString("yyyy-MM-dd HH:mm")}) With {.Tag = mail})
            Next
        Next
    End Sub

End Module
