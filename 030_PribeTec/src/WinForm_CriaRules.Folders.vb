' Builds the folder list for the rule-creation form and keeps its checkbox options consistent.
' GetAllFolders walks the MAPI namespace of myApp down to five levels, records each folder's path
' and identifiers in myFolders, sorts the paths and fills both folder combo boxes in sorted order.
' The two tag checkbox handlers keep the process and folder option groups apart, sharing the
' eTagProcesso and eTagPasta flags to stop each from re-running the other's body. The text-change
' handler decides whether cmdClassificar is enabled, while Adiciona and the .msg handler only
' update form-level state.
Imports MileVex.ValdeRia
Imports MileVex.ValdeRiaLog

Partial Public Class WinForm_CriaRules
    Inherits System.Windows.Forms.Form

    Private Sub GetAllFolders()
        ' Any error jumps to trataerro and skips everything after it, including filling the
        ' combos; a normal run also falls through to the label, where Err.Number is 0, so nothing
        ' is reported.
        On Error GoTo trataerro

        Dim nFolder As Integer
        Dim strFolders() As String
        Dim l_Folder1 As Object = Nothing
        Dim l_Folder2 As Object = Nothing
        Dim l_Folder3 As Object = Nothing
        Dim l_Folder4 As Object = Nothing
        Dim l_Folder5 As Object = Nothing
        Dim l_Folder6 As Object = Nothing
        Dim m_total_folders1 As Long = 0
        Dim m_total_folders2 As Long = 0
        Dim m_total_folders3 As Long = 0
        Dim m_total_folders4 As Long = 0
        Dim m_folders1 As Long = 0
        Dim m_folders2 As Long = 0
        Dim m_folders3 As Long = 0
        Dim m_folders4 As Long = 0
        Dim m_folders5 As Long = 0
        Dim folder_name1 As String = ""
        Dim folder_name2 As String = ""
        Dim folder_name3 As String = ""
        Dim folder_name4 As String = ""
        Dim folder_name5 As String = ""

        ' Resets myFolders to one slot; slot 0 stays unused, so entries start at 1 and each
        ' entry's id equals its array index.
        ReDim myFolders(0)

        l_Folder1 = myApp.GetNamespace("MAPI")

        ' Top-level folders are added without any message-class filter; the Folders collection is
        ' indexed from 1.
        For m_folders1 = 1 To l_Folder1.Folders.Count

            l_Folder2 = l_Folder1.Folders(m_folders1)
            folder_name1 = l_Folder2.Name

            ' nFolder starts at 0, so the first entry lands at index 1; the array grows by one
            ' slot per folder found.
            nFolder = nFolder + 1
            ReDim Preserve myFolders(nFolder)

            myFolders(nFolder).folder_name = folder_name1
            myFolders(nFolder).folder_entryID = l_Folder2.EntryID
            myFolders(nFolder).folder_entryIDStore = l_Folder2.StoreID
            ' An n_entrada of 0 means the entry has not yet been given its sorted position; the
            ' matching loop after the sort fills it in.
            myFolders(nFolder).n_entrada = 0
            myFolders(nFolder).id = nFolder

            m_total_folders1 = l_Folder2.Folders.Count
            If m_total_folders1 > 0 Then
                For m_folders2 = 1 To m_total_folders1

                    l_Folder3 = l_Folder2.Folders(m_folders2)
                    ' Only second-level folders are filtered by message class; a non-mail folder
                    ' there is skipped along with its whole subtree, while levels three to five
                    ' are taken unfiltered.
                    If l_Folder3.DefaultMessageClass = "IPM.Note" Then
                        folder_name2 = l_Folder3.Name

                        nFolder = nFolder + 1
                        ReDim Preserve myFolders(nFolder)

                        ' Paths join names with a backslash, e.g. top folder "Store" with child
                        ' "Inbox" gives "Store\Inbox".
                        myFolders(nFolder).folder_name = folder_name1 & "\" & folder_name2
                        myFolders(nFolder).folder_entryID = l_Folder3.EntryID
                        myFolders(nFolder).folder_entryIDStore = l_Folder3.StoreID
                        myFolders(nFolder).n_entrada = 0
                        myFolders(nFolder).id = nFolder

                        m_total_folders2 = l_Folder3.Folders.Count
                        If m_total_folders2 > 0 Then
                            For m_folders3 = 1 To m_total_folders2

                                l_Folder4 = l_Folder3.Folders(m_folders3)
                                folder_name3 = l_Folder4.Name

                                nFolder = nFolder + 1
                                ReDim Preserve myFolders(nFolder)

                                myFolders(nFolder).folder_name = folder_name1 & "\" & folder_name2 & "\" & folder_name3
                                myFolders(nFolder).folder_entryID = l_Folder4.EntryID
                                myFolders(nFolder).folder_entryIDStore = l_Folder4.StoreID
                                myFolders(nFolder).n_entrada = 0
                                myFolders(nFolder).id = nFolder

                                m_total_folders3 = l_Folder4.Folders.Count
                                If m_total_folders3 > 0 Then
                                    For m_folders4 = 1 To m_total_folders3

                                        l_Folder5 = l_Folder4.Folders(m_folders4)
                                        folder_name4 = l_Folder5.Name

                                        nFolder = nFolder + 1
                                        ReDim Preserve myFolders(nFolder)

                                        myFolders(nFolder).folder_name = folder_name1 & "\" & folder_name2 & "\" & folder_name3 & "\" & folder_name4
                                        myFolders(nFolder).folder_entryID = l_Folder5.EntryID
                                        myFolders(nFolder).folder_entryIDStore = l_Folder5.StoreID
                                        myFolders(nFolder).n_entrada = 0
                                        myFolders(nFolder).id = nFolder

                                        m_total_folders4 = l_Folder5.Folders.Count
                                        If m_total_folders4 > 0 Then
                                            For m_folders5 = 1 To m_total_folders4

                                                l_Folder6 = l_Folder5.Folders(m_folders5)
                                                folder_name5 = l_Folder6.Name

                                                nFolder = nFolder + 1
                                                ReDim Preserve myFolders(nFolder)

                                                ' The fifth level is the deepest visited; folders
                                                ' nested below it are never listed.
                                                myFolders(nFolder).folder_name = folder_name1 & "\" & folder_name2 & "\" & folder_name3 & "\" & folder_name4 & "\" & folder_name5
                                                myFolders(nFolder).folder_entryID = l_Folder6.EntryID
                                                myFolders(nFolder).folder_entryIDStore = l_Folder6.StoreID
                                                myFolders(nFolder).n_entrada = 0
                                                myFolders(nFolder).id = nFolder

                                            Next
                                        End If

                                    Next
                                End If

                            Next
                        End If

                    End If

                Next
            End If

        Next

        Dim items As Long = 0
        Dim index1 As Integer, index2 As Integer
        ' With slot 0 unused, items equals the number of folders found; when there are none it is
        ' 0 and the loops below do not run, leaving the combos empty.
        items = UBound(myFolders)

        ' strFolders is parallel to myFolders, with slot 0 also unused.
        ReDim strFolders(0)
        ReDim Preserve strFolders(items)

        For index2 = 1 To items
            strFolders(index2) = myFolders(index2).folder_name
        Next

        'Ordena os elementos do array
        QuickSortStrings(strFolders, 2, items, 1, 1)

        'Trabalhar o array de novo
        For index1 = 1 To items
            ' Matches each sorted name back to its entry by full path; the first entry with that
            ' path not yet placed takes the sorted position.
            For index2 = 1 To items
                If strFolders(index1) = myFolders(index2).folder_name AndAlso myFolders(index2).n_entrada = 0 Then

                    'Coloca id da pasta ordenada
                    myFolders(index2).n_entrada = index1

                    Exit For
                End If
            Next
        Next


        ' Items are added by ascending n_entrada, so the combo follows sorted order; each item's
        ' value is that sorted position, not the entry's id, and finding the entry means searching
        ' myFolders for a matching n_entrada.
        cmbPastaOutlook.Items.Clear()
        cmbPastaOutlook.Enabled = True
        For index1 = 1 To items
            For index2 = 1 To items
                If myFolders(index2).n_entrada = index1 Then
                    cmbPastaOutlook.Items.Add(New ValueDescriptionPair(index1, myFolders(index2).folder_name))
                    Exit For
                End If
            Next
        Next

        cmbPastaOutlookPos.Items.Clear()
        ' The second combo receives the same sorted list but starts disabled.
        cmbPastaOutlookPos.Enabled = False
        For index1 = 1 To items
            For index2 = 1 To items
                If myFolders(index2).n_entrada = index1 Then
                    cmbPastaOutlookPos.Items.Add(New ValueDescriptionPair(index1, myFolders(index2).folder_name))
                    Exit For
                End If
            Next
        Next


        l_Folder1 = Nothing
        l_Folder2 = Nothing
        l_Folder3 = Nothing
        l_Folder4 = Nothing
        l_Folder5 = Nothing
        l_Folder6 = Nothing
        m_total_folders1 = 0
        m_total_folders2 = 0
        m_total_folders3 = 0
        m_total_folders4 = 0
        m_folders1 = 0
        m_folders2 = 0
        m_folders3 = 0
        m_folders4 = 0
        m_folders5 = 0
        folder_name1 = ""
        folder_name2 = ""
        folder_name3 = ""
        folder_name4 = ""
        folder_name5 = ""

trataerro:
        ' Err is only non-zero here when the jump came from the error handler, so normal
        ' completion never reports.
        If Err.Number <> 0 Then
            ProcessError("GetAllFolders WinForm_CriaRules", Err.Number, Err.Description, "", True, Trim(GetLoginUtilizador))
        End If

    End Sub

    ''' <summary>
    ''' Grows myTagAssunto by one and stores the tag at the new value of counter, so existing tags
    ''' are kept and the array bound tracks counter.
    ''' </summary>
    Private Sub Adiciona(ByVal myTag As String)

        counter += 1
        ReDim Preserve myTagAssunto(counter)
        myTagAssunto(counter) = myTag

    End Sub

    ''' <summary>
    ''' Runs only when txtNomeRegraAssunto's text changes, so checkbox changes alone do not update
    ''' cmdClassificar until the text is edited.
    ''' </summary>
    Private Sub txtNomeRegra_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNomeRegraAssunto.TextChanged

        Dim pProcesso As Boolean = False
        Dim pPasta As Boolean = False

        ' validar condições para que o botão de Criar Regra fique visivel
        If chkTagProcesso.CheckState = System.Windows.Forms.CheckState.Checked Then
            If chkNProcesso.CheckState = System.Windows.Forms.CheckState.Checked Then
                pProcesso = True
            End If
            If chkProcTribunal.CheckState = System.Windows.Forms.CheckState.Checked Then
                pProcesso = True
            End If
            If chkProcNContrato.CheckState = System.Windows.Forms.CheckState.Checked Then
                pProcesso = True
            End If
            ' A checked process tag with none of its three sub-options disables the button, though
            ' a valid folder group below can enable it again.
            If Not pProcesso Then
                cmdClassificar.Enabled = False
            End If
        End If

        If chkTagPasta.CheckState = System.Windows.Forms.CheckState.Checked Then
            If chkNPasta.CheckState = System.Windows.Forms.CheckState.Checked Then
                pPasta = True
            End If
            If chkNPastaInterno.CheckState = System.Windows.Forms.CheckState.Checked Then
                pPasta = True
            End If
            If chkPastaNContrato.CheckState = System.Windows.Forms.CheckState.Checked Then
                pPasta = True
            End If
            If Not pPasta Then
                cmdClassificar.Enabled = False
            End If
        End If

        ' Either valid group enables the button; if neither tag checkbox is checked, the button
        ' keeps whatever state it had.
        If pProcesso Or pPasta Then
            cmdClassificar.Enabled = True
        End If


    End Sub

    ''' <summary>
    ''' Setting eTagProcesso first tells the folder handler, should it fire from the changes below,
    ''' to skip its body.
    ''' </summary>
    Private Sub chkTagProcesso_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTagProcesso.CheckedChanged
        ' desactivar as possibilidade de escolher Pasta

        eTagProcesso = True

        ' eTagPasta is only True here when this handler was raised from inside
        ' chkTagPasta_CheckedChanged, in which case all resetting is left to that handler.
        If eTagPasta = False Then
            chkNProcesso.Checked = False
            chkProcTribunal.Checked = False
            chkProcNContrato.Checked = False
            ' Unchecking chkTagPasta raises its CheckedChanged if it was checked; that handler
            ' sees eTagProcesso True and only sets eTagPasta.
            chkTagPasta.Checked = False
            chkNPasta.Checked = False
            chkNPastaInterno.Checked = False
            chkPastaNContrato.Checked = False

            ' Checking the process tag enables the process sub-options and disables the folder
            ' ones; unchecking it does the reverse, with every sub-option left unchecked.
            If chkTagProcesso.Checked = True Then
                chkNProcesso.Enabled = True
                chkProcTribunal.Enabled = True
                chkProcNContrato.Enabled = True
                chkNPasta.Enabled = False
                chkNPastaInterno.Enabled = False
                chkPastaNContrato.Enabled = False
            Else
                chkNProcesso.Enabled = False
                chkProcTribunal.Enabled = False
                chkProcNContrato.Enabled = False
                chkNPasta.Enabled = True
                chkNPastaInterno.Enabled = True
                chkPastaNContrato.Enabled = True
            End If

            ' Both flags are cleared, undoing the eTagPasta set by the nested handler, so the next
            ' user click runs a full body.
            eTagProcesso = False

            eTagPasta = False

        End If

    End Sub

    ''' <summary>
    ''' Mirror of chkTagProcesso_CheckedChanged with the roles of the two groups swapped.
    ''' </summary>
    Private Sub chkTagPasta_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTagPasta.CheckedChanged
        ' desactivar as possibilidade de escolher Processo

        eTagPasta = True

        If eTagProcesso = False Then
            ' Unchecking chkTagProcesso raises its handler, which sees eTagPasta True and skips
            ' its body.
            chkTagProcesso.Checked = False
            chkNProcesso.Checked = False
            chkProcTribunal.Checked = False
            chkProcNContrato.Checked = False
            chkNPasta.Checked = False
            chkNPastaInterno.Checked = False
            chkPastaNContrato.Checked = False

            If chkTagPasta.Checked = True Then
                chkNPasta.Enabled = True
                chkNPastaInterno.Enabled = True
                chkPastaNContrato.Enabled = True
                chkNProcesso.Enabled = False
                chkProcTribunal.Enabled = False
                chkProcNContrato.Enabled = False
            Else
                chkNPasta.Enabled = False
                chkNPastaInterno.Enabled = False
                chkPastaNContrato.Enabled = False
                chkNProcesso.Enabled = True
                chkProcTribunal.Enabled = True
                chkProcNContrato.Enabled = True
            End If

            ' Both flags are reset so either checkbox can run its full handler on the next click.
            eTagProcesso = False

            eTagPasta = False

        End If

    End Sub

    ''' <summary>
    ''' myTAG_MSG holds 1 while the .msg checkbox is checked and 0 otherwise.
    ''' </summary>
    Private Sub chkFileMSG_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFileMSG.CheckedChanged

        myTAG_MSG = 0
        If chkFileMSG.Checked Then
            myTAG_MSG = 1
        End If

    End Sub

End Class
