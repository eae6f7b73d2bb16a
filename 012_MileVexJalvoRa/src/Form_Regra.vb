' Edits one rule record in WF_REGRAS: on load it reads an existing rule into the controls, fills
' cascading combos (clients, PCs, folders, processes, tasks, acts, plus a separate client/PCT pair
' used for searching), and on OK checks the required fields and saves through GravarRegra. The
' public selectedID_* fields carry ids between the caller, LoadRegra and the combo loaders;
' LoadRegra must run before the loaders so they can preselect the stored ids. The isFormLoading
' flag and the shared isLoading* flags stop SelectedIndexChanged handlers from reloading dependent
' combos while combos are being filled. The three Set_*OptionStates functions enable, disable and
' reset controls according to the search field, the rule type and the auto-create checkbox.
Imports MileVex.JGWFLib.M_DatabaseIO
Imports MileVex.JGWFLib.M_Main
Imports MileVex.JGWFLib
Imports MileVex.ZaldaDex
Imports MileVex.JGWFLib.M_GetDBInfo

Public Class Form_Regra

    ''' <summary>
    ''' Zero means a new rule, so Load skips LoadRegra; after OK it holds the id returned by
    ''' GravarRegra.
    ''' </summary>
    Public selectedID_REGRA As Long
    ''' <summary>
    ''' The caller may preset these ids; LoadRegra overwrites any whose column is not NULL, and the
    ''' Load* helpers use them to preselect combo entries.
    ''' </summary>
    Public selectedID_CLIENTE As Long
    Public selectedID_PC As Long
    Public selectedID_PASTA As Long
    Public selectedID_PROC As Long
    Public selectedID_TAREFA As Long
    Public selectedID_ACTO As Long

    Public selectedID_UTILIZA As Long

    ''' <summary>
    ''' Client and PCT ids for the search combos, read from ID_CLIENTE_FIND and ID_PCT_FIND and
    ''' saved from cmbFindClientes and cmbFindPCTs.
    ''' </summary>
    Public selectedID_CLIENTE_FIND As Long
    Public selectedID_PC_FIND As Long


    ''' <summary>
    ''' True only during Form_Regra_Load, so the cascading handlers do not reload child combos and
    ''' drop the preselected ids.
    ''' </summary>
    Dim isFormLoading As Boolean


    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim isOK As Boolean, myValue As Integer

        ' The number before the dash in the search-field item, e.g. "2 - X": InStr gives 3, so Mid
        ' takes 1 character, "2", and Val returns 2. The item must have its dash at position 3 or
        ' later, because a smaller InStr gives Mid a negative length and it throws.
        myValue = Val(Mid(cmbSearchFields.SelectedItem, 1, InStr(cmbSearchFields.SelectedItem, "-", CompareMethod.Text) - 2))

        If MsgBox("Pretende gravar a regra definida ?", vbQuestion + vbYesNo) = vbYes Then

            isOK = True

            'OBRIGATORIEDADES
            'Dão mais trabalho mas registam com maior nitidez...

            If chkActiva.Checked And myValue = 0 And rdBtnClassificar.Checked And chkCriarTarefaActo.Checked = False _
            And GetComboArrayValue(cmbTarefas) = 0 And GetComboArrayValue(cmbActos) = 0 Then

                MsgBox("Tarefa ou acto Processual não definido!", MsgBoxStyle.Exclamation)
                isOK = False

            ElseIf chkActiva.Checked And myValue = 0 And rdBtnClassificar.Checked And chkCriarTarefaActo.Checked = True _
              And GetComboArrayValue(cmbPastas) = 0 And GetComboArrayValue(cmbProcessos) = 0 Then

                MsgBox("Pasta ou Processo não definido!", MsgBoxStyle.Exclamation)
                isOK = False

            End If

            'fim OBRIGATORIEDADES

            If isOK Then ' If we pass obrigatoriedades control we should proceed

                ' GravarRegra inside Gravar reads every control directly, so it must run before
                ' Close.
                Gravar()


                ' Close ends the dialog. selectedID_REGRA still holds the ID set by Gravar.
                Me.Close()
            End If
        End If
    End Sub

    Private Sub btnCancelar_Click(sender As Object, e As System.EventArgs) Handles btnCancelar.Click
        Me.Close()
    End Sub

    Private Sub Form_Regra_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        ' Raised before any combo is touched; the sort SelectedIndex assignments below would
        ' otherwise fire reload handlers.
        isFormLoading = True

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

        LoadFilterEntities(cmbSearchFields, 0, False)
        ' This handler is not guarded by isFormLoading, so Set_SearchFieldsOptionStates runs here
        ' and sets the no-search-field layout for a new rule.
        cmbSearchFields.SelectedIndex = 0

        ' Must come before the loaders below, because it fills the selectedID_* fields they
        ' preselect from.
        If selectedID_REGRA > 0 Then LoadRegra(selectedID_REGRA)

        LoadExecutantes(cmbExecutantes, selectedID_UTILIZA, True, True)
        LoadClientes(cmbClientes, selectedID_CLIENTE, cmbSortClientes.SelectedIndex = 0)
        LoadPCs(cmbPCs, selectedID_PC, cmbSortClientes.SelectedIndex = 0, 0, 0)

        LoadFindClientes(cmbFindClientes, selectedID_CLIENTE_FIND, True)
        ' The find PCT list is filtered by whatever client LoadFindClientes has just selected.
        LoadFindPCs(cmbFindPCTs, selectedID_PC_FIND, True, GetComboArrayValue(cmbFindClientes), 0)

        If selectedID_PASTA > 0 Then

            ' With no PC, folders are loaded by client id with False; otherwise by PC id with
            ' True.
            If selectedID_PC = 0 Then
                LoadPastas(cmbPastas, selectedID_PASTA, cmbSortPastas.SelectedIndex = 0, selectedID_CLIENTE, False, 0)
            Else
                LoadPastas(cmbPastas, selectedID_PASTA, cmbSortPastas.SelectedIndex = 0, selectedID_PC, True, 0)
            End If

        End If

        If selectedID_PROC > 0 Then LoadProcessos(cmbProcessos, selectedID_PROC, cmbSortProcessos.SelectedIndex = 0, selectedID_PASTA, 0)
        ' Tasks get the folder combo's index as well as the folder id; acts get the process
        ' combo's index in the same way.
        If selectedID_TAREFA > 0 Then LoadTarefas(cmbTarefas, selectedID_TAREFA, cmbPastas.SelectedIndex, selectedID_PASTA)
        If selectedID_ACTO > 0 Then LoadActos(cmbActos, selectedID_ACTO, cmbProcessos.SelectedIndex, selectedID_PROC)

        isFormLoading = False

    End Sub


    ''' <summary>
    ''' Reads one rule by id into the controls and the selectedID_* fields. Errors are swallowed by
    ''' the empty Catch, leaving the form as it was, and the connection is closed in Finally either
    ''' way.
    ''' </summary>
    Public Sub LoadRegra(ByVal theID_REGRA As Long)
        Dim tmpSQL As New cSQL

        Try

            tmpSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, _
                                PP.Password, INTEGRATEDSECURITY)

            ' The id is a Long, so only digits go into the concatenated SQL. sSQL and dbDataReader
            ' are not declared here and come from the imported modules.
            sSQL = "SELECT * FROM WF_REGRAS WHERE ID_REGRA=" & theID_REGRA
            dbDataReader = tmpSQL.JExecuteSQL(sSQL, True, False)

            If tmpSQL.ErrorNumber = 0 AndAlso dbDataReader.HasRows Then
                ' Only the first row is read; ID_REGRA is expected to match one rule.
                dbDataReader.Read()

                ' A NULL column leaves its field as the new form has it.
                If Not IsDBNull(dbDataReader("DES")) Then txtDES.Text = dbDataReader("DES")
                If Not IsDBNull(dbDataReader("KEYWORD")) Then txtKEYWORD.Text = dbDataReader("KEYWORD")


                ' TIPO 1 is Delegar and 2 is Classificar, matching the IIf in Gravar. Checking a
                ' radio button fires Set_TipoRegrasOptionStates, which for Delegar clears the
                ' classify checkboxes, so those are read after TIPO.
                If Not IsDBNull(dbDataReader("TIPO")) Then rdBtnDelegar.Checked = dbDataReader("TIPO") = 1
                If Not IsDBNull(dbDataReader("TIPO")) Then rdBtnClassificar.Checked = dbDataReader("TIPO") = 2

                If Not IsDBNull(dbDataReader("ID_UTILIZA")) Then selectedID_UTILIZA = dbDataReader("ID_UTILIZA")
                If Not IsDBNull(dbDataReader("ID_CLIENTE")) Then selectedID_CLIENTE = dbDataReader("ID_CLIENTE")
                If Not IsDBNull(dbDataReader("ID_PC")) Then selectedID_PC = dbDataReader("ID_PC")
                If Not IsDBNull(dbDataReader("ID_PASTA")) Then selectedID_PASTA = dbDataReader("ID_PASTA")
                If Not IsDBNull(dbDataReader("ID_PROC")) Then selectedID_PROC = dbDataReader("ID_PROC")
                If Not IsDBNull(dbDataReader("ID_TAREFA")) Then selectedID_TAREFA = dbDataReader("ID_TAREFA")
                If Not IsDBNull(dbDataReader("ID_ACTO")) Then selectedID_ACTO = dbDataReader("ID_ACTO")

                If Not IsDBNull(dbDataReader("ID_CLIENTE_FIND")) Then selectedID_CLIENTE_FIND = dbDataReader("ID_CLIENTE_FIND")
                If Not IsDBNull(dbDataReader("ID_PCT_FIND")) Then selectedID_PC_FIND = dbDataReader("ID_PCT_FIND")

                ' Checking this fires Set_ClassificarOptionStates, which clears and disables the
                ' task and act combos.
                If Not IsDBNull(dbDataReader("CRIARDET")) Then chkCriarTarefaActo.Checked = dbDataReader("CRIARDET") = 1
                If Not IsDBNull(dbDataReader("ACTIVA")) Then chkActiva.Checked = dbDataReader("ACTIVA") = 1

                cmbSearchFields.SelectedIndex = 0
                ' SEARCHFIELD is stored as the combo index. An index above 0 makes
                ' Set_SearchFieldsOptionStates write default replace/split characters, so this
                ' line must stay before the fields below, which overwrite those defaults.
                If Not IsDBNull(dbDataReader("SEARCHFIELD")) Then cmbSearchFields.SelectedIndex = dbDataReader("SEARCHFIELD")

                If Not IsDBNull(dbDataReader("EXECUTARDILIGENCIA")) Then chkExecutarDiligencia.Checked = dbDataReader("EXECUTARDILIGENCIA") = 1

                If Not IsDBNull(dbDataReader("TRATARNOMEAGRAVAR")) Then chkTrataDescricao.Checked = dbDataReader("TRATARNOMEAGRAVAR") = 1

                ' Cleared first so a NULL column replaces the defaults the search-field change may
                ' have written, instead of keeping them.
                txtReplaceChar.Text = ""
                If Not IsDBNull(dbDataReader("REPLACECHAR")) Then txtReplaceChar.Text = Trim(dbDataReader("REPLACECHAR"))

                txtSpliChar.Text = ""
                If Not IsDBNull(dbDataReader("SPLITCHAR")) Then txtSpliChar.Text = Trim(dbDataReader("SPLITCHAR"))

                txtTaskName.Text = ""
                If Not IsDBNull(dbDataReader("TASKNAME")) Then txtTaskName.Text = Trim(dbDataReader("TASKNAME"))
            End If

        Catch ex As Exception

        Finally
            tmpSQL.SqlCloseConnection()
        End Try

    End Sub


    ''' <summary>
    ''' Sort changes reload with no preselection (id 0); index 0 of a sort combo is passed as True.
    ''' </summary>
    Private Sub cmbSortClientes_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cmbSortClientes.SelectedIndexChanged

        If Not isFormLoading Then LoadClientes(cmbClientes, 0, cmbSortClientes.SelectedIndex = 0)

    End Sub

    Private Sub cmbSortPCs_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cmbSortPCs.SelectedIndexChanged

        If Not isFormLoading Then LoadPCs(cmbPCs, 0, cmbSortPCs.SelectedIndex = 0, GetComboArrayValue(cmbClientes), 0)

    End Sub


    ''' <summary>
    ''' Changing client reloads both PCs and folders by client. The folder list then follows the
    ''' client until a PC is chosen, when cmbPCs_SelectedIndexChanged reloads it by PC.
    ''' </summary>
    Private Sub cmbClientes_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cmbClientes.SelectedIndexChanged

        If Not (isFormLoading Or isLoadingClientes) Then
            LoadPCs(cmbPCs, 0, cmbSortPCs.SelectedIndex = 0, GetComboArrayValue(cmbClientes), 0)
            LoadPastas(cmbPastas, 0, cmbSortPastas.SelectedIndex = 0, GetComboArrayValue(cmbClientes), False, 0)
        End If

    End Sub

    Private Sub cmbPCs_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cmbPCs.SelectedIndexChanged

        If Not (isFormLoading Or isLoadingPCs) Then
            LoadPastas(cmbPastas, 0, cmbSortPastas.SelectedIndex = 0, GetComboArrayValue(cmbPCs), True, 0)
        End If

    End Sub


    ''' <summary>
    ''' A new folder reloads its processes and tasks. Neither has a preselected entry.
    ''' </summary>
    Private Sub cmbPastas_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cmbPastas.SelectedIndexChanged

        If Not (isFormLoading Or isLoadingPastas) Then
            LoadProcessos(cmbProcessos, 0, cmbSortProcessos.SelectedIndex = 0, GetComboArrayValue(cmbPastas), 0)
            LoadTarefas(cmbTarefas, 0, cmbPastas.SelectedIndex, GetComboArrayValue(cmbPastas))
        End If

    End Sub


    ''' <summary>
    ''' A process and a task exclude each other: picking a process (index above 0) clears and
    ''' disables tasks, and index 0 re-enables them. cmbTarefas_SelectedIndexChanged applies the
    ''' mirror rule.
    ''' </summary>
    Private Sub cmbProcessos_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cmbProcessos.SelectedIndexChanged

        If Not (isFormLoading Or isLoadingProcessos) Then

            LoadActos(cmbActos, 0, cmbProcessos.SelectedIndex, GetComboArrayValue(cmbProcessos))

            If cmbProcessos.SelectedIndex > 0 Then
                cmbTarefas.SelectedIndex = -1
                cmbTarefas.Enabled = False
            Else
                cmbTarefas.Enabled = True
            End If
        End If

    End Sub


    ''' <summary>
    ''' Any change to auto-create, by the user, LoadRegra or the other option-state functions,
    ''' updates the task, act and diligence controls.
    ''' </summary>
    Private Sub chkCriarTarefaActo_CheckedChanged(sender As Object, e As System.EventArgs) Handles chkCriarTarefaActo.CheckedChanged
        Set_ClassificarOptionStates()
    End Sub

    Private Sub cmbTarefas_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cmbTarefas.SelectedIndexChanged


        If Not (isFormLoading Or isLoadingTarefas) Then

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
    ''' Stores the id that GravarRegra returns, so the caller reads the saved rule's id after Close.
    ''' The last three checkbox values go as 1/0 integers and the earlier two as Booleans. The
    ''' search field is parsed the same way as in btnOK_Click.
    ''' </summary>
    Private Sub Gravar()
        selectedID_REGRA = GravarRegra(selectedID_REGRA, Trim(txtDES.Text), Trim(txtKEYWORD.Text), _
                                       IIf(rdBtnDelegar.Checked, 1, 2), _
                                       GetComboArrayValue(cmbExecutantes), GetComboArrayValue(cmbClientes), GetComboArrayValue(cmbPCs), _
                                       GetComboArrayValue(cmbPastas), GetComboArrayValue(cmbTarefas), GetComboArrayValue(cmbProcessos), _
                                       GetComboArrayValue(cmbActos), 0, chkCriarTarefaActo.Checked, chkActiva.Checked, _
                                       Val(Mid(cmbSearchFields.SelectedItem, 1, InStr(cmbSearchFields.SelectedItem, "-", CompareMethod.Text) - 2)), _
                                       IIf(chkExecutarDiligencia.Checked, 1, 0), IIf(chkTrataDescricao.Checked, 1, 0), Trim(txtReplaceChar.Text), Trim(txtSpliChar.Text), Trim(txtTaskName.Text), _
                                      GetComboArrayValue(cmbFindClientes), GetComboArrayValue(cmbFindPCTs))
    End Sub

    Private Sub rdBtnDelegar_CheckedChanged(sender As Object, e As System.EventArgs) Handles rdBtnDelegar.CheckedChanged
        Set_TipoRegrasOptionStates()
    End Sub

    Private Sub rdBtnClassificar_CheckedChanged(sender As Object, e As System.EventArgs) Handles rdBtnClassificar.CheckedChanged
        Set_TipoRegrasOptionStates()
    End Sub

    ''' <summary>
    ''' Exceptions from the option-state update are discarded so a bad selection cannot stop the
    ''' form.
    ''' </summary>
    Private Sub cmbSearchFields_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cmbSearchFields.SelectedIndexChanged
        Try
            Set_SearchFieldsOptionStates()
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Returns True once every control update has run, and False if any step threw.
    ''' </summary>
    Private Function Set_SearchFieldsOptionStates() As Boolean
        Try
            'myCmbSearchFieldItems = 0-Indefinido, 1-Numero de Pasta, 2-Numero de Processo

            Set_SearchFieldsOptionStates = False

            ' A search field forces a classify rule with auto-create and fixed detail options.
            ' Setting those values fires the rule-type and auto-create handlers in turn. The
            ' keyword and type buttons are locked, default replace and split characters are
            ' written, and the find combos are enabled.
            If cmbSearchFields.SelectedIndex > 0 Then

                txtKEYWORD.Enabled = False
                rdBtnClassificar.Enabled = False
                rdBtnDelegar.Enabled = False

                rdBtnClassificar.Checked = True
                GroupBoxClassificarDet.Enabled = False
                chkCriarTarefaActo.Checked = True

                txtReplaceChar.Text = "-;/"
                txtSpliChar.Text = "_"

                txtReplaceChar.Enabled = True
                txtSpliChar.Enabled = True

                ' Both branches clear the find selections; LoadRegra does not set them again, but
                ' Load calls the find loaders afterwards with the saved ids.
                cmbFindClientes.SelectedIndex = -1
                cmbFindPCTs.SelectedIndex = -1
                cmbFindClientes.Enabled = True
                cmbFindPCTs.Enabled = True

            Else

                txtKEYWORD.Enabled = True
                rdBtnClassificar.Enabled = True
                rdBtnDelegar.Enabled = True

                GroupBoxClassificarDet.Enabled = True

                txtReplaceChar.Text = ""
                txtReplaceChar.Enabled = False
                txtSpliChar.Text = ""
                txtSpliChar.Enabled = False

                cmbFindClientes.SelectedIndex = -1
                cmbFindPCTs.SelectedIndex = -1
                cmbFindClientes.Enabled = False
                cmbFindPCTs.Enabled = False
            End If

            ' Repeats the group caption from Set_TipoRegrasOptionStates, because the radio button
            ' may already be checked, and then no CheckedChanged event runs to update it.
            If rdBtnDelegar.Checked Then
                GroupBoxDelegar.Text = "Delegar"
                GroupBoxDelegar.Enabled = True
            End If

            If rdBtnClassificar.Checked Then
                GroupBoxDelegar.Text = "Classificar"
                GroupBoxDelegar.Enabled = True
            End If

            Set_SearchFieldsOptionStates = True

        Catch ex As Exception

        End Try
    End Function

    Private Function Set_TipoRegrasOptionStates() As Boolean
        Try

            Set_TipoRegrasOptionStates = False

            ' A delegate rule has no classify details, so all three classify checkboxes are
            ' cleared. Unchecking auto-create re-enables the task and act combos through
            ' Set_ClassificarOptionStates.
            If rdBtnDelegar.Checked Then
                GroupBoxDelegar.Text = "Delegar"
                GroupBoxDelegar.Enabled = True
                GroupBoxClassificar.Enabled = False

                chkCriarTarefaActo.Checked = False
                chkExecutarDiligencia.Checked = False
                chkTrataDescricao.Checked = False
            End If

            If rdBtnClassificar.Checked Then
                GroupBoxDelegar.Text = "Classificar"
                GroupBoxDelegar.Enabled = True
                GroupBoxClassificar.Enabled = True
            End If

            Set_TipoRegrasOptionStates = True
        Catch ex As Exception

        End Try

    End Function

    Private Function Set_ClassificarOptionStates() As Boolean
        Try

            ' Auto-create replaces picking an existing task or act, so those combos are cleared
            ' and locked; the diligence and description options only apply in that mode, so they
            ' are cleared and disabled otherwise.
            If chkCriarTarefaActo.Checked Then
                cmbTarefas.SelectedIndex = -1
                cmbTarefas.Enabled = False
                cmbActos.SelectedIndex = -1
                cmbActos.Enabled = False
                chkExecutarDiligencia.Enabled = True
                chkTrataDescricao.Enabled = True
            Else
                cmbTarefas.Enabled = True
                cmbActos.Enabled = True
                chkExecutarDiligencia.Checked = False
                chkTrataDescricao.Checked = False
                chkExecutarDiligencia.Enabled = False
                chkTrataDescricao.Enabled = False
            End If

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' frmFind returns a string whose text before the first dash is matched against the combo text.
    ''' For "123 - Name", InStr gives 5, Mid takes 4 characters, and Trim leaves "123". A result
    ''' with no dash makes Mid throw, and the empty Catch swallows it.
    ''' </summary>
    Private Sub butFindClientes_Click(sender As System.Object, e As System.EventArgs) Handles butFindClientes.Click

        Dim myString As String
        Dim frm_Find As New frmFind

        Try

            'Pesquisa do cliente: "Clientes" é o nome da TABELA ONDE efectua a pesquisa, cmbFindClientes é o nome da COMBO quye indica o CAMPO  DISPLAY a pesquisar, 0 = NÂO limita  a lista
            myString = frm_Find.Go_frmFind("Clientes", cmbFindClientes, 0)

            'verifica o se o retorno foi válido
            If Trim(myString) <> "" Then

                'actualiza o cliente, com o valor obtido
                cmbFindClientes.SelectedIndex = get_IdxFromCmbtxt(cmbFindClientes, Trim(Mid(myString, 1, (InStr(myString, "-", CompareMethod.Text) - 1))))

            End If

        Catch ex As Exception

        Finally

            frm_Find = Nothing

        End Try

    End Sub

    ''' <summary>
    ''' Same lookup as butFindClientes_Click, against the "Partes Contrárias" table and the find PCT
    ''' combo.
    ''' </summary>
    Private Sub butFindPCTs_Click(sender As System.Object, e As System.EventArgs) Handles butFindPCTs.Click

        Dim myString As String
        Dim frm_Find As New frmFind
        Try


            'Pesquisa a pct: "Partes Contrárias" é o nome da TABELA ONDE efectua a pesquisa, cmbFindPCTs é o nome da COMBO quye indica o CAMPO  DISPLAY a pesquisar, 0 = NÂO limita  a lista
            myString = frm_Find.Go_frmFind("Partes Contrárias", cmbFindPCTs, 0)

            'verifica o se o retorno foi válido
            If Trim(myString) <> "" Then

                'actualiza a parte contrária, com o valor obtido
                cmbFindPCTs.SelectedIndex = get_IdxFromCmbtxt(cmbFindPCTs, Trim(Mid(myString, 1, (InStr(myString, "-", CompareMethod.Text) - 1))))

            End If


        Catch ex As Exception
        Finally

            frm_Find = Nothing

        End Try


    End Sub

    ''' <summary>
    ''' Reloads the find PCTs for the chosen find client with nothing preselected, skipped during
    ''' Load and while clients are being loaded.
    ''' </summary>
    Private Sub cmbFindClientes_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cmbFindClientes.SelectedIndexChanged
        If Not (isFormLoading Or isLoadingClientes) Then
            LoadFindPCs(cmbFindPCTs, 0, True, GetComboArrayValue(cmbFindClientes), 0)
        End If
    End Sub

    Private Sub cmbFindPCTs_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cmbFindPCTs.SelectedIndexChanged

    End Sub
End Class
