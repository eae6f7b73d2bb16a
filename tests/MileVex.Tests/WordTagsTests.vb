Imports DocumentFormat.OpenXml.Packaging
Imports NUnit.Framework
Imports Util.WordTags
Imports W = DocumentFormat.OpenXml.Wordprocessing

' 037 Util.WordTags through ClsWordTags, as 028 and 029 call it, on the Word stand-in.
<TestFixture>
Public Class WordTagsTests
    Inherits TestBase

    ''' <summary>A .docx whose body splits one tag across two runs and whose header holds another.</summary>
    Private Function MakeDocx() As String
        ' Builds a .docx whose body splits <<NOME>> across two runs and whose header holds
        ' <<PROCESSO>>, then runs ClsWordTags through its shared properties, first to list tags
        ' and then to replace and save. Run must set every shared property before each call,
        ' because values left from an earlier call would otherwise carry over. AllText reads the
        ' body and the first header back together, so both parts can be checked with one string.
        ' The body's <<NIF>> is never in the list and must survive untouched.
        Dim path As String = WorkDir & "carta.docx"
        Using doc = WordprocessingDocument.Create(path, DocumentFormat.OpenXml.WordprocessingDocumentType.Document)
            Dim main = doc.AddMainDocumentPart()
            Dim header = main.AddNewPart(Of HeaderPart)()
            header.Header = New W.Header(New W.Paragraph(New W.Run(New W.Text("Processo <<PROCESSO>>"))))
            main.Document = New W.Document(New W.Body(
                New W.Paragraph(New W.Run(New W.Text("Exmo. Sr. <<NO") With {.Space = DocumentFormat.OpenXml.SpaceProcessingModeValues.Preserve}),
                                New W.Run(New W.Text("ME>>, NIF <<NIF>>."))),
                New W.SectionProperties(New W.HeaderReference With {.Type = W.HeaderFooterValues.Default, .Id = main.GetIdOfPart(header)})))
        End Using
        Return path
    End Function

    ''' <summary>
    ''' Element 0 is left Nothing; the tests read entries 1 to 3, and &lt;&lt;MORADA&gt;&gt; is
    ''' absent from the document.
    ''' </summary>
    Private Shared Function Tags() As ClsWordTags.tListaTags2Replace()
        Return {Nothing,
                New ClsWordTags.tListaTags2Replace With {.Tag2Replace = "<<NOME>>", .Info2Replace = "Rui Silva"},
                New ClsWordTags.tListaTags2Replace With {.Tag2Replace = "<<PROCESSO>>", .Info2Replace = "123/26.0T8LSB"},
                New ClsWordTags.tListaTags2Replace With {.Tag2Replace = "<<MORADA>>", .Info2Replace = "Rua Nova"}}
    End Function

    Private Shared Function Run(path As String, list As ClsWordTags.tListaTags2Replace(), replaceType As ClsWordTags.eWordReplaceType, save As Boolean) As Integer
        ' The log is written beside the document, inside this test's WorkDir.
        ClsWordTags.LogPath = IO.Path.GetDirectoryName(path)
        ClsWordTags.FileFullPath = path
        ClsWordTags.ListaInfo2Replace = list
        ClsWordTags.ReplaceType = replaceType
        ClsWordTags.SaveReplacedDoc = save
        ClsWordTags.WordPrintType = ClsWordTags.eWordPrintType.Default
        ClsWordTags.CloseDocument = True
        Return ClsWordTags.Go_WordTags()
    End Function

    Private Shared Function AllText(path As String) As String
        Using doc = WordprocessingDocument.Open(path, False)
            ' The "|" separates the body text from the header text.
            Return doc.MainDocumentPart.Document.Body.InnerText & "|" & doc.MainDocumentPart.HeaderParts.First().Header.InnerText
        End Using
    End Function

    <Test>
    Public Sub ListingTags_FindsThoseInTheDocument_AndNotTheMissingOne()
        Dim path As String = MakeDocx()
        Dim list = Tags()
        ' Replace type left at its default and save off: 2 tags found, <<NOME>> across runs and
        ' <<PROCESSO>> in the header.
        Assert.AreEqual(2, Run(path, list, Nothing, False))
        Assert.IsTrue(list(1).Found)
        Assert.IsTrue(list(2).Found)
        Assert.IsFalse(list(3).Found)
        ' Without saving, the document keeps its tags.
        StringAssert.Contains("<<NOME>>", AllText(path))
    End Sub

    <Test>
    Public Sub ReplacingTags_SavesTheDocumentWithTheValues()
        Dim path As String = MakeDocx()
        Run(path, Tags(), ClsWordTags.eWordReplaceType.UserDefined, True)
        Dim text As String = AllText(path)
        ' The split tag is replaced with its runs' surrounding text intact; <<NIF>>, not listed,
        ' stays.
        StringAssert.Contains("Exmo. Sr. Rui Silva, NIF <<NIF>>.", text)
        StringAssert.Contains("Processo 123/26.0T8LSB", text)
        StringAssert.DoesNotContain("<<NOME>>", text)
    End Sub

End Class
