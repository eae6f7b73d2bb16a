Imports MileVex.ValdeRiaLog

Partial Public Module Principal

    ''' <summary>
    ''' Applies one rule of the current user (REGRAS_MILEVEXEMAILS, loaded by SearchCriteriaFor) to
    ''' the mails of its Outlook folder: the rule's folder (FOLDER_ID) or, for mail sent (myTipo 1 or
    ''' a rule on sent items), Sent Items, else the Inbox. Only mails of today (OnlyToday), of the
    ''' date key EmailDateSent (yyyyMMddHHmmss, or its leading part) or between DataIni and DataFim
    ''' (yyyy-MM-dd) are read; empty limits read them all. A mail matches when the sender (item type
    ''' 1; the To or Cc addresses for types 2 and 3) equals TAG_EMAILDE or contains
    ''' TAG_EMAILDEDOMAIN or TAG_EMAILDEUSER, and its subject contains TAG_ASSUNTO, for each tag that
    ''' is set. A matching mail is filed with TrataGravaEmail against the rule's case, else its
    ''' folder, or the case or folder whose number the subject holds (TAG_NPROC, TAG_PROCTRIB,
    ''' TAG_PROCNCONTRATO, TAG_NPASTA, TAG_PASTANINTERNO, TAG_PASTANCONTRATO, TestaCriterioRegra) and,
    ''' when filed, moved to the post-classification folder (TAG_POSFOLDERNAME). myObj, when given, is
    ''' a control whose text shows the progress.
    ''' </summary>
    Public Sub NewTrata_ReceberEmail_Folder(ByVal myIdRegra As Long, ByRef myTipo As Long, ByRef myObj As Object, ByVal OnlyToday As Boolean, ByVal EmailDateSent As String, ByVal DataIni As String, ByVal DataFim As String)
        Try
            If myApp Is Nothing Then
                ProcessError("NewTrata_ReceberEmail_Folder", -1, "Outlook não disponível", "", True, Trim(GetLoginUtilizador))
                Exit Sub
            End If
            SearchCriteriaFor(myIdRegra)
            Dim isSent As Boolean = (myTipo = 1 Or myTagItemSent = 1 Or myTagClassifica = 2)
            Dim myFolderRule As Object
            If EntryID <> "" Then
                myFolderRule = myApp.Session.GetFolderFromID(EntryID, ENTRY_IDSTORE)
            Else
                myFolderRule = myApp.Session.GetDefaultFolder(If(isSent, 5, 6))
            End If

            Dim myMails As New List(Of Object)
            For Each myMail As Object In myFolderRule.Items
                If myMail.MessageClass <> "IPM.Note" Then Continue For
                Dim myDate As Date = If(isSent, myMail.SentOn, myMail.ReceivedTime)
                If OnlyToday AndAlso myDate.Date <> Today Then Continue For
                If EmailDateSent <> "" AndAlso Not myDate.ToString("yyyyMMddHHmmss").StartsWith(EmailDateSent) Then Continue For
                If DataIni <> "" AndAlso myDate.ToString("yyyy-MM-dd") < DataIni Then Continue For
                If DataFim <> "" AndAlso myDate.ToString("yyyy-MM-dd") > DataFim Then Continue For
                myMails.Add(myMail)
            Next

            Dim n As Integer = 0
            For Each myMail As Object In myMails
                n += 1
                If myObj IsNot Nothing Then myObj.Text = n & "/" & myMails.Count : myObj.Refresh()

                ' The addresses the rule's item type looks at.
                Dim mySender As String = Trim(myMail.SenderEmailAddress)
                If myMail.SenderEmailType = "EX" Then mySender = GetSenderSMTPAddress(myMail)
                Dim myAddresses As New List(Of String)
                If myTagItemType = 2 Or myTagItemType = 3 Then
                    For Each myRecipient As Object In myMail.Recipients
                        If myRecipient.Type = myTagItemType - 1 Then myAddresses.Add(Trim(myRecipient.Address))
                    Next
                Else
                    myAddresses.Add(mySender)
                End If

                If myTagEmailDe <> "" AndAlso Not myAddresses.Any(Function(a) String.Equals(a, myTagEmailDe, StringComparison.OrdinalIgnoreCase)) Then Continue For
                If myTagEmailDeDomain <> "" AndAlso Not myAddresses.Any(Function(a) InStr(a, myTagEmailDeDomain, CompareMethod.Text) > 0) Then Continue For
                If myTagEmailDeUser <> "" AndAlso Not myAddresses.Any(Function(a) InStr(a, myTagEmailDeUser, CompareMethod.Text) > 0) Then Continue For
                If myTagAssuntoRule <> "" AndAlso InStr(myMail.Subject, myTagAssuntoRule, CompareMethod.Text) = 0 Then Continue For

                ' A rule on a case files on its case, one on a folder on its folder; a rule that finds
                ' the case or folder by its number in the subject files on the one found there.
                myIDPROC = myTagIdProc
                myIDPASTA = If(myTagIdProc > 0, 0, myTagIdPasta)
                If {myTagNProc, myTagProcTrib, myTagProcNContrato, myTagNPasta, myTagPasNInterno, myTagPasNContrato}.Contains("1") Then
                    myIDPROC = 0 : myIDPASTA = 0
                    TestaCriterioRegra(Trim(myMail.Subject))
                End If
                If myIDPROC = 0 And myIDPASTA = 0 Then Continue For

                Dim myDate As Date = If(isSent, myMail.SentOn, myMail.ReceivedTime)
                Caminho = ""
                If TrataGravaEmail(myIDPROC, myIDPASTA, Trim(myMail.Subject), myMail, If(isSent, 1, 0), mySender, myDate.ToString("yyyyMMddHHmmss")) Then
                    If myDestFolder <> "" Then
                        Dim myDest As Object = NameSpace_FindFolder(myApp.Session.Folders, myDestFolder)
                        If myDest IsNot Nothing Then myMail.Move(myDest)
                    End If
                End If
            Next
        Catch ex As Exception
            ProcessError("NewTrata_ReceberEmail_Folder", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        End Try
    End Sub

    ''' <summary>The first folder of that name, searched through the folders and their subfolders.</summary>
    Private Function NameSpace_FindFolder(ByVal myFolders As Object, ByVal myName As String) As Object
        For Each myFldr As Object In myFolders
            If String.Equals(myFldr.Name, myName, StringComparison.OrdinalIgnoreCase) Then Return myFldr
            Dim myFound As Object = NameSpace_FindFolder(myFldr.Folders, myName)
            If myFound IsNot Nothing Then Return myFound
        Next
        Return Nothing
    End Function

End Module
