Imports NUnit.Framework
Imports Milevex.Entidades

' 015 Entidades on the stand-in database: the save and delete of an entity and the list of a type
' as the picker fills it, the picker's OK, and the correction batch.
<TestFixture>
Public Class EntidadesTests

    ''' <summary>
    ''' Runs once before the tests. It seeds top-level type 2801 (parent 0) with one ENT entity and
    ''' one J_ENT entity of negative id, then subtype 2802 under 2801 holding entity 2803. It then
    ''' points modPrincipal at the test database so the module calls below read these rows.
    ''' </summary>
    <OneTimeSetUp>
    Public Sub Seed()
        Exec("INSERT INTO T_ENT (ID_T_ENT, ID_PARENT, DES, SEQUENCIA) VALUES (2801, 0, 'Peritos', 1)")
        Exec("INSERT INTO ENT (ID_ENT, ID_T_ENT, NOME) VALUES (2801, 2801, 'Perito Avaliador Lda')")
        ' The J_ENT entity is listed under type 2801 beside the ENT ones; the picker test expects
        ' delete to be disabled when it is selected.
        Exec("INSERT INTO J_ENT (ID_ENT, ID_T_ENT, NOME) VALUES (-2801, 2801, 'Perito Oficial')")
        Exec("INSERT INTO T_ENT (ID_T_ENT, ID_PARENT, DES, SEQUENCIA) VALUES (2802, 2801, 'Tradutores', 1)")
        ' OBSERVA is exactly 300 characters long, so the edit test can check that a save neither
        ' truncates nor drops it.
        Exec("INSERT INTO ENT (ID_ENT, ID_T_ENT, NOME, OBSERVA) VALUES (2803, 2802, 'Tradutor Ajuramentado', '" & New String("o"c, 300) & "')")
        modPrincipal._ConnectionString = ConnectionString()
    End Sub

    ''' <summary>
    ''' Fills a fresh TreeView for type 2801 through Fill_TreeEnt and returns only the texts of the
    ''' root nodes, in tree order. Each call rereads the database, so a save or delete shows on the
    ''' next call. As SearchFilter_NarrowsTheList shows, the list always ends with the "-- Criar
    ''' Nova Entidade --" entry.
    ''' </summary>
    Private Shared Function ListOfType(filter As String) As String()
        Dim tree As New Windows.Forms.TreeView
        modPrincipal.Fill_TreeEnt(tree, 2801, 0, filter)
        Return tree.Nodes.Cast(Of Windows.Forms.TreeNode).Select(Function(n) n.Text).ToArray()
    End Function

    <Test>
    Public Sub SavedEntity_IsListedUnderItsType_UntilItIsDeleted()
        ' Id 0 asks for a new entity, and the returned id must be positive. Only the name and type
        ' 2801 matter to the assertions; the other arguments are filler.
        Dim id As Long = modEntidade.GravarEntidade(0, 2801, "Perita Contabilista", "Rua Nova 1", "Porto", "4000-001", "220000000", "", "", "", "", 0, "", "", "", "2026-12-15", "2026-12-15", "", True)
        Assert.That(id, [Is].GreaterThan(0))
        CollectionAssert.Contains(ListOfType(""), "Perita Contabilista")
        ' ApagarEntidade returns True on success, and the same id then disappears from a fresh
        ' list.
        Assert.IsTrue(modEntidade.ApagarEntidade(id))
        CollectionAssert.DoesNotContain(ListOfType(""), "Perita Contabilista")
    End Sub

    <Test>
    Public Sub SearchFilter_NarrowsTheList()
        ' The filter "Avaliador" keeps only the ENT entity and drops "Perito Oficial". When no
        ' entity matches, only the create entry is left.
        Assert.AreEqual({"Perito Avaliador Lda", "-- Criar Nova Entidade --"}, ListOfType("Avaliador"))
        Assert.AreEqual({"-- Criar Nova Entidade --"}, ListOfType("Inexistente"))
    End Sub

    <Test>
    Public Sub Picker_ReturnsTheChosenEntity_AndLetsNoOrdinaryUserDeleteASharedOne()
        Dim canDelete As New List(Of Boolean)
        ' Go_SelnefenMilevexEntidades shows frmMain modally and does not return until the form
        ' closes. This timer ticks inside that modal loop, waits until the form is visible, and
        ' stops itself so it acts only once.
        Dim timer As New Windows.Forms.Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   Dim form = Windows.Forms.Application.OpenForms.OfType(Of frmMain).FirstOrDefault()
                                   If form Is Nothing OrElse Not form.Visible Then Return
                                   timer.Stop()
                                   ' Selects the shared J_ENT entity, then the first root node,
                                   ' recording ToolStripGestEntApagar.Enabled after each
                                   ' selection; the expected pair is False, then True.
                                   form.TreeViewEnt.SelectedNode = form.TreeViewEnt.Nodes.Cast(Of Windows.Forms.TreeNode).First(Function(n) n.Text = "Perito Oficial")
                                   canDelete.Add(form.ToolStripGestEntApagar.Enabled)
                                   form.TreeViewEnt.SelectedNode = form.TreeViewEnt.Nodes(0)
                                   canDelete.Add(form.ToolStripGestEntApagar.Enabled)
                                   ' Clicking OK with the first node selected closes the picker,
                                   ' which returns "id|name" for that node, here "2801|Perito
                                   ' Avaliador Lda".
                                   Handle(form, "ToolStripGestEcraOK_Click")
                               End Sub
        timer.Start()
        Dim picker As New ClsSelnefenMilevexEntidades With {.ConnectionString = ConnectionString(), .RemotePath = DataFolder(), .Pais = "PORTUGAL"}
        Assert.AreEqual("2801|Perito Avaliador Lda", picker.Go_SelnefenMilevexEntidades(1, 2801, 2801))
        Assert.AreEqual({False, True}, canDelete)
    End Sub

    <Test>
    Public Sub EntityEditedAndSaved_WithTheBlankSubtype_KeepsItsTopLevelTypeAndItsLongObservations()
        ' frmEntidade is modal as well. The tick switches to edit mode, picks index 0 of
        ' cmbTipoEntidade2 (the blank subtype), saves and closes the form, which lets
        ' Go_frmEntidade return the entity id.
        Dim timer As New Windows.Forms.Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   Dim form = Windows.Forms.Application.OpenForms.OfType(Of frmEntidade).FirstOrDefault()
                                   If form Is Nothing OrElse Not form.Visible Then Return
                                   timer.Stop()
                                   Handle(form, "ToolStripGestEcraAlterar_Click")
                                   form.cmbTipoEntidade2.SelectedIndex = 0
                                   Handle(form, "ToolStripGestEcraGravar_Click")
                                   form.Close()
                               End Sub
        timer.Start()
        Assert.AreEqual(2803, frmEntidade.Go_frmEntidade(2803, 2801))
        ' With the subtype blank, the saved type is the top-level 2801 and not the seeded 2802.
        Assert.AreEqual(2801, Scalar("SELECT ID_T_ENT FROM ENT WHERE ID_ENT = 2803"))
        Assert.AreEqual(300, Scalar("SELECT LEN(OBSERVA) FROM ENT WHERE ID_ENT = 2803"))
    End Sub

    <Test>
    Public Sub CorrectionBatch_BacksUpTheTablesAndNegatesTheIdsInOneGo()
        ' A J_ENT row with a positive id and a PROC row pointing at it, for the correction batch
        ' to act on.
        Exec("INSERT INTO J_ENT (ID_ENT, ID_T_ENT, NOME) VALUES (12801, 2801, 'Tribunal Antigo')")
        Exec("INSERT INTO [PROC] (ID_PROC, NUMERO, ID_ENT) VALUES (2801, 'PR2801', 12801)")
        Assert.IsTrue(New clsSelnefenMilevexEntidadesCorrec With {.ConnectionString = ConnectionString()}.Go_CorrecEntidades())
        ' The backup table name ends with today's date as yyyyMMdd, so the test must run on a
        ' single day.
        Dim backup As String = "BCK_BEFOREUPDATENEWVER" & Format(Today, "yyyyMMdd")
        Assert.AreEqual(1, Scalar("SELECT COUNT(*) FROM J_ENT_" & backup & " WHERE ID_ENT = 12801"))
        ' The correction negates the id in both J_ENT and PROC, so the process still points at the
        ' same entity.
        Assert.AreEqual(-12801, Scalar("SELECT ID_ENT FROM [PROC] WHERE ID_PROC = 2801"))
        Assert.AreEqual(1, Scalar("SELECT COUNT(*) FROM J_ENT WHERE ID_ENT = -12801"))
        ' The batch also leaves the ESCRITOR row 'JENT_2012', which this test requires.
        Assert.AreEqual(1, Scalar("SELECT COUNT(*) FROM ESCRITOR WHERE NOME = 'JENT_2012'"))
    End Sub

End Class
