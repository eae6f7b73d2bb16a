' Main window listing workflow activities for one executant in a date range, where the user can
' open an activity's file or classify, delegate or delete it. Load sets the defaults and fills the
' grid. After that, a one-minute timer and every filter change (executant combo, both date
' pickers, the unclassified checkbox) call RefreshGrid. The selection lives in shared variables
' outside this class: selectedActivity, a 1-based index into lstWF_Activities, plus
' totSelectedActivities and selectedActivitiesList. The classify and delegate actions stop the
' timer while their modal dialog runs, then clear the selection, reload combo and grid, and
' restart the timer.
Imports MileVex.JGWFLib
Imports MileVex.JGWFLib.M_EXEC
Imports MileVex.JGWFLib.DBOperations
Imports MileVex.JGWFLib.M_Paths
Imports MileVex.JGWFLib.M_Main
Imports MileVex.JGWFLib.M_Translate
Imports MileVex.JGWFLib.M_DataHora
Imports MileVex.JGWFLib.M_DatabaseIO
Imports MileVex.ZaldaDex

Imports Microsoft.VisualBasic.Interaction
Imports Microsoft.VisualBasic.MsgBoxStyle
Imports Microsoft.VisualBasic.MsgBoxResult

Public Class Form_Principal

    Private Sub Form_Principal_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Me.Text = System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & " v" & _
                        System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.Major & "." & _
                        System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.Minor & "." & _
                        System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.Build
            ' The default range runs from the first day of the current month to today, e.g. the
            ' 1st through the 17th when opened on the 17th.
            dateIni.Value = DateSerial(Now.Year, Now.Month, 1)
            dateEnd.Value = DateSerial(Now.Year, Now.Month, Now.Day)
            LoadExecutantes(cmbExecutantes, theStartupID_UTILIZA, False, False)
            ' With a positive startup user id and no senior admin rights, the combo is locked, so
            ' the grid stays on that executant. VB's And evaluates both operands.
            If theStartupID_UTILIZA > 0 And Not isPARTNER_SENIOR_ADMIN Then
                cmbExecutantes.Enabled = False
            End If
            RefreshGrid()
            ' 60000 ms gives an automatic grid reload once a minute.
            Timer1.Interval = 60000
            Timer1.Enabled = True
        Catch ex As Exception
            ProcessError("Form_Principal_Load", 0, ex.Message, ex.ToString, "Selnefen.MileVex.JGActivitiesManager.Form_Principal")
        End Try
    End Sub

    Private Sub btnClassificar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClassificar.Click
        Dim theOldExecID As Int64

        Try
            ' Captures the current executant's id before the dialog so it can be reassigned
            ' afterwards. If the combo has no selection, Items(-1) throws and the Catch reports
            ' it.
            theOldExecID = CLng(CType(cmbExecutantes.Items(cmbExecutantes.SelectedIndex), ValueDescriptionPair).Value)
            ' Zero means no row is selected; RefreshGrid sets it back to zero on every reload.
            If selectedActivity = 0 Then
                MsgBox("ATENÇÃO: Actividade não seleccionada.", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            ' selectedActivity is the grid row index plus one, which is how lstWF_Activities is
            ' indexed here. Activities already classified are refused.
            If (selectedActivity > 0) And (lstWF_Activities(selectedActivity).theCLASSIFICADO) Then
                MsgBox("ATENÇÃO: A actividade seleccionada já está classificada." + vbCrLf + vbCrLf + _
                       "Operação cancelada sobre esta actividade.", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            ' Stopping the timer keeps a tick from reloading the grid, and resetting the
            ' selection, while the modal dialog is open.
            Timer1.Enabled = False
            Form_Classificar.ShowDialog()
            ' Disposing the default instance makes the next ShowDialog build a fresh form.
            Form_Classificar.Dispose()
            ' Restores the startup user id from the captured combo value, then clears every
            ' selection variable so no stale index survives the reload.
            theStartupID_UTILIZA = theOldExecID
            selectedActivity = 0
            totSelectedActivities = 0
            Erase selectedActivitiesList
            LoadExecutantes(cmbExecutantes, theStartupID_UTILIZA, False, False)
            RefreshGrid()
            Timer1.Enabled = True
        Catch ex As Exception
            ProcessError("btnClassificar_Click", 0, ex.Message, ex.ToString, "Selnefen.MileVex.JGActivitiesManager.Form_Principal")
        End Try
    End Sub

    Private Sub btnDelegar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelegar.Click
        Dim theOldExecID As Int64

        Try
            ' Follows the same sequence as btnClassificar_Click, but with the delegation dialog.
            theOldExecID = CLng(CType(cmbExecutantes.Items(cmbExecutantes.SelectedIndex), ValueDescriptionPair).Value)
            If selectedActivity = 0 Then
                MsgBox("ATENÇÃO: Actividade não seleccionada.", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            If (selectedActivity > 0) And (lstWF_Activities(selectedActivity).theCLASSIFICADO) Then
                MsgBox("ATENÇÃO: A actividade seleccionada já está classificada." + vbCrLf + vbCrLf + _
                       "Operação cancelada sobre esta actividade.", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            Timer1.Enabled = False
            Form_Delegar.ShowDialog()
            Form_Delegar.Dispose()
            theStartupID_UTILIZA = theOldExecID
            selectedActivity = 0
            totSelectedActivities = 0
            Erase selectedActivitiesList
            LoadExecutantes(cmbExecutantes, theStartupID_UTILIZA, False, False)
            RefreshGrid()
            Timer1.Enabled = True
        Catch ex As Exception
            ProcessError("btnDelegar_Click", 0, ex.Message, ex.ToString, "Selnefen.MileVex.JGActivitiesManager.Form_Principal")
        End Try
    End Sub

    ''' <summary>
    ''' Wired to CellDoubleClick, not CellContentDoubleClick. It relies on selectedActivity already
    ''' being set by SelectionChanged.
    ''' </summary>
    Private Sub DataGridViewActivities_CellContentDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewActivities.CellDoubleClick
        Dim theFULLPATH As String = ""

        If (DataGridViewActivities.Rows.Count > 0 And DataGridViewActivities.SelectedRows.Count > 0) Then
            Try
                ' The stored path is relative to the pre-classified documents folder. Dir returns
                ' an empty string when the file does not exist.
                theFULLPATH = PP.Paths.DocPreClassificados & lstWF_Activities(selectedActivity).theFULLPATH
                If Dir(theFULLPATH) <> "" Then
                    ' Opens the file with whatever application the shell associates with its
                    ' extension.
                    Process.Start(theFULLPATH, "")
                Else
                    MsgBox("ATENÇÃO: O ficheiro associado a esta actividade não foi encontrado.", MsgBoxStyle.Exclamation)
                    ' When the file is missing, the user may drop the activity through the usual
                    ' two-step delete confirmation.
                    If MsgBox("Quer remover esta actividade do Gestor de Actividades ?", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        DeleteActivity()
                    End If
                End If
            Catch ex As Exception
                ProcessError("DataGridViewActivities_CellContentDoubleClick", 0, ex.Message, ex.ToString, "Selnefen.MileVex.JGActivitiesManager.Form_Principal")
            End Try
        End If
    End Sub

    Private Sub DataGridViewActivities_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridViewActivities.SelectionChanged
        Dim i As Int64

        ' Clears the previous selection before rebuilding it, so an empty selection leaves zero
        ' counts and no list.
        selectedActivitiesList = Nothing
        totSelectedActivities = 0
        
        If (DataGridViewActivities.Rows.Count > 0 And DataGridViewActivities.SelectedRows.Count > 0) Then
            ' Uses the first entry of SelectedRows, which need not be the topmost row, and
            ' converts it to the 1-based activity index.
            selectedActivity = DataGridViewActivities.SelectedRows(0).Index + 1
            totSelectedActivities = DataGridViewActivities.SelectedRows.Count
            ' ReDim with n allocates n+1 slots. For example, three selected rows give indices 0–3;
            ' the loop fills 0–2, and slot 3 keeps its default of 0.
            ReDim selectedActivitiesList(totSelectedActivities)
            For i = 1 To DataGridViewActivities.SelectedRows.Count
                selectedActivitiesList(i - 1) = DataGridViewActivities.SelectedRows.Item(i - 1).Index + 1
            Next
        End If
    End Sub

    Private Sub chkNaoClassificadas_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkNaoClassificadas.CheckedChanged
        RefreshGrid()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        RefreshGrid()
    End Sub

    Private Sub cmbExecutantes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbExecutantes.SelectedIndexChanged
        RefreshGrid()
    End Sub

    Private Sub RefreshGrid()
        Try
            selectedActivity = 0
            ' Passes the grid, the combo and its index, the unclassified-only flag, and both dates
            ' converted by Date2Str. LoadGridActivities uses these to rebuild the rows.
            LoadGridActivities(DataGridViewActivities, cmbExecutantes, chkNaoClassificadas.Checked, cmbExecutantes.SelectedIndex, _
                               Date2Str(dateIni.Value), _
                               Date2Str(dateEnd.Value))
            ' The label shows the row count after the reload.
            labelTotActividades.Text = DataGridViewActivities.RowCount
        Catch ex As Exception
            ProcessError("RefreshGrid", 0, ex.Message, ex.ToString, "Selnefen.MileVex.JGActivitiesManager.Form_Principal")
        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' OK and Cancel do the same thing: both dispose the form without saving anything here.
        Me.Dispose()
    End Sub

    Private Sub btnCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelar.Click
        Me.Dispose()
    End Sub

    Private Sub Form_Principal_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        ' Minimizing does not minimize; it hides the form from the taskbar and disposes it. Unlike
        ' btnExit, it leaves exitApp unchanged.
        If Me.WindowState = FormWindowState.Minimized Then
            Me.ShowInTaskbar = False
            Me.Dispose()
        End If
    End Sub

    Private Sub dateIni_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dateIni.ValueChanged
        RefreshGrid()
    End Sub

    Private Sub dateEnd_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dateEnd.ValueChanged
        RefreshGrid()
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        ' exitApp is shared state set only here in this class, which marks a full application exit
        ' rather than just closing the window.
        exitApp = True
        Me.Dispose()
    End Sub

    Private Sub DataGridViewActivities_UserDeletingRow(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowCancelEventArgs) Handles DataGridViewActivities.UserDeletingRow
        ' Keyboard row deletion goes through the same confirmations and reload as the Apagar
        ' button; the event's Cancel flag is left untouched.
        DeleteActivity()
    End Sub

    Private Sub DeleteActivity()
        ' Despite its name, theOldExecID here holds the 1-based selected activity index, captured
        ' before the prompts appear.
        Dim theOldExecID As Int64 = selectedActivity, s As Int64
        Dim localexecStartupID As Int64

        ' Two confirmations are needed, and only Yes on both goes ahead; No or Cancel at either
        ' step does nothing.
        Select Case CInt(MsgBox("ATENÇÃO: Confirma a operação de apagar a actividade seleccionada ?", MsgBoxStyle.Information + MsgBoxStyle.YesNoCancel))
            Case vbCancel, vbNo
            Case Else
                ' The second prompt names the file stored for the activity, because the delete
                ' removes that file as well.
                Select Case CInt(MsgBox("ATENÇÃO: Ao apagar a actividade seleccionada será apagado o ficheiro '" & lstWF_Activities(theOldExecID).theFULLPATH & "'." & vbCrLf & vbCrLf & _
                           "Confirma que pretende apagar a actividade e o ficheiro associado ?", MsgBoxStyle.Information + MsgBoxStyle.YesNoCancel))
                    Case vbCancel, vbNo
                    Case Else
                        Try
                            localexecStartupID = CLng(CType(cmbExecutantes.Items(cmbExecutantes.SelectedIndex), ValueDescriptionPair).Value)
                            Timer1.Enabled = False
                            ' Saves theStartupID_UTILIZA around ApagarActividade and puts it back
                            ' before the grid reload.
                            s = theStartupID_UTILIZA
                            ' The activity is identified to ApagarActividade by its global
                            ' activity id together with its stored file path.
                            ApagarActividade(lstWF_Activities(theOldExecID).theID_GLOBAL_ACTIVITY, lstWF_Activities(theOldExecID).theFULLPATH)
                            theStartupID_UTILIZA = s
                            RefreshGrid()
                            Timer1.Enabled = True
                        Catch ex As Exception
                            ProcessError("DeleteActivity", 0, ex.Message, ex.ToString, "Selnefen.MileVex.JGActivitiesManager.Form_Principal")
                        End Try
                End Select
        End Select
    End Sub

    Private Sub btnApagar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApagar.Click
        DeleteActivity()
    End Sub

    Private Sub DataGridViewActivities_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewActivities.CellContentClick

    End Sub
End Class
