' Keeps a chain of selection combos on this form consistent. Choosing a folder in cmbPastas
' reloads the task and process combos, and choosing a process reloads the acts combo. A task and
' an act exclude each other, so picking one clears the other. The sort combos refill the client,
' folder and process lists in the chosen order. ResultadoPesquisa sets the combos to the ids held
' in myIDCLIENTE, myIDPASTA and myIDPROC, reading the owning or parent client from the database.
' All handlers share the *_ItemSelected fields, OrdenaItem and the isFormLoading guard.
Imports MileVex.ValdeRia
Imports MileVex.ValdeRiaLog

Partial Public Class WinForm_ClassificarEmail
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Clears the three dependent combos before anything is loaded, so tasks, processes or acts
    ''' from the previous folder never stay on screen when the new folder has none.
    ''' </summary>
    Private Sub cmbPastas_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbPastas.SelectedIndexChanged
        cmbTarefas.Items.Clear()
        cmbTarefas.SelectedIndex = -1
        cmbTarefas.Text = String.Empty
        cmbTarefas.Refresh()

        cmbProcessos.Items.Clear()
        cmbProcessos.Refresh()
        cmbProcessos.Text = String.Empty
        cmbProcessos.Refresh()

        cmbActos.Items.Clear()
        cmbActos.SelectedIndex = -1
        cmbActos.Text = String.Empty
        cmbActos.Refresh()

        ' All four ids go back to 0 first, so when there is no selection or an exception occurs
        ' they read as nothing chosen.
        Pas_ItemSelected = 0
        Tar_ItemSelected = 0
        Proc_ItemSelected = 0
        Act_ItemSelected = 0

        Try
            ' The wait cursor followed by DoEvents lets the cursor repaint before the loads, which
            ' may be slow.
            Cursor.Current = Cursors.WaitCursor
            Application.DoEvents()
            If cmbPastas.SelectedItem IsNot Nothing Then
                toolTip1.Show(cmbPastas.SelectedItem.ToString(), cmbPastas)
                ' A Value of 0 or less skips both loads, which leaves the dependent combos empty
                ' with their Enabled state unchanged.
                Pas_ItemSelected = CType(cmbPastas.SelectedItem, ValueDescriptionPair).Value

                If Pas_ItemSelected > 0 Then

                    ' The combo and its find button are enabled only when CarregaTarefas returns
                    ' True; a False result disables both.
                    If CarregaTarefas(cmbTarefas, Pas_ItemSelected, 0) Then
                        cmbTarefas.Enabled = True
                        butFindTarefas.Enabled = True
                    Else
                        cmbTarefas.Enabled = False
                        butFindTarefas.Enabled = False
                    End If

                    OrdenaCombos(cmbOrdenaProcessos)
                    If CarregaProcessos(cmbProcessos, Pas_ItemSelected, False, True, eIncluiHistoric) Then
                        cmbProcessos.Enabled = True
                        cmbOrdenaProcessos.Enabled = True
                    Else
                        cmbProcessos.Enabled = False
                        cmbOrdenaProcessos.Enabled = False
                    End If
                End If
                ' These fade and delay settings are set after Show, so the first tooltip shown
                ' here does not use them.
                toolTip1.UseFading = True
                toolTip1.AutomaticDelay = 100
            End If
            Cursor.Current = Cursors.Default
            Application.DoEvents()
        Catch ex As Exception
            ' The error is logged with the user's login, and cmdClassificar is re-enabled so the
            ' user can still go on; the dependent combos stay cleared.
            M_Log.ProcessError("cmbPastas_SelectedIndexChanged WinForm_ClassificarEmail", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
            cmdClassificar.Enabled = True
            Cursor.Current = Cursors.Default
            Application.DoEvents()
        End Try
    End Sub

    '12Set2013
    Private Sub cmbProcessos_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbProcessos.SelectedIndexChanged
        ' Same pattern as the folder handler, one level lower: only the acts depend on the
        ' process.
        Proc_ItemSelected = 0
        Act_ItemSelected = 0

        cmbActos.Items.Clear()
        cmbActos.SelectedIndex = -1
        cmbActos.Text = String.Empty
        cmbActos.Refresh()
        Try
            Cursor.Current = Cursors.WaitCursor
            Application.DoEvents()
            If cmbProcessos.SelectedItem IsNot Nothing Then
                toolTip1.Show(cmbProcessos.SelectedItem.ToString(), cmbProcessos)
                Proc_ItemSelected = CType(cmbProcessos.SelectedItem, ValueDescriptionPair).Value
                If Proc_ItemSelected > 0 Then
                    ' The third argument is 1 here, while the task load in the folder handler
                    ' passes 0.
                    If CarregaActos(cmbActos, Proc_ItemSelected, 1) Then
                        cmbActos.Enabled = True
                        ButFindActos.Enabled = True
                    Else
                        cmbActos.Enabled = False
                        ButFindActos.Enabled = False
                    End If
                End If
                toolTip1.UseFading = True
                toolTip1.AutomaticDelay = 100
            End If
            Cursor.Current = Cursors.Default
            Application.DoEvents()
        Catch ex As Exception
            M_Log.ProcessError("cmbProcessos_SelectedIndexChanged WinForm_ClassificarEmail", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
            cmdClassificar.Enabled = True
            Cursor.Current = Cursors.Default
            Application.DoEvents()
        End Try
    End Sub

    Private Sub cmbTarefas_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbTarefas.SelectedIndexChanged
        Try
            ' cmdClassificar is enabled on every change, even when the selected id turns out to be
            ' 0.
            cmdClassificar.Enabled = True
            Tar_ItemSelected = 0
            Tar_ItemSelected = CType(cmbTarefas.SelectedItem, ValueDescriptionPair).Value
            If Tar_ItemSelected > 0 Then
                ' A task and an act exclude each other: a positive task id clears Act_ItemSelected
                ' and deselects cmbActos, which can raise cmbActos_SelectedIndexChanged in turn.
                Act_ItemSelected = 0
                cmbActos.SelectedIndex = -1
                ' The display text is kept alongside the id in Tar_ItemSelected.
                myTarefaChoice = cmbTarefas.SelectedItem.ToString

                cmdClassificar.Enabled = True
            End If
        Catch ex As Exception
            M_Log.ProcessError("WinForm_ClassificarEmail_cmbTarefas_SelectedIndexChanged ", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        End Try
    End Sub

    Private Sub cmbActos_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbActos.SelectedIndexChanged
        Try
            cmdClassificar.Enabled = True
            Act_ItemSelected = 0
            Act_ItemSelected = CType(cmbActos.SelectedItem, ValueDescriptionPair).Value
            If Act_ItemSelected > 0 Then
                ' Mirrors the task handler: a positive act id clears the task choice.
                Tar_ItemSelected = 0
                cmbTarefas.SelectedIndex = -1
                myActoChoice = cmbActos.SelectedItem.ToString
                cmdClassificar.Enabled = True
            End If
        Catch ex As Exception
            M_Log.ProcessError("WinForm_ClassificarEmail_cmbActos_SelectedIndexChanged ", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        End Try
    End Sub

    '
    ' ORDENACAO DOS ELEMENTOS NA COMBO DOS CLIENTES 
    '
    Private Sub cmbOrdenaClientes_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbOrdenaClientes.SelectedIndexChanged
        ' Skips the refill while the form is still filling its combos.
        If isFormLoading Then Exit Sub

        Try

            ' The current CMBADV value and CMBQuem index are read before the refill and passed to
            ' Fill_cmbClientes as its last two arguments.
            Dim myIDADV As Long = CMBADV.Items(CMBADV.SelectedIndex).value
            Dim myNQUEM As Integer = CMBQuem.SelectedIndex

            ' Only the exact text "Por Nome" gives OrdenaItem 0; any other item gives 1.
            If cmbOrdenaClientes.SelectedItem.ToString = "Por Nome" _
         Then OrdenaItem = 0 Else OrdenaItem = 1

            Cursor.Current = Cursors.WaitCursor
            Application.DoEvents()

            Dim myIDCli As Long = 0
            ' The selected client id is saved before Fill_cmbClientes repopulates the list, so the
            ' selection can be restored afterwards.
            If cmbClientes.SelectedItem IsNot Nothing Then myIDCli = CType(cmbClientes.SelectedItem, ValueDescriptionPair).Value

            Fill_cmbClientes(cmbClientes, 0, 0, OrdenaItem, eIncluiHistoric, myIDADV, myNQUEM)

            ' The fallback index is OrdenaItem itself. With no previous client and "Por Nome"
            ' chosen, index 0 is selected. If client 57 sits at position 12 after the refill,
            ' index 12 is selected.
            Dim myIndex As Integer = OrdenaItem
            For i As Integer = 0 To cmbClientes.Items.Count - 1
                If myIDCli > 0 AndAlso CType(cmbClientes.Items(i), ValueDescriptionPair).Value = myIDCli Then
                    myIndex = i
                    Exit For
                End If
            Next
            cmbClientes.SelectedIndex = myIndex

        Catch ex As Exception
            M_Log.ProcessError("WinForm_ClassificarEmail_cmbOrdenaClientes_SelectedIndexChanged ", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        End Try
        ' The cursor is reset outside the Try, so it runs on both success and failure.
        Cursor.Current = Cursors.Default
        Application.DoEvents()

    End Sub
    '
    ' ORDENACAO DOS ELEMENTOS NA COMBO DAS PASTAS 
    '
    Private Sub cmbOrdenaPastas_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbOrdenaPastas.SelectedIndexChanged
        If isFormLoading Then Exit Sub
        Try
            ' A client id from cmbPCT takes priority; cmbClientes is used only when cmbPCT yields
            ' 0.
            Cli_ItemSelected = 0

            If cmbPCT.SelectedItem.ToString <> "" Then
                Cli_ItemSelected = CType(cmbPCT.SelectedItem, ValueDescriptionPair).Value
            End If

            If Cli_ItemSelected = 0 Then Cli_ItemSelected = CType(cmbClientes.SelectedItem, ValueDescriptionPair).Value

            If cmbOrdenaPastas.SelectedItem.ToString = "Por Nome" _
 Then OrdenaItem = 0 Else OrdenaItem = 1
            Cursor.Current = Cursors.WaitCursor
            Application.DoEvents()
            ' OrdenaItem 0 passes True, False for the two order flags, and 1 passes False, True;
            ' the fifth argument is False in both cases.
            If OrdenaItem = 0 Then
                CarregaPastas(cmbPastas, Cli_ItemSelected, True, False, False)
            Else
                CarregaPastas(cmbPastas, Cli_ItemSelected, False, True, False)
            End If
        Catch ex As Exception
            M_Log.ProcessError("WinForm_ClassificarEmail_cmbOrdenaPastas_SelectedIndexChanged", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        End Try
        Cursor.Current = Cursors.Default
        Application.DoEvents()
    End Sub
    '
    ' ORDENACAO DOS ELEMENTOS NA COMBO DOS PROCESSOS 
    '
    Private Sub cmbOrdenaProcessos_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbOrdenaProcessos.SelectedIndexChanged
        If isFormLoading Then Exit Sub
        ' A second guard: while OrdenaCombo is False, changing the order does nothing.
        If OrdenaCombo = False Then Exit Sub

        Try

            Pas_ItemSelected = 0

            Pas_ItemSelected = CType(cmbPastas.SelectedItem, ValueDescriptionPair).Value
            ' With no folder selected (id 0), the current process list is left as it is.
            If Pas_ItemSelected = 0 Then Exit Sub

            OrdenaItem = 0
            ' Unlike the client and folder sort combos, this order comes from the item's Value,
            ' not from its text.
            OrdenaItem = CType(cmbOrdenaProcessos.SelectedItem, ValueDescriptionPair).Value

            Cursor.Current = Cursors.WaitCursor
            Application.DoEvents()

            If OrdenaItem = 0 Then
                ' Passes False as the last argument, where the folder handler passes
                ' eIncluiHistoric.
                CarregaProcessos(cmbProcessos, Pas_ItemSelected, True, False, False)
            Else
                CarregaProcessos(cmbProcessos, Pas_ItemSelected, False, True, False)
            End If
        Catch ex As Exception
            M_Log.ProcessError("WinForm_ClassificarEmail_cmbOrdenaProcesos_SelectedIndexChanged ", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        End Try
        Cursor.Current = Cursors.Default
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Sets the combos in three stages from myIDCLIENTE, myIDPASTA and myIDPROC. With ECliente
    ''' True, myIDCLIENTE is selected directly in cmbClientes. Otherwise its parent (ID_PARENT) is
    ''' selected in cmbClientes and the id itself in cmbPCT.
    ''' </summary>
    Sub ResultadoPesquisa(Optional ECliente As Boolean = False)

        Dim myCli As Long
        Dim Index As Long
        Dim tSQL As String
        Dim mySQLReader As SqlClient.SqlDataReader


        ' One cSQL object serves every stage; SetSQLServer is called with PP's settings before
        ' each query.
        Dim mySQLServer As New cSQL

        If myIDCLIENTE > 0 Then

            If ECliente = False Then

                With PP
                    mySQLServer.SetSQLServer(.DataSource, .Database, .UserName, .Password, .IntegratedSecurity)
                End With

                ' vai buscar o cliente pai
                tSQL = "SELECT ID_PARENT FROM CLIENTES WHERE id_cliente=" & CStr(myIDCLIENTE)

                mySQLReader = mySQLServer.JExecuteSQL(tSQL, True, False)
                If mySQLServer.ErrorDescription <> "" Then
                    M_Log.ProcessError("ResultadoPesquisa WinForm_ClassificaEmail", 0, mySQLServer.ErrorDescription, tSQL, True, "")
                ElseIf IsNothing(mySQLReader) Then
                Else
                    ' Only the first row is used; the result of Read is not checked.
                    mySQLReader.Read()
                    myCli = 0
                    myCli = mySQLReader("ID_PARENT")
                End If
            End If

            If ECliente Then
                For Index = 0 To cmbClientes.Items.Count - 1
                    If CType(cmbClientes.Items(CInt(Index)), ValueDescriptionPair).Value = myIDCLIENTE Then
                        cmbClientes.SelectedIndex = Index
                        Exit For
                    End If
                Next
            Else
                For Index = 0 To cmbClientes.Items.Count - 1
                    ' myCli stays 0 when the lookup failed or returned no reader, so no client is
                    ' selected. For example, ID_PARENT 12 selects client 12 here, then myIDCLIENTE
                    ' is found in cmbPCT.
                    If myCli > 0 Then
                        If CType(cmbClientes.Items(CInt(Index)), ValueDescriptionPair).Value = myCli Then
                            cmbClientes.SelectedIndex = Index
                            Exit For
                        End If
                    End If
                Next

                For Index = 0 To cmbPCT.Items.Count - 1
                    If CType(cmbPCT.Items(CInt(Index)), ValueDescriptionPair).Value = myIDCLIENTE Then
                        cmbPCT.SelectedIndex = Index
                        Exit For
                    End If
                Next

            End If
        End If

        ' Folder-only case: the owning client comes from the CLIENTES–PASTAS join and is selected
        ' first; the folder loop then searches cmbPastas as it stands after that selection.
        If myIDPASTA > 0 And myIDPROC = 0 And myIDCLIENTE = 0 Then
            With PP
                mySQLServer.SetSQLServer(.DataSource, .Database, .UserName, .Password, .IntegratedSecurity)
            End With
            tSQL = "SELECT CLIENTES.ID_CLIENTE AS C_IDCLIENTE, CLIENTES.CONTENCIOSO AS C_CONTENCIOSO " & _
                    " FROM CLIENTES INNER JOIN PASTAS ON CLIENTES.ID_CLIENTE=PASTAS.ID_CLIENTE" & _
                    " WHERE (ID_PASTA=" & CStr(myIDPASTA) & ")"

            mySQLReader = mySQLServer.JExecuteSQL(tSQL, True, False)
            If mySQLServer.ErrorDescription <> "" Then
                M_Log.ProcessError("WinForm_ClassificaEmail_ResultadoPesquisa ", 0, mySQLServer.ErrorDescription, tSQL, True, Trim(GetLoginUtilizador))
            ElseIf IsNothing(mySQLReader) Then
            Else
                mySQLReader.Read()
                myCli = 0
                ' C_CONTENCIOSO is selected in the query but only C_IDCLIENTE is read.
                myCli = CLng(mySQLReader("C_IDCLIENTE"))

                For Index = 0 To cmbClientes.Items.Count - 1
                    If CType(cmbClientes.Items(CInt(Index)), ValueDescriptionPair).Value = myCli Then
                        cmbClientes.SelectedIndex = Index
                        Exit For
                    End If
                Next
            End If

            For Index = 0 To cmbPastas.Items.Count - 1
                If CType(cmbPastas.Items(CInt(Index)), ValueDescriptionPair).Value = myIDPASTA Then
                    cmbPastas.SelectedIndex = Index
                    Exit For
                End If
            Next
        Else
            ' Reached when a process or client id is also set, or when no folder id is set; only
            ' the folder itself is selected here.
            If myIDPASTA > 0 Then
                For Index = 0 To cmbPastas.Items.Count - 1
                    If CType(cmbPastas.Items(CInt(Index)), ValueDescriptionPair).Value = myIDPASTA Then
                        cmbPastas.SelectedIndex = Index
                        Exit For
                    End If
                Next
            End If
        End If

        ' Process stage: needs both ids. It reselects the folder's owning client, then the folder,
        ' then the process.
        If myIDPROC > 0 And myIDPASTA > 0 Then
            Try
                With PP
                    mySQLServer.SetSQLServer(.DataSource, .Database, .UserName, .Password, .IntegratedSecurity)
                End With
                tSQL = "SELECT CLIENTES.ID_CLIENTE AS C_IDCLIENTE, CLIENTES.CONTENCIOSO AS C_CONTENCIOSO " & _
                        " FROM CLIENTES INNER JOIN PASTAS ON CLIENTES.ID_CLIENTE=PASTAS.ID_CLIENTE" & _
                        " WHERE (ID_PASTA=" & CStr(myIDPASTA) & ")"

                mySQLReader = mySQLServer.JExecuteSQL(tSQL, True, False)
                If mySQLServer.ErrorDescription <> "" Then
                    M_Log.ProcessError("WinForm_ClassificaEmail_ResultadoPesquisa ", 0, mySQLServer.ErrorDescription, tSQL, True, Trim(GetLoginUtilizador))
                ElseIf IsNothing(mySQLReader) Then
                Else
                    mySQLReader.Read()
                    myCli = 0
                    myCli = CLng(mySQLReader("C_IDCLIENTE"))

                    For Index = 0 To cmbClientes.Items.Count - 1
                        If CType(cmbClientes.Items(CInt(Index)), ValueDescriptionPair).Value = myCli Then
                            cmbClientes.SelectedIndex = Index
                            Exit For
                        End If
                    Next

                End If

            Catch ex As Exception
                M_Log.ProcessError("WinForm_ClassificaEmail_ResultadoPesquisa ", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
            Finally
                ' Closes the connection used by the lookups on this path; the other paths close it
                ' at the end of the Sub.
                mySQLServer.SqlCloseConnection()
                ' With mySQLServer set to Nothing here, the cleanup at the end of the Sub is
                ' skipped on this path.
                mySQLServer = Nothing
                mySQLReader = Nothing
                mySQL = ""
            End Try

            ' Selecting the folder raises cmbPastas_SelectedIndexChanged, which clears
            ' cmbProcessos and reloads it through CarregaProcessos, so the process search must run
            ' after this loop.
            For Index = 0 To cmbPastas.Items.Count - 1
                If CType(cmbPastas.Items(CInt(Index)), ValueDescriptionPair).Value = myIDPASTA Then
                    cmbPastas.SelectedIndex = Index
                    Exit For
                End If
            Next

            For Index = 0 To cmbProcessos.Items.Count - 1
                If CType(cmbProcessos.Items(CInt(Index)), ValueDescriptionPair).Value = myIDPROC Then
                    cmbProcessos.SelectedIndex = Index
                    Exit For
                End If
            Next
        End If

        ' Closes an open reader and the connection for the paths that did not pass through the
        ' process stage's Finally.
        If mySQLServer IsNot Nothing Then
            If mySQLReader IsNot Nothing AndAlso Not mySQLReader.IsClosed Then mySQLReader.Close()
            mySQLServer.SqlCloseConnection()
        End If

    End Sub

    Private Sub cmdPesquisar_Click(sender As Object, e As EventArgs) Handles cmdPesquisar.Click
        ' The search form is shown non-modally and given a reference to this form through
        ' SetForm_ClassificarEmail.
        Dim myForm_PESQ As New WinForm_Pesquisa1
        myForm_PESQ.SetForm_ClassificarEmail(Me)
        myForm_PESQ.Show()
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs)
        ' Dispose closes and releases the form; DoEvents then lets pending window messages run.
        Me.Dispose()
        Application.DoEvents()
    End Sub

    Private Sub cmdCancelar_Click(sender As Object, e As EventArgs) Handles cmdCancelar.Click

        ' Cancelling disposes the form the same way, with no further action.
        Me.Dispose()
        Application.DoEvents()
    End Sub
End Class
