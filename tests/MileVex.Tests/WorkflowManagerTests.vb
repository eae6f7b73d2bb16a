Imports System.Windows.Forms
Imports NUnit.Framework
Imports MileVex.JGWFLib
Imports MileVex.JGWFLib.M_Main
Imports MileVex.JGWFLib.M_Workflows

' 012 Workflow Manager: the workflow engine it drives in 006, and its rules list.
<TestFixture>
Public Class WorkflowManagerTests

    ''' <summary>
    ''' Starts workflow 8001 through the JGWFLib engine with a one-rule intake, polls the database
    ''' until two pending files have been recorded as activities, then stops it. It checks that no
    ''' further pass runs once stopped. Engine state is module-level (lstWFs, totWFs,
    ''' WF_INTERVAL_SECONDS), so LoadWorkflows must run before an index into lstWFs is used. The
    ''' rules list and rule window of the manager are driven through their handlers, with a timer
    ''' closing the modal rule window. The tray test checks that showing the main window leaves the
    ''' count of active workflows unchanged.
    ''' </summary>
    <OneTimeSetUp>
    Public Sub Seed()
        WorkflowTests.SeedWorkflowData()
        Exec("INSERT INTO WF_WORKFLOWS (ID_WF, WF_DES, WF_CLASSNAME, WF_MAX, IS_REPORTING) VALUES (8001, 'Documentos 8001', 'MileVex.JGWorkflowLibrary.clsWorkFlow4Documents', 1, 0)")
    End Sub

    ''' <summary>
    ''' Polls every 200 ms for up to 30 seconds, then evaluates the condition once more, so a change
    ''' at the deadline still counts.
    ''' </summary>
    Private Shared Function WaitFor(condition As Func(Of Boolean)) As Boolean
        Dim limit As Date = Now.AddSeconds(30)
        While Not condition() AndAlso Now < limit
            Threading.Thread.Sleep(200)
        End While
        Return condition()
    End Function

    <Test>
    Public Sub StartWorkflow_RunsTheIntakePasses_UntilStopWorkflow()
        ' Rule 8001 is active, matches the keyword FATURA8001 and assigns user 2.
        Exec("INSERT INTO WF_REGRAS (ID_REGRA, DES, KEYWORD, TIPO, ID_UTILIZA, ID_CLIENTE, ID_PC, ID_PASTA, ID_PROC, ID_TAREFA, ID_ACTO, ID_DET, CRIARDET, ACTIVA, SEARCHFIELD) " &
             "VALUES (8001, 'Faturas 8001', 'FATURA8001', 1, 2, 0, 0, 0, 0, 0, 0, 0, 0, 1, 0)")
        IO.File.WriteAllText(PP.Paths.DocPendentes & "FATURA8001 agua.pdf", "f")
        IO.File.WriteAllText(PP.Paths.DocPendentes & "oficio8001.pdf", "o")
        ' A one-second interval lets several intake passes run within the wait.
        WF_INTERVAL_SECONDS = 1
        LoadWorkflows(Nothing)
        ' lstWFs is read from index 1 to totWFs; Single fails unless exactly one loaded workflow
        ' is 8001.
        Dim idx As Long = Enumerable.Range(1, CInt(totWFs)).Single(Function(i) lstWFs(i).theID_WF = 8001)
        Try
            StartWorkflow(idx, Nothing)
            Assert.IsTrue(WaitFor(Function() CInt(Scalar("SELECT COUNT(*) FROM WF_ACTIVITIES WHERE ID_REGRA = 8001")) = 2), "the rule was not applied")
            Assert.IsTrue(lstWFs(idx).OnWork)
            ' The file without the keyword is recorded unclassified.
            Assert.AreEqual(1, Scalar("SELECT COUNT(*) FROM WF_ACTIVITIES WHERE FULLPATH = 'oficio8001.pdf' AND CLASSIFICADO = 0"))
            ' The matching file is recorded under the rule's user 2, still unclassified.
            Assert.AreEqual(1, Scalar("SELECT COUNT(*) FROM WF_ACTIVITIES WHERE DES LIKE 'FATURA8001%' AND ID_UTILIZA = 2 AND CLASSIFICADO = 0"))
            Assert.AreEqual(1, Scalar("SELECT COUNT(*) FROM WF_STATUS WHERE ID_WF = 8001 AND ACTIVO = 1"))
        Finally
            ' The rule is deactivated as well, so later passes elsewhere do not apply it.
            StopWorkflow(idx, True)
            Exec("UPDATE WF_REGRAS SET ACTIVA = 0 WHERE ID_REGRA = 8001")
        End Try
        Assert.IsFalse(lstWFs(idx).OnWork)
        Assert.AreEqual(0, Scalar("SELECT COUNT(*) FROM WF_STATUS WHERE ID_WF = 8001 AND ACTIVO = 1"))
        IO.File.WriteAllText(PP.Paths.DocPendentes & "depois8001.pdf", "d")
        ' Three seconds is three intervals; a pass would take the file out of the pending folder,
        ' as the assert message says.
        Threading.Thread.Sleep(3000)
        Assert.IsTrue(IO.File.Exists(PP.Paths.DocPendentes & "depois8001.pdf"), "a pass ran after StopWorkflow")
        IO.File.Delete(PP.Paths.DocPendentes & "depois8001.pdf")
    End Sub

    <Test>
    Public Sub SeleRegras_ListsTheRules_AndOpensTheChosenOne()
        ' The returned id is the one the list and the rule window must show.
        Dim id As Long = M_DatabaseIO.GravarRegra(0, "Regra 8002", "CHAVE8002", 2, 1, 1, 0, 10, 0, 0, 0, 0, True, True, 0, 0, 0, "", "", "", 0, 0)
        Dim opened As Long = -1, openedDes As String = ""
        Using f As New MileVex.JalvoRa.Form_SeleRegras
            f.Show()
            Dim lst = CType(Ctl(f, "lstRegras"), ListBox)
            ' Items are ValueDescriptionPair entries whose Value is the rule id.
            lst.SelectedIndex = lst.Items.Cast(Of ValueDescriptionPair).ToList().FindIndex(Function(v) CLng(v.Value) = id)
            Assert.GreaterOrEqual(lst.SelectedIndex, 0)
            StringAssert.Contains("Regra 8002", lst.Text)
            ' Started before the click, the timer finds the rule window while the edit handler is
            ' still running, records its rule and description, and cancels it.
            Dim t As New Timer With {.Interval = 300}
            AddHandler t.Tick, Sub()
                                   Dim regra = Application.OpenForms.OfType(Of MileVex.JalvoRa.Form_Regra).FirstOrDefault()
                                   If regra Is Nothing Then Return
                                   ' Stopping first keeps a later tick from handling the window
                                   ' again.
                                   t.Stop()
                                   opened = regra.selectedID_REGRA
                                   openedDes = Ctl(regra, "txtDES").Text
                                   Handle(regra, "btnCancelar_Click")
                               End Sub
            t.Start()
            Handle(f, "btnEditar_Click")
            Assert.IsTrue(f.Enabled, "the rules list stays disabled after the rule window")
        End Using
        Assert.AreEqual(id, opened)
        Assert.AreEqual("Regra 8002", openedDes)

        ' A rule stored before its search columns were filled (NULL there) opens whole.
        Exec("INSERT INTO WF_REGRAS (ID_REGRA, DES, KEYWORD, TIPO, ID_UTILIZA, ID_CLIENTE, ID_PC, ID_PASTA, ID_PROC, ID_TAREFA, ID_ACTO, ID_DET, CRIARDET, ACTIVA, SEARCHFIELD, TASKNAME) " &
             "VALUES (8003, 'Regra 8003', 'CHAVE8003', 2, 1, 1, 0, 10, 0, 0, 0, 0, 1, 0, 0, 'Tarefa 8003')")
        Using regra As New MileVex.JalvoRa.Form_Regra With {.selectedID_REGRA = 8003}
            regra.Show()
            ' The task name must load even with NULL search columns.
            Assert.AreEqual("Tarefa 8003", Ctl(regra, "txtTaskName").Text)
        End Using
    End Sub

    <Test>
    Public Sub ShowingTheWindowFromTheTray_DoesNotStartTheWorkflowsAgain()
        Using f As New MileVex.JalvoRa.Form_Principal
            f.Show()
            ' At least one workflow is expected to be active once the window is shown; this count
            ' is the baseline.
            Dim running As Object = Scalar("SELECT COUNT(*) FROM WF_STATUS WHERE ACTIVO = 1")
            Assert.GreaterOrEqual(CInt(running), 1)
            Handle(f, "NotifyIcon1_Click")
            ' Pending messages are processed so the tray click's effects happen before the checks.
            Application.DoEvents()
            Assert.IsTrue(f.Visible)
            ' An unchanged count means the click started no workflow again.
            Assert.AreEqual(running, Scalar("SELECT COUNT(*) FROM WF_STATUS WHERE ACTIVO = 1"))
            f.Close()
        End Using
    End Sub

End Class
