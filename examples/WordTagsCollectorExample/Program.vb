Imports DocumentFormat.OpenXml.Packaging
Imports W = DocumentFormat.OpenXml.Wordprocessing

''' <summary>
''' Example caller of 028 Milevex.WordTagsDBCollector with 037's ClsWordTags and the Word stand-in:
''' fills the example letter model (DOC row 3, DOC\2026\12\00000003.docx of the data folder, the copy
''' that setup makes) with the values of a task or act and its case and client, and prints the
''' document written with its text before and after.
'''   WordTagsCollectorExample.exe [ID_DET (the example act is 2; 0 gives the collector's own message)]
''' </summary>
Module Program

    Private Function Text(ByVal path As String) As String
        Using doc = WordprocessingDocument.Open(path, False)
            Return String.Join(vbCrLf, doc.MainDocumentPart.Document.Body.Elements(Of W.Paragraph)().Select(Function(p) p.InnerText))
        End Using
    End Function

    Sub Main(ByVal args() As String)
        Application.EnableVisualStyles()
        Dim idDet As Long = If(args.Length > 0, CLng(Val(args(0))), 2)
        Milevex.WordTagsDBCollector.M_Main.Fill_ProgramProperties()
        Dim file As String = Milevex.WordTagsDBCollector.M_Main.PP.DocPath & "2026\12\00000003.docx"
        Console.WriteLine("Documento: " & file)
        Console.WriteLine("Modelo:" & vbCrLf & Text(file))
        Dim result As Integer = New Milevex.WordTagsDBCollector.ClsWordTagsDBCollector().Go_WordTagsDBCollector(idDet, 3, Util.WordTags.ClsWordTags.eTags.AllTagTypes)
        Console.WriteLine("Resultado: " & result)
        Console.WriteLine("Preenchido:" & vbCrLf & Text(file))
    End Sub

End Module
