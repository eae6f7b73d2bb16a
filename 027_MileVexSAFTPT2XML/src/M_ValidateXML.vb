Module M_ValidateXML
    ''' <summary>
    ''' Messages accumulate across calls and are never cleared here, so the caller must reset this
    ''' before validating.
    ''' </summary>
    Public AuxStrXMLvsXSDValidation As String

    Public Sub ValidateIt_XMLXSD(ByVal xmlf As String, ByVal xsdf As String)
        '----------------------------------------------------------------------------
        '-- Rotina que valida ficheiro XML (xmlf) contra Schema XSD (xsdf)
        '----------------------------------------------------------------------------
        Dim tr As New System.Xml.XmlTextReader(xmlf)
        Dim vr As New System.Xml.XmlValidatingReader(tr)
        Dim xsc As New System.Xml.Schema.XmlSchemaCollection
        Dim xml As New System.Xml.XmlDocument
        Try
            ' The readers keep their default resolver: under Mono a validating reader whose
            ' XmlResolver is Nothing finds no schema information at all.
            vr.ValidationType = System.Xml.ValidationType.Schema
            AddHandler vr.ValidationEventHandler, AddressOf ValidationHandler
            ' The XSD must declare this target namespace for the schema to be added.
            xsc.Add("urn:OECD:StandardAuditFile-Tax:PT_1.04_01", xsdf)
            vr.Schemas.Add(xsc)

            ' Loading through the validating reader runs the validation; schema errors go to the
            ' handler, while malformed XML throws.
            xml.Load(vr)
        Catch ex As Exception
            ' Log type 1 is passed as a literal.
            M_Log.WriteLog(ex.ToString, 1, False)
            AuxStrXMLvsXSDValidation &= vbCrLf & ex.Message
        Finally
            vr.Close()
            tr.Close()
            tr = Nothing
            vr = Nothing
            xsc = Nothing
            xml = Nothing
        End Try

    End Sub

    Private Sub ValidationHandler(ByVal sender As Object, ByVal e As System.Xml.Schema.ValidationEventArgs)
        ' Each message starts with a CRLF, so the text begins with an empty line.
        AuxStrXMLvsXSDValidation &= vbCrLf & e.Message & " - Severity (" & e.Severity & ") - LineNumber (" & e.Exception.LineNumber & ") - LinePosition (" & e.Exception.LinePosition & ")"

    End Sub


End Module
