''' <summary>
''' Displays a log entry in txtLog, with menu commands that close the window or copy the whole text
''' to the clipboard. An exception in either command is shown in a critical message box instead of
''' propagating.
''' </summary>
Public Class frmLogInfo

    Private Sub SairToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SairToolStripMenuItem.Click
        Try
            Me.Close()
        Catch ex As Exception
            MsgBox("Erro : " & ControlChars.NewLine & ControlChars.NewLine & ex.ToString, MsgBoxStyle.Critical, "Atenção")
        End Try
    End Sub

    Private Sub CopiarMenssagemToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopiarMenssagemToolStripMenuItem.Click
        Try
            txtLog.SelectAll()
            txtLog.Copy()
        Catch ex As Exception
            MsgBox("Erro : " & ControlChars.NewLine & ControlChars.NewLine & ex.ToString, MsgBoxStyle.Critical, "Atenção")
        End Try
    End Sub
End Class
