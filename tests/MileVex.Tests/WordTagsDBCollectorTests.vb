Imports DocumentFormat.OpenXml.Packaging
Imports NUnit.Framework
Imports Milevex.WordTagsDBCollector
Imports W = DocumentFormat.OpenXml.Wordprocessing
Imports Config = Milevex.WordTagsReplacerDBCollectorConfig

' 028 WordTagsDBCollector on a task of the stand-in database, and 029's settings window
' (Form_Main) as its start opens it, on the data folder's WORDTAGS.XML and .wtr files.
<TestFixture>
Public Class WordTagsDBCollectorTests
    Inherits TestBase

    ''' <summary>
    ''' Runs WordTagsDBCollector on act 2801, whose document is a fresh .docx holding bare tag
    ''' names, and checks the values written into it. Also opens the 029 settings window, where
    ''' tests validate tags, save and reload settings, learn tags from model documents and export
    ''' the tag list. Seed adds the act and two DOC rows on top of the shared workflow data, then
    ''' fills M_Main.PP, whose paths every test uses. Save and reload rewrites the data folder's
    ''' settings files, so their bytes are kept first and written back in a Finally block.
    ''' </summary>
    <OneTimeSetUp>
    Public Sub Seed()
        WorkflowTests.SeedWorkflowData()
        ' Act 2801 of case 100 (folder 10, client 1), with a letter to fill; model 2802 is one that
        ' the Colector Learner reads.
        Exec("INSERT INTO ACTOS (ID_ACTO, ID_PROC, ID_DET) VALUES (2801, 100, 2801)")
        Exec("INSERT INTO DOC (ID_DOC, ID_DET, FULLPATH, PADRAO, AUTO_TAGS) VALUES (2801, 2801, 'WT2801.docx', 0, 0), (2802, 2801, 'WT2802.docx', 1, 1)")
        M_Main.Fill_ProgramProperties()
    End Sub

    ''' <summary>
    ''' Writes a document with one paragraph and a single run, so each tag sits whole in one text
    ''' element.
    ''' </summary>
    Private Shared Sub MakeDocx(path As String, text As String)
        Using doc = WordprocessingDocument.Create(path, DocumentFormat.OpenXml.WordprocessingDocumentType.Document)
            doc.AddMainDocumentPart().Document = New W.Document(New W.Body(New W.Paragraph(New W.Run(New W.Text(text)))))
        End Using
    End Sub

    ''' <summary>
    ''' InnerText joins the text of all runs in the body.
    ''' </summary>
    Private Shared Function BodyText(path As String) As String
        Using doc = WordprocessingDocument.Open(path, False)
            Return doc.MainDocumentPart.Document.Body.InnerText
        End Using
    End Function

    Private Shared Function Grid(form As Windows.Forms.Form, name As String) As Windows.Forms.DataGridView
        Return DirectCast(Ctl(form, name), Windows.Forms.DataGridView)
    End Function

    ''' <summary>029's window, loaded as its start shows it; answers its message boxes.</summary>
    Private Shared Function OpenSettings() As Config.Form_Main
        ' Show runs the form's Load, which fills the grids and options from the settings files.
        Dim form As New Config.Form_Main
        form.Show()
        Return form
    End Function

    <Test>
    Public Sub Collector_FillsTheTaskDocumentWithClientAndCaseValues()
        ' The file name matches FULLPATH of DOC 2801, so the collector finds it under PP.DocPath.
        Dim path As String = M_Main.PP.DocPath & "WT2801.docx"
        MakeDocx(path, "Cliente CLIENTE_NOME (CLIENTE_NUMERO), processo PROCESSO_NUMERO")
        Using AnswerMessageBoxes(Windows.Forms.DialogResult.OK)
            ' A result greater than zero is taken as tags having been replaced.
            Assert.That(New ClsWordTagsDBCollector().Go_WordTagsDBCollector(2801, 2801, Util.WordTags.ClsWordTags.eTags.AllTagTypes), [Is].GreaterThan(0))
        End Using
        ' The expected values come from the client and case seeded by SeedWorkflowData.
        Assert.AreEqual("Cliente Cliente SA (C001), processo 123/26.0T8LSB", BodyText(path))
    End Sub

    <Test>
    Public Sub Validar_MarksUnknownAndRepeatedTags()
        Using answers = AnswerMessageBoxes(Windows.Forms.DialogResult.OK), form = OpenSettings()
            Dim tags = Grid(form, "DataGridUserDefinedTagDB")
            ' Clearing the grid leaves only the three rows below, so the ERRO column can be
            ' compared row by row.
            tags.Rows.Clear()
            For Each tag As String In {"CLIENTE_NOME", "SEM_REFERENCIA", "CLIENTE_NOME"}
                tags.Rows.Add(tag, "")
            Next
            Handle(form, "ValidarToolMenuUserTagsDB_Click")
            ' Appending "" turns an empty cell into an empty string. Only the second CLIENTE_NOME
            ' is flagged as repeated; the first stays without error.
            Assert.AreEqual({"", "Não referênciada", "Refrência Multipla"}, tags.Rows.Cast(Of Windows.Forms.DataGridViewRow).Select(Function(r) CStr(r.Cells("ERRO").Value) & "").ToArray())
        End Using
    End Sub

    <Test>
    Public Sub Gravar_ThenReload_GivesTheSameSettings()
        Dim files = {M_Main.PP.FileName_UserConfig, M_Main.PP.FileName_UserDefinedTags_DB, M_Main.PP.FileName_UserDefinedTags_User}
        ' The three settings files are kept as bytes so the Finally block can restore them
        ' whatever the asserts do.
        Dim kept = files.Select(Function(f) IO.File.ReadAllBytes(M_Main.PP.XMLPath & f)).ToArray()
        Try
            Using AnswerMessageBoxes(Windows.Forms.DialogResult.OK)
                Using form = OpenSettings()
                    ' One option of each kind is changed: radio button, replace character, check
                    ' box and a row in each tag grid.
                    DirectCast(Ctl(form, "RBReplace2"), Windows.Forms.RadioButton).Checked = True
                    Ctl(form, "txtReplaceChar").Text = "#"
                    DirectCast(Ctl(form, "chkUserTagsAlias"), Windows.Forms.CheckBox).Checked = True
                    Grid(form, "DataGridUserDefinedTagDB").Rows.Add("CLIENTE_NOME", "Nome do cliente")
                    Grid(form, "DataGridUserDefinedTagUser").Rows.Add("ASSINATURA", "Ana Advogada", "Quem assina")
                    Handle(form, "GravarToolMenuMain_Click")
                End Using
                ' A new window reloads from the files just written, so a match proves the save and
                ' the load agree.
                Using form = OpenSettings()
                    Assert.IsTrue(DirectCast(Ctl(form, "RBReplace2"), Windows.Forms.RadioButton).Checked)
                    Assert.AreEqual("#", Ctl(form, "txtReplaceChar").Text)
                    Assert.IsTrue(DirectCast(Ctl(form, "chkUserTagsAlias"), Windows.Forms.CheckBox).Checked)
                    Dim db = Grid(form, "DataGridUserDefinedTagDB").Rows(0)
                    Assert.AreEqual({"CLIENTE_NOME", "Nome do cliente"}, {db.Cells("TAG").Value, db.Cells("COMENTARIO").Value})
                    Dim user = Grid(form, "DataGridUserDefinedTagUser").Rows(0)
                    Assert.AreEqual({"ASSINATURA", "Ana Advogada", "Quem assina"}, {user.Cells("TAG").Value, user.Cells("INFO").Value, user.Cells("COMENTARIO").Value})
                End Using
            End Using
        Finally
            For i As Integer = 0 To files.Length - 1
                IO.File.WriteAllBytes(M_Main.PP.XMLPath & files(i), kept(i))
            Next
        End Try
    End Sub

    <Test>
    Public Sub ColectorLearner_ListsTheTagsThatTheModelsHold()
        ' Model 2802 (PADRAO 1) is given two tags; the learner reads its text.
        MakeDocx(M_Main.PP.DocPath & "WT2802.docx", "PASTA_NUMERO / PROCESSO_DESCRICAO")
        Using answers = AnswerMessageBoxes(Windows.Forms.DialogResult.OK), form = OpenSettings()
            Handle(form, "ColectorToolStripMenuItem_Click")
            Dim tags = Grid(form, "DataGridUserDefinedTagDB").Rows.Cast(Of Windows.Forms.DataGridViewRow).Select(Function(r) CStr(r.Cells(0).Value)).ToList()
            ' CLIENTE_NOME is not in the model's text, so it must not be listed.
            Assert.That(tags, Has.Member("PASTA_NUMERO").And.Member("PROCESSO_DESCRICAO").And.No.Member("CLIENTE_NOME"))
        End Using
    End Sub

    <Test>
    Public Sub ExportTxt_WritesTheListedTags()
        Using answers = AnswerMessageBoxes(Windows.Forms.DialogResult.OK), form = OpenSettings()
            ' Files already in the export folder are listed first, so the single new file can be
            ' found with Except.
            Dim before = IO.Directory.GetFiles(M_Main.PP.TmpWordTagsExport)
            Handle(form, "TxtToolMenuListaTagsDB_Click")
            Dim written = IO.Directory.GetFiles(M_Main.PP.TmpWordTagsExport).Except(before).Single()
            StringAssert.StartsWith("CTR" & vbTab & "ENTIDADE" & vbTab & "TAG", IO.File.ReadAllText(written))
            ' Each row holds tab-separated fields; the test expects the CLIENTES entity, the tag
            ' and its comment in sequence.
            StringAssert.Contains(vbTab & "CLIENTES" & vbTab & "CLIENTE_NOME" & vbTab & "Nome do cliente", IO.File.ReadAllText(written))
        End Using
    End Sub

End Class
