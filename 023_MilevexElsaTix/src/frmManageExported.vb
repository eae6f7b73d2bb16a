' Lists exported injunction batch records from INJUNCAOEXPORTACAO within a date range and, for the
' chosen batch, the processes linked to it with their latest state, then lets the user act on
' them. On load the date range is set, the batch grid is filled by DoSearchFiles, both state
' combos are filled by LoadEstados, and the first batch is selected so DoSearchProcessos can fill
' the lower grid. After that, a selection change in the batch grid reloads the processes, unless
' the IsDataGridFilesLoading flag is set while a caller rebuilds that grid itself. The write
' actions append state records, toggle CONFIRMADO, delete a batch with its links and file, copy
' the batch file, or export either grid to a spreadsheet. Each database action creates its own
' cSQL, gives it M_Base._ConnectionString and checks ErrorNumber after each call rather than
' relying on exceptions.
Imports System.IO
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Data.SqlClient
Imports System.Xml
Imports MileVex.Injuncoes2XML

''' <summary>
''' The fields below are shared by all handlers: the two ArrayLists are bound as DataSource to the
''' two state combos, so their order is the combo order that the GetComboArray functions index into.
''' </summary>
Public Class frmManageExported
    ' Array list para manter a lista de estados de injunções
    Dim arrayEstados As New ArrayList
    ' Array list can acumule the changes for Injuncao states to be processed/saved 
    Dim arrayEstadosAlterados As New ArrayList
    ' Total Number of states found in DB
    Private totEstados As Long
    ''' <summary>
    ''' While True, DataGridViewFiles_SelectionChanged does nothing, so rebinding the batch grid
    ''' cannot start a second process query. Every place that sets it clears it again in a Finally
    ''' block.
    ''' </summary>
    Private IsDataGridFilesLoading As Boolean

    ''' <summary>
    ''' Shows the given form modally and discards its DialogResult. It returns True when ShowDialog
    ''' returns normally and False when it throws, because the empty Catch swallows the exception.
    ''' </summary>
    Public Function Iniciar_frmManageExported(ByRef frm As Form) As Boolean
        Dim mResFunc As Boolean
        Try
            mResFunc = False
            frm.ShowDialog()
            mResFunc = True
        Catch ex As Exception
        End Try
        Iniciar_frmManageExported = mResFunc
    End Function

    ''' <summary>
    ''' Closing the form ends a ShowDialog started by Iniciar_frmManageExported, which then returns
    ''' True.
    ''' </summary>
    Private Sub butRequerenteNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butRequerenteNext.Click
        Close()
    End Sub

    ''' <summary>
    ''' Reloads the batch list with the current date and confirmation filters, then reloads the
    ''' processes for whichever batch row ends up selected.
    ''' </summary>
    Private Sub butPesquisar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butPesquisar.Click
        Try
            ' Set State machine
            Me.Cursor = Cursors.WaitCursor
            gbMain.Enabled = False

            ' Set before DoSearchFiles so that the selection changes raised while the grid is
            ' rebound are ignored. This handler makes the one explicit DoSearchProcessos call
            ' below.
            IsDataGridFilesLoading = True
            DoSearchFiles()
            If DataGridViewFiles.SelectedRows.Count > 0 Then
                DoSearchProcessos(DataGridViewFiles.SelectedRows(0).Cells("Nº Ficheiro").Value)
            Else
                ' With no batch selected the query runs with ID_FICHEIRO=0, and the process grid
                ' is emptied unless some record carries that id.
                DoSearchProcessos(0)
            End If

        Catch ex As Exception
            M_Log.ProcessError("butPesquisar_Click", ex.ToString)
        Finally
            IsDataGridFilesLoading = False
            ' Unset State machine
            Me.Cursor = Cursors.Default
            gbMain.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Builds a DataTable with one row per export record in the range, newest first. For each
    ''' record it runs one or two extra lookups to replace the client and lawyer ids with names,
    ''' then binds the table to DataGridViewFiles.
    ''' </summary>
    Private Sub DoSearchFiles()
        Dim theDt As New DataTable
        Dim theRow As DataRow
        Dim mDt As SqlDataReader
        Dim mDt2 As SqlDataReader
        Dim mCnn As New cSQL

        Try
            theDt.Columns.Clear()
            ' Add Columns To DataTable
            theDt.Columns.Add("Nº Ficheiro")
            theDt.Columns.Add("Data")
            theDt.Columns.Add("Ficheiro")
            theDt.Columns.Add("Requerente")
            theDt.Columns.Add("Mandatário")
            theDt.Columns.Add("Confirmado")

            Dim theSQL As String = ""
            ' Each part is formatted separately: the year with "0000", and the month and day with
            ' "00", so a month of 3 becomes "03". This gives a yyyy-MM-dd literal for the SQL
            ' text.
            Dim FromDate_AAAA_MM_DD As String = Format(Me.DateTimePicker1.Value.Year, "0000") & "-" & Format(Me.DateTimePicker1.Value.Month, "00") & "-" & Format(Me.DateTimePicker1.Value.Day, "00")
            Dim ToDate_AAAA_MM_DD As String = Format(Me.DateTimePicker2.Value.Year, "0000") & "-" & Format(Me.DateTimePicker2.Value.Month, "00") & "-" & Format(Me.DateTimePicker2.Value.Day, "00")

            ' Both bounds are inclusive and are embedded as quoted string literals.
            theSQL = "SELECT ID_FICHEIRO, DATA, FILENAME, ID_CLIENTE, ID_ADV, CONFIRMADO FROM INJUNCAOEXPORTACAO WHERE DATA>='" & FromDate_AAAA_MM_DD & "' AND DATA<='" & ToDate_AAAA_MM_DD & "' "

            ' chkConfirmados is tri-state: Indeterminate adds no filter, Checked filters on
            ' CONFIRMADO=1, and Unchecked filters on CONFIRMADO=0.
            If chkConfirmados.CheckState <> CheckState.Indeterminate Then
                theSQL &= " AND INJUNCAOEXPORTACAO.CONFIRMADO=" & IIf(chkConfirmados.CheckState = CheckState.Checked, 1, 0)
            End If

            ' Descending by ID_FICHEIRO, so the first grid row, which Load selects, is the highest
            ' file number.
            theSQL &= " ORDER BY ID_FICHEIRO DESC"
            mCnn.jdbConnectionString = M_Base._ConnectionString
            mDt = mCnn.JExecuteSQL(theSQL, True, False)

            ' On a query error only a message is shown. The grid is still cleared further down, so
            ' it ends up empty.
            If mCnn.ErrorNumber = 0 Then

                While mDt.Read
                    theRow = theDt.NewRow()
                    ' The indexers "DATA" and "FICHEIRO" differ in case from the columns "Data"
                    ' and "Ficheiro". DataTable column lookup ignores case when only one column
                    ' matches, so they resolve to those columns.
                    theRow("Nº Ficheiro") = mDt("ID_FICHEIRO")
                    theRow("DATA") = Trim(CStr(mDt("DATA")))
                    theRow("FICHEIRO") = Trim(CStr(mDt("FILENAME")))
                    ' These two cells first hold the raw ids. Each is replaced by a name only when
                    ' its lookup returns a row, so an unmatched id stays visible as a number.
                    theRow("Requerente") = mDt("ID_CLIENTE")
                    theRow("Mandatário") = mDt("ID_ADV")
                    ' A CONFIRMADO of 0 shows as blank and any other value shows as "Sim".
                    ' btnGravarConfirmFiles writes the same strings back into the cell.
                    theRow("Confirmado") = IIf(mDt("CONFIRMADO") = 0, "", "Sim")

                    ' A client id of 0 takes the name from the PESSOAS row whose id is stored in
                    ' the ESCRITOR entry named 'ID_PESSOA'. Any other id goes through CLIENTES.
                    If mDt("ID_CLIENTE") = 0 Then
                        theSQL = "SELECT PESSOAS.NOME FROM PESSOAS INNER JOIN ESCRITOR ON PESSOAS.ID_PESSOA=ESCRITOR.VALOR WHERE ESCRITOR.NOME='ID_PESSOA'"
                    Else
                        theSQL = "SELECT PESSOAS.NOME FROM PESSOAS INNER JOIN CLIENTES ON PESSOAS.ID_PESSOA=CLIENTES.ID_PESSOA WHERE ID_CLIENTE=" & mDt("ID_CLIENTE")
                    End If

                    ' The lookup reader is ended with JEndExecuteSQL before the variable is reused
                    ' for the lawyer lookup or the next row.
                    mDt2 = mCnn.JExecuteSQL(theSQL, True, False)

                    If mDt2.Read Then
                        ' Every person name displayed by this form passes through modCifrar.Cifrar
                        ' with False before it is shown.
                        theRow("Requerente") = modCifrar.Cifrar(CStr(mDt2("NOME")), False)
                    End If
                    mCnn.JEndExecuteSQL(mDt2)

                    ' A lawyer id of 0 or less skips the lookup, so the Mandatário cell keeps the
                    ' raw id.
                    If mDt("ID_ADV") > 0 Then
                        theSQL = "SELECT PESSOAS.NOME FROM PESSOAS INNER JOIN ADV ON PESSOAS.ID_PESSOA=ADV.ID_PESSOA WHERE ID_ADV=" & mDt("ID_ADV")
                        mDt2 = mCnn.JExecuteSQL(theSQL, True, False)
                        If mDt2.Read Then
                            theRow("Mandatário") = modCifrar.Cifrar(CStr(mDt2("NOME")), False)
                        End If
                        mCnn.JEndExecuteSQL(mDt2)
                    End If

                    theDt.Rows.Add(theRow)
                    ' DoEvents per row keeps the window painting during long loads. The button
                    ' callers disable gbMain first, which blocks re-entry through its controls.
                    System.Windows.Forms.Application.DoEvents()
                End While
                mCnn.JEndExecuteSQL(mDt)
            Else
                MsgBox("Erro : " & mCnn.ErrorNumber & " - " & mCnn.ErrorDescription, MsgBoxStyle.Critical, "Atenção")
            End If
            ' Closed only after the main reader loop, because every per-row lookup shares this
            ' cSQL.
            mCnn.SqlCloseConnection()


            ' Cleared first so that an empty result leaves an empty grid instead of the previous
            ' list. The layout settings are applied only when rows were bound.
            DataGridViewFiles.DataSource = Nothing

            If theDt.Rows.Count > 0 Then
                Me.DataGridViewFiles.DataSource = theDt

                With DataGridViewFiles
                    .MultiSelect = False
                    .AllowDrop = False
                    .AllowUserToAddRows = False
                    .AllowUserToDeleteRows = False
                    .EditMode = DataGridViewEditMode.EditProgrammatically
                    .RowHeadersBorderStyle = DataGridViewHeaderBorderStyle.None
                    .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                    .RowHeadersVisible = False
                    .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                    .AllowUserToResizeRows = False
                    .Refresh()
                End With
            End If
            mCnn.JEndExecuteSQL(mDt)

            ' The count is read from the grid after binding. With AllowUserToAddRows set to False
            ' it includes no new-row placeholder.
            LabCtrFiles.Text = DataGridViewFiles.Rows.Count
        Catch ex As Exception
            M_Log.ProcessError("DoSearchFiles", ex.ToString)
        Finally
            mCnn = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Produces one grid row per process linked to the given batch file, showing that process's
    ''' most recent state record and applying the state, description and number filters in code.
    ''' </summary>
    Private Sub DoSearchProcessos(ByVal theID As Long)
        Dim theDt As New DataTable
        Dim theRow As DataRow
        Dim mDt As SqlDataReader
        Dim mDt2 As SqlDataReader
        Dim mCnn As New cSQL

        Try
            theDt.Columns.Clear()
            ' Add Columns To DataTable
            theDt.Columns.Add("ID_PROC")
            theDt.Columns.Add("Injunção")
            theDt.Columns.Add("Sequência")
            theDt.Columns.Add("Número")
            theDt.Columns.Add("Descrição")
            theDt.Columns.Add("Nome")
            theDt.Columns.Add("Requeridos")
            theDt.Columns.Add("Estado")

            Dim theSQL As String = ""
            ' With ckbVerCliente checked, the query adds inner joins through PASTAS, CLIENTES and
            ' PESSOAS to fetch the client name. A process without those links then drops out of
            ' the result.
            If ckbVerCliente.Checked Then
                theSQL = "SELECT [PROC].*, T_INJUNCAOESTADO.DES AS ESTADO_DES, PESSOAS.NOME AS PESSOAS_NOME, INJUNCAOEXPORTACAO.ID_INJUNCAOEXPORTACAO, R_PROC_TINJUNCAOESTADO.ID_T_INJUNCAOESTADO as ID_T_INJUNCAOESTADO, [PROC].DES as DES, [PROC].NUMERO as NUMERO FROM [PROC] INNER JOIN PASTAS ON [PROC].ID_PASTA=PASTAS.ID_PASTA INNER JOIN CLIENTES ON PASTAS.ID_CLIENTE=CLIENTES.ID_CLIENTE INNER JOIN PESSOAS ON CLIENTES.ID_PESSOA=PESSOAS.ID_PESSOA INNER JOIN R_PROC_INJUNCAOEXPORTACAO ON [PROC].ID_PROC=R_PROC_INJUNCAOEXPORTACAO.ID_PROC INNER JOIN INJUNCAOEXPORTACAO ON R_PROC_INJUNCAOEXPORTACAO.ID_INJUNCAOEXPORTACAO=INJUNCAOEXPORTACAO.ID_INJUNCAOEXPORTACAO INNER JOIN R_PROC_TINJUNCAOESTADO ON ([PROC].ID_PROC=R_PROC_TINJUNCAOESTADO.ID_PROC AND R_PROC_INJUNCAOEXPORTACAO.ID_INJUNCAOEXPORTACAO=R_PROC_TINJUNCAOESTADO.ID_INJUNCAOEXPORTACAO) INNER JOIN T_INJUNCAOESTADO ON R_PROC_TINJUNCAOESTADO.ID_T_INJUNCAOESTADO=T_INJUNCAOESTADO.ID_T_INJUNCAOESTADO WHERE INJUNCAOEXPORTACAO.ID_FICHEIRO=" & theID
            Else
                theSQL = "SELECT [PROC].*, T_INJUNCAOESTADO.DES AS ESTADO_DES, INJUNCAOEXPORTACAO.ID_INJUNCAOEXPORTACAO, R_PROC_TINJUNCAOESTADO.ID_T_INJUNCAOESTADO as ID_T_INJUNCAOESTADO, [PROC].DES as DES, [PROC].NUMERO as NUMERO FROM [PROC] INNER JOIN R_PROC_INJUNCAOEXPORTACAO ON [PROC].ID_PROC=R_PROC_INJUNCAOEXPORTACAO.ID_PROC INNER JOIN INJUNCAOEXPORTACAO ON R_PROC_INJUNCAOEXPORTACAO.ID_INJUNCAOEXPORTACAO=INJUNCAOEXPORTACAO.ID_INJUNCAOEXPORTACAO INNER JOIN R_PROC_TINJUNCAOESTADO ON ([PROC].ID_PROC=R_PROC_TINJUNCAOESTADO.ID_PROC AND R_PROC_INJUNCAOEXPORTACAO.ID_INJUNCAOEXPORTACAO=R_PROC_TINJUNCAOESTADO.ID_INJUNCAOEXPORTACAO) INNER JOIN T_INJUNCAOESTADO ON R_PROC_TINJUNCAOESTADO.ID_T_INJUNCAOESTADO=T_INJUNCAOESTADO.ID_T_INJUNCAOESTADO WHERE INJUNCAOEXPORTACAO.ID_FICHEIRO=" & theID
            End If
            ' Set filter Stat
            Dim theIdEstado As Long = GetComboArrayID(ComboEstados)

            ' Orders by process, then by state record id descending, so the first row read for
            ' each process carries its newest state record. The IdProcAux check below depends on
            ' this order.
            theSQL &= " ORDER BY R_PROC_INJUNCAOEXPORTACAO.ID_PROC ASC, R_PROC_TINJUNCAOESTADO.ID_R_PROC_TINJUNCAOESTADO DESC"
            mCnn.jdbConnectionString = M_Base._ConnectionString
            mDt = mCnn.JExecuteSQL(theSQL, True, False)

            Dim theReq As String

            ' Starts at 0, so the first row read always counts as a new process whenever ID_PROC
            ' is non-zero.
            Dim IdProcAux As Long = 0
            Dim SeqCtr As Long = 0

            If mCnn.ErrorNumber = 0 Then

                While mDt.Read
                    ' Later rows for the same process, which are older state records, are skipped.
                    ' Filters therefore test only the newest state: if a process's newest state is
                    ' 3, a filter on 2 hides it even when an older record was 2.
                    If IdProcAux <> mDt("ID_PROC") Then
                        ' New ID
                        IdProcAux = mDt("ID_PROC")

                        Dim AddRow As Boolean = True

                        If AddRow AndAlso theIdEstado > 0 Then
                            If theIdEstado <> mDt("ID_T_INJUNCAOESTADO") Then
                                AddRow = False
                            End If
                        End If

                        If AddRow Then
                            ' Apply filter DES
                            If Trim(theDesc.Text) <> "" Then
                                ' A case-insensitive substring match on trimmed text, so "abc" in
                                ' theDesc matches a description "XABCY". The NUMERO filter below
                                ' works the same way.
                                If InStr(UCase(Trim(CStr(mDt("DES")))), UCase(Trim(theDesc.Text)), CompareMethod.Text) = 0 Then
                                    AddRow = False
                                End If
                            End If
                        End If

                        If AddRow Then
                            ' Apply filter NUMERO
                            If Trim(theNumero.Text) <> "" Then
                                If InStr(UCase(Trim(CStr(mDt("NUMERO")))), UCase(Trim(theNumero.Text)), CompareMethod.Text) = 0 Then
                                    AddRow = False
                                End If
                            End If
                        End If

                        ' Incremented before AddRow is used, so Sequência is the position among
                        ' all processes of the file, not among the shown rows. If processes 1 to 5
                        ' exist and filters hide the 2nd, the grid shows 1, 3, 4, 5.
                        SeqCtr += 1
                        If AddRow Then
                            theRow = theDt.NewRow()
                            theRow("ID_PROC") = mDt("ID_PROC")
                            ' Holds ID_INJUNCAOEXPORTACAO. btnGravar reads it from this hidden
                            ' column when it inserts new state records.
                            theRow("Injunção") = mDt("ID_INJUNCAOEXPORTACAO")
                            theRow("Sequência") = SeqCtr
                            theRow("Número") = Trim(CStr(mDt("NUMERO")))
                            theRow("Descrição") = Trim(CStr(mDt("DES")))
                            If ckbVerCliente.Checked Then
                                theRow("Nome") = Trim(modCifrar.Cifrar(CStr(mDt("PESSOAS_NOME")), False))
                            End If
                            theRow("Estado") = Trim(CStr(mDt("ESTADO_DES")))

                            ' A per-row query lists the debtors linked to this process and export
                            ' record, so the cost grows with the number of shown rows when this
                            ' option is on.
                            If ckbVerRequeridos.Checked Then
                                theSQL = "SELECT R_INJUNCAOEXPORTACAO_REQUERIDOS.*, PESSOAS.NOME FROM R_INJUNCAOEXPORTACAO_REQUERIDOS INNER JOIN PESSOAS ON R_INJUNCAOEXPORTACAO_REQUERIDOS.ID_PESSOA=PESSOAS.ID_PESSOA WHERE ID_PROC=" & mDt("ID_PROC") & " AND " & "R_INJUNCAOEXPORTACAO_REQUERIDOS.ID_INJUNCAOEXPORTACAO=" & mDt("ID_INJUNCAOEXPORTACAO")
                                mDt2 = mCnn.JExecuteSQL(theSQL, True, False)
                                ' On a query error, Requeridos stays empty for this row.
                                If mCnn.ErrorNumber = 0 Then
                                    theReq = ""
                                    While mDt2.Read
                                        ' A separator goes in only once theReq already has text,
                                        ' so names A and B become "A / B" with no leading slash.
                                        theReq &= IIf(theReq <> "", " / ", "") & Trim(modCifrar.Cifrar(CStr(mDt2("NOME")), False))
                                        System.Windows.Forms.Application.DoEvents()
                                    End While
                                    theRow("Requeridos") = theReq
                                End If
                                mCnn.JEndExecuteSQL(mDt2)
                            End If

                            theDt.Rows.Add(theRow)
                        End If

                    End If

                    System.Windows.Forms.Application.DoEvents()
                End While
                mCnn.JEndExecuteSQL(mDt)
            Else
                MsgBox("Erro : " & mCnn.ErrorNumber & " - " & mCnn.ErrorDescription, MsgBoxStyle.Critical, "Atenção")
            End If
            mCnn.SqlCloseConnection()

            ' Cleared before rebinding for the same reason as the batch grid, so that an empty
            ' result does not leave stale processes.
            DataGridViewInjuncoes.DataSource = Nothing
            If theDt.Rows.Count > 0 Then
                Me.DataGridViewInjuncoes.DataSource = theDt
                With DataGridViewInjuncoes
                    .MultiSelect = True
                    .AllowDrop = False
                    .AllowUserToAddRows = False
                    .AllowUserToDeleteRows = False
                    .EditMode = DataGridViewEditMode.EditProgrammatically
                    .RowHeadersBorderStyle = DataGridViewHeaderBorderStyle.None
                    .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                    .RowHeadersVisible = False
                    ' Column 0 (ID_PROC) and column 1 (Injunção) are hidden but still readable.
                    ' btnGravar reads ID_PROC through Cells(0), so these columns must keep their
                    ' positions.
                    .Columns(0).Visible = False
                    .Columns(1).Visible = False
                    .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                    .AllowUserToResizeRows = False
                    ' The Nome and Requeridos columns always exist in the table. They are filled
                    ' and shown only when their checkboxes are set.
                    .Columns.Item("Nome").Visible = ckbVerCliente.Checked
                    .Columns.Item("Requeridos").Visible = ckbVerRequeridos.Checked
                    .Refresh()
                End With
            End If
            mCnn.JEndExecuteSQL(mDt)

            LabCtrInjun.Text = DataGridViewInjuncoes.Rows.Count
        Catch ex As Exception
            M_Log.ProcessError("DoSearchProcessos", ex.ToString)
        Finally
            mCnn = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Kept True through the whole initial load, so that binding and the explicit selection of row
    ''' 0 do not trigger the selection handler. The processes are then loaded once, explicitly.
    ''' </summary>
    Private Sub frmManageExported_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            IsDataGridFilesLoading = True

            ' Set Filter
            DateTimePicker1.Value = DateSerial(Now.Year, 1, 1)
            ' With the line above, the default range runs from 1 January of the current year to
            ' today.
            DateTimePicker2.Value = DateSerial(Now.Year, Now.Month, Now.Day)

            DoSearchFiles()
            ' Must run before DoSearchProcessos below, because that method reads the state filter
            ' from ComboEstados through GetComboArrayID.
            LoadEstados(ComboEstados, arrayEstados, False)
            LoadEstados(ComboEstadosAlterar, arrayEstadosAlterados, True)
            ' Index 0 maps to the value 0 (not confirmed) in btnGravarConfirmFiles. Every other
            ' index maps to 1.
            ComboConfirmado.SelectedIndex = 0

            ' With no batch rows, the process grid is left as designed and never bound.
            If DataGridViewFiles.RowCount > 0 Then
                ' Set first row to selected
                DataGridViewFiles.Rows(0).Selected = True
                DoSearchProcessos(DataGridViewFiles.SelectedRows(0).Cells("Nº Ficheiro").Value)
            End If
        Catch ex As Exception
            M_Log.ProcessError("frmManageExported_Load", ex.ToString)
        Finally
            IsDataGridFilesLoading = False
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the process grid for the newly selected batch, except while a loader has set
    ''' IsDataGridFilesLoading.
    ''' </summary>
    Private Sub DataGridViewFiles_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridViewFiles.SelectionChanged
        Try
            If Not IsDataGridFilesLoading Then
                ' Set State machine
                Me.Cursor = Cursors.WaitCursor
                gbMain.Enabled = False
                If DataGridViewFiles.SelectedRows.Count > 0 Then
                    DoSearchProcessos(DataGridViewFiles.SelectedRows(0).Cells("Nº Ficheiro").Value)
                Else
                    DoSearchProcessos(0)
                End If
            End If
        Catch ex As Exception
            M_Log.ProcessError("DataGridViewFiles_SelectionChanged", ex.ToString)
        Finally
            ' Cursor and gbMain are restored only when this call changed them, so a loader that is
            ' still running keeps its busy state.
            If Not IsDataGridFilesLoading Then
                ' Unset State machine
                Me.Cursor = Cursors.Default
                gbMain.Enabled = True
            End If
            ' Runs in every case, including while the flag is set, so focus returns to the batch
            ' grid.
            DataGridViewFiles.Focus()
        End Try
    End Sub

    ''' <summary>
    ''' Requeries the selected batch with the current filters without reloading the batch list. With
    ''' no selection it only warns and leaves the grid unchanged.
    ''' </summary>
    Private Sub btnPesquisarInjuncoes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPesquisarInjuncoes.Click
        Try
            ' Set State machine
            Me.Cursor = Cursors.WaitCursor
            gbMain.Enabled = False

            If DataGridViewFiles.SelectedRows.Count > 0 Then
                DoSearchProcessos(DataGridViewFiles.SelectedRows(0).Cells("Nº Ficheiro").Value)
            Else
                MsgBox("ATENÇÃO: Seleccione primeiro um ficheiro de exportação.", MsgBoxStyle.Exclamation)
            End If
        Catch ex As Exception
            M_Log.ProcessError("btnPesquisarInjuncoes_Click", ex.ToString)
        Finally
            ' Unset State machine
            Me.Cursor = Cursors.Default
            gbMain.Enabled = True
        End Try
    End Sub

    Private Sub LoadEstados(ByRef theCombo As ComboBox, ByRef theArray As ArrayList, Optional ByVal hideTodos As Boolean = False)

        Dim theSQL As String

        Dim mCnn As New cSQL
        Try
            theSQL = "SELECT * FROM T_INJUNCAOESTADO ORDER BY ID_T_INJUNCAOESTADO"

            mCnn.jdbConnectionString = M_Base._ConnectionString
            Dim mDt As SqlClient.SqlDataReader = mCnn.JExecuteSQL(theSQL, True, False)

            totEstados = 0
            ' Cleared before filling, so repeated calls do not duplicate entries in the bound
            ' combo.
            theArray.Clear()

            If Not hideTodos Then
                theArray.Add(New cItemData("-- Todos --", 0))
            End If
            If mCnn.ErrorNumber = 0 Then
                While mDt.Read
                    totEstados += 1
                    theArray.Add(New cItemData(Trim(CStr(mDt("DES"))), CLng(mDt("ID_T_INJUNCAOESTADO"))))
                    System.Windows.Forms.Application.DoEvents()
                End While
                mCnn.JEndExecuteSQL(mDt)
            End If

            With theCombo
                ' "Desc" and "Id" are cItemData property names. The GetComboArray functions read
                ' the same properties straight from the selected item.
                .DisplayMember = "Desc"
                .ValueMember = "Id"
                .DataSource = theArray
                .SelectedIndex = 0
            End With

            mCnn.SqlCloseConnection()
        Catch ex As Exception
            M_Log.ProcessError("frmManageExported_LoadEstados", ex.ToString)
        Finally
            mCnn = Nothing
        End Try
    End Sub

    Function GetComboArrayID(ByVal theCombo As ComboBox) As Long
        Dim mRes As Long = 0
        Try
            If theCombo.SelectedIndex >= 0 Then
                mRes = CType(theCombo.Items(theCombo.SelectedIndex), cItemData).Id
            End If
        Catch ex As Exception
        End Try
        GetComboArrayID = mRes
    End Function

    ''' <summary>
    ''' Same pattern as GetComboArrayID, but it returns IdValue() and falls back to 0 on no
    ''' selection or failure.
    ''' </summary>
    Function GetComboArrayValue(ByVal theCombo As ComboBox) As Long
        Dim mRes As Long = 0
        Try
            If theCombo.SelectedIndex >= 0 Then
                mRes = CType(theCombo.Items(theCombo.SelectedIndex), cItemData).IdValue()
            End If
        Catch ex As Exception
        End Try
        GetComboArrayValue = mRes
    End Function

    ''' <summary>
    ''' Returns the Desc of the selected item, or an empty string when nothing is selected or the
    ''' cast fails.
    ''' </summary>
    Function GetComboArrayDescription(ByVal theCombo As ComboBox) As String
        Dim mRes As String = ""
        Try
            If theCombo.SelectedIndex >= 0 Then
                mRes = CType(theCombo.Items(theCombo.SelectedIndex), cItemData).Desc
            End If
        Catch ex As Exception
        End Try
        GetComboArrayDescription = mRes
    End Function

    ''' <summary>
    ''' Changes states by inserting new R_PROC_TINJUNCAOESTADO records instead of updating old ones.
    ''' DoSearchProcessos shows the record with the highest id, so each inserted record becomes the
    ''' displayed state.
    ''' </summary>
    Private Sub btnGravar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGravar.Click
        Dim theSQL As String
        Dim mCnn As New cSQL

        Try
            ' Set State machine
            Me.Cursor = Cursors.WaitCursor
            gbMain.Enabled = False

            Dim theEstado As Long
            Dim theIdProc As Long
            Dim theSeq As Long

            Dim theNewId As Long
            Dim theData As String

            Dim theTotErros As Long = 0

            If chkEstado.Checked Then
                ' With rbtnAlteraTodas it continues even when no row is selected, and it acts on
                ' every row currently in the grid, which means only the processes that passed the
                ' filters.
                If DataGridViewInjuncoes.SelectedRows.Count > 0 Or rbtnAlteraTodas.Checked Then
                    Dim alteraTexto As String = ""

                    If rbtnAltera.Checked Then
                        alteraTexto = "das " & DataGridViewInjuncoes.SelectedRows.Count & " Injunções seleccionadas para " & GetComboArrayDescription(ComboEstadosAlterar)
                    ElseIf rbtnAlteraTodas.Checked Then
                        alteraTexto = "de todas as Injunções apresentadas para " & GetComboArrayDescription(ComboEstadosAlterar)
                    End If

                    If MsgBox("Foi selecionada a opção para alterar o estado " & alteraTexto & " ." & vbCrLf & "Deseja Continuar?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Atenção") = MsgBoxResult.Yes Then

                        theEstado = GetComboArrayID(ComboEstadosAlterar)
                        ' Today's date as a yyyy-MM-dd string stored in DATA, built the same way
                        ' as the search bounds.
                        theData = Format(Now.Year, "0000") & "-" & Format(Now.Month, "00") & "-" & Format(Now.Day, "00")
                        mCnn.jdbConnectionString = M_Base._ConnectionString

                        If rbtnAltera.Checked Then

                            ' A 1-based loop index, so each access subtracts 1. SelectedRows
                            ' follows the grid's selection order, not necessarily the display
                            ' order.
                            For theSeq = 1 To DataGridViewInjuncoes.SelectedRows.Count
                                ' Cells(0) is the hidden ID_PROC column set up in
                                ' DoSearchProcessos.
                                theIdProc = DataGridViewInjuncoes.SelectedRows(theSeq - 1).Cells(0).Value
                                ' A new key is fetched before each insert. These keys decide which
                                ' state DoSearchProcessos treats as the newest.
                                theNewId = mCnn.JGetNextValue("R_PROC_TINJUNCAOESTADO", "ID_R_PROC_TINJUNCAOESTADO")
                                theSQL = "INSERT INTO R_PROC_TINJUNCAOESTADO(ID_R_PROC_TINJUNCAOESTADO,ID_PROC,ID_INJUNCAOEXPORTACAO,ID_T_INJUNCAOESTADO,DATA) VALUES (" & theNewId & ", " & theIdProc & ", " & DataGridViewInjuncoes.SelectedRows(0).Cells("Injunção").Value & ", " & theEstado & ", " & "'" & theData & "')"
                                mCnn.JExecuteSQL(theSQL, True)
                                ' A failed insert is only counted and the loop continues. Nothing
                                ' is rolled back, so some processes can change while others do
                                ' not, and the final message reports the count.
                                If mCnn.ErrorNumber <> 0 Then
                                    theTotErros += 1
                                End If
                                ' The connection is closed after every insert and reopened by the
                                ' next JGetNextValue or JExecuteSQL call.
                                mCnn.SqlCloseConnection()
                                System.Windows.Forms.Application.DoEvents()
                            Next

                        ElseIf rbtnAlteraTodas.Checked Then

                            ' Rows.Count covers only data rows, since AllowUserToAddRows is False.
                            ' If the grid was never bound, the count is 0 and nothing is inserted.
                            For theSeq = 1 To DataGridViewInjuncoes.Rows.Count
                                theIdProc = DataGridViewInjuncoes.Rows(theSeq - 1).Cells(0).Value

                                theNewId = mCnn.JGetNextValue("R_PROC_TINJUNCAOESTADO", "ID_R_PROC_TINJUNCAOESTADO")

                                theSQL = "INSERT INTO R_PROC_TINJUNCAOESTADO(ID_R_PROC_TINJUNCAOESTADO,ID_PROC,ID_INJUNCAOEXPORTACAO,ID_T_INJUNCAOESTADO,DATA) VALUES (" & theNewId & ", " & theIdProc & ", " & DataGridViewInjuncoes.Rows(theSeq - 1).Cells("Injunção").Value & ", " & theEstado & ", " & "'" & theData & "')"
                                mCnn.JExecuteSQL(theSQL, True)
                                If mCnn.ErrorNumber <> 0 Then
                                    theTotErros += 1
                                End If
                                mCnn.SqlCloseConnection()
                                System.Windows.Forms.Application.DoEvents()
                            Next
                        End If

                        ' One summary message: a warning with the error count, or a completion
                        ' notice.
                        If theTotErros > 0 Then
                            MsgBox("Foram detectados " & theTotErros & " erro(s) durante a alteração do estado das injunções!" & vbCrLf & "alguns dos registos poderão não ter o estado actualizado.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Atenção")
                        Else
                            MsgBox("Actualização terminada!", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Atenção")
                        End If

                        ' Reloads the selected batch so the grid shows the newly inserted states.
                        DoSearchProcessos(DataGridViewFiles.SelectedRows(0).Cells("Nº Ficheiro").Value)
                    End If
                Else
                    MsgBox("ATENÇÃO: Não há injunções seleccionadas.", MsgBoxStyle.Exclamation)
                End If
            Else
                MsgBox("Não estão seleccionados critérios de alteração de dados (Estado).", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Atenção")
            End If
        Catch ex As Exception
            M_Log.ProcessError("btnGravar_Click", ex.ToString)
        Finally
            mCnn = Nothing
            ' Unset State machine
            Me.Cursor = Cursors.Default
            gbMain.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Asks for a destination with the save dialog, which defaults to "injun" with an .xml
    ''' extension, then copies OrigFilePath &amp; OrigFileName there through M_Generic.Go_CopyFile
    ''' with True as the third argument. It returns True only when that copy reports success.
    ''' </summary>
    Private Function Go_CopiaFicheiro(ByVal OrigFilePath As String, ByVal OrigFileName As String) As Boolean
        Dim mRes As Boolean
        Try
            mRes = False

            If Trim(OrigFilePath) <> "" And Trim(OrigFilePath) <> "" Then
                SaveFileDialogInjExp.DefaultExt = ".xml"
                SaveFileDialogInjExp.FileName = "injun"
                SaveFileDialogInjExp.AddExtension = True
                SaveFileDialogInjExp.CheckPathExists = True
                SaveFileDialogInjExp.Filter = "xml|*.xml"

                ' Cancelling the dialog shows a message and returns False.
                If SaveFileDialogInjExp.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    If M_Generic.Go_CopyFile(OrigFilePath & OrigFileName, SaveFileDialogInjExp.FileName, True) Then
                        mRes = True
                    Else
                        MsgBox("Erro na copia do ficheiro : " & vbCrLf & M_Base._RemotePath & OrigFilePath & OrigFileName & vbCrLf & SaveFileDialogInjExp.FileName, MsgBoxStyle.Critical, "Atenção")
                    End If
                Else
                    MsgBox("A copia do ficheiro não foi criada!", MsgBoxStyle.Exclamation, "Atenção")
                End If
            Else
                MsgBox("Ficheiro não identificado!", MsgBoxStyle.Exclamation, "Atenção")
            End If
        Catch ex As Exception
            M_Log.ProcessError("Go_CopiaFicheiro", ex.ToString)
        End Try
        Go_CopiaFicheiro = mRes
    End Function

    ''' <summary>
    ''' Copies the disk file of the one selected batch to a location the user chooses. It requires
    ''' exactly one selected row and checks that the file exists before calling Go_CopiaFicheiro.
    ''' </summary>
    Private Sub Go_CriarCopiaFicheiroExportado()
        Dim theSQL As String
        Dim mCnn As New cSQL
        Dim mDt As SqlDataReader

        Try
            mCnn.jdbConnectionString = M_Base._ConnectionString

            If DataGridViewFiles.SelectedRows.Count = 1 Then
                theSQL = "SELECT FILEPATH, FILENAME FROM INJUNCAOEXPORTACAO WHERE ID_FICHEIRO = " & DataGridViewFiles.SelectedRows(0).Cells("Nº Ficheiro").Value

                mDt = mCnn.JExecuteSQL(theSQL, True, False)

                If mCnn.ErrorNumber = 0 Then
                    ' The result of Read is ignored. HasRows on the next line decides whether a
                    ' record was found.
                    mDt.Read()
                    If mDt.HasRows Then
                        ' _DocPath, the trimmed FILEPATH and the trimmed FILENAME are joined with
                        ' no separator added, so "D:\Docs\" + "Lote1\" + "a.xml" works only
                        ' because each part carries its own trailing backslash.
                        If File.Exists(M_Base._DocPath & Trim(mDt("FILEPATH")) & Trim(mDt("FILENAME"))) Then
                            ' Go File Copy
                            If Go_CopiaFicheiro(M_Base._DocPath & Trim(mDt("FILEPATH")), Trim(mDt("FILENAME"))) Then
                                ' The log entry is written only when the copy succeeded.
                                M_Log.ProcessLog("Criada cópia de ficheiro «" & Trim(mDt("FILENAME")) & "»")
                                MsgBox("Cópia do ficheiro concluída!", MsgBoxStyle.Information, "Atenção")
                            End If
                        Else
                            MsgBox("Ficheiro não detectado!" + vbCrLf + vbCrLf + M_Base._RemotePath + vbCrLf + Trim(mDt("FILEPATH")) + Trim(mDt("FILENAME")), MsgBoxStyle.Exclamation, "Atenção")
                        End If
                    End If
                    mCnn.JEndExecuteSQL(mDt)
                    mCnn.SqlCloseConnection()
                Else
                    MsgBox("Erro no acesso aos dados.", MsgBoxStyle.Critical, "Atenção")
                End If

            Else
                MsgBox("Selecione a linha correspondente ao ficheiro que quer copiar!", MsgBoxStyle.Exclamation, "Atenção")
            End If
        Catch ex As Exception
            M_Log.ProcessError("Go_CriarCopiaFicheiroExportado", ex.ToString)
        Finally
            mDt = Nothing
            mCnn = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Removes a whole batch: it reads the record, refuses when it is confirmed, asks for
    ''' confirmation, deletes the child rows and then the parent in four chained steps, and deletes
    ''' the disk file and reloads the batch list only if all four steps succeeded.
    ''' </summary>
    Private Sub Go_ApagarRegistoExportado()
        Dim theSQL As String
        Dim theNumErros As Integer
        Dim mCnn As New cSQL
        Dim mDt As SqlDataReader
        Dim IdInjunExportacao As Long
        Dim theExportText As String
        Dim theExportTextLog As String
        Dim FoiConfirmado As Boolean

        Try

            theNumErros = 0
            theExportText = ""
            theExportTextLog = ""
            IdInjunExportacao = 0
            FoiConfirmado = False
            Dim theLogFilename As String = ""

            mCnn.jdbConnectionString = M_Base._ConnectionString
            If DataGridViewFiles.SelectedRows.Count = 1 Then
                ' Only the first row returned for this ID_FICHEIRO is used.
                theSQL = "SELECT ID_FICHEIRO, ID_INJUNCAOEXPORTACAO, FILEPATH, FILENAME, DATA, CONFIRMADO FROM INJUNCAOEXPORTACAO WHERE ID_FICHEIRO = " & DataGridViewFiles.SelectedRows(0).Cells("Nº Ficheiro").Value

                mDt = mCnn.JExecuteSQL(theSQL, True, False)

                If mCnn.ErrorNumber = 0 Then
                    mDt.Read()
                    If mDt.HasRows Then
                        IdInjunExportacao = mDt("ID_INJUNCAOEXPORTACAO")
                        ' Only CONFIRMADO=1 blocks deletion. Any other value lets it continue.
                        FoiConfirmado = CBool(mDt("CONFIRMADO") = 1)
                        theExportText = "Nr. Ficheiro : " & mDt("ID_FICHEIRO") & vbCrLf & "Data : " & mDt("DATA") & vbCrLf & "Ficheiro : " & Trim(mDt("FILENAME")) & vbCrLf & vbCrLf
                        theExportTextLog = "Nr. Ficheiro : " & mDt("ID_FICHEIRO") & "; " & "Data : " & mDt("DATA") & "; " & "Ficheiro : " & Trim(mDt("FILENAME"))
                        theLogFilename = M_Base._DocPath & Trim(mDt("FILEPATH")) & Trim(mDt("FILENAME"))
                    End If
                    mCnn.JEndExecuteSQL(mDt)
                    mCnn.SqlCloseConnection()

                    ' Still 0 when no record was read, which leads to the "could not identify"
                    ' message.
                    If IdInjunExportacao > 0 Then
                        If Not FoiConfirmado Then
                            If MsgBox("Foi selecionada a opção para remover o Lote de Injunções : " & vbCrLf & vbCrLf & theExportText & "Deseja Continuar?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Atenção") = MsgBoxResult.Yes Then
                                ' Logged before any delete runs, so the log records the attempt
                                ' even when a later step fails.
                                M_Log.ProcessLog("Remoção de ficheiro : " & theExportTextLog)

                                ' Each step runs only if every earlier one succeeded. Debtor
                                ' links, state links and process links are removed before the
                                ' parent row.
                                If theNumErros = 0 Then
                                    theSQL = "DELETE FROM R_INJUNCAOEXPORTACAO_REQUERIDOS WHERE ID_INJUNCAOEXPORTACAO = " & IdInjunExportacao
                                    mCnn.JExecuteSQL(theSQL, True)
                                    theNumErros += IIf(mCnn.ErrorNumber <> 0, 1, 0)
                                    mCnn.SqlCloseConnection()
                                    System.Windows.Forms.Application.DoEvents()
                                End If

                                If theNumErros = 0 Then
                                    theSQL = "DELETE FROM R_PROC_TINJUNCAOESTADO WHERE ID_INJUNCAOEXPORTACAO = " & IdInjunExportacao
                                    mCnn.JExecuteSQL(theSQL, True)
                                    theNumErros += IIf(mCnn.ErrorNumber <> 0, 1, 0)
                                    mCnn.SqlCloseConnection()
                                    System.Windows.Forms.Application.DoEvents()
                                End If

                                If theNumErros = 0 Then
                                    theSQL = "DELETE FROM R_PROC_INJUNCAOEXPORTACAO WHERE ID_INJUNCAOEXPORTACAO = " & IdInjunExportacao
                                    mCnn.JExecuteSQL(theSQL, True)
                                    theNumErros += IIf(mCnn.ErrorNumber <> 0, 1, 0)
                                    mCnn.SqlCloseConnection()
                                    System.Windows.Forms.Application.DoEvents()
                                End If

                                If theNumErros = 0 Then
                                    ' The parent record goes last, after no link table refers to
                                    ' it any longer.
                                    theSQL = "DELETE FROM INJUNCAOEXPORTACAO WHERE ID_INJUNCAOEXPORTACAO = " & IdInjunExportacao
                                    mCnn.JExecuteSQL(theSQL, True)
                                    theNumErros += IIf(mCnn.ErrorNumber <> 0, 1, 0)
                                    mCnn.SqlCloseConnection()
                                    System.Windows.Forms.Application.DoEvents()
                                End If

                                ' Because a failure stops all later steps, theNumErros can only be
                                ' 0 or 1 here.
                                If theNumErros > 0 Then
                                    MsgBox("Ocorreram " & theNumErros & " erro(s) no processo de remoção do registo." & vbCrLf & "Tente remover novamente o registo.", MsgBoxStyle.Critical, "Atenção")
                                Else
                                    ' Remove files
                                    M_Generic.Go_DeleteFile(theLogFilename)
                                    ' Atualiza array
                                    System.Windows.Forms.Application.DoEvents()
                                    ' IsDataGridFilesLoading is not set here, so any selection
                                    ' change raised by the rebind goes through the normal handler
                                    ' and reloads the processes.
                                    DoSearchFiles()
                                End If
                            End If
                        Else
                            MsgBox("Não é possivel eliminar Lotes de Injunções dados como Confirmados!", MsgBoxStyle.Exclamation, "Atenção")
                        End If
                    Else
                        MsgBox("Não foi possivel identificar o lote de injunções a remover!", MsgBoxStyle.Critical, "Atenção")
                    End If
                Else
                    MsgBox("Erro no acesso aos dados.", MsgBoxStyle.Critical, "Atenção")
                End If
            Else
                MsgBox("Selecione a linha correspondente à informação a remover!", MsgBoxStyle.Exclamation, "Atenção")
            End If
        Catch ex As Exception
            M_Log.ProcessError("Go_ApagarRegistoExportado", ex.ToString)
        Finally
            mDt = Nothing
            mCnn = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Writes the batch grid to a spreadsheet under _RemotePath\Exportar\ with a timestamped name
    ''' and a title describing the filters. It then lets M_AUXFunctions.Go_SaveAsFile save it
    ''' elsewhere and opens the returned folder in Explorer.
    ''' </summary>
    Public Sub Go_XLSExport_DataGridViewFiles_FromGrid()
        Try
            Dim tmpFilename As String
            Dim targetPath As String
            Dim ExcelFilePath As String
            Dim theTitle As String

            targetPath = M_Base._RemotePath & "Exportar\"
            ' The name gets an 8-digit year-month-day part and a 6-digit hour-minute-second part
            ' from Hour(Now), which uses a 24-hour clock. Two exports within the same second would
            ' get the same name.
            tmpFilename = "ListaLotesExportados_" & Format(Year(Now), "0000") & Format(Month(Now), "00") & Format(Now.Day, "00") & "_" & Format(Hour(Now), "00") & Format(Minute(Now), "00") & Format(Second(Now), "00")
            theTitle = "De : " & Me.DateTimePicker1.Text & " a " & Me.DateTimePicker2.Text
            ' Adds the confirmation filter to the title only when chkConfirmados is not
            ' Indeterminate, mirroring the SQL filter in DoSearchFiles.
            If Me.chkConfirmados.CheckState <> CheckState.Indeterminate Then
                theTitle &= IIf(chkConfirmados.CheckState = CheckState.Checked, " (Confirmados)", " (Não Confirmados)")
            End If

            ' LabProgress is handed over for progress text and reset to "..." in Finally. The
            ' returned path is checked with File.Exists before the save step.
            ExcelFilePath = M_ExcelIO.ExportGridView2Excel(targetPath, tmpFilename, DataGridViewFiles, "Lista de Lotes Exportados", theTitle, LabProgress, 2)

            If System.IO.File.Exists(ExcelFilePath) Then
                Dim theTargetFolder As String = M_AUXFunctions.Go_SaveAsFile(ExcelFilePath, ".xls", "Export", "xls|*.xls|xlsx|*.xlsx|todos|*.*")
                ' An empty string from Go_SaveAsFile means nothing was saved, so Explorer is not
                ' opened.
                If Not theTargetFolder = "" Then
                    Shell("explorer " & theTargetFolder, AppWinStyle.NormalFocus)
                End If
            End If

        Catch ex As Exception
            M_Log.ProcessError("Go_XLSExport_DataGridViewFiles_FromGrid", ex.ToString)
        Finally
            LabProgress.Text = "..."
        End Try
    End Sub

    ''' <summary>
    ''' Exports the process grid the same way. The title is built from the selected batch's Data and
    ''' Requerente cells, with the active filters appended in parentheses.
    ''' </summary>
    Public Sub Go_XLSExport_DataGridViewInjuncoes_FromGrid()
        Dim theTextEstado As String

        Try
            Dim tmpFilename As String
            Dim targetPath As String
            Dim ExcelFilePath As String
            Dim theTitle As String

            targetPath = M_Base._RemotePath & "Exportar\"
            tmpFilename = "ListaInuuncoesExportadas_" & Format(Year(Now), "0000") & Format(Month(Now), "00") & Format(Now.Day, "00") & "_" & Format(Hour(Now), "00") & Format(Minute(Now), "00") & Format(Second(Now), "00")

            ' Add title
            theTitle = DataGridViewFiles.SelectedRows(0).Cells("Data").Value & " - " & DataGridViewFiles.SelectedRows(0).Cells("Requerente").Value
            theTextEstado = ""
            theTextEstado &= IIf(Me.ComboEstados.Text <> "", "Estado : " & Trim(Me.ComboEstados.Text), "")
            theTextEstado &= IIf(Me.theNumero.Text <> "", IIf(theTextEstado <> "", "; ", "") & "Nr Processo : " & Trim(Me.theNumero.Text), "")
            theTextEstado &= IIf(Me.theDesc.Text <> "", IIf(theTextEstado <> "", "; ", "") & "Descrição : " & Trim(Me.theDesc.Text), "")
            ' Parentheses are added even when every filter part is empty, which gives " ()".
            theTextEstado = " (" & theTextEstado & ")"

            theTitle &= theTextEstado

            ExcelFilePath = M_ExcelIO.ExportGridView2Excel(targetPath, tmpFilename, DataGridViewInjuncoes, "Lista de Injunções Exportadas", theTitle, LabProgress, 2)

            Dim theTargetFolder As String = M_AUXFunctions.Go_SaveAsFile(ExcelFilePath, ".xls", "Export", "xls|*.xls|xlsx|*.xlsx|todos|*.*")
            If Not theTargetFolder = "" Then
                Shell("explorer " & theTargetFolder, AppWinStyle.NormalFocus)
            End If

        Catch ex As Exception
            M_Log.ProcessError("Go_XLSExport_DataGridViewInjuncoes_FromGrid", ex.ToString)
        Finally
            LabProgress.Text = "..."
        End Try
    End Sub

    ''' <summary>
    ''' Wraps Go_CriarCopiaFicheiroExportado in the same busy state the other handlers use: a wait
    ''' cursor and a disabled gbMain, both restored in Finally.
    ''' </summary>
    Private Sub CriarCópiaDeFicheiroToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CriarCópiaDeFicheiroToolStripMenuItem.Click
        Try
            ' Set State machine
            Me.Cursor = Cursors.WaitCursor
            gbMain.Enabled = False

            Go_CriarCopiaFicheiroExportado()
        Catch ex As Exception
            M_Log.ProcessError("CriarCópiaDeFicheiroToolStripMenuItem_Click", ex.ToString)
        Finally
            ' Unset State machine
            Me.Cursor = Cursors.Default
            gbMain.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Wraps Go_ApagarRegistoExportado in the busy state. The delete routine shows its own
    ''' confirmation and error messages.
    ''' </summary>
    Private Sub ApagarRegistoToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ApagarRegistoToolStripMenuItem.Click
        Try
            ' Set State machine
            Me.Cursor = Cursors.WaitCursor
            gbMain.Enabled = False

            Go_ApagarRegistoExportado()
        Catch ex As Exception
            M_Log.ProcessError("ApagarRegistoToolStripMenuItem_Click", ex.ToString)
        Finally
            ' Unset State machine
            Me.Cursor = Cursors.Default
            gbMain.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Wraps the spreadsheet export of the batch grid in the busy state.
    ''' </summary>
    Private Sub ListaDeFicheirosToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListaDeFicheirosToolStripMenuItem.Click
        Try
            ' Set State machine
            Me.Cursor = Cursors.WaitCursor
            gbMain.Enabled = False

            Go_XLSExport_DataGridViewFiles_FromGrid()

        Catch ex As Exception
            M_Log.ProcessError("ListaDeFicheirosToolStripMenuItem_Click", ex.ToString)
        Finally
            ' Unset State machine
            Me.Cursor = Cursors.Default
            gbMain.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Wraps the spreadsheet export of the process grid in the busy state.
    ''' </summary>
    Private Sub ListaDeInjunçõesToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListaDeInjunçõesToolStripMenuItem.Click
        Try
            ' Set State machine
            Me.Cursor = Cursors.WaitCursor
            gbMain.Enabled = False

            Go_XLSExport_DataGridViewInjuncoes_FromGrid()

        Catch ex As Exception
            M_Log.ProcessError("ListaDeInjunçõesToolStripMenuItem_Click", ex.ToString)
        Finally
            ' Unset State machine
            Me.Cursor = Cursors.Default
            gbMain.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Runs Go_ReformTables4Confirmado and then Go_ReformTables4DocPaths in that order. An
    ''' exception from either one is shown in a message box rather than logged.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            M_DBFunctions.Go_ReformTables4Confirmado()
            M_DBFunctions.Go_ReformTables4DocPaths()
            MsgBox("The End.")
        Catch ex As Exception
            MsgBox("Erro (Button1_Click) : " & ex.ToString, MsgBoxStyle.Critical, "Atenção")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Sets CONFIRMADO on the selected batch to the value chosen in ComboConfirmado and mirrors the
    ''' change into the grid cell without reloading the grid.
    ''' </summary>
    Private Sub btnGravarConfirmFiles_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGravarConfirmFiles.Click
        Dim theSQL As String
        Dim mCnn As New cSQL

        Try
            ' Set State machine
            Me.Cursor = Cursors.WaitCursor
            gbMain.Enabled = False

            Dim theNovosValores As Long
            Dim theSeq As Long

            Dim theTotErros As Long = 0

            If chkConfirmado.Checked Then
                ' The batch grid has MultiSelect set to False, so at most one row is selected and
                ' the loop below runs once.
                If DataGridViewFiles.SelectedRows.Count > 0 Then
                    If MsgBox("Foi selecionada a opção para alterar o estado de confirmado dos ficheiros selecionados." & vbCrLf & "Deseja Continuar?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Atenção") = MsgBoxResult.Yes Then

                        ' Index 0 gives 0 (not confirmed) and any other index gives 1.
                        theNovosValores = IIf(ComboConfirmado.SelectedIndex = 0, 0, 1)
                        mCnn.jdbConnectionString = M_Base._ConnectionString

                        For theSeq = 1 To DataGridViewFiles.SelectedRows.Count

                            theSQL = "UPDATE INJUNCAOEXPORTACAO SET CONFIRMADO=" & theNovosValores & " WHERE  ID_FICHEIRO=" & DataGridViewFiles.SelectedRows(0).Cells("Nº Ficheiro").Value
                            mCnn.jdbConnectionString = M_Base._ConnectionString
                            mCnn.JExecuteSQL(theSQL, True)
                            If mCnn.ErrorNumber = 0 Then
                                ' Updates the cell in place using the same blank or "Sim" display
                                ' as DoSearchFiles, and logs the change only when the UPDATE
                                ' succeeded.
                                DataGridViewFiles.SelectedRows(0).Cells("Confirmado").Value = IIf(theNovosValores = 0, "", "Sim")
                                M_Log.ProcessLog("Alterado estado Confirmado Nr. Ficheiro : " & DataGridViewFiles.SelectedRows(0).Cells("Nº Ficheiro").Value & " -> " & IIf(theNovosValores = 0, "Não", "Sim"))
                            Else
                                theTotErros += 1
                            End If
                            mCnn.SqlCloseConnection()
                            System.Windows.Forms.Application.DoEvents()
                        Next

                        If theTotErros > 0 Then
                            MsgBox("Foram detectados " & theTotErros & " erro(s) durante a alteração do estado confirmado!" & vbCrLf & "O registo selecionado poderá não ter o estado confirmado actualizado.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Atenção")
                        Else
                            MsgBox("Actualização terminada!", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Atenção")
                        End If

                    End If

                Else
                    MsgBox("Não há ficheiros de injunção seleccionados.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Atenção")
                End If
            Else

                MsgBox("Não estão seleccionados critérios de alteração de dados (Confirmado).", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Atenção")
            End If
        Catch ex As Exception
            M_Log.ProcessError("btnGravarConfirmFiles_Click", ex.ToString)
        Finally
            mCnn = Nothing
            ' Unset State machine
            Me.Cursor = Cursors.Default
            gbMain.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Returns the full path of the batch file when the record exists and the file is on disk. It
    ''' returns an empty string when there is no record, the query fails or the file is missing.
    ''' </summary>
    Private Function Get_FilePathFromIdFicheiro(ByVal IdFicheiro As Long) As String
        Dim theFilePath As String = ""
        Dim cnn As New cSQL

        Try
            cnn.jdbConnectionString = M_Base._ConnectionString

            Dim theSql As String = "SELECT FILEPATH, FILENAME FROM INJUNCAOEXPORTACAO WHERE ID_FICHEIRO = " & IdFicheiro
            Dim dt As SqlClient.SqlDataReader = cnn.JExecuteSQL(theSql, True, False)

            If cnn.ErrorNumber = 0 Then
                ' HasRows is checked before Read here, so an unknown id leaves the result empty.
                If dt.HasRows Then
                    dt.Read()
                    Dim theDestFile As String
                    ' Built by the same direct concatenation of _DocPath, FILEPATH and FILENAME
                    ' used by the copy and delete routines.
                    theDestFile = M_Base._DocPath & Trim(dt("FILEPATH")) & Trim(dt("FILENAME"))
                    If File.Exists(theDestFile) Then
                        theFilePath = theDestFile
                    End If
                End If
                cnn.JEndExecuteSQL(dt)
            End If
        Catch ex As Exception
            M_Log.ProcessError("Get_FilePathFromIdFicheiro", ex.ToString)
        Finally
            cnn = Nothing
        End Try
        Get_FilePathFromIdFicheiro = theFilePath
    End Function

    ''' <summary>
    ''' Checks the selected batch's file through Get_FilePathFromIdFicheiro. An empty path means
    ''' either no record or no file on disk, and with no selection nothing happens.
    ''' </summary>
    Private Sub ListaDeConteudoDeFicheiroBaseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListaDeConteudoDeFicheiroBaseToolStripMenuItem.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            gbMain.Enabled = False
            If Me.DataGridViewFiles.SelectedRows.Count > 0 Then
                Dim sFilePath As String = Get_FilePathFromIdFicheiro(Me.DataGridViewFiles.SelectedRows(0).Cells("Nº Ficheiro").Value)
                If sFilePath <> "" Then
                    MsgBox("Comentado")
                Else
                    MsgBox("Não foi possivel detectar o ficheiro no Disco!", MsgBoxStyle.Critical, "Atenção")
                End If
            End If
        Catch ex As Exception
            M_Log.ProcessError("ListaDeConteudoDeFicheiroToolStripMenuItem_Click", ex.ToString)
        Finally
            Me.Cursor = Cursors.Default
            gbMain.Enabled = True
        End Try
    End Sub

    Private Sub DataGridViewFiles_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewFiles.CellContentClick

    End Sub

    ''' <summary>
    ''' Shows the XML validation form modally. Close and Dispose are called afterwards because a
    ''' form shown with ShowDialog is not disposed when the user closes it.
    ''' </summary>
    Private Sub ValidarFicheirosToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ValidarFicheirosToolStripMenuItem.Click
        Try
            Dim valXML As New frmValidateXML
            valXML.ShowDialog()
            valXML.Close()
            valXML.Dispose()
        Catch ex As Exception
            MsgBox("Erro (frmMain_KeyDown) : " & ex.ToString, MsgBoxStyle.Critical, "Atenção")
        End Try
    End Sub

    Private Sub InjunçõesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InjunçõesToolStripMenuItem.Click

    End Sub
End Class
