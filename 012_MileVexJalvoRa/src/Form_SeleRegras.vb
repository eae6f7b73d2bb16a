Imports MileVex.JGWFLib.M_DatabaseIO

''' <summary>
''' The rules list that "Regras" opens: every WF_REGRAS row (006 LoadRegrasList); Editar (or a
''' double-click) opens the chosen rule in Form_Regra, Nova opens an empty one, Apagar deletes the
''' chosen rule (006 ApagarRegra). The list is read again after each of them.
''' </summary>
Public Class Form_SeleRegras

    Private Sub Form_SeleRegras_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RefreshRegras()
    End Sub

    Private Sub RefreshRegras()
        LoadRegrasList()
        lstRegras.Items.Clear()
        For i As Long = 1 To totRegras
            lstRegras.Items.Add(New ValueDescriptionPair(theRegras(i).theID_REGRA, theRegras(i).theID_REGRA & " - " & theRegras(i).theDES & IIf(theRegras(i).theACTIVA, "", " (inactiva)")))
        Next
    End Sub

    Private Sub OpenRegra(ByVal theID_REGRA As Long)
        Using frm As New Form_Regra
            frm.selectedID_REGRA = theID_REGRA
            frm.ShowDialog()
        End Using
        RefreshRegras()
    End Sub

    Private Sub btnNova_Click(sender As Object, e As EventArgs) Handles btnNova.Click
        OpenRegra(0)
    End Sub

    Private Sub btnEditar_Click(sender As Object, e As EventArgs) Handles btnEditar.Click, lstRegras.DoubleClick
        If lstRegras.SelectedIndex < 0 Then
            MsgBox("Regra não seleccionada.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        OpenRegra(CLng(CType(lstRegras.SelectedItem, ValueDescriptionPair).Value))
    End Sub

    Private Sub btnApagar_Click(sender As Object, e As EventArgs) Handles btnApagar.Click
        If lstRegras.SelectedIndex < 0 Then
            MsgBox("Regra não seleccionada.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        If MsgBox("Pretende apagar a regra seleccionada ?", vbQuestion + vbYesNo) = vbYes Then
            ApagarRegra(CLng(CType(lstRegras.SelectedItem, ValueDescriptionPair).Value))
            RefreshRegras()
        End If
    End Sub

    Private Sub btnFechar_Click(sender As Object, e As EventArgs) Handles btnFechar.Click
        Me.Close()
    End Sub

End Class
