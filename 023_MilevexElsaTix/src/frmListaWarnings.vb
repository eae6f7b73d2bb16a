' Shows a grid listing the export errors and warnings held in the shared arrays
' aListaErrorsExportacao and aListaWarningsExportacao, and lets the user jump to the matching node
' in the main form's preview tree. Go_frmListaWarnings fills the grid and then shows the form. The
' refresh menu rebuilds the grid from the arrays. Both export menus read the same two arrays, or
' the grid, and write an Excel or tab-separated text file. Disposing the form clears the main
' form's reference to it, and every handler reports exceptions through ProcessError.
Imports System.IO

Public Class frmListaWarnings
    ''' <summary>
    ''' Main form that owns the preview tree; it must be set before a double-click or disposal,
    ''' because both dereference it.
    ''' </summary>
    Public FrmM As frmMain


    ''' <summary>
    ''' No value is ever assigned, so the caller always receives 0. The grid is filled before Show
    ''' so the form first appears with its rows.
    ''' </summary>
    Public Function Go_frmListaWarnings() As Long

        Try

            Call Go_FillGridWarnings()
            Me.Show()
            Me.Focus()

        Catch ex As Exception
            Call ProcessError("Go_frmListaWarnings", ex.ToString)
        End Try

    End Function


    ''' <summary>
    ''' Returns False in all cases, because no value is assigned. A fresh DataTable is built on each
    ''' call and replaces the grid's DataSource, so calling it again reloads the rows rather than
    ''' appending them.
    ''' </summary>
    Private Function Go_FillGridWarnings() As Boolean

        Dim GridTBL As New DataTable

        Try

            GridTBL.Columns.Clear()

            GridTBL.Columns.Add("Ctr")
            GridTBL.Columns.Add("Tipo")
            GridTBL.Columns.Add("Referência")
            GridTBL.Columns.Add("Pré-Informação")
            GridTBL.Columns.Add("Informação")
            GridTBL.Columns.Add("Descrição")

            Dim ROW As DataRow
            Dim THERES As Long


            ' Index 0 of each array is skipped; an array whose upper bound is 0 adds no rows.
            For THERES = 1 To UBound(aListaErrorsExportacao)

                ROW = GridTBL.NewRow
                ' Ctr holds the array index, not a running row number, so the warning rows restart
                ' at 1. The double-click handler combines Ctr with Tipo to find the source entry
                ' again.
                ROW("Ctr") = THERES
                ROW("Tipo") = "Erro"
                ROW("Referência") = aListaErrorsExportacao(THERES).Referencia
                ROW("Pré-Informação") = aListaErrorsExportacao(THERES).PreInfo
                ROW("Informação") = aListaErrorsExportacao(THERES).Info
                ROW("Descrição") = aListaErrorsExportacao(THERES).WarningErro
                GridTBL.Rows.Add(ROW)
                ' Lets the UI process messages while a long list is loaded.
                Application.DoEvents()

            Next

            For THERES = 1 To UBound(aListaWarningsExportacao)

                ROW = GridTBL.NewRow
                ROW("Ctr") = THERES
                ROW("Tipo") = "Aviso"
                ROW("Referência") = aListaWarningsExportacao(THERES).Referencia
                ROW("Pré-Informação") = aListaWarningsExportacao(THERES).PreInfo
                ROW("Informação") = aListaWarningsExportacao(THERES).Info
                ROW("Descrição") = aListaWarningsExportacao(THERES).WarningErro
                GridTBL.Rows.Add(ROW)
                Application.DoEvents()

            Next


            With Me.GridWarnings


                .DataSource = GridTBL
                .MultiSelect = False
                .AllowDrop = False
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2
                .RowHeadersBorderStyle = DataGridViewHeaderBorderStyle.None
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                .RowHeadersVisible = False

                ' Hides Ctr, which is needed only to look up the row's source entry.
                .Columns(0).Visible = False


                .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

                .StandardTab = True

                .AllowUserToResizeRows = False
                .AllowUserToResizeColumns = True

                .Refresh()

            End With


        Catch ex As Exception
            Call ProcessError("Go_FillGridWarnings", ex.ToString)
        End Try


    End Function

    Private Sub frmListaWarnings_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        Try
            Me.GridWarnings.Focus()

        Catch ex As Exception
            Call ProcessError("frmListaWarnings_Activated", ex.ToString)
        End Try
    End Sub


    Public Sub Go_XLSExport_DataGridViewWarnings_FromGrid()
        Try

            ' Both the work directory and the temporary file name come from _RemotePath.
            Dim DIR As String = _RemotePath & "Exportar\"

            ' The name is built from the current year, month and day (4, 2 and 2 digits), an
            ' underscore, then the hour, minute and second (2 digits each), so exports made in
            ' different seconds get different names.
            Dim FILENAME As String = "ListaWarningsErrors_" & Format(Year(Now), "0000") & Format(Month(Now), "00") & Format(Now.Day, "00") & "_" & Format(Hour(Now), "00") & Format(Minute(Now), "00") & Format(Second(Now), "00")

            Dim XLSFILE As String = ExportGridView2Excel(DIR, FILENAME, GridWarnings, "Lista de Avisos/Erros", "Injunções em Lote", LabProgress, 2)

            ' Save-as is offered only when the export actually produced a file; an empty
            ' Go_SaveAsFile result means nothing was chosen, so Explorer is not opened.
            If File.Exists(XLSFILE) Then

                Dim FILENAME2SAVE As String = Go_SaveAsFile(XLSFILE, ".xls", "Export", "xls|*.xls|xlsx|*.xlsx|todos|*.*")

                If FILENAME2SAVE <> "" Then
                    Shell("explorer """ & FILENAME2SAVE & """", AppWinStyle.NormalFocus)
                End If

            End If


        Catch ex As Exception
            ProcessError("Go_XLSExport_DataGridViewWarnings_FromGrid", ex.ToString)
        Finally
            ' Resets the progress label even when the export fails.
            LabProgress.Text = "..."
        End Try

    End Sub


    Private Sub GridWarnings_CellDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles GridWarnings.CellDoubleClick
        Try

            If GridWarnings.SelectedRows.Count > 0 Then

                ' The row's Tipo chooses which array its hidden Ctr value indexes. The tree node
                ' stored with that entry then becomes the preview's selection.
                If GridWarnings.Rows(GridWarnings.SelectedRows.Item(0).Index).Cells("TIPO").Value = "Aviso" Then
                    FrmM.TreeViewPreview.SelectedNode = aListaWarningsExportacao(GridWarnings.Rows(GridWarnings.SelectedRows.Item(0).Index).Cells(0).Value).WarningErrorNode
                ElseIf GridWarnings.Rows(GridWarnings.SelectedRows.Item(0).Index).Cells("TIPO").Value = "Erro" Then
                    FrmM.TreeViewPreview.SelectedNode = aListaErrorsExportacao(GridWarnings.Rows(GridWarnings.SelectedRows.Item(0).Index).Cells(0).Value).WarningErrorNode
                End If
                FrmM.TreeViewPreview.Focus()

            End If

        Catch ex As Exception
            Call ProcessError("GridWarnings_CellDoubleClick", ex.ToString)
        End Try
    End Sub


    Private Sub ParaTxtToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ParaTxtToolStripMenuItem.Click

        Try
            Dim THERES As Integer
            Dim stText As String = ""

            ' Builds a tab-separated listing with a header line, all errors first and then all
            ' warnings. Unlike the grid, it has no counter column.
            stText = stText & "TIPO" & vbTab & "REFERÊNCIA" & vbTab & "PRÉ-INFO" & vbTab & "INFO" & vbTab & "WARNING" & vbCrLf

            For THERES = 1 To UBound(aListaErrorsExportacao)
                stText = stText & "Erro" & vbTab & aListaErrorsExportacao(THERES).Referencia & vbTab & aListaErrorsExportacao(THERES).PreInfo & vbTab & aListaErrorsExportacao(THERES).Info & vbTab & aListaErrorsExportacao(THERES).WarningErro & vbCrLf
            Next

            For THERES = 1 To UBound(aListaWarningsExportacao)
                stText = stText & "Aviso" & vbTab & aListaWarningsExportacao(THERES).Referencia & vbTab & aListaWarningsExportacao(THERES).PreInfo & vbTab & aListaWarningsExportacao(THERES).Info & vbTab & aListaWarningsExportacao(THERES).WarningErro & vbCrLf
            Next

            ' The text is first written to a fixed file under _RemotePath, and that file is then
            ' offered through save-as. Notepad opens only when a target name comes back.
            WriteFile(_RemotePath & "LogExportInjuncoes.txt", stText, True)

            Dim strTxtFile2Save As String = Go_SaveAsFile(_RemotePath & "LogExportInjuncoes.txt", ".txt", "LogExportInjuncoes", "txt|*.txt|todos|*.*")
            If strTxtFile2Save <> "" Then
                Shell("notepad """ & strTxtFile2Save & """", AppWinStyle.NormalFocus)
            End If

        Catch ex As Exception
            ProcessError("ButtxtFile_Click", ex.ToString)
        End Try

    End Sub

    Private Sub ParaxlsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ParaxlsToolStripMenuItem.Click
        Try
            ' Disables the main group box and shows a wait cursor for the length of the export.
            ' Finally restores both, even if the export throws.
            Me.Cursor = Cursors.WaitCursor
            GroupBoxMain.Enabled = False

            Call Go_XLSExport_DataGridViewWarnings_FromGrid()

        Catch ex As Exception
            ProcessError("btnExportXLS_Click", ex.ToString)
        Finally
            Me.Cursor = Cursors.Default
            GroupBoxMain.Enabled = True
        End Try
    End Sub

    Private Sub ActualizToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ActualizToolStripMenuItem.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            GroupBoxMain.Enabled = False

            Call Go_FillGridWarnings()

        Catch ex As Exception
            ProcessError("ActualizToolStripMenuItem_Click", ex.ToString)
        Finally
            Me.Cursor = Cursors.Default
            GroupBoxMain.Enabled = True
        End Try
    End Sub

    Private Sub frmListaWarnings_Disposed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Disposed
        Try

            ' Clears the main form's reference so that it does not keep pointing at the disposed
            ' form.
            FrmM.frmWarningsErrors = Nothing

        Catch ex As Exception
            ProcessError("frmListaWarnings_Disposed", ex.ToString)
        End Try
    End Sub


End Class
