Imports System.Xml
Imports System.Xml.Schema

Module M_ValidateXmlXsd
    Public ErrorCount_XmlXsdValidation As Integer = 0
    '   1. Since the reader is a forward-only cursor, validation events are fired in document order.
    '   2. If you create an instance of the XmlValidatingReader class without using one of the XmlReader.Create methods, one of the ValidationEventHandler events must be given, or a System.Xml.Schema.XmlSchemaValidationException exception is thrown when a validation error occurs. For example, if you use the XmlTextReader to create the XmlValidatingReader instance, a ValidationEventHandler is needed.
    Public Sub ValidateIt(ByVal xmlf As String, ByVal xsdf As String)
        Dim tr As New XmlTextReader(xmlf)
        Dim validator As New XmlValidatingReader(tr)
        Dim col As New XmlSchemaCollection()
        Dim doc As New XmlDocument()

        Try

            validator.ValidationType = ValidationType.Schema
            ' The reader keeps its default resolver: under Mono a validating reader whose
            ' XmlResolver is Nothing finds no schema information at all.

            AddHandler validator.ValidationEventHandler, AddressOf ValidationHandler
            ' This namespace must equal the schema's targetNamespace, or Add throws.
            col.Add("http://www.tribunaisnet.mj.pt/xml/schemas/dgaj/injun/1.5/Injun.xsd", xsdf)
            validator.Schemas.Add(col)

            ' Loading through the validating reader is what drives validation.
            doc.Load(validator)

        Catch ex As Exception
            Call ProcessError("ValidateIt", ex.ToString)
        Finally
            validator.Close()
            tr.Close()
            tr = Nothing : validator = Nothing : col = Nothing : doc = Nothing
        End Try

    End Sub
    ''' <summary>
    ''' The text is never cleared here, so messages from earlier runs remain unless the caller
    ''' resets it.
    ''' </summary>
    Private Sub ValidationHandler(ByVal sender As Object, ByVal e As ValidationEventArgs)
        '   Message               = Gets the text description corresponding to this System.Xml.Schema.ValidationEventArgs.Exception and System.Xml.Schema.ValidationEventArgs.Severity.
        '   Severity              = Gets the severity of this System.Xml.Schema.ValidationEventArgs.
        '   Exception             = Gets the exception thrown when an error or warning occurs during validation.
        '   Exception.LineNumber  = Gets the line number indicating where the error occurred.
        '   Exception.LinePosition= Gets the line position indicating where the error occurred.

        AuxStrXMLvsXSDValidation = AuxStrXMLvsXSDValidation & vbNewLine & e.Message & " - Severity (" & e.Severity & ") - LineNumber (" & e.Exception.LineNumber & ") - LinePosition (" & e.Exception.LinePosition & ")"
    End Sub
End Module
