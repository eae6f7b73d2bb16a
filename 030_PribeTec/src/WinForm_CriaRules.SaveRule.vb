' Builds an email classification rule from this form and saves it as one row of
' REGRAS_MILEVEXEMAILS. The checkbox handlers and the three save buttons (subject PIRs, sender
' address with client, folder and process, and post-classification folder) copy control values
' into form-level myTAG_ fields. cmdClassificar_Click then reads those fields together with the
' chosen Outlook folder and writes the row. It issues an UPDATE when Principal.myAuxIdRegraForEdit
' is non-zero and an INSERT with an ID from Principal.JGetNextValue otherwise. cmdClassificar only
' reads the tags a save button fills, so that button must be clicked first for its values to reach
' the row.
Imports MileVex.ValdeRia
Imports MileVex.ValdeRiaLog

Partial Public Class WinForm_CriaRules
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Gathers the rule name, subject tags, target folder and form flags, then builds and runs a
    ''' single SQL statement. Problems with the statement are reported through oSQL.ErrorDescription
    ''' and a message box, and any other exception is logged in the Catch. Both of those paths close
    ''' the form, but the two validation exits return before Me.Close and leave the form open.
    ''' </summary>
    Private Sub cmdClassificar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClassificar.Click
        Dim oSQL As New cSQL
        Dim myForm As New WinForm_Rule
        Dim myIDRuleNew As Integer = 0
        Dim myNomeRule As String = ""
        Dim myNomeAssunto As String = ""
        Dim myNomePastaOutlook As String = ""
        Dim myPastaOutlook_ID As String = ""
        Dim myPastaOutlook_StoreID As String = ""
        Dim mySQL As String = ""

        ' Resets the tags this method owns before any early exit, so a rejected attempt does not
        ' leave values from an earlier one in place.
        myTAG_CRIARDILIGENCIA = 0
        myTAG_ASSOCIARDILIGENCIA = 0
        myTAG_QUALDILIGENCIA = ""
        myTAG_ItemSent = 0          'Indica se a regra se aplica a mensagems enviadas
        myTAG_ItemSentDuration = 0  'Indica que se duas regras se aplicam ao mesmo recipiente uma na entrada e outra na saida, só se processa a primeira 
        '                              nas entradas, e só a segunda nas mensagems enviadas
        myTAG_Classifica = 0        '0=> classifica as mensagens que satisfazem a regra
        ' Disabled while saving so a second click cannot run a second statement. Every exit path
        ' (both validation returns, the normal end and the Catch) turns it back on and restores
        ' the cursor.
        cmdClassificar.Enabled = False
        Cursor.Current = Cursors.WaitCursor

        Try
            oSQL.SetSQLServer(Principal.PP.DataSource, Principal.PP.Database, Principal.PP.UserName, Principal.PP.Password, Principal.PP.IntegratedSecurity)


            ' A new ID is fetched only when creating a rule. In edit mode myIDRuleNew stays 0 and
            ' is never used, because the UPDATE targets myAuxIdRegraForEdit instead.
            If Principal.myAuxIdRegraForEdit = 0 Then
                myIDRuleNew = Principal.JGetNextValue("REGRAS_MILEVEXEMAILS", "ID_REGRAOUTLOOK")
                oSQL.SqlCloseConnection()
            End If

            If Trim(txtNomeRegraAssunto.Text) <> "" Then
                myNomeRule = Trim(txtNomeRegraAssunto.Text)
            Else
                ' Fallback name when the name box is blank or whitespace. Editing rule 7 gives
                ' "Regra_7", and creating a rule whose next value is 12 gives "Regra_12".
                myNomeRule = "Regra_" & CStr(If(Principal.myAuxIdRegraForEdit > 0, Principal.myAuxIdRegraForEdit, myIDRuleNew))
            End If

            ' Joins the subject tags from index 1 upward with ";", so element 0 is never included.
            ' For example, ("", "A", "B") becomes "A;B". If the upper bound is 0, the subject
            ' stays "".
            For counter = 1 To UBound(myTagAssunto)
                If counter = 1 Then
                    myNomeAssunto = myTagAssunto(counter)
                Else
                    myNomeAssunto = myNomeAssunto & ";" & myTagAssunto(counter)
                End If
            Next


            ' The folder is identified by its display text, which is then matched against
            ' Principal.myFolders to get the entry and store IDs the row needs.
            myNomePastaOutlook = cmbPastaOutlook.Text

            If myNomePastaOutlook <> "" Then
                ' Exact-name match from index 1. The first folder with that name wins, so among
                ' duplicate names only the first one's IDs are used.
                For counter = 1 To UBound(Principal.myFolders)
                    If Principal.myFolders(counter).folder_name = myNomePastaOutlook Then
                        myPastaOutlook_ID = Principal.myFolders(counter).folder_entryID
                        myPastaOutlook_StoreID = Principal.myFolders(counter).folder_entryIDStore
                        Exit For
                    End If
                Next
            End If

            ' No folder chosen, no name match, or a match whose IDs are empty all end here without
            ' a message. The form stays open with the button re-enabled.
            If myPastaOutlook_ID = "" OrElse myPastaOutlook_StoreID = "" Then
                cmdClassificar.Enabled = True
                Cursor.Current = Cursors.Default
                Exit Sub
            End If


            'Inicia as tags de acordo com o estado do formularo
            myTAG_CRIARDILIGENCIA = CByte(chkCriarDiligencia.CheckState)

            ' CheckState converts to 0 for Unchecked, 1 for Checked and 2 for Indeterminate. Only
            ' 1 triggers the required-diligence check below.
            myTAG_ASSOCIARDILIGENCIA = CByte(chkDiligenciaAssociar.CheckState)
            If myTAG_ASSOCIARDILIGENCIA = 1 Then
                myTAG_QUALDILIGENCIA = Trim(txtDiligencia.Text)
                ' Associating requires a diligence name. A blank one stops the save and leaves the
                ' form open for correction.
                If myTAG_QUALDILIGENCIA = "" Then
                    MsgBox("Necessita de indicar a diligência a associar", MsgBoxStyle.Information)
                    cmdClassificar.Enabled = True
                    Cursor.Current = Cursors.Default
                    Exit Sub
                End If
            End If

            ' Whether the rule applies to sent items, stored as the same 0/1/2 CheckState number.
            myTAG_ItemSent = CByte(chkExitRule.CheckState)

            myTAG_ItemSentDuration = CByte(chkExitDuracao.CheckState)

            ' Reads the numeric value of the selected pair. If nothing is selected, the cast
            ' yields Nothing and .Value throws, which the Catch logs before the form closes.
            myTAG_Classifica = CType(cmbClassifica.SelectedItem, ValueDescriptionPair).Value

            ' Rewrites every column of the edited row, including the address, client, PIR and
            ' post-classification tags the save buttons filled, and always sets TAG_MSG to 1. Text
            ' values go through Principal.PreparaSQLString inside quotes, while numeric tags are
            ' concatenated as they are.
            If Principal.myAuxIdRegraForEdit > 0 Then
                mySQL = "UPDATE REGRAS_MILEVEXEMAILS SET " & _
                                    " REGRA_NOME='" & Principal.PreparaSQLString(myNomeRule) & "'," & _
                                    "FOLDER_ID='" & Principal.PreparaSQLString(myPastaOutlook_ID) & "'," & _
                                    "Folder_Name='" & Principal.PreparaSQLString(myNomePastaOutlook) & "'," & _
                                    "ID_UTILIZADOR=" & Principal.ID_UTILIZADOR_CORRENTE & "," & _
                                    "TAG_ASSUNTO='" & Principal.PreparaSQLString(myNomeAssunto) & "'," & _
                                    "TAG_NPROC=" & myTAG_NPROC & "," & _
                                    "TAG_PROCTRIB=" & myTAG_PROCTRIB & "," & _
                                    "TAG_PROCNCONTRATO=" & myTAG_PROCNCONTRATO & "," & _
                                    "TAG_NPASTA=" & myTAG_NPASTA & "," & _
                                    "TAG_PASTANINTERNO=" & myTAG_PASTANINTERNO & "," & _
                                    "TAG_PASTANCONTRATO=" & myTAG_PASTACONTRATO & "," & _
                                    "FOLDER_STOREID='" & Principal.PreparaSQLString(myPastaOutlook_StoreID) & "'," & _
                                    "TAG_MSG=1," & _
                                    "TAG_EMAILDE='" & Principal.PreparaSQLString(myTAG_EMAILDE) & "'," & _
                                    "TAG_IDCLIENTE=" & myTAG_IDCLIENTE & "," & _
                                    "TAG_IDPASTA=" & myTAG_IDPASTA & "," & _
                                    "TAG_IDPROCESSO=" & myTAG_IDPROCESSO & "," & _
                                    "TAG_NOMECLIENTE='" & Principal.PreparaSQLString(myTAG_NOMECLIENTE) & "'," & _
                                    "TAG_NOMEPASTA='" & Principal.PreparaSQLString(myTAG_NOMEPASTA) & "'," & _
                                    "TAG_NOMEPROCESSO='" & Principal.PreparaSQLString(myTAG_NOMEPROCESSO) & "'," & _
                                     "TAG_CRIADILIGENCIA=" & myTAG_CRIARDILIGENCIA & "," & _
                                     "TAG_ASSOCIADILIGENCIA=" & myTAG_ASSOCIARDILIGENCIA & "," & _
                                    "TAG_QUALDILIGENCIA='" & Principal.PreparaSQLString(myTAG_QUALDILIGENCIA) & "'," & _
                                    "TAG_EMAILDEDOMAIN='" & Principal.PreparaSQLString(myTAG_EMAILDEDOMAIN) & "'," & _
                                    "TAG_EMAILDEUSER='" & Principal.PreparaSQLString(myTAG_EMAILDEUSER) & "'," & _
                                    "TAG_ITEMSENT=" & myTAG_ItemSent & "," & _
                                    "TAG_ITEMSENTDURATION=" & myTAG_ItemSentDuration & "," & _
                                    "TAG_ITEMTYPE=" & myTAG_ItemType & "," & _
                                    "TAG_CLASSIFICA=" & myTAG_Classifica & "," & _
                                    "TAG_PIR_ProcContrato='" & Principal.PreparaSQLString(myTAG_PIR_ProcContrato) & "'," & _
                                    "TAG_PIR_PasContrato='" & Principal.PreparaSQLString(myTAG_PIR_PasContrato) & "'," & _
                                    "TAG_PIR_PasNInterno='" & Principal.PreparaSQLString(myTAG_PIR_PasNInterno) & "'," & _
                                    "TAG_PosClassifica=" & myTAG_PosClassifica & "," & _
                                    "TAG_PosFolderID='" & Principal.PreparaSQLString(myTAG_PosFolderID) & "'," & _
                                    "TAG_PosFolderName='" & Principal.PreparaSQLString(myTAG_PosFolderName) & "'" & _
                                    " WHERE ID_REGRAOUTLOOK=" & Principal.myAuxIdRegraForEdit

            Else
                ' The column list and the VALUES list follow the same order, with TAG_MSG fixed at
                ' 1. Adding a column means changing both lists and the UPDATE above together, or
                ' values land in the wrong columns.
                mySQL = " INSERT INTO REGRAS_MILEVEXEMAILS(ID_REGRAOUTLOOK,REGRA_NOME,FOLDER_ID,FOLDER_NAME,ID_UTILIZADOR, " & _
                                "TAG_ASSUNTO,TAG_NPROC,TAG_PROCTRIB,TAG_PROCNCONTRATO,TAG_NPASTA,TAG_PASTANINTERNO,TAG_PASTANCONTRATO, " & _
                                "FOLDER_STOREID, " & _
                                "TAG_MSG, " & _
                               "TAG_EMAILDE, " & _
                               "TAG_IDCLIENTE, " & _
                               "TAG_IDPASTA, " & _
                               "TAG_IDPROCESSO," & _
                               "TAG_NOMECLIENTE, " & _
                               "TAG_NOMEPASTA, " & _
                              "TAG_NOMEPROCESSO, " & _
                              "TAG_CRIADILIGENCIA,TAG_ASSOCIADILIGENCIA,TAG_QUALDILIGENCIA,  " & _
                               "TAG_EMAILDEDOMAIN, " & _
                               "TAG_EMAILDEUSER, " & _
                               "TAG_ITEMSENT, " & _
                               "TAG_ITEMSENTDURATION, " & _
                               "TAG_ITEMTYPE, " & _
                               "TAG_CLASSIFICA, " & _
                               "TAG_PIR_ProcContrato, " & _
                               "TAG_PIR_PasContrato, " & _
                               "TAG_PIR_PasNInterno, " & _
                               "TAG_PosClassifica, " & _
                               "TAG_PosFolderID, " & _
                               "TAG_PosFolderName) " & _
                                " VALUES (" & myIDRuleNew & ",'" & Principal.PreparaSQLString(myNomeRule) & "','" & Principal.PreparaSQLString(myPastaOutlook_ID) & "','" & Principal.PreparaSQLString(myNomePastaOutlook) & "'," & Principal.ID_UTILIZADOR_CORRENTE & ",'" & Principal.PreparaSQLString(myNomeAssunto) & "'," & myTAG_NPROC & "," & _
                                myTAG_PROCTRIB & "," & myTAG_PROCNCONTRATO & "," & myTAG_NPASTA & "," & myTAG_PASTANINTERNO & "," & myTAG_PASTACONTRATO & ",'" & Principal.PreparaSQLString(myPastaOutlook_StoreID) & "',1,'" & _
                                Principal.PreparaSQLString(myTAG_EMAILDE) & "'," & _
                                myTAG_IDCLIENTE & "," & _
                                myTAG_IDPASTA & "," & _
                                myTAG_IDPROCESSO & ",'" & _
                                Principal.PreparaSQLString(myTAG_NOMECLIENTE) & "','" & _
                                Principal.PreparaSQLString(myTAG_NOMEPASTA) & "','" & _
                                Principal.PreparaSQLString(myTAG_NOMEPROCESSO) & "'," & _
                                myTAG_CRIARDILIGENCIA & "," & _
                                myTAG_ASSOCIARDILIGENCIA & ",'" & _
                                Principal.PreparaSQLString(myTAG_QUALDILIGENCIA) & "','" & _
                                Principal.PreparaSQLString(myTAG_EMAILDEDOMAIN) & "','" & _
                                Principal.PreparaSQLString(myTAG_EMAILDEUSER) & "'," & _
                                myTAG_ItemSent & "," & _
                                myTAG_ItemSentDuration & "," & _
                                myTAG_ItemType & "," & _
                                myTAG_Classifica & ",'" & _
                                Principal.PreparaSQLString(myTAG_PIR_ProcContrato) & "','" & _
                                Principal.PreparaSQLString(myTAG_PIR_PasContrato) & "','" & _
                                Principal.PreparaSQLString(myTAG_PIR_PasNInterno) & "'," & _
                                myTAG_PosClassifica & ",'" & _
                                Principal.PreparaSQLString(myTAG_PosFolderID) & "','" & _
                                Principal.PreparaSQLString(myTAG_PosFolderName) & "')"
            End If
            ' Failure is detected through oSQL.ErrorDescription afterwards, not through an
            ' exception, so it must be checked straight after this call.
            oSQL.JExecuteSQL(mySQL, True, False)


            ' A non-empty description means the statement failed. The log entry records the full
            ' SQL text as detail, and the message tells apart a failed update from a failed
            ' create.
            If oSQL.ErrorDescription <> "" Then
                M_Log.ProcessError("cmdClassificar_Click WinForm_CriaRules", 0, oSQL.ErrorDescription, mySQL, True, Trim(Principal.GetLoginUtilizador))
                If Principal.myAuxIdRegraForEdit > 0 Then
                    MsgBox("Erro na atualização da regra", MsgBoxStyle.Information)
                Else
                    MsgBox("Erro na criação de regra", MsgBoxStyle.Information)
                End If
            Else
                If Principal.myAuxIdRegraForEdit > 0 Then
                    MsgBox("Regra atualizada com sucesso", MsgBoxStyle.Information)
                Else
                    MsgBox("Regra criada com sucesso", MsgBoxStyle.Information)
                End If
            End If


            ' Runs after both the success and failure messages, so the connection is closed
            ' whether or not the statement worked.
            oSQL.SqlCloseConnection()
            oSQL = Nothing
            cmdClassificar.Enabled = True
            Cursor.Current = Cursors.Default

            ' WinForm_Rule is shown after a reported success or failure, but not when an exception
            ' reaches the Catch.
            myForm.Show()
        Catch ex As Exception
            cmdClassificar.Enabled = True
            Cursor.Current = Cursors.Default
            M_Log.ProcessError("cmdClassificar_Click WinForm_CriaRules", 0, ex.Message, ex.ToString, True, Trim(Principal.GetLoginUtilizador))
        End Try
        ' Reached from both the normal path and the Catch, so the form closes even after a logged
        ' exception. DoEvents then lets pending window messages run.
        Me.Close()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Disposes the form without saving, so any tags filled by the save buttons are discarded with
    ''' it.
    ''' </summary>
    Private Sub cmdCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Opens the search form and hands it this instance through SetForm_CriaRule before showing it.
    ''' </summary>
    Private Sub DadosPesquisar()
        Dim myForm As New WinForm_Pesquisa1

        myForm.SetForm_CriaRule(Me)
        myForm.Show()
    End Sub

    ''' <summary>
    ''' Any change to the full-address box re-enables saving. This includes the clears done by the
    ''' chkEmail handlers.
    ''' </summary>
    Private Sub txtEnderecoRule_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtEnderecoRule.TextChanged
        cmdClassificar.Enabled = True
    End Sub


    ''' <summary>
    ''' Create and associate are kept mutually exclusive: checking one unchecks the other, whose own
    ''' handler then runs without touching this one.
    ''' </summary>
    Private Sub chkDiligenciaAssociar_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDiligenciaAssociar.CheckedChanged
        If chkDiligenciaAssociar.CheckState = System.Windows.Forms.CheckState.Checked Then
            chkCriarDiligencia.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
    End Sub

    Private Sub chkCriarDiligencia_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCriarDiligencia.CheckedChanged
        If chkCriarDiligencia.CheckState = System.Windows.Forms.CheckState.Checked Then
            chkDiligenciaAssociar.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
    End Sub

    ''' <summary>
    ''' Checking the sent-items box shows and enables the duration option and selects classification
    ''' entry 1. Unchecking it hides the option and selects entry 0. Both rely on cmbClassifica
    ''' holding at least two items.
    ''' </summary>
    Private Sub chkExitRule_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkExitRule.CheckedChanged
        If chkExitRule.Checked Then
            chkExitDuracao.Visible = True
            chkExitDuracao.Enabled = True
            cmbClassifica.SelectedIndex = 1
            cmbClassifica.Refresh()
        Else
            chkExitDuracao.Visible = False
            chkExitDuracao.Enabled = False
            cmbClassifica.SelectedIndex = 0
            cmbClassifica.Refresh()
            If Tab.SelectedTab.TabIndex = 1 Then
                cmbRecipienteType.SelectedIndex = 1
            End If
        End If
    End Sub


    ''' <summary>
    ''' sender is late-bound here. When the selected tab's TabIndex is 1, the recipient type follows
    ''' the sent-items box: 1 when it is checked and 0 when it is not.
    ''' </summary>
    Private Sub TabControl1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tab.Click
        If sender.selectedtab.tabindex = 1 Then
            If chkExitRule.Checked Then
                cmbRecipienteType.SelectedIndex = 1 'Enviados
            Else
                cmbRecipienteType.SelectedIndex = 0 'Recebidos
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps at most one of the three process tags set through re-entrancy flags. This handler
    ''' raises its own flag first, so when it unchecks a sibling, that sibling's handler sees the
    ''' flag, zeroes only its own tag and skips the rest.
    ''' </summary>
    Private Sub chkProcNContrato_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkProcNContrato.CheckedChanged
        eProcNContrato = True
        myTAG_PROCNCONTRATO = 0
        ' A raised sibling flag means this call was triggered by that sibling unchecking this box,
        ' so only the tag reset above applies.
        If eNProcesso = False Then
            If eProcTribunal = False Then
                If chkProcNContrato.Checked Then
                    myTAG_PROCNCONTRATO = 1
                    chkNProcesso.Checked = False
                    chkProcTribunal.Checked = False
                    chkTagProcesso.Checked = True
                End If
                ' Lowers all three flags once this handler has finished, so the next user click is
                ' treated as a fresh change.
                eNProcesso = False
                eProcTribunal = False
                eProcNContrato = False
            End If
        End If
    End Sub


    ''' <summary>
    ''' Copies the three trimmed PIR boxes into the tags used by both statements. A blank box leaves
    ''' its tag as "". Exceptions are swallowed with no log.
    ''' </summary>
    Private Sub btnSaveAssunto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveAssunto.Click
        Try
            myTAG_PIR_ProcContrato = ""
            myTAG_PIR_PasContrato = ""
            myTAG_PIR_PasNInterno = ""

            'Trata os PIRs indicados, no campo Assunto
            If Trim(txtPIR_ProcContrato.Text) <> "" Then myTAG_PIR_ProcContrato = Trim(txtPIR_ProcContrato.Text)
            If Trim(txtPIR_PasContrato.Text) <> "" Then myTAG_PIR_PasContrato = Trim(txtPIR_PasContrato.Text)
            If Trim(txtPIR_PasNInterno.Text) <> "" Then myTAG_PIR_PasNInterno = Trim(txtPIR_PasNInterno.Text)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Clears every address, client, folder, process and item-type tag, then refills each one only
    ''' when its source has a value. Anything not filled therefore saves as 0 or "".
    ''' </summary>
    Private Sub btnSaveEnderecoEmail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveEnderecoEmail.Click
        Try
            myTAG_EMAILDE = ""
            myTAG_EMAILDEDOMAIN = ""
            myTAG_EMAILDEUSER = ""
            myTAG_IDCLIENTE = 0
            myTAG_IDPASTA = 0
            myTAG_IDPROCESSO = 0
            myTAG_NOMECLIENTE = ""
            myTAG_NOMEPASTA = ""
            myTAG_NOMEPROCESSO = ""
            myTAG_ItemType = 0


            'Trata os diferentes endereços dos emais como representações de Clientes PCs, Pastas e Processos
            If Trim(txtEnderecoRule.Text) <> "" Then myTAG_EMAILDE = Trim(txtEnderecoRule.Text)
            ' The domain is stored with a leading "@", so "example.com" becomes "@example.com".
            If Trim(txtEnderecoDomain.Text) <> "" Then myTAG_EMAILDEDOMAIN = "@" & Trim(txtEnderecoDomain.Text)
            If Trim(txtEnderecoUser.Text) <> "" Then myTAG_EMAILDEUSER = Trim(txtEnderecoUser.Text)

            ' The client name comes from cmbPCsRule when it has a selected item, otherwise
            ' from cmbClientesRule.
            If Principal.Cli_ItemSelected <> 0 Then
                'trata cliente
                myTAG_IDCLIENTE = Principal.Cli_ItemSelected
                myTAG_NOMECLIENTE = Trim(cmbClientesRule.SelectedItem.ToString)
                'trata pc
                If cmbPCsRule.SelectedItem IsNot Nothing AndAlso Trim(cmbPCsRule.SelectedItem.ToString) <> "" Then myTAG_NOMECLIENTE = Trim(cmbPCsRule.SelectedItem.ToString)
            End If
            'trata pasta
            If Principal.Pas_ItemSelected <> 0 Then
                ' The folder ID comes from Principal.Pas_ItemSelected and the name from the
                ' combo's selected text. If that combo has no selection, ToString throws into the
                ' empty Catch and the later tags keep their reset values.
                myTAG_IDPASTA = Principal.Pas_ItemSelected
                myTAG_NOMEPASTA = Trim(cmbPastasRule.SelectedItem.ToString)
            End If
            'trata processo
            If Principal.Proc_ItemSelected <> 0 Then
                ' Same pattern for the process. A zero selection leaves the process ID at 0 and
                ' the name at "".
                myTAG_IDPROCESSO = Principal.Proc_ItemSelected
                myTAG_NOMEPROCESSO = Trim(cmbProcessosRule.SelectedItem.ToString)
            End If
            'trata tipo de Item enviado/recebido
            If cmbRecipienteType.SelectedItem.value <> -1 Then
                myTAG_ItemType = CType(cmbRecipienteType.SelectedItem, ValueDescriptionPair).Value
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Resets the post-classification tags, then fills them only when chkPosClass is checked.
    ''' Otherwise the rule saves with TAG_PosClassifica 0 and empty folder values.
    ''' </summary>
    Private Sub btnSavePosClassificacao_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSavePosClassificacao.Click
        Try
            'Inicia as variaveis da classificação posterior
            myTAG_PosClassifica = 0
            myTAG_PosFolderID = ""
            myTAG_PosFolderStoreID = ""
            myTAG_PosFolderName = ""

            'Pós classificação
            If chkPosClass.CheckState = System.Windows.Forms.CheckState.Checked Then
                myTAG_PosClassifica = 1
                ' Folder_PosName keeps the combo text. The name is stored even when no folder
                ' matches, in which case the folder ID stays "".
                Folder_PosName = cmbPastaOutlookPos.Text
                If Folder_PosName <> "" Then
                    'Como PosClassifica=1, a pasta vai ser definida pelo nome que consta no cmb de pos classificação
                    myTAG_PosFolderName = Folder_PosName
                    ' Uses the same first-exact-name lookup in Principal.myFolders as the main
                    ' target folder in cmdClassificar_Click.
                    For counter = 1 To UBound(Principal.myFolders)
                        If Principal.myFolders(counter).folder_name = Folder_PosName Then
                            myTAG_PosFolderID = Principal.myFolders(counter).folder_entryID
                            myTAG_PosFolderStoreID = Principal.myFolders(counter).folder_entryIDStore
                            Exit For
                        End If
                    Next
                End If
                ' Inside this branch the box is Checked, so this assigns 1 again.
                myTAG_PosClassifica = CByte(chkPosClass.CheckState)
            End If


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Folder group version of the process-checkbox pattern. The own flag is raised first, sibling
    ''' handlers only zero their tag, and checking a box sets its tag to 1, unchecks the other two
    ''' and checks chkTagPasta.
    ''' </summary>
    Private Sub chkNPastaInterno_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkNPastaInterno.CheckedChanged
        eNPastaInterno = True
        myTAG_PASTANINTERNO = 0
        If eNPasta = False Then
            If ePastaNContrato = False Then
                If chkNPastaInterno.Checked Then
                    myTAG_PASTANINTERNO = 1
                    chkNPasta.Checked = False
                    chkPastaNContrato.Checked = False
                    chkTagPasta.Checked = True
                End If
                eNPasta = False
                eNPastaInterno = False
                ePastaNContrato = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same flag pattern for the contract-number folder tag. Checking it clears chkNPasta and
    ''' chkNPastaInterno and sets myTAG_PASTACONTRATO to 1.
    ''' </summary>
    Private Sub chkPastaNContrato_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPastaNContrato.CheckedChanged
        ePastaNContrato = True
        myTAG_PASTACONTRATO = 0
        If eNPasta = False Then
            If eNPastaInterno = False Then
                If chkPastaNContrato.Checked Then
                    myTAG_PASTACONTRATO = 1
                    chkNPasta.Checked = False
                    chkNPastaInterno.Checked = False
                    chkTagPasta.Checked = True
                End If
                eNPasta = False
                eNPastaInterno = False
                ePastaNContrato = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same flag pattern for the folder-number tag. Unchecking the box by hand only sets
    ''' myTAG_NPASTA to 0 and leaves the siblings alone.
    ''' </summary>
    Private Sub chkNPasta_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkNPasta.CheckedChanged
        eNPasta = True
        myTAG_NPASTA = 0
        If eNPastaInterno = False Then
            If ePastaNContrato = False Then
                If chkNPasta.Checked Then
                    myTAG_NPASTA = 1
                    chkNPastaInterno.Checked = False
                    chkPastaNContrato.Checked = False
                    chkTagPasta.Checked = True
                End If
                eNPasta = False
                eNPastaInterno = False
                ePastaNContrato = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Process-number member of the process group. Checking it sets myTAG_NPROC to 1, unchecks the
    ''' court and contract boxes (whose handlers then zero their tags) and checks chkTagProcesso.
    ''' </summary>
    Private Sub chkNProcesso_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkNProcesso.CheckedChanged
        eNProcesso = True
        myTAG_NPROC = 0
        If eProcTribunal = False Then
            If eProcNContrato = False Then
                If chkNProcesso.Checked Then 'Num de Processo
                    myTAG_NPROC = 1
                    chkProcTribunal.Checked = False
                    chkProcNContrato.Checked = False
                    chkTagProcesso.Checked = True
                End If
                eNProcesso = False
                eProcTribunal = False
                eProcNContrato = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Court-process member of the same group, following the same flag and reset sequence with
    ''' myTAG_PROCTRIB.
    ''' </summary>
    Private Sub chkProcTribunal_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkProcTribunal.CheckedChanged
        eProcTribunal = True
        myTAG_PROCTRIB = 0
        If eNProcesso = False Then
            If eProcNContrato = False Then
                If chkProcTribunal.Checked Then
                    myTAG_PROCTRIB = 1
                    chkNProcesso.Checked = False
                    chkProcNContrato.Checked = False
                    chkTagProcesso.Checked = True
                End If
                eNProcesso = False
                eProcTribunal = False
                eProcNContrato = False
            End If
        End If
    End Sub

    Private Sub chkProcNContrato_CheckedChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkProcNContrato.CheckedChanged
        eProcNContrato = True
        myTAG_PROCNCONTRATO = 0
        If eNProcesso = False Then
            If eProcTribunal = False Then
                If chkProcNContrato.Checked Then
                    myTAG_PROCNCONTRATO = 1
                    chkNProcesso.Checked = False
                    chkProcTribunal.Checked = False
                    chkTagProcesso.Checked = True
                End If
                eNProcesso = False
                eProcTribunal = False
                eProcNContrato = False
            End If
        End If
    End Sub


    ''' <summary>
    ''' Full-address mode: enables only txtEnderecoRule and clears the domain and user boxes. The
    ''' address box itself is cleared on both check and uncheck.
    ''' </summary>
    Private Sub chkEmail1_CheckedChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEmail1.CheckedChanged
        If chkEmail1.Checked Then
            txtEnderecoRule.Enabled = True
            txtEnderecoDomain.Enabled = False
            txtEnderecoDomain.Text = ""
            txtEnderecoUser.Text = ""
            txtEnderecoUser.Enabled = False
        Else
            txtEnderecoRule.Enabled = False
        End If
        txtEnderecoRule.Text = ""
    End Sub

    ''' <summary>
    ''' Domain mode: enables only txtEnderecoDomain and clears the other two boxes. The domain text
    ''' is cleared on both check and uncheck.
    ''' </summary>
    Private Sub chkEmail2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEmail2.CheckedChanged
        If chkEmail2.Checked Then
            txtEnderecoDomain.Enabled = True
            txtEnderecoRule.Enabled = False
            txtEnderecoRule.Text = ""
            txtEnderecoUser.Text = ""
            txtEnderecoUser.Enabled = False
        Else
            txtEnderecoDomain.Enabled = False
        End If
        txtEnderecoDomain.Text = ""
    End Sub

    ''' <summary>
    ''' User mode: enables only txtEnderecoUser and clears the address and domain boxes. The user
    ''' text is cleared on both check and uncheck.
    ''' </summary>
    Private Sub chkEmail3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEmail3.CheckedChanged
        If chkEmail3.Checked Then
            txtEnderecoUser.Enabled = True
            txtEnderecoRule.Enabled = False
            txtEnderecoRule.Text = ""
            txtEnderecoDomain.Enabled = False
            txtEnderecoDomain.Text = ""
        Else
            txtEnderecoUser.Enabled = False
        End If
        txtEnderecoUser.Text = ""
    End Sub


    ''' <summary>
    ''' Skipped while the form loads. Otherwise it stores the chosen sort value in
    ''' Principal.OrdenaItem, refills the client list and selects its first entry. An empty list
    ''' makes that selection throw, which is logged. The cursor is restored after the Try on every
    ''' path.
    ''' </summary>
    Private Sub cmbOrderCliRule_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbOrderCliRule.SelectedIndexChanged
        If isFormLoading Then Exit Sub
        Try
            Principal.OrdenaItem = 0
            Principal.OrdenaItem = CType(cmbOrderCliRule.SelectedItem, ValueDescriptionPair).Value
            Cursor.Current = Cursors.WaitCursor
            Principal.Fill_cmbClientes(cmbClientesRule, 0, 0, cmbOrderCliRule.SelectedIndex, False, 0, 0)
            cmbClientesRule.SelectedIndex = 0
        Catch ex As Exception
            M_Log.ProcessError("cmbOrderCliRule_SelectedIndexChanged WinForm_CriaRules", 0, ex.Message, ex.ToString, True, Trim(Principal.GetLoginUtilizador))
        End Try
        Cursor.Current = Cursors.Default
    End Sub

End Class
