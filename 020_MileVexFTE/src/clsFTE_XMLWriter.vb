' Writes one UBL 2 XML file per billing document (an invoice, a credit note or a debit note) from
' data held in shared members such as myDataFTE, Principal and myAuxLinhas. Each public FTE_
' function builds the file name from the series and number, opens an XmlTextWriter, writes the
' root element and then calls the CIUS_PT_ helpers in a fixed sequence, so the order of those
' calls is the order of the elements in the output. CIUS_PT_InitialCustomization must run right
' after the root start tag, because it writes the namespace declarations as root attributes, and
' those give meaning to the literal cbc:, cac: and ext: prefixes in every later element name. Only
' that helper rethrows its errors; the others log to the console and carry on. Some helpers also
' rewrite shared values as they go, such as the due date, the observations text and H_ATCUD.
Imports System.Xml
Imports Util.o.Log
Imports Util.o.GenericLib

Public Class clsFTE_XMLWriter

#Region "Namespaces"
    ''' <summary>
    ''' Default namespace written on the root element: empty_FT for invoices and debit notes (both
    ''' use an Invoice root), empty_NC for credit notes.
    ''' </summary>
    Const empty_FT As String = "urn:oasis:names:specification:ubl:schema:xsd:Invoice-2"
    Const empty_NC As String = "urn:oasis:names:specification:ubl:schema:xsd:CreditNote-2"

    ''' <summary>
    ''' Namespace URIs for prefixes. CIUS_PT_InitialCustomization declares only cac, cbc and ext on
    ''' the root, so an element name using any other prefix from here would need its declaration
    ''' added there too.
    ''' </summary>
    Const cac As String = "urn:oasis:names:specification:ubl:schema:xsd:CommonAggregateComponents-2"
    Const cbc As String = "urn:oasis:names:specification:ubl:schema:xsd:CommonBasicComponents-2"
    Const ccts As String = "urn:un:unece:uncefact:documentation:2"
    Const ds As String = "http://www.w3.org/2000/09/xmldsig#"
    Const ext As String = "urn:oasis:names:specification:ubl:schema:xsd:CommonExtensionComponents-2"
    Const qdt As String = "urn:oasis:names:specification:ubl:schema:xsd:QualifiedDatatypes-2"
    Const sac As String = "urn:sunat:names:specification:ubl:peru:schema:xsd:SunatAggregateComponents-1"
    Const udt As String = "urn:un:unece:uncefact:data:specification:UnqualifiedDataTypesSchemaModule:2"
    Const xsi As String = "http://www.w3.org/2001/XMLSchema-instance"

    ''' <summary>
    ''' Written verbatim as cbc:CustomizationID, the first child element of every root.
    ''' </summary>
    Const ciusPT As String = "urn:cen.eu:en16931:2017#compliant#urn:feap.gov.pt:CIUS-PT:2.1"

#End Region

#Region "FTE"

    ''' <summary>
    ''' Builds the invoice file. Returns True once the whole document has been written and flushed,
    ''' and False if an exception reached this Try block, for example an unparseable due date
    ''' rethrown by CIUS_PT_InitialCustomization.
    ''' </summary>
    Public Function FTE_Invoice(ByVal myRemotePath As String) As Boolean
        Dim SageReg As New Util.o.GenericLib.Registry()
        ' The name is appended to myRemotePath with no separator, so the caller must pass a folder
        ' path that already ends in one. For example, out\ with Serie A and NrDoc 12 gives
        ' out\Invoice_A_12.xml.
        Dim myFile As String = "Invoice" & "_" & myDataFTE.Serie & "_" & myDataFTE.NrDoc & ".xml"

        myRemotePath &= myFile

        ' The writer is created before the Try, so a failure to create the file (missing folder,
        ' no permission) is not caught here and propagates to the caller instead of returning
        ' False. A file of the same name is overwritten.
        Dim writer As XmlTextWriter = New XmlTextWriter(myRemotePath, System.Text.Encoding.UTF8)
        Dim doc As New XmlDocument()

        Dim success As Boolean = False

        Try
            ' True writes standalone="yes" in the XML declaration; the indentation settings only
            ' affect layout, not content.
            writer.WriteStartDocument(True)
            writer.Formatting = Formatting.Indented
            writer.Indentation = 2

            ' The root gets a plain name; its default namespace and prefixes come from the
            ' attributes added by the next call, which must follow at once while the start tag is
            ' still open.
            writer.WriteStartElement("Invoice") '<Invoice>
            CIUS_PT_InitialCustomization(writer, "FT")

            ' The contract reference is optional and only invoices emit it, placed after the
            ' header elements and before the document references.
            If Principal.CampoExtra_NrContrato <> "" Then
                writer.WriteStartElement("cac:ContractDocumentReference") '<cac:ContractDocumentReference>
                writer.WriteElementString("cbc:ID", Principal.CampoExtra_NrContrato)
                writer.WriteEndElement() '</cac:ContractDocumentReference>
            End If

            ' The QR-code reference is always written. The PDF copy becomes a second
            ' AdditionalDocumentReference only when a Base64 PDF string has been prepared.
            CIUS_PT_AdditionalDocumentReference_Atcud_QrCode(writer)

            ' The check is made here rather than inside the helper, so the helper writes a
            ' reference every time it is called.
            If PDFbase64String <> "" Then
                CIUS_PT_AdditionalDocumentReference_EmbeddedDocument(writer, "INVOICE_REPRESENTATION")
            End If

            ' Supplier, customer and delivery blocks follow in this order, each closing all the
            ' elements it opens.
            CIUS_PT_AccountingSupplierParty(writer)
            CIUS_PT_AccountingCustomerParty(writer)

            CIUS_PT_Delivery(writer)

            ' Payment means, and the optional payment terms written with them, appear only when an
            ' IBAN is present; without one the invoice has no payment block at all.
            If myDataFTE.myIBAN <> "" Then
                CIUS_PT_PaymentMeans_Terms(writer)
            End If

            CIUS_PT_TaxTotal(writer)

            CIUS_PT_LegalMonetaryTotal(writer)

            ' Lines go last inside the root. CIUS_PT_InvoiceLine writes nothing when the upper
            ' bound of myAuxLinhas is 0.
            CIUS_PT_InvoiceLine(writer)

            writer.WriteEndElement() '</Invoice>

            writer.WriteEndDocument()
            writer.Flush()

            ' Reached only when no exception escaped this method. The CIUS_PT_ helpers other than
            ' CIUS_PT_InitialCustomization catch and log their own exceptions, so an error inside
            ' one of them still ends with True.
            success = True
        Catch e As Exception
            ' Only the message is logged. The partly written file stays on disk after Close.
            Console.WriteLine("FTE_Invoice: {0}", e.Message)
        Finally
            ' Close runs on every path through the Try, so the file is released even when writing
            ' failed.
            writer.Close()
        End Try

        Return success
    End Function

    ''' <summary>
    ''' Same flow as FTE_Invoice, with a CreditNote root, namespace and type code. It adds a
    ''' BillingReference to the original document, writes a fixed PaymentTerms note instead of IBAN
    ''' payment means, and emits CreditNoteLine elements.
    ''' </summary>
    Public Function FTE_CreditNote(ByVal myRemotePath As String) As Boolean
        Dim SageReg As New Util.o.GenericLib.Registry()
        Dim myFile As String = "CreditNote" & "_" & myDataFTE.Serie & "_" & myDataFTE.NrDoc & ".xml"

        myRemotePath &= myFile

        Dim writer As XmlTextWriter = New XmlTextWriter(myRemotePath, System.Text.Encoding.UTF8)
        Dim doc As New XmlDocument()

        Dim success As Boolean = False

        Try
            writer.WriteStartDocument(True)
            writer.Formatting = Formatting.Indented
            writer.Indentation = 2

            writer.WriteStartElement("CreditNote") '<CreditNote>
            CIUS_PT_InitialCustomization(writer, "NC")

            ' Reference to the credited document, built from the shared original series and
            ' number. For example, series "A " and number " 12" give "A/12". myDataOri is written
            ' as given, without reformatting.
            writer.WriteStartElement("cac:BillingReference") '<BillingReference>
            writer.WriteStartElement("cac:InvoiceDocumentReference") '<InvoiceDocumentReference>
            Dim myRefOriginal As String = ""
            myRefOriginal = Trim(mySerieOri) & "/" & Trim(myNrDocOri)
            writer.WriteElementString("cbc:ID", myRefOriginal)
            writer.WriteElementString("cbc:IssueDate", myDataOri)
            writer.WriteEndElement() '</InvoiceDocumentReference>
            writer.WriteEndElement() '</cac:BillingReference>

            CIUS_PT_AdditionalDocumentReference_Atcud_QrCode(writer)

            If PDFbase64String <> "" Then
                CIUS_PT_AdditionalDocumentReference_EmbeddedDocument(writer, "CREDITNOTE_REPRESENTATION")
            End If

            CIUS_PT_AccountingSupplierParty(writer)
            CIUS_PT_AccountingCustomerParty(writer)

            CIUS_PT_Delivery(writer)

            ' Always written, even when myDESNC is empty, which produces an empty cbc:Note.
            writer.WriteStartElement("cac:PaymentTerms") '<PaymentTerms>
            writer.WriteElementString("cbc:Note", Trim(myDataFTE.myDESNC))
            writer.WriteEndElement()

            CIUS_PT_TaxTotal(writer)

            CIUS_PT_LegalMonetaryTotal(writer)

            ' Uses the credit-note line writer, which picks quantities, amounts and exemption
            ' fields differently from invoice lines.
            CIUS_PT_CreditNoteLine(writer)

            writer.WriteEndElement() '</CreditNote>

            writer.WriteEndDocument()
            writer.Flush()

            success = True
        Catch e As Exception
            Console.WriteLine("FTE_CreditNote: {0}", e.Message)
        Finally
            writer.Close()
        End Try

        Return success
    End Function

    ''' <summary>
    ''' Debit notes reuse the invoice structure: an Invoice root and namespace, the type code chosen
    ''' by "ND", and invoice lines. They take the BillingReference and the fixed PaymentTerms note
    ''' of the credit note, and never write IBAN payment means or a contract reference.
    ''' </summary>
    Public Function FTE_DebitNote(ByVal myRemotePath As String) As Boolean
        Dim SageReg As New Util.o.GenericLib.Registry()
        Dim myFile As String = "DebitNote" & "_" & myDataFTE.Serie & "_" & myDataFTE.NrDoc & ".xml"

        myRemotePath &= myFile

        Dim writer As XmlTextWriter = New XmlTextWriter(myRemotePath, System.Text.Encoding.UTF8)
        Dim doc As New XmlDocument()

        Dim success As Boolean = False

        Try
            writer.WriteStartDocument(True)
            writer.Formatting = Formatting.Indented
            writer.Indentation = 2

            writer.WriteStartElement("Invoice") '<Invoice>
            CIUS_PT_InitialCustomization(writer, "ND")

            ' The original series/number reference is built exactly as in FTE_CreditNote.
            writer.WriteStartElement("cac:BillingReference") '<BillingReference>
            writer.WriteStartElement("cac:InvoiceDocumentReference") '<InvoiceDocumentReference>
            Dim myRefOriginal As String = ""
            myRefOriginal = Trim(mySerieOri) & "/" & Trim(myNrDocOri)
            writer.WriteElementString("cbc:ID", myRefOriginal)
            writer.WriteElementString("cbc:IssueDate", myDataOri)
            writer.WriteEndElement() '</InvoiceDocumentReference>
            writer.WriteEndElement() '</cac:BillingReference>

            CIUS_PT_AdditionalDocumentReference_Atcud_QrCode(writer)

            If PDFbase64String <> "" Then
                CIUS_PT_AdditionalDocumentReference_EmbeddedDocument(writer, "DEBITNOTE_REPRESENTATION")
            End If

            CIUS_PT_AccountingSupplierParty(writer)
            CIUS_PT_AccountingCustomerParty(writer)

            CIUS_PT_Delivery(writer)

            writer.WriteStartElement("cac:PaymentTerms") '<PaymentTerms>
            writer.WriteElementString("cbc:Note", Trim(myDataFTE.myDESNC))
            writer.WriteEndElement()

            CIUS_PT_TaxTotal(writer)

            CIUS_PT_LegalMonetaryTotal(writer)

            ' Debit-note lines use the invoice line layout, so exempt lines take their exemption
            ' values from Codigo and Mencao rather than from the NC fields.
            CIUS_PT_InvoiceLine(writer)

            writer.WriteEndElement() '</Invoice>

            writer.WriteEndDocument()
            writer.Flush()

            success = True
        Catch e As Exception
            Console.WriteLine("FTE_DebitNote: {0}", e.Message)
        Finally
            writer.Close()
        End Try

        Return success
    End Function

#End Region

#Region "CIUS-PT"

    ''' <summary>
    ''' Writes the root's namespace attributes and the header elements up to BuyerReference,
    ''' branching on DocTypeCode, which callers pass as exactly "FT", "NC" or "ND". Unlike the other
    ''' helpers it logs and rethrows, so a failure here makes the public function return False.
    ''' </summary>
    Private Sub CIUS_PT_InitialCustomization(ByVal writer As XmlWriter, ByVal DocTypeCode As String)
        Try
            With writer
                ' Attributes can only be written before the root's first child, which is why this
                ' block runs before any element.
                .WriteAttributeString("xmlns:cbc", cbc)
                .WriteAttributeString("xmlns:cac", cac)
                .WriteAttributeString("xmlns:ext", ext)
                ' FT and ND share the invoice default namespace because both are written under an
                ' Invoice root.
                If DocTypeCode = "FT" Or DocTypeCode = "ND" Then
                    .WriteAttributeString("xmlns", empty_FT)
                End If

                If DocTypeCode = "NC" Then
                    .WriteAttributeString("xmlns", empty_NC)
                End If

                .WriteElementString("cbc:CustomizationID", ciusPT)

                ' The ID is the type prefix plus the trimmed number; the series is not part of it.
                ' For example, NrDoc " 7" gives "FT/7".
                If DocTypeCode = "FT" Then
                    .WriteElementString("cbc:ID", "FT/" &
                                    Trim(myDataFTE.NrDoc))
                End If

                If DocTypeCode = "NC" Then
                    .WriteElementString("cbc:ID", "NC/" & Trim(myDataFTE.NrDoc))
                End If

                If DocTypeCode = "ND" Then
                    .WriteElementString("cbc:ID", "ND/" & Trim(myDataFTE.NrDoc))
                End If

                ' myDataFTE.Data is written as is here, and again as ActualDeliveryDate in
                ' CIUS_PT_Delivery.
                .WriteElementString("cbc:IssueDate", myDataFTE.Data)


                If DocTypeCode = "FT" Or DocTypeCode = "ND" Then
                    If Principal.CampoExtra_DataVencimento <> "" Then
                        ' CDate parses the due date under the current culture, and the result is
                        ' stored back in yyyy-MM-dd form, so the shared field changes for later
                        ' readers. Text that CDate cannot parse throws and is rethrown below.
                        Principal.CampoExtra_DataVencimento = CDate(Principal.CampoExtra_DataVencimento).ToString("yyyy-MM-dd")
                        .WriteElementString("cbc:DueDate", Principal.CampoExtra_DataVencimento)
                    End If
                End If

                ' The type-code element name depends on the root: InvoiceTypeCode for FT and ND,
                ' CreditNoteTypeCode for NC. The attributes and value that follow go into
                ' whichever was opened.
                If DocTypeCode = "FT" Or DocTypeCode = "ND" Then
                    .WriteStartElement("cbc:InvoiceTypeCode")
                End If

                If DocTypeCode = "NC" Then
                    .WriteStartElement("cbc:CreditNoteTypeCode")
                End If

                .WriteAttributeString("listID", "UN/ECE 1001 Subset")
                .WriteAttributeString("listAgencyID", "6")
                ' Code per type: FT 380, NC 381, ND 383, from the list named in listID.
                If DocTypeCode = "FT" Then
                    .WriteString("380")
                End If

                If DocTypeCode = "NC" Then
                    .WriteString("381")
                End If

                If DocTypeCode = "ND" Then
                    .WriteString("383")
                End If
                .WriteEndElement()

                ' Line breaks are removed rather than replaced, so "a" + newline + "b" becomes
                ' "ab". The trimmed text is cut to 500 characters and saved back into
                ' myObservacoes, and no Note is written when nothing is left.
                myDataFTE.myObservacoes = Trim(Replace(myDataFTE.myObservacoes, vbNewLine, ""))
                If Len(myDataFTE.myObservacoes) > 0 Then
                    myDataFTE.myObservacoes = Left(myDataFTE.myObservacoes, 500)
                    .WriteElementString("cbc:Note", myDataFTE.myObservacoes)
                End If

                ' The certificate, hash and description notes are always written, in this order,
                ' after any observations note. Each value is wrapped in #KEY#value# markers.
                .WriteElementString("cbc:Note", "#NUMBER@ATCERTIFIEDPROGRAM#" & myDataFTE.NumCertificado & "#")

                .WriteElementString("cbc:Note", "#HASHCODE@ATCERTIFIEDPROGRAM#" & Trim(myDataFTE.Hash_Control) & "#")

                ' The description note joins the trimmed hash and the certificate number in one
                ' text inside the same marker format.
                .WriteElementString("cbc:Note", "#DESCRIPTION@ATCERTIFIEDPROGRAM#" & Trim(myDataFTE.Hash_Control) & " - Processado por programa certificado nº " & myDataFTE.NumCertificado & "#")

                If myDataFTE.TotalIrs > 0 Then
                    ' Withholding is reported only through these three notes, and only when
                    ' TotalIrs is positive. For example, myIRS 25 and TotalIrs 12.5 give "IRS
                    ' 25.00%" and "12.50". Format follows the current culture, and Replace turns a
                    ' comma decimal separator into a dot.
                    .WriteElementString("cbc:Note", "#WITHHOLDINGTAXDESCRIPTION@WITHHOLDINGTAX-001#IRS " & Replace(Format(myDataFTE.myIRS, "0.00"), ",", ".") & "%#")
                    .WriteElementString("cbc:Note", "#WITHHOLDINGTAXAMOUNT@WITHHOLDINGTAX-001#" & Replace(Format(myDataFTE.TotalIrs, "0.00"), ",", ".") & "#")
                    .WriteElementString("cbc:Note", "#WITHHOLDINGTAXTYPE@WITHHOLDINGTAX-001#IRF#")
                End If

                ' The currency is fixed, and every amount written elsewhere carries currencyID EUR
                ' to match.
                .WriteElementString("cbc:DocumentCurrencyCode", "EUR")

                ' Optional references, written only when the extra fields are filled.
                If Principal.CampoExtra_NrCompromisso <> "" Then
                    .WriteElementString("cbc:AccountingCost", Principal.CampoExtra_NrCompromisso)
                End If

                If Principal.CampoExtra_CodigoComprador <> "" Then
                    .WriteElementString("cbc:BuyerReference", Principal.CampoExtra_CodigoComprador)
                End If

            End With


        Catch e As Exception
            Console.WriteLine("CIUS_PT_InitialCustomization: {0}", e.Message)
            ' Throw without an argument keeps the original stack, so the caller's Catch sees the
            ' same exception.
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Always writes one AdditionalDocumentReference. Its ID joins H_ATCUD and FT_CERT_Nrdoc with a
    ''' dash, and its attachment holds the QR source text from auxBase64. Errors are only logged.
    ''' </summary>
    Private Sub CIUS_PT_AdditionalDocumentReference_Atcud_QrCode(ByVal writer As XmlWriter)
        Try
            With writer
                .WriteStartElement("cac:AdditionalDocumentReference") '<AdditionalDocumentReference>

                .WriteStartElement("cbc:ID") ' mandatory field
                .WriteAttributeString("schemeID", "ANG")
                ' An empty H_ATCUD is replaced by "0" in the shared field itself. With
                ' FT_CERT_Nrdoc "15" the ID becomes "0-15", and later readers of H_ATCUD see "0".
                If H_ATCUD = "" Then
                    H_ATCUD = "0"
                End If

                .WriteString(H_ATCUD & "-" & myDataFTE.FT_CERT_Nrdoc)
                .WriteEndElement() '</cbc:ID>

                .WriteStartElement("cbc:DocumentDescription") '<cbc:DocumentDescription>
                .WriteString("QR_CODE")
                .WriteEndElement() '</cbc:DocumentDescription>

                'Raw data for building the QRCode (Attachment) 
                .WriteStartElement("cac:Attachment") '<cac:Attachment>
                ' The mimeCode and filename are fixed labels; only the content varies between
                ' documents.
                .WriteStartElement("cbc:EmbeddedDocumentBinaryObject") '<cbc:EmbeddedDocumentBinaryObject>
                .WriteAttributeString("mimeCode", "text/plain")
                .WriteAttributeString("filename", "QRStringInBase64")
                ' auxBase64 is written as given; this method does no encoding of its own.
                .WriteString(auxBase64)
                .WriteEndElement() '</cbc:EmbeddedDocumentBinaryObject>
                .WriteEndElement() '</cac:Attachment>

                .WriteEndElement() '</cac:AdditionalDocumentReference>
            End With
        Catch e As Exception
            Console.WriteLine("CIUS_PT_AdditionalDocumentReference_Atcud_QrCode: {0}", e.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds the PDF copy. The ID comes from ID_DOCFACTURACAO, the DocumentDescription from the
    ''' caller's label (INVOICE_, CREDITNOTE_ or DEBITNOTE_REPRESENTATION), and the content is
    ''' PDFbase64String with inputFileName as its file name.
    ''' </summary>
    Private Sub CIUS_PT_AdditionalDocumentReference_EmbeddedDocument(ByVal writer As XmlWriter, ByVal tipoDocEmbedded As String)
        Try
            With writer
                .WriteStartElement("cac:AdditionalDocumentReference") '<AdditionalDocumentReference>

                .WriteStartElement("cbc:ID") ' mandatory field
                .WriteString(myDataFTE.ID_DOCFACTURACAO)
                .WriteEndElement() '</cbc:ID>

                .WriteStartElement("cbc:DocumentDescription") '<cbc:DocumentDescription>
                .WriteString(tipoDocEmbedded)
                .WriteEndElement() '</cbc:DocumentDescription>

                'PDF 
                .WriteStartElement("cac:Attachment") '<cac:Attachment>
                .WriteStartElement("cbc:EmbeddedDocumentBinaryObject") '<cbc:EmbeddedDocumentBinaryObject>
                .WriteAttributeString("mimeCode", "application/pdf")
                .WriteAttributeString("filename", inputFileName)
                ' WriteString only escapes XML special characters, so the Base64 text reaches the
                ' file unchanged.
                .WriteString(PDFbase64String)
                .WriteEndElement() '</cbc:EmbeddedDocumentBinaryObject>
                .WriteEndElement() '</cac:Attachment>

                .WriteEndElement() '</cac:AdditionalDocumentReference>
            End With
        Catch e As Exception
            Console.WriteLine("IUS_PT_AdditionalDocumentReference_EmbeddedDocument: {0}", e.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The AccountingSupplierParty makes reference to the Escritorio Contabilidade.
    ''' </summary>
    Private Sub CIUS_PT_AccountingSupplierParty(ByVal writer As XmlWriter)
        ' All supplier data comes from the Escritor_ fields of myDataFTE, with the country fixed
        ' to PT.
        Try

            With writer
                .WriteStartElement("cac:AccountingSupplierParty") '<AccountingSupplierParty>
                .WriteStartElement("cac:Party") '<Party>
                '2 - ELEMENT - EndpointID Acrescentado a seguir a informação para mencionar que este elemento representa o e-mail do Fornecedor O NIF do fornecedor já é informado no elemento seguinte (PartyTaxScheme > Company ID)
                If Principal.CampoExtra_EmailFornecedor <> "" Then
                    .WriteStartElement("cbc:EndpointID") '<cbc:EndpointID>
                    .WriteAttributeString("schemeID", "EM")
                    .WriteString(Trim(Principal.CampoExtra_EmailFornecedor))
                    .WriteEndElement()  '</cbc:EndpointID>
                End If

                .WriteStartElement("cac:PartyName") '<PartyName>
                .WriteElementString("cbc:Name",
                                    Trim(myDataFTE.Escritor_Nome))
                .WriteEndElement() ' </PartyName>

                .WriteStartElement("cac:PostalAddress") '<PostalAddress>
                .WriteElementString("cbc:StreetName",
                                    Trim(myDataFTE.Escritor_Morada))
                .WriteElementString("cbc:CityName",
                                    Trim(myDataFTE.Escritor_Localidade))
                .WriteElementString("cbc:PostalZone",
                                    Trim(myDataFTE.Escritor_CPostal))
                .WriteStartElement("cac:Country") '<Country>
                .WriteElementString("cbc:IdentificationCode",
                                    "PT")
                .WriteEndElement() '</cac:Country>
                .WriteEndElement() '</cac:PostalAddress>
                .WriteStartElement("cac:PartyTaxScheme") '<PartyTaxScheme>

                ' The tax number gets a fixed PT prefix, so "123" becomes "PT123". The same value
                ' is repeated in PartyLegalEntity below.
                .WriteElementString("cbc:CompanyID", "PT" & Trim(myDataFTE.Escritor_NContribuinte))

                .WriteStartElement("cac:TaxScheme") '<TaxScheme>
                .WriteStartElement("cbc:ID") ' mandatory field
                .WriteAttributeString("schemeID", "UN/ECE 5153")
                .WriteAttributeString("schemeAgencyID", "6")
                .WriteString("VAT")
                .WriteEndElement() ' </cbc:ID>
                .WriteEndElement() ' </TaxScheme>
                .WriteEndElement() ' </PartyTaxScheme>
                .WriteStartElement("cac:PartyLegalEntity") '<PartyLegalEntity>
                ' RegistrationName reuses the trade name written in PartyName.
                .WriteElementString("cbc:RegistrationName",
                                    Trim(myDataFTE.Escritor_Nome))
                .WriteElementString("cbc:CompanyID", "PT" & Trim(myDataFTE.Escritor_NContribuinte))
                .WriteEndElement() '</PartyLegalEntity>
                .WriteEndElement() ' </Party>
                .WriteEndElement() ' <AccountingSupplierParty>
            End With
        Catch e As Exception
            Console.WriteLine("CIUS_PT_AccountingSupplierParty: {0}", e.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors the supplier block, but takes its data from the customer fields of myDataFTE and its
    ''' country from CountryCode instead of a fixed PT.
    ''' </summary>
    Private Sub CIUS_PT_AccountingCustomerParty(ByVal writer As XmlWriter)
        Try

            With writer
                .WriteStartElement("cac:AccountingCustomerParty") '<AccountingCustomerParty>
                .WriteStartElement("cac:Party") '<Party>
                ' The e-mail saved in the extra fields (EmailCliente), else the customer's own.
                Dim myEmailCliente As String = IIf(Principal.CampoExtra_EmailCliente <> "", Principal.CampoExtra_EmailCliente, myDataFTE.myEmail)
                ' IIf returns Object, converted to String here; an empty result leaves out the
                ' endpoint entirely.
                If myEmailCliente <> "" Then
                    .WriteStartElement("cbc:EndpointID") '<cbc:EndpointID>
                    .WriteAttributeString("schemeID", "EM")
                    .WriteString(Trim(myEmailCliente))
                    .WriteEndElement()  '</cbc:EndpointID>
                End If

                .WriteStartElement("cac:PartyName") '<PartyName>
                ' The company name is used whenever it is non-empty, otherwise the personal name.
                ' The same choice is repeated for RegistrationName and in CIUS_PT_Delivery.
                If myDataFTE.Empresa <> "" Then
                    .WriteElementString("cbc:Name",
                                   Trim(myDataFTE.Empresa))
                Else
                    .WriteElementString("cbc:Name",
                                    Trim(myDataFTE.Nome))
                End If
                .WriteEndElement() ' </PartyName>

                .WriteStartElement("cac:PostalAddress") '<PostalAddress>
                .WriteElementString("cbc:StreetName",
                                    Trim(myDataFTE.Morada))
                .WriteElementString("cbc:CityName",
                                    Trim(myDataFTE.Localidade))
                .WriteElementString("cbc:PostalZone",
                                    Trim(myDataFTE.CPostal))
                .WriteStartElement("cac:Country") '<Country>
                .WriteElementString("cbc:IdentificationCode",
                                    Trim(myDataFTE.CountryCode))
                .WriteEndElement() '</cac:Country>
                .WriteEndElement() '</cac:PostalAddress>
                .WriteStartElement("cac:PartyTaxScheme") '<PartyTaxScheme>

                ' The tax ID is the country code followed by the number, trimmed only at the ends,
                ' so "PT" and "123" give "PT123".
                .WriteElementString("cbc:CompanyID", Trim(myDataFTE.CountryCode & myDataFTE.NContribuinte))

                .WriteStartElement("cac:TaxScheme") '<TaxScheme>
                .WriteStartElement("cbc:ID") ' mandatory field
                .WriteAttributeString("schemeID", "UN/ECE 5153")
                .WriteAttributeString("schemeAgencyID", "6")
                .WriteString("VAT")
                .WriteEndElement() ' </cbc:ID>
                .WriteEndElement() ' </TaxScheme>
                .WriteEndElement() ' </PartyTaxScheme>
                .WriteStartElement("cac:PartyLegalEntity") '<PartyLegalEntity>
                If myDataFTE.Empresa <> "" Then
                    .WriteElementString("cbc:RegistrationName",
                                  Trim(myDataFTE.Empresa))
                Else
                    .WriteElementString("cbc:RegistrationName",
                                      Trim(myDataFTE.Nome))
                End If
                .WriteElementString("cbc:CompanyID", Trim(myDataFTE.CountryCode & myDataFTE.NContribuinte))
                .WriteEndElement() '</PartyLegalEntity>
                .WriteEndElement() ' </Party>
                .WriteEndElement() ' <AccountingCustomerParty>
            End With
        Catch e As Exception
            Console.WriteLine("CIUS_PT_AccountingCustomerParty: {0}", e.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Delivery repeats the customer's address and name, and uses the document date as the delivery
    ''' date.
    ''' </summary>
    Private Sub CIUS_PT_Delivery(ByVal writer As XmlWriter)
        Try
            With writer
                .WriteStartElement("cac:Delivery") '<Delivery>
                .WriteElementString("cbc:ActualDeliveryDate", myDataFTE.Data) '<cbc:ActualDeliveryDate>
                .WriteStartElement("cac:DeliveryLocation") '<DeliveryLocation>
                '1 -ELEMENT - ID - Data se o GLN Global Location Numbers for usado para identificar o local de entrega da factura Este campo deve ser usado apenas quando requerido pelo cliente 
                If Principal.CampoExtra_GLN <> "" Then
                    .WriteStartElement("cbc:ID") ' GLN Global Location Numbers, Se nao for usado o GLN como referencia deixar este campo vazio
                    .WriteAttributeString("schemeID", "0088")
                    .WriteString(Trim(Principal.CampoExtra_GLN))
                    .WriteEndElement()  '</cbc:ID>
                End If

                .WriteStartElement("cac:Address") '<Address>
                .WriteElementString("cbc:StreetName", Trim(myDataFTE.Morada))
                .WriteElementString("cbc:CityName", Trim(myDataFTE.Localidade))
                .WriteElementString("cbc:PostalZone", Trim(myDataFTE.CPostal))
                .WriteStartElement("cac:Country") '<Country>
                ' Unlike the other address fields, CountryCode is written here without trimming.
                .WriteElementString("cbc:IdentificationCode", myDataFTE.CountryCode)
                .WriteEndElement() '</Country>
                .WriteEndElement() '</Address>
                .WriteEndElement() '</DeliveryLocation>

                .WriteStartElement("cac:DeliveryParty") '<DeliveryParty>
                .WriteStartElement("cac:PartyName") '<PartyName>
                If myDataFTE.Empresa <> "" Then
                    .WriteElementString("cbc:Name", Trim(myDataFTE.Empresa))
                Else
                    .WriteElementString("cbc:Name", Trim(myDataFTE.Nome))
                End If
                ' These three closes end PartyName, DeliveryParty and Delivery, in that order.
                .WriteEndElement()
                .WriteEndElement()
                .WriteEndElement()
            End With

        Catch e As Exception
            Console.WriteLine("CIUS_PT_Delivery: {0}", e.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Called only from FTE_Invoice, and only when myIBAN is set. Writes one PaymentMeans with code
    ''' TB, the IBAN, the bank name and the SWIFT, followed by PaymentTerms when a payment-term text
    ''' exists.
    ''' </summary>
    Private Sub CIUS_PT_PaymentMeans_Terms(ByVal writer As XmlWriter)
        Try
            With writer
                .WriteStartElement("cac:PaymentMeans")
                .WriteStartElement("cbc:PaymentMeansCode") ' mandatory field
                .WriteAttributeString("listID", "UNCL4461")
                .WriteString("TB")
                .WriteEndElement() ' </cbc:PaymentMeansCode>

                .WriteStartElement("cac:PayeeFinancialAccount") '<PayeeFinancialAccount>

                .WriteElementString("cbc:ID", Trim(myDataFTE.myIBAN))
                .WriteElementString("cbc:Name", Trim(myDataFTE.myBANCO))

                .WriteStartElement("cac:FinancialInstitutionBranch") '<FinancialInstitutionBranch>
                ' The SWIFT value is written as the branch ID even when it is empty.
                .WriteElementString("cbc:ID", Trim(myDataFTE.mySWIFT))
                .WriteEndElement() '</FinancialInstitutionBranch>
                .WriteEndElement() ' </cac:PayeeFinancialAccount>
                .WriteEndElement() ' </cac:PaymentMeans>
                If myDataFTE.myPrazodePagamento <> "" Then
                    .WriteStartElement("cac:PaymentTerms") '<PaymentTerms>
                    .WriteElementString("cbc:Note", Trim(myDataFTE.myPrazodePagamento))
                    .WriteEndElement() ' </cac:PaymentTerms>
                End If
            End With

        Catch e As Exception
            Console.WriteLine("CIUS_PT_PaymentMeans_Terms: {0}", e.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes one TaxTotal whose TaxAmount is TotalIva, then up to two subtotals: a taxed one when
    ''' myTaxExclusiveAmount is positive and an exempt ISE one when myTaxISEAmount is positive. With
    ''' both zero or below, the TaxTotal holds only its TaxAmount.
    ''' </summary>
    Private Sub CIUS_PT_TaxTotal(ByVal writer As XmlWriter)
        Try
            With writer
                .WriteStartElement("cac:TaxTotal")

                .WriteStartElement("cbc:TaxAmount") '<TaxAmount>
                .WriteAttributeString("currencyID", "EUR")
                .WriteString(Replace(Format(myDataFTE.TotalIva, "0.00"), ",", "."))
                .WriteEndElement()


                ' The taxed subtotal carries all of TotalIva under the single category myTaxCode,
                ' so it represents one rate. For example, 100.00 taxable with TotalIva 23.00 gives
                ' TaxableAmount 100.00 and TaxAmount 23.00.
                If myDataFTE.myTaxExclusiveAmount > 0 Then
                    .WriteStartElement("cac:TaxSubtotal") '<SubTotal>

                    .WriteStartElement("cbc:TaxableAmount") '<TaxableAmount>
                    .WriteAttributeString("currencyID", "EUR")
                    .WriteString(Replace(Format(myDataFTE.myTaxExclusiveAmount, "0.00"), ",", "."))
                    .WriteEndElement()  '</cbc:TaxableAmount>

                    .WriteStartElement("cbc:TaxAmount") '<TaxAmount>
                    .WriteAttributeString("currencyID", "EUR")
                    .WriteString(Replace((Format(myDataFTE.TotalIva, "0.00")), ",", "."))
                    .WriteEndElement() '</cbc:TaxAmount>

                    .WriteStartElement("cac:TaxCategory") '<TaxCategory>
                    .WriteElementString("cbc:ID", myDataFTE.myTaxCode)
                    ' myTaxPercentage is not formatted, only its comma is replaced, so its number
                    ' of decimals is whatever the field holds.
                    .WriteElementString("cbc:Percent", Replace(myDataFTE.myTaxPercentage, ",", "."))
                    .WriteStartElement("cac:TaxScheme") '<TaxScheme>
                    .WriteStartElement("cbc:ID") ' mandatory field
                    .WriteAttributeString("schemeID", "UN/ECE 5153")
                    .WriteAttributeString("schemeAgencyID", "6")
                    .WriteString("VAT")
                    .WriteEndElement() ' </cbc:ID>
                    .WriteEndElement() ' </TaxScheme>
                    .WriteEndElement() '</TaxCategory>

                    .WriteEndElement() ' </TaxSubtotal>
                End If

                ' The exempt subtotal always has tax 0.00 and percent 0.00; its taxable amount is
                ' myTaxISEAmount.
                If myDataFTE.myTaxISEAmount > 0 Then
                    .WriteStartElement("cac:TaxSubtotal") '<TaxSubtotal>

                    .WriteStartElement("cbc:TaxableAmount") '<TaxableAmount>
                    .WriteAttributeString("currencyID", "EUR")
                    If myDataFTE.myTaxISEAmount > 0 Then
                        .WriteString(Replace(Format(myDataFTE.myTaxISEAmount, "0.00"), ",", "."))
                    End If
                    .WriteEndElement()  '</cbc:TaxableAmount>

                    .WriteStartElement("cbc:TaxAmount") '<TaxAmount>
                    .WriteAttributeString("currencyID", "EUR")
                    .WriteString("0.00")
                    .WriteEndElement() '</cbc:TaxAmount>

                    .WriteStartElement("cac:TaxCategory") '<TaxCategory>

                    .WriteElementString("cbc:ID", "ISE") ' mandatory field
                    .WriteElementString("cbc:Percent", "0.00") ' mandatory field

                    ' The exemption reason comes from Codigo and Mencao, falling back to
                    ' myCodigoNC and myMencaoNC when Codigo is blank.
                    If Trim(myDataFTE.Codigo) <> "" Then
                        .WriteElementString("cbc:TaxExemptionReasonCode", Trim(myDataFTE.Codigo))
                        .WriteElementString("cbc:TaxExemptionReason", Trim(myDataFTE.Mencao))
                    Else
                        .WriteElementString("cbc:TaxExemptionReasonCode", Trim(myDataFTE.myCodigoNC))
                        .WriteElementString("cbc:TaxExemptionReason", Trim(myDataFTE.myMencaoNC))
                    End If

                    .WriteStartElement("cac:TaxScheme") '<TaxScheme>
                    .WriteStartElement("cbc:ID") ' mandatory field
                    .WriteAttributeString("schemeID", "UN/ECE 5153")
                    .WriteAttributeString("schemeAgencyID", "6")
                    .WriteString("VAT")
                    .WriteEndElement() ' </cbc:ID>
                    .WriteEndElement() ' </TaxScheme>
                    .WriteEndElement() '</TaxCategory>

                    .WriteEndElement() ' </TaxSubtotal>
                End If
                ' Closes TaxTotal.
                .WriteEndElement()

            End With

        Catch e As Exception
            Console.WriteLine("CIUS_PT_TaxTotal: {0}", e.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Writes the totals from myDataFTE. The line and tax-exclusive totals both equal
    ''' TotalSemIvaIrs, and TaxInclusiveAmount adds TotalIva (100.00 + 23.00 = 123.00).
    ''' PrepaidAmount is RegularizaComIvaIrs, written even when zero. TotalIrs is not used here, so
    ''' withholding does not lower the payable amount.
    ''' </summary>
    Private Sub CIUS_PT_LegalMonetaryTotal(ByVal writer As XmlWriter)
        Try
            With writer
                .WriteStartElement("cac:LegalMonetaryTotal")

                .WriteStartElement("cbc:LineExtensionAmount")
                .WriteAttributeString("currencyID", "EUR")
                .WriteString(Replace(Format(myDataFTE.TotalSemIvaIrs, "0.00"), ",", "."))
                .WriteEndElement()

                .WriteStartElement("cbc:TaxExclusiveAmount")
                .WriteAttributeString("currencyID", "EUR")
                .WriteString(Replace(Format(myDataFTE.TotalSemIvaIrs, "0.00"), ",", "."))
                .WriteEndElement()

                Dim myTotalComIva, myResultadoSemIva As Decimal
                myTotalComIva = 0

                myTotalComIva = myDataFTE.TotalSemIvaIrs + myDataFTE.TotalIva

                .WriteStartElement("cbc:TaxInclusiveAmount")
                .WriteAttributeString("currencyID", "EUR")
                .WriteString(Replace((Format(myTotalComIva, "0.00")), ",", "."))
                .WriteEndElement()

                .WriteStartElement("cbc:PrepaidAmount")
                .WriteAttributeString("currencyID", "EUR")
                .WriteString(Replace(Format(myDataFTE.RegularizaComIvaIrs, "0.00"), ",", "."))
                .WriteEndElement()

                myResultadoSemIva = 0
                .WriteStartElement("cbc:PayableAmount")
                .WriteAttributeString("currencyID", "EUR")
                If myDataFTE.RegularizaSemIvaIrs > 0 Then
                    ' When RegularizaSemIvaIrs is positive, RegularizaComIvaIrs is taken off the
                    ' total. For example, 100.00 + 23.00 - 23.00 gives 100.00 payable. Otherwise
                    ' the payable equals TaxInclusiveAmount.
                    myResultadoSemIva = myDataFTE.TotalSemIvaIrs + myDataFTE.TotalIva - myDataFTE.RegularizaComIvaIrs
                Else
                    myResultadoSemIva = myDataFTE.TotalSemIvaIrs + myDataFTE.TotalIva
                End If

                .WriteString(Replace(Format(myResultadoSemIva, "0.00"), ",", "."))
                .WriteEndElement()
                ' The second close ends LegalMonetaryTotal.
                .WriteEndElement()

            End With
        Catch e As Exception
            Console.WriteLine("CIUS_PT_LegalMonetaryTotal: {0}", e.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Writes one InvoiceLine per entry of myAuxLinhas from index 1 to UBound. Index 0 is never
    ''' written, and an upper bound of 0 means no lines. Line IDs are the loop counter, so they run
    ''' 1, 2, 3 whatever the data holds.
    ''' </summary>
    Private Sub CIUS_PT_InvoiceLine(ByVal writer As XmlWriter)
        Try
            Dim myMax As Integer = 0
            myMax = UBound(myAuxLinhas)
            If myMax = 0 Then Exit Sub
            Dim myDescItem As String = ""
            Dim myUnitCode As String = ""
            Dim myTxStr As String = ""

            For myK As Integer = 1 To myMax
                With writer
                    .WriteStartElement("cac:InvoiceLine") 'Linha de Factura
                    .WriteElementString("cbc:ID", myK) 'Sequencial da linha na factura
                    ' Quantity and base quantity always use unit code ZZ.
                    myUnitCode = "ZZ"

                    .WriteStartElement("cbc:InvoicedQuantity") 'Quantidade faturada na linha
                    .WriteAttributeString("unitCode", myUnitCode)
                    Dim myQTstr As String = ""
                    ' Quantities get three decimals and no grouping, so 2.5 becomes "2.500". The
                    ' comma replacement makes the decimal separator a dot under any culture.
                    myQTstr = Replace(Format(myAuxLinhas(myK).QT, "############0.000"), ",", ".")
                    .WriteString(myQTstr)
                    .WriteEndElement() 'Fim de <cbc:InvoicedQuantity>

                    .WriteStartElement("cbc:LineExtensionAmount") 'Valor total
                    .WriteAttributeString("currencyID", "EUR")
                    Dim myValstr As String = ""
                    myValstr = ""
                    ' The debit value is used whenever it is zero or more, so a 0 debit wins over
                    ' a credit. Otherwise a non-negative credit is used: debit -1 and credit 40
                    ' give "40.00". If both are negative, the element is left empty.
                    If myAuxLinhas(myK).VALOR_DEBITO >= 0 Then
                        myValstr = Replace(Format(myAuxLinhas(myK).VALOR_DEBITO, "############0.00"), ",", ".")
                    ElseIf myAuxLinhas(myK).VALOR_CREDITO >= 0 Then
                        myValstr = Replace(Format(myAuxLinhas(myK).VALOR_CREDITO, "############0.00"), ",", ".")
                    End If

                    .WriteString(myValstr)
                    .WriteEndElement() 'Fim de <cbc:LineExtensionAmount>

                    .WriteStartElement("cac:Item") 'Item associado à linha faturação

                    myDescItem = ""
                    ' Line breaks become spaces, trailing blanks are dropped and the text is cut
                    ' to 200 characters.
                    myDescItem = Replace(myAuxLinhas(myK).DES, vbNewLine, " ")
                    myDescItem = Mid(RTrim(myDescItem), 1, 200)
                    .WriteElementString("cbc:Description", myDescItem)

                    myDescItem = ""
                    ' Name joins code, description and group with spaces, trims the ends and keeps
                    ' 200 characters. An empty middle part leaves a double space inside.
                    myDescItem = Mid(Trim(myAuxLinhas(myK).PRODUCTCODE & " " & myAuxLinhas(myK).PRODUCTDES & " " & myAuxLinhas(myK).PRODUCTGROUP), 1, 200)
                    .WriteElementString("cbc:Name", myDescItem)

                    .WriteStartElement("cac:ClassifiedTaxCategory") 'Taxa de IVA associada ao Item
                    .WriteElementString("cbc:ID", Trim(myAuxLinhas(myK).TAXCODE))
                    myTxStr = ""
                    ' The rate gets two decimals, so 23 becomes "23.00".
                    myTxStr = Replace(Format(myAuxLinhas(myK).TAXA, "#0.00"), ",", ".")
                    .WriteElementString("cbc:Percent", myTxStr)

                    .WriteStartElement("cac:TaxScheme")
                    .WriteStartElement("cbc:ID") ' mandatory field
                    .WriteAttributeString("schemeID", "UN/ECE 5153")
                    .WriteAttributeString("schemeAgencyID", "6")
                    .WriteString("VAT")
                    .WriteEndElement() ' </cbc:ID>
                    .WriteEndElement() 'Fim de <TaxScheme>

                    .WriteEndElement() 'Fim de <cac:ClassifiedTaxCategory>

                    ' Exempt lines carry the exemption code and text as two item properties, taken
                    ' from Codigo and Mencao as they are.
                    If Trim(myAuxLinhas(myK).TAXCODE) = "ISE" Then

                        .WriteStartElement("cac:AdditionalItemProperty") 'Identificador da Isenção
                        .WriteStartElement("cbc:Name")
                        .WriteString("#TAXEXEMPTIONREASONCODE@CLASSIFIEDTAXCATEGORY#")
                        .WriteEndElement() 'Fim de <Name>
                        .WriteStartElement("cbc:Value")
                        .WriteString(Trim(myDataFTE.Codigo))
                        .WriteEndElement() 'Fim de <Value>
                        .WriteEndElement() 'Fim de <AdditionalItemProperty>

                        .WriteStartElement("cac:AdditionalItemProperty") 'Menção da Isenção
                        .WriteStartElement("cbc:Name")
                        .WriteString("#TAXEXEMPTIONREASON@CLASSIFIEDTAXCATEGORY#")
                        .WriteEndElement() 'Fim de <Name>
                        .WriteStartElement("cbc:Value")
                        .WriteString(Trim(myDataFTE.Mencao))
                        .WriteEndElement() 'Fim de <Value>
                        .WriteEndElement() 'Fim de <AdditionalItemProperty>
                    End If

                    .WriteEndElement() 'Fim de <cac:Item>

                    .WriteStartElement("cac:Price") 'Preço unitário
                    .WriteStartElement("cbc:PriceAmount")
                    .WriteAttributeString("currencyID", "EUR")

                    myTxStr = ""
                    ' The unit price is VALOR_UNITARIO for a base quantity of exactly 1.000; it is
                    ' not compared with the line total here.
                    myTxStr = Replace(Format(myAuxLinhas(myK).VALOR_UNITARIO, "############0.00"), ",", ".")
                    .WriteString(myTxStr)
                    .WriteEndElement() 'Fim de <cbc:PriceAmount>

                    myUnitCode = "ZZ"
                    Dim xNumberOne As Decimal = 1

                    .WriteStartElement("cbc:BaseQuantity")
                    .WriteAttributeString("unitCode", myUnitCode)
                    myTxStr = ""
                    myTxStr = Replace(Format(xNumberOne, "############0.000"), ",", ".")
                    .WriteString(myTxStr)
                    .WriteEndElement() 'Fim de <BaseQuantity>

                    .WriteEndElement() 'Fim de <cac:Price>

                    .WriteEndElement() 'Fim de <cac:InvoiceLine>
                End With
            Next

        Catch e As Exception
            Console.WriteLine("CIUS_PT_InvoiceLine: {0}", e.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Credit-note counterpart of CIUS_PT_InvoiceLine, with the same loop over myAuxLinhas from
    ''' index 1. Quantities, amounts and prices are chosen differently, and each line references the
    ''' original document.
    ''' </summary>
    Private Sub CIUS_PT_CreditNoteLine(ByVal writer As XmlWriter)

        Try
            Dim myMax As Integer = 0
            myMax = UBound(myAuxLinhas)
            If myMax = 0 Then Exit Sub
            Dim myDescItem As String = ""
            Dim myUnitCode As String = ""
            Dim myTxStr As String = ""

            For myK As Integer = 1 To myMax
                With writer
                    .WriteStartElement("cac:CreditNoteLine") 'Linha de Nota de Crédito
                    .WriteElementString("cbc:ID", myK) 'Sequencial da linha no documento
                    myUnitCode = "ZZ"

                    .WriteStartElement("cbc:CreditedQuantity") 'Quantidade creditada na linha
                    .WriteAttributeString("unitCode", myUnitCode)
                    Dim myQTstr As String = ""
                    ' A zero or negative quantity is written as 1.000, so every credited line
                    ' shows a positive quantity.
                    If myAuxLinhas(myK).QT > 0 Then
                        myQTstr = Replace(Format(myAuxLinhas(myK).QT, "############0.000"), ",", ".")

                    Else
                        myQTstr = "1.000"

                    End If
                    .WriteString(myQTstr)
                    .WriteEndElement() 'Fim de <cbc:CreditedQuantity>

                    .WriteStartElement("cbc:LineExtensionAmount") 'Valor total
                    .WriteAttributeString("currencyID", "EUR")
                    Dim myValstr As String = "", myValueStr00 As String = "", myValueStr11 As String = ""
                    myValstr = ""


                    ' The line total is always VALOR_CREDITO, whatever VALOR_DEBITO holds.
                    myValstr = Replace(Format(myAuxLinhas(myK).VALOR_CREDITO, "############0.00"), ",", ".")


                    .WriteString(myValstr)
                    .WriteEndElement() 'Fim de <cbc:LineExtensionAmount>

                    ' Each line repeats the same original series/number reference that
                    ' FTE_CreditNote writes in the BillingReference.
                    .WriteStartElement("cac:DocumentReference") 'Factura Original
                    Dim myRefOriginal As String = ""
                    myRefOriginal = Trim(mySerieOri) & "/" & Trim(myNrDocOri)
                    .WriteElementString("cbc:ID", myRefOriginal)
                    .WriteEndElement()


                    .WriteStartElement("cac:Item") 'Item associado à linha faturação

                    myDescItem = ""


                    ' The description is trimmed at both ends, but line breaks are kept, unlike in
                    ' the invoice line.
                    myDescItem = Mid(Trim(myAuxLinhas(myK).DES), 1, 200)

                    .WriteElementString("cbc:Description", myDescItem)

                    myDescItem = ""
                    myDescItem = Mid(Trim(myAuxLinhas(myK).PRODUCTCODE & " " & myAuxLinhas(myK).PRODUCTDES & " " & myAuxLinhas(myK).PRODUCTGROUP), 1, 200)
                    .WriteElementString("cbc:Name", myDescItem)

                    .WriteStartElement("cac:ClassifiedTaxCategory") 'Taxa de IVA associada ao Item
                    .WriteElementString("cbc:ID", Trim(myAuxLinhas(myK).TAXCODE))
                    myTxStr = ""
                    myTxStr = Replace(Format(myAuxLinhas(myK).TAXA, "#0.00"), ",", ".")
                    .WriteElementString("cbc:Percent", myTxStr)

                    .WriteStartElement("cac:TaxScheme")
                    .WriteStartElement("cbc:ID") ' mandatory field
                    .WriteAttributeString("schemeID", "UN/ECE 5153")
                    .WriteAttributeString("schemeAgencyID", "6")
                    .WriteString("VAT")
                    .WriteEndElement() ' </cbc:ID>
                    .WriteEndElement() 'Fim de <TaxScheme>

                    .WriteEndElement() 'Fim de <cac:ClassifiedTaxCategory>

                    ' Exempt credit lines take their code and text from myCodigoNC and myMencaoNC.
                    If Trim(myAuxLinhas(myK).TAXCODE) = "ISE" Then

                        .WriteStartElement("cac:AdditionalItemProperty") 'Identificador da Isenção
                        .WriteStartElement("cbc:Name")
                        .WriteString("#TAXEXEMPTIONREASONCODE@CLASSIFIEDTAXCATEGORY#")
                        .WriteEndElement() 'Fim de <Name>
                        .WriteStartElement("cbc:Value")
                        .WriteString(Trim(myDataFTE.myCodigoNC))
                        .WriteEndElement() 'Fim de <Value>
                        .WriteEndElement() 'Fim de <AdditionalItemProperty>

                        .WriteStartElement("cac:AdditionalItemProperty") 'Menção da Isenção
                        .WriteStartElement("cbc:Name")
                        .WriteString("#TAXEXEMPTIONREASON@CLASSIFIEDTAXCATEGORY#")
                        .WriteEndElement() 'Fim de <Name>
                        .WriteStartElement("cbc:Value")
                        .WriteString(Trim(myDataFTE.myMencaoNC))
                        .WriteEndElement() 'Fim de <Value>
                        .WriteEndElement() 'Fim de <AdditionalItemProperty>
                    End If

                    .WriteEndElement() 'Fim de <cac:Item>

                    .WriteStartElement("cac:Price") 'Preço unitário
                    .WriteStartElement("cbc:PriceAmount")
                    .WriteAttributeString("currencyID", "EUR")

                    ' When the unit price is zero or negative, the line's credit value is used as
                    ' the price: VALOR_UNITARIO 0 and VALOR_CREDITO 50 give "50.00". For a line
                    ' whose quantity also defaulted to 1.000, the price then equals the line
                    ' total.
                    If myAuxLinhas(myK).VALOR_UNITARIO > 0 Then
                        myValueStr00 = ""
                        myValueStr00 = Replace(Format(myAuxLinhas(myK).VALOR_UNITARIO, "############0.00"), ",", ".")
                    Else
                        myValueStr00 = ""
                        myValueStr00 = Replace(Format(myAuxLinhas(myK).VALOR_CREDITO, "############0.00"), ",", ".")
                    End If

                    .WriteString(myValueStr00)
                    .WriteEndElement() 'Fim de <cbc:PriceAmount>

                    myUnitCode = "ZZ"
                    Dim xNumberOne As Decimal = 1

                    .WriteStartElement("cbc:BaseQuantity")
                    .WriteAttributeString("unitCode", myUnitCode)
                    myValueStr11 = ""
                    myValueStr11 = Replace(Format(xNumberOne, "############0.000"), ",", ".")
                    .WriteString(myValueStr11)
                    .WriteEndElement() 'Fim de <BaseQuantity>

                    .WriteEndElement() 'Fim de <cac:Price>

                    .WriteEndElement() 'Fim de <cac:CreditNoteLine>
                End With
            Next

        Catch e As Exception
            Console.WriteLine("CIUS_PT_CreditNoteLine: {0}", e.Message)
        End Try
    End Sub

#End Region

End Class
