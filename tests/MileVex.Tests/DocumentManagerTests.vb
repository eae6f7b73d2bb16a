Imports System.Windows.Forms
Imports NUnit.Framework
Imports MileVex.JGWFLib
Imports MileVex.JGWFLib.M_DatabaseIO

' 004 Document Manager: searches and detail through its forms' own handlers.
<TestFixture>
Public Class DocumentManagerTests

    ''' <summary>
    ''' Adds a second client with its own folder, person and document, so that every search can show
    ''' it leaves the other client's rows out. It also adds two document types, a folder field with
    ''' a value, and three documents on two dates.
    ''' </summary>
    <OneTimeSetUp>
    Public Sub Seed()
        WorkflowTests.SeedWorkflowData()
        ' The name is stored encrypted. Any single quote in the ciphertext is doubled so that it
        ' cannot end the SQL literal early.
        Exec("INSERT INTO PESSOAS (ID_PESSOA, NOME) VALUES (7003, '" & M_Cifrar.Cifrar("Outro Cliente Lda").Replace("'", "''") & "')")
        Exec("INSERT INTO CLIENTES (ID_CLIENTE, ID_PESSOA, NUMERO) VALUES (7002, 7003, 'C7002')")
        Exec("INSERT INTO PASTAS (ID_PASTA, ID_CLIENTE, NUMERO, DES) VALUES (7010, 7002, 'P7010', 'Outra pasta')")
        ' Name searches go through PESQUISA, which holds CifrarMini of the upper-cased name. Key
        ' 7003 is the new person; key 3 indexes the first client's name.
        Exec("INSERT INTO PESQUISA (ID_KEY, ID_T_PESQUISA, DES) VALUES (3, 1, '" & M_Cifrar.CifrarMini("CLIENTE SA") & "'), (7003, 1, '" & M_Cifrar.CifrarMini("OUTRO CLIENTE LDA") & "')")
        Exec("INSERT INTO T_DOC (ID_T_DOC, DES) VALUES (71, 'Contrato'), (72, 'Carta')")
        ' Defines one dynamic field that applies to folders. The row below gives it a value for
        ' folder 10, which the detail window must list.
        Exec("INSERT INTO CAMPOSTIPO (ID_CAMPOTIPO, NOME, ORDEM, ISPASTA) VALUES (71, 'Gestor de conta', 1, 1)")
        Exec("INSERT INTO TIPOCAMPOS_VALORES (ID_CAMPOTIPO, ID_TIPO, ISPASTA, DES) VALUES (71, 10, 1, 'Joana Reis')")
        Dim dToday As String = Format(Today, "yyyy-MM-dd")
        ' Document 7002 is dated on the first of the current month and the others today, so a
        ' "from today" date filter drops 7002 on every day but the first.
        Dim firstDay As String = Format(DateSerial(Now.Year, Now.Month, 1), "yyyy-MM-dd")
        ' DET 7001/7002 are tasks of client 1's folder 10, DET 7003 of the other client's folder
        Exec("INSERT INTO DET (ID_DET, ID_PESSOA, TIPO, DES) VALUES (7001, 1, 1, ''), (7002, 1, 1, ''), (7003, 1, 1, '')")
        Exec("INSERT INTO TAREFAS (ID_TAREFA, ID_PASTA, ID_DET) VALUES (7001, 10, 7001), (7002, 10, 7002), (7003, 7010, 7003)")
        Exec("INSERT INTO DOC (ID_DOC, ID_DET, FULLPATH, ID_T_DOC, DES, DATA, PADRAO) VALUES " &
             "(7001, 7001, 'a.pdf', 71, 'Contrato 7001', '" & dToday & "', 0), (7002, 7002, 'b.pdf', 72, 'Carta 7002', '" & firstDay & "', 0), (7003, 7003, 'c.pdf', 71, 'Contrato 7003', '" & dToday & "', 0)")
        ' Session globals: user 0 acting as senior admin, so the executant combo and Limpar are
        ' not locked to one user.
        theStartupID_UTILIZA = 0
        isPARTNER_SENIOR_ADMIN = True
    End Sub

    ''' <summary>
    ''' Opens a fresh search form, lets the caller set criteria, runs the search button's own
    ''' handler and returns the descriptions from grid column 3. The list keeps only descriptions
    ''' ending in 7001, 7002 or 7003, so documents from other seeds never change the counts.
    ''' </summary>
    Private Shared Function Search(setCriteria As Action(Of Form)) As List(Of String)
        Using f As New MileVex.JGDocumentManager.Form_Documentos
            f.Show()
            setCriteria(f)
            Handle(f, "cmdCriterios_Click")
            Dim grid = CType(Ctl(f, "DataGridViewDocuments"), DataGridView)
            Return grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(3).Value)).Where(Function(d) d.EndsWith("7001") OrElse d.EndsWith("7002") OrElse d.EndsWith("7003")).ToList()
        End Using
    End Function

    <Test>
    Public Sub SearchByClientName_FindsOnlyThatClientsDocuments()
        ' The typed name matches the PESQUISA key of the first client, whose folder 10 holds
        ' documents 7001 and 7002.
        Dim found = Search(Sub(f) Ctl(f, "txtNomeCliente").Text = "Cliente SA")
        CollectionAssert.AreEquivalent({"Contrato 7001", "Carta 7002"}, found)
    End Sub

    <Test>
    Public Sub SearchByDateRangeAndType_Narrows()
        Dim found = Search(Sub(f)
                               ' Starting the range today excludes 7002, which is dated on the
                               ' first of the month.
                               CType(Ctl(f, "dateIni"), DateTimePicker).Value = Today
                               Dim tipo = CType(Ctl(f, "cmbTipoDocumento"), ComboBox)
                               ' FindIndex gives -1 when type 71 is not listed, which leaves no
                               ' type selected and would widen the search.
                               tipo.SelectedIndex = tipo.Items.Cast(Of ValueDescriptionPair).ToList().FindIndex(Function(v) CLng(v.Value) = 71)
                           End Sub)
        ' Limpar, and the type's own clear button, drop the type filter.
        For Each clear In {"cmdLimpar_Click", "butClearTipo_Click"}
            ' Each pass sets a type filter and then runs one of the two clear handlers. All three
            ' documents must come back, proving the type no longer narrows the search.
            CollectionAssert.AreEquivalent({"Contrato 7001", "Carta 7002", "Contrato 7003"}, Search(Sub(f)
                                                                                                         CType(Ctl(f, "cmbTipoDocumento"), ComboBox).SelectedIndex = 1
                                                                                                         Handle(f, clear)
                                                                                                     End Sub), clear)
        Next
        ' On the first of the month both dates equal today, so 7002 also matches. Assert.Pass ends
        ' the test at that point without checking the narrowed list.
        If Today.Day = 1 Then Assert.Pass("the first of the month is also today")
        CollectionAssert.AreEquivalent({"Contrato 7001", "Contrato 7003"}, found)
    End Sub

    ''' <summary>
    ''' Picks the executant whose ValueDescriptionPair value is id. If that id is not listed, the
    ''' index is -1 and no executant is selected.
    ''' </summary>
    Private Shared Sub ChooseExecutant(f As Form, id As Long)
        Dim cmb = CType(Ctl(f, "cmbExecutantes"), ComboBox)
        cmb.SelectedIndex = cmb.Items.Cast(Of ValueDescriptionPair).ToList().FindIndex(Function(v) CLng(v.Value) = id)
    End Sub

    <Test>
    Public Sub SearchByExecutant_FindsOnlyTheirDocuments()
        ' All three DET rows were seeded with ID_PESSOA 1, so executant 1 finds all three and
        ' executant 2 finds none.
        Assert.AreEqual(3, Search(Sub(f) ChooseExecutant(f, 1)).Count)
        CollectionAssert.IsEmpty(Search(Sub(f) ChooseExecutant(f, 2)))
        ' A user who may not change the producer keeps it after Limpar.
        theStartupID_UTILIZA = 2 : isPARTNER_SENIOR_ADMIN = False
        Try
            CollectionAssert.IsEmpty(Search(Sub(f) Handle(f, "cmdLimpar_Click")))
        Finally
            ' Restores the admin session even when an assertion above fails, since the other tests
            ' in this fixture expect user 0 as senior admin.
            theStartupID_UTILIZA = 0 : isPARTNER_SENIOR_ADMIN = True
        End Try
    End Sub

    <Test>
    Public Sub DocumentDetail_FromTheList_ShowsTheFoldersDynamicFields_AndClosesBackToIt()
        Dim rows As Dictionary(Of String, String) = Nothing
        Using f As New MileVex.JGDocumentManager.Form_Documentos
            f.Show()
            Ctl(f, "txtNomeCliente").Text = "Cliente SA"
            Handle(f, "cmdCriterios_Click")
            Dim grid = CType(Ctl(f, "DataGridViewDocuments"), DataGridView)
            grid.ClearSelection()
            Dim row = grid.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells(3).Value) = "Contrato 7001")
            row.Selected = True
            ' The double-click call below is expected not to return until the detail window
            ' closes. This timer ticks inside that window's message loop, reads its grid and
            ' presses OK.
            Dim t As New Timer With {.Interval = 200}
            AddHandler t.Tick, Sub()
                                   Dim d = Application.OpenForms.OfType(Of MileVex.JGDocumentManager.Form_DetalheDocumento).FirstOrDefault()
                                   ' Waits until the detail form is visible, so that its grid has
                                   ' been filled before it is read.
                                   If d Is Nothing OrElse Not d.Visible Then Return
                                   t.Stop()
                                   ' Maps each row's label in column 0 to its value in column 1,
                                   ' for example "Nome" to the client's name.
                                   rows = CType(Ctl(d, "DataGridViewDocument"), DataGridView).Rows.Cast(Of DataGridViewRow).ToDictionary(Function(r) CStr(r.Cells(0).Value), Function(r) CStr(r.Cells(1).Value))
                                   Handle(d, "btnOK_Click")
                               End Sub
            t.Start()
            CallMember(f, "DataGridViewDocuments_CellContentDoubleClick", grid, New DataGridViewCellEventArgs(3, row.Index))
            ' After the detail window closes, the search form must be enabled again.
            Assert.IsTrue(f.Enabled, "the search window stays disabled after the detail")
        End Using
        Assert.AreEqual("Joana Reis", rows("Gestor de conta"))
        ' Folder 10 is shown by its number from the shared seed.
        Assert.AreEqual("P010", rows("Nº Pasta"))
        Assert.AreEqual("Cliente SA", rows("Nome"))
    End Sub

End Class
