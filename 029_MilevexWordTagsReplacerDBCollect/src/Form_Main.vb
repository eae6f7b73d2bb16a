' Lets the user view the reference Word tags and edit two lists of user-defined tags, with the
' replacement settings kept in text files under M_Main.PP.XMLPath. On load, Fill_Data resets the
' option controls and fills them and both editable grids from those files. Fill_WordTagsRef then
' fills the read-only reference grid from M_WordReferenceTags.WordReferenceTags. The validators
' and the "add to list" action read that same array, so it must be loaded before they run.
' Gravar_Dados writes the controls and both grids back to the same file paths the fills read.
' Every handler catches its own exceptions and sends them to M_Log instead of raising them.
Imports Milevex.WordTagsReplacerDBCollectorGeneric
Imports Util.o.Log.clsMain
Imports System.IO
Imports Util.o.Excel.ClsMain

Public Class Form_Main

#Region " FILLs "
    ''' <summary>
    ''' Reloads the reference tags through Get_WordReferenceTags(True) on every call. It then
    ''' rebuilds a new DataTable and binds it to GridWordTagsRefDB, replacing whatever the grid
    ''' showed before, so each filter change starts from fresh data.
    ''' </summary>
    Private Function Fill_WordTagsRef(ByVal Filter As String) As Boolean
        Dim DT As New DataTable
        Try
            '
            M_WordReferenceTags.Get_WordReferenceTags(True)


            '
            DT.Columns.Clear()
            DT.Columns.Add("CTR")
            DT.Columns.Add("ENTIDADE")
            DT.Columns.Add("TAG")
            DT.Columns.Add("DESCRIÇÃO")


            '
            Dim DR As DataRow
            Dim i As Long
            Dim FillRow As Boolean
            ' The reference array is read from index 1, so any element at index 0 never reaches
            ' the grid.
            For i = 1 To UBound(M_WordReferenceTags.WordReferenceTags)
                ' An empty filter keeps every row. Otherwise a row is kept when Entidade, Tag or
                ' Descricao contains the filter as a case-insensitive substring; for example,
                ' filter "cli" keeps a row whose Tag is "CLIENTE".
                FillRow = False

                '
                If Filter = "" Then
                    FillRow = True
                ElseIf InStr(M_WordReferenceTags.WordReferenceTags(i).Entidade, Filter, CompareMethod.Text) > 0 Or _
                    InStr(M_WordReferenceTags.WordReferenceTags(i).Tag, Filter, CompareMethod.Text) > 0 Or _
                    InStr(M_WordReferenceTags.WordReferenceTags(i).Descricao, Filter, CompareMethod.Text) > 0 _
                Then
                    FillRow = True
                End If


                If FillRow Then
                    DR = DT.NewRow
                    ' CTR holds the array index, not the grid row number, so after filtering the
                    ' values have gaps (for example 3, 7, 12).
                    DR.Item("CTR") = i
                    DR.Item("ENTIDADE") = M_WordReferenceTags.WordReferenceTags(i).Entidade
                    DR.Item("TAG") = M_WordReferenceTags.WordReferenceTags(i).Tag
                    DR.Item("DESCRIÇÃO") = M_WordReferenceTags.WordReferenceTags(i).Descricao

                    DT.Rows.Add(DR)
                End If
            Next


            With GridWordTagsRefDB

                .DataSource = DT

                ' The reference grid uses the same row-header multi-select setup as the two
                ' editable grids, because the add-to-list and export actions work on SelectedRows.
                .MultiSelect = True
                .AllowDrop = False
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2
                .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
                .RowHeadersVisible = True
                .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                .AllowUserToResizeRows = False
                .AllowUserToResizeColumns = True

                .Refresh()
            End With


        Catch ex As Exception
            M_Log.WriteLog("", ex.ToString, eLogtype.Erro, True)
        End Try
    End Function
    ''' <summary>
    ''' Returns True only when the whole read succeeds. The controls are set to defaults first, so a
    ''' failed read leaves them at replace type 0, "_" and the alias box unchecked.
    ''' </summary>
    Private Function Fill_UserConfig() As Boolean
        Dim MUserConfig As ClsMain.sUserConfig = Nothing
        Fill_UserConfig = False
        Try
            '
            RBReplace0.Checked = True
            RBReplace1.Checked = False
            RBReplace2.Checked = False
            txtReplaceChar.Text = "_"
            chkUserTagsAlias.Checked = False
            ' The file name is appended straight to XMLPath, so XMLPath must already end with a
            ' path separator.
            MUserConfig = ClsMain.Get_UserConfigInfo(M_Main.PP.XMLPath & M_Main.PP.FileName_UserConfig)
            ' A ReplaceType that matches none of the three cases leaves the radio buttons at the
            ' RBReplace0 default set above.
            Select Case MUserConfig.ReplaceType
                Case ClsMain.eReplaceType.Completa
                    RBReplace0.Checked = True
                    RBReplace1.Checked = False
                    RBReplace2.Checked = False
                Case ClsMain.eReplaceType.Contextual
                    RBReplace0.Checked = False
                    RBReplace1.Checked = True
                    RBReplace2.Checked = False
                Case ClsMain.eReplaceType.Explicita
                    RBReplace0.Checked = False
                    RBReplace1.Checked = False
                    RBReplace2.Checked = True
            End Select
            txtReplaceChar.Text = MUserConfig.Char2Replace
            ' Only 0 clears the alias check box; any other value checks it.
            If MUserConfig.UserDefinedTags_User = 0 Then
                chkUserTagsAlias.Checked = False
            Else
                chkUserTagsAlias.Checked = True
            End If


            Fill_UserConfig = True


        Catch ex As Exception
            M_Log.WriteLog("", ex.ToString, eLogtype.Erro, True)
            Fill_UserConfig = False
        End Try
    End Function
    ''' <summary>
    ''' Rebuilds the DB user-tag grid from the array returned for FileName_UserDefinedTags_DB. Rows
    ''' and columns are cleared first, so calling it again never duplicates data.
    ''' </summary>
    Private Function Fill_DataGridUserDefinedTagDB() As Boolean
        Dim MUserDefinedTag As ClsMain.sUserDefinedTagDB() = Nothing
        Try
            '
            MUserDefinedTag = ClsMain.Get_UserDefinedTagDBArray(M_Main.PP.XMLPath & M_Main.PP.FileName_UserDefinedTags_DB)


            '
            DataGridUserDefinedTagDB.Rows.Clear()
            ' Gravar_Dados, the validators and the remove prompts all look cells up by the column
            ' names "TAG" and "COMENTARIO", so these names must stay as they are.
            DataGridUserDefinedTagDB.Columns.Clear()
            DataGridUserDefinedTagDB.Columns.Add("TAG", "TAG")
            DataGridUserDefinedTagDB.Columns.Add("COMENTARIO", "COMENTARIO")

            Dim i As Long
            ' Array element i goes to grid row i-1 (element 1 goes to row 0), and element 0 is
            ' skipped. When UBound is 0, the grid stays empty.
            For i = 1 To UBound(MUserDefinedTag)
                DataGridUserDefinedTagDB.Rows.Add()
                DataGridUserDefinedTagDB.Rows.Item(CInt(i - 1)).Cells("TAG").Value = MUserDefinedTag(i).Tag
                DataGridUserDefinedTagDB.Rows.Item(CInt(i - 1)).Cells("COMENTARIO").Value = MUserDefinedTag(i).Comentario
            Next


            '
            With DataGridUserDefinedTagDB
                .MultiSelect = True
                .AllowDrop = False
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2
                .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
                .RowHeadersVisible = True
                .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                .AllowUserToResizeRows = False
                .AllowUserToResizeColumns = True

                .Refresh()
            End With
        Catch ex As Exception
            M_Log.WriteLog("", ex.ToString, eLogtype.Erro, True)
            Fill_DataGridUserDefinedTagDB = False
        End Try
    End Function
    ''' <summary>
    ''' Does the same as the DB grid fill, with an extra INFO column, reading
    ''' FileName_UserDefinedTags_User.
    ''' </summary>
    Private Function Fill_DataGridUserDefinedTagUser() As Boolean
        Dim MUserDefinedTag As ClsMain.sUserDefinedTagUser() = Nothing
        Try
            '
            MUserDefinedTag = ClsMain.Get_UserDefinedTagUserArray(M_Main.PP.XMLPath & M_Main.PP.FileName_UserDefinedTags_User)


            '
            DataGridUserDefinedTagUser.Rows.Clear()
            DataGridUserDefinedTagUser.Columns.Clear()
            DataGridUserDefinedTagUser.Columns.Add("TAG", "TAG")
            DataGridUserDefinedTagUser.Columns.Add("INFO", "INFO")
            DataGridUserDefinedTagUser.Columns.Add("COMENTARIO", "COMENTARIO")


            Dim i As Long
            ' The same 1-based-to-row mapping as the DB grid: element i lands in row i-1.
            For i = 1 To UBound(MUserDefinedTag)
                DataGridUserDefinedTagUser.Rows.Add()
                DataGridUserDefinedTagUser.Rows.Item(CInt(i - 1)).Cells("TAG").Value = MUserDefinedTag(i).Tag
                DataGridUserDefinedTagUser.Rows.Item(CInt(i - 1)).Cells("INFO").Value = MUserDefinedTag(i).Info
                DataGridUserDefinedTagUser.Rows.Item(CInt(i - 1)).Cells("COMENTARIO").Value = MUserDefinedTag(i).Comentario
            Next


            '
            With DataGridUserDefinedTagUser
                .MultiSelect = True
                .AllowDrop = False
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2
                .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
                .RowHeadersVisible = True
                .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                .AllowUserToResizeRows = False
                .AllowUserToResizeColumns = True

                .Refresh()
            End With

        Catch ex As Exception
            M_Log.WriteLog("", ex.ToString, eLogtype.Erro, True)
            Fill_DataGridUserDefinedTagUser = False
        End Try
    End Function
    ''' <summary>
    ''' Fill_Data runs before Fill_WordTagsRef(""). The empty filter shows every reference tag and
    ''' also loads the array the validators check against.
    ''' </summary>
    Private Sub Form_Main_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try

            Call Fill_Data()
            Call Fill_WordTagsRef("")

        Catch ex As Exception
            M_Log.WriteLog("", ex.ToString, eLogtype.Erro, True)
        End Try
    End Sub
#End Region

#Region " GRAVAR "
    ''' <summary>
    ''' Saves the three files in a fixed order: config, DB tags, user tags. If a write throws, the
    ''' function returns False, and any files written before it stay changed.
    ''' </summary>
    Private Function Gravar_Dados() As Boolean
        Try
            '
            Gravar_Dados = False


            '
            Dim PreProcessamentoString As String = ""
            ' The config file is three lines: the replace type digit (0, 1 or 2), the replace
            ' character, and 1 or 0 for the alias box. For example, Contextual with "_" and the
            ' box checked gives "1", "_", "1".
            If RBReplace0.Checked Then
                PreProcessamentoString = "0"
            ElseIf RBReplace1.Checked Then
                PreProcessamentoString = "1"
            ElseIf RBReplace2.Checked Then
                PreProcessamentoString = "2"
            End If
            PreProcessamentoString &= vbNewLine & txtReplaceChar.Text
            If chkUserTagsAlias.Checked Then
                PreProcessamentoString &= vbNewLine & "1"
            Else
                PreProcessamentoString &= vbNewLine & "0"
            End If
            ' This writes to the same path Fill_UserConfig reads, so the next load shows these
            ' values.
            File.WriteAllText(M_Main.PP.XMLPath & M_Main.PP.FileName_UserConfig, PreProcessamentoString)

            '
            If DataGridUserDefinedTagDB.IsCurrentCellDirty Then
                ' Commits a cell still being edited, so its typed value is part of the text built
                ' below.
                DataGridUserDefinedTagDB.CommitEdit(DataGridViewDataErrorContexts.Commit)
            End If

            '
            Dim DataGrid As String = ""
            Dim i As Integer
            ' Each row becomes "TAG|COMENTARIO;" followed by a newline, and "|COMENTARIO" is left
            ' out when the comment is blank. For example, tag "NOME" with no comment gives
            ' "NOME;".
            For i = 0 To DataGridUserDefinedTagDB.Rows.Count - 1
                ' Trim returns "" for a Nothing cell, so rows with an empty or whitespace-only TAG
                ' are dropped and never reach the file.
                If Trim(DataGridUserDefinedTagDB.Rows(i).Cells("TAG").Value) <> "" Then
                    DataGrid &= Trim(DataGridUserDefinedTagDB.Rows(i).Cells("TAG").Value)

                    If Trim(DataGridUserDefinedTagDB.Rows(i).Cells("COMENTARIO").Value) <> "" Then
                        DataGrid &= "|" & Trim(DataGridUserDefinedTagDB.Rows(i).Cells("COMENTARIO").Value)
                    End If

                    ' The ";" ends each entry, and the entry is written even when only the tag is
                    ' present.
                    DataGrid &= ";" & vbNewLine
                End If
            Next

            '
            File.WriteAllText(M_Main.PP.XMLPath & M_Main.PP.FileName_UserDefinedTags_DB, DataGrid)


            '
            If DataGridUserDefinedTagUser.IsCurrentCellDirty Then
                ' Same commit as for the DB grid, so the edit in progress in this grid is saved
                ' too.
                DataGridUserDefinedTagUser.CommitEdit(DataGridViewDataErrorContexts.Commit)
            End If


            '
            DataGrid = ""
            ' Each row becomes "TAG=INFO|COMENTARIO;", and each optional part is left out when
            ' blank. For example, tag "X" with info "Y" and no comment gives "X=Y;".
            For i = 0 To DataGridUserDefinedTagUser.Rows.Count - 1
                If Trim(DataGridUserDefinedTagUser.Rows(i).Cells("TAG").Value) <> "" Then
                    DataGrid &= Trim(DataGridUserDefinedTagUser.Rows(i).Cells("TAG").Value)

                    If Trim(DataGridUserDefinedTagUser.Rows(i).Cells("INFO").Value) <> "" Then
                        DataGrid &= "=" & Trim(DataGridUserDefinedTagUser.Rows(i).Cells("INFO").Value)
                    End If

                    If Trim(DataGridUserDefinedTagUser.Rows(i).Cells("COMENTARIO").Value) <> "" Then
                        DataGrid &= "|" & Trim(DataGridUserDefinedTagUser.Rows(i).Cells("COMENTARIO").Value)
                    End If

                    DataGrid &= ";" & vbNewLine
                End If
            Next

            '
            File.WriteAllText(M_Main.PP.XMLPath & M_Main.PP.FileName_UserDefinedTags_User, DataGrid)


            '
            Gravar_Dados = True


        Catch ex As Exception
            M_Log.WriteLog("", ex.ToString, eLogtype.Erro, True)
            Gravar_Dados = False
        End Try
    End Function
#End Region


#Region " Colector File "
    ''' <summary>
    ''' Resets the option controls to defaults and then fills the config controls and both user-tag
    ''' grids. Each Set_FilesInfo_Old2New call runs before the fill that reads the same target file,
    ''' so its effect on that file is in place before the read.
    ''' </summary>
    Public Function Fill_Data() As Boolean
        Try
            '
            RBReplace0.Checked = True
            RBReplace1.Checked = False
            RBReplace2.Checked = False
            txtReplaceChar.Text = "_"
            chkUserTagsAlias.Checked = False

            '
            ClsMain.Set_FilesInfo_Old2New(M_Main.PP.XMLPath, "ColectDefinition.txt", M_Main.PP.FileName_UserConfig)
            ' Fill_UserConfig sets the same defaults itself, so the reset above only matters if
            ' Set_FilesInfo_Old2New throws first.
            Call Fill_UserConfig()

            '
            ClsMain.Set_FilesInfo_Old2New(M_Main.PP.XMLPath, "USERDEFINEDTAGS.txt", M_Main.PP.FileName_UserDefinedTags_DB)
            ' The user-tag list has no Set_FilesInfo_Old2New step before it is filled.
            Call Fill_DataGridUserDefinedTagDB()

            '
            Call Fill_DataGridUserDefinedTagUser()


            '
        Catch ex As Exception
            M_Log.WriteLog("", ex.ToString, eLogtype.Erro, True)
        End Try
    End Function
#End Region


#Region " Menu Tags Editor "
    ''' <summary>
    ''' Loads the raw lines of the DB user-tag file into M_WordReferenceTags.WordUserDefinedTags and
    ''' returns True, but only when Dir finds the file. Otherwise the array is left untouched and
    ''' the function returns False.
    ''' </summary>
    Public Function Get_UserDefinedTags() As Boolean
        Try

            Get_UserDefinedTags = False


            ' Dir returns a non-empty name when the file exists with normal, read-only or archive
            ' attributes, so a missing file skips the read instead of throwing.
            If Dir(M_Main.PP.XMLPath & M_Main.PP.FileName_UserDefinedTags_DB, FileAttribute.ReadOnly Or FileAttribute.Archive) <> "" Then
                M_WordReferenceTags.WordUserDefinedTags = IO.File.ReadAllLines(M_Main.PP.XMLPath & M_Main.PP.FileName_UserDefinedTags_DB)
                Get_UserDefinedTags = True
            End If


        Catch ex As Exception
            M_Log.WriteLog("", ex.ToString, eLogtype.Erro, True)
            Get_UserDefinedTags = False
        End Try
    End Function
    ''' <summary>
    ''' Adds one blank row after confirmation. The row stays blank until edited, and Gravar_Dados
    ''' drops it if its TAG is still empty.
    ''' </summary>
    Private Sub AdicionarLinhaToolMenuUserTagsDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AdicionarLinhaToolMenuUserTagsDB.Click
        Try
            If MsgBox("Adicionar linha ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Atenção") = MsgBoxResult.Yes Then
                Cursor = Cursors.WaitCursor
                DataGridUserDefinedTagDB.Rows.Add()
            End If

        Catch ex As Exception
            M_Log.WriteLog("", ex.ToString, eLogtype.Erro, True)
        Finally
            Cursor = Cursors.Arrow
        End Try
    End Sub
    ''' <summary>
    ''' Removes the selected rows of the DB user-tag grid after one confirmation. The prompt shows
    ''' the row's tag and comment for a single selection, or only the count for several.
    ''' </summary>
    Private Sub RemoverLinhaToolMenuUserTagsDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoverLinhaToolMenuUserTagsDB.Click
        Try
            Cursor = Cursors.WaitCursor
            Dim RemoveRow As Boolean = False

            '
            If DataGridUserDefinedTagDB.SelectedRows.Count > 0 Then
                '
                If DataGridUserDefinedTagDB.SelectedRows.Count = 1 Then
                    If MsgBox("Apagar linha ?" & vbNewLine & vbNewLine & _
                        DataGridUserDefinedTagDB.SelectedRows(0).Cells("TAG").Value & " - " & _
                    DataGridUserDefinedTagDB.SelectedRows(0).Cells("COMENTARIO").Value, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Atenção") = MsgBoxResult.Yes Then
                        RemoveRow = True
                    End If
                Else
                    If MsgBox("Apagar linhas ?" + vbNewLine + _
                    "Foram selecionadas " & DataGridUserDefinedTagDB.SelectedRows.Count & " linhas para remover.", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Atenção") = MsgBoxResult.Yes Then
                        RemoveRow = True
                    End If
                End If

                '
                If RemoveRow Then
                    ' Each Remove shrinks SelectedRows, so the loop takes the last selected row
                    ' each time until none are left.
                    Do While DataGridUserDefinedTagDB.SelectedRows.Count > 0
                        DataGridUserDefinedTagDB.Rows.Remove(DataGridUserDefinedTagDB.SelectedRows(DataGridUserDefinedTagDB.SelectedRows.Count - 1))
                    Loop
                End If
            Else
                MsgBox("Não se encontra nenhuma linha selecionada!", MsgBoxStyle.Exclamation, "Atenção")
            End If


        Catch ex As Exception
            M_Log.WriteLog("", ex.ToString, eLogtype.Erro, True)
        Finally
            Cursor = Cursors.Arrow
        End Try
    End Sub
    ''' <summary>
    ''' Adds one blank row to the user-tag grid after confirmation. Unlike the DB version, the wait
    ''' cursor is shown before the prompt.
    ''' </summary>
    Private Sub AdicionarLinhaToolMenuUserTagsUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AdicionarLinhaToolMenuUserTagsUser.Click
        Try
            Cursor = Cursors.WaitCursor

            If MsgBox("Adicionar linha ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Atenção") = MsgBoxResult.Yes Then
                DataGridUserDefinedTagUser.Rows.Add()
            End If

        Catch ex As Exception
            M_Log.WriteLog("", ex.ToString, eLogtype.Erro, True)
        Finally
            Cursor = Cursors.Arrow
        End Try
    End Sub
    ''' <summary>
    ''' Works like the DB remove, but the single-row prompt also shows the INFO value.
    ''' </summary>
    Private Sub RemoverLinhaToolMenuUserTagsUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoverLinhaToolMenuUserTagsUser.Click
        Try
            Cursor = Cursors.WaitCursor
            Dim RemoveRow As Boolean = False

            '
            If DataGridUserDefinedTagUser.SelectedRows.Count > 0 Then
                '
                If DataGridUserDefinedTagUser.SelectedRows.Count = 1 Then
                    If MsgBox("Apagar linha ?" & vbNewLine & vbNewLine & _
                        DataGridUserDefinedTagUser.SelectedRows(0).Cells("TAG").Value & " - " & _
                        DataGridUserDefinedTagUser.SelectedRows(0).Cells("INFO").Value & " - " & _
                        DataGridUserDefinedTagUser.SelectedRows(0).Cells("COMENTARIO").Value, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Atenção") = MsgBoxResult.Yes Then
                        RemoveRow = True
                    End If
                Else
                    If MsgBox("Apagar linhas ?" + vbNewLine + _
                    "Foram selecionadas " & DataGridUserDefinedTagUser.SelectedRows.Count & " linhas para remover.", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Atenção") = MsgBoxResult.Yes Then
                        RemoveRow = True
                    End If
                End If

                '
                If RemoveRow Then
                    ' The same shrink-until-empty loop as in the DB remove.
                    Do While DataGridUserDefinedTagUser.SelectedRows.Count > 0
                        DataGridUserDefinedTagUser.Rows.Remove(DataGridUserDefinedTagUser.SelectedRows(DataGridUserDefinedTagUser.SelectedRows.Count - 1))
                    Loop
                End If
            Else
                MsgBox("Não se encontra nenhuma linha selecionada!", MsgBoxStyle.Exclamation, "Atenção")
            End If


        Catch ex As Exception
            M_Log.WriteLog("", ex.ToString, eLogtype.Erro, True)
        Finally
            Cursor = Cursors.Arrow
        End Try
    End Sub
    ''' <summary>
    ''' Checks every DB user tag in two passes: first that it exists in the reference tags, then
    ''' that it is not a repeat. Findings go in an ERRO column that appears only when there is at
    ''' least one error. The total counts error hits, so one row can add 2.
    ''' </summary>
    Private Sub ValidarToolMenuUserTagsDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ValidarToolMenuUserTagsDB.Click
        Try
            '
            Dim ErroCount_Total As Integer = 0
            Dim ErroCount_Row As Integer
            '
            Cursor = Cursors.WaitCursor
            If DataGridUserDefinedTagDB.IsCurrentCellDirty Then
                DataGridUserDefinedTagDB.CommitEdit(DataGridViewDataErrorContexts.Commit)
            End If


            '
            Dim ColErro_Add As Boolean = False
            ' Drops the ERRO column from the previous run, so earlier findings never linger on
            ' rows that are now valid.
            If DataGridUserDefinedTagDB.Columns.Item("ERRO") IsNot Nothing Then DataGridUserDefinedTagDB.Columns.Remove("ERRO")


            '
            Dim i As Integer
            Dim j As Integer
            Dim ValidRef_Flag As Boolean
            For i = 0 To DataGridUserDefinedTagDB.Rows.Count - 1
                ValidRef_Flag = False
                ErroCount_Row = 0
                ' An exact, case-sensitive match against each reference Tag from index 1. The
                ' first match ends the search.
                For j = 1 To UBound(M_WordReferenceTags.WordReferenceTags)
                    If M_WordReferenceTags.WordReferenceTags(j).Tag = DataGridUserDefinedTagDB.Rows(i).Cells("TAG").Value Then
                        ValidRef_Flag = True
                        Exit For
                    End If
                Next


                If ValidRef_Flag = False Then
                    ErroCount_Total += 1


                    If ColErro_Add = False Then
                        DataGridUserDefinedTagDB.Columns.Add("ERRO", "ERRO")
                        ColErro_Add = True
                    End If
                    ' The ERRO column was created just before this if it did not exist, so the
                    ' named cell is always there at this point.
                    DataGridUserDefinedTagDB.Rows.Item(i).Cells("ERRO").Value = "Não referênciada"
                End If
            Next


            '
            For i = 0 To DataGridUserDefinedTagDB.Rows.Count - 1
                ErroCount_Row = 0
                ' Counts rows 0..i that share row i's TAG. The first occurrence counts 1 and is
                ' not flagged, and each later copy is. For example, tags A, B, A flag only row 2,
                ' with a count of 2.
                For j = 0 To i
                    If DataGridUserDefinedTagDB.Rows(j).Cells("TAG").Value = DataGridUserDefinedTagDB.Rows(i).Cells("TAG").Value Then
                        ErroCount_Row += 1
                    End If
                Next


                If ErroCount_Row > 1 Then
                    ErroCount_Total += 1
                    If ColErro_Add = False Then
                        DataGridUserDefinedTagDB.Columns.Add("ERRO", "ERRO")
                        ColErro_Add = True
                    End If


                    ' A row already marked as not referenced gets a "/" separator, so its text
                    ' becomes "Não referênciada/Refrência Multipla". A row with no earlier error
                    ' gets the second message alone.
                    If DataGridUserDefinedTagDB.Rows.Item(i).Cells("ERRO").Value <> "" Then DataGridUserDefinedTagDB.Rows.Item(i).Cells("ERRO").Value += "/"
                    DataGridUserDefinedTagDB.Rows.Item(i).Cells("ERRO").Value += "Refrência Multipla"


                End If
            Next


            If ErroCount_Total > 0 Then
                MsgBox("Foram detectadas «" & ErroCount_Total & "» Tags inválidas!", MsgBoxStyle.Critical, "Atenção")
            Else
                MsgBox("Processo de validação terminado com sucesso!", MsgBoxStyle.Information, "Atenção")
            End If


        Catch ex As Exception
            M_Log.WriteLog("", ex.ToString, eLogtype.Erro, True)
        Finally
            Cursor = Cursors.Arrow
        End Try
    End Sub
    ''' <summary>
    ''' Checks only the lengths of the user tags: TAG and INFO must each be at most 250 characters.
    ''' Len of a Nothing cell is 0, so empty cells pass.
    ''' </summary>
    Private Sub ValidarToolMenuUserTagsUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ValidarToolMenuUserTagsUser.Click
        Try
            '
            Dim ErroCount_Total As Integer = 0
            Dim ColErro_Add As Boolean = False


            '
            Cursor = Cursors.WaitCursor
            If DataGridUserDefinedTagUser.IsCurrentCellDirty Then
                DataGridUserDefinedTagUser.CommitEdit(DataGridViewDataErrorContexts.Commit)
            End If

            '
            If DataGridUserDefinedTagUser.Columns.Item("ERRO") IsNot Nothing Then DataGridUserDefinedTagUser.Columns.Remove("ERRO")


            '
            Dim i As Integer
            Dim Erro_Msg As String
            For i = 0 To DataGridUserDefinedTagUser.Rows.Count - 1
                Erro_Msg = ""
                If Len(DataGridUserDefinedTagUser.Rows(i).Cells("TAG").Value) > 250 Then Erro_Msg = "Dimensão inválida «TAG» (Max 250)"
                ' This check runs after the TAG check, so when both are too long only the INFO
                ' message is shown, and the row counts once in the total.
                If Len(DataGridUserDefinedTagUser.Rows(i).Cells("INFO").Value) > 250 Then Erro_Msg = "Dimensão inválida «INFO» (Max 250)"


                If Erro_Msg <> "" Then
                    ErroCount_Total += 1
                    If ColErro_Add = False Then
                        DataGridUserDefinedTagUser.Columns.Add("ERRO", "ERRO")
                        ColErro_Add = True
                    End If
                    DataGridUserDefinedTagUser.Rows.Item(i).Cells("ERRO").Value = Erro_Msg
                End If
            Next
            If ErroCount_Total > 0 Then
                MsgBox("Foram detectadas «" & ErroCount_Total & "» Tags inválidas!", MsgBoxStyle.Critical, "Atenção")
            Else
                MsgBox("Processo de validação terminado com sucesso!", MsgBoxStyle.Information, "Atenção")
            End If


        Catch ex As Exception
            M_Log.WriteLog("", ex.ToString, eLogtype.Erro, True)
        Finally
            Cursor = Cursors.Arrow
        End Try
    End Sub
#End Region
#Region " ADD LIST "
    ''' <summary>
    ''' Copies the selected reference rows into new rows of the DB user-tag grid. TAG goes to TAG
    ''' and DESCRIÇÃO goes to COMENTARIO. Nothing is saved until Gravar_Dados runs.
    ''' </summary>
    Private Sub AdicionarAPalavrasChaveDBToolMenuListaTagsDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AdicionarAPalavrasChaveDBToolMenuListaTagsDB.Click
        Try
            '
            Dim RowInxex As Integer
            Dim AddTags As Boolean = False


            '
            Cursor = Cursors.WaitCursor


            '
            If GridWordTagsRefDB.SelectedRows.Count > 0 Then
                If GridWordTagsRefDB.SelectedRows.Count = 1 Then
                    If MsgBox("Adicionar Tag à lista de «Palavras Chave (DB)»?" & vbNewLine & vbNewLine & _
                        GridWordTagsRefDB.SelectedRows(0).Cells("TAG").Value & " - " & _
                        GridWordTagsRefDB.SelectedRows(0).Cells("DESCRIÇÃO").Value, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Atenção") = MsgBoxResult.Yes Then
                        AddTags = True
                    End If
                Else
                    If MsgBox("Adicionar Tags à lista de «Palavras Chave (DB)»?" + vbNewLine & _
                           GridWordTagsRefDB.SelectedRows.Count & " Tags selecionadas", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Atenção") = MsgBoxResult.Yes Then
                        AddTags = True
                    End If
                End If

                '
                If AddTags Then
                    Dim j As Long
                    ' There is no check for duplicates here. Adding a tag that is already listed
                    ' creates a repeat, which the DB validator then flags.
                    For j = 0 To GridWordTagsRefDB.SelectedRows.Count - 1


                        RowInxex = DataGridUserDefinedTagDB.Rows.Add()
                        DataGridUserDefinedTagDB.Item("TAG", RowInxex).Value = GridWordTagsRefDB.SelectedRows(CInt(j)).Cells("TAG").Value
                        DataGridUserDefinedTagDB.Item("COMENTARIO", RowInxex).Value = GridWordTagsRefDB.SelectedRows(CInt(j)).Cells("DESCRIÇÃO").Value
                    Next


                    '
                    MsgBox("Processo terminado!", MsgBoxStyle.Information, "Atenção")
                End If
            Else
                MsgBox("Não existe nenhuma linha selecionada", MsgBoxStyle.Information, "Atenção")
            End If



        Catch ex As Exception
            M_Log.WriteLog("", ex.ToString, eLogtype.Erro, True)
        Finally
            Cursor = Cursors.Arrow
        End Try
    End Sub

#End Region
#Region " EXPORT "
    ''' <summary>
    ''' Sends the given grid to Util.o.Excel with a timestamped file name, passing the grid's Tag as
    ''' the second argument. If Go_ExcelIO returns a path that exists, the file is opened through
    ''' explorer.
    ''' </summary>
    Private Function Go_ExportGrid2Xls(ByRef DataGrid As DataGridView) As Boolean
        Dim ClsExcel As New Util.o.Excel.ClsMain
        Try
            Dim tmp_Path As String = M_Main.PP.TmpWordTagsExport
            ' The name has a four-digit year followed by two-digit month, day, hour, minute and
            ' second, so two exports in the same second get the same name.
            Dim tmp_fileName As String = "WordTagsRef_" & _
                    Format(Now.Year, "0000") & _
                        Format(Now.Month, "00") & _
                        Format(Now.Day, "00") & _
                        Format(Now.Hour, "00") & _
                        Format(Now.Minute, "00") & _
                        Format(Now.Second, "00")


            With ClsExcel
                .FileName = tmp_fileName
                .FilePath = tmp_Path
                .Orientation = 2
                .StartLine = 1
                .StartColumn = 1
                .PoweredByText = "Produzido por Selnefen"
            End With

            ' An empty returned path, or one that does not exist, skips the opening step without
            ' any message.
            Dim ExcelFile As String = ClsExcel.Go_ExcelIO(DataGrid, DataGrid.Tag, "", Now)
            If ExcelFile <> "" AndAlso IO.File.Exists(ExcelFile) Then
                Shell("explorer " + ExcelFile, AppWinStyle.NormalFocus)
            End If


        Catch ex As Exception
            M_Log.WriteLog("", ex.ToString, eLogtype.Erro, True)
        Finally
            ClsExcel = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Writes the grid as tab-separated text to a timestamped .txt file in TmpWordTagsExport and
    ''' opens it. That path must end with a separator, because the name is appended directly.
    ''' </summary>
    Private Function Go_ExportGrid2txt(ByRef DataGrid As DataGridView) As Boolean
        Try
            '
            Dim ColumnCount As Integer = DataGrid.ColumnCount
            Dim LineCount As Integer = DataGrid.RowCount
            Dim i, j As Integer


            '
            Dim StrData As String
            StrData = ""


            '
            For i = 1 To ColumnCount
                ' The header line uses HeaderText, and every cell, including the last, is followed
                ' by a tab, so each line ends with a trailing tab.
                StrData &= DataGrid.Columns(i - 1).HeaderText & Chr(9)
            Next
            StrData &= vbNewLine


            '
            For j = 1 To LineCount
                For i = 1 To ColumnCount
                    ' A Nothing cell adds nothing but its tab, so the columns stay aligned.
                    StrData += DataGrid.Item(i - 1, j - 1).Value & Chr(9)
                Next
                StrData &= vbNewLine
            Next


            '
            Dim FilePath As String
            Dim FileName As String
            Dim FileFullName As String


            FilePath = M_Main.PP.TmpWordTagsExport
            FileName = "WordTagsRef_" & _
                Format(Now.Year, "0000") & _
                    Format(Now.Month, "00") & _
                    Format(Now.Day, "00") & _
                    Format(Now.Hour, "00") & _
                    Format(Now.Minute, "00") & _
                    Format(Now.Second, "00")


            FileName &= ".txt"

            '
            FileFullName = FilePath & FileName


            '
            IO.File.WriteAllText(FilePath & FileName, StrData)


            '
            If FileFullName <> "" AndAlso IO.File.Exists(FileFullName) Then
                ' The file was just written, so this check only fails if the write did not leave a
                ' file at that path.
                Shell("explorer " + FileFullName, AppWinStyle.NormalFocus)
            End If

        Catch ex As Exception
            M_Log.WriteLog("", ex.ToString, eLogtype.Erro, True)
        End Try
    End Function
    Private Sub XlsToolMenuListaTagsDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles XlsToolMenuListaTagsDB.Click
        Try
            Go_ExportGrid2Xls(GridWordTagsRefDB)
        Catch ex As Exception
            M_Log.WriteLog("", ex.ToString, eLogtype.Erro, True)
        End Try
    End Sub
    ''' <summary>
    ''' Only the text export shows the wait cursor, because the Excel export's wait is handled
    ''' inside Go_ExportGrid2Xls's callee, if anywhere.
    ''' </summary>
    Private Sub TxtToolMenuListaTagsDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtToolMenuListaTagsDB.Click
        Try
            Cursor = Cursors.WaitCursor
            Go_ExportGrid2txt(GridWordTagsRefDB)
        Catch ex As Exception
            M_Log.WriteLog("", ex.ToString, eLogtype.Erro, True)
        Finally
            Cursor = Cursors.Arrow
        End Try
    End Sub
    '
    Private Sub XlsToolMenuUserTagsDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles XlsToolMenuUserTagsDB.Click
        Try
            Go_ExportGrid2Xls(DataGridUserDefinedTagDB)
        Catch ex As Exception
            M_Log.WriteLog("", ex.ToString, eLogtype.Erro, True)
        End Try
    End Sub
    Private Sub TxtToolMenuUserTagsDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtToolMenuUserTagsDB.Click
        Try
            Cursor = Cursors.WaitCursor
            Go_ExportGrid2txt(DataGridUserDefinedTagDB)
        Catch ex As Exception
            M_Log.WriteLog("", ex.ToString, eLogtype.Erro, True)
        Finally
            Cursor = Cursors.Arrow
        End Try
    End Sub
    '
    Private Sub XlsToolMenuUserTagsUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles XlsToolMenuUserTagsUser.Click
        Try
            Go_ExportGrid2Xls(DataGridUserDefinedTagUser)
        Catch ex As Exception
            M_Log.WriteLog("", ex.ToString, eLogtype.Erro, True)
        End Try
    End Sub
    Private Sub TxtToolMenuUserTagsUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtToolMenuUserTagsUser.Click
        Try
            Cursor = Cursors.WaitCursor
            Go_ExportGrid2txt(DataGridUserDefinedTagUser)
        Catch ex As Exception
            M_Log.WriteLog("", ex.ToString, eLogtype.Erro, True)
        Finally
            Cursor = Cursors.Arrow
        End Try
    End Sub
#End Region


    ''' <summary>
    ''' Only the Enter key (Chr(13)) refilters the reference grid with the typed text. Any other key
    ''' just toggles the cursor.
    ''' </summary>
    Private Sub FilterToolListaTagsDB_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles FilterToolListaTagsDB.KeyPress
        Try
            Cursor = Cursors.WaitCursor
            If e.KeyChar = Chr(13) Then
                Call Fill_WordTagsRef(FilterToolListaTagsDB.Text)
            End If
        Catch ex As Exception
            M_Log.WriteLog("", ex.ToString, eLogtype.Erro, True)
        Finally
            Cursor = Cursors.Arrow
        End Try
    End Sub
    ''' <summary>
    ''' Runs the collector with the form disabled, then replaces the DB user-tag grid with every
    ''' found tag, each with an empty comment, and reports how long it took. The Finally block
    ''' re-enables the form even if the collector throws.
    ''' </summary>
    Private Sub ColectorToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColectorToolStripMenuItem.Click
        Dim StartTime As DateTime
        Dim EndTime As DateTime
        Dim TagCount As Long
        Try
            Enabled = False
            StartTime = Now


            Cursor = Cursors.WaitCursor
            ' The menu item is passed to the collector, and its caption is set back afterwards, so
            ' any text the collector puts there is cleared.
            Call M_WordReferenceTags.Go_WordTagsDBCollector_Learner(ColectorToolStripMenuItem)
            ColectorToolStripMenuItem.Text = "Colector Learner"


            DataGridUserDefinedTagDB.BeginEdit(True)
            ' Clears every existing DB user-tag row. The change stays in memory only, so leaving
            ' without Gravar keeps the file as it was.
            DataGridUserDefinedTagDB.Rows.Clear()


            Dim i As Integer
            Dim DataRow_Index As Integer
            ' This array is read from index 0, unlike the reference array. Only entries marked
            ' Found become rows, and columns 0 and 1 are TAG and COMENTARIO.
            For i = 0 To UBound(M_WordReferenceTags.ListaTags2Replce)
                If M_WordReferenceTags.ListaTags2Replce(i).Found Then
                    TagCount += 1
                    DataRow_Index = DataGridUserDefinedTagDB.Rows.Add
                    DataGridUserDefinedTagDB.Rows.Item(DataRow_Index).Cells.Item(0).Value = M_WordReferenceTags.ListaTags2Replce(i).Tag2Replace
                    DataGridUserDefinedTagDB.Rows.Item(DataRow_Index).Cells.Item(1).Value = ""
                End If
            Next
            DataGridUserDefinedTagDB.EndEdit()


            EndTime = Now
            ' The duration is shown in minutes rounded to two decimals, so a 90-second run shows
            ' 1.5.
            MsgBox("Terminado : " & Math.Round((EndTime - StartTime).TotalMinutes, 2) & " minutos de duração!", MsgBoxStyle.Information, "Atenção")
        Catch ex As Exception
            M_Log.WriteLog("", ex.ToString, eLogtype.Erro, True)
        Finally
            Cursor = Cursors.Arrow
            Enabled = True
        End Try
    End Sub
    ''' <summary>
    ''' Reports whether Gravar_Dados returned True. Errors inside it were already logged there.
    ''' </summary>
    Private Sub GravarToolMenuMain_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GravarToolMenuMain.Click
        Try
            If Gravar_Dados() Then
                MsgBox("Dados Gravados!", MsgBoxStyle.Information, "Atenção")
            Else
                MsgBox("Erro na gravação dos dados!", MsgBoxStyle.Critical, "Atenção")
            End If
        Catch ex As Exception
            M_Log.WriteLog("", ex.ToString, eLogtype.Erro, True)
        End Try
    End Sub
    Private Sub SairToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SairToolStripMenuItem.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Closes the form only after a successful save. On failure the form stays open, so the edits
    ''' are not lost.
    ''' </summary>
    Private Sub GravarESairToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GravarESairToolStripMenuItem.Click
        Try
            If Gravar_Dados() Then
                Me.Close()
            Else
                MsgBox("Erro na gravação dos dados!", MsgBoxStyle.Critical, "Atenção")
            End If
        Catch ex As Exception
            M_Log.WriteLog("", ex.ToString, eLogtype.Erro, True)
        End Try
    End Sub
End Class
