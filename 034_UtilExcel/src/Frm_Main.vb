''' <summary>
''' Export progress window; clicking its picture asks for confirmation, and only a Yes answer sets
''' the AbortExport flag, which ClsMain's constructor resets to False.
''' </summary>
Public Class Frm_Main

    Private Sub PictureBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        If (MsgBox("Foi selecionada a opção para cancelar o processo de exportação!" & vbCrLf & "Deseja continuar com o cancelamento?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Atenção") = MsgBoxResult.Yes) Then
            AbortExport = True
        End If
    End Sub
End Class
