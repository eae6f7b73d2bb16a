' Drives the rule-creation form through a cascade of combos: client, then contact (cmbPCsRule),
' then folder, then process. Each selection clears the lists below it and reloads them through
' Fill_cmbClientes, CarregaPastas and CarregaProcessos. The order combos reload the same lists in
' the other sort. The selected ids are kept in the shared fields Cli_ItemSelected,
' Pas_ItemSelected and Proc_ItemSelected. A batch routine, GETINFO then INJECTINFO, reads the
' clients of folders with a given name into the 1-based array myAuxRotina and inserts each one
' into CLIEMAILSIMPORT. Other buttons start the e-mail reading, matching and saving routines.
Imports MileVex.ValdeRia
Imports MileVex.ValdeRiaLog
Imports System.Data.SqlClient

Partial Public Class WinForm_CriaRules
    Inherits System.Windows.Forms.Form

    'guarda todas as regras para posteriormente injectar em todos os emails da pasta selecionada
    'estou a usar um array para agilizar mais o processamento das regras

    'TAGS

    'Evento de ordenção Clientes
    Private Sub cmbOrderPCsRule_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbOrderPCsRule.SelectedIndexChanged
        Try
            ' OrdenaItem is zeroed first, so an empty order combo leaves it at 0 when the CType
            ' line throws and the Catch logs the error.
            OrdenaItem = 0
            OrdenaItem = CType(cmbOrderPCsRule.SelectedItem, ValueDescriptionPair).Value
            Cursor.Current = Cursors.WaitCursor
            Dim idClientes As Long = 0
            idClientes = CType(cmbClientesRule.SelectedItem, ValueDescriptionPair).Value
            ' The order combo's SelectedIndex is passed as the sort argument. Selecting entry 0
            ' afterwards changes the contact index, which can raise
            ' cmbPCsRule_SelectedIndexChanged and reload the folders.
            Fill_cmbClientes(Me.cmbPCsRule, idClientes, 1, cmbOrderPCsRule.SelectedIndex, False, 0, 0)
            cmbPCsRule.SelectedIndex = 0

        Catch ex As Exception
            M_Log.ProcessError("cmbOrdenaClientes_SelectedIndexChanged WinForm_ClassificarEmail", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        End Try
        ' Placed after the Try, so the cursor is restored both on success and after a logged
        ' error.
        Cursor.Current = Cursors.Default
    End Sub

    'Evento de ordenação de Pastas
    Private Sub cmbOrderPasRule_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbOrderPasRule.SelectedIndexChanged
        Try
            Cli_ItemSelected = 0 'aqui guarda o id_pessoa
            Cli_ItemSelected = CType(cmbPCsRule.SelectedItem, ValueDescriptionPair).Value
            ' A contact entry with value 0 means folders are loaded for the client itself rather
            ' than for a contact.
            If Cli_ItemSelected = 0 Then Cli_ItemSelected = CType(cmbClientesRule.SelectedItem, ValueDescriptionPair).Value
            OrdenaItem = 0
            OrdenaItem = CType(cmbOrderPasRule.SelectedItem, ValueDescriptionPair).Value
            Cursor.Current = Cursors.WaitCursor
            ' The two Boolean flags of CarregaPastas pick between the two sort orders. Any nonzero
            ' OrdenaItem goes to the second branch and maps the combo to index 1.
            If OrdenaItem = 0 Then
                CarregaPastas(Me.cmbPastasRule, Cli_ItemSelected, True, False, False)
                cmbOrderPasRule.SelectedIndex = 0
            Else
                CarregaPastas(Me.cmbPastasRule, Cli_ItemSelected, False, True, False)
                cmbOrderPasRule.SelectedIndex = 1
            End If
        Catch ex As Exception
            M_Log.ProcessError("cmbOrdenaPastas_SelectedIndexChanged WinForm_ClassificarEmail", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        End Try
        Cursor.Current = Cursors.Default
    End Sub

    'Evendo de ordenação de processos
    Private Sub cmbOrderProRule_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbOrderProRule.SelectedIndexChanged
        Try
            Pas_ItemSelected = 0 'aqui guarda o id_pasta
            Pas_ItemSelected = CType(cmbPastasRule.SelectedItem, ValueDescriptionPair).Value
            ' With no folder there is nothing to sort. The exit happens before the wait cursor is
            ' set at the next lines, so no cursor needs restoring.
            If Pas_ItemSelected = 0 Then Exit Sub
            OrdenaItem = 0
            OrdenaItem = CType(cmbOrderProRule.SelectedItem, ValueDescriptionPair).Value
            Cursor.Current = Cursors.WaitCursor
            ' This uses the same two-way flag pattern as the folder sort, this time with
            ' CarregaProcessos.
            If OrdenaItem = 0 Then
                CarregaProcessos(Me.cmbProcessosRule, Pas_ItemSelected, True, False, False)
                cmbOrderProRule.SelectedIndex = 0
            Else
                CarregaProcessos(Me.cmbProcessosRule, Pas_ItemSelected, False, True, False)
                cmbOrderProRule.SelectedIndex = 1
            End If

        Catch ex As Exception
            M_Log.ProcessError("cmbOrdenaProcesos_SelectedIndexChanged WinForm_ClassificarEmail", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        End Try
        Cursor.Current = Cursors.Default
    End Sub


    ''' <summary>
    ''' All four search buttons run the same DadosPesquisar.
    ''' </summary>
    Private Sub cmdPesquisar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPesquisar.Click
        DadosPesquisar()
    End Sub
    Private Sub cmdPesquisar1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPesquisar1.Click
        DadosPesquisar()
    End Sub
    Private Sub cmdPesquisar2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPesquisar2.Click
        DadosPesquisar()
    End Sub
    Private Sub cmdPesquisar3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPesquisar3.Click
        DadosPesquisar()
    End Sub


    ' Caso esta opcao esteja checked deixa-se classificar apos rotinas
    Private Sub chkPosClass_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkPosClass.CheckedChanged
        ' The Outlook folder combo for classifying after the routines is usable only while the box
        ' is checked.
        If (chkPosClass.Checked = True) Then
            Me.cmbPastaOutlookPos.Enabled = True
        Else
            Me.cmbPastaOutlookPos.Enabled = False
        End If
    End Sub

    Private Sub chkTagAssunto_CheckedChanged(sender As Object, e As EventArgs) Handles chkTagAssunto.CheckedChanged
        ' Caso esta opcao esteja checked deixa-se inserir palavras 
        If (chkTagAssunto.Checked = True) Then
            ' Unchecking only disables the combo. The text box and the add button stay visible
            ' once shown.
            Me.txtAddPalavra.Visible = True
            Me.cmdAddWord.Visible = True
            Me.cmbTagAssunto.Enabled = True
        Else
            Me.cmbTagAssunto.Enabled = False
        End If
    End Sub
    'adiciona uma palavra
    Private Sub cmdAddWord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddWord.Click
        Me.cmbTagAssunto.Visible = True
        Label1.Visible = True
        ' The trimmed word goes through Adiciona.
        Adiciona(Trim(txtAddPalavra.Text))
        ' The new item pairs counter with myTagAssunto(counter), so this line expects Adiciona to
        ' have stored the word at that index.
        Me.cmbTagAssunto.Items.Add(New ValueDescriptionPair(counter, myTagAssunto(counter)))
        ' Clears the selection and the text box so the next word can be typed straight away.
        cmbTagAssunto.SelectedIndex = -1
        txtAddPalavra.Text = ""
    End Sub

    Private Sub cmbClientesRule_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbClientesRule.SelectedIndexChanged
        Dim IdClientes As Long = 0
        Try
            Cursor.Current = Cursors.WaitCursor
            ' With no client selected, the dependent combos are left untouched.
            If Not Me.cmbClientesRule.SelectedItem Is Nothing Then
                ' Contacts, folders and processes are emptied before reloading, so no stale entry
                ' from the previous client stays selectable.
                cmbPCsRule.Items.Clear()
                Me.cmbPCsRule.SelectedIndex = -1
                Me.cmbPCsRule.Text = String.Empty
                Me.cmbPCsRule.Refresh()

                cmbPastasRule.Items.Clear()
                Me.cmbPastasRule.SelectedIndex = -1
                Me.cmbPastasRule.Text = String.Empty
                Me.cmbPastasRule.Refresh()

                cmbProcessosRule.Items.Clear()
                Me.cmbProcessosRule.Refresh()
                Me.cmbProcessosRule.Text = String.Empty
                Me.cmbProcessosRule.Refresh()
                'Clientes
                Cli_ItemSelected = 0
                Cli_ItemSelected = CType(Me.cmbClientesRule.SelectedItem, ValueDescriptionPair).Value ' aqui já tenho o cliente escolhido
                ' For a positive client id, contacts are loaded with sort 1 and folders are loaded
                ' too. Otherwise IdClientes is still 0, and the contacts are loaded with sort 0
                ' and no selection.
                If Cli_ItemSelected > 0 Then
                    IdClientes = CType(Me.cmbClientesRule.SelectedItem, ValueDescriptionPair).Value
                    cmbPCsRule.Items.Clear()
                    Fill_cmbClientes(Me.cmbPCsRule, IdClientes, 1, 1, False, 0, 0)
                    cmbPastasRule.Items.Clear()

                    ' CarregaPastas returns a Boolean. Only when it is True do the folder combo
                    ' and its order combo become usable.
                    If CarregaPastas(Me.cmbPastasRule, IdClientes, False, True, False) Then
                        Me.cmbPastasRule.Enabled = True
                        Me.cmbOrderPasRule.Enabled = True
                    Else
                        Me.cmbPastasRule.Enabled = False
                        Me.cmbOrderPasRule.Enabled = False
                    End If
                Else
                    Fill_cmbClientes(Me.cmbPCsRule, IdClientes, 1, 0, False, 0, 0)
                    Me.cmbPCsRule.SelectedIndex = -1
                End If
            End If
            ' The cursor is reset here and again in the Catch, so both paths restore it.
            Cursor.Current = Cursors.Default
        Catch ex As Exception
            M_Log.ProcessError("cmbClientesRule_SelectedIndexChanged WinForm_CriarRule", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    Private Sub cmbPCsRule_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbPCsRule.SelectedIndexChanged
        Try
            Cursor.Current = Cursors.WaitCursor
            If Not Me.cmbPCsRule.SelectedItem Is Nothing Then
                cmbPastasRule.Items.Clear()
                Me.cmbPastasRule.SelectedIndex = -1
                Me.cmbPastasRule.Text = String.Empty
                Me.cmbPastasRule.Refresh()

                cmbProcessosRule.Items.Clear()
                Me.cmbProcessosRule.Refresh()
                Me.cmbProcessosRule.Text = String.Empty
                Me.cmbProcessosRule.Refresh()

                Cli_ItemSelected = 0
                Cli_ItemSelected = CType(Me.cmbPCsRule.SelectedItem, ValueDescriptionPair).Value ' aqui já tenho o cliente escolhido
                ' Same fallback as in the folder sort: a contact value of 0 means the client's own
                ' folders are used.
                If Cli_ItemSelected = 0 Then Cli_ItemSelected = CType(Me.cmbClientesRule.SelectedItem, ValueDescriptionPair).Value
                If Cli_ItemSelected > 0 Then
                    'Carregar as Pastas
                    If CarregaPastas(Me.cmbPastasRule, Cli_ItemSelected, False, True, False) Then
                        Me.cmbPastasRule.Enabled = True
                        Me.cmbOrderPasRule.Enabled = True
                    Else
                        Me.cmbPastasRule.Enabled = False
                        Me.cmbOrderPasRule.Enabled = False
                    End If
                End If
            End If
            Cursor.Current = Cursors.Default
        Catch ex As Exception
            M_Log.ProcessError("cmbPCsRule_SelectedIndexChanged WinForm_CriaRules", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    Private Sub cmbPastasRule_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbPastasRule.SelectedIndexChanged
        ' The process list and both ids are reset before the Try. Even a failing load then leaves
        ' no process id from the previous folder.
        cmbProcessosRule.Items.Clear()
        Me.cmbProcessosRule.Refresh()
        Me.cmbProcessosRule.Text = String.Empty
        Me.cmbProcessosRule.Refresh()
        Pas_ItemSelected = 0
        Proc_ItemSelected = 0
        Try
            Cursor.Current = Cursors.WaitCursor
            If Not Me.cmbPastasRule.SelectedItem Is Nothing Then
                Me.cmbProcessosRule.Items.Clear()
                Me.cmbProcessosRule.Refresh()
                Pas_ItemSelected = CType(Me.cmbPastasRule.SelectedItem, ValueDescriptionPair).Value
                If Pas_ItemSelected > 0 Then
                    ' Classifying is enabled as soon as a positive folder is chosen, even if no
                    ' processes load.
                    Me.cmdClassificar.Enabled = True
                    cmbProcessosRule.Items.Clear()
                    If CarregaProcessos(Me.cmbProcessosRule, Pas_ItemSelected, False, True, False) Then
                        Me.cmbProcessosRule.Enabled = True
                        Me.cmbOrderProRule.Enabled = True
                        ' Selecting entry 0 raises cmbProcessosRule_SelectedIndexChanged, which
                        ' stores Proc_ItemSelected.
                        Me.cmbProcessosRule.SelectedIndex = 0
                    Else
                        Me.cmbProcessosRule.Enabled = False
                        Me.cmbOrderProRule.Enabled = False
                    End If
                End If
            End If
            Cursor.Current = Cursors.Default
        Catch ex As Exception
            M_Log.ProcessError("cmbPastasRule_SelectedIndexChanged WinForm_CriaRule", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
            ' After a failed process load the classify button is still enabled.
            Me.cmdClassificar.Enabled = True
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    Private Sub cmbProcessosRule_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbProcessosRule.SelectedIndexChanged
        ' Proc_ItemSelected changes only when an item is selected. A cleared list keeps the value,
        ' which cmbPastasRule_SelectedIndexChanged has already zeroed.
        Me.cmdClassificar.Enabled = True
        If cmbProcessosRule.SelectedItem Is Nothing Then
            Exit Sub
        Else
            Proc_ItemSelected = CType(Me.cmbProcessosRule.SelectedItem, ValueDescriptionPair).Value
            Exit Sub
        End If
    End Sub
    Private Sub TBLClientes_Click(sender As Object, e As EventArgs) Handles TBLClientes.Click

        Try
            ' The routine runs only while CHK1FASE is checked. GETINFO must run first because it
            ' fills myAuxRotina for INJECTINFO.
            If CHK1FASE.Checked = True Then
                Cursor.Current = Cursors.WaitCursor
                'necessário nome da pasta 
                GETINFO()
                INJECTINFO()
                Cursor.Current = Cursors.Default
            End If
        Catch ex As Exception
            ' GETINFO logs before it rethrows, so here only the cursor is restored, and a GETINFO
            ' failure skips INJECTINFO.
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    Private Sub GETINFO()
        Dim cn As New cSQL
        Dim dr As SqlDataReader = Nothing
        ' The counter and the array are reset, so a second run does not append to rows from the
        ' previous one. Erase leaves myAuxRotina as Nothing.
        myCounter = 0
        Erase myAuxRotina
        Try
            cn.SetSQLServer(Principal.PP.DataSource, _
                          Principal.PP.Database, _
                          Principal.PP.UserName, _
                          Principal.PP.Password, _
                          Principal.PP.IntegratedSecurity)
            ' Joins clientes to pessoas for the name and to pastas for the folder, and matches the
            ' folder description exactly against the trimmed text. Single quotes are doubled so a
            ' name like O'Neil stays inside the literal.
            Dim sSql As String = "select clientes.id_cliente as CLI_IDCLIENTE, pastas.id_pasta as PAS_IDPASTA, pessoas.nome as CLI_NOME From clientes inner join pessoas on clientes.ID_pessoa=pessoas.id_pessoa inner join pastas on CLIentes.ID_CLIENTE=PASTAS.ID_CLIENTE where (pastas.des ='" & Replace(Trim(TXTNomePasta.Text), "'", "''") & "')"
            dr = cn.JExecuteSQL(sSql, True, False)
            If cn.ErrorDescription <> "" Then
                M_Log.ProcessError("WinForm_CriaRules - Tab Rotina", 0, cn.ErrorDescription, sSql, True, Trim(GetLoginUtilizador))
            Else
                If Not IsNothing(dr) Then
                    While dr.Read
                        myCounter += 1
                        ' ReDim Preserve to myCounter grows the array by one per row and leaves
                        ' index 0 unused. For example, 3 rows give entries 1 to 3 and UBound 3.
                        ReDim Preserve myAuxRotina(myCounter)
                        With myAuxRotina(myCounter)
                            If Not IsDBNull(dr("CLI_IDCLIENTE")) Then
                                ' A NULL column leaves the matching field at its default value
                                ' instead of raising a cast error.
                                .myIdCliente = dr("CLI_IDCLIENTE")
                            End If
                            If Not IsDBNull(dr("PAS_IDPASTA")) Then
                                .myIdPasta = dr("PAS_IDPASTA")
                            End If
                            If Not IsDBNull(dr("CLI_NOME")) Then
                                ' The decrypted name is trimmed before it is stored.
                                .myNome = Trim(M_Cifrar.Cifrar(dr("CLI_NOME"), False)) 'deciframos
                            End If
                        End With
                        ' The label shows the running row count while the reader is read.
                        LBLProcessa.Text = "a processar - GETINFO - " & myCounter
                        LBLProcessa.Refresh()
                    End While

                    ' The connection is closed here when the query reported no error and
                    ' returned a reader. On the other paths the Finally block closes it.
                    cn.SqlCloseConnection()
                    cn = Nothing
                    ' Setting both to Nothing makes the checks in Finally skip them after the
                    ' explicit close above.
                    dr = Nothing
                    sSql = ""
                End If
            End If
        Catch ex As Exception
            M_Log.ProcessError("WinForm_CriaRules - Tab Rotina GETINFO", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
            ' Rethrowing lets TBLClientes_Click stop before INJECTINFO runs on incomplete data.
            Throw
        Finally
            If dr IsNot Nothing AndAlso Not dr.IsClosed Then dr.Close()
            If cn IsNot Nothing Then cn.SqlCloseConnection()
        End Try
    End Sub
    Private Sub INJECTINFO()
        Dim cn As New cSQL
        Try
            ' If GETINFO found no rows, myAuxRotina is Nothing and UBound raises. The Catch
            ' below then logs the error and ends the run, and the label keeps its last text.
            For myCounter = 1 To UBound(myAuxRotina)
                ' Connection settings are applied on every pass because each successful insert
                ' closes the connection below.
                cn.SetSQLServer(Principal.PP.DataSource, _
                          Principal.PP.Database, _
                          Principal.PP.UserName, _
                          Principal.PP.Password, _
                          Principal.PP.IntegratedSecurity)
                If InStr(myAuxRotina(myCounter).myNome, "'", CompareMethod.Text) > 0 Then
                    ' The doubling is written back into the array entry, so the stored name
                    ' changes along with the INSERT text.
                    myAuxRotina(myCounter).myNome = Replace(myAuxRotina(myCounter).myNome, "'", "''")
                End If
                ' sSql is not declared in this method; it refers to a variable outside it, not to
                ' GETINFO's local.
                sSql = "INSERT INTO CLIEMAILSIMPORT(ID_CLIENTE, NOME, ID_PASTA) VALUES (" & myAuxRotina(myCounter).myIdCliente & ",'" + myAuxRotina(myCounter).myNome + "'," & myAuxRotina(myCounter).myIdPasta & ")"
                cn.JExecuteSQL(sSql, True, False)
                ' A failed insert is logged with its SQL, and the loop goes on to the next row
                ' without closing or updating the label.
                If cn.ErrorDescription <> "" Then
                    M_Log.ProcessError("WinForm_CriaRules - Tab Rotina", 0, cn.ErrorDescription, sSql, True, Trim(GetLoginUtilizador))
                Else
                    cn.SqlCloseConnection()
                    ' Shows progress as the current row over the total, for example 3/10.
                    LBLProcessa.Text = "a processar - INJECTINFO - " & myCounter & "/" & UBound(myAuxRotina)
                    LBLProcessa.Refresh()
                End If
            Next
            ' The end marker appears only when the loop finishes without an exception.
            LBLProcessa.Text = "a processar - INJECTINFO - FIM"
            LBLProcessa.Refresh()
        Catch ex As Exception
            M_Log.ProcessError("WinForm_CriaRules - Tab Rotina INJECTINFO", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        End Try
    End Sub

    Private Sub BTN_LeGravaAssuntoEmails_Click(sender As Object, e As EventArgs) Handles BTN_LeGravaAssuntoEmails.Click
        Try
            ' Any error from LeEmails is logged here and not shown to the user.
            LeEmails()
        Catch ex As Exception
            M_Log.ProcessError("BTN_LeGravaAssuntoEmails_Click", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        End Try

    End Sub

    Private Sub BTN_RelacaoEmails2Clientes_Click(sender As Object, e As EventArgs) Handles BTN_RelacaoEmails2Clientes.Click
        ' The order matters: exact first-and-last-name matching runs first, and the looser
        ' matching then handles what it left unmatched.
        Try
            'efectua relação Primeiro + último nome
            RelacaoEmails2ClientesFirstLastName()
            'caso não encontre uma relacao efectua uma ligação mais leve
            RelacaoEmails2Clientes()
            ' The label is updated only when both matching routines return without an exception.
            LBLProcessa.Text = "terminou rotina RelacaoEmails2Clientes "
            LBLProcessa.Refresh()
        Catch ex As Exception
            M_Log.ProcessError("BTN_RelacaoEmails2Clientes_Click", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        End Try
    End Sub

    Private Sub BTN_GravaEmails_Click(sender As Object, e As EventArgs) Handles BTN_GravaEmails.Click
        Try
            GravaEmails()
            ' The confirmation appears only if GravaEmails returns normally. An exception is only
            ' logged.
            MsgBox("Terminou Rotina", MsgBoxStyle.Information)
        Catch ex As Exception
            M_Log.ProcessError("BTN_GravaEmails_Click", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        End Try
    End Sub


End Class
