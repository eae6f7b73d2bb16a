' Copies the mail of one chosen Outlook folder into the EMAILSIMPORT table, links conversations to
' clients by name, and passes the linked messages on to TrataGravaEmail. LeEmails must run first:
' it empties the table and inserts every usable message with id_cliente and id_pasta at 0. One of
' the two Relacao routines then sets those ids on rows still at 0, by testing each conversation
' topic against a list of client names. GravaEmails reads the rows with id_cliente above 0 and
' walks the Outlook folder again to find their messages. All routines share the form-level counter
' myCounter, the Outlook session in myApp, the folder path typed in cmbPastaOutlook and the
' progress label LBLProcessa, and each opens a new connection from the PP settings and closes it
' after every statement.
Imports MileVex.ValdeRia.Principal
Imports MileVex.ValdeRia
Imports MileVex.ValdeRiaLog
Imports Microsoft.Office.Interop
Partial Public Class WinForm_CriaRules
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Refills EMAILSIMPORT from the folder named in cmbPastaOutlook, writing one row per mail item
    ''' that has a topic, with client and folder ids of 0 so the matching routines treat it as
    ''' unmatched.
    ''' </summary>
    Private Sub LeEmails()
        Dim myPasta As Object
        Dim myOutlookFolder As Outlook.Folder
        Dim myEmailsPasta As Outlook.Items
        Dim myEmail As Outlook.MailItem
        Dim MYCount As Long
        Dim myIndexEMail As Long
        Dim myNomePasta As String
        Dim myCx As New cSQL
        Dim mySubject As String

        myNomePasta = cmbPastaOutlook.Text
        If myNomePasta <> "" Then
            For counter = 1 To UBound(myFolders)
                If myFolders(counter).folder_name = myNomePasta Then
                    Exit For
                End If
            Next
        End If


        ' The path is split on backslashes. The first part names a top-level store in the Outlook
        ' session and each later part is a subfolder, so "Store\Inbox\Sub" resolves to
        ' Session.Folders("Store").Folders("Inbox").Folders("Sub").
        myPasta = Split(myNomePasta, "\")
        myOutlookFolder = myApp.Session.Folders.Item(myPasta(0))
        If Not myOutlookFolder Is Nothing Then
            For myIndexPasta As Integer = 1 To UBound(myPasta)
                myOutlookFolder = myOutlookFolder.Folders(myPasta(myIndexPasta))
            Next
        End If
        MYCount = 0
        myIndexEMail = 0
        myEmailsPasta = myOutlookFolder.Items
        MYCount = myEmailsPasta.Count

        If MYCount <> 0 Then

            ' The table is cleared only when the folder holds items, so an empty folder leaves the
            ' rows from the previous run in place.
            myCx.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

            sSql = "DELETE FROM EMAILSIMPORT"
            myCx.JExecuteSQL(sSql, True, False)
            myCx.SqlCloseConnection()

            ' Outlook Items are indexed from 1, so the loop counts down from Count to 1.
            myIndexEMail = MYCount
            Do Until myIndexEMail < 1
                ' Items that are not a MailItem, such as meeting requests or reports, are skipped
                ' and add no row.
                If TypeName(myEmailsPasta(myIndexEMail)) = "MailItem" Then
                    myEmail = myEmailsPasta(myIndexEMail)
                    mySubject = Trim(myEmail.ConversationTopic)

                    If mySubject <> "" Then
                        ' Messages whose ConversationIndex is over 400 characters are skipped
                        ' entirely. Topics over 400 characters are cut to characters 1 to 399 and
                        ' trimmed again, so a 450-character topic is stored as its first 399
                        ' characters.
                        If Len(myEmail.ConversationIndex) <= 400 Then
                            If Len(mySubject) > 400 Then
                                mySubject = Trim(Mid(mySubject, 1, 399))
                            End If

                            myCx.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                            ' The zero client and folder ids mark the row as unmatched; both
                            ' Relacao routines select only rows with id_cliente=0.
                            sSql = "INSERT INTO EMAILSIMPORT(CONVERSATIONID, CONVERSATIONINDEX, CONVERSATIONTOPIC, ID_CLIENTE,ID_PASTA) VALUES ('" & PreparaSQLString(myEmail.ConversationID) & "','" & PreparaSQLString(myEmail.ConversationIndex) & "','" & PreparaSQLString(mySubject) & "',0,0)"

                            myCx.JExecuteSQL(sSql, True, False)
                            ' When an insert fails, a message box is shown and the loop moves on
                            ' to the next item. The progress label is updated only after a
                            ' successful insert.
                            If myCx.ErrorDescription <> "" Then
                                MsgBox("erro - Insert into EmailsImport " & myCx.ErrorDescription, MsgBoxStyle.Information)
                                myCx.SqlCloseConnection()
                            Else
                                myCx.SqlCloseConnection()
                                ' The label shows the folder total, then the current index
                                ' counting down, then the received time and sender.
                                LBLProcessa.Text = "a LER EMAILS :" & MYCount & " / " & myIndexEMail & " " & myEmail.ReceivedTime & " " & myEmail.SenderEmailAddress
                                LBLProcessa.Refresh()
                            End If
                        End If
                    End If
                End If
                myIndexEMail = myIndexEMail - 1
            Loop


            LBLProcessa.Text = "terminei ler Emails"
            LBLProcessa.Refresh()
            myCx.SqlCloseConnection()
        End If

    End Sub

    ''' <summary>
    ''' Gives a client and folder to each unmatched imported conversation, taking the first client
    ''' name that LeFirstLastNomeAssunto finds in its topic. Candidate names come from
    ''' cliEmailsImport for clients whose person has tipo 'I', excluding names containing '/' and
    ''' the listed client ids.
    ''' </summary>
    Private Sub RelacaoEmails2ClientesFirstLastName()
        Dim ipal As New cSQL
        Dim ipal2 As New cSQL
        Dim myCounter2 As Long
        Dim myDadosRotina() As EDadosRotina


        ipal.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
        Dim sSql, myNome As String
        Dim LeTabelaPasswords As SqlClient.SqlDataReader
        '-----------------> Select do nome dos clientes
        sSql = "select cliEmailsImport.* From cliEmailsImport  inner join clientes on CLIEmailsImport.ID_CLIENTE=CLIENTES.ID_CLIENTE inner join pessoas on CLIENTES.ID_PESSOA=PESSOAS.ID_PESSOA where pessoas.tipo='I' And cliEmailsImport.nome not like '%/%' And cliEmailsImport.ID_CLIENTE not in (3352,2030,454,2813,218,3079,3295,448,235,427,1223,779,1196,3492,3277,3493, 3631,3965) order by nome, cliEmailsImport.ID_CLIENTE desc"
        LeTabelaPasswords = ipal.JExecuteSQL(sSql, True, False)
        If ipal.ErrorDescription = "" Then
            If Not IsNothing(LeTabelaPasswords) Then

                ' myCounter is form-level and holds the number of loaded names. It is the upper
                ' bound of the name loop further down, and GravaEmails resets it.
                myCounter = 0

                While LeTabelaPasswords.Read

                    myCounter += 1
                    ' The array grows by one element per row and starts at index 1, leaving
                    ' element 0 unused. Rows are ordered by name and then by id_cliente
                    ' descending, so when two clients share a name the higher id is tried first
                    ' and, since the first match wins, receives the conversation.
                    ReDim Preserve myDadosRotina(myCounter)
                    myDadosRotina(myCounter).myNome = Trim(LeTabelaPasswords.Item("Nome"))
                    myDadosRotina(myCounter).myIdCliente = LeTabelaPasswords.Item("id_cliente")
                    myDadosRotina(myCounter).myIdPasta = LeTabelaPasswords.Item("id_pasta")
                End While
            End If
        End If
        ipal.SqlCloseConnection()
        Try
            ipal.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            ' The unmatched count drives the progress label and allows an early exit when nothing
            ' is left to match.
            sSql = "Select count(*) As MYCount from EmailsImport where id_cliente=0"
            LeTabelaPasswords = ipal.JExecuteSQL(sSql, True, False)
            Dim myTotalLinhas As Long
            Dim myNemail As Long
            If ipal.ErrorDescription = "" Then
                If Not IsNothing(LeTabelaPasswords) Then
                    LeTabelaPasswords.Read()
                    myTotalLinhas = LeTabelaPasswords.Item("MYCount")
                    If myTotalLinhas = 0 Then
                        ipal.SqlCloseConnection()
                        Exit Sub
                    End If
                End If
            End If
            ipal.SqlCloseConnection()

            ipal.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            sSql = "Select * from EMAILSIMPORT where CONVERSATIONTOPIC<>'' and id_cliente=0 order by CONVERSATIONTOPIC"
            LeTabelaPasswords = ipal.JExecuteSQL(sSql, True, False)
            If ipal.ErrorDescription = "" Then
                If Not IsNothing(LeTabelaPasswords) Then
                    While LeTabelaPasswords.Read
                        myNemail += 1
                        mySubject = Trim(LeTabelaPasswords.Item("conversationtopic"))
                        For myCounter2 = 1 To myCounter
                            myNome = myDadosRotina(myCounter2).myNome
                            ' A name of a single word is also passed to OnlyOneName with the
                            ' conversation id. The first-and-last-name test below still runs for
                            ' it afterwards.
                            If myNome.Split(" ").Length = 1 Then
                                OnlyOneName(myNome, mySubject, myDadosRotina(myCounter2).myIdCliente, myDadosRotina(myCounter2).myIdPasta, LeTabelaPasswords.Item("conversationid"))
                            End If
                            If LeFirstLastNomeAssunto(myDadosRotina(myCounter2).myNome, mySubject) = True Then
                                ipal2.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                                ' The update is keyed on conversationid, so every imported message
                                ' of that conversation gets the same client and folder.
                                sSql = "update emailsimport set id_cliente=" & myDadosRotina(myCounter2).myIdCliente & ", id_pasta=" & myDadosRotina(myCounter2).myIdPasta & " where conversationid='" & PreparaSQLString(Trim(LeTabelaPasswords.Item("conversationid"))) & "'"

                                ipal2.JExecuteSQL(sSql, True, False)
                                ' Whether the update succeeds or fails, the name loop ends, so at
                                ' most one client is applied per email row.
                                If ipal2.ErrorDescription <> "" Then
                                    ipal2.SqlCloseConnection()
                                    Exit For
                                End If
                                ipal2.SqlCloseConnection()
                                Exit For

                            End If

                            ' The label is updated only for names that did not match, showing
                            ' email position against the total and name position against
                            ' myCounter.
                            LBLProcessa.Text = "A verificar Email " & myNemail & "/" & myTotalLinhas & " contra nomes de Clientes " & myCounter2 & "/" & myCounter
                            LBLProcessa.Refresh()
                        Next
                    End While
                End If
            End If
            ipal.SqlCloseConnection()
        Catch ex As Exception
            ' Any exception stops the routine and is passed to ProcessError with the routine name
            ' and the trimmed login of the current user.
            ProcessError("RelacaoEmails2ClientesFirstLastName", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same matching flow as RelacaoEmails2ClientesFirstLastName, but takes its names from
    ''' every cliEMAILSIMPORT row with id_cliente above 0 and tests them with LeNomeAssunto. Its
    ''' Catch is empty, so an exception ends the routine without any report.
    ''' </summary>
    Private Sub RelacaoEmails2Clientes()
        Dim ipal As New cSQL
        Dim ipal2 As New cSQL

        Dim myDadosRotina() As EDadosRotina

        Dim myCounter2 As Long


        ipal.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
        Dim sSql, myNome As String
        Dim LeTabelaPasswords As SqlClient.SqlDataReader
        ' The only ordering is by name, so when several rows share a name, the database order
        ' decides which client is tried first.
        sSql = "Select * from cliEMAILSIMPORT where id_cliente>0 order by nome"
        LeTabelaPasswords = ipal.JExecuteSQL(sSql, True, False)
        If ipal.ErrorDescription = "" Then
            If Not IsNothing(LeTabelaPasswords) Then

                myCounter = 0

                While LeTabelaPasswords.Read

                    myCounter += 1
                    ReDim Preserve myDadosRotina(myCounter)
                    myDadosRotina(myCounter).myNome = Trim(LeTabelaPasswords.Item("Nome"))
                    myDadosRotina(myCounter).myIdCliente = LeTabelaPasswords.Item("id_cliente")
                    myDadosRotina(myCounter).myIdPasta = LeTabelaPasswords.Item("id_pasta")
                End While
            End If
        End If
        ipal.SqlCloseConnection()
        Try
            ipal.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            sSql = "Select count(*) As MYCount from EmailsImport  where id_cliente=0"
            LeTabelaPasswords = ipal.JExecuteSQL(sSql, True, False)
            Dim myTotalLinhas As Long
            Dim myNemail As Long
            If ipal.ErrorDescription = "" Then
                If Not IsNothing(LeTabelaPasswords) Then
                    LeTabelaPasswords.Read()
                    myTotalLinhas = LeTabelaPasswords.Item("MYCount")
                    If myTotalLinhas = 0 Then
                        ipal.SqlCloseConnection()
                        Exit Sub
                    End If
                End If
            End If
            ipal.SqlCloseConnection()

            ipal.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            sSql = "Select * from EMAILSIMPORT where CONVERSATIONTOPIC<>'' and id_cliente=0 order by CONVERSATIONTOPIC"
            LeTabelaPasswords = ipal.JExecuteSQL(sSql, True, False)
            If ipal.ErrorDescription = "" Then
                If Not IsNothing(LeTabelaPasswords) Then

                    While LeTabelaPasswords.Read
                        myNemail += 1

                        Dim mySubject As String
                        mySubject = Trim(LeTabelaPasswords.Item("conversationtopic"))
                        ' Names are tried in the loaded order and the loop ends at the first name
                        ' whose LeNomeAssunto result is True.
                        For myCounter2 = 1 To myCounter
                            If LeNomeAssunto(myDadosRotina(myCounter2).myNome, mySubject) = True Then
                                ipal2.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                                sSql = "update emailsimport set id_cliente=" & myDadosRotina(myCounter2).myIdCliente & ", id_pasta=" & myDadosRotina(myCounter2).myIdPasta & " where conversationid='" & PreparaSQLString(Trim(LeTabelaPasswords.Item("conversationid"))) & "'"

                                ipal2.JExecuteSQL(sSql, True, False)
                                If ipal2.ErrorDescription <> "" Then
                                    ipal2.SqlCloseConnection()
                                    Exit For

                                End If
                                ipal2.SqlCloseConnection()
                                Exit For
                            End If
                            LBLProcessa.Text = "A verificar Email " & myNemail & "/" & myTotalLinhas & " contra nomes de Clientes " & myCounter2 & "/" & myCounter
                            LBLProcessa.Refresh()
                        Next

                    End While
                End If

            End If
            ipal.SqlCloseConnection()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Passes the Outlook messages of every matched row to TrataGravaEmail. For each row with
    ''' id_cliente above 0 it scans the whole folder, so the work is rows times items; for example
    ''' 50 rows and 2000 items means 100,000 item reads.
    ''' </summary>
    Private Sub GravaEmails()
        Dim ipal As New cSQL
        Dim myDadosRotina() As EDadosRotina
        Dim MYCount As Long
        Dim myCounterC As Long
        Dim myOutlookFolder As Outlook.Folder
        Dim myEmailsPasta As Outlook.Items
        Dim myEmailPasta As Outlook.MailItem
        Dim MYSearch As Outlook.Items
        Dim myEmail As Outlook.MailItem
        Dim myCounterEmails As Long
        Dim myMailBoxes As String
        Dim myPasta As Object

        'inicializa contadores
        myCounter = 0

        ipal.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
        Dim sSql As String
        Dim LeTabelaPasswords As SqlClient.SqlDataReader
        sSql = "select * from emailsimport where id_cliente>0 order by conversationid"
        LeTabelaPasswords = ipal.JExecuteSQL(sSql, True, False)
        If ipal.ErrorDescription = "" Then
            If Not IsNothing(LeTabelaPasswords) Then
                While LeTabelaPasswords.Read
                    myCounter += 1
                    ReDim Preserve myDadosRotina(myCounter)
                    myDadosRotina(myCounter).myConversationId = Trim(LeTabelaPasswords.Item("conversationid"))
                    myDadosRotina(myCounter).myIdCliente = LeTabelaPasswords.Item("id_cliente")
                    myDadosRotina(myCounter).myIdPasta = LeTabelaPasswords.Item("id_pasta")
                End While
            End If
        End If

        ipal.SqlCloseConnection()
        ' With no matched rows the routine returns before touching Outlook.
        If myCounter = 0 Then Exit Sub
        ' The folder is resolved the same way as in LeEmails, and the text in cmbPastaOutlook must
        ' still name the folder that was imported.
        myMailBoxes = cmbPastaOutlook.Text                ' get the Name of the Mailboxes
        If myMailBoxes <> "" Then
            For counter = 1 To UBound(myFolders)
                If myFolders(counter).folder_name = myMailBoxes Then
                    Exit For
                End If
            Next
        End If


        myPasta = Split(myMailBoxes, "\")
        myOutlookFolder = myApp.Session.Folders.Item(myPasta(0))
        If Not myOutlookFolder Is Nothing Then
            For myCounterC = 1 To UBound(myPasta)
                myOutlookFolder = myOutlookFolder.Folders(myPasta(myCounterC))
            Next
        End If
        myEmailsPasta = myOutlookFolder.Items
        MYCount = myEmailsPasta.Count

        ' An empty folder ends the routine without setting the final progress text.
        If MYCount = 0 Then Exit Sub
        For myCounterC = 1 To myCounter

            myCounterEmails = MYCount
            Do Until myCounterEmails < 1
                ' Only MailItem entries are compared. Every mail of the folder is shown on the
                ' label while it is scanned.
                If TypeName(myEmailsPasta(myCounterEmails)) = "MailItem" Then
                    myEmailPasta = myEmailsPasta(myCounterEmails)
                    LBLProcessa.Text = "Cx.Email: " & myCounterEmails & "/" & MYCount & Trim(myEmailPasta.Subject) & myEmailPasta.SentOn.ToString
                    LBLProcessa.Refresh()

                    ' A mail is handled when its ConversationID equals the stored id. The match is
                    ' exact and case-sensitive, and the stored value was trimmed when it was read
                    ' from the table.
                    If myEmailPasta.ConversationID = myDadosRotina(myCounterC).myConversationId Then
                        ' myDataEmail and myTagCriaDiligencia are form-level fields set right
                        ' before each TrataGravaEmail call. The date is built by
                        ' Formata_myDataEmail from the text form of SentOn.
                        myDataEmail = Formata_myDataEmail(myEmailPasta.SentOn.ToString)
                        myTagCriaDiligencia = 1
                        LBLProcessa.Text = "Cx.Email: " & myCounterEmails & "/" & MYCount & Trim(myEmailPasta.Subject) & " - " & myDataEmail
                        LBLProcessa.Refresh()

                        ' The folder id comes from the matched row, and the subject and sender
                        ' address are trimmed before they are passed.
                        TrataGravaEmail(0, myDadosRotina(myCounterC).myIdPasta, Trim(myEmailPasta.Subject), myEmailPasta, 0, Trim(myEmailPasta.SenderEmailAddress), myDataEmail)
                        LBLProcessa.Text = "Cx.Email: " & myCounterEmails & "/" & MYCount & " a Gravar EMAILS " & myCounterC & "/" & myCounter
                        LBLProcessa.Refresh()
                    End If
                End If
                myCounterEmails = myCounterEmails - 1
            Loop
        Next
        ' The final label text is set once every matched row has been checked against the folder.
        LBLProcessa.Text = "Terminou Rotina "
        LBLProcessa.Refresh()
    End Sub

End Class
