' Splash form with a working picture that lets the user cancel. When cancelling is allowed and the
' user answers Yes, it sets the shared stop flag that ClsMain.StopProcess returns.
Option Explicit On
Public Class frmMain

    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PicWorking.Click
        Try
            If _AllowStopProcess Then
                If MsgBox("Cancelar Processamento", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Atenção") = MsgBoxResult.Yes Then
                    _StopProcess = True
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub 'PictureBox1_Click
End Class
