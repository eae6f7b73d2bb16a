' Lets the user classify the selected workflow activity by choosing a client, opposing party,
' folder, process, task or act; the user can also rename its document or send it back to the
' pending area. The pickers cascade: each SelectedIndexChanged handler refills the lists below it
' from the current choice, and isFormLoading and the isLoading flags keep these refills from
' firing while lists are being set up. OK checks the choice, calls Classificar with the combo
' values, sends the e-mail notices enabled in the general settings, then closes. Edit, save and
' cancel switch a small edit mode through Go_EnablesButActividades, and
' lstWF_Activities(selectedActivity) is the record read throughout.
Imports MileVex.JGWFLib

Public Class Form_Classificar

    ''' <summary>
    ''' True only while Form_Classificar_Load runs, so the handlers ignore the SelectedIndexChanged
    ''' events raised when the sort combos are set to index 0 and the first lists are filled.
    ''' </summary>
    Private isFormLoading As Boolean

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' CancelClass ends True only when the user answers Yes and the required picks are present.
        ' A No answer leaves it False, so nothing is classified and the form stays open.
        Dim CancelClass As Boolean

        If MsgBox("Confirma a classificação da(s) actividade(s) para os dados de Cliente seleccionados ?", vbYesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then
            CancelClass = True
            ' Without the create option, an existing task or act must be picked, and a value of 0
            ' counts as none. With the option on, a folder or process must be picked instead to
            ' hold the new task or act.
            If chkCriarTarefaActo.Checked = False And (GetComboArrayValue(cmbTarefas) = 0 And GetComboArrayValue(cmbActos) = 0) Then
                MsgBox("Tarefa ou acto Processual não definido!", vbExclamation)
                CancelClass = False
            Else
                If chkCriarTarefaActo.Checked = True And (GetComboArrayValue(cmbPastas) = 0 And GetComboArrayValue(cmbProcessos) = 0) Then
                    MsgBox("Pasta ou Processo não definido!", vbExclamation)
                    CancelClass = False
                End If
            End If
        End If
        If CancelClass = True Then
            ' Classificar gets every picker's value at once, including 0 for levels left empty,
            ' plus the create and execute flags from the two check boxes and the trimmed activity
            ' text.
            Classificar(selectedActivitiesList, GetComboArrayValue(cmbClientes), GetComboArrayDescription(cmbClientes), GetComboArrayValue(cmbPCs), GetComboArrayValue(cmbPastas), GetComboArrayValue(cmbTarefas), GetComboArrayValue(cmbProcessos), GetComboArrayValue(cmbActos), chkCriarTarefaActo.Checked, 0, False, chkExecutarDiligencia.Checked, Trim(txtActividade.Text), 0, Trim(txtActividade.Text))
            ' Notices run after classification but before Close, because they read this form's
            ' combo selections.
            OpcoesGeraisActivas()
            Call Close()
        End If
    End Sub

    ''' <summary>
    ''' Reads the general settings string and sends one notice for each of characters 50 to 57 that
    ''' is 1, and each call sets exactly one flag. If the string is shorter than the position, Mid
    ''' returns an empty string and Val gives 0, so a missing position means off. For example, if
    ''' only character 53 is 1, one call runs with OpcaoAdvProc True and notifies about the selected
    ''' process.
    ''' </summary>
    Private Sub OpcoesGeraisActivas()
        Dim settings As String

        settings = myJGSERVER_DefGerais()
        If IIf(Val(Mid(settings, 50, 1)) = 1, True, False) Then
            Trata_EmailNotificacao(True, False, False, False, False, False, False, False)
        End If
        If IIf(Val(Mid(settings, 51, 1)) = 1, True, False) Then
            Trata_EmailNotificacao(False, True, False, False, False, False, False, False)
        End If
        If IIf(Val(Mid(settings, 52, 1)) = 1, True, False) Then
            Trata_EmailNotificacao(False, False, True, False, False, False, False, False)
        End If
        If IIf(Val(Mid(settings, 53, 1)) = 1, True, False) Then
            Trata_EmailNotificacao(False, False, False, True, False, False, False, False)
        End If
        If IIf(Val(Mid(settings, 54, 1)) = 1, True, False) Then
            Trata_EmailNotificacao(False, False, False, False, True, False, False, False)
        End If
        If IIf(Val(Mid(settings, 55, 1)) = 1, True, False) Then
            Trata_EmailNotificacao(False, False, False, False, False, True, False, False)
        End If
        If IIf(Val(Mid(settings, 56, 1)) = 1, True, False) Then
            Trata_EmailNotificacao(False, False, False, False, False, False, True, False)
        End If
        If IIf(Val(Mid(settings, 57, 1)) = 1, True, False) Then
            Trata_EmailNotificacao(False, False, False, False, False, False, False, True)
        End If
    End Sub

    ''' <summary>
    ''' Sends at most one e-mail. The current user's address is the sender, and the recipient is
    ''' looked up from the ID of the selected item in the combo for the level whose flag is set. No
    ''' mail is sent when there is no sender address, no selection, an ID of 0 or an empty
    ''' recipient.
    ''' </summary>
    Private Sub Trata_EmailNotificacao(OpcaoAdvCliente As Boolean, OpcaoAdvPC As Boolean, OpcaoAdvPasta As Boolean, OpcaoAdvProc As Boolean, OpcaoAdvSubCliente As Boolean, OpcaoAdvSubPC As Boolean, OpcaoAdvSubPasta As Boolean, OpcaoAdvSubProc As Boolean)
        Dim FromEmail As String = ""
        Dim ToEmail As String = ""
        Dim EmailBody As String = ""
        Dim ID_Instance As Long = 0

        FromEmail = M_Email.GetEmail_IDUtilizadorCorrente()
        If FromEmail <> "" Then
            If (OpcaoAdvCliente = True Or OpcaoAdvSubCliente = True) AndAlso cmbClientes.SelectedItem IsNot Nothing Then
                ' Combo items are ValueDescriptionPair objects whose Value is taken as the record
                ' ID.
                ID_Instance = CLng(CType(cmbClientes.SelectedItem, ValueDescriptionPair).Value)
                If ID_Instance > 0 Then
                    If OpcaoAdvCliente = True Then
                        ToEmail = M_Email.GetAdvEmail_Cliente(ID_Instance, False, False)
                    End If
                    If OpcaoAdvSubCliente = True Then
                        ToEmail = M_Email.GetAdvEmail_Cliente(ID_Instance, False, True)
                    End If
                End If
            End If
            If (OpcaoAdvPC = True Or OpcaoAdvSubPC = True) AndAlso cmbPCs.SelectedItem IsNot Nothing Then
                ID_Instance = CLng(CType(cmbPCs.SelectedItem, ValueDescriptionPair).Value)
                If ID_Instance > 0 Then
                    If OpcaoAdvPC = True Then
                        ' For opposing parties the same client lookup is used with its second
                        ' argument True; the third argument tells the plain and Sub variants
                        ' apart.
                        ToEmail = M_Email.GetAdvEmail_Cliente(ID_Instance, True, False)
                    End If
                    If OpcaoAdvSubPC = True Then
                        ToEmail = M_Email.GetAdvEmail_Cliente(ID_Instance, True, True)
                    End If
                End If
            End If

            If (OpcaoAdvPasta = True Or OpcaoAdvSubPasta = True) AndAlso cmbPastas.SelectedItem IsNot Nothing Then
                ID_Instance = CLng(CType(cmbPastas.SelectedItem, ValueDescriptionPair).Value)
                If ID_Instance > 0 Then
                    If OpcaoAdvPasta = True Then
                        ToEmail = M_Email.GetAdvEmail_Pasta(ID_Instance, False)
                    End If
                    If OpcaoAdvSubPasta = True Then
                        ToEmail = M_Email.GetAdvEmail_Pasta(ID_Instance, True)
                    End If
                End If
            End If

            If (OpcaoAdvProc = True Or OpcaoAdvSubProc = True) AndAlso cmbProcessos.SelectedItem IsNot Nothing Then
                ID_Instance = CLng(CType(cmbProcessos.SelectedItem, ValueDescriptionPair).Value)
                If ID_Instance > 0 Then
                    If OpcaoAdvProc = True Then
                        ToEmail = M_Email.GetAdvEmail_Proc(ID_Instance, False)
                    End If
                    If OpcaoAdvSubProc = True Then
                        ToEmail = M_Email.GetAdvEmail_Proc(ID_Instance, True)
                    End If
                End If
            End If
            ' The body lists the activity's description, date/time and executor, then adds one
            ' line for each combo that has a selection, using the item's ToString.
            If ToEmail <> "" Then
                EmailBody = " Actividade: " & lstWF_Activities(selectedActivity).theDES & vbCrLf & _
                " Data/Hora: " & lstWF_Activities(selectedActivity).theDATAHORA & vbCrLf & _
                " Executante: " & lstWF_Activities(selectedActivity).theNOME
                If cmbClientes.SelectedItem IsNot Nothing Then
                    EmailBody = EmailBody & vbCrLf & " Cliente: " & cmbClientes.SelectedItem.ToString
                End If
                If cmbPCs.SelectedItem IsNot Nothing Then
                    EmailBody = EmailBody & vbCrLf & " Parte Contrária: " & cmbPCs.SelectedItem.ToString
                End If
                If cmbPastas.SelectedItem IsNot Nothing Then
                    EmailBody = EmailBody & vbCrLf & " Pasta: " & cmbPastas.SelectedItem.ToString
                End If
                If cmbProcessos.SelectedItem IsNot Nothing Then
                    EmailBody = EmailBody & vbCrLf & " Processo: " & cmbProcessos.SelectedItem.ToString
                End If
                ' A sending failure is passed to ProcessError and not rethrown, so the caller
                ' still goes on to close the form.
                Try
                    M_Email.SendEmail(FromEmail, ToEmail, "MileVex - Notificação de classificação de documento", EmailBody)
                Catch ex As System.Exception
                    ProcessError("btnOK_Click", 0, ex.Message, ex.ToString, "Selnefen.MileVexJGActivitiesManager.Form_Classificar")
                End Try
            End If

        End If

    End Sub

    Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click
        Call Close()
    End Sub

    ''' <summary>
    ''' Shows the selected activity's date, executor and description, empties all six pickers and
    ''' resets the sort choices. Only clients and opposing parties are filled here; folders,
    ''' processes, tasks and acts are filled later by the cascade handlers.
    ''' </summary>
    Private Sub Form_Classificar_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        isFormLoading = True
        labelDatahora.Text = lstWF_Activities(selectedActivity).theDATAHORA
        labelExecutante.Text = lstWF_Activities(selectedActivity).theNOME
        txtActividade.Text = lstWF_Activities(selectedActivity).theDES
        cmbClientes.Items.Clear()
        cmbPCs.Items.Clear()
        cmbPastas.Items.Clear()
        cmbTarefas.Items.Clear()
        cmbProcessos.Items.Clear()
        cmbActos.Items.Clear()
        cmbSortClientes.SelectedIndex = 0
        cmbSortPCs.SelectedIndex = 0
        cmbSortPastas.SelectedIndex = 0
        cmbSortProcessos.SelectedIndex = 0

        ' The third argument is True when the first sort option is selected.
        LoadClientes(cmbClientes, 0, (cmbSortClientes.SelectedIndex = 0))
        LoadPCs(cmbPCs, 0, (cmbSortClientes.SelectedIndex = 0), 0, 0)

        isFormLoading = False
    End Sub

    Private Sub cmbSortClientes_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbSortClientes.SelectedIndexChanged
        If isFormLoading = False Then
            LoadClientes(cmbClientes, 0, (cmbSortClientes.SelectedIndex = 0))
        End If
    End Sub

    Private Sub cmbSortPCs_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbSortPCs.SelectedIndexChanged
        If isFormLoading = False Then
            ' Reloads the opposing parties in the new order, still filtered by the current
            ' client's value.
            LoadPCs(cmbPCs, 0, (cmbSortPCs.SelectedIndex = 0), GetComboArrayValue(cmbClientes), 0)
        End If
    End Sub

    Private Sub cmbClientes_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbClientes.SelectedIndexChanged
        ' Picking a client refills both the opposing parties and the folders for that client. The
        ' isLoadingClientes check stops this from running while isLoadingClientes is True.
        If isFormLoading = False And isLoadingClientes = False Then
            LoadPCs(cmbPCs, 0, (cmbSortPCs.SelectedIndex = 0), GetComboArrayValue(cmbClientes), 0)
            LoadPastas(cmbPastas, 0, (cmbSortPastas.SelectedIndex = 0), GetComboArrayValue(cmbClientes), False, 0)
        End If
    End Sub

    Private Sub cmbPCs_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbPCs.SelectedIndexChanged
        If isFormLoading = False And isLoadingPCs = False Then
            ' Folders are filtered by opposing party here: the True argument selects that filter,
            ' where the client handler passes False.
            LoadPastas(cmbPastas, 0, (cmbSortPastas.SelectedIndex = 0), GetComboArrayValue(cmbPCs), True, 0)
        End If
    End Sub

    Private Sub cmbPastas_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbPastas.SelectedIndexChanged
        If isFormLoading = False And isLoadingPastas = False Then
            ' A folder choice feeds both processes and tasks, and LoadTarefas also receives the
            ' folder combo's SelectedIndex.
            LoadProcessos(cmbProcessos, 0, (cmbSortProcessos.SelectedIndex = 0), GetComboArrayValue(cmbPastas), 0)
            LoadTarefas(cmbTarefas, 0, cmbPastas.SelectedIndex, GetComboArrayValue(cmbPastas))
        End If
    End Sub

    Private Sub cmbProcessos_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbProcessos.SelectedIndexChanged
        If isFormLoading = False And isLoadingProcessos = False Then
            LoadActos(cmbActos, 0, cmbProcessos.SelectedIndex, GetComboArrayValue(cmbProcessos))
            ' Index 0 counts as no process here. Choosing a real process clears and locks the task
            ' picker, so a task and a process cannot both be picked, and going back to index 0
            ' unlocks it.
            If cmbProcessos.SelectedIndex > 0 Then
                cmbTarefas.SelectedIndex = -1
                cmbTarefas.Enabled = False
            Else
                cmbTarefas.Enabled = True
            End If
        End If
    End Sub

    Private Sub chkCriarTarefaActo_CheckedChanged(sender As Object, e As EventArgs) Handles chkCriarTarefaActo.CheckedChanged
        ' With the create option on, no existing task or act can be chosen, and only then can the
        ' execute option be ticked. Turning create off also unticks execute, so Classificar never
        ' receives execute without create.
        If chkCriarTarefaActo.Checked = True Then
            cmbTarefas.SelectedIndex = -1
            cmbTarefas.Enabled = False
            cmbActos.SelectedIndex = -1
            cmbActos.Enabled = False
            chkExecutarDiligencia.Enabled = True
        Else
            cmbTarefas.Enabled = True
            cmbActos.Enabled = True
            chkExecutarDiligencia.Checked = False
            chkExecutarDiligencia.Enabled = False
        End If
    End Sub

    Private Sub cmbTarefas_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbTarefas.SelectedIndexChanged
        If isFormLoading = False And isLoadingTarefas = False Then
            ' Mirrors the process handler: a real task, at index above 0, clears and locks the
            ' process and act pickers, and index 0 unlocks them.
            If cmbTarefas.SelectedIndex > 0 Then
                cmbProcessos.SelectedIndex = -1
                cmbProcessos.Enabled = False
                cmbActos.SelectedIndex = -1
                cmbActos.Enabled = False
            Else
                cmbProcessos.Enabled = True
                cmbActos.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Renames the document in DocPreClassificados to the edited text plus the original extension,
    ''' then stores the new description and file name on the unclassified database row.
    ''' </summary>
    Private Sub butSaveActividade_Click(sender As Object, e As EventArgs) Handles butSaveActividade.Click
        Dim File2Save As String
        Dim NewName As String
        Dim sql As cSQL

        Try
            If MsgBox("Foi selecionada a opção para alterar o documento/actividade!" & vbCrLf & _
                      "Deseja continuar?", _
                      vbQuestion + vbYesNo, _
                      "Atenção") = vbYes Then
                File2Save = PP.Paths.DocPreClassificados & lstWF_Activities(selectedActivity).theFULLPATH
                NewName = Trim(txtActividade.Text) & "." & GetExtensionFromFilename(lstWF_Activities(selectedActivity).theFULLPATH)
                ' Existence is checked for the new name in the same folder. RenameFile takes the
                ' full old path but only a bare new name, so the file stays in that folder.
                If IO.File.Exists(PP.Paths.DocPreClassificados & NewName) = False Then
                    My.Computer.FileSystem.RenameFile(File2Save, NewName)

                    ' FULLPATH in the list is updated right after the rename and before the
                    ' database write, so the list follows the file on disk even if the UPDATE
                    ' matches no row.
                    lstWF_Activities(selectedActivity).theFULLPATH = NewName
                    sql = New cSQL
                    sql.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)
                    ' Only a row that is still unclassified is changed, and single quotes are
                    ' doubled in both text values.
                    sSQL = "UPDATE WF_ACTIVITIES set DES='" & Replace(Trim(txtActividade.Text), "'", "''") & "', FULLPATH='" & Replace(NewName, "'", "''") & "' WHERE ID_GLOBAL_ACTIVITY=" & lstWF_Activities(selectedActivity).theID_GLOBAL_ACTIVITY & " AND classificado = 0"
                    ' The in-memory description changes only when exactly one row was updated, so
                    ' cancelling a later edit restores the last saved text.
                    If (sql.JExecuteSQL(sSQL, True)) = 1 Then
                        lstWF_Activities(selectedActivity).theDES = Trim(txtActividade.Text)
                        btnOK.Enabled = True
                    End If
                    sql.SqlCloseConnection()

                    ' Leaving edit mode re-enables OK, send and edit, and locks the text box
                    ' again.
                    Go_EnablesButActividades(False)

                Else
                    MsgBox("Já existe um ficheiro com o mesmo nome!", vbExclamation, "Atenção")
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.ToString(), MsgBoxStyle.Critical, "Atenção")
        Finally
            sql = Nothing
        End Try

    End Sub

    Private Sub butSend2Pend_Click(sender As Object, e As EventArgs) Handles butSend2Pend.Click
        Dim File2Save As String
        Dim FilePend2Save As String
        Dim sql As cSQL

        Try

            If MsgBox("Foi selecionada a opção para reenviar o documento para a área de pendentes para ser reprocessado!" & vbCrLf & _
                      "Deseja continuar?", _
                      vbQuestion + vbYesNo, _
                      "Atenção") = vbYes Then
                ' Both paths are rebuilt from the text box; the file keeps its extension as it is
                ' stored (file names are case-sensitive here) and lands with it upper-cased, so
                ' with "Contrato" in the box, "Contrato.pdf" lands in DocPendentes as "Contrato.PDF".
                ' Send is disabled while editing, so the box is not mid-edit here.
                File2Save = PP.Paths.DocPreClassificados & Trim(txtActividade.Text) & "." & GetExtensionFromFilename(lstWF_Activities(selectedActivity).theFULLPATH)
                FilePend2Save = PP.Paths.DocPendentes & Trim(txtActividade.Text) & "." & UCase(GetExtensionFromFilename(lstWF_Activities(selectedActivity).theFULLPATH))
                ' An existing file of the same name in the pending folder blocks the move, so
                ' nothing is overwritten.
                If IO.File.Exists(FilePend2Save) = False Then
                    My.Computer.FileSystem.MoveFile(File2Save, FilePend2Save)

                    sql = New cSQL
                    sql.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)
                    ' The record is removed only while it is unclassified, and the result is not
                    ' checked; the form closes after the move either way.
                    sSQL = "DELETE FROM WF_ACTIVITIES WHERE ID_GLOBAL_ACTIVITY=" & lstWF_Activities(selectedActivity).theID_GLOBAL_ACTIVITY & " and classificado =0"
                    sql.JExecuteSQL(sSQL, True)
                    sql.SqlCloseConnection()

                    Call Close()

                Else
                    MsgBox("Já existe um ficheiro com o mesmo nome!", vbExclamation, "Atenção")
                End If

            End If

        Catch ex As Exception
            MsgBox(ex.ToString(), MsgBoxStyle.Critical, "Atenção")
        Finally
        End Try

    End Sub

    Private Sub ButEditActividade_Click(sender As Object, e As EventArgs) Handles ButEditActividade.Click
        Try
            Go_EnablesButActividades(True)

        Catch ex As Exception
            MsgBox(ex.ToString(), MsgBoxStyle.Critical, "Atenção")
        End Try
    End Sub

    ''' <summary>
    ''' Switches the edit controls on and the action buttons off, or the reverse. It returns True
    ''' once every control is set and False if setting one throws.
    ''' </summary>
    Private Function Go_EnablesButActividades(EditMode As Boolean) As Boolean
        Try
            Go_EnablesButActividades = False

            txtActividade.Enabled = EditMode
            butSaveActividade.Enabled = EditMode
            ButCancelEditActividade.Enabled = EditMode
            butSend2Pend.Enabled = Not EditMode
            ButEditActividade.Enabled = Not EditMode
            ' OK is off while editing, so classification cannot run with a name that has not been
            ' saved.
            btnOK.Enabled = Not EditMode

            Go_EnablesButActividades = True

        Catch ex As Exception
            MsgBox(ex.ToString(), MsgBoxStyle.Critical, "Atenção")
        End Try
    End Function

    Private Sub ButCancelEditActividade_Click(sender As Object, e As EventArgs) Handles ButCancelEditActividade.Click
        Try
            ' Restores the text from the list's DES, which only a successful save changes, then
            ' leaves edit mode.
            txtActividade.Text = lstWF_Activities(selectedActivity).theDES

            Go_EnablesButActividades(False)

        Catch ex As Exception
            MsgBox(ex.ToString(), MsgBoxStyle.Critical, "Atenção")
        End Try
    End Sub

End Class
