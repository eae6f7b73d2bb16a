Imports NUnit.Framework
Imports MileVex.JGWFLib.M_Main
Imports MileVex.JGWFLib.M_DatabaseIO

' 001 Activities Manager: the rename and send-back jobs through Form_Classificar's own handlers, and
' Delegar from the activities window.
<TestFixture>
Public Class ActivitiesManagerTests

    ''' <summary>
    ''' Runs once before any test in the fixture and reuses the workflow seed from WorkflowTests, so
    ''' these tests rely on its tables, its paths under PP.Paths and its user 1.
    ''' </summary>
    <OneTimeSetUp>
    Public Sub Seed()
        WorkflowTests.SeedWorkflowData()
    End Sub

    ''' <summary>
    ''' Creates a pre-classified document for the handlers to act on. It writes a file named after
    ''' des, inserts a WF_ACTIVITIES row that points at it through FULLPATH, reloads the activities
    ''' list and sets selectedActivity to that row's index, which is where the form handlers find
    ''' their activity.
    ''' </summary>
    Private Shared Sub SelectNewActivity(id As Integer, des As String)
        ' Only the file name matters to the tests; the content is just the description so the file
        ' is not empty.
        IO.File.WriteAllText(PP.Paths.DocPreClassificados & des & ".txt", des)
        ' ID_GLOBAL_ACTIVITY and ID_ACTIVITY both take id, and CLASSIFICADO is 0, which is the
        ' value the Delegar test later expects to find unchanged.
        Exec("INSERT INTO WF_ACTIVITIES (ID_GLOBAL_ACTIVITY, ID_ACTIVITY, ID_WF_STATUS, ACTIVITY_COUNTER, IS_DOC, FULLPATH, ID_VISUAL, DES, DATAHORA, ID_UTILIZA, TABELA, CAMPO, ID_CAMPO, ID_T_CAMPO, CLASSIFICADO, ID_REGRA) " &
             "VALUES (" & id & ", " & id & ", 0, 1, 1, '" & des & ".txt', 1, '" & des & "', 20261215100000, 1, '', '', 0, 0, 0, 0)")
        ' The reload must follow the insert, or the new row is missing from lstWF_Activities and
        ' the lookup below fails.
        LoadActivities(True, 0, True)
        ' lstWF_Activities is read from index 1 to totWF_Activities. Single throws if the id is
        ' absent or appears twice, so a failed insert or reload stops the test here rather than in
        ' a handler.
        selectedActivity = Enumerable.Range(1, CInt(totWF_Activities)).Single(Function(i) lstWF_Activities(i).theID_GLOBAL_ACTIVITY = id)
    End Sub

    <Test>
    Public Sub RenameActivity_RenamesItsFileAndRow()
        ' Each test uses its own id (6001, 6002, 6003) because they all share the seeded database
        ' and document folders.
        SelectNewActivity(6001, "digitalizacao6001")
        Using f As New MileVex.JGActivitiesManager.Form_Classificar
            Ctl(f, "txtActividade").Text = "Contrato assinado 6001"
            ' Confirmation boxes shown while this block is open are answered Yes; the rename goes
            ' ahead only through that confirmation.
            Using AnswerMessageBoxes(Windows.Forms.DialogResult.Yes)
                Handle(f, "butSaveActividade_Click")
            End Using
            ' Editing again and cancelling goes back to the saved name.
            Ctl(f, "txtActividade").Text = "Contrato"
            ' The cancel runs after the save, so the text it restores is the name just saved, not
            ' the original one.
            Handle(f, "ButCancelEditActividade_Click")
            Assert.AreEqual("Contrato assinado 6001", Ctl(f, "txtActividade").Text)
        End Using
        ' The rename has to reach the disk and both columns: the new file exists, the old one is
        ' gone, and DES and FULLPATH both carry the new name.
        Assert.IsTrue(IO.File.Exists(PP.Paths.DocPreClassificados & "Contrato assinado 6001.txt"))
        Assert.IsFalse(IO.File.Exists(PP.Paths.DocPreClassificados & "digitalizacao6001.txt"))
        Assert.AreEqual("Contrato assinado 6001", Scalar("SELECT DES FROM WF_ACTIVITIES WHERE ID_GLOBAL_ACTIVITY = 6001"))
        Assert.AreEqual("Contrato assinado 6001.txt", Scalar("SELECT FULLPATH FROM WF_ACTIVITIES WHERE ID_GLOBAL_ACTIVITY = 6001"))
    End Sub

    <Test>
    Public Sub SendBackToPending_MovesTheFileAndDeletesTheRow()
        SelectNewActivity(6002, "reprocessar6002")
        Dim f As New MileVex.JGActivitiesManager.Form_Classificar
        Ctl(f, "txtActividade").Text = "reprocessar6002"
        Using AnswerMessageBoxes(Windows.Forms.DialogResult.Yes)
            Handle(f, "butSend2Pend_Click")
        End Using
        ' The file is expected in DocPendentes with an upper-case .TXT extension even though it
        ' was written as .txt, so the exact name matters where file names are case-sensitive.
        Assert.IsTrue(IO.File.Exists(PP.Paths.DocPendentes & "reprocessar6002.TXT"))
        Assert.IsFalse(IO.File.Exists(PP.Paths.DocPreClassificados & "reprocessar6002.txt"))
        Assert.AreEqual(0, Scalar("SELECT COUNT(*) FROM WF_ACTIVITIES WHERE ID_GLOBAL_ACTIVITY = 6002"))
        ' Removing the moved file keeps a later run from finding it already in DocPendentes.
        IO.File.Delete(PP.Paths.DocPendentes & "reprocessar6002.TXT")
    End Sub

    <Test>
    Public Sub Delegar_WithNoExecutantChosen_DelegatesNothing_AndTheListStaysUsable()
        SelectNewActivity(6003, "oficio6003")
        ' The window is shown so its handlers run on a live form. Every message box in the test is
        ' answered Yes until the block ends.
        Using f As New MileVex.JGActivitiesManager.Form_Principal, boxes = AnswerMessageBoxes(Windows.Forms.DialogResult.Yes)
            f.Show()
            ' The start date is set before the row lookup, which needs activity 6003 to be among
            ' the grid's rows.
            CType(Ctl(f, "dateIni"), Windows.Forms.DateTimePicker).Value = #12/1/2026#
            Dim grid = CType(Ctl(f, "DataGridViewActivities"), Windows.Forms.DataGridView)
            grid.ClearSelection()
            ' The grid's first cell holds the activity id as text. Single fails if the new
            ' activity is missing from the grid.
            grid.Rows.Cast(Of Windows.Forms.DataGridViewRow).Single(Function(r) CStr(r.Cells(0).Value) = "6003").Selected = True
            ' btnDelegar_Click opens Form_Delegar and blocks until it closes, so the timer ticks
            ' from inside that dialog's message loop. Every 200 ms it checks whether the dialog is
            ' visible, stops itself so it acts only once, and presses OK without choosing an
            ' executant.
            Dim t As New Windows.Forms.Timer With {.Interval = 200}
            AddHandler t.Tick, Sub()
                                   Dim d = Windows.Forms.Application.OpenForms.OfType(Of MileVex.JGActivitiesManager.Form_Delegar).FirstOrDefault()
                                   If d Is Nothing OrElse Not d.Visible Then Return
                                   t.Stop()
                                   Handle(d, "btnOK_Click")
                               End Sub
            t.Start()
            Handle(f, "btnDelegar_Click")
            ' Checked after the dialog closes: the activities window must be enabled again.
            Assert.IsTrue(f.Enabled, "the activities window stays disabled after the dialog")
        End Using
        ' Delegating with no executant must leave the activity as it was: still one row under
        ' ID_ACTIVITY 6003, and still unclassified.
        Assert.AreEqual(1, Scalar("SELECT COUNT(*) FROM WF_ACTIVITIES WHERE ID_ACTIVITY = 6003"))
        Assert.AreEqual(0, Scalar("SELECT CLASSIFICADO FROM WF_ACTIVITIES WHERE ID_GLOBAL_ACTIVITY = 6003"))
    End Sub

End Class
