''' <summary>
''' A modal picker dialog that copies a caller's ComboBox items into a list, narrows them by a
''' case-insensitive substring typed in the find box, and returns the chosen entry. Go_frmFind
''' stores the combo and the result mode in fields, fills the list unfiltered and then blocks on
''' ShowDialog. The OK and Cancel handlers set frmResult before closing, and Go_frmFind returns it
''' once the dialog ends. ProcessinInfo brackets each action by disabling the edit panel and showing
''' a wait cursor and message, then restores them afterwards.
''' </summary>
Public Class frmFind
    '----------------------------------------------------------------------------------
    Dim frmProcessinginfo As Boolean
    Dim frmResult As String
    Dim frmRefObj As ComboBox
    ''' <summary>
    ''' Zero means return the item's text. Any other value means return its Valor member as a
    ''' string, or "-1" when nothing is chosen.
    ''' </summary>
    Dim frmResultType As Integer
    '----------------------------------------------------------------------------------
    Private Sub ProcessinInfo(ByVal isprocessing As Boolean)
        Try
            frmProcessinginfo = isprocessing
            If isprocessing Then
                Me.PanelEdit.Enabled = False
                Me.Cursor = Cursors.WaitCursor
                Me.ProcessingInfo.Text = "informação em processamento ... Aguarde um momento ..."
            Else
                Me.PanelEdit.Enabled = True
                Me.Cursor = Cursors.Default
                Me.ProcessingInfo.Text = "..."
            End If
        Catch ex As Exception
        End Try
    End Sub
    '----------------------------------------------------------------------------------
    Private Function Go_FillInfo(ByVal Filter As String) As Boolean
        ' Returns False only when an exception is swallowed part way, and the list then holds just
        ' the items added so far.
        Go_FillInfo = False
        Try
            Dim Result As Boolean
            Me.ListData.Items.Clear()
            For idx As Integer = 0 To Me.frmRefObj.Items.Count - 1
                Result = True
                ' An empty filter keeps every item. Otherwise an item is kept when the trimmed
                ' filter occurs anywhere in its trimmed text, ignoring case, so filter " ana "
                ' matches "Mariana".
                If Not Filter = "" Then
                    Result = False
                    If InStr(UCase(Trim(Me.frmRefObj.Items(idx).ToString)), UCase(Trim(Filter)), CompareMethod.Text) > 0 Then
                        Result = True
                    End If
                End If
                If Result Then
                    ' Adds the item object itself rather than its text, so the OK handler can
                    ' later read Valor from it.
                    Me.ListData.Items.Add(Me.frmRefObj.Items(idx))
                End If
                ' Lets pending window messages run between items while the list is rebuilt.
                Application.DoEvents()
            Next
            Return True
        Catch ex As Exception
        End Try
    End Function
    '----------------------------------------------------------------------------------
    Public Function Go_frmFind(ByVal Titulo As String, ByVal RefObj As ComboBox, Optional ByVal ResultType As Integer = 0) As String
        Go_frmFind = ""
        Try
            Me.Icon = My.Forms.Form_Regra.Icon
            ProcessinInfo(True)
            Me.LabelHeader.Text = Titulo
            Me.frmRefObj = RefObj
            Me.frmResultType = ResultType
            ' The list is filled before ShowDialog, so it is already populated when the dialog
            ' appears.
            Go_FillInfo("")
            ProcessinInfo(False)
            ' Blocks until the dialog closes. If it is closed without OK or Cancel, frmResult
            ' keeps its earlier value, which is Nothing on first use.
            Me.ShowDialog()
            Go_frmFind = Me.frmResult
        Catch ex As Exception
        Finally
            ' Re-enables the panel even when an exception skipped the earlier restore.
            ProcessinInfo(False)
        End Try
    End Function
    '----------------------------------------------------------------------------------
    Private Sub FindMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FindMenuItem.Click
        Try
            ProcessinInfo(True)
            Go_FillInfo(Me.FindtxtMenuItem.Text)
        Catch ex As Exception
        Finally
            ProcessinInfo(False)
        End Try
    End Sub
    '----------------------------------------------------------------------------------
    Private Sub ToolStripMenuItemKO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemKO.Click
        Try
            ProcessinInfo(True)
            ' The Cancel result is "" in text mode and "-1" in value mode.
            If Me.frmResultType = 0 Then
                Me.frmResult = ""
            Else
                Me.frmResult = CStr(-1)
            End If
            Me.Close()
        Catch ex As Exception
        Finally
            ProcessinInfo(False)
        End Try
    End Sub
    '----------------------------------------------------------------------------------
    Private Sub ToolStripMenuItemOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemOK.Click
        Try
            ProcessinInfo(True)
            ' With no selection frmResult gets the same value that Cancel returns.
            If Me.ListData.SelectedIndex >= 0 Then
                If Me.frmResultType = 0 Then
                    Me.frmResult = Me.ListData.Items(Me.ListData.SelectedIndex).ToString
                Else
                    ' Valor is reached late-bound on the list item. If the item lacks it, the
                    ' exception is caught, Close is skipped and the dialog stays open.
                    Me.frmResult = CStr(Me.ListData.Items(Me.ListData.SelectedIndex).Valor)
                End If
            Else
                Me.frmResult = If(Me.frmResultType = 0, "", CStr(-1))
            End If
            Me.Close()
        Catch ex As Exception
        Finally
            ProcessinInfo(False)
        End Try
    End Sub
    '----------------------------------------------------------------------------------
    Private Sub FindtxtMenuItem_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles FindtxtMenuItem.KeyPress
        Try
            ProcessinInfo(True)
            ' Only Enter (character 13) runs the filter. Every other key still toggles the
            ' processing state briefly.
            If e.KeyChar = Chr(13) Then
                Call Go_FillInfo(Me.FindtxtMenuItem.Text)
            End If
        Catch ex As Exception
        Finally
            ProcessinInfo(False)
        End Try
    End Sub
    '----------------------------------------------------------------------------------
End Class
