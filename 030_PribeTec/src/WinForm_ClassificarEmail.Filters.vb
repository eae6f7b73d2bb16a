' Event handlers for an email-classification form that drive its combo boxes from data held in
' Principal. Picking a PCT entry clears and disables the folder, task, process and act combos,
' then reloads folders for that PCT or the selected client. The subject and sender combos select
' the same email, and either one lists that email's attachments in a checklist that two checkboxes
' can check or uncheck in bulk. A refresh button reloads the client and PCT lists. The shared
' flags IsProcessingEvent, isFormLoading, clickAssunto, clickDe and OrdenaCombo keep handlers that
' set other controls from re-entering each other.
Imports MileVex.ValdeRia
Imports MileVex.ValdeRiaLog
Imports Microsoft.Office.Interop
Imports System.Windows.Forms
Imports Microsoft.Office.Tools

Partial Public Class WinForm_ClassificarEmail
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Opens a frmFind search over cmbActos and selects the act whose key matches the returned
    ''' text.
    ''' </summary>
    Private Sub ButFindActos_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButFindActos.Click
        Dim myfind As frmFind
        Dim s_ As String
        myfind = New frmFind
        Try
            s_ = myfind.Go_frmMELRAVEXFind("Actos «Desc  (Executada; Iniciada; Avisar; Executar)»", cmbActos, 0)
            If Trim(s_) <> "" Then
                ' The key is the text before the first hyphen: for "12 - Something", InStr gives
                ' 4, Mid takes 3 characters and Trim yields "12". A non-empty result with no
                ' hyphen makes the Mid length -1, which Mid rejects, and the Catch shows that in a
                ' message box.
                cmbActos.SelectedIndex = get_IdxFromCmbtxt(cmbActos, Trim(Mid(s_, 1, InStr(s_, "-", CompareMethod.Text) - 1)))
            End If
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "Atenção")
            Exit Sub
        Finally
            myfind = Nothing
        End Try
    End Sub

    Private Sub cmbPCT_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbPCT.SelectedIndexChanged
        ' Clearing and selecting in the combos below can raise their own events, so the flag
        ' blocks nested runs of this handler until Finally resets it.
        If IsProcessingEvent = False Then
            IsProcessingEvent = True
            ' Every combo that depends on the PCT is emptied and disabled first, so nothing from
            ' the previous selection stays selectable if loading fails or finds nothing.
            cmbPastas.Items.Clear()
            cmbPastas.Text = ""
            cmbPastas.Refresh()
            cmbPastas.SelectedIndex = -1
            cmbPastas.Enabled = False

            cmbTarefas.Items.Clear()
            cmbTarefas.Text = ""
            cmbTarefas.Refresh()
            cmbTarefas.SelectedIndex = -1
            cmbTarefas.Enabled = False
            butFindTarefas.Enabled = False

            cmbProcessos.Items.Clear()
            cmbProcessos.Text = ""
            cmbProcessos.Refresh()
            cmbProcessos.SelectedIndex = -1
            cmbProcessos.Enabled = False


            cmbActos.Items.Clear()
            cmbActos.Text = ""
            cmbActos.Refresh()
            cmbActos.SelectedIndex = -1
            cmbActos.Enabled = False
            ButFindActos.Enabled = False

            Try

                Cursor.Current = Cursors.WaitCursor
                ' DoEvents lets the wait cursor appear before the slow load starts.
                System.Windows.Forms.Application.DoEvents()

                If cmbPCT.SelectedItem IsNot Nothing Then
                    Principal.Cli_ItemSelected = 0
                    ' A PCT item with Value 0 falls back to the client chosen in cmbClientes; for
                    ' example PCT value 0 and client value 57 load folders for 57.
                    Principal.Cli_ItemSelected = CType(cmbPCT.SelectedItem, MileVex.ValdeRia.ValueDescriptionPair).Value

                    If Principal.Cli_ItemSelected = 0 Then Principal.Cli_ItemSelected = CType(Me.cmbClientes.SelectedItem, MileVex.ValdeRia.ValueDescriptionPair).Value

                    ' Folders load only for a positive id, so a zero id leaves every dependent
                    ' combo disabled.
                    If Principal.Cli_ItemSelected > 0 Then
                        'CARREGA COMBO PASTAS
                        If Principal.CarregaPastas(cmbPastas, Principal.Cli_ItemSelected, False, True, False) = True Then
                            cmbPastas.Enabled = True
                            Principal.OrdenaCombos(cmbOrdenaPastas)
                            cmbOrdenaPastas.Enabled = True
                            ' OrdenaCombo is False only while the sort combo is set to index 1,
                            ' then goes back to True.
                            OrdenaCombo = False
                            cmbOrdenaPastas.SelectedIndex = 1
                            OrdenaCombo = True
                        Else
                            cmbPastas.Enabled = False
                            Me.cmbOrdenaPastas.Enabled = False
                        End If

                    End If

                    toolTip1.UseFading = True
                    toolTip1.AutomaticDelay = 100
                End If

                Cursor.Current = Cursors.Default
                System.Windows.Forms.Application.DoEvents()

            Catch ex As Exception
                M_Log.ProcessError(" WinForm_ClassificarEmail_cmbClientes_SelectedIndexChanged", 0, ex.Message, ex.ToString, True, Trim(MileVex.ValdeRia.Principal.GetLoginUtilizador))
                ' On failure the classify button is re-enabled and the cursor restored; Finally
                ' still clears IsProcessingEvent after Exit Sub.
                cmdClassificar.Enabled = True
                Cursor.Current = Cursors.Default
                System.Windows.Forms.Application.DoEvents()
                Exit Sub
            Finally
                IsProcessingEvent = False
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Rebuilds cmbPCT in the chosen order for the current client, advocate and "Quem" filters, and
    ''' is skipped while isFormLoading is set.
    ''' </summary>
    Private Sub cmbOrdenaPCT_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbOrdenaPCT.SelectedIndexChanged
        Dim Adv_SelectedIndex As Long
        Dim Quem_SelectedIndex As Integer
        Dim pctvalue As Long = 0
        If isFormLoading = False Then
            Try

                Adv_SelectedIndex = CMBADV.Items(CMBADV.SelectedIndex).value
                Quem_SelectedIndex = CMBQuem.SelectedIndex

                Cursor.Current = Cursors.WaitCursor
                System.Windows.Forms.Application.DoEvents()

                pctvalue = CType(Me.cmbClientes.SelectedItem, MileVex.ValdeRia.ValueDescriptionPair).Value

                ' Only the text "Por Nome" maps to OrdenaItem 0; any other choice gives 1.
                If Me.cmbOrdenaPCT.SelectedItem.ToString = "Por Nome" Then
                    Principal.OrdenaItem = 0
                Else
                    Principal.OrdenaItem = 1
                End If
                Principal.Fill_cmbClientes(Me.cmbPCT, pctvalue, 1, Principal.OrdenaItem, eIncluiHistoric, Adv_SelectedIndex, Quem_SelectedIndex)
                ' Selecting index 0 or 1 in cmbPCT raises cmbPCT_SelectedIndexChanged, which
                ' reloads the folders.
                Me.cmbPCT.SelectedIndex = Principal.OrdenaItem
            Catch ex As Exception
                M_Log.ProcessError("WinForm_ClassificarEmail_cmbOrdenaClientes ", 0, ex.Message, ex.ToString, True, Trim(MileVex.ValdeRia.Principal.GetLoginUtilizador))
            End Try
            ' The cursor reset sits after the Try, so it runs whether or not the refill failed.
            Cursor.Current = Cursors.Default
            System.Windows.Forms.Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' There is no Handles clause, so this runs only if attached with AddHandler.
    ''' </summary>
    Private Sub cmdCancelar_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Dispose()
    End Sub

#Region "click get all files"

    ''' <summary>
    ''' Checking marks every attachment, and unchecking leaves the items unchanged. Setting
    ''' chkUndoGetAll to Unchecked raises its handler only if it was checked, and that handler then
    ''' unchecks this box, so chkGetAll can end unchecked while all items stay checked.
    ''' </summary>
    Private Sub chkGetAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkGetAll.CheckedChanged
        Dim i_ As Int32
        ' An empty list returns before the paired checkbox is touched.
        If cmbFicheiros.Items.Count = 0 Then
            Exit Sub
        End If
        Try
            If chkGetAll.Checked = True Then
                For i_ = 0 To cmbFicheiros.Items.Count - 1
                    cmbFicheiros.SetItemCheckState(i_, CheckState.Checked)
                Next
            End If
            chkUndoGetAll.Enabled = True
            chkUndoGetAll.CheckState = CheckState.Unchecked
        Catch ex As Exception
            M_Log.ProcessError("WinForm_ClassificarEmail_chkGetAll_CheckedChanged ", 0, ex.Message, ex.ToString, True, Trim(MileVex.ValdeRia.Principal.GetLoginUtilizador))
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Checking clears every attachment. Unchecking chkGetAll raises its handler, which unchecks
    ''' this box and re-enters here with Checked False, so both boxes end unchecked.
    ''' </summary>
    Private Sub chkUndoGetAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUndoGetAll.CheckedChanged
        Dim i_ As Int32
        If cmbFicheiros.Items.Count = 0 Then
            Exit Sub
        End If
        Try
            If chkUndoGetAll.Checked = True Then
                For i_ = 0 To cmbFicheiros.Items.Count - 1
                    cmbFicheiros.SetItemCheckState(i_, CheckState.Unchecked)
                Next
            End If
            chkGetAll.CheckState = CheckState.Unchecked
        Catch ex As Exception
            M_Log.ProcessError("WinForm_ClassificarEmail_chkUndoGetAll_CheckedChanged ", 0, ex.Message, ex.ToString, True, Trim(MileVex.ValdeRia.Principal.GetLoginUtilizador))
            Exit Sub
        End Try
    End Sub


#End Region
    ''' <summary>
    ''' cmbAssunto and cmbDe list the same emails in the same order. Each item Value is a 1-based
    ''' index into Principal.myEmail2Classify, hence the -1 for the 0-based combo position. clickDe
    ''' and clickAssunto stop the two handlers from driving each other.
    ''' </summary>
    Private Sub cmbAssunto_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbAssunto.SelectedIndexChanged
        Dim iindex As Int32
        Try

            If clickDe Then Exit Sub
            clickAssunto = True
            iindex = 0
            iindex = CType(Me.cmbAssunto.SelectedItem, MileVex.ValdeRia.ValueDescriptionPair).Value
            Me.cmbDe.SelectedIndex = iindex - 1
            Me.cmbDe.Refresh()
            ' Reading the item at iindex - 1 throws when cmbDe has no such position, which sends
            ' control to the Catch.
            Dim k = Me.cmbDe.Items(iindex - 1).ToString
            Me.cmbDe.SelectedIndex = iindex - 1
            Me.cmbDe.Refresh()

            Me.cmbFicheiros.Items.Clear()
            Me.cmbFicheiros.Refresh()
            ' Attachments are read from element 1 to UBound, so element 0 is never listed; for
            ' Value 3 with UBound 2 the list gets myAttach_FileName(1) and (2).
            For j = 1 To UBound(Principal.myEmail2Classify(iindex).myAttach_FileName)
                Me.cmbFicheiros.Items.Add(New MileVex.ValdeRia.ValueDescriptionPair(iindex, Principal.myEmail2Classify(iindex).myAttach_FileName(j)))
                ' Checking chkGetAll after the last attachment marks them all. It does nothing
                ' when the box is already checked or when UBound is 0 and the loop never runs.
                If j = UBound(Principal.myEmail2Classify(iindex).myAttach_FileName) Then
                    Me.chkGetAll.Checked = True
                End If
            Next
            clickAssunto = False
        Catch ex As Exception
            ' The flag is reset here too, so a failure does not block later cmbDe changes.
            clickAssunto = False
            M_Log.ProcessError("WinForm_ClassificarEmail_cmbAssunto_SelectedIndexChanged ", 0, ex.Message, ex.ToString, True, Trim(MileVex.ValdeRia.Principal.GetLoginUtilizador))
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Mirrors cmbAssunto_SelectedIndexChanged in the other direction, but leaves the new
    ''' attachments unchecked.
    ''' </summary>
    Private Sub cmbDe_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDe.SelectedIndexChanged
        Dim iindex As Int32
        Try
            If clickAssunto Then Exit Sub
            clickDe = True

            iindex = 0
            iindex = CType(Me.cmbDe.SelectedItem, MileVex.ValdeRia.ValueDescriptionPair).Value
            Dim k = Me.cmbAssunto.Items(iindex - 1).ToString
            Me.cmbAssunto.SelectedIndex = iindex - 1
            Me.cmbAssunto.Refresh()
            Me.cmbFicheiros.Items.Clear()
            Me.cmbFicheiros.Refresh()
            For j = 1 To UBound(Principal.myEmail2Classify(iindex).myAttach_FileName)
                Me.cmbFicheiros.Items.Add(New MileVex.ValdeRia.ValueDescriptionPair(iindex, Principal.myEmail2Classify(iindex).myAttach_FileName(j)))
            Next
            clickDe = False
        Catch ex As Exception
            M_Log.ProcessError("WinForm_ClassificarEmail_cmbDe_SelectedIndexChanged ", 0, ex.Message, ex.ToString, True, Trim(MileVex.ValdeRia.Principal.GetLoginUtilizador))
            Exit Sub
        End Try

    End Sub

    Private Sub BTNAtualizar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTNAtualizar.Click
        Dim ret As Boolean
        Try
            ' isFormLoading stops cmbOrdenaPCT_SelectedIndexChanged from refilling cmbPCT when its
            ' index is set below.
            isFormLoading = True

            Me.cmbClientes.Items.Clear()
            Me.cmbPCT.Items.Clear()
            Me.cmbPastas.Items.Clear()
            Me.cmbProcessos.Items.Clear()

            Dim Adv_SelectedIndex As Long
            Dim Quem_SelectedIndex As Integer
            Adv_SelectedIndex = CMBADV.Items(CMBADV.SelectedIndex).value
            Quem_SelectedIndex = CMBQuem.SelectedIndex

            ' cmbClientes and cmbPCT come from the same Fill_cmbClientes call with different
            ' arguments, each with the advocate and "Quem" filters.
            ret = Principal.Fill_cmbClientes(Me.cmbClientes, 0, 0, 1, eIncluiHistoric, Adv_SelectedIndex, Quem_SelectedIndex)
            If ret Then
                ' A list with items enables its combo and sort selector, which starts at index 1.
                ' An empty list disables both, and a False return leaves them as they were.
                If cmbClientes.Items.Count >= 1 Then
                    Me.cmbClientes.Enabled = True
                    Me.cmbOrdenaClientes.Enabled = True
                    Me.cmbOrdenaClientes.SelectedIndex = 1
                    Me.cmdPesquisar.Enabled = True
                Else
                    Me.cmbClientes.Enabled = False
                    Me.cmbOrdenaClientes.Enabled = False
                End If
            End If

            ret = Principal.Fill_cmbClientes(Me.cmbPCT, 0, 1, 1, eIncluiHistoric, Adv_SelectedIndex, Quem_SelectedIndex)
            If ret Then
                If cmbPCT.Items.Count >= 1 Then
                    Me.cmbPCT.Enabled = True
                    Me.cmbOrdenaPCT.Enabled = True
                    Me.cmbOrdenaPCT.SelectedIndex = 1
                    Me.cmdPesquisar.Enabled = True
                Else
                    Me.cmbPCT.Enabled = False
                    Me.cmbOrdenaPCT.Enabled = False
                End If
            End If


            isFormLoading = False


        Catch ex As Exception
            ' The loading flag is cleared on failure too, so the sort handler is not left
            ' disabled.
            isFormLoading = False
            M_Log.ProcessError("WinForm_ClassificarEmail_BTNAtualizar_Click ", 0, ex.Message, ex.ToString, True, Trim(MileVex.ValdeRia.Principal.GetLoginUtilizador))
            Exit Sub
        End Try
    End Sub

    Private Sub cmbFicheiros_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbFicheiros.SelectedIndexChanged
        ' Selecting any attachment re-enables the undo checkbox.
        If Me.cmbFicheiros.SelectedItems.Count >= 1 Then
            Me.chkUndoGetAll.Enabled = True
        End If
    End Sub
End Class
