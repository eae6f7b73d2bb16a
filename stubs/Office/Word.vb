' Stand-in for Microsoft Word's automation object (not Word): Application (ProgId
' "Word.Application"), Documents, Document, Sections, Headers/Footers, Shapes, Range and Find,
' with only the members the suite calls. It works on .docx files with DocumentFormat.OpenXml:
' Find looks for the text across the runs of each paragraph and replaces it, Save and SaveAs
' write the document. Text boxes are searched with the body they sit in, so Shapes is empty.
' There is no printer here: PrintOut prints nothing and says so on the error output.
Imports System.Runtime.InteropServices
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports W = DocumentFormat.OpenXml.Wordprocessing

Namespace Microsoft.Office.Interop.Word

    <ProgId("Word.Application"), ComVisible(True)>
    Public Class Application
        Public Property Visible As Boolean
        Public ReadOnly Property Documents As New Documents

        ''' <summary>Word's Parent is itself; its default text is its name.</summary>
        Public ReadOnly Property Parent As Object
            Get
                ' Returns the text "Microsoft Word" itself, where Word's Parent is the Application
                ' object, whose default Name gives that text.
                Return "Microsoft Word"
            End Get
        End Property

        Public Sub Quit()
            While Documents.Count > 0
                Documents.Item(1).Close(False)
            End While
        End Sub
    End Class

    Public Class Documents
        Friend ReadOnly Open_ As New List(Of Document)

        Public ReadOnly Property Count As Integer
            Get
                Return Open_.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Object) As Document
            Get
                ' Only a number works here: a document name, which Word also accepts, fails in
                ' CInt.
                Return Open_(CInt(index) - 1)
            End Get
        End Property

        Public Function Open(ByVal FileName As Object) As Document
            Dim d As New Document(Me, CStr(FileName))
            Open_.Add(d)
            Return d
        End Function

        ''' <summary>Saves every open document.</summary>
        Public Sub Save()
            For Each d As Document In Open_
                d.Save()
            Next
        End Sub
    End Class

    Public Class Document
        Private ReadOnly _docs As Documents
        Private ReadOnly _stream As New Global.System.IO.MemoryStream
        Friend ReadOnly Doc As WordprocessingDocument
        Public ReadOnly Property FullName As String

        Friend Sub New(docs As Documents, path As String)
            _docs = docs
            FullName = path
            Dim bytes() As Byte = Global.System.IO.File.ReadAllBytes(path)
            _stream.Write(bytes, 0, bytes.Length)
            Doc = WordprocessingDocument.Open(_stream, True)
        End Sub

        Public ReadOnly Property Range As Range
            Get
                Return New Range(Doc.MainDocumentPart.Document.Body)
            End Get
        End Property

        Public ReadOnly Property Shapes As New Shapes

        Public ReadOnly Property Sections As Sections
            Get
                Return New Sections(Me)
            End Get
        End Property

        Public Sub Save()
            SaveAs(FullName)
        End Sub

        Public Sub SaveAs(ByVal FileName As Object)
            Doc.Save()
            Global.System.IO.File.WriteAllBytes(CStr(FileName), _stream.ToArray())
            _FullName = CStr(FileName)
        End Sub

        Public Sub PrintOut()
            Console.Error.WriteLine("Word stand-in: no printer here, nothing printed of " & FullName)
        End Sub

        ''' <summary>
        ''' Does nothing here, where Word switches the window to print preview.
        ''' </summary>
        Public Sub PrintPreview()
        End Sub

        Public Sub Close(Optional ByVal SaveChanges As Object = Nothing)
            ' Any nonzero value saves, so wdPromptToSaveChanges saves without asking, and leaving
            ' the argument out closes without saving; Word would prompt the user in both cases.
            If SaveChanges IsNot Nothing AndAlso CBool(SaveChanges) Then Save()
            Doc.Dispose()
            _docs.Open_.Remove(Me)
        End Sub
    End Class

    ''' <summary>The whole document is one section.</summary>
    Public Class Sections
        Private ReadOnly _doc As Document
        Friend Sub New(doc As Document)
            _doc = doc
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                ' Always one, and Item ignores its index, where Word has one section per section
                ' break; headers are looked up in the whole body.
                Return 1
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Object) As Section
            Get
                Return New Section(_doc)
            End Get
        End Property
    End Class

    Public Class Section
        Public ReadOnly Property Headers As HeadersFooters
        Public ReadOnly Property Footers As HeadersFooters
        Friend Sub New(doc As Document)
            Headers = New HeadersFooters(doc, True)
            Footers = New HeadersFooters(doc, False)
        End Sub
    End Class

    ''' <summary>Item 1 is the primary header (or footer), 2 the first page's, 3 the even pages'.</summary>
    Public Class HeadersFooters
        Private ReadOnly _doc As Document
        Private ReadOnly _headers As Boolean
        Friend Sub New(doc As Document, headers As Boolean)
            _doc = doc : _headers = headers
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Object) As HeaderFooter
            Get
                Dim kind As W.HeaderFooterValues = {W.HeaderFooterValues.Default, W.HeaderFooterValues.First, W.HeaderFooterValues.Even}(CInt(index) - 1)
                Dim main As MainDocumentPart = _doc.Doc.MainDocumentPart
                Dim root As OpenXmlElement = Nothing
                If _headers Then
                    Dim ref = main.Document.Body.Descendants(Of W.HeaderReference)().FirstOrDefault(Function(r) r.Type IsNot Nothing AndAlso r.Type.Value = kind)
                    If ref IsNot Nothing Then root = CType(main.GetPartById(ref.Id), HeaderPart).Header
                Else
                    Dim ref = main.Document.Body.Descendants(Of W.FooterReference)().FirstOrDefault(Function(r) r.Type IsNot Nothing AndAlso r.Type.Value = kind)
                    If ref IsNot Nothing Then root = CType(main.GetPartById(ref.Id), FooterPart).Footer
                End If
                Return New HeaderFooter(root)
            End Get
        End Property
    End Class

    Public Class HeaderFooter
        Public ReadOnly Property Range As Range
        Public ReadOnly Property Shapes As New Shapes
        Friend Sub New(root As OpenXmlElement)
            Range = New Range(root)
        End Sub
    End Class

    Public Class Shapes
        Public ReadOnly Property Count As Integer
            Get
                Return 0
            End Get
        End Property
    End Class

    Public Class Range
        Friend ReadOnly Root As OpenXmlElement
        Public ReadOnly Property Find As Find
        Friend Sub New(root As OpenXmlElement)
            Me.Root = root
            Find = New Find(Me)
        End Sub
    End Class

    Public Class Replacement
        Public Property Text As String
        Public Sub ClearFormatting()
        End Sub
    End Class

    ''' <summary>Execute finds Text in the range; with Replace 1 it replaces the first one, with 2 all of them.</summary>
    Public Class Find
        Private ReadOnly _range As Range
        Public Property Text As String
        Public Property MatchCase As Boolean
        Public Property MatchWholeWord As Boolean
        Public Property Forward As Boolean
        ''' <summary>
        ''' Forward and Wrap are kept but never read: Execute always scans from the start of the
        ''' range to its end, where Word searches in the set direction and wraps as Wrap says.
        ''' </summary>
        Public Property Wrap As Object
        Public ReadOnly Property Replacement As New Replacement
        Public ReadOnly Property Found As Boolean

        Friend Sub New(range As Range)
            _range = range
        End Sub

        Public Sub ClearFormatting()
        End Sub

        Public Function Execute(Optional ByVal Replace As Object = Nothing) As Boolean
            Dim mode As Integer = If(Replace Is Nothing, 0, CInt(Replace))
            _Found = False
            If _range.Root Is Nothing OrElse String.IsNullOrEmpty(Text) Then Return False
            For Each p As W.Paragraph In _range.Root.Descendants(Of W.Paragraph)().ToList()
                Dim from As Integer = 0
                Do
                    Dim texts As List(Of W.Text) = p.Descendants(Of W.Text)().ToList()
                    Dim full As String = String.Concat(texts.Select(Function(t) t.Text))
                    Dim at As Integer = IndexOfMatch(full, from)
                    If at < 0 Then Exit Do
                    _Found = True
                    ' The range is not moved onto the match, where Word redefines a searched Range
                    ' to the text it found.
                    If mode = 0 Then Return True
                    ReplaceAt(texts, at, Text.Length, If(Replacement.Text, ""))
                    If mode = 1 Then Return True
                    from = at + If(Replacement.Text, "").Length
                Loop
            Next
            Return _Found
        End Function

        Private Function IndexOfMatch(full As String, from As Integer) As Integer
            Dim cmp As StringComparison = If(MatchCase, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
            If from >= full.Length Then Return -1
            Dim at As Integer = full.IndexOf(Text, from, cmp)
            While at >= 0 AndAlso MatchWholeWord AndAlso
                  ((at > 0 AndAlso Char.IsLetterOrDigit(full(at - 1))) OrElse (at + Text.Length < full.Length AndAlso Char.IsLetterOrDigit(full(at + Text.Length))))
                at = full.IndexOf(Text, at + 1, cmp)
            End While
            Return at
        End Function

        ''' <summary>Puts the new text where the match starts and takes the matched characters out of the runs.</summary>
        Private Shared Sub ReplaceAt(texts As List(Of W.Text), at As Integer, length As Integer, value As String)
            Dim pos As Integer = 0
            Dim placed As Boolean = False
            For Each t As W.Text In texts
                Dim s As String = t.Text
                Dim startIn As Integer = Global.System.Math.Max(at - pos, 0)
                Dim endIn As Integer = Global.System.Math.Min(at + length - pos, s.Length)
                If startIn < s.Length AndAlso endIn > 0 AndAlso startIn < endIn Then
                    t.Text = s.Substring(0, startIn) & If(placed, "", value) & s.Substring(endIn)
                    t.Space = SpaceProcessingModeValues.Preserve
                    placed = True
                End If
                pos += s.Length
            Next
        End Sub
    End Class

End Namespace
