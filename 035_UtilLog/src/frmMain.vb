''' <summary>
''' Handles the modal log viewer's menu. Exit closes the form, which ends the ShowDialog call in
''' Go_LogInfo. Copy selects the whole text box and puts its text on the clipboard. Errors from
''' either action are shown in a message box.
''' </summary>
Public Class frmMain
    Private Sub SairToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles SairToolStripMenuItem.Click
        Try
            Me.Close()
        Catch ex As Exception
            MsgBox("Erro : " & vbNewLine & vbNewLine & ex.ToString, vbCritical, "Atenção")
        End Try
    End Sub

    Private Sub CopiarMenssagemToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CopiarMenssagemToolStripMenuItem.Click
        Try
            'Select All
            txtLog.SelectAll()
            'Copy
            txtLog.Copy()
        Catch ex As Exception
            MsgBox("Erro : " & vbNewLine & vbNewLine & ex.ToString, vbCritical, "Atenção")
        End Try
    End Sub
End Class
