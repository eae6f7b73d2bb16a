' Stand-in for Outlook's object model (not Outlook): the types and members of
' Microsoft.Office.Interop.Outlook that the suite calls, with the enums at their documented values.
' The mailbox lives in memory: a store with the default folders (Inbox, Sent Items, Calendar,
' Contacts, Tasks, Drafts, Deleted Items) holding the items that a host or a test puts there.
' Receive(items) adds items to the Inbox and raises one NewMailEx with their EntryIDs; Send(mail)
' raises ItemSend and, when not cancelled, files the mail in Sent Items. CreateItem makes new items that Save files in their
' default folder; SaveAs writes the item as a MIME message (the format Outlook's .msg stands for
' here) and Attachment.SaveAsFile writes the attachment's bytes.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text

Namespace Microsoft.Office.Interop.Outlook

    Public Enum OlItemType
        olMailItem = 0
        olAppointmentItem = 1
        olContactItem = 2
        olTaskItem = 3
    End Enum

    Public Enum OlDefaultFolders
        olFolderDeletedItems = 3
        olFolderSentMail = 5
        olFolderInbox = 6
        olFolderCalendar = 9
        olFolderContacts = 10
        olFolderTasks = 13
        olFolderDrafts = 16
    End Enum

    Public Enum OlSaveAsType
        olTXT = 0
        olMSG = 3
    End Enum

    Public Enum OlMailRecipientType
        olOriginator = 0
        olTo = 1
        olCC = 2
        olBCC = 3
    End Enum

    Public Enum OlTaskStatus
        olTaskNotStarted = 0
        olTaskInProgress = 1
        olTaskComplete = 2
    End Enum

    Public Enum OlSensitivity
        olNormal = 0
        olPersonal = 1
        olPrivate = 2
        olConfidential = 3
    End Enum

    Public Enum OlImportance
        olImportanceLow = 0
        olImportanceNormal = 1
        olImportanceHigh = 2
    End Enum

    Public Enum OlInspectorClose
        olSave = 0
        olDiscard = 1
        olPromptForSave = 2
    End Enum

    Public Enum OlBusyStatus
        olFree = 0
        olTentative = 1
        olBusy = 2
        olOutOfOffice = 3
    End Enum

    Public Enum OlAddressEntryUserType
        olExchangeUserAddressEntry = 0
        olExchangeDistributionListAddressEntry = 1
        olExchangeRemoteUserAddressEntry = 5
        olSmtpAddressEntry = 30
    End Enum

    Public Delegate Sub ApplicationEvents_11_ItemSendEventHandler(Item As Object, ByRef Cancel As Boolean)
    Public Delegate Sub ApplicationEvents_11_NewMailExEventHandler(EntryIDCollection As String)

    <ProgId("Outlook.Application"), ComVisible(True)>
    Public Class Application
        Public ReadOnly Property Session As [NameSpace]
        Private ReadOnly _explorer As Explorer

        Public Event ItemSend As ApplicationEvents_11_ItemSendEventHandler
        Public Event NewMailEx As ApplicationEvents_11_NewMailExEventHandler

        Public Sub New()
            Session = New [NameSpace](Me)
            _explorer = New Explorer(Session.GetDefaultFolder(OlDefaultFolders.olFolderInbox))
        End Sub

        ''' <summary>
        ''' Does nothing here, and the mailbox and its items stay in memory; Outlook ends the
        ''' session and closes its windows.
        ''' </summary>
        Public Sub Quit()
        End Sub

        Public ReadOnly Property Application As Application
            Get
                Return Me
            End Get
        End Property

        Public Function GetNamespace(Type As String) As [NameSpace]
            ' Any Type string gives the session here, where Outlook supports only "MAPI".
            Return Session
        End Function

        Public Function ActiveExplorer() As Explorer
            Return _explorer
        End Function

        Public Function CreateItem(ItemType As OlItemType) As Object
            Select Case ItemType
                Case OlItemType.olAppointmentItem : Return New AppointmentItem(Me)
                Case OlItemType.olContactItem : Return New ContactItem(Me)
                Case OlItemType.olTaskItem : Return New TaskItem(Me)
                ' Item types other than appointment, contact and task, such as notes or posts,
                ' give a MailItem here, where Outlook creates the matching kind.
                Case Else : Return New MailItem(Me)
            End Select
        End Function

        ''' <summary>Host side: items arrive in the Inbox and NewMailEx is raised with their EntryIDs, comma-separated.</summary>
        Public Sub Receive(ParamArray items() As OutlookItem)
            For Each item In items
                item.Application = Me
                Session.GetDefaultFolder(OlDefaultFolders.olFolderInbox).Items.Add(item)
            Next
            RaiseEvent NewMailEx(String.Join(",", items.Select(Function(i) i.EntryID)))
        End Sub

        ''' <summary>Host side: the user sends a mail; ItemSend may cancel it, else it goes to Sent Items.</summary>
        Public Function Send(mail As MailItem) As Boolean
            mail.Application = Me
            Dim cancel As Boolean = False
            RaiseEvent ItemSend(mail, cancel)
            If cancel Then Return False
            If mail.SentOn = Date.MinValue Then mail.SentOn = Now
            If mail.ReceivedTime = Date.MinValue Then mail.ReceivedTime = mail.SentOn
            mail.Sent = True
            Session.GetDefaultFolder(OlDefaultFolders.olFolderSentMail).Items.Add(mail)
            Return True
        End Function
    End Class

    Public Class [NameSpace]
        Public ReadOnly Property Application As Application
        Public ReadOnly Property Folders As New Folders(Nothing)
        Private ReadOnly _defaults As New Dictionary(Of OlDefaultFolders, MAPIFolder)

        Friend Sub New(app As Application)
            Application = app
            Dim store As MAPIFolder = Folders.Add("Mailbox")
            For Each f In {Tuple.Create(OlDefaultFolders.olFolderInbox, "Inbox", "IPM.Note"),
                           Tuple.Create(OlDefaultFolders.olFolderSentMail, "Sent Items", "IPM.Note"),
                           Tuple.Create(OlDefaultFolders.olFolderCalendar, "Calendar", "IPM.Appointment"),
                           Tuple.Create(OlDefaultFolders.olFolderContacts, "Contacts", "IPM.Contact"),
                           Tuple.Create(OlDefaultFolders.olFolderTasks, "Tasks", "IPM.Task"),
                           Tuple.Create(OlDefaultFolders.olFolderDrafts, "Drafts", "IPM.Note"),
                           Tuple.Create(OlDefaultFolders.olFolderDeletedItems, "Deleted Items", "IPM.Note")}
                _defaults(f.Item1) = store.Folders.Add(f.Item2)
                _defaults(f.Item1).DefaultMessageClass = f.Item3
            Next
        End Sub

        Public Function GetDefaultFolder(FolderType As OlDefaultFolders) As MAPIFolder
            ' Only the seven folders made in the constructor exist. Any other type, such as the
            ' Outbox or Journal, throws KeyNotFoundException here, where Outlook returns the
            ' folder.
            Return _defaults(FolderType)
        End Function

        Public Function GetFolderFromID(EntryIDFolder As String, Optional EntryIDStore As Object = Nothing) As MAPIFolder
            Dim found As MAPIFolder = AllFolders(Folders).FirstOrDefault(Function(f) f.EntryID = EntryIDFolder)
            If found Is Nothing Then Throw New COMException("The folder does not exist.")
            Return found
        End Function

        Public Function GetItemFromID(EntryIDItem As String, Optional EntryIDStore As Object = Nothing) As Object
            For Each f In AllFolders(Folders)
                For Each i As OutlookItem In f.Items
                    If i.EntryID = EntryIDItem Then Return i
                Next
            Next
            Throw New COMException("The item does not exist.")
        End Function

        Public Function CreateRecipient(RecipientName As String) As Recipient
            ' The name is used as the address just as given and no address book is searched;
            ' Outlook fills the address only when the recipient is resolved.
            Return New Recipient With {.Name = RecipientName, .Address = RecipientName}
        End Function

        ''' <summary>A default folder of another mailbox: a store of this session named after the recipient.</summary>
        Public Function GetSharedDefaultFolder(Recipient As Recipient, FolderType As OlDefaultFolders) As MAPIFolder
            Dim store As MAPIFolder = Folders.Cast(Of MAPIFolder).FirstOrDefault(Function(f) String.Equals(f.Name, Recipient.Name, StringComparison.OrdinalIgnoreCase))
            If store Is Nothing Then Throw New COMException("The mailbox " & Recipient.Name & " is not shared with you.")
            Return store.Folders(_defaults(FolderType).Name)
        End Function

        ''' <summary>The mail a file written by SaveAs (or any MIME message) holds.</summary>
        Public Function OpenSharedItem(Path As String) As Object
            Dim msg As MimeKit.MimeMessage = MimeKit.MimeMessage.Load(Path)
            Dim mail As New MailItem(Application) With {.Subject = If(msg.Subject, ""), .Body = If(msg.TextBody, ""),
                .SentOn = msg.Date.LocalDateTime, .ReceivedTime = msg.Date.LocalDateTime, .ConversationTopic = If(msg.Subject, "")}
            Dim from As MimeKit.MailboxAddress = msg.From.Mailboxes.FirstOrDefault()
            If from IsNot Nothing Then mail.SenderName = If(from.Name, "") : mail.SenderEmailAddress = from.Address
            For Each list In {New KeyValuePair(Of Integer, MimeKit.InternetAddressList)(OlMailRecipientType.olTo, msg.To),
                              New KeyValuePair(Of Integer, MimeKit.InternetAddressList)(OlMailRecipientType.olCC, msg.Cc)}
                For Each m In list.Value.Mailboxes
                    Dim r As Recipient = mail.Recipients.Add(m.Address)
                    r.Type = list.Key
                Next
            Next
            For Each a As MimeKit.MimePart In msg.Attachments.OfType(Of MimeKit.MimePart)()
                Using ms As New MemoryStream
                    a.Content.DecodeTo(ms)
                    mail.Attachments.AddContent(a.FileName, ms.ToArray())
                End Using
            Next
            Return mail
        End Function

        ''' <summary>One account per store of the session.</summary>
        Public ReadOnly Property Accounts As Accounts
            Get
                Return New Accounts(Folders.Cast(Of MAPIFolder).Select(Function(f) New Account With {.DisplayName = f.Name}))
            End Get
        End Property

        Friend Shared Function AllFolders(root As Folders) As IEnumerable(Of MAPIFolder)
            Return root.Cast(Of MAPIFolder).SelectMany(Function(f) {f}.Concat(AllFolders(f.Folders)))
        End Function
    End Class

    Public Class MAPIFolder
        Public Property Name As String
        Public ReadOnly Property EntryID As String = Guid.NewGuid().ToString("N")
        Public ReadOnly Property StoreID As String
        ''' <summary>The kind of item the folder holds: mail unless it is the calendar, contacts or tasks.</summary>
        Public Property DefaultMessageClass As String = "IPM.Note"
        Public ReadOnly Property Parent As MAPIFolder
        Public ReadOnly Property Folders As Folders
        Public ReadOnly Property Items As Items

        Friend Sub New(name As String, parent As MAPIFolder)
            Me.Name = name
            Me.Parent = parent
            StoreID = If(parent Is Nothing, EntryID, parent.StoreID)
            Folders = New Folders(Me)
            Items = New Items(Me)
        End Sub

        Public ReadOnly Property FolderPath As String
            Get
                Return If(Parent Is Nothing, "\\" & Name, Parent.FolderPath & "\" & Name)
            End Get
        End Property
    End Class

    Public Class Folder
        Inherits MAPIFolder

        Friend Sub New(name As String, parent As MAPIFolder)
            MyBase.New(name, parent)
        End Sub
    End Class

    Public Class Account
        Public Property DisplayName As String = ""
    End Class

    Public Class Accounts
        Implements IEnumerable
        Private ReadOnly _list As List(Of Account)

        Friend Sub New(list As IEnumerable(Of Account))
            _list = list.ToList()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.GetEnumerator()
        End Function
    End Class

    Public Class Folders
        Implements IEnumerable
        Private ReadOnly _owner As MAPIFolder
        Private ReadOnly _list As New List(Of MAPIFolder)

        Friend Sub New(owner As MAPIFolder)
            _owner = owner
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _list.Count
            End Get
        End Property

        ''' <summary>By 1-based index or by name.</summary>
        Default Public ReadOnly Property Item(Index As Object) As MAPIFolder
            Get
                If TypeOf Index Is String Then
                    Dim f = _list.FirstOrDefault(Function(x) String.Equals(x.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                    If f Is Nothing Then Throw New COMException("The folder " & CStr(Index) & " does not exist.")
                    Return f
                End If
                Return _list(CInt(Index) - 1)
            End Get
        End Property

        Public Function Add(Name As String, Optional Type As Object = Nothing) As MAPIFolder
            ' Type is ignored, so every new folder keeps DefaultMessageClass "IPM.Note", and a
            ' name already in the collection is added again; Outlook sets the item kind from Type
            ' and refuses a duplicate name.
            Dim f As New Folder(Name, _owner)
            _list.Add(f)
            Return f
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.ToList().GetEnumerator()
        End Function
    End Class

    Public Class Items
        Implements IEnumerable
        Private ReadOnly _folder As MAPIFolder
        Private ReadOnly _list As New List(Of OutlookItem)

        Friend Sub New(folder As MAPIFolder)
            _folder = folder
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _list.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Object) As Object
            Get
                Return _list(CInt(Index) - 1)
            End Get
        End Property

        ''' <summary>
        ''' Outlook's Items.Add takes an item type and creates a new item. This one takes an
        ''' existing item and moves it here from any folder it was in.
        ''' </summary>
        Public Function Add(item As OutlookItem) As OutlookItem
            If item.Parent IsNot Nothing Then item.Parent.Items.Remove(item)
            item.Parent = _folder
            _list.Add(item)
            Return item
        End Function

        Friend Sub Remove(item As OutlookItem)
            _list.Remove(item)
        End Sub

        ''' <summary>The items that meet every "[Property] op 'value'" (or "value" in double quotes) term joined by AND; dates compare as dates.</summary>
        Public Function Restrict(Filter As String) As Items
            Dim result As New Items(_folder)
            ' Only bracketed terms with a quoted value are read, and AND, OR and NOT are not
            ' parsed. Every term found must hold, even in a filter joined by OR. Other text, such
            ' as a DASL query, is skipped, so a filter with no such term keeps all items. Outlook
            ' evaluates the whole expression.
            Dim terms = Text.RegularExpressions.Regex.Matches(Filter, "\[(\w+)\]\s*(<=|>=|<>|=|<|>)\s*(?:'([^']*)'|""([^""]*)"")").Cast(Of Text.RegularExpressions.Match)()
            For Each it As OutlookItem In _list
                Dim keep As Boolean = True
                For Each t In terms
                    Dim v As Object = CallByName(it, t.Groups(1).Value, CallType.Get)
                    Dim w As String = t.Groups(3).Value & t.Groups(4).Value
                    Dim c As Integer
                    If TypeOf v Is Date Then
                        c = CDate(v).CompareTo(CDate(w))
                    Else
                        c = String.Compare(CStr(v), w, StringComparison.OrdinalIgnoreCase)
                    End If
                    Select Case t.Groups(2).Value
                        Case "=" : keep = c = 0
                        Case "<>" : keep = c <> 0
                        Case "<" : keep = c < 0
                        Case "<=" : keep = c <= 0
                        Case ">" : keep = c > 0
                        Case ">=" : keep = c >= 0
                    End Select
                    If Not keep Then Exit For
                Next
                If keep Then result._list.Add(it)
            Next
            Return result
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.ToList().GetEnumerator()
        End Function
    End Class

    Public Delegate Sub ItemEvents_10_CloseEventHandler(ByRef Cancel As Boolean)

    ''' <summary>The item events (Close) that Outlook's item types carry beside their Close method.</summary>
    Public Interface ItemEvents_10_Event
        Event Close As ItemEvents_10_CloseEventHandler
    End Interface

    ''' <summary>What every item kind has: its id, folder, subject, body, recipients and attachments.</summary>
    Public MustInherit Class OutlookItem
        Implements ItemEvents_10_Event
        Public ReadOnly Property EntryID As String = Guid.NewGuid().ToString("N")
        Public Property Application As Application
        Public Property Parent As MAPIFolder
        Public Property Subject As String = ""
        Public Property Body As String = ""
        Public Property UnRead As Boolean
        Public Property Sensitivity As OlSensitivity
        Public Property Importance As OlImportance = OlImportance.olImportanceNormal
        Public ReadOnly Property Recipients As New Recipients
        Public ReadOnly Property Attachments As New Attachments
        Public Property Sent As Boolean
        Public MustOverride ReadOnly Property MessageClass As String
        Protected MustOverride ReadOnly Property DefaultFolder As OlDefaultFolders

        ''' <summary>The item's OlObjectClass: 40 a contact, 43 a mail, 26 an appointment, 48 a task.</summary>
        Public ReadOnly Property [Class] As Integer
            Get
                Return If(TypeOf Me Is ContactItem, 40, If(TypeOf Me Is MailItem, 43, If(TypeOf Me Is AppointmentItem, 26, 48)))
            End Get
        End Property

        Public Sub Save()
            If Parent Is Nothing Then Application.Session.GetDefaultFolder(DefaultFolder).Items.Add(Me)
        End Sub

        Public Sub Send()
            ' Outlook sends the item and moves a mail to Sent Items. This only marks it sent and
            ' files an unfiled item in its default folder, which is Drafts for a mail. No ItemSend
            ' is raised; only the host-side Application.Send raises it.
            Sent = True
            Save()
        End Sub

        ''' <summary>Closes the item's window; when one is open (Display), its Close event is raised first.</summary>
        Public Sub Close(SaveMode As OlInspectorClose)
            ' Only olSave saves: olPromptForSave discards without asking here, where Outlook
            ' prompts the user.
            If SaveMode = OlInspectorClose.olSave Then Save()
            If _displayed Then
                _displayed = False
                RaiseEvent ItemClose(False)
            End If
        End Sub

        Private _displayed As Boolean
        Private Event ItemClose As ItemEvents_10_CloseEventHandler Implements ItemEvents_10_Event.Close

        Public Sub Display(Optional Modal As Object = Nothing)
            ' No window is shown; the flag only lets a later Close raise the Close event.
            _displayed = True
        End Sub

        Public Function Move(DestFldr As MAPIFolder) As Object
            DestFldr.Items.Add(Me)
            Return Me
        End Function

        Public Sub Delete()
            ' The item is removed from its folder outright here, where Outlook moves it to Deleted
            ' Items unless it is already there.
            If Parent IsNot Nothing Then Parent.Items.Remove(Me)
            Parent = Nothing
        End Sub
    End Class

    Public Class MailItem
        Inherits OutlookItem
        Public Property SenderName As String = ""
        Public Property SenderEmailAddress As String = ""
        Public Property SenderEmailType As String = "SMTP"
        Public Property ReceivedTime As Date
        Public Property SentOn As Date
        Public Property ConversationTopic As String = ""
        Public Property ConversationID As String = Guid.NewGuid().ToString("N")
        Public Property ConversationIndex As String = Guid.NewGuid().ToString("N").ToUpperInvariant()

        Public Sub New(Optional app As Application = Nothing)
            Application = app
        End Sub

        Public Overrides ReadOnly Property MessageClass As String
            Get
                Return "IPM.Note"
            End Get
        End Property

        Protected Overrides ReadOnly Property DefaultFolder As OlDefaultFolders
            Get
                Return OlDefaultFolders.olFolderDrafts
            End Get
        End Property

        Public ReadOnly Property Sender As AddressEntry
            Get
                Return New AddressEntry With {.Address = SenderEmailAddress, .Name = SenderName, .Type = SenderEmailType}
            End Get
        End Property

        Public ReadOnly Property [To] As String
            Get
                Return String.Join("; ", Recipients.Cast(Of Recipient).Where(Function(r) r.Type = OlMailRecipientType.olTo).Select(Function(r) r.Address))
            End Get
        End Property

        Public ReadOnly Property CC As String
            Get
                Return String.Join("; ", Recipients.Cast(Of Recipient).Where(Function(r) r.Type = OlMailRecipientType.olCC).Select(Function(r) r.Address))
            End Get
        End Property

        ''' <summary>Writes the mail as a MIME message, with its attachments.</summary>
        Public Sub SaveAs(Path As String, Optional Type As Object = Nothing)
            ' Type is ignored: olTXT writes the same MIME message here, where Outlook writes plain
            ' text.
            Dim sb As New StringBuilder
            sb.Append("From: ").Append(SenderName).Append(" <").Append(SenderEmailAddress).Append(">").Append(vbCrLf)
            If [To] <> "" Then sb.Append("To: ").Append([To]).Append(vbCrLf)
            If CC <> "" Then sb.Append("Cc: ").Append(CC).Append(vbCrLf)
            sb.Append("Subject: ").Append(Subject).Append(vbCrLf)
            sb.Append("Date: ").Append(If(SentOn = Date.MinValue, ReceivedTime, SentOn).ToString("r")).Append(vbCrLf)
            sb.Append("MIME-Version: 1.0").Append(vbCrLf)
            sb.Append("Content-Type: multipart/mixed; boundary=""stand-in""").Append(vbCrLf).Append(vbCrLf)
            sb.Append("--stand-in").Append(vbCrLf).Append("Content-Type: text/plain; charset=utf-8").Append(vbCrLf).Append(vbCrLf).Append(Body).Append(vbCrLf)
            For Each a As Attachment In Attachments
                sb.Append("--stand-in").Append(vbCrLf).Append("Content-Type: application/octet-stream; name=""").Append(a.FileName).Append("""").Append(vbCrLf)
                sb.Append("Content-Disposition: attachment; filename=""").Append(a.FileName).Append("""").Append(vbCrLf)
                sb.Append("Content-Transfer-Encoding: base64").Append(vbCrLf).Append(vbCrLf).Append(Convert.ToBase64String(a.Content)).Append(vbCrLf)
            Next
            sb.Append("--stand-in--").Append(vbCrLf)
            File.WriteAllText(Path, sb.ToString())
        End Sub
    End Class

    Public Class TaskItem
        Inherits OutlookItem
        Public Property StartDate As Date
        Public Property DueDate As Date
        Public Property ReminderSet As Boolean
        Public Property ReminderTime As Date
        Public Property Status As OlTaskStatus
        Public Property Assigned As Boolean

        Public Sub New(Optional app As Application = Nothing)
            Application = app
        End Sub

        Public Overrides ReadOnly Property MessageClass As String
            Get
                Return "IPM.Task"
            End Get
        End Property

        Protected Overrides ReadOnly Property DefaultFolder As OlDefaultFolders
            Get
                Return OlDefaultFolders.olFolderTasks
            End Get
        End Property

        Public Sub Assign()
            ' Only sets Assigned here, where Outlook turns the task into a task request to send to
            ' its recipients.
            Assigned = True
        End Sub
    End Class

    Public Class AppointmentItem
        Inherits OutlookItem
        Public Property Start As Date
        Public Property [End] As Date
        Public Property Location As String = ""
        Public Property Organizer As String = ""
        Public Property ReminderSet As Boolean
        Public Property ReminderMinutesBeforeStart As Integer
        Public Property ReminderPlaySound As Boolean
        Public Property BusyStatus As OlBusyStatus
        Public Property AllDayEvent As Boolean
        Public Property IsOnlineMeeting As Boolean
        Public Property ResponseRequested As Boolean = True
        Public Property MeetingStatus As Integer

        Public Sub New(Optional app As Application = Nothing)
            Application = app
        End Sub

        Public Overrides ReadOnly Property MessageClass As String
            Get
                Return "IPM.Appointment"
            End Get
        End Property

        Protected Overrides ReadOnly Property DefaultFolder As OlDefaultFolders
            Get
                Return OlDefaultFolders.olFolderCalendar
            End Get
        End Property
    End Class

    Public Class ContactItem
        Inherits OutlookItem
        Public Property FileAs As String = ""
        Public Property FirstName As String = ""
        Public Property LastName As String = ""
        Public Property FullName As String = ""
        Public Property MailingAddressStreet As String = ""
        Public Property MailingAddressCity As String = ""
        Public Property MailingAddressPostalCode As String = ""
        Public Property BusinessFaxNumber As String = ""
        Public Property Email1Address As String = ""
        Public Property Email2Address As String = ""

        Public Sub New(Optional app As Application = Nothing)
            Application = app
        End Sub

        Public Overrides ReadOnly Property MessageClass As String
            Get
                Return "IPM.Contact"
            End Get
        End Property

        Protected Overrides ReadOnly Property DefaultFolder As OlDefaultFolders
            Get
                Return OlDefaultFolders.olFolderContacts
            End Get
        End Property
    End Class

    Public Class Recipients
        Implements IEnumerable
        Private ReadOnly _list As New List(Of Recipient)

        Public ReadOnly Property Count As Integer
            Get
                Return _list.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Object) As Recipient
            Get
                Return _list(CInt(Index) - 1)
            End Get
        End Property

        Public Function Add(Name As String) As Recipient
            Dim r As New Recipient With {.Name = Name, .Address = Name, .Type = OlMailRecipientType.olTo}
            _list.Add(r)
            Return r
        End Function

        Public Function ResolveAll() As Boolean
            ' Always True here, where Outlook returns False if any recipient fails to resolve.
            Return True
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.ToList().GetEnumerator()
        End Function
    End Class

    Public Class Recipient
        Public Property Name As String = ""
        Public Property Address As String = ""
        Public Property Type As Integer
        Public ReadOnly Property Resolved As Boolean = True

        Public Function Resolve() As Boolean
            ' Always True with nothing looked up, where Outlook returns False when the name
            ' matches no entry or is ambiguous.
            Return True
        End Function

        Public ReadOnly Property AddressEntry As AddressEntry
            Get
                Return New AddressEntry With {.Address = Address, .Name = Name}
            End Get
        End Property
    End Class

    ''' <summary>An address: SMTP ones give their address; "EX" ones resolve through GetExchangeUser.</summary>
    Public Class AddressEntry
        Public Property Address As String = ""
        Public Property Name As String = ""
        Public Property Type As String = "SMTP"

        Public ReadOnly Property AddressEntryUserType As OlAddressEntryUserType
            Get
                Return If(Type = "EX", OlAddressEntryUserType.olExchangeUserAddressEntry, OlAddressEntryUserType.olSmtpAddressEntry)
            End Get
        End Property

        Public Function GetExchangeUser() As ExchangeUser
            Return If(Type = "EX", New ExchangeUser With {.PrimarySmtpAddress = Address}, Nothing)
        End Function

        Public ReadOnly Property PropertyAccessor As PropertyAccessor
            Get
                Return New PropertyAccessor(Address)
            End Get
        End Property
    End Class

    Public Class ExchangeUser
        Public Property PrimarySmtpAddress As String = ""
    End Class

    ''' <summary>Only the SMTP address property (PR_SMTP_ADDRESS and PR_EMAIL) is known.</summary>
    Public Class PropertyAccessor
        Private ReadOnly _address As String

        Friend Sub New(address As String)
            _address = address
        End Sub

        Public Function GetProperty(SchemaName As String) As Object
            ' SchemaName is ignored, so any property asked for gives the address here, where
            ' Outlook returns the named property or raises an error when it is absent.
            Return _address
        End Function
    End Class

    Public Class Attachments
        Implements IEnumerable
        Private ReadOnly _list As New List(Of Attachment)

        Public ReadOnly Property Count As Integer
            Get
                Return _list.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Object) As Attachment
            Get
                Return _list(CInt(Index) - 1)
            End Get
        End Property

        ''' <summary>Attaches a copy of the file Source, named DisplayName when given.</summary>
        Public Function Add(Source As Object, Optional Type As Object = Nothing, Optional Position As Object = Nothing, Optional DisplayName As Object = Nothing) As Attachment
            Dim name As String = If(DisplayName Is Nothing OrElse CStr(DisplayName) = "", IO.Path.GetFileName(CStr(Source)), CStr(DisplayName))
            Dim a As New Attachment(name, File.ReadAllBytes(CStr(Source)))
            _list.Add(a)
            Return a
        End Function

        ''' <summary>Host side: attaches the given bytes.</summary>
        Public Function AddContent(FileName As String, Content As Byte()) As Attachment
            Dim a As New Attachment(FileName, Content)
            _list.Add(a)
            Return a
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.ToList().GetEnumerator()
        End Function
    End Class

    Public Class Attachment
        Public ReadOnly Property FileName As String
        Public ReadOnly Property Content As Byte()

        Friend Sub New(fileName As String, content As Byte())
            Me.FileName = fileName
            Me.Content = content
        End Sub

        Public ReadOnly Property DisplayName As String
            Get
                Return FileName
            End Get
        End Property

        Public Sub SaveAsFile(Path As String)
            File.WriteAllBytes(Path, Content)
        End Sub
    End Class

    Public Delegate Sub ExplorerEvents_10_CloseEventHandler()

    Public Class Explorer
        Public Property CurrentFolder As MAPIFolder
        Public ReadOnly Property CommandBars As New Microsoft.Office.Core.CommandBars
        Public Event Close As ExplorerEvents_10_CloseEventHandler

        ''' <summary>Host side: the user closes the window.</summary>
        Public Sub HostClose()
            RaiseEvent Close()
        End Sub
        ''' <summary>The items the user has selected; a host or test sets them.</summary>
        Public ReadOnly Property Selection As New Selection

        Friend Sub New(folder As MAPIFolder)
            CurrentFolder = folder
        End Sub

        Public Event Activate As ExplorerEvents_10_CloseEventHandler

        ''' <summary>Shows a folder in the window.</summary>
        Public Sub SelectFolder(Folder As MAPIFolder)
            CurrentFolder = Folder
        End Sub

        ''' <summary>
        ''' Does nothing here, where Outlook shows or hides the pane that the number names.
        ''' </summary>
        Public Sub ShowPane(Pane As Integer, Visible As Boolean)
        End Sub

        ''' <summary>Host side: the window comes to the front.</summary>
        Public Sub HostActivate()
            RaiseEvent Activate()
        End Sub
    End Class

    Public Class Inspector
        Public Property CurrentItem As Object
    End Class

    Public Class Selection
        Implements IEnumerable
        Private ReadOnly _list As New List(Of Object)

        Public ReadOnly Property Count As Integer
            Get
                Return _list.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Object) As Object
            Get
                Return _list(CInt(Index) - 1)
            End Get
        End Property

        ''' <summary>Host side: selects these items.</summary>
        Public Sub SetItems(ParamArray items() As Object)
            _list.Clear()
            _list.AddRange(items)
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.ToList().GetEnumerator()
        End Function
    End Class

End Namespace
