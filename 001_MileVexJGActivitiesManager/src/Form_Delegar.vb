' Dialog that delegates the selected activities to another performer: on load it fills the
' performer list and shows the current activity from shared M_DatabaseIO state, and OK confirms
' and calls Delegar.
Imports MileVex.JGWFLib

Public Class Form_Delegar

    Private Sub Form_Delegar_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        M_DatabaseIO.LoadExecutantes(cmbExecutantes, 0L, True, False)

        ' selectedActivity must index an entry of lstWF_Activities before the form opens; the
        ' labels show its date/time, performer and description.
        labelDatahora.Text = M_DatabaseIO.lstWF_Activities(M_DatabaseIO.selectedActivity).theDATAHORA
        labelExecutante.Text = M_DatabaseIO.lstWF_Activities(M_DatabaseIO.selectedActivity).theNOME
        labelActividade.Text = M_DatabaseIO.lstWF_Activities(M_DatabaseIO.selectedActivity).theDES
    End Sub

    Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click
        Close()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Try
            ' With no performer picked (none, or the blank first item), the dialog closes without
            ' delegating.
            If GetComboArrayValue(cmbExecutantes) <> 0 AndAlso MsgBox("Confirma a delegação da(s) actividade(s) seleccionada(s) para o executante " + CType(cmbExecutantes.Items(cmbExecutantes.SelectedIndex), ValueDescriptionPair).Description + " ?", vbQuestion + vbYesNo) = vbYes Then
                ' The chosen pair's Value becomes the performer id, the trimmed combo text its
                ' name, and the shared selection list decides which activities move.
                M_DatabaseIO.Delegar(CLng(CType(cmbExecutantes.Items(cmbExecutantes.SelectedIndex), ValueDescriptionPair).Value), Trim(cmbExecutantes.Text), M_DatabaseIO.selectedActivitiesList, 0L, False)
            End If
        Catch ex As Exception
        End Try

        ' Reached whether delegation ran, was declined or raised an exception.
        Close()
    End Sub
End Class
