''' <summary>
''' A modal picker dialog that copies the items of a caller's ComboBox into a list, lets the user
''' narrow them by a case-insensitive substring, and returns the chosen item. Go_frmMELRAVEXFind is
''' the entry point: it stores the source combo and result type in fields, fills the list
''' unfiltered, then blocks in ShowDialog until the OK or cancel handler sets frmResult and closes
''' the form. Each action is wrapped in ProcessinInfo, which disables the edit panel and shows a
''' wait cursor while it runs.
''' </summary>
Public Class frmFind
    Private frmProcessinginfo As Boolean

    Private frmResult As String
    Private frmRefObj As ComboBox
    ''' <summary>
    ''' A value of 0 returns the selected item's text; any other value returns its Valor member,
    ''' with "-1" as the cancel result.
    ''' </summary>
    Private frmResultType As Integer

    Private Sub ProcessinInfo(ByVal isprocessing As Boolean)
        Try
            Me.frmProcessinginfo = isprocessing
            If isprocessing Then
                PanelEdit.Enabled = False
                Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                ProcessingInfo.Text = "informação em processamento ... Aguarde um momento ..."
            Else
                PanelEdit.Enabled = True
                Cursor.Current = System.Windows.Forms.Cursors.Default
                ProcessingInfo.Text = "..."
            End If
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "Atenção")
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds ListData from frmRefObj on every call, so results never accumulate; an empty filter
    ''' shows all items. Returns True only if the loop completes without an exception.
    ''' </summary>
    Private Function Go_FillInfo(ByVal Filter As String) As Boolean
        Go_FillInfo = False
        Try
            ListData.Items.Clear()
            Dim showdata As Boolean
            For i As Integer = 0 To frmRefObj.Items.Count - 1
                showdata = True
                If Filter <> "" Then
                    showdata = False
                    ' Both sides are trimmed and upper-cased, so the filter " ana " matches
                    ' "Mariana" (InStr returns 5, which is greater than 0).
                    If InStr(UCase(Trim(frmRefObj.Items(i).ToString())), UCase(Trim(Filter)), CompareMethod.Text) > 0 Then
                        showdata = True
                    End If
                End If

                If showdata Then
                    ListData.Items.Add(frmRefObj.Items(i))
                End If

                ' Lets pending window messages run between items while a long list is copied.
                Application.DoEvents()
            Next
            Go_FillInfo = True
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "Atenção")
        End Try
    End Function


    Public Function Go_frmMELRAVEXFind(ByVal Titulo As String, ByVal RefObj As ComboBox, Optional ByVal ResultType As Integer = 0) As String
        Go_frmMELRAVEXFind = ""
        Try
            ProcessinInfo(True)
            LabelHeader.Text = Titulo
            frmRefObj = RefObj
            frmResultType = ResultType
            ' Sets the cancel result in advance, so closing the window without pressing OK returns
            ' it.
            If frmResultType = 0 Then frmResult = "" Else frmResult = "-1"
            Go_FillInfo("")
            ProcessinInfo(False)
            ShowDialog()
            ' Runs only after ShowDialog returns, once a handler has closed the form.
            Go_frmMELRAVEXFind = frmResult
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "Atenção")
        Finally
            ProcessinInfo(False)
        End Try
    End Function

    Private Sub FindMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FindMenuItem.Click
        Try
            ProcessinInfo(True)
            Go_FillInfo(FindtxtMenuItem.Text)
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "Atenção")
        Finally
            ProcessinInfo(False)
        End Try
    End Sub

    Private Sub ToolStripMenuItemKO_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripMenuItemKO.Click
        Try
            ProcessinInfo(True)
            If frmResultType = 0 Then
                frmResult = ""
            Else
                ' The integer is converted to the string "-1", matching the cancel value set when
                ' the dialog opened.
                frmResult = -1
            End If
            Me.Close()
            Application.DoEvents()
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "Atenção")
        Finally
            ProcessinInfo(False)
        End Try
    End Sub

    Private Sub FindtxtMenuItem_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles FindtxtMenuItem.KeyPress
        Try
            ProcessinInfo(True)
            ' Only Enter triggers filtering, but every keypress still toggles the processing
            ' state.
            If e.KeyChar = Chr(13) Then
                Go_FillInfo(FindtxtMenuItem.Text)
            End If
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "Atenção")
        Finally
            ProcessinInfo(False)
        End Try
    End Sub

    Private Sub FindtxtMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FindtxtMenuItem.Click

    End Sub

    Private Sub ToolStripMenuItemOK_Click_1(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripMenuItemOK.Click
        Try
            ProcessinInfo(True)

            ' With no selection, frmResult keeps the cancel value set when the dialog opened.
            If ListData.SelectedIndex >= 0 Then
                If frmResultType = 0 Then
                    frmResult = ListData.Items(ListData.SelectedIndex).ToString()
                Else
                    ' Valor is resolved late-bound, so every item in the source combo must expose
                    ' that member.
                    frmResult = ListData.Items(ListData.SelectedIndex).Valor
                End If
            End If
            Me.Close()
            Application.DoEvents()
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "Atenção")
        Finally
            ProcessinInfo(False)
        End Try
    End Sub

End Class
