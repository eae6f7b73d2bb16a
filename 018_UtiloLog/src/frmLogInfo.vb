''' <summary>
''' A form whose menu either closes it or copies the whole of txtLog to the clipboard, selecting all
''' the text first so that Copy takes every line and not just the current selection. Any exception
''' in either handler is shown in a critical message box with the full exception text.
''' </summary>
Public Class frmLogInfo


    Private Sub SairToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SairToolStripMenuItem.Click
        Try
            Me.Close()

        Catch ex As Exception
            MsgBox("Erro : " & ControlChars.NewLine & ControlChars.NewLine & ex.ToString, MsgBoxStyle.Critical, "Atenção")
        End Try
    End Sub

    Private Sub CopiarMenssagemToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopiarMenssagemToolStripMenuItem.Click
        Try
            Me.txtLog.SelectAll()
            Me.txtLog.Copy()

        Catch ex As Exception
            MsgBox("Erro : " & ControlChars.NewLine & ControlChars.NewLine & ex.ToString, MsgBoxStyle.Critical, "Atenção")
        End Try
    End Sub
End Class
