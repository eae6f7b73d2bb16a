''' <summary>
''' Runs a tabbed wizard that assembles a batch of injunções: Requerente picks client, sub-client
''' and mandatário, Requerido picks opposing parties or intervenient types, Injunções lists matching
''' processes, Preview validates them in a tree, and Exportação keeps or deletes the XML file
''' written from M_Base.Data2Export. Next buttons reset the target tab, and Next and Back both store
''' it in ActualTabControlSelected, while tab clicks snap back to it. Process ids come from the grid
''' when frmSelfSelect is True, otherwise from frmListaProcessos, and are kept in ListaProcIds.
''' Started flags mute event handlers while tabs are refilled in code.
''' </summary>
Public Class frmMain

    ''' <summary>
    ''' Validation list window for the Preview tab. MenuItemErrosValidacao_Click creates it on
    ''' demand. It is closed and set to Nothing before the tree is rebuilt, before export, on Back
    ''' from Preview and on dispose, so the next open starts a fresh instance.
    ''' </summary>
    Public frmWarningsErrors As frmListaWarnings

    ''' <summary>
    ''' Each Started flag is False while its tab is refilled in code and True afterwards.
    ''' TabRequerenteStarted and TabRequeridoStarted are tested by the radio and combo handlers, so
    ''' the Checked and SelectedIndex changes made during a reset do not re-run queries or flip
    ''' group boxes.
    ''' </summary>
    Private TabRequerenteStarted As Boolean
    Private TabRequeridoStarted As Boolean
    Private TabInjuncoesStarted As Boolean
    Private TabPreviewStarted As Boolean
    Private TabExportacaoStarted As Boolean

    'Lista de Processos a Procesar -> Para resposta da contagem dos processos e procura da info a exportar
    Private ListaProcIds() As Long

    ''' <summary>
    ''' The only tab the user may stay on. The button handlers set it right after changing
    ''' SelectedTab, and every tab Click handler switches back to it, so moving between tabs happens
    ''' only through the Next and Back buttons. frmMain_Load starts it at TabPageRequerente.
    ''' </summary>
    Private ActualTabControlSelected As TabPage

    ''' <summary>
    ''' Client chosen by the caller. It, frmSelfSelect and frmListaProcessos are read from
    ''' frmMain_Load onward, so they must be set before the form loads. Zero or a negative value
    ''' leaves the Requerente combos unselected.
    ''' </summary>
    Public frmIdCliente As Long
    ''' <summary>
    ''' Comma-separated process ids, for example "12,15,20". In self-select mode
    ''' Fill_ListaProcIdsFromGrid rebuilds it from the grid; otherwise it is the caller's list. An
    ''' empty string means no process filter in the Requerido queries, and it blocks moving to
    ''' Preview when not self-selecting.
    ''' </summary>
    Public frmListaProcessos As String
    ''' <summary>
    ''' When True, gbRequerente is enabled and processes are picked in the Injunções grid. When
    ''' False, the requerente group boxes are locked, the client comes from frmIdCliente, the
    ''' Injunções tab is skipped and processes come from frmListaProcessos.
    ''' </summary>
    Public frmSelfSelect As Boolean

    ''' <summary>
    ''' True while Find_RecordsInjuncoes fills GridInjuncoes, so labCtr_Click and
    ''' GridInjuncoes_UserDeletedRow leave the counter alone until the fill finishes. The Finally
    ''' there resets it even on error.
    ''' </summary>
    Private FillingGridInjuncoes As Boolean

    ''' <summary>
    ''' Returns "Id - NUMERO - NOME" for a client, with NUMERO trimmed and NOME passed through
    ''' M_DBFunctions.Get_StringCifra. Each of these returns an empty string: an Id of zero or less,
    ''' a missing row, a database error (shown in a message box) or an exception (logged).
    ''' </summary>
    Private Function Get_IdNomeCliente(Id As Long) As String
        Dim JSql As String
        Dim JReader As SqlClient.SqlDataReader
        Dim JDB As cSQL

        JDB = New cSQL
        Get_IdNomeCliente = ""

        Try
            If Id > 0 Then
                Dim Numero As String = ""

                JDB.jdbConnectionString = M_Base._ConnectionString
                JSql = "SELECT NUMERO, NOME FROM CLIENTES INNER JOIN PESSOAS ON CLIENTES.ID_PESSOA = PESSOAS.ID_PESSOA WHERE "
                JSql += "ID_CLIENTE = " & Id
                JReader = JDB.JExecuteSQL(JSql, True, False)

                If JDB.ErrorNumber = 0 Then
                    If JReader.HasRows Then
                        JReader.Read()

                        Numero = Trim(JReader("NUMERO"))

                        ' For Id 42 and NUMERO " C7 ", the result starts "42 - C7 - ".
                        Get_IdNomeCliente = Id & " - " & Numero & " - " & M_DBFunctions.Get_StringCifra(JReader("NOME"))
                    End If
                    JDB.JEndExecuteSQL(JReader)
                Else
                    MsgBox("Erro : " & JDB.ErrorNumber & " - " & JDB.ErrorDescription, MsgBoxStyle.Critical, "Atenção")
                End If

                JDB.SqlCloseConnection()
            End If

        Catch ex As Exception
            M_Log.ProcessError("Get_IdNomeCliente", ex.ToString)
        Finally
            JDB = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Loads the three Requerente combos, then sets radio buttons, group boxes and selections from
    ''' frmSelfSelect and frmIdCliente. It runs from frmMain_Load with TabRequerenteStarted False,
    ''' so the combo SelectedIndexChanged handlers do nothing here. For that reason each branch
    ''' below calls Fill_ListaCmbSubCliente and Set_cmbAdvMandatario itself. Returns True only when
    ''' every step completes; an exception is logged and leaves False.
    ''' </summary>
    Private Function Reset_SepRequerente() As Boolean
        Dim JSql As String
        Dim JReader As SqlClient.SqlDataReader
        Dim JDB As cSQL

        JDB = New cSQL
        Try
            Reset_SepRequerente = False

            JSql = "SELECT ID_CLIENTE, NUMERO, NOME FROM CLIENTES INNER JOIN PESSOAS ON CLIENTES.ID_PESSOA = PESSOAS.ID_PESSOA WHERE CLIENTES.CONTENCIOSO = 0 ORDER BY ID_CLIENTE"
            M_DBFunctions.Fill_cmbFromSQLCommand(JSql, cmbCliente, " ")
            ' Index 0 is selected right after each fill. Each combo must therefore hold at least
            ' one item, or the assignment throws into the Catch.
            cmbCliente.SelectedIndex = 0

            JSql = "SELECT ID_CLIENTE, NUMERO, NOME FROM CLIENTES INNER JOIN PESSOAS ON CLIENTES.ID_PESSOA = PESSOAS.ID_PESSOA WHERE CLIENTES.CONTENCIOSO = -1 "
            M_DBFunctions.Fill_cmbFromSQLCommand(JSql, cmbSubCliente, " ")
            cmbSubCliente.SelectedIndex = 0

            'Mandatários
            JSql = "SELECT ID_ADV, INICIAIS, NOME FROM ADV INNER JOIN PESSOAS ON ADV.ID_PESSOA = PESSOAS.ID_PESSOA WHERE INACTIVO = 0 "
            M_DBFunctions.Fill_cmbFromSQLCommand(JSql, cmbAdvRequerente, " ")
            cmbAdvRequerente.SelectedIndex = 0

            'Reset de Requerente
            rbRequerente1.Checked = True
            rbRequerente2.Checked = False

            ' In both modes gbCliente starts disabled. It becomes enabled only through
            ' rbRequerente_CheckedChanged once the form has loaded, so the rbRequerente2 check
            ' made below during load leaves it disabled.
            If frmSelfSelect Then
                gbRequerente.Enabled = True
                gbCliente.Enabled = False
            Else
                gbRequerente.Enabled = False
                gbCliente.Enabled = False

                ' Only a positive frmIdCliente is looked up. For example, -5 passes the first test
                ' but not the second, so nothing is preselected and rbRequerente1 stays checked.
                If frmIdCliente <> 0 Then
                    If frmIdCliente > 0 Then
                        rbRequerente1.Checked = False
                        rbRequerente2.Checked = True

                        JDB.jdbConnectionString = M_Base._ConnectionString

                        JSql = "SELECT CONTENCIOSO, ID_PARENT FROM CLIENTES WHERE ID_CLIENTE = " & frmIdCliente
                        JReader = JDB.JExecuteSQL(JSql, True, False)

                        If JDB.ErrorNumber = 0 Then
                            If JReader.HasRows Then
                                JReader.Read()

                                ' The client's CONTENCIOSO and ID_PARENT decide where it is
                                ' placed. CONTENCIOSO 1 with no parent selects it in
                                ' cmbSubCliente. CONTENCIOSO 1 with a parent selects the parent in
                                ' cmbCliente, reloads cmbSubCliente for that parent and selects
                                ' the client there. CONTENCIOSO 0 selects it in cmbCliente. Any
                                ' other value leaves the combos as loaded. Each branch then picks
                                ' the mandatário.
                                If JReader("CONTENCIOSO") = 1 And JReader("ID_PARENT") = 0 Then
                                    cmbSubCliente.SelectedIndex = M_DBFunctions.Get_cmbIndexFrom(frmIdCliente, cmbSubCliente)
                                    '------------------------------------------------------
                                    'Código para preencher o novo item criado : MANDATÁRIO
                                    '------------------------------------------------------
                                    Set_cmbAdvMandatario()
                                ElseIf JReader("CONTENCIOSO") = 1 And JReader("ID_PARENT") > 0 Then
                                    cmbCliente.SelectedIndex = M_DBFunctions.Get_cmbIndexFrom(JReader("ID_PARENT"), cmbCliente)
                                    '------------------------------------------------------
                                    'Código para preencher o novo item criado : MANDATÁRIO
                                    '------------------------------------------------------
                                    Fill_ListaCmbSubCliente()
                                    cmbSubCliente.SelectedIndex = M_DBFunctions.Get_cmbIndexFrom(frmIdCliente, cmbSubCliente)
                                    Set_cmbAdvMandatario()

                                ElseIf JReader("CONTENCIOSO") = 0 Then
                                    cmbCliente.SelectedIndex = M_DBFunctions.Get_cmbIndexFrom(frmIdCliente, cmbCliente)
                                    '------------------------------------------------------
                                    'Código para preencher o novo item criado : MANDATÁRIO
                                    '------------------------------------------------------
                                    Set_cmbAdvMandatario()
                                End If
                            End If
                            JDB.JEndExecuteSQL(JReader)
                        Else
                            MsgBox("Erro : " & JDB.ErrorNumber & " - " & JDB.ErrorDescription, MsgBoxStyle.Critical, "Atenção")
                        End If

                        JDB.SqlCloseConnection()
                    End If
                End If
            End If

            Reset_SepRequerente = True
        Catch ex As Exception
            M_Log.ProcessError("Reset_SepRequerente", ex.ToString)
        Finally
            JDB = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Both requerente radio handlers follow the pattern used by most handlers here. They show the
    ''' wait cursor and disable TabControlInjuncoes during the work, then restore both in Finally so
    ''' an exception cannot leave the form locked.
    ''' </summary>
    Private Sub rbRequerente1_CheckedChanged(sender As Object, e As EventArgs) Handles rbRequerente1.CheckedChanged
        Try
            Me.Cursor = Cursors.WaitCursor
            TabControlInjuncoes.Enabled = False

            rbRequerente_CheckedChanged(sender)

        Catch ex As Exception
            M_Log.ProcessError("rbRequerente1_CheckedChanged", ex.ToString)
        Finally
            Me.Cursor = Cursors.Default
            TabControlInjuncoes.Enabled = True
        End Try
    End Sub

    Private Sub rbRequerente2_CheckedChanged(sender As Object, e As EventArgs) Handles rbRequerente2.CheckedChanged
        Try
            Me.Cursor = Cursors.WaitCursor
            TabControlInjuncoes.Enabled = False

            rbRequerente_CheckedChanged(sender)

        Catch ex As Exception
            M_Log.ProcessError("rbRequerente2_CheckedChanged", ex.ToString)
        Finally
            Me.Cursor = Cursors.Default
            TabControlInjuncoes.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Enables gbCliente for rbRequerente2 and disables it for rbRequerente1, matching on the
    ''' sender's Name at run time. Does nothing until TabRequerenteStarted is True, so the Checked
    ''' values set during Reset_SepRequerente leave the group boxes as that method set them.
    ''' </summary>
    Private Sub rbRequerente_CheckedChanged(sender As Object)
        If TabRequerenteStarted Then
            Try
                If sender.name = "rbRequerente1" Then
                    gbCliente.Enabled = False
                ElseIf sender.name = "rbRequerente2" Then
                    gbCliente.Enabled = True
                End If

            Catch ex As Exception
                M_Log.ProcessError("rbRequerente_CheckedChanged", ex.ToString)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Returns the ID_ADV stored on a client. It returns 0 when the row is missing, ID_ADV is NULL,
    ''' the query reports an error or an exception is logged. Set_cmbAdvMandatario treats 0 as a cue
    ''' to try the other client.
    ''' </summary>
    Private Function Get_AdvIdFromIdCliente(IdCliente As Long) As Long
        Dim JSql As String
        Dim JReader As SqlClient.SqlDataReader
        Dim JDB As cSQL

        JDB = New cSQL
        Get_AdvIdFromIdCliente = 0

        Try
            JDB.jdbConnectionString = M_Base._ConnectionString
            JSql = "SELECT ID_ADV FROM CLIENTES WHERE ID_CLIENTE = " & IdCliente
            JReader = JDB.JExecuteSQL(JSql, True, False)

            If JDB.ErrorNumber = 0 Then
                If JReader.HasRows Then
                    JReader.Read()

                    If Not IsDBNull(JReader("ID_ADV")) Then
                        Get_AdvIdFromIdCliente = JReader("ID_ADV")
                    End If
                End If
                JDB.JEndExecuteSQL(JReader)
            Else
                MsgBox("Erro : " & JDB.ErrorNumber & " - " & JDB.ErrorDescription, MsgBoxStyle.Critical, "Atenção")
            End If

            JDB.SqlCloseConnection()

        Catch ex As Exception
            M_Log.ProcessError("Get_AdvIdFromIdCliente", ex.ToString)
        Finally
            JDB = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Opens the entity search for advogados and selects the returned id in cmbAdvRequerente
    ''' through Get_cmbIndexFrom. The search form is disposed in Finally whatever the outcome.
    ''' </summary>
    Private Sub butGoFindMandatario_Click(sender As Object, e As EventArgs) Handles butGoFindMandatario.Click
        Dim ObjFindEntityFrm As frmFindEntidade

        ObjFindEntityFrm = New frmFindEntidade

        Try
            Me.Cursor = Cursors.WaitCursor
            TabControlInjuncoes.Enabled = False

            cmbAdvRequerente.SelectedIndex = M_DBFunctions.Get_cmbIndexFrom(ObjFindEntityFrm.Go_FindEntidade(frmFindEntidade.eTipoEntidade.te_Advogado, 0), cmbAdvRequerente)

        Catch ex As Exception
            M_Log.ProcessError("butGoFindMandatario_Click", ex.ToString)
        Finally
            ObjFindEntityFrm.Dispose()
            ObjFindEntityFrm = Nothing

            Me.Cursor = Cursors.Default
            TabControlInjuncoes.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Refills the Requerido tab: cmbPartesContrarias with CONTENCIOSO 1 clients that own
    ''' processes, the requerido radio state, and clbTiposIntervenientes with intervenient types.
    ''' butRequerenteNext_Click calls it with TabRequeridoStarted False, so the Checked changes here
    ''' do not run rbRequerido_CheckedChanged. PBProgress steps 1 to 3 and goes back to 0 in
    ''' Finally.
    ''' </summary>
    Private Function Reset_SepRequeridos() As Boolean
        Dim JSql As String

        Try
            Reset_SepRequeridos = False
            'Reset de Requeridos
            PBProgress.Maximum = 3
            PBProgress.Value = 1

            JSql = "SELECT CLIENTES.ID_CLIENTE, PESSOAS.NOME FROM CLIENTES INNER JOIN PESSOAS ON CLIENTES.ID_PESSOA = PESSOAS.ID_PESSOA INNER JOIN PASTAS ON CLIENTES.ID_CLIENTE = PASTAS.ID_CLIENTE INNER JOIN [PROC] ON PASTAS.ID_PASTA = [PROC].ID_PASTA WHERE CLIENTES.CONTENCIOSO = 1 "

            ' The parent filter follows the Requerente tab. With rbRequerente2 and client 40
            ' selected, only children of 40 are listed. With rbRequerente1, only clients without a
            ' parent are listed. With rbRequerente2 and no client id above 0, no parent filter is
            ' added.
            If cmbCliente.SelectedItem.IdValue > 0 And rbRequerente2.Checked = True Then
                JSql += " AND ID_PARENT = " & cmbCliente.SelectedItem.IdValue
            ElseIf rbRequerente1.Checked = True Then
                JSql += " AND ID_PARENT = 0"
            End If

            ' When a process list exists, only parties whose folders hold one of those processes
            ' are offered. Get_ListaProcessosSQL turns every entry into a number first.
            If frmListaProcessos <> "" Then
                JSql += " AND [PROC].ID_PROC IN (" & Get_ListaProcessosSQL() & ")"
            End If

            M_DBFunctions.Fill_cmbFromSQLCommand(JSql, cmbPartesContrarias, "-- todos --")
            cmbPartesContrarias.SelectedIndex = 0
            PBProgress.Value = 2
            '-----------------------------------------------------
            rbRequeridos1.Checked = True
            rbRequeridos1.Enabled = True
            rbRequeridos2.Checked = False
            gbIntervenientes.Enabled = False

            ' With rbRequerente2 and a sub-client chosen, the requeridos must be intervenients.
            ' rbRequeridos2 is forced on and rbRequeridos1 is disabled so the user cannot switch
            ' back.
            If cmbSubCliente.SelectedIndex >= 0 Then
                If rbRequerente2.Checked = True And cmbSubCliente.SelectedItem.IdValue > 0 Then
                    rbRequeridos1.Checked = False
                    rbRequeridos1.Enabled = False
                    rbRequeridos2.Checked = True

                    gbIntervenientes.Enabled = True
                End If
            End If

            JSql = "SELECT T_INTER.ID_T_INTER, T_INTER.DES FROM T_INTER "

            ' Without a process list, or in self-select mode, every type in T_INTER is listed.
            ' With a list, types are joined through the folder link table R_PASTAS_I or the
            ' process link table R_PROC_I, following rbIntervPasta/rbIntervProcesso, and limited
            ' to the listed processes.
            If Not frmSelfSelect Then
                If frmListaProcessos <> "" Then
                    If rbIntervPasta.Checked Then
                        JSql += " INNER JOIN INTER ON T_INTER.ID_T_INTER = INTER.ID_T_INTER INNER JOIN R_PASTAS_I ON INTER.ID_INTER = R_PASTAS_I.ID_INTER "
                        JSql += "INNER JOIN PASTAS ON R_PASTAS_I.ID_PASTA = PASTAS.ID_PASTA INNER JOIN [PROC] ON PASTAS.ID_PASTA = [PROC].ID_PASTA WHERE [PROC].ID_PROC IN (" & Get_ListaProcessosSQL() & ")"
                    ElseIf rbIntervProcesso.Checked Then
                        JSql += " INNER JOIN INTER ON T_INTER.ID_T_INTER = INTER.ID_T_INTER INNER JOIN R_PROC_I ON INTER.ID_INTER = R_PROC_I.ID_INTER "
                        JSql += "INNER JOIN [PROC] ON R_PROC_I.ID_PROC = [PROC].ID_PROC WHERE [PROC].ID_PROC IN (" & Get_ListaProcessosSQL() & ")"
                    End If

                    ' GROUP BY collapses repeats when several processes share a type;
                    ' rbIntervenientes_CheckChanged gets the same result with SELECT DISTINCT. It
                    ' is appended even when neither radio is checked, which still gives a valid
                    ' query over T_INTER alone.
                    JSql += " GROUP BY T_INTER.ID_T_INTER, T_INTER.DES"
                End If
            End If

            M_DBFunctions.Fill_cmbFromSQLCommand(JSql, clbTiposIntervenientes, "")

            cmbPartesContrarias.SelectedIndex = 0
            PBProgress.Value = 3

            Reset_SepRequeridos = True
        Catch ex As Exception
            M_Log.ProcessError("Reset_SepRequeridos", ex.ToString)
        Finally
            PBProgress.Value = 0
        End Try
    End Function

    ''' <summary>
    ''' Switches the requeridos between parties and intervenients. rbRequeridos1 enables
    ''' gbParteContraria and disables gbIntervenientes; rbRequeridos2 does the reverse. Callers
    ''' reach it only when TabRequeridoStarted is True.
    ''' </summary>
    Private Sub rbRequerido_CheckedChanged(sender As Object)
        Try
            If sender.name = "rbRequeridos1" Then
                gbIntervenientes.Enabled = False
                gbParteContraria.Enabled = True
            ElseIf sender.name = "rbRequeridos2" Then
                gbIntervenientes.Enabled = True
                gbParteContraria.Enabled = False
            End If
        Catch ex As Exception
            M_Log.ProcessError("rbRequerido_CheckedChanged", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Any change of rbRequeridos2 also reloads the intervenient types, so the list matches the
    ''' current rbIntervPasta/rbIntervProcesso choice.
    ''' </summary>
    Private Sub rbRequeridos2_CheckedChanged(sender As Object, e As EventArgs) Handles rbRequeridos2.CheckedChanged
        Try
            Me.Cursor = Cursors.WaitCursor
            TabControlInjuncoes.Enabled = False

            If TabRequeridoStarted Then
                rbRequerido_CheckedChanged(sender)
                rbIntervenientes_CheckChanged()
            End If
        Catch ex As Exception
            M_Log.ProcessError("rbRequeridos2_CheckedChanged", ex.ToString)
        Finally
            Me.Cursor = Cursors.Default
            TabControlInjuncoes.Enabled = True
        End Try
    End Sub

    Private Sub rbRequeridos1_CheckedChanged(sender As Object, e As EventArgs) Handles rbRequeridos1.CheckedChanged
        Try
            Me.Cursor = Cursors.WaitCursor
            TabControlInjuncoes.Enabled = False

            If TabRequeridoStarted Then
                rbRequerido_CheckedChanged(sender)
            End If
        Catch ex As Exception
            M_Log.ProcessError("rbRequeridos1_CheckedChanged", ex.ToString)
        Finally
            Me.Cursor = Cursors.Default
            TabControlInjuncoes.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Searches opposing parties scoped by the selected main client's IdValue and selects the
    ''' returned id in cmbPartesContrarias. If cmbCliente has no selected item, SelectedItem is
    ''' Nothing and the call throws into the Catch.
    ''' </summary>
    Private Sub ButGoFindClienteRequerido_Click(sender As Object, e As EventArgs) Handles ButGoFindPContrRequerido.Click
        Dim ObjFindEntityFrm As frmFindEntidade

        ObjFindEntityFrm = New frmFindEntidade

        Try
            Me.Cursor = Cursors.WaitCursor
            TabControlInjuncoes.Enabled = False

            cmbPartesContrarias.SelectedIndex = M_DBFunctions.Get_cmbIndexFrom(ObjFindEntityFrm.Go_FindEntidade(frmFindEntidade.eTipoEntidade.te_ParteContraria, cmbCliente.SelectedItem.IdValue), cmbPartesContrarias)

        Catch ex As Exception
            M_Log.ProcessError("butGoFindCliente_Click", ex.ToString)
        Finally
            ObjFindEntityFrm.Dispose()
            ObjFindEntityFrm = Nothing

            Me.Cursor = Cursors.Default
            TabControlInjuncoes.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Reloads clbTiposIntervenientes with the same filter as Reset_SepRequeridos. It uses DISTINCT
    ''' and passes "(Sem Tipo definido)" where that method passes an empty string. It is skipped
    ''' while TabRequeridoStarted is False, and exceptions are swallowed without logging.
    ''' </summary>
    Private Function rbIntervenientes_CheckChanged() As Boolean
        Dim JSql As String

        Try
            If TabRequeridoStarted Then
                JSql = "SELECT DISTINCT T_INTER.ID_T_INTER, T_INTER.DES FROM T_INTER "

                If Not frmSelfSelect Then
                    If frmListaProcessos <> "" Then
                        If rbIntervPasta.Checked Then
                            JSql += " INNER JOIN INTER ON T_INTER.ID_T_INTER = INTER.ID_T_INTER INNER JOIN R_PASTAS_I ON INTER.ID_INTER = R_PASTAS_I.ID_INTER "
                            JSql += "INNER JOIN PASTAS ON R_PASTAS_I.ID_PASTA = PASTAS.ID_PASTA INNER JOIN [PROC] ON PASTAS.ID_PASTA = [PROC].ID_PASTA WHERE [PROC].ID_PROC IN (" & Get_ListaProcessosSQL() & ")"
                        ElseIf rbIntervProcesso.Checked Then
                            JSql += " INNER JOIN INTER ON T_INTER.ID_T_INTER = INTER.ID_T_INTER INNER JOIN R_PROC_I ON INTER.ID_INTER = R_PROC_I.ID_INTER "
                            JSql += "INNER JOIN [PROC] ON R_PROC_I.ID_PROC = [PROC].ID_PROC WHERE [PROC].ID_PROC IN (" & Get_ListaProcessosSQL() & ")"
                        End If
                    End If
                End If

                M_DBFunctions.Fill_cmbFromSQLCommand(JSql, clbTiposIntervenientes, "(Sem Tipo definido)")
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Changing the source between folder and process intervenients reloads the type list.
    ''' rbIntervenientes_CheckChanged ignores the call until the Requerido tab has been started.
    ''' </summary>
    Private Sub rbIntervPasta_CheckedChanged(sender As Object, e As EventArgs) Handles rbIntervPasta.CheckedChanged
        Try
            Me.Cursor = Cursors.WaitCursor
            TabControlInjuncoes.Enabled = False

            rbIntervenientes_CheckChanged()

        Catch ex As Exception
            M_Log.ProcessError("rbIntervPasta_CheckedChanged", ex.ToString)
        Finally
            Me.Cursor = Cursors.Default
            TabControlInjuncoes.Enabled = True
        End Try
    End Sub

    Private Sub rbIntervProcesso_CheckedChanged(sender As Object, e As EventArgs) Handles rbIntervProcesso.CheckedChanged
        Try
            Me.Cursor = Cursors.WaitCursor
            TabControlInjuncoes.Enabled = False

            rbIntervenientes_CheckChanged()

        Catch ex As Exception
            M_Log.ProcessError("rbIntervProcesso_CheckedChanged", ex.ToString)
        Finally
            Me.Cursor = Cursors.Default
            TabControlInjuncoes.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Loads the injunção state combo, selects its first entry and fills the grid through
    ''' Find_RecordsInjuncoes, stepping PBProgress 1 to 3. It is called from butRequeridosNext_Click
    ''' in self-select mode and from the reset button.
    ''' </summary>
    Private Function Reset_SepInjuncoes() As Boolean
        Dim JSql As String

        Try
            Reset_SepInjuncoes = False
            PBProgress.Maximum = 3
            PBProgress.Value = 1


            JSql = "SELECT ID_T_INJUNCAOESTADO,DES FROM T_INJUNCAOESTADO"

            M_DBFunctions.Fill_cmbFromSQLCommand(JSql, cmbInjuncaoEstado, " ")
            cmbInjuncaoEstado.SelectedIndex = 0
            PBProgress.Value = 2

            Find_RecordsInjuncoes()
            PBProgress.Value = 3

            Reset_SepInjuncoes = True
        Catch ex As Exception
            M_Log.ProcessError("Reset_SepInjuncoes", ex.ToString)
        Finally
            PBProgress.Value = 0
        End Try
    End Function

    ''' <summary>
    ''' Builds a process query from the Requerente, Requerido and state choices, copies ID, NUMERO
    ''' and DESCRICAO into a new DataTable and binds it to GridInjuncoes. labCtr shows "0" during
    ''' the fill and the row count after it. On a database error a message is shown and the grid is
    ''' bound to the empty table.
    ''' </summary>
    Private Function Find_RecordsInjuncoes() As Boolean
        Dim JSql As String
        Dim JReader As SqlClient.SqlDataReader
        Dim JDB As cSQL
        Dim JDT As DataTable
        Dim RowX As DataRow

        Dim ProcCtr As Long

        Dim aCliId As Long

        JDB = New cSQL
        JDT = New DataTable

        Try
            FillingGridInjuncoes = True
            labCtr.Text = "0"

            ProcCtr = 0

            JDT.Columns.Clear()
            JDT.Columns.Add("ID")
            JDT.Columns.Add("NUMERO")
            JDT.Columns.Add("DESCRICAO")

            JSql = "SELECT [PROC].ID_PROC as ID_PROC, [PROC].NUMERO as NUMERO, [PROC].DES as DES FROM [PROC] INNER JOIN PASTAS ON [PROC].ID_PASTA = PASTAS.ID_PASTA "
            JSql += "INNER JOIN CLIENTES ON PASTAS.ID_CLIENTE = CLIENTES.ID_CLIENTE WHERE [PROC].ID_PROC IN (SELECT ID_PROC FROM CONTENCIOSO) "
            ' A selected state IdValue of 0 or less adds nothing, so processes in every state are
            ' listed.
            JSql += IIf(cmbInjuncaoEstado.SelectedItem.IdValue > 0, "AND [PROC].ID_PROC IN (SELECT ID_PROC FROM R_PROC_TINJUNCAOESTADO WHERE ID_T_INJUNCAOESTADO = " & cmbInjuncaoEstado.SelectedItem.IdValue & " ) ", "")
            JSql += "AND " & "[PROC].ID_PROC NOT IN (SELECT ID_PROC FROM R_PROC_TINJUNCAONAOEXPORTAR WHERE ID_T_INJUNCAONAOEXPORTAR <> 0) "

            ' rbRequerente1 restricts to top-level CONTENCIOSO 1 clients. rbRequerente2 with
            ' rbRequeridos1 restricts to children of the selected client. In both cases, a chosen
            ' opposing party with IdValue above 0 narrows the result to that one client.
            ' rbRequerente1 with rbRequeridos2 adds no further client filter.
            If rbRequerente1.Checked = True Then
                JSql += " AND CLIENTES.CONTENCIOSO = 1 AND CLIENTES.ID_PARENT = 0 "
                If rbRequeridos1.Checked = True Then
                    If cmbPartesContrarias.SelectedItem.IdValue > 0 Then
                        JSql += " AND CLIENTES.ID_CLIENTE = " & cmbPartesContrarias.SelectedItem.IdValue & " "
                    End If
                End If
            ElseIf rbRequerente2.Checked = True Then
                If rbRequeridos1.Checked = True Then
                    JSql += " AND CLIENTES.CONTENCIOSO = 1 AND CLIENTES.ID_PARENT = " & cmbCliente.SelectedItem.IdValue & " "
                    If cmbPartesContrarias.SelectedItem.IdValue > 0 Then
                        JSql += " AND CLIENTES.ID_CLIENTE = " & cmbPartesContrarias.SelectedItem.IdValue & " "
                    End If
                ElseIf rbRequeridos2.Checked = True Then
                    ' The sub-client wins when chosen: client 40 with sub-client 0 gives aCliId
                    ' 40, and with sub-client 57 gives 57. Processes of that client or of its
                    ' children pass, but only those whose own CONTENCIOSO is 1.
                    aCliId = cmbCliente.SelectedItem.IdValue
                    If cmbSubCliente.SelectedItem.IdValue > 0 Then
                        aCliId = cmbSubCliente.SelectedItem.IdValue
                    End If
                    JSql += " AND (CLIENTES.ID_CLIENTE = " & aCliId & " OR CLIENTES.ID_PARENT = " & aCliId & ") AND  [PROC].CONTENCIOSO = 1"
                End If
            End If

            JDB.jdbConnectionString = M_Base._ConnectionString
            JReader = JDB.JExecuteSQL(JSql, True, False)

            If JDB.ErrorNumber = 0 Then

                Do While JReader.Read()

                    RowX = JDT.NewRow()

                    RowX("ID") = JReader("ID_PROC")
                    ' Trim needs a string, so a NULL NUMERO or DES throws here, and the Catch
                    ' skips binding the grid for that search.
                    RowX("NUMERO") = Trim(JReader("NUMERO"))
                    RowX("DESCRICAO") = Trim(JReader("DES"))

                    JDT.Rows.Add(RowX)

                    ProcCtr += 1

                    ' DoEvents lets the window repaint and handle queued messages between rows.
                    ' Callers disable TabControlInjuncoes beforehand.
                    Application.DoEvents()
                Loop

                JDB.JEndExecuteSQL(JReader)
            Else
                MsgBox("Erro : " & JDB.ErrorNumber & " - " & JDB.ErrorDescription, MsgBoxStyle.Critical, "Atenção")
            End If

            JDB.SqlCloseConnection()

            ' The grid is rebound to a fresh table on each search, so rows the user deleted
            ' earlier come back.
            GridInjuncoes.DataSource = JDT

            GridInjuncoes.MultiSelect = False
            GridInjuncoes.AllowDrop = False
            GridInjuncoes.AllowUserToAddRows = False
            GridInjuncoes.EditMode = DataGridViewEditMode.EditProgrammatically
            GridInjuncoes.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            GridInjuncoes.RowHeadersVisible = False

            ' Column 0 holds ID_PROC, which Fill_ListaProcIdsFromGrid reads by position, so the
            ' column order added above must not change. Edits are programmatic only, and ID and
            ' NUMERO are also read-only.
            GridInjuncoes.Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            GridInjuncoes.Columns(0).ReadOnly = True
            GridInjuncoes.Columns(1).ReadOnly = True
            GridInjuncoes.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

            GridInjuncoes.AllowUserToResizeRows = False
            GridInjuncoes.StandardTab = True

            GridInjuncoes.Refresh()

            labCtr.Text = ProcCtr

        Catch ex As Exception
            M_Log.ProcessError("Find_RecordsInjuncoes", ex.ToString)
        Finally
            FillingGridInjuncoes = False

            JDT = Nothing
            JDB = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Re-runs the grid search with the current filters. Unlike butResetInjuncoes_Click, it does
    ''' not reload the state combo.
    ''' </summary>
    Private Sub butProcurar_Click(sender As Object, e As EventArgs) Handles butProcurar.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            TabControlInjuncoes.Enabled = False
            Find_RecordsInjuncoes()
        Catch ex As Exception
            M_Log.ProcessError("butProcurar_Click", ex.ToString)
        Finally
            Me.Cursor = Cursors.Default
            TabControlInjuncoes.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' A tab-page click snaps the control back to ActualTabControlSelected. The other TabPage and
    ''' TabControl Click handlers below do the same.
    ''' </summary>
    Private Sub TabPageInjuncoes_Click(sender As Object, e As EventArgs) Handles TabPageInjuncoes.Click
        TabControlInjuncoes.SelectedTab = ActualTabControlSelected
    End Sub

    ''' <summary>
    ''' Needs at least one grid row. It builds the preview, which takes the ids from the grid in
    ''' self-select mode, and then moves to the Preview tab.
    ''' </summary>
    Private Sub butInjuncoesNext_Click(sender As Object, e As EventArgs) Handles butInjuncoesNext.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            TabControlInjuncoes.Enabled = False

            If GridInjuncoes.RowCount > 0 Then
                Reset_SepPreview(True)

                TabControlInjuncoes.SelectedTab = TabPagePreview
                ActualTabControlSelected = TabControlInjuncoes.SelectedTab
            Else
                MsgBox("Não existem processos selecionados!", MsgBoxStyle.Exclamation, "Atenção")
            End If

        Catch ex As Exception
            M_Log.ProcessError("butInjuncoesNext_Click", ex.ToString)
        Finally
            Me.Cursor = Cursors.Default
            TabControlInjuncoes.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Returns to the Requerido tab without resetting it, so earlier choices stay.
    ''' </summary>
    Private Sub butInjuncoesBack_Click(sender As Object, e As EventArgs) Handles butInjuncoesBack.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            TabControlInjuncoes.Enabled = False

            TabControlInjuncoes.SelectedTab = TabPageRequerido
            ActualTabControlSelected = TabControlInjuncoes.SelectedTab

        Catch ex As Exception
            M_Log.ProcessError("butInjuncoesBack_Click", ex.ToString)
        Finally
            Me.Cursor = Cursors.Default
            TabControlInjuncoes.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the state combo and re-runs the search.
    ''' </summary>
    Private Sub butResetInjuncoes_Click(sender As Object, e As EventArgs) Handles butResetInjuncoes.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            TabControlInjuncoes.Enabled = False

            Reset_SepInjuncoes()
        Catch ex As Exception
            M_Log.ProcessError("butResetInjuncoes_Click", ex.ToString)
        Finally
            Me.Cursor = Cursors.Default
            TabControlInjuncoes.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Records a generated export. After calling M_AUXFunctions.Go_SaveAsFile, it checks that the
    ''' file exists under M_Base._DocPath, takes the next ID_FICHEIRO and writes the
    ''' INJUNCAOEXPORTACAO header. For each injunção it then writes the process link, the state row
    ''' and the requerido links. Each failed write shows a numbered message and raises CtrErro
    ''' without stopping. Returns True once any injunção was reached, even with CtrErro above 0.
    ''' </summary>
    Private Function Go_ExportOK() As Boolean
        Dim JOpcoesImp As clsMilevexDBStore

        JOpcoesImp = New clsMilevexDBStore

        Try
            ' Maximum is 6 plus one step per listed process. With 3 processes,
            ' UBound(ListaProcIds) is 3 and Maximum is 9; values run 1 to 4 before the loop, reach
            ' 7 after three injunções and 8 at the end.
            PBProgress.Maximum = 6 + UBound(ListaProcIds)
            PBProgress.Value = 1

            Go_ExportOK = False

            Dim Ficheiro_copiado_OK As Boolean = False
            Dim CtrErro As Long = 0

            ' The flag depends only on both text boxes holding text; the Go_SaveAsFile result does
            ' not change it.
            If txtOrigFilePath.Text <> "" And Trim(txtOrigFileName.Text) <> "" Then
                If M_AUXFunctions.Go_SaveAsFile(M_Base._DocPath & txtOrigFilePath.Text & txtOrigFileName.Text, ".xml", "injun", "xml|*.xml") <> "" Then

                End If
                Ficheiro_copiado_OK = True
            Else
                MsgBox("Ficheiro gerado não identificado!", MsgBoxStyle.Exclamation, "Atenção")
            End If

            PBProgress.Value = 2

            Dim NextChave As Long
            Dim ChaveInjunctionExp As Long

            If Ficheiro_copiado_OK Then
                ' The flag is cleared here and set back to True only inside the injunção loop. A
                ' Data2Export with no entries from index 1 up therefore returns False and shows
                ' the terminal error message, even though the header record may have been written.
                Ficheiro_copiado_OK = False

                If IO.File.Exists(M_Base._DocPath & txtOrigFilePath.Text & txtOrigFileName.Text) Then
                    PBProgress.Value = 3

                    Dim JRefreshCtl As cSQL
                    Dim i, k As Long

                    JRefreshCtl = New cSQL

                    JRefreshCtl.jdbConnectionString = M_Base._ConnectionString
                    ' If NextChave is 0 or less, the export stops before any record is written and
                    ' counts as error (5).
                    NextChave = JRefreshCtl.JGetNextValue("INJUNCAOEXPORTACAO", "ID_FICHEIRO")
                    JRefreshCtl.SqlCloseConnection()

                    PBProgress.Value = 4
                    If NextChave > 0 Then
                        ' The header stores today's date as yyyy-MM-dd, the relative path and file
                        ' name, frmIdCliente, and the Id (not IdValue) of the selected mandatário
                        ' from GetComboArrayID. A return of 0 or less stops the export as error
                        ' (1).
                        ChaveInjunctionExp = JOpcoesImp.GravarINJUNCAOEXPORTACAO(NextChave, 0, Format(Now(), "yyyy-MM-dd"), txtOrigFilePath.Text, txtOrigFileName.Text, 0, frmIdCliente, GetComboArrayID(cmbAdvRequerente))
                        If ChaveInjunctionExp > 0 Then

                            ' Injunções and their Requeridos arrays are read from index 1, so slot
                            ' 0 of each is not exported.
                            For i = 1 To UBound(M_Base.Data2Export.Injuncoes)
                                PBProgress.Value = PBProgress.Value + 1
                                Ficheiro_copiado_OK = True

                                If JOpcoesImp.GravarR_PROC_INJUNCAOEXPORTACAO(M_Base.Data2Export.Injuncoes(i).Id_Proc, ChaveInjunctionExp) > 0 Then
                                    ' A failed process link (2) skips the state row and requerido
                                    ' links for that injunção. A failed state row (3) is counted,
                                    ' but the links are still written.
                                    If JOpcoesImp.GravarR_PROC_TINJUNCAOESTADO(M_Base.Data2Export.Injuncoes(i).Id_Proc, ChaveInjunctionExp, 10001, Format(Now(), "yyyy-MM-dd"), 0) = 0 Then
                                        MsgBox("Erro na gravação do Estado da Injunção! (3)", MsgBoxStyle.Critical, "Atenção")
                                        CtrErro += 1
                                    End If

                                    For k = 1 To UBound(M_Base.Data2Export.Injuncoes(i).Requeridos)
                                        ' Each requerido link stores the inverted isCliente flag,
                                        ' isIntervPasta and the process id. Failures count as
                                        ' error (4).
                                        If JOpcoesImp.GravarR_INJUNCAOEXPORTACAO_REQUERIDOS(ChaveInjunctionExp, M_Base.Data2Export.Injuncoes(i).Requeridos(k).Id, Not M_Base.Data2Export.Injuncoes(i).Requeridos(k).isCliente, M_Base.Data2Export.Injuncoes(i).Requeridos(k).isIntervPasta, M_Base.Data2Export.Injuncoes(i).Id_Proc) = 0 Then
                                            MsgBox("Erro na gravação da relação da Injunção aos Requeridos! (4)", MsgBoxStyle.Critical, "Atenção")
                                            CtrErro += 1
                                        End If
                                        Application.DoEvents()
                                    Next
                                Else
                                    MsgBox("Erro na gravação da Injunção com o registo do Ficheiro de Injunções! (2)", MsgBoxStyle.Critical, "Atenção")
                                    CtrErro += 1
                                End If
                                Application.DoEvents()
                            Next
                        Else
                            MsgBox("Erro na gravação do registo do Ficheiro de Injunções! (1)", MsgBoxStyle.Critical, "Atenção")
                            CtrErro += 1
                        End If
                    Else
                        MsgBox("Erro na recolha da chave para o registo do Ficheiro de Injunções! (5)", MsgBoxStyle.Critical, "Atenção")
                        CtrErro += 1
                    End If
                Else
                    MsgBox("Erro na na deteção do ficheiro! (6)", MsgBoxStyle.Critical, "Atenção")
                    CtrErro += 1
                End If
            End If

            Go_ExportOK = Ficheiro_copiado_OK

            If Ficheiro_copiado_OK Then
                If CtrErro = 0 Then
                    M_Log.ProcessLog("Processo de exportação concluído com sucesso Nr. Ficheiro : " & NextChave)
                    MsgBox("Processo concluído com sucesso." & Chr(13) & Chr(10) & "A exportação vai ser terminada!", MsgBoxStyle.Information, "Atenção")
                Else
                    M_Log.ProcessLog("Processo de exportação concluído com erros Nr. Ficheiro : " & NextChave)
                    MsgBox("Detectou-se " & CtrErro & " erro(s) no processo de conclusão da exportação!" & Chr(13) & Chr(10) & "Reveja os dados criados!", MsgBoxStyle.Critical, "Atenção")
                End If
            Else
                MsgBox("Ocorreu um erro terminal no processo de conclusão da exportação!", MsgBoxStyle.Critical, "Atenção")
            End If

            PBProgress.Value = PBProgress.Value + 1
        Catch ex As Exception
            M_Log.ProcessError("Go_ExportOK", ex.ToString)
        Finally
            JOpcoesImp = Nothing

            ' Data2Export is released whatever the outcome, so a retry must rebuild it through
            ' Reset_SepPreview.
            M_Base.Data2Export = Nothing
            PBProgress.Value = 0
        End Try
    End Function

    ''' <summary>
    ''' Deletes the generated file at M_Base._DocPath plus the relative path and name shown on the
    ''' Exportação tab. Returns True only when M_Generic.Go_DeleteFile succeeds. If both text boxes
    ''' are empty, it returns False without a message.
    ''' </summary>
    Private Function Go_ExportKO() As Boolean
        Dim fFullName As String

        Try
            Go_ExportKO = False
            fFullName = M_Base._DocPath & txtOrigFilePath.Text & txtOrigFileName.Text

            If txtOrigFilePath.Text & txtOrigFileName.Text <> "" Then
                If M_Generic.Go_DeleteFile(fFullName) = True Then
                    MsgBox("Ficheiro removido com sucesso." & Chr(13) & Chr(10) & txtOrigFileName.Text, MsgBoxStyle.Information, "Atenção")
                    Go_ExportKO = True
                Else
                    MsgBox("Erro na remoção do ficheiro gerado." & Chr(13) & Chr(10) & txtOrigFileName.Text, MsgBoxStyle.Critical, "Atenção")
                End If
            End If
        Catch ex As Exception
            M_Log.ProcessError("Go_ExportKO", ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Only a True from Go_ExportOK opens the exported-data window and closes this form. A False
    ''' leaves the user on the Exportação tab.
    ''' </summary>
    Private Sub butExportOK_Click(sender As Object, e As EventArgs) Handles butExportOK.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            TabControlInjuncoes.Enabled = False

            If Go_ExportOK() Then
                Go_ManageExportedFrm()

                Me.Close()
            End If
        Catch ex As Exception
            M_Log.ProcessError("butExportOK_Click", ex.ToString)
        Finally
            Me.Cursor = Cursors.Default
            TabControlInjuncoes.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Shows a splash with three progress steps while creating frmManageExported, titles it with
    ''' the application version and shows it non-modally. Once the window is up, the splash is
    ''' hidden rather than disposed.
    ''' </summary>
    Public Function Go_ManageExportedFrm() As Boolean
        Dim frmSplsh As frmSplash
        Dim ObjManageExportedFrm As frmManageExported

        frmSplsh = New frmSplash

        Try
            frmSplsh.PBSplash.Maximum = 3
            frmSplsh.PBSplash.Value = 0
            frmSplsh.Show()
            frmSplsh.PBSplash.Value = 1
            frmSplsh.Refresh()

            frmSplsh.PBSplash.Value = 2
            frmSplsh.Refresh()

            ObjManageExportedFrm = New frmManageExported
            ObjManageExportedFrm.Text = " Injunções em Lote  - Informação exportada v" & My.Application.Info.Version.Major & "." & My.Application.Info.Version.MajorRevision & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.MinorRevision
            ObjManageExportedFrm.Show()
            frmSplsh.PBSplash.Value = 3
            frmSplsh.Refresh()

            frmSplsh.Visible = False
            frmSplsh = Nothing

            ObjManageExportedFrm.Show()

        Catch ex As Exception
            M_Log.ProcessError("Go_ManageExportedFrm", ex.ToString)
        Finally
            ObjManageExportedFrm = Nothing
            frmSplsh = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Discards a generated file. The text boxes are cleared only after a successful delete. The
    ''' preview is then rebuilt and the Preview tab selected, whether or not the delete worked.
    ''' </summary>
    Private Sub butExportKO_Click(sender As Object, e As EventArgs) Handles butExportKO.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            TabControlInjuncoes.Enabled = False

            If Go_ExportKO() Then
                txtOrigFilePath.Text = ""
                txtOrigFileName.Text = ""
            End If

            If frmSelfSelect Then
                Call Reset_SepPreview(True)
            Else
                Call Reset_SepPreview(False)
            End If

            TabControlInjuncoes.SelectedTab = TabPagePreview
            ActualTabControlSelected = TabControlInjuncoes.SelectedTab

        Catch ex As Exception
            M_Log.ProcessError("butExportKO_Click", ex.ToString)
        Finally
            Me.Cursor = Cursors.Default
            TabControlInjuncoes.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds ListaProcIds and frmListaProcessos from column 0 of every grid row. Slot 0 of
    ''' ListaProcIds stays 0 and ids start at 1: rows with ids 12 and 15 give {0, 12, 15} and
    ''' "12,15", while an empty grid gives {0} and an empty string.
    ''' </summary>
    Private Function Fill_ListaProcIdsFromGrid() As Boolean
        Try
            Dim i As Long
            Dim ctr As Long

            ctr = 0

            ReDim ListaProcIds(ctr)

            frmListaProcessos = ""

            For i = 0 To GridInjuncoes.RowCount - 1
                ctr = ctr + 1

                ReDim Preserve ListaProcIds(ctr)
                ListaProcIds(ctr) = GridInjuncoes.Rows(i).Cells(0).Value

                If i <> GridInjuncoes.RowCount - 1 Then
                    frmListaProcessos = frmListaProcessos & GridInjuncoes.Rows(i).Cells(0).Value & ","
                Else
                    frmListaProcessos = frmListaProcessos & GridInjuncoes.Rows(i).Cells(0).Value
                End If

                Application.DoEvents()
            Next
        Catch ex As Exception
            M_Log.ProcessError("Fill_ListaProcIdsFromGrid", ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Splits frmListaProcessos into ListaProcIds from index 1, converting each entry with Val.
    ''' "12,15" gives {0, 12, 15}, a non-numeric entry becomes 0, and an empty string still yields
    ''' one entry, giving {0, 0}.
    ''' </summary>
    Private Function Fill_ListaProcIdsFromParametro() As Boolean
        Try
            Dim i As Long
            Dim ctr As Long
            Dim aSplit() As String

            aSplit = Split(frmListaProcessos, ",")

            ctr = 0

            ReDim ListaProcIds(ctr)

            For i = 0 To UBound(aSplit)
                ctr = ctr + 1

                ReDim Preserve ListaProcIds(ctr)
                ListaProcIds(ctr) = Val(aSplit(i))

                Application.DoEvents()
            Next
        Catch ex As Exception
            M_Log.ProcessError("Fill_ListaProcIdsFromGrid", ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds the list for an IN (...) clause with every entry forced through Val and CLng, so "
    ''' 15" becomes 15 and "abc" becomes 0. For example, "12, 15,abc" returns "12,15,0". Callers use
    ''' it only when frmListaProcessos is not empty.
    ''' </summary>
    Private Function Get_ListaProcessosSQL() As String
        Dim aSplit() As String = Split(frmListaProcessos, ",")
        Dim aIds(UBound(aSplit)) As String

        For i As Integer = 0 To UBound(aSplit)
            aIds(i) = CStr(CLng(Val(aSplit(i))))
        Next

        Return String.Join(",", aIds)
    End Function

    ''' <summary>
    ''' Builds the Preview tab in a fixed order. First Iniciar_FrmOpcoesImportacao runs on a new
    ''' frmOpcoesExportacao. Then the ids are refreshed, from the grid when frmSelfSelect is True
    ''' and otherwise from frmListaProcessos. Next DB2Memory_TaxaJusticaInj runs, M_Base.Data2Export
    ''' is filled, M_Base.Fill_InfoValidator runs and Fill_TreePreview draws the tree. The error and
    ''' warning counts are read only after the tree is drawn.
    ''' </summary>
    Private Function Reset_SepPreview(FillFromGrid As Boolean) As Boolean
        Dim ObjOpcoesExpo As frmOpcoesExportacao
        Dim aError As Long

        ObjOpcoesExpo = New frmOpcoesExportacao

        Try
            Reset_SepPreview = False

            PBProgress.Maximum = 5
            PBProgress.Value = 1
            ObjOpcoesExpo.Iniciar_FrmOpcoesImportacao()

            If frmSelfSelect Then
                Fill_ListaProcIdsFromGrid()
            Else
                Fill_ListaProcIdsFromParametro()
            End If

            PBProgress.Value = 2

            M_JUtilFunctions.DB2Memory_TaxaJusticaInj()

            'Preenchimento da estrutura a exportar
            Fill_Data2ExportStructure()
            ' Maximum is set to 5 again after the structure fill, so the remaining steps count
            ' against five.
            PBProgress.Maximum = 5

            PBProgress.Value = 3

            'Validação do Preenchimento Mínimo necessário
            M_Base.Fill_InfoValidator()

            PBProgress.Value = 4

            'Visualização
            Fill_TreePreview()


            ' Both lists are appended at UBound + 1, so UBound equals the entry count when slot 0
            ' is the base. Two errors and one warning give 3, shown as "3 Avisos/Erros de
            ' Validação" in orange-red; a total of 0 hides the menu item.
            aError = UBound(M_Base.aListaErrorsExportacao) + UBound(M_Base.aListaWarningsExportacao)

            If aError > 0 Then
                MenuItemErrosValidacao.Visible = True
                MenuItemErrosValidacao.Text = aError & " Avisos/Erros de Validação"

                MenuItemErrosValidacao.ForeColor = Color.OrangeRed

            Else
                MenuItemErrosValidacao.Visible = False
                MenuItemErrosValidacao.Text = aError & " Avisos/Erros de Validação"

                MenuItemErrosValidacao.ForeColor = Color.Black

            End If
            '----------------------------------------------------
            PBProgress.Value = 5

            Reset_SepPreview = True
        Catch ex As Exception
            M_Log.ProcessError("Reset_SepPreview", ex.ToString)
        Finally
            PBProgress.Value = 0
            ObjOpcoesExpo = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Appends one entry to the error or warning list in M_Base, with its reference taken from
    ''' M_Base.TagReferenciaWarning. It then colours NodeRef red and each ancestor orange; both
    ''' kinds colour the node red. Any other type value adds no entry but still colours the nodes. A
    ''' NodeRef of Nothing raises after the entry is stored, and the exception is logged.
    ''' </summary>
    Private Function Go_ProcessInfoWarningError(Info2AddPre As String, Info2Add As String, WarningErrorInfo As String, NodeRef As TreeNode, WarningErrorTipo As M_Base.eWarningErrorTipo) As Boolean
        Dim CtrAux As Long
        Dim ParentNodeRef As TreeNode

        Try
            If WarningErrorTipo = M_Base.eWarningErrorTipo.ewet_Error Then
                CtrAux = UBound(M_Base.aListaErrorsExportacao) + 1

                ReDim Preserve M_Base.aListaErrorsExportacao(CtrAux)

                M_Base.aListaErrorsExportacao(CtrAux).WarningErro = WarningErrorInfo
                M_Base.aListaErrorsExportacao(CtrAux).Info = Info2Add
                M_Base.aListaErrorsExportacao(CtrAux).PreInfo = Info2AddPre
                M_Base.aListaErrorsExportacao(CtrAux).Referencia = M_Base.TagReferenciaWarning
                M_Base.aListaErrorsExportacao(CtrAux).WarningErrorNode = NodeRef

            ElseIf WarningErrorTipo = M_Base.eWarningErrorTipo.ewet_Warning Then
                CtrAux = UBound(M_Base.aListaWarningsExportacao) + 1

                ReDim Preserve M_Base.aListaWarningsExportacao(CtrAux)
                M_Base.aListaWarningsExportacao(CtrAux).WarningErro = WarningErrorInfo
                M_Base.aListaWarningsExportacao(CtrAux).Info = Info2Add
                M_Base.aListaWarningsExportacao(CtrAux).PreInfo = Info2AddPre
                M_Base.aListaWarningsExportacao(CtrAux).Referencia = M_Base.TagReferenciaWarning
                M_Base.aListaWarningsExportacao(CtrAux).WarningErrorNode = NodeRef

            End If

            NodeRef.ForeColor = Color.Red
            ParentNodeRef = NodeRef.Parent
            Do Until ParentNodeRef Is Nothing
                ParentNodeRef.ForeColor = Color.Orange
                ParentNodeRef = ParentNodeRef.Parent
            Loop

        Catch ex As Exception
            M_Log.ProcessError("Go_ProcessInfoWarningError", ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Adds Info2AddPre &amp; Info2Add under NodeRef when the field is mandatory or has text, tags
    ''' it with TagRef and validates it against ValidatorInfo. Returns the new node, or Nothing when
    ''' no node is added; a node removed for an optional field is still returned. Info2Add is ByRef,
    ''' so clearing a removed optional value also clears the caller's variable.
    ''' </summary>
    Private Function AddNode2TreePreview(NodeRef As TreeNode, Info2AddPre As String, ByRef Info2Add As String, TagRef As String, ValidatorInfo As M_Base.sDimValidate, RemoveInfoOptionalFields As Boolean) As TreeNode
        Dim JTreeNodeX As TreeNode

        AddNode2TreePreview = Nothing

        Try
            If ValidatorInfo.MandatoryField Or Info2Add <> "" Then
                JTreeNodeX = NodeRef.Nodes.Add(Info2AddPre & Info2Add)
                AddNode2TreePreview = JTreeNodeX
                JTreeNodeX.Tag = TagRef

                ' A mandatory field is an error when empty, or when numeric with text "0" and
                ' MinVal above 0. A mandatory numeric "0" with MinVal 0 matches neither this test
                ' nor the next one, so it is kept without validation.
                If ValidatorInfo.MandatoryField And ((ValidatorInfo.Datatype <> M_Base.eDataType.edt_Numeric And Info2Add = "") Or (ValidatorInfo.Datatype = M_Base.eDataType.edt_Numeric And Info2Add = "0" And ValidatorInfo.MinVal > 0) Or (ValidatorInfo.Datatype = M_Base.eDataType.edt_Numeric And Info2Add = "")) Then
                    Go_ProcessInfoWarningError(Info2AddPre, Info2Add, "Campo Obrigatório sem Informação", JTreeNodeX, M_Base.eWarningErrorTipo.ewet_Error)
                ElseIf ValidatorInfo.MandatoryField And ((ValidatorInfo.Datatype <> M_Base.eDataType.edt_Numeric And Info2Add <> "") Or (ValidatorInfo.Datatype = M_Base.eDataType.edt_Numeric And Info2Add <> "0")) Then
                    ' A mandatory field with a value goes through M_Base.Go_ValidateInfo. A
                    ' failure records an error listing the limits, the minimum numeric length and
                    ' the space rule.
                    If M_Base.Go_ValidateInfo(Info2Add, ValidatorInfo) = False Then
                        Go_ProcessInfoWarningError(Info2AddPre, Info2Add, "Info : " & Info2Add & "[Limite Minimo : " & ValidatorInfo.MinVal & "; Limite Máximo : " & ValidatorInfo.MaxVal & "; Dimensão Numérica Minima : " & ValidatorInfo.MinNumericLenght & "; Espaços : " & ValidatorInfo.AllowSpaces & "]", JTreeNodeX, M_Base.eWarningErrorTipo.ewet_Error)
                    End If
                ElseIf ValidatorInfo.MandatoryField = False And ((ValidatorInfo.Datatype <> M_Base.eDataType.edt_Numeric And Info2Add <> "") Or (ValidatorInfo.Datatype = M_Base.eDataType.edt_Numeric And Info2Add <> "0")) Then
                    ' With RemoveInfoOptionalFields set, an optional value is dropped when
                    ' ExcluirCamposOpcionais_Todos is on. Otherwise an invalid value is dropped
                    ' under ExcluirCamposOpcionais_ValoresInvalidos, or reported as an error
                    ' without it. Without RemoveInfoOptionalFields, invalid optional values are
                    ' reported. An optional numeric "0" still gets a node but is neither validated
                    ' nor removed.
                    If RemoveInfoOptionalFields Then
                        If M_OpcoesExportacao.OpcoesExportacao.ExcluirCamposOpcionais_Todos Then
                            Info2Add = ""
                            JTreeNodeX.Remove()
                        Else
                            If M_Base.Go_ValidateInfo(Info2Add, ValidatorInfo) = False Then
                                If M_OpcoesExportacao.OpcoesExportacao.ExcluirCamposOpcionais_ValoresInvalidos Then
                                    Info2Add = ""
                                    JTreeNodeX.Remove()
                                Else
                                    Go_ProcessInfoWarningError(Info2AddPre, Info2Add, "Info : " & Info2Add & "[Limite Minimo : " & ValidatorInfo.MinVal & "; Limite Máximo : " & ValidatorInfo.MaxVal & "; Dimensão Numérica Minima : " & ValidatorInfo.MinNumericLenght & "; Espaços : " & ValidatorInfo.AllowSpaces & "]", JTreeNodeX, M_Base.eWarningErrorTipo.ewet_Error)
                                End If
                            End If
                        End If
                    ElseIf M_Base.Go_ValidateInfo(Info2Add, ValidatorInfo) = False Then
                        Go_ProcessInfoWarningError(Info2AddPre, Info2Add, "Info : " & Info2Add & "[Limite Minimo : " & ValidatorInfo.MinVal & "; Limite Máximo : " & ValidatorInfo.MaxVal & "; Dimensão Numérica Minima : " & ValidatorInfo.MinNumericLenght & "; Espaços : " & ValidatorInfo.AllowSpaces & "]", JTreeNodeX, M_Base.eWarningErrorTipo.ewet_Error)
                    End If
                End If
            End If
        Catch ex As Exception
            M_Log.ProcessError("AddNode2TreePreview", ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Requerente check for butRequerenteNext_Click. With rbRequerente2, either the sub-client or
    ''' the client must have IdValue above 0. With rbRequerente1, a COUNT over ESCRITOR with the
    ''' shown filter must be above 0. A query error shows a message and returns False, and so does
    ''' an exception.
    ''' </summary>
    Private Function Go_ValidarRequerente() As Boolean
        Dim JSql As String
        Dim JReader As SqlClient.SqlDataReader
        Dim JDB As cSQL

        JDB = New cSQL

        Try
            Go_ValidarRequerente = False

            If rbRequerente2.Checked Then
                If cmbSubCliente.SelectedItem.IdValue > 0 Or cmbCliente.SelectedItem.IdValue > 0 Then
                    Go_ValidarRequerente = True
                End If
            ElseIf rbRequerente1.Checked Then
                '-------------------------------------------------------------------------
                'Obriga a ter um "Escritório" Associado à informação a ser exportada...
                '-------------------------------------------------------------------------
                JSql = "SELECT COUNT(*) AS CTR FROM ESCRITOR WHERE NOME = 'ID_PESSOA'"
                JDB.jdbConnectionString = M_Base._ConnectionString
                JReader = JDB.JExecuteSQL(JSql, True, False)
                If JDB.ErrorNumber = 0 Then
                    JReader.Read()
                    If JReader.HasRows Then
                        If JReader.Item("CTR") > 0 Then
                            Go_ValidarRequerente = True
                        End If
                    End If
                    JDB.JEndExecuteSQL(JReader)
                Else
                    MsgBox("Erro no acesso aos dados")
                End If
                JDB.SqlCloseConnection()
                '-------------------------------------------------------------------------
            End If

        Catch ex As Exception
            M_Log.ProcessError("Go_ValidarRequerente", ex.ToString)
        Finally
            JDB = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Advances only when the requerente passes Go_ValidarRequerente and a mandatário with IdValue
    ''' above 0 is selected. Each failure shows its own message and stays on the tab.
    ''' </summary>
    Private Sub butRequerenteNext_Click(sender As Object, e As EventArgs) Handles butRequerenteNext.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            TabControlInjuncoes.Enabled = False

            If Go_ValidarRequerente() Then
                If cmbAdvRequerente.SelectedItem.IdValue > 0 Then
                    ' TabRequeridoStarted is False while Reset_SepRequeridos sets the radio
                    ' buttons, so the rbRequeridos handlers skip their work. It turns True only
                    ' after the tab is shown.
                    TabRequeridoStarted = False

                    Reset_SepRequeridos()
                    TabControlInjuncoes.SelectedTab = TabPageRequerido
                    ActualTabControlSelected = TabControlInjuncoes.SelectedTab

                    TabRequeridoStarted = True
                Else
                    MsgBox("Mandatário não selecionado!", MsgBoxStyle.Exclamation, "Atenção")
                End If
            Else
                MsgBox("Requerente não selecionado!", MsgBoxStyle.Exclamation, "Atenção")
            End If

        Catch ex As Exception
            M_Log.ProcessError("butRequerenteNext_Click", ex.ToString)
        Finally
            Me.Cursor = Cursors.Default
            TabControlInjuncoes.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Goes back to the Requerente tab without reloading it, so selections stay.
    ''' </summary>
    Private Sub butRequeridoBack_Click(sender As Object, e As EventArgs) Handles butRequeridoBack.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            TabControlInjuncoes.Enabled = False

            TabControlInjuncoes.SelectedTab = TabPageRequerente
            ActualTabControlSelected = TabControlInjuncoes.SelectedTab

        Catch ex As Exception
            M_Log.ProcessError("butRequeridoBack_Click", ex.ToString)
        Finally
            Me.Cursor = Cursors.Default
            TabControlInjuncoes.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' With rbRequeridos1, the party combo must hold more than one item. With rbRequeridos2, at
    ''' least one intervenient type must be ticked. Neither radio checked, or an exception, returns
    ''' False.
    ''' </summary>
    Private Function Go_ValidarRequeridos() As Boolean
        Try
            Go_ValidarRequeridos = False

            If rbRequeridos1.Checked Then
                If cmbPartesContrarias.Items.Count > 1 Then
                    Go_ValidarRequeridos = True
                End If
            ElseIf rbRequeridos2.Checked Then
                If clbTiposIntervenientes.CheckedItems.Count <> 0 Then
                    Go_ValidarRequeridos = True
                End If
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' In self-select mode, the Injunções tab is reset and shown. Otherwise the caller's process
    ''' list goes straight to the preview, and an empty frmListaProcessos stops with a message.
    ''' ActualTabControlSelected is updated in both cases and stays on the Requerido tab when the
    ''' list is empty.
    ''' </summary>
    Private Sub butRequeridosNext_Click(sender As Object, e As EventArgs) Handles butRequeridosNext.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            TabControlInjuncoes.Enabled = False

            If Go_ValidarRequeridos() Then
                If frmSelfSelect Then
                    TabInjuncoesStarted = False

                    Reset_SepInjuncoes()
                    TabControlInjuncoes.SelectedTab = TabPageInjuncoes

                    TabInjuncoesStarted = True
                Else
                    TabPreviewStarted = False
                    If frmListaProcessos <> "" Then
                        Reset_SepPreview(False)
                        TabControlInjuncoes.SelectedTab = TabPagePreview
                        TabPreviewStarted = False
                    Else
                        MsgBox("Não existem Registos/Injunções selecionados/as para exportação!", MsgBoxStyle.Exclamation, "Atenção")
                    End If
                End If
                ActualTabControlSelected = TabControlInjuncoes.SelectedTab
            Else
                MsgBox("Requeridos não selecionados!", MsgBoxStyle.Exclamation, "Atenção")
            End If

        Catch ex As Exception
            M_Log.ProcessError("butRequeridosNext_Click", ex.ToString)
        Finally
            Me.Cursor = Cursors.Default
            TabControlInjuncoes.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Closes and releases any open validation list before going back to the Requerido tab.
    ''' </summary>
    Private Sub butPreviewBack_Click(sender As Object, e As EventArgs) Handles butPreviewBack.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            TabControlInjuncoes.Enabled = False

            If Not frmWarningsErrors Is Nothing Then
                frmWarningsErrors.Close()
                frmWarningsErrors = Nothing
            End If

            TabControlInjuncoes.SelectedTab = TabPageRequerido
            ActualTabControlSelected = TabControlInjuncoes.SelectedTab

        Catch ex As Exception
            M_Log.ProcessError("butPreviewBack_Click", ex.ToString)
        Finally
            Me.Cursor = Cursors.Default
            TabControlInjuncoes.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Writes M_Base.Data2Export to XML through ClsInjuncoesExport2XML, into a year\month folder
    ''' under M_Base._InjuncoesExportPath. On a non-blank result it stores the folder without
    ''' M_Base._DocPath in txtOrigFilePath and the name in txtOrigFileName, then opens the
    ''' Exportação tab. A blank result leaves both boxes empty and the tab unchanged.
    ''' </summary>
    Private Function Go_ExportarData() As Boolean
        Dim ClsInjuncoesExportCLSXML As MileVex.Injuncoes2XML.ClsInjuncoesExport2XML
        Dim tDestino As String
        Dim tDestinoFileName As String

        ClsInjuncoesExportCLSXML = New MileVex.Injuncoes2XML.ClsInjuncoesExport2XML

        Try
            txtOrigFilePath.Text = ""
            txtOrigFileName.Text = ""

            tDestino = M_Base._InjuncoesExportPath & Format(Now.Year, "0000") & "\" & Format(Now.Month, "00") & "\"
            ' File names are "INJU" plus the four-digit year and two digits each for month, day,
            ' hour, minute and second. Two exports in the same second therefore get the same name.
            tDestinoFileName = "INJU" & Format(Now.Year, "0000") & Format(Now.Month, "00") & Format(Now.Day, "00") & Format(Now.Hour, "00") & Format(Now.Minute, "00") & Format(Now.Second, "00") & ".xml"

            ClsInjuncoesExportCLSXML.LogPath = M_Base._LogPath
            ClsInjuncoesExportCLSXML.RemotePath = M_Base._RemotePath

            If Trim(ClsInjuncoesExportCLSXML.Go_InjuncoesExport2XML(M_Base.Data2Export, tDestino, tDestinoFileName)) <> "" Then
                ' Replace removes M_Base._DocPath from the folder; Go_ExportOK and Go_ExportKO
                ' prefix it again to rebuild the full path.
                txtOrigFilePath.Text = Replace(tDestino, M_Base._DocPath, "")
                txtOrigFileName.Text = tDestinoFileName

                TabControlInjuncoes.SelectedTab = TabPageExportacao
                ActualTabControlSelected = TabControlInjuncoes.SelectedTab
            End If

        Catch ex As Exception
            M_Log.ProcessError("butPreviewNext_Click", ex.ToString)
        Finally
            ClsInjuncoesExportCLSXML = Nothing
        End Try
    End Function

    Private Function Get_WarningsErrors2Continue() As Boolean

    End Function

    ''' <summary>
    ''' Exports only when the error list is empty (UBound 0). If there are warnings, the user is
    ''' asked to confirm, and Cancel stops. The validation list window is closed before the file is
    ''' written.
    ''' </summary>
    Private Sub butPreviewNext_Click(sender As Object, e As EventArgs) Handles butPreviewNext.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            TabControlInjuncoes.Enabled = False

            If UBound(M_Base.aListaErrorsExportacao) = 0 Then

                Dim GoExport As Boolean = True

                If UBound(M_Base.aListaWarningsExportacao) > 0 Then
                    If MsgBox("Foram detectados avisos relacionados com a informação a exportar." & Chr(13) & Chr(10) & "Deseja continuar com a exportação?", MsgBoxStyle.Question + MsgBoxStyle.OkCancel, "Atenção") = MsgBoxResult.Cancel Then
                        GoExport = False
                    End If
                End If

                If GoExport Then
                    If Not frmWarningsErrors Is Nothing Then
                        frmWarningsErrors.Close()
                        frmWarningsErrors = Nothing
                    End If

                    TabExportacaoStarted = False
                    Go_ExportarData()
                    TabExportacaoStarted = True
                End If
            Else
                MsgBox("Existe informação incompleta/incorrecta associada às injunções a exportar." & Chr(13) & Chr(10) & "Corrija os erros e volte a tentar novamente.", MsgBoxStyle.Critical, "Atenção")
            End If

        Catch ex As Exception
            M_Log.ProcessError("butPreviewNext_Click", ex.ToString)
        Finally
            Me.Cursor = Cursors.Default
            TabControlInjuncoes.Enabled = True
        End Try
    End Sub

    Private Sub TabControlInjuncoes_Click(sender As Object, e As EventArgs) Handles TabControlInjuncoes.Click
        TabControlInjuncoes.SelectedTab = ActualTabControlSelected
    End Sub

    Private Sub TabPageRequerente_Click(sender As Object, e As EventArgs) Handles TabPageRequerente.Click
        TabControlInjuncoes.SelectedTab = ActualTabControlSelected
    End Sub

    Private Sub TabPageEndExportOK_Click(sender As Object, e As EventArgs) Handles TabPageExportacao.Click
        TabControlInjuncoes.SelectedTab = ActualTabControlSelected
    End Sub

    Private Sub TabPageExporEfectuadas_Click(sender As Object, e As EventArgs)
        TabControlInjuncoes.SelectedTab = ActualTabControlSelected
    End Sub

    Private Sub TabPagePreview_Click(sender As Object, e As EventArgs) Handles TabPagePreview.Click
        TabControlInjuncoes.SelectedTab = ActualTabControlSelected
    End Sub

    Private Sub TabPageRequerido_Click(sender As Object, e As EventArgs) Handles TabPageRequerido.Click
        TabControlInjuncoes.SelectedTab = ActualTabControlSelected
    End Sub

    ''' <summary>
    ''' Closes the validation list window together with this form.
    ''' </summary>
    Private Sub frmMain_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        Try
            If Not frmWarningsErrors Is Nothing Then
                frmWarningsErrors.Close()
                frmWarningsErrors = Nothing
            End If
        Catch ex As Exception
            MsgBox("Erro (frmMain_Disposed) : " & e.ToString, MsgBoxStyle.Critical, "Atenção")
        End Try
    End Sub

    ''' <summary>
    ''' Ctrl+F opens the XML validation dialog modally; it is closed and disposed once ShowDialog
    ''' returns.
    ''' </summary>
    Private Sub frmMain_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Dim ValidateXMLFrm As frmValidateXML

        Try
            If e.Control = True And e.KeyCode = Keys.F Then
                ValidateXMLFrm = New frmValidateXML

                ValidateXMLFrm.ShowDialog()
                ValidateXMLFrm.Close()
                ValidateXMLFrm.Dispose()

            End If
        Catch ex As Exception
            MsgBox("Erro (frmMain_KeyDown) : " & e.ToString, MsgBoxStyle.Critical, "Atenção")
        End Try
    End Sub

    ''' <summary>
    ''' Fills the Requerente tab with TabRequerenteStarted False so the combo and radio handlers
    ''' skip their work. It then makes that tab current and enables the handlers.
    ''' </summary>
    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles Me.Load

        TabRequerenteStarted = False

        Reset_SepRequerente()
        ActualTabControlSelected = TabPageRequerente

        TabRequerenteStarted = True

    End Sub

    ''' <summary>
    ''' Runs the client search and selects the returned id in cmbCliente. After load, when the index
    ''' changes, cmbCliente_SelectedIndexChanged reloads the sub-clients and the mandatário.
    ''' </summary>
    Private Sub butGoFindCliente_Click(sender As Object, e As EventArgs) Handles butGoFindCliente.Click
        Dim ObjFindEntityFrm As frmFindEntidade

        ObjFindEntityFrm = New frmFindEntidade

        Try
            Me.Cursor = Cursors.WaitCursor
            TabControlInjuncoes.Enabled = False

            cmbCliente.SelectedIndex = M_DBFunctions.Get_cmbIndexFrom(ObjFindEntityFrm.Go_FindEntidade(frmFindEntidade.eTipoEntidade.te_Cliente, 0), cmbCliente)

        Catch ex As Exception
            M_Log.ProcessError("butGoFindCliente_Click", ex.ToString)
        Finally
            ObjFindEntityFrm.Dispose()
            ObjFindEntityFrm = Nothing

            Me.Cursor = Cursors.Default
            TabControlInjuncoes.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Searches opposing parties scoped by the main client and selects the result in cmbSubCliente.
    ''' After load, cmbSubCliente_SelectedIndexChanged then updates the mandatário.
    ''' </summary>
    Private Sub butGoFindPContr_Click(sender As Object, e As EventArgs) Handles butGoFindPContr.Click
        Dim ObjFindEntityFrm As frmFindEntidade

        ObjFindEntityFrm = New frmFindEntidade

        Try
            Me.Cursor = Cursors.WaitCursor
            TabControlInjuncoes.Enabled = False

            cmbSubCliente.SelectedIndex = M_DBFunctions.Get_cmbIndexFrom(ObjFindEntityFrm.Go_FindEntidade(frmFindEntidade.eTipoEntidade.te_ParteContraria, cmbCliente.SelectedItem.IdValue), cmbSubCliente)

        Catch ex As Exception
            M_Log.ProcessError("butGoFindCliente_Click", ex.ToString)
        Finally
            ObjFindEntityFrm.Dispose()
            ObjFindEntityFrm = Nothing

            Me.Cursor = Cursors.Default
            TabControlInjuncoes.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Reloads cmbSubCliente with CONTENCIOSO 1 clients whose ID_PARENT is the selected client's
    ''' IdValue, or 0 when no client is selected, and selects entry 0. Exceptions are swallowed and
    ''' leave False.
    ''' </summary>
    Private Function Fill_ListaCmbSubCliente() As Boolean
        Dim JSql As String

        Try
            Fill_ListaCmbSubCliente = False

            JSql = "SELECT ID_CLIENTE, NUMERO, NOME FROM CLIENTES INNER JOIN PESSOAS ON CLIENTES.ID_PESSOA = PESSOAS.ID_PESSOA WHERE CLIENTES.CONTENCIOSO = 1 "

            If cmbCliente.SelectedIndex >= 0 Then
                JSql += "AND CLIENTES.ID_PARENT = " & cmbCliente.SelectedItem.IdValue
            Else
                JSql += "AND CLIENTES.ID_PARENT = 0"
            End If

            M_DBFunctions.Fill_cmbFromSQLCommand(JSql, cmbSubCliente, " ")
            cmbSubCliente.SelectedIndex = 0

            Fill_ListaCmbSubCliente = True
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Selects the mandatário in cmbAdvRequerente, using the sub-client's ID_ADV when it is above 0
    ''' and otherwise the client's. Sub-client 57 with no advogado and client 40 with advogado 3
    ''' give 3. If neither has one, 0 is looked up.
    ''' </summary>
    Private Function Set_cmbAdvMandatario() As Boolean
        Dim JIdCliente As Long

        Try
            Set_cmbAdvMandatario = False

            If cmbSubCliente.SelectedIndex >= 0 Then
                JIdCliente = Get_AdvIdFromIdCliente(cmbSubCliente.SelectedItem.IdValue)
            End If

            If cmbCliente.SelectedIndex >= 0 And JIdCliente = 0 Then
                JIdCliente = Get_AdvIdFromIdCliente(cmbCliente.SelectedItem.IdValue)
            End If

            cmbAdvRequerente.SelectedIndex = M_DBFunctions.Get_cmbIndexFrom(JIdCliente, cmbAdvRequerente)

            Set_cmbAdvMandatario = True
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Runs the same two steps as cmbCliente_SelectedIndexChanged, without the TabRequerenteStarted
    ''' check.
    ''' </summary>
    Private Function Go_cmbClienteChanged() As Boolean
        Try
            Call Fill_ListaCmbSubCliente()

            Call Set_cmbAdvMandatario()

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' After load, a new client reloads its sub-clients and re-picks the mandatário.
    ''' Fill_ListaCmbSubCliente sets cmbSubCliente to index 0, which can also fire
    ''' cmbSubCliente_SelectedIndexChanged.
    ''' </summary>
    Private Sub cmbCliente_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbCliente.SelectedIndexChanged
        If TabRequerenteStarted Then

            Call Fill_ListaCmbSubCliente()

            Call Set_cmbAdvMandatario()

        End If
    End Sub

    ''' <summary>
    ''' After load, a sub-client change re-picks the mandatário.
    ''' </summary>
    Private Sub cmbSubCliente_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbSubCliente.SelectedIndexChanged
        If TabRequerenteStarted Then

            Call Set_cmbAdvMandatario()

        End If
    End Sub

    ''' <summary>
    ''' Returns the Id of the selected cItemData, or 0 when nothing is selected or the cast fails,
    ''' since the exception is swallowed. GetComboArrayValue and GetComboArrayDescription do the
    ''' same for IdValue and Desc.
    ''' </summary>
    Public Function GetComboArrayID(theCombo As ComboBox) As Long
        GetComboArrayID = 0
        Try
            If theCombo.SelectedIndex >= 0 Then
                GetComboArrayID = CType(theCombo.Items(theCombo.SelectedIndex), cItemData).Id
            End If
        Catch ex As Exception

        End Try
    End Function

    Public Function GetComboArrayValue(theCombo As ComboBox) As Long
        GetComboArrayValue = 0
        Try
            If theCombo.SelectedIndex >= 0 Then
                GetComboArrayValue = CType(theCombo.Items(theCombo.SelectedIndex), cItemData).IdValue
            End If
        Catch ex As Exception

        End Try
    End Function
    Public Function GetComboArrayDescription(theCombo As ComboBox) As String
        GetComboArrayDescription = ""
        Try
            If theCombo.SelectedIndex >= 0 Then
                GetComboArrayDescription = CType(theCombo.Items(theCombo.SelectedIndex), cItemData).Desc
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Closes the validation list, then rebuilds the preview tree, error lists and counts from the
    ''' current data.
    ''' </summary>
    Private Sub MenuItemActualizarArvore_Click(sender As Object, e As EventArgs) Handles MenuItemActualizarArvore.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            TabControlInjuncoes.Enabled = False

            If Not frmWarningsErrors Is Nothing Then
                frmWarningsErrors.Close()
                frmWarningsErrors = Nothing
            End If

            Reset_SepPreview(False)
        Catch ex As Exception
            M_Log.ProcessError("MenuItemActualizarArvore_Click", ex.ToString)
        Finally
            Me.Cursor = Cursors.Default
            TabControlInjuncoes.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Opens the person editor for the selected tree node. The node Tag is split on "|", and tokens
    ''' starting with PES, TPO and PRO give the person id, entity type and process id:
    ''' "PES15|TPO2|PRO88" gives 15, 2 and 88. Without a PES value above 0, only a message is shown.
    ''' A later token of the same kind overwrites an earlier one.
    ''' </summary>
    Private Sub MenuItemEditEntidade_Click(sender As Object, e As EventArgs) Handles MenuItemEditEntidade.Click
        Dim ObjPessoaInfoFrm As frmPessoaInfo
        Dim aTag() As String
        Dim dIdPessoa As Long
        Dim eTipo As M_Base.eTipoEntidade
        Dim dIdProc As Long

        ObjPessoaInfoFrm = New frmPessoaInfo

        Try
            Me.Cursor = Cursors.WaitCursor
            TabControlInjuncoes.Enabled = False

            If Not TreeViewPreview.SelectedNode Is Nothing Then
                aTag = Split(TreeViewPreview.SelectedNode.Tag, "|")

                dIdPessoa = 0

                For i As Integer = 0 To UBound(aTag)
                    If Mid(aTag(i), 1, 3) = "PES" Then
                        dIdPessoa = Val(Replace(aTag(i), "PES", ""))
                    ElseIf Mid(aTag(i), 1, 3) = "TPO" Then
                        eTipo = Val(Replace(aTag(i), "TPO", ""))
                    ElseIf Mid(aTag(i), 1, 3) = "PRO" Then
                        dIdProc = Val(Replace(aTag(i), "PRO", ""))
                    End If
                Next

                If dIdPessoa > 0 Then
                    Call ObjPessoaInfoFrm.Go_frmPessoaInfo(dIdPessoa, dIdProc, eTipo)
                Else
                    MsgBox("Edição apenas disponível no Milevex!", MsgBoxStyle.Exclamation, "Atenção")
                End If

                TreeViewPreview.Focus()
            Else
                MsgBox("Entidade não selecionada!", MsgBoxStyle.Exclamation, "Atenção")
            End If
        Catch ex As Exception
            M_Log.ProcessError("MenuItemEditEntidade_Click", ex.ToString)
        Finally
            ObjPessoaInfoFrm.Dispose()
            ObjPessoaInfoFrm = Nothing

            Me.Cursor = Cursors.Default
            TabControlInjuncoes.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Reuses the open list window or creates one, hands it this form through FrmM, then fills it
    ''' with Go_frmListaWarnings.
    ''' </summary>
    Private Sub MenuItemErrosValidacao_Click(sender As Object, e As EventArgs) Handles MenuItemErrosValidacao.Click
        Try
            If frmWarningsErrors Is Nothing Then
                frmWarningsErrors = New frmListaWarnings
            End If
            frmWarningsErrors.FrmM = Me
            frmWarningsErrors.Go_frmListaWarnings()
        Catch ex As Exception
            M_Log.ProcessError("butGoFindCliente_Click", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Expands every node of the preview tree; an empty tree is left alone.
    ''' </summary>
    Private Sub MenuItemExpandTreeFull_Click(sender As Object, e As EventArgs) Handles MenuItemExpandTreeFull.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            TabControlInjuncoes.Enabled = False

            If TreeViewPreview.Nodes.Count > 0 Then
                TreeViewPreview.ExpandAll()
            End If

        Catch ex As Exception
            M_Log.ProcessError("MenuItemExpandTreeFull_Click", ex.ToString)
        Finally
            Me.Cursor = Cursors.Default
            TabControlInjuncoes.Enabled = True
        End Try
    End Sub

    Private Sub MenuItemExpandTreeSelected_Click(sender As Object, e As EventArgs) Handles MenuItemExpandTreeSelected.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            TabControlInjuncoes.Enabled = False

            If Not TreeViewPreview.SelectedNode Is Nothing Then
                TreeViewPreview.SelectedNode.ExpandAll()
            End If

        Catch ex As Exception
            M_Log.ProcessError("MenuItemExpandTreeSelected_Click", ex.ToString)
        Finally
            Me.Cursor = Cursors.Default
            TabControlInjuncoes.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Clicking the counter recounts GridInjuncoes unless a search is still filling it.
    ''' </summary>
    Private Sub labCtr_Click(sender As Object, e As EventArgs) Handles labCtr.Click
        Try
            If Not FillingGridInjuncoes Then
                labCtr.Text = GridInjuncoes.RowCount
            End If
        Catch ex As Exception
            MsgBox("Erro (labCtr_Click) : " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Atenção")
        End Try
    End Sub

    ''' <summary>
    ''' Keeps labCtr in step after the user deletes a row. That row is also gone from the ids
    ''' Fill_ListaProcIdsFromGrid reads.
    ''' </summary>
    Private Sub GridInjuncoes_UserDeletedRow(sender As Object, e As DataGridViewRowEventArgs) Handles GridInjuncoes.UserDeletedRow
        Try
            If Not FillingGridInjuncoes Then
                labCtr.Text = GridInjuncoes.RowCount
            End If
        Catch ex As Exception
            MsgBox("Erro (GridInjuncoes_UserDeletedRow) : " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Atenção")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the SELECT text for one row of PESSOAS_INJUNCOES, not its data. When sSQL is given,
    ''' the person id comes from ID_PESSOA in its first row; otherwise it comes from IdPessoa when
    ''' above 0. An empty string comes back when no id is found, the person has no PESSOAS_INJUNCOES
    ''' row, or a query fails.
    ''' </summary>
    Private Function Get_PessoasInjuncao_SQL(sSQL As String, Optional IdPessoa As Long = 0) As String
        Dim JSql As String
        Dim JReader As SqlClient.SqlDataReader
        Dim JDB As cSQL

        JDB = New cSQL
        Get_PessoasInjuncao_SQL = ""

        Try
            Dim Numero As Long

            Numero = 0

            JDB.jdbConnectionString = M_Base._ConnectionString
            If sSQL <> "" Then
                JReader = JDB.JExecuteSQL(sSQL, True, False)
                If JDB.ErrorNumber = 0 Then
                    If JReader.HasRows Then
                        JReader.Read()
                        Numero = JReader("ID_PESSOA")
                    End If
                    JDB.SqlCloseConnection()
                End If
            Else
                If IdPessoa > 0 Then
                    Numero = IdPessoa
                End If
            End If

            If Numero > 0 Then
                ' CPOSTAL joins the trimmed parts as CP4-CP3 LOCALIDADE, so CP4 "1234 ", CP3 "567"
                ' and CPLOCALIDADE "X" give "1234-567 X".
                JSql = "SELECT ID_PESSOA, NIF, BI, NOME, MORADA, MORADACOMPLEMENTO as LOCALIDADE, rtrim(CP4) + '-' + rtrim(CP3) + ' ' + rtrim(CPLOCALIDADE) as CPOSTAL, TELEFONE, FAX, EMAIL, CEDULA, DOMICILIOCONVENCIONADO, TIPONOTIFICACAO, ID_SOLMAND, TIPOENTIDADE FROM PESSOAS_INJUNCOES WHERE ID_PESSOA = " & Numero
                JReader = JDB.JExecuteSQL(JSql, True, False)
                If JDB.ErrorNumber = 0 Then
                    If JReader.HasRows Then
                        Get_PessoasInjuncao_SQL = JSql
                    End If
                    JDB.SqlCloseConnection()
                End If
            End If

        Catch ex As Exception
            M_Log.ProcessError("Get_PessoasInjuncao_SQL", ex.ToString)
        Finally
            JDB = Nothing
        End Try
    End Function
End Class
