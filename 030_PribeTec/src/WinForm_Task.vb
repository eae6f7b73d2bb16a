' A form where a logged-in user records a task against a selection in cmbClientes,
' cmbPartesContrarias, cmbPastas and cmbProcessos, with optional participants, attachments and a
' calendar appointment. Loading fills the advisor, executor and order combos, and BTNAtualizar
' fills the two top lists. After that, each selection loads the combo below it and stores its id
' in the shared values Cli_ItemSelected, Pas_ItemSelected and Proc_ItemSelected, which
' Trata_Gravacao_Task reads when saving. Other forms receive this form and push data back through
' the public ResultadoPesquisaTask and Add_ContactoEmail.
Imports MileVex.ValdeRia
Imports MileVex.ValdeRiaLog
Imports System.Reflection


Public Class WinForm_Task

    ''' <summary>
    ''' Highest used index in myTmpAttachments. Index 0 is never filled, so entries live at 1 to
    ''' myAttachCounter, and list position p in chklstAttachs maps to array index p + 1.
    ''' </summary>
    Dim myAttachCounter As Long
    Dim EClientes As Boolean
    Dim EPContraria As Boolean

    Dim isFormLoading As Boolean 'this is used to check the form is loading hence not do callbacks etc
    ''' <summary>
    ''' Per-user flag from IncluiHistoric, passed to both Fill_cmbClientes calls in
    ''' BTNAtualizar_Click.
    ''' </summary>
    Private eIncluiHistoric As Boolean

    'Create a tooltip
    Dim toolTip1 As New System.Windows.Forms.ToolTip()

    ''' <summary>
    ''' Runs nothing when no user is logged in (ID_UTILIZADOR_CORRENTE is 0). The combos then stay
    ''' empty and myTmpAttachments is not redimensioned.
    ''' </summary>
    Private Sub WinForm_Task_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            If ID_UTILIZADOR_CORRENTE = 0 Then
                MsgBox("Por favor, efectue o Login ", MsgBoxStyle.Information)
                Exit Sub
            End If
            Principal.myVersion = " v" & System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.Major & "." & System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.Minor & "." & System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.Build
            lblWho.Text = "MileVex Emails" & myVersion & "- Login [" & Trim(Principal.GetLoginUtilizador) & "]"
            lblWho.Refresh()

            eIncluiHistoric = False
            eIncluiHistoric = IncluiHistoric(ID_UTILIZADOR_CORRENTE)

            Fill_CmbADV(CMBADV)

            Dim adv As Long = 0

            ' A result above 0 is looked up among the CMBADV item values and selected when found.
            ' CMBQuem gets index 1 in both branches. If no item matches, CMBADV keeps whatever
            ' index Fill_CmbADV left.
            adv = CheckUserIsAdv(ID_UTILIZADOR_CORRENTE)
            If adv > 0 Then
                CMBQuem.SelectedIndex = 1

                For i As Integer = 0 To CMBADV.Items.Count - 1
                    ' Items(i).value is resolved late-bound, so any item type exposing a value
                    ' member can match.
                    If CMBADV.Items(i).value = adv Then
                        CMBADV.SelectedIndex = i
                        Exit For
                    End If
                Next

            Else
                CMBQuem.SelectedIndex = 1
                CMBADV.SelectedIndex = 0
            End If

            ' Defaults the executor to the entry whose value equals ID_PESSOA_IDUSERCORRENTE. With
            ' no match nothing is selected, and Trata_Gravacao_Task then sends executor 0 and
            ' omits the "Executante:" line.
            Dim i2 As Boolean = Fill_cmbExecutante(cmbExecutante)
            If i2 = True Then
                For i As Integer = 0 To cmbExecutante.Items.Count - 1
                    If cmbExecutante.Items(i).value = ID_PESSOA_IDUSERCORRENTE Then
                        cmbExecutante.SelectedIndex = i
                        Exit For
                    End If

                Next
            End If

            ' Raised while CarregaCmbOrder sets each order combo to index 1. Those assignments
            ' fire the order handlers, which skip their reload while this flag is True, so no list
            ' is reloaded during load.
            isFormLoading = True 'los form is Loading
            txtDescricao.Text = ""
            txtObservacoes.Text = ""
            cmbClientes.Items.Clear()
            cmbPartesContrarias.Items.Clear()
            cmbPastas.Items.Clear()
            cmbProcessos.Items.Clear()

            myAttachCounter = 0
            ' Discards attachments picked earlier and leaves only the unused slot 0, so the next
            ' pick lands at index 1.
            ReDim myTmpAttachments(myAttachCounter)
            CarregaCmbOrder()
            isFormLoading = False

        Catch ex As Exception
            Call M_Log.ProcessError("WinForm_Task_Load", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
            Cursor.Current = Cursors.Default
        End Try


    End Sub

    ''' <summary>
    ''' Each order combo gets value 0 at index 0 and value 1 at index 1, with index 1 as the
    ''' default. The order handlers rely on index equalling value when they write the value back
    ''' into SelectedIndex.
    ''' </summary>
    Private Sub CarregaCmbOrder()

        cmbOrderClientes.Items.Clear()
        cmbOrderPContrarias.Items.Clear()
        cmbOrderPastas.Items.Clear()
        cmbOrderProcessos.Items.Clear()

        cmbOrderClientes.Items.Add(New ValueDescriptionPair(0, "Nome"))
        cmbOrderClientes.Items.Add(New ValueDescriptionPair(1, "Número"))
        cmbOrderClientes.SelectedIndex = 1

        cmbOrderPContrarias.Items.Add(New ValueDescriptionPair(0, "Nome"))
        cmbOrderPContrarias.Items.Add(New ValueDescriptionPair(1, "Número"))
        cmbOrderPContrarias.SelectedIndex = 1

        cmbOrderPastas.Items.Add(New ValueDescriptionPair(0, "Nome"))
        cmbOrderPastas.Items.Add(New ValueDescriptionPair(1, "Número"))
        cmbOrderPastas.SelectedIndex = 1


        cmbOrderProcessos.Items.Add(New ValueDescriptionPair(0, "Nome"))
        cmbOrderProcessos.Items.Add(New ValueDescriptionPair(1, "Número"))
        cmbOrderProcessos.SelectedIndex = 1

    End Sub

    ''' <summary>
    ''' Fills cmbClientes and cmbPartesContrarias only when they are empty. The two calls differ
    ''' only in the third argument, 0 for cmbClientes and 1 for cmbPartesContrarias. A list that
    ''' already has exactly one item keeps its current Enabled state.
    ''' </summary>
    Private Sub PreencheDados()

        Try

            Cursor.Current = Cursors.WaitCursor
            Me.Refresh()

            If cmbClientes.Items.Count = 0 Then
                Fill_cmbClientes(cmbClientes, 0, 0, 1, False, 0, 0)
                cmbClientes.Enabled = True
            Else
                If cmbClientes.Items.Count > 1 Then
                    cmbClientes.Enabled = True
                End If

            End If

            If cmbPartesContrarias.Items.Count = 0 Then

                Fill_cmbClientes(cmbPartesContrarias, 0, 1, 1, False, 0, 0)
                cmbPartesContrarias.Enabled = True
            Else
                If cmbPartesContrarias.Items.Count > 1 Then
                    cmbPartesContrarias.Enabled = True

                End If

            End If

            If Fill_cmbExecutante(cmbExecutante) = True Then
                cmbExecutante.Enabled = True
            End If

            Cursor.Current = Cursors.Default
            Me.Refresh()

        Catch ex As Exception
            Call M_Log.ProcessError("PreencheDados", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
            Cursor.Current = Cursors.Default
            EClientes = False
            EPContraria = False
        End Try

    End Sub


    ''' <summary>
    ''' Reloads cmbClientes in the order chosen. Value 1 calls CarregaClientes with flags (False,
    ''' False, True) and value 0 with (False, True, False), both with id 0. On success it writes the
    ''' value back as the index, which matches because of the layout from CarregaCmbOrder.
    ''' </summary>
    Private Sub cmbOrderClientes_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbOrderClientes.SelectedIndexChanged

        If isFormLoading = False Then
            Dim result As Boolean = False

            Try
                Dim oldOrder As Integer = 0
                oldOrder = CType(cmbOrderClientes.SelectedItem, ValueDescriptionPair).Value

                If oldOrder = 1 Then
                    result = CarregaClientes(cmbClientes, 0, False, False, True)
                Else
                    result = CarregaClientes(cmbClientes, 0, False, True, False)
                End If

                If result = True Then
                    cmbOrderClientes.SelectedIndex = oldOrder
                End If


            Catch ex As Exception
                Call M_Log.ProcessError("cmbOrderClientes_SelectedIndexChanged WinForm_Task", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Reloads cmbPartesContrarias. Value 1 passes -1 as the id with flags (False, True, False),
    ''' and value 0 passes 0 with (True, False, False). Neither passes Cli_ItemSelected, unlike
    ''' cmbClientes_SelectedIndexChanged, which loads this list for the chosen id.
    ''' </summary>
    Private Sub cmbOrderPContrarias_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbOrderPContrarias.SelectedIndexChanged

        If isFormLoading = False Then
            Dim result As Boolean = False

            Try
                Dim oldOrder As Integer = 0
                oldOrder = CType(cmbOrderPContrarias.SelectedItem, ValueDescriptionPair).Value

                If oldOrder = 1 Then
                    result = CarregaClientes(cmbPartesContrarias, -1, False, True, False)
                Else
                    result = CarregaClientes(cmbPartesContrarias, 0, True, False, False)
                End If

                If result = True Then
                    cmbOrderPContrarias.SelectedIndex = oldOrder
                End If


            Catch ex As Exception
                Call M_Log.ProcessError("cmbOrderPContrarias_SelectedIndexChanged WinForm_Task", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Empties every combo below cmbClientes before reading the new choice, so no items from the
    ''' previous selection remain. That includes cmbPartesContrarias, which this handler reloads for
    ''' the new id.
    ''' </summary>
    Private Sub cmbClientes_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbClientes.SelectedIndexChanged

        cmbPartesContrarias.Items.Clear()
        cmbPartesContrarias.Text = ""
        cmbPartesContrarias.Refresh()

        cmbPastas.Enabled = False
        cmbPastas.Items.Clear()
        cmbPastas.Text = ""
        cmbPastas.Refresh()

        cmbProcessos.Items.Clear()
        cmbProcessos.Text = ""
        cmbProcessos.Refresh()

        Try

            ' Reset first so that, if SelectedItem is Nothing and reading .Value throws, the
            ' shared id stays 0 and the catch only logs. cmbPartesContrarias_SelectedIndexChanged
            ' writes the same variable, so the id saved is whichever of the two combos was picked
            ' last.
            Cli_ItemSelected = 0
            Cli_ItemSelected = CType(cmbClientes.SelectedItem, ValueDescriptionPair).Value

            If Cli_ItemSelected > 0 Then

                cmbPartesContrarias.Items.Clear()
                cmbPartesContrarias.Refresh()

                ' Loads cmbPartesContrarias for the chosen id and defaults its order to index 1
                ' when the load succeeds.
                If CarregaClientes(cmbPartesContrarias, Cli_ItemSelected, True, False, True) = True Then
                    cmbPartesContrarias.Enabled = True
                    cmbOrderPContrarias.Enabled = True
                    cmbOrderPContrarias.SelectedIndex = 1

                End If

                ' On success cmbPastas and its order combo are enabled. On failure both are
                ' disabled, so the task cannot be saved, because Trata_Gravacao_Task requires a
                ' cmbPastas selection.
                If CarregaPastas(cmbPastas, Cli_ItemSelected, False, True, False) = True Then
                    cmbPastas.Enabled = True
                    cmbOrderPastas.Enabled = True
                    cmbOrderPastas.SelectedIndex = 1


                Else
                    cmbPastas.Enabled = False
                    cmbOrderPastas.Enabled = False
                End If

                ' AutomaticDelay of 100 ms makes the tooltip shown by the TextChanged handlers
                ' appear quickly.
                toolTip1.UseFading = True
                toolTip1.AutomaticDelay = 100

            End If

        Catch ex As Exception
            Call M_Log.ProcessError("cmbClientes_SelectedIndexChanged WinForm_Task", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        End Try

    End Sub

    ''' <summary>
    ''' Same flow as cmbClientes_SelectedIndexChanged, except that it leaves cmbPartesContrarias
    ''' itself intact. It overwrites Cli_ItemSelected with its own id and then loads cmbPastas for
    ''' that id.
    ''' </summary>
    Private Sub cmbPartesContrarias_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbPartesContrarias.SelectedIndexChanged

        cmbPastas.Enabled = False
        cmbPastas.Items.Clear()
        cmbPastas.Text = ""
        cmbPastas.Refresh()

        cmbProcessos.Items.Clear()
        cmbProcessos.Text = ""
        cmbProcessos.Refresh()

        Try

            Cli_ItemSelected = 0
            Cli_ItemSelected = CType(cmbPartesContrarias.SelectedItem, ValueDescriptionPair).Value

            If Cli_ItemSelected > 0 Then

                If CarregaPastas(cmbPastas, Cli_ItemSelected, False, True, False) = True Then
                    cmbPastas.Enabled = True
                    cmbOrderPastas.Enabled = True
                    cmbOrderPastas.SelectedIndex = 1
                Else
                    cmbPastas.Enabled = False
                    cmbOrderPastas.Enabled = False
                End If


                toolTip1.UseFading = True
                toolTip1.AutomaticDelay = 100

            End If

        Catch ex As Exception
            Call M_Log.ProcessError("cmbClientes_SelectedIndexChanged WinForm_Task", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        End Try

    End Sub

    ''' <summary>
    ''' Reloads cmbPastas for the current Cli_ItemSelected, meaning the id last picked in
    ''' cmbClientes or cmbPartesContrarias. Value 1 uses flags (False, True, False) and value 0 uses
    ''' (True, False, False).
    ''' </summary>
    Private Sub cmbOrderPastas_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbOrderPastas.SelectedIndexChanged

        If isFormLoading = False Then
            Dim result As Boolean = False
            Dim oldOrder As Integer = 0

            oldOrder = CType(cmbOrderPastas.SelectedItem, ValueDescriptionPair).Value

            Try

                If oldOrder = 1 Then
                    result = CarregaPastas(cmbPastas, Cli_ItemSelected, False, True, False)
                Else
                    result = CarregaPastas(cmbPastas, Cli_ItemSelected, True, False, False)
                End If

                If result = True Then
                    cmbOrderPastas.SelectedIndex = oldOrder
                End If

            Catch ex As Exception
                Call M_Log.ProcessError("cmbOrderPastas_SelectedIndexChanged WinForm_Task", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
            End Try
        End If

    End Sub


    ''' <summary>
    ''' Clears cmbProcessos first, then stores the folder id in Pas_ItemSelected and loads
    ''' cmbProcessos for it. Pas_ItemSelected is reset to 0 so that a throwing read leaves no stale
    ''' id.
    ''' </summary>
    Private Sub cmbPastas_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbPastas.SelectedIndexChanged

        cmbProcessos.Enabled = False
        cmbProcessos.Items.Clear()
        cmbProcessos.Text = ""
        cmbProcessos.Refresh()

        Try
            Pas_ItemSelected = 0
            Pas_ItemSelected = CType(cmbPastas.SelectedItem, ValueDescriptionPair).Value


            If Pas_ItemSelected > 0 Then
                If CarregaProcessos(cmbProcessos, Pas_ItemSelected, False, True, False) = True Then
                    cmbProcessos.Enabled = True
                    cmbOrderProcessos.Enabled = True
                    cmbOrderProcessos.SelectedIndex = 1
                Else
                    cmbProcessos.Enabled = False
                    cmbOrderProcessos.Enabled = False
                End If

                toolTip1.UseFading = True
                toolTip1.AutomaticDelay = 100

            End If


        Catch ex As Exception
            Call M_Log.ProcessError("cmbPastas_SelectedIndexChanged WinForm_Task", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        End Try

    End Sub

    ''' <summary>
    ''' Reloads cmbProcessos for Pas_ItemSelected, using the same value-to-flags mapping as
    ''' cmbOrderPastas_SelectedIndexChanged.
    ''' </summary>
    Private Sub cmbOrderProcessos_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbOrderProcessos.SelectedIndexChanged

        If isFormLoading = False Then
            Dim result As Boolean = False
            Dim oldOrder As Integer = 0

            oldOrder = CType(cmbOrderProcessos.SelectedItem, ValueDescriptionPair).Value

            Try

                If oldOrder = 1 Then
                    result = CarregaProcessos(cmbProcessos, Pas_ItemSelected, False, True, False)
                Else
                    result = CarregaProcessos(cmbProcessos, Pas_ItemSelected, True, False, False)
                End If

                If result = True Then
                    cmbOrderProcessos.SelectedIndex = oldOrder
                End If


            Catch ex As Exception
                Call M_Log.ProcessError("cmbOrderProcessos_SelectedIndexChanged WinForm_Task", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Proc_ItemSelected above 0 makes Trata_Gravacao_Task attach the task to the process rather
    ''' than the folder.
    ''' </summary>
    Private Sub cmbProcessos_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbProcessos.SelectedIndexChanged

        Proc_ItemSelected = 0
        Proc_ItemSelected = CType(cmbProcessos.SelectedItem, ValueDescriptionPair).Value

        toolTip1.UseFading = True
        toolTip1.AutomaticDelay = 100

    End Sub

    ''' <summary>
    ''' Rebuilds the checklist from array index 1 upward with every entry checked. With
    ''' myAttachCounter 3, array entries 1 to 3 appear at list positions 0 to 2.
    ''' </summary>
    Private Sub MostraAttachs()

        chklstAttachs.Items.Clear()

        For i As Integer = 1 To UBound(myTmpAttachments)

            chklstAttachs.Items.Add(myTmpAttachments(i).myFileName, True)
            chklstAttachs.CheckOnClick = True
        Next

    End Sub

    ''' <summary>
    ''' Matches the selected list text against each file name and stores the check state of list
    ''' position i - 1 into entry i. The match is by file name, so when two attachments share a name
    ''' from different folders only the first is updated.
    ''' </summary>
    Private Sub chklstAttachs_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chklstAttachs.SelectedIndexChanged

        For i As Integer = 1 To UBound(myTmpAttachments)
            If chklstAttachs.SelectedItem = myTmpAttachments(i).myFileName Then
                If chklstAttachs.GetItemCheckState(i - 1) = CheckState.Unchecked Then
                    myTmpAttachments(i).myCheck = False
                Else
                    myTmpAttachments(i).myCheck = True
                End If
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Each confirmed pick appends one entry holding the full path, the bare file name and a
    ''' checked flag.
    ''' </summary>
    Private Sub Ficheiros_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ficheiros.Click

        Dim myFileDialog As OpenFileDialog = New OpenFileDialog()

        myFileDialog.InitialDirectory = "c:\"
        myFileDialog.Filter = "txt files (*.txt)|*.txt|All files (*.*)|*.*"
        myFileDialog.FilterIndex = 2
        myFileDialog.RestoreDirectory = True

        If myFileDialog.ShowDialog() = DialogResult.OK Then
            Try
                If myFileDialog.CheckFileExists = True Then

                    myAttachCounter += 1
                    ' ReDim Preserve keeps earlier entries. After two picks the bounds are 0 to 2,
                    ' with slot 0 unused.
                    ReDim Preserve myTmpAttachments(myAttachCounter)
                    chklstAttachs.Visible = True

                    With myTmpAttachments(myAttachCounter)
                        .myPathName = myFileDialog.FileName
                        .myFileName = myFileDialog.SafeFileName
                        .myCheck = True
                    End With


                End If

            Catch Ex As Exception
                Call M_Log.ProcessError("Ficheiros_Click WinForm_Task", 0, Ex.Message, Ex.ToString, True, Trim(GetLoginUtilizador))
            End Try

        End If


        ' Also runs after a cancelled dialog, redrawing the list and resetting any check marks to
        ' checked.
        If myAttachCounter > 0 Then
            Call MostraAttachs()
        End If

    End Sub

    ''' <summary>
    ''' Builds the observations by appending one labelled line per selected combo. For example,
    ''' notes "abc" with cmbClientes "X" and cmbPastas "Y" selected become "abc" &amp; vbCrLf &amp;
    ''' "Cliente: X" &amp; vbCrLf &amp; "Pasta: Y". Nothing is saved unless cmbPastas has a
    ''' selection, and in that case the form stays open.
    ''' </summary>
    Private Sub Trata_Gravacao_Task()

        Dim myDescricao As String = ""
        Dim myObservacoes As String = ""
        Dim myContactos As String = ""
        Dim myExecutante As Long = 0
        Dim myGravou As Boolean = False

        myDescricao = Trim(txtDescricao.Text)
        myObservacoes = Trim(txtObservacoes.Text)

        If cmbClientes.SelectedIndex <> -1 Then
            myObservacoes = myObservacoes & vbCrLf & "Cliente: " & cmbClientes.Text
        End If
        If cmbPartesContrarias.SelectedIndex <> -1 Then
            myObservacoes = myObservacoes & vbCrLf & "Parte Contrária: " & cmbPartesContrarias.Text
        End If
        If cmbPastas.SelectedIndex <> -1 Then
            myObservacoes = myObservacoes & vbCrLf & "Pasta: " & cmbPastas.Text
        End If

        If cmbProcessos.SelectedIndex <> -1 Then
            myObservacoes = myObservacoes & vbCrLf & "Processo: " & cmbProcessos.Text
        End If

        If cmbExecutante.SelectedIndex <> -1 Then
            myObservacoes = myObservacoes & vbCrLf & "Executante: " & cmbExecutante.Text
        End If

        ' The same trimmed txtPara text becomes the contacts argument for GravaTask and
        ' CriaAppointment and is also appended as the "Participantes:" line.
        If Trim(txtPara.Text) <> "" Then
            myContactos = Trim(txtPara.Text)
            myObservacoes = myObservacoes & vbCrLf & "Participantes: " & myContactos
        End If

        If Trim(txtName.Text) <> "" Then
            Dim myName As String = Trim(txtName.Text)
        End If

        ' Executor id stays 0 when nothing is selected in cmbExecutante.
        If cmbExecutante.SelectedIndex <> -1 Then myExecutante = CType(cmbExecutante.SelectedItem, ValueDescriptionPair).Value

        ' A cmbPastas selection is the precondition for saving anything.
        If cmbPastas.SelectedIndex <> -1 Then

            Cursor.Current = Cursors.WaitCursor
            Me.Refresh()

            Try
                If Proc_ItemSelected > 0 Then
                    ' A process id takes priority, and the second argument False marks a process
                    ' save. Dates and times are passed as the pickers' display text, so each
                    ' picker's Format decides the strings GravaTask receives.
                    Call GravaTask(Cli_ItemSelected, False, Proc_ItemSelected, myDescricao, myObservacoes, dtinicio1.Text, dtinicio2.Text, dtAvisar1.Text, dtAvisar2.Text, dtExecutar1.Text, dtExecutar2.Text, myContactos, myExecutante)
                End If

                ' Saves against the folder, with True as the second argument, only when no process
                ' is chosen. The two conditions cannot both hold, so at most one GravaTask call
                ' runs.
                If Pas_ItemSelected > 0 And Proc_ItemSelected = 0 Then
                    Call GravaTask(Cli_ItemSelected, True, Pas_ItemSelected, myDescricao, myObservacoes, dtinicio1.Text, dtinicio2.Text, dtAvisar1.Text, dtAvisar2.Text, dtExecutar1.Text, dtExecutar2.Text, myContactos, myExecutante)
                End If
                ' Set whenever neither GravaTask call throws, including the case where neither
                ' condition held. The form then closes below.
                myGravou = True

                ' This sits in the same Try as the save, so a save that throws skips the
                ' appointment. Start and end take the date from the date pickers and the time of
                ' day from dtinicio2 and dtExecutar2.
                If chkCalendar.CheckState = CheckState.Checked Then
                    Call CriaAppointment(myDescricao, myObservacoes, dtinicio1.Value.Date.Add(dtinicio2.Value.TimeOfDay), dtExecutar1.Value.Date.Add(dtExecutar2.Value.TimeOfDay), myContactos)
                End If

            Catch ex As Exception
                Call M_Log.ProcessError("Trata_Gravacao_Task WinForm_Task", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
            End Try

            Cursor.Current = Cursors.Arrow
            ' Closes the form once the save succeeded; after a failed save it stays open.
            If myGravou Then MyBase.Dispose()

        End If

    End Sub

    ''' <summary>
    ''' Collapses doubled separators. Setting Text raises this event again, so ";;;" first becomes
    ''' ";;" and then ";", and the loop ends once no ";;" remains.
    ''' </summary>
    Private Sub txtPara_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPara.TextChanged

        If InStr(txtPara.Text, ";;", CompareMethod.Text) > 0 Then
            txtPara.Text = Replace(txtPara.Text, ";;", ";")
        End If

        toolTip1.SetToolTip(Me.txtPara, "para múltiplos destinatários, utilize o separador ; ")

    End Sub

    ''' <summary>
    ''' Shows the selected item's text next to the combo while it has a selection. The matching
    ''' Leave handler hides it again.
    ''' </summary>
    Private Sub cmbClientes_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbClientes.TextChanged

        If cmbClientes.SelectedItem Is Nothing Then
            'nothing to do
        Else
            toolTip1.Show(cmbClientes.SelectedItem.ToString, cmbClientes)
        End If

    End Sub

    Private Sub cmbPastas_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbPastas.TextChanged

        If cmbPastas.SelectedItem Is Nothing Then
            'nothing to do
        Else
            toolTip1.Show(cmbPastas.SelectedItem.ToString, cmbPastas)
        End If

    End Sub

    Private Sub cmbProcessos_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbProcessos.TextChanged

        If cmbProcessos.SelectedItem Is Nothing Then
            'nothing to do
        Else
            toolTip1.Show(cmbProcessos.SelectedItem.ToString, cmbProcessos)
        End If

    End Sub

    Private Sub cmbClientes_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbClientes.Leave
        toolTip1.Hide(cmbClientes)

    End Sub

    Private Sub cmbPastas_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbPastas.Leave
        toolTip1.Hide(cmbPastas)
    End Sub

    Private Sub cmbProcessos_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbProcessos.Leave
        toolTip1.Hide(cmbProcessos)
    End Sub

    ''' <summary>
    ''' Selects cmbClientes, then cmbPastas, then cmbProcessos from the shared values myIDCLIENTE,
    ''' myIDPASTA and myIDPROC. The order matters: each selection fires the handler that loads the
    ''' next combo, so selecting in reverse would search lists that are still empty.
    ''' </summary>
    Public Sub ResultadoPesquisaTask(Optional ByVal ECliente As Boolean = False)

        'Preenche combos de Contexto para Task....

        Dim Ocliente As Long
        Dim myS As String
        Dim oSQL As cSQL = New cSQL
        Dim myRS As SqlClient.SqlDataReader
        Dim IDC As Long

        ' ECliente decides which of the two option boxes is checked before the matching
        ' cmbClientes item is selected.
        If myIDCLIENTE > 0 Then

            If ECliente Then
                optcheckCliente.CheckState = CheckState.Checked
            Else
                optcheckPartes.CheckState = CheckState.Checked
            End If


            For Ocliente = 0 To cmbClientes.Items.Count - 1

                If CType(cmbClientes.Items(Ocliente), ValueDescriptionPair).Value = myIDCLIENTE Then
                    cmbClientes.SelectedIndex = Ocliente
                    Exit For
                End If

            Next

        End If


        ' The folder-only block and the process block below require myIDPROC = 0 and myIDPROC > 0
        ' respectively. At most one runs, so oSQL, which each Finally sets to Nothing, is used
        ' only once.
        If myIDPASTA > 0 And myIDPROC = 0 Then

            Try

                oSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                ' Looks up the owner of the folder and its CONTENCIOSO value. A value of 0 checks
                ' optcheckCliente and any other value checks optcheckPartes. The owner is then
                ' selected in cmbClientes, which loads cmbPastas.
                myS = "SELECT CLIENTES.ID_CLIENTE AS C_IDCLIENTE, CLIENTES.CONTENCIOSO AS C_CONTENCIOSO  FROM CLIENTES INNER JOIN PASTAS ON CLIENTES.ID_CLIENTE=PASTAS.ID_CLIENTE WHERE (ID_PASTA=" & myIDPASTA & ")"
                myRS = oSQL.JExecuteSQL(myS, True, False)
                If oSQL.ErrorDescription <> "" Then
                    Call M_Log.ProcessError("ResultadoPesquisatask WinForm_Task", 0, oSQL.ErrorDescription, myS, True, Trim(GetLoginUtilizador))
                ElseIf Not IsNothing(myRS) Then

                    ' The result of Read is not tested. If the folder has no row, reading the
                    ' columns throws, the catch logs it, and the selections stay unchanged.
                    myRS.Read()
                    IDC = 0
                    IDC = myRS("C_IDCLIENTE")

                    If myRS("C_CONTENCIOSO") = 0 Then
                        optcheckCliente.CheckState = CheckState.Checked
                    Else
                        optcheckPartes.CheckState = CheckState.Checked
                    End If

                    For Ocliente = 0 To cmbClientes.Items.Count - 1
                        If CType(cmbClientes.Items(Ocliente), ValueDescriptionPair).Value = IDC Then
                            cmbClientes.SelectedIndex = Ocliente
                            Exit For
                        End If
                    Next

                End If

            Catch ex As Exception
                Call M_Log.ProcessError("ResultadoPesquisaTask WinForm_Task", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
            Finally
                oSQL.SqlCloseConnection()
                oSQL = Nothing
                myRS = Nothing
                mySQL = ""
            End Try


            ' Runs after the client selection has loaded cmbPastas. If the owner was not found in
            ' cmbClientes, the list may not contain myIDPASTA, and then nothing is selected.
            For Ocliente = 0 To cmbPastas.Items.Count - 1
                If CType(cmbPastas.Items(Ocliente), ValueDescriptionPair).Value = myIDPASTA Then
                    cmbPastas.SelectedIndex = Ocliente
                    Exit For
                End If

            Next

        End If

        ' Repeats the folder-owner lookup, then selects the folder so that cmbProcessos is loaded,
        ' and finally selects the process.
        If myIDPROC > 0 And myIDPASTA > 0 Then

            Try

                oSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                myS = "SELECT CLIENTES.ID_CLIENTE AS C_IDCLIENTE, CLIENTES.CONTENCIOSO AS C_CONTENCIOSO  FROM CLIENTES INNER JOIN PASTAS ON CLIENTES.ID_CLIENTE=PASTAS.ID_CLIENTE WHERE (ID_PASTA=" & myIDPASTA & ")"
                myRS = oSQL.JExecuteSQL(myS, True, False)
                If oSQL.ErrorDescription <> "" Then
                    Call M_Log.ProcessError("ResultadoPesquisaTask WinForm_Task", 0, oSQL.ErrorDescription, myS, True, Trim(GetLoginUtilizador))
                ElseIf Not IsNothing(myRS) Then

                    myRS.Read()
                    IDC = 0
                    IDC = myRS("C_IDCLIENTE")

                    If myRS("C_CONTENCIOSO") = 0 Then
                        optcheckCliente.CheckState = CheckState.Checked
                    Else
                        optcheckPartes.CheckState = CheckState.Checked
                    End If


                    For Ocliente = 0 To cmbClientes.Items.Count - 1
                        If CType(cmbClientes.Items(Ocliente), ValueDescriptionPair).Value = IDC Then
                            cmbClientes.SelectedIndex = Ocliente
                            Exit For
                        End If
                    Next

                End If

            Catch ex As Exception
                Call M_Log.ProcessError("ResultadoPesquisaTask WinForm_Task", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
            Finally
                oSQL.SqlCloseConnection()
                oSQL = Nothing
                myRS = Nothing
                mySQL = ""
            End Try


            For Ocliente = 0 To cmbPastas.Items.Count - 1
                If CType(cmbPastas.Items(Ocliente), ValueDescriptionPair).Value = myIDPASTA Then
                    cmbPastas.SelectedIndex = Ocliente
                    Exit For
                End If
            Next

            For Ocliente = 0 To cmbProcessos.Items.Count - 1
                If CType(cmbProcessos.Items(Ocliente), ValueDescriptionPair).Value = myIDPROC Then
                    cmbProcessos.SelectedIndex = Ocliente
                    Exit For
                End If
            Next

        End If


    End Sub

    ''' <summary>
    ''' Appends contacts with a ";" separator. Existing "a@x" plus "b@y" gives "a@x;b@y". Empty
    ''' input changes nothing, and an empty txtPara simply takes the new value. A trailing ";" in
    ''' either part is collapsed by txtPara_TextChanged.
    ''' </summary>
    Public Sub Add_ContactoEmail(ByVal myContactos As String)

        Dim myListaContactos As String = ""

        myListaContactos = txtPara.Text

        If myContactos <> "" And myListaContactos <> "" Then
            txtPara.Text = ""
            txtPara.Text = myListaContactos & ";" & myContactos
        Else
            If myContactos <> "" Then
                txtPara.Text = myContactos
            End If
        End If

    End Sub

    ''' <summary>
    ''' Sets the shared Vem_Task flag and hands this form to the contacts form before showing it
    ''' non-modally.
    ''' </summary>
    Private Sub cmdGetContactos_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGetContactos.Click

        Dim myForm As WinForm_ExportarContactos = New WinForm_ExportarContactos()
        Vem_Task = True

        myForm.SetForm_Task(Me)
        myForm.Show()

        ' Show returns at once, before the user picks any contact. The contacts form adds the
        ' picked ones through Add_ContactoEmail, so this only appends myContacts2Task, if set.
        Add_ContactoEmail(myContacts2Task)

    End Sub

    ''' <summary>
    ''' Opens a new search form, passes this form through SetForm_ClassificarTask, and shows it
    ''' non-modally, so this form stays usable meanwhile.
    ''' </summary>
    Private Sub cmdPesquisar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPesquisar.Click

        Dim myForm As WinForm_Pesquisa1 = New WinForm_Pesquisa1()

        Vem_Task = True

        myForm.SetForm_ClassificarTask(Me)

        myForm.Show()

    End Sub

    ''' <summary>
    ''' Same steps as cmdPesquisar_Click.
    ''' </summary>
    Private Sub cmdPesquisar1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPesquisar1.Click
        Dim myForm As WinForm_Pesquisa1 = New WinForm_Pesquisa1()
        Vem_Task = True
        myForm.SetForm_ClassificarTask(Me)
        myForm.Show()

    End Sub

    ''' <summary>
    ''' Same steps as cmdPesquisar_Click.
    ''' </summary>
    Private Sub cmdPesquisar2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPesquisar2.Click

        Dim myForm As WinForm_Pesquisa1 = New WinForm_Pesquisa1()
        Vem_Task = True
        myForm.SetForm_ClassificarTask(Me)
        myForm.Show()

    End Sub

    ''' <summary>
    ''' Only the checked state does anything. It reads DES for the ESCRITOR row named
    ''' CONTA_CALENDARIO into txtName. Unchecking leaves txtName as it was, and when no row exists
    ''' txtName is not touched.
    ''' </summary>
    Private Sub chkCalendarGrupo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCalendarGrupo.CheckedChanged

        Dim mSQL As New cSQL
        Dim myRS As SqlClient.SqlDataReader

        Try

            mSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

            If chkCalendarGrupo.CheckState = CheckState.Checked Then

                mySQL = "SELECT DES FROM ESCRITOR WHERE NOME ='CONTA_CALENDARIO'"
                myRS = mSQL.JExecuteSQL(mySQL, True, False)
                If mSQL.ErrorDescription <> "" Then
                    Call M_Log.ProcessError("chkCalendarGrupo_CheckedChanged WinForm_Task", 0, mSQL.ErrorDescription, mySQL, True, Trim(GetLoginUtilizador))
                ElseIf Not IsNothing(myRS) Then

                    myRS.Read()

                    ' HasRows is tested after Read, so the field is read only when the query
                    ' returned at least one row.
                    If myRS.HasRows = True Then
                        txtName.Text = ""
                        txtName.Text = Trim(myRS("DES"))
                    End If

                End If

                mSQL.SqlCloseConnection()


            End If

        Catch ex As Exception
            Call M_Log.ProcessError("chkCalendarGrupo_CheckedChanged WinForm_Task", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        End Try

        mSQL = Nothing
        myRS = Nothing
        mySQL = ""

    End Sub

    Private Sub cmdGravar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGravar.Click

        Call Trata_Gravacao_Task()

    End Sub

    ''' <summary>
    ''' Closes without saving, discarding the typed text, the selections and the picked attachments.
    ''' </summary>
    Private Sub cmdCancelarTarefa_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancelarTarefa.Click

        MyBase.Dispose()

    End Sub

    ''' <summary>
    ''' Same steps as cmdPesquisar_Click.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        Dim myForm As WinForm_Pesquisa1 = New WinForm_Pesquisa1()
        Vem_Task = True
        myForm.SetForm_ClassificarTask(Me)
        myForm.Show()

    End Sub

    ''' <summary>
    ''' Refills cmbClientes and cmbPartesContrarias filtered by the selected CMBADV value, the
    ''' CMBQuem index and eIncluiHistoric. A list that fills with at least one item gets its combo
    ''' and order combo enabled and cmdPesquisar enabled. A successful fill with zero items disables
    ''' the combo and its order combo.
    ''' </summary>
    Private Sub BTNAtualizar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTNAtualizar.Click

        Try
            ' This throws when nothing is selected in CMBADV (index -1). The catch logs it and
            ' resets isFormLoading, so the lists stay as they were.
            Dim myADV As Long = CMBADV.Items(CMBADV.SelectedIndex).value
            ' The index itself is passed, so the order of CMBQuem items decides the filter. Load
            ' sets it to 1.
            Dim myQuem As Integer = CMBQuem.SelectedIndex
            If Fill_cmbClientes(cmbClientes, 0, 0, 1, eIncluiHistoric, myADV, myQuem) = True Then
                If cmbClientes.Items.Count >= 1 Then
                    cmbClientes.Enabled = True
                    cmbOrderClientes.Enabled = True
                    cmbOrderClientes.SelectedIndex = 1
                    cmdPesquisar.Enabled = True
                Else
                    cmbClientes.Enabled = False
                    cmbOrderClientes.Enabled = False
                End If
            End If

            If Fill_cmbClientes(cmbPartesContrarias, 0, 1, 1, eIncluiHistoric, myADV, myQuem) = True Then
                If cmbPartesContrarias.Items.Count >= 1 Then
                    cmbPartesContrarias.Enabled = True
                    cmbOrderPContrarias.Enabled = True
                    cmbOrderPContrarias.SelectedIndex = 1
                    cmdPesquisar.Enabled = True
                Else
                    cmbPartesContrarias.Enabled = False
                    cmbOrderPContrarias.Enabled = False

                End If
            End If

            ' Cleared on both paths, so the order handlers are active after a refresh even if a
            ' previous step left the flag set.
            isFormLoading = False
        Catch ex As Exception
            Call M_Log.ProcessError("BTNAtualizar_Click WinForm_Task", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
            isFormLoading = False
        End Try
    End Sub
End Class
