' Builds a Portuguese SAF-T audit XML document from the tSAFTPT structure tree held in SAFTPT,
' saves it, and checks the saved file against an XSD schema. Go_SAFTPT2XML is the public entry: it
' copies the caller's structure into SAFTPT and hands over to Go_Memory2XmlFile, which creates the
' AuditFile root and then calls the Header, MasterFiles and SourceDocuments builders in that
' order, each of which delegates to per-record helpers that all emit nodes through Add_XmlElement.
' Every builder returns True or False, logs any exception through M_Log, and a False result stops
' the export before the file is written. After saving, ValidateIt_3 reads the file back, and
' ValidationHandler collects schema messages in AuxStrXMLvsXSDValidation, which decides whether
' the error log is written. The builders without the _3 suffix differ mainly in writing the
' PT_1.02_01 namespace instead of PT_1.03_01.
Partial Public Class ClsSAFTPT2XML_103

    ''' <summary>
    ''' Holds schema validation messages for the most recent check. Go_Memory2XmlFile resets it to
    ''' an empty string before calling ValidateIt_3, and ValidationHandler appends to it, so any
    ''' non-empty value afterwards means the schema raised at least one event.
    ''' </summary>
    Public AuxStrXMLvsXSDValidation As String
    ''' <summary>
    ''' Set from the optional version argument of Go_SAFTPT2XML before program properties are
    ''' loaded.
    ''' </summary>
    Public SAFTVersion As String
    ''' <summary>
    ''' The data being exported, read by every builder below. Go_SAFTPT2XML fills it by assignment,
    ''' which copies the structures by value but not the arrays inside them: those still point at
    ''' the caller's arrays, so a value rewritten during the export (such as a line amount reset to
    ''' 0) also changes the caller's data.
    ''' </summary>
    Public SAFTPT As tSAFTPT


    ''' <summary>
    ''' Code values for a payment type kept as constants beside an Integer. The Payment export
    ''' writes tPayment.PaymentType as a string and does not read this structure.
    ''' </summary>
    Public Structure tSaftPaymentType
        Public Value As Integer
        Const RC = "RC"
        Const RG = "RG"
    End Structure

    ''' <summary>
    '''     Payment Status [N] Normal [A] Anulado       Payment Status
    ''' </summary>
    Public Structure tPaymentStatus
        ''' <summary>
        ''' Integer slot next to the allowed status letters. The Payment export takes the status
        ''' from tPaymentDocumentStatus.PaymentStatus, a string, not from this field.
        ''' </summary>
        Public atPaymentStatus As Integer
        Const N = "N"
        Const A = "A"

    End Structure
    ''' <summary>
    ''' [P] Pagamento manual [I] Gerado por importação [M] Gerado automaticamente     Source Payment
    ''' </summary>
    Public Structure tSAFTSourcePayment
        ''' <summary>
        ''' Integer slot next to the three source-of-payment letters listed in the summary; the
        ''' export writes tPaymentDocumentStatus.SourcePayment directly as text.
        ''' </summary>
        Public Value As Integer
        Const P = "P"
        Const I = "I"
        Const M = "M"

    End Structure
    ''' <summary>
    ''' Código correspondente ao meio usado para o pagamento e encontra-se definido de acordo com o definido no campo 4.6.4   ‘Payment Mechanism (Cash, cheque, credit card, debit card, others)’ da seguinte tabela, com o seguinte
    ''' </summary>
    Public Structure tPaymentMechanism
        ''' <summary>
        ''' Integer slot beside the mechanism codes. Invoice settlement writes
        ''' tSettlement.PaymentMechanism as free text, so nothing in the builders restricts it to
        ''' these constants.
        ''' </summary>
        Public Value As Integer
        Const CC = "CC"
        Const CD = "CD"
        Const CH = "CH"
        Const CO = "CO"
        Const CS = "CS"
        Const DE = "DE"
        Const LC = "LC"
        Const MB = "MB"
        Const NU = "NU"
        Const OU = "OU"
        Const PR = "PR"
        Const TB = "TB"
        Const TR = "TR"
    End Structure

    ''' <summary>
    ''' Tax-type codes for withholding, with the withheld amount as a Double.
    ''' </summary>
    Public Structure tPaymentWithholdingTax
        Const TaxType_IRS = "IRS"
        Const TaxType_IRC = "IRC"
        Const TaxType_IS = "IS"

        Public WithholdingTaxAmount As Double

    End Structure

    ''' <summary>
    ''' Payment-level settlement amount, stored as a Double unlike the string amounts used in
    ''' invoices.
    ''' </summary>
    Public Structure tPaymentSettlement
        Public SettlementAmount As Double
    End Structure

    ''' <summary>
    ''' Totals for one payment. The Payment builder writes TaxPayable, NetTotal and GrossTotal
    ''' verbatim as text and does not emit the nested Settlement or Currency parts.
    ''' </summary>
    Public Structure tPaymentDocumentsTotal
        Public TaxPayable As String
        Public NetTotal As String
        Public GrossTotal As String
        Public Settlement As tPaymentSettlement
        Public Currency As tPaymentCurrency
    End Structure

    ''' <summary>
    ''' Currency data for a payment, with amount and rate held as Doubles.
    ''' </summary>
    Public Structure tPaymentCurrency
        Public CurrencyCode As String
        Public CurrencyAmount As Double
        Public ExchangeRate As Double
    End Structure

    ''' <summary>
    ''' Identifies the invoice a payment line settles. The field name OriginatinON is written out as
    ''' the element OriginatingON, so the XML name does not follow the field name.
    ''' </summary>
    Public Structure tPaymentSourceDocument
        Public OriginatinON As String
        Public InvoiceDate As String
        Public Description As String
    End Structure


    ''' <summary>
    ''' Tax data of a payment line. Unlike tTax, it also carries TaxExemptionReason, which the line
    ''' builder writes after the Tax element rather than inside it.
    ''' </summary>
    Public Structure tPaymentTax
        Public TaxType As String
        Public TaxCountryRegion As String
        Public TaxCode As String
        Public TaxPercentage As String
        Public TaxExemptionReason As String
    End Structure

    ''' <summary>
    ''' One line of a payment. The debit and credit amounts are text but are compared with 0 as
    ''' numbers, so each must hold a number in the current culture's format; an empty or non-numeric
    ''' value makes that comparison throw.
    ''' </summary>
    Public Structure tPaymentLine
        Public LineNumber As Int32
        Public SourceDocumentID As tPaymentSourceDocument
        Public SettlementAmount As Double
        Public PaymentDebitAmount As String
        Public PaymentCreditAmount As String
        Public Tax As tPaymentTax
    End Structure

    Public Structure tPaymentDocumentStatus
        Public PaymentStatus As String
        Public PaymentStatusDate As String
        Public Reason As String
        Public SourceID As String
        Public SourcePayment As String
    End Structure


    ''' <summary>
    ''' One payment document. Period is an Int32 that becomes element text when passed to
    ''' Add_XmlElement, for example 5 becomes "5". Line is Nothing when the payment has no lines,
    ''' which writes no Line elements.
    ''' </summary>
    Public Structure tPayment
        Public PaymentRefNo As String
        Public Period As Int32
        Public TransactionID As String
        Public TransactionDate As String
        Public PaymentType As String
        Public Description As String
        Public SystemID As String
        Public DocumentStatus As tPaymentDocumentStatus
        Public PaymentMethod As String
        Public SourceID As String
        Public SystemEntryDate As String
        Public CustomerID As String
        Public Line() As tPaymentLine
        Public DocumentTotals As tPaymentDocumentsTotal

        Public WithholdingTax As tPaymentWithholdingTax

    End Structure

    ''' <summary>
    ''' Payment section control totals. PaymentsNumberOfEntries_X decides whether a Payments element
    ''' is written at all and must hold a number, since it is compared with 0. The three values are
    ''' copied as given and not recomputed from the Payment array.
    ''' </summary>
    Public Structure tPayments
        Public PaymentsNumberOfEntries_X As String
        Public PaymentsTotalDebit As String
        Public PaymentsTotalCredit As String
        Public Payment() As tPayment
    End Structure

    ''' <summary>
    ''' Container for the two document kinds under SourceDocuments; only the 1.03 path writes
    ''' Payments.
    ''' </summary>
    Public Structure tSourceDocuments
        Public SalesInvoices As tSalesInvoices
        Public Payments As tPayments

    End Structure

    ''' <summary>
    ''' Tax of an invoice line. TaxAmount is not written by the line builder, which writes only
    ''' type, region, code and percentage.
    ''' </summary>
    Public Structure tTax
        Public TaxType As String
        Public TaxCode As String
        Public TaxPercentage As String
        Public TaxAmount As String
        Public TaxCountryRegion As String
    End Structure

    ''' <summary>
    ''' Invoice totals. Currency and Settlement are written only when at least one of their fields
    ''' is non-empty, so leaving all of them empty drops the whole sub-block.
    ''' </summary>
    Public Structure tDocumentTotals
        Public TaxPayable As String
        Public NetTotal As String
        Public GrossTotal As String


        Public Currency As tCurrency


        Public Settlement As tSettlement

    End Structure

    ''' <summary>
    ''' Order reference of an invoice line; written only when either field is non-empty, and each
    ''' child element is optional.
    ''' </summary>
    Public Structure tOrderReferences
        Public OriginatingON As String
        Public OrderDate As String
    End Structure

    ''' <summary>
    ''' Credit-note references of one invoice line. A Nothing array writes no References elements;
    ''' each entry becomes its own References element.
    ''' </summary>
    Public Structure tReferences
        Public CreditNote() As tCreditNote
    End Structure

    ''' <summary>
    ''' One reference: Reference is mandatory in the output, Reason only appears when non-empty.
    ''' </summary>
    Public Structure tCreditNote
        Public Reference As String
        Public Reason As String
    End Structure

    ''' <summary>
    ''' Invoice settlement details, all kept as text and all optional in the output.
    ''' </summary>
    Public Structure tSettlement
        Public SettlementDiscount As String
        Public SettlementAmount As String
        Public SettlementDate As String
        Public PaymentMechanism As String
    End Structure


    ''' <summary>
    ''' Foreign currency totals of an invoice. Only one of the two amounts is written, debit being
    ''' preferred when its Val is above 0.
    ''' </summary>
    Public Structure tCurrency
        Public CurrencyCode As String
        Public CurrencyDebitAmount As String
        Public CurrencyCreditAmount As String
    End Structure

    ''' <summary>
    ''' Address shape shared by the company, customer billing and shipping blocks. Whenever an
    ''' address block is written, AddressDetail, City, PostalCode and Country are emitted even if
    ''' empty, while BuildingNumber, StreetName and Region are left out when empty.
    ''' </summary>
    Public Structure tAddressStructure
        Public BuildingNumber As String
        Public StreetName As String
        Public AddressDetail As String
        Public City As String
        Public PostalCode As String
        Public Region As String
        Public Country As String
    End Structure

    ''' <summary>
    ''' Customer master record. ShipToAddress is written only when at least one of its seven fields
    ''' is non-empty; BillingAddress is always written.
    ''' </summary>
    Public Structure tCustomer

        Public CustomerID As String
        Public CustomerTaxID As String
        Public CompanyName As String
        Public Contact As String

        Public AccountID As String
        Public SelfBillingIndicator As String
        Public BillingAddress As tAddressStructure
        Public ShipToAddress As tAddressStructure
        Public Telephone As String
        Public Fax As String
        Public Email As String
        Public Website As String
    End Structure

    ''' <summary>
    ''' Product master record; all five fields are written even when empty.
    ''' </summary>
    Public Structure tProduct
        Public ProductType As String
        Public ProductCode As String
        Public ProductGroup As String
        Public ProductDescription As String
        Public ProductNumberCode As String
    End Structure

    ''' <summary>
    ''' One tax table row. Only TaxType, TaxCountryRegion, TaxCode, Description and TaxPercentage
    ''' are written, and rows are regrouped by TaxCountryRegion on output.
    ''' </summary>
    Public Structure tTaxTableEntry
        Public TaxType As String
        Public TaxCountryRegion As String
        Public TaxCode As String
        Public Description As String
        Public TaxExpirationDate As String
        Public TaxPercentage As String
        Public TaxAmount As String
    End Structure
    ''' <summary>
    ''' Wrapper whose array is Nothing when there is no tax table, in which case no TaxTable element
    ''' is written.
    ''' </summary>
    Public Structure tTaxTable
        Public TaxTableEntry() As tTaxTableEntry
    End Structure
    ''' <summary>
    ''' Master data arrays; each Nothing array simply produces no elements of that kind.
    ''' </summary>
    Public Structure tMasterFiles
        Public Customer() As tCustomer
        Public Product() As tProduct
        Public TaxTable As tTaxTable
    End Structure

    ''' <summary>
    ''' Company and file header. CAE is not written in the header but copied into every invoice as
    ''' EACCode.
    ''' </summary>
    Public Structure tHeader

        Public CAE As String
        Public AuditFileVersion As String
        Public CashVatSchemeIndicator As String
        Public CompanyID As String
        Public TaxRegistrationNumber As String
        Public TaxAccountingBasis As String
        Public CompanyName As String
        Public CompanyAddress As tAddressStructure
        Public BusinessName As String
        Public TaxEntity As String
        Public ProductCompanyTaxID As String
        Public SoftwareCertificateNumber As String
        Public FiscalYear As String
        Public StartDate As String
        Public EndDate As String
        Public CurrencyCode As String
        Public DateCreated As String
        Public ProductID As String
        Public ProductVersion As String
        Public Telephone As String
        Public Fax As String
        Public Email As String
        Public WebSite As String
        Public HeaderComment As String

    End Structure

    ''' <summary>
    ''' Delivery data for ShipTo or ShipFrom. The block is written only when DeliveryID or
    ''' DeliveryDate is non-empty, so an address with neither of them is not exported.
    ''' </summary>
    Public Structure tShipStructure
        Public DeliveryID As String
        Public DeliveryDate As String
        Public Address As tAddressStructure
    End Structure

    ''' <summary>
    ''' One invoice line with every value as text. DebitAmount and CreditAmount are examined before
    ''' writing and only one of them is emitted; a non-numeric DebitAmount or CreditAmount is
    ''' overwritten with 0 during the export.
    ''' </summary>
    Public Structure tLine
        Public LineNumber As String
        Public OrderReferences As tOrderReferences
        Public ProductCode As String
        Public ProductDescription As String
        Public Quantity As String
        Public UnitOfMeasure As String
        Public UnitPrice As String
        Public TaxPointDate As String
        Public References As tReferences
        Public Description As String
        Public DebitAmount As String
        Public CreditAmount As String
        Public Tax As tTax
        Public TaxExemptionReason As String
        Public SettlementAmount As String
    End Structure
    ''' <summary>
    ''' One invoice. RIC feeds CashVATSchemeIndicator in the 1.03 output, while SelfBillingIndicator
    ''' is read only by the 1.02 builder; the 1.03 builder writes a fixed "0" instead.
    ''' </summary>
    Public Structure tInvoice
        Public SourceID As String
        Public InvoiceNo As String
        Public InvoiceStatus As String
        Public InvoiceStatusDate As String
        Public Period As String
        Public InvoiceDate As String
        Public InvoiceType As String
        Public RIC As String
        Public SystemEntryDate As String
        Public TransactionID As String
        Public CustomerID As String
        Public Hash As String
        Public HashControl As String


        Public SelfBillingIndicator As String
        Public TaxCountryRegion As String
        Public TaxAmount As Double
        Public TaxExemptionReason As String
        Public CodigoIsencao As String


        Public ShipTo As tShipStructure
        Public ShipFrom As tShipStructure
        Public Line() As tLine
        Public DocumentTotals As tDocumentTotals
    End Structure

    ''' <summary>
    ''' Sales invoice section. NumberOfEntries, TotalDebit and TotalCredit are written as given and
    ''' not derived from the Invoice array.
    ''' </summary>
    Public Structure tSalesInvoices
        Public NumberOfEntries As String
        Public TotalDebit As String
        Public TotalCredit As String
        Public Invoice() As tInvoice
    End Structure

    ''' <summary>
    ''' Root of the data tree exported by Go_SAFTPT2XML.
    ''' </summary>
    Public Structure tSAFTPT
        Public Header As tHeader
        Public MasterFiles As tMasterFiles
        Public SourceDocuments As tSourceDocuments
    End Structure

    ''' <summary>
    ''' Central node writer used by every builder. It returns the appended element so callers can
    ''' nest children under it, or Nothing when the element was skipped or creation failed. When a
    ''' caller then passes that Nothing as a parent, the child call throws inside its own Try, logs
    ''' and returns Nothing, so a broken branch silently disappears instead of stopping the export.
    ''' </summary>
    Private Function Add_XmlElement(ByVal DocXml As Xml.XmlDocument, ByRef ParentXmlElement As Xml.XmlElement, ByVal ElementName As String, ByVal ElementData As String, ByVal MandatoryField As Boolean) As Xml.XmlElement
        Try
            Add_XmlElement = Nothing
            ' An empty element name writes nothing and returns Nothing.
            If ElementName <> "" Then
                ' Mandatory elements are always written, even with empty text; optional ones only
                ' when they carry data. For example ("Contact", "", False) writes nothing, while
                ' ("AddressDetail", "", True) writes an empty AddressDetail element.
                If MandatoryField = True Or ElementData <> "" Then
                    Add_XmlElement = DocXml.CreateElement(ElementName)
                    Add_XmlElement.InnerText = ElementData
                    ParentXmlElement.AppendChild(Add_XmlElement)
                End If
            End If
        Catch ex As Exception
            ' Errors are logged and not rethrown, so callers cannot tell a failed element from a
            ' skipped optional one.
            M_Log.WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.Error, False)
            Add_XmlElement = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Writes the Header block tagged with the PT_1.02_01 namespace text. Returns True once every
    ''' element has been attempted; failures inside Add_XmlElement do not turn the result False,
    ''' only an exception raised here does.
    ''' </summary>
    Private Function Go_Memory2Xml_Header(ByRef DocXML As System.Xml.XmlDocument, ByRef Root As System.Xml.XmlElement) As Boolean
        Try
            Dim XsdXmlElement As System.Xml.XmlElement
            Dim XsdXmlElement_aux As System.Xml.XmlElement

            Go_Memory2Xml_Header = False

            ' The Header element is created with Add_XmlElement and not CreateElement, so it is
            ' appended to Root at once; the namespace is then added as a plain xmlns attribute.
            XsdXmlElement = Add_XmlElement(DocXML, Root, "Header", "", True)
            Dim Atributo As System.Xml.XmlAttribute = DocXML.CreateAttribute("xmlns")
            Atributo.Value = "urn:OECD:StandardAuditFile-Tax:PT_1.02_01"
            XsdXmlElement.Attributes.Append(Atributo)
            With SAFTPT.Header
                ' The call order is the order of the child elements in the output, which the
                ' schema check compares with the schema's sequence, so reordering these calls can
                ' produce validation messages.
                Add_XmlElement(DocXML, XsdXmlElement, "AuditFileVersion", .AuditFileVersion, True)
                Add_XmlElement(DocXML, XsdXmlElement, "CompanyID", .CompanyID, True)
                Add_XmlElement(DocXML, XsdXmlElement, "TaxRegistrationNumber", .TaxRegistrationNumber, True)
                Add_XmlElement(DocXML, XsdXmlElement, "TaxAccountingBasis", .TaxAccountingBasis, True)

                Add_XmlElement(DocXML, XsdXmlElement, "CompanyName", .CompanyName, True)
                Add_XmlElement(DocXML, XsdXmlElement, "BusinessName", .BusinessName, True)

                ' CompanyAddress is always written, and its children follow the address rule:
                ' optional number, street and region, mandatory detail, city, postal code and
                ' country.
                XsdXmlElement_aux = Add_XmlElement(DocXML, XsdXmlElement, "CompanyAddress", "", True)
                With .CompanyAddress
                    Add_XmlElement(DocXML, XsdXmlElement_aux, "BuildingNumber", .BuildingNumber, False)
                    Add_XmlElement(DocXML, XsdXmlElement_aux, "StreetName", .StreetName, False)
                    Add_XmlElement(DocXML, XsdXmlElement_aux, "AddressDetail", .AddressDetail, True)
                    Add_XmlElement(DocXML, XsdXmlElement_aux, "City", .City, True)
                    Add_XmlElement(DocXML, XsdXmlElement_aux, "PostalCode", .PostalCode, True)
                    Add_XmlElement(DocXML, XsdXmlElement_aux, "Region", .Region, False)
                    Add_XmlElement(DocXML, XsdXmlElement_aux, "Country", .Country, True)
                End With

                Add_XmlElement(DocXML, XsdXmlElement, "FiscalYear", .FiscalYear, True)
                Add_XmlElement(DocXML, XsdXmlElement, "StartDate", .StartDate, True)
                Add_XmlElement(DocXML, XsdXmlElement, "EndDate", .EndDate, True)
                Add_XmlElement(DocXML, XsdXmlElement, "CurrencyCode", .CurrencyCode, True)
                Add_XmlElement(DocXML, XsdXmlElement, "DateCreated", .DateCreated, True)
                Add_XmlElement(DocXML, XsdXmlElement, "TaxEntity", .TaxEntity, True)
                Add_XmlElement(DocXML, XsdXmlElement, "ProductCompanyTaxID", .ProductCompanyTaxID, True)
                Add_XmlElement(DocXML, XsdXmlElement, "SoftwareCertificateNumber", .SoftwareCertificateNumber, True)
                Add_XmlElement(DocXML, XsdXmlElement, "ProductID", .ProductID, True)
                Add_XmlElement(DocXML, XsdXmlElement, "ProductVersion", .ProductVersion, True)
                Add_XmlElement(DocXML, XsdXmlElement, "HeaderComment", .HeaderComment, False)
                Add_XmlElement(DocXML, XsdXmlElement, "Telephone", .Telephone, False)
                Add_XmlElement(DocXML, XsdXmlElement, "Fax", .Fax, False)
                Add_XmlElement(DocXML, XsdXmlElement, "Email", .Email, False)
                Add_XmlElement(DocXML, XsdXmlElement, "WebSite", .WebSite, False)

            End With

            Go_Memory2Xml_Header = True
        Catch ex As Exception
            M_Log.WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.Error, False)
        End Try
    End Function

    ''' <summary>
    ''' Same Header output as Go_Memory2Xml_Header, but tagged with the PT_1.03_01 namespace; this
    ''' is the variant Go_Memory2XmlFile calls.
    ''' </summary>
    Private Function Go_Memory2Xml_Header_3(ByRef DocXML As System.Xml.XmlDocument, ByRef Root As System.Xml.XmlElement) As Boolean
        Try
            Dim XsdXmlElement As System.Xml.XmlElement
            Dim XsdXmlElement_aux As System.Xml.XmlElement

            Go_Memory2Xml_Header_3 = False

            XsdXmlElement = Add_XmlElement(DocXML, Root, "Header", "", True)
            Dim Atributo As System.Xml.XmlAttribute = DocXML.CreateAttribute("xmlns")
            Atributo.Value = "urn:OECD:StandardAuditFile-Tax:PT_1.03_01"
            XsdXmlElement.Attributes.Append(Atributo)
            ' Child order here must match the order expected by the 1.03 schema used in
            ' ValidateIt_3.
            With SAFTPT.Header
                Add_XmlElement(DocXML, XsdXmlElement, "AuditFileVersion", .AuditFileVersion, True)
                Add_XmlElement(DocXML, XsdXmlElement, "CompanyID", .CompanyID, True)
                Add_XmlElement(DocXML, XsdXmlElement, "TaxRegistrationNumber", .TaxRegistrationNumber, True)
                Add_XmlElement(DocXML, XsdXmlElement, "TaxAccountingBasis", .TaxAccountingBasis, True)

                Add_XmlElement(DocXML, XsdXmlElement, "CompanyName", .CompanyName, True)
                Add_XmlElement(DocXML, XsdXmlElement, "BusinessName", .BusinessName, True)

                XsdXmlElement_aux = Add_XmlElement(DocXML, XsdXmlElement, "CompanyAddress", "", True)
                With .CompanyAddress
                    Add_XmlElement(DocXML, XsdXmlElement_aux, "BuildingNumber", .BuildingNumber, False)
                    Add_XmlElement(DocXML, XsdXmlElement_aux, "StreetName", .StreetName, False)
                    Add_XmlElement(DocXML, XsdXmlElement_aux, "AddressDetail", .AddressDetail, True)
                    Add_XmlElement(DocXML, XsdXmlElement_aux, "City", .City, True)
                    Add_XmlElement(DocXML, XsdXmlElement_aux, "PostalCode", .PostalCode, True)
                    Add_XmlElement(DocXML, XsdXmlElement_aux, "Region", .Region, False)
                    Add_XmlElement(DocXML, XsdXmlElement_aux, "Country", .Country, True)
                End With

                Add_XmlElement(DocXML, XsdXmlElement, "FiscalYear", .FiscalYear, True)
                Add_XmlElement(DocXML, XsdXmlElement, "StartDate", .StartDate, True)
                Add_XmlElement(DocXML, XsdXmlElement, "EndDate", .EndDate, True)
                Add_XmlElement(DocXML, XsdXmlElement, "CurrencyCode", .CurrencyCode, True)
                Add_XmlElement(DocXML, XsdXmlElement, "DateCreated", .DateCreated, True)
                Add_XmlElement(DocXML, XsdXmlElement, "TaxEntity", .TaxEntity, True)
                Add_XmlElement(DocXML, XsdXmlElement, "ProductCompanyTaxID", .ProductCompanyTaxID, True)
                Add_XmlElement(DocXML, XsdXmlElement, "SoftwareCertificateNumber", .SoftwareCertificateNumber, True)
                Add_XmlElement(DocXML, XsdXmlElement, "ProductID", .ProductID, True)
                Add_XmlElement(DocXML, XsdXmlElement, "ProductVersion", .ProductVersion, True)
                Add_XmlElement(DocXML, XsdXmlElement, "HeaderComment", .HeaderComment, False)
                Add_XmlElement(DocXML, XsdXmlElement, "Telephone", .Telephone, False)
                Add_XmlElement(DocXML, XsdXmlElement, "Fax", .Fax, False)
                Add_XmlElement(DocXML, XsdXmlElement, "Email", .Email, False)
                Add_XmlElement(DocXML, XsdXmlElement, "WebSite", .WebSite, False)

            End With

            Go_Memory2Xml_Header_3 = True
        Catch ex As Exception
            M_Log.WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.Error, False)
        End Try
    End Function
    ''' <summary>
    ''' Writes one Customer element per entry of MasterFiles.Customer, directly under the
    ''' MasterFiles element passed in as Root. A Nothing array writes no customers and still returns
    ''' True.
    ''' </summary>
    Private Function Go_Memory2Xml_MasterFiles_Customer(ByRef DocXML As System.Xml.XmlDocument, ByRef Root As System.Xml.XmlElement) As Boolean
        Try
            Dim XsdXmlElement As System.Xml.XmlElement
            Dim XsdXmlElement_aux As System.Xml.XmlElement
            Dim idx_cli As Long

            Go_Memory2Xml_MasterFiles_Customer = False

            If Not SAFTPT.MasterFiles.Customer Is Nothing Then
                ' UBound gives the last index, so a one-element array runs once with idx_cli = 0.
                For idx_cli = 0 To UBound(SAFTPT.MasterFiles.Customer)
                    With SAFTPT.MasterFiles.Customer(idx_cli)
                        XsdXmlElement = Add_XmlElement(DocXML, Root, "Customer", "", True)
                        Add_XmlElement(DocXML, XsdXmlElement, "CustomerID", .CustomerID, True)
                        Add_XmlElement(DocXML, XsdXmlElement, "AccountID", .AccountID, True)
                        Add_XmlElement(DocXML, XsdXmlElement, "CustomerTaxID", .CustomerTaxID, True)
                        Add_XmlElement(DocXML, XsdXmlElement, "CompanyName", .CompanyName, True)
                        Add_XmlElement(DocXML, XsdXmlElement, "Contact", .Contact, False)
                        ' BillingAddress is written for every customer, even when all of its
                        ' fields are empty.
                        XsdXmlElement_aux = Add_XmlElement(DocXML, XsdXmlElement, "BillingAddress", "", True)
                        With .BillingAddress
                            Add_XmlElement(DocXML, XsdXmlElement_aux, "BuildingNumber", .BuildingNumber, False)
                            Add_XmlElement(DocXML, XsdXmlElement_aux, "StreetName", .StreetName, False)
                            Add_XmlElement(DocXML, XsdXmlElement_aux, "AddressDetail", .AddressDetail, True)
                            Add_XmlElement(DocXML, XsdXmlElement_aux, "City", .City, True)
                            Add_XmlElement(DocXML, XsdXmlElement_aux, "PostalCode", .PostalCode, True)
                            Add_XmlElement(DocXML, XsdXmlElement_aux, "Region", .Region, False)
                            Add_XmlElement(DocXML, XsdXmlElement_aux, "Country", .Country, True)

                        End With

                        ' ShipToAddress is optional as a whole: it is written only if any one of
                        ' its seven fields has text, for example a lone City value is enough to
                        ' emit the block with empty mandatory children.
                        If .ShipToAddress.BuildingNumber <> "" Or .ShipToAddress.StreetName <> "" _
                            Or .ShipToAddress.AddressDetail <> "" Or .ShipToAddress.City <> "" _
                            Or .ShipToAddress.PostalCode <> "" Or .ShipToAddress.Region <> "" _
                            Or .ShipToAddress.Country <> "" Then
                            XsdXmlElement_aux = Add_XmlElement(DocXML, XsdXmlElement, "ShipToAddress", "", True)
                            With .ShipToAddress
                                Add_XmlElement(DocXML, XsdXmlElement_aux, "BuildingNumber", .BuildingNumber, False)
                                Add_XmlElement(DocXML, XsdXmlElement_aux, "StreetName", .StreetName, False)
                                Add_XmlElement(DocXML, XsdXmlElement_aux, "AddressDetail", .AddressDetail, True)
                                Add_XmlElement(DocXML, XsdXmlElement_aux, "City", .City, True)
                                Add_XmlElement(DocXML, XsdXmlElement_aux, "PostalCode", .PostalCode, True)
                                Add_XmlElement(DocXML, XsdXmlElement_aux, "Region", .Region, False)
                                Add_XmlElement(DocXML, XsdXmlElement_aux, "Country", .Country, True)

                            End With
                        End If
                        ' Contact details and SelfBillingIndicator come after the addresses and
                        ' are left out when empty.
                        Add_XmlElement(DocXML, XsdXmlElement, "Telephone", .Telephone, False)
                        Add_XmlElement(DocXML, XsdXmlElement, "Fax", .Fax, False)
                        Add_XmlElement(DocXML, XsdXmlElement, "Email", .Email, False)
                        Add_XmlElement(DocXML, XsdXmlElement, "Website", .Website, False)
                        Add_XmlElement(DocXML, XsdXmlElement, "SelfBillingIndicator", .SelfBillingIndicator, False)

                    End With
                Next
            End If

            Go_Memory2Xml_MasterFiles_Customer = True
        Catch ex As Exception
            M_Log.WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.Error, False)
        End Try
    End Function
    ''' <summary>
    ''' Writes one Product element per entry, with all five fields mandatory, so empty values still
    ''' produce empty elements. A Nothing array writes nothing and returns True.
    ''' </summary>
    Private Function Go_Memory2Xml_MasterFiles_Product(ByRef DocXML As System.Xml.XmlDocument, ByRef Root As System.Xml.XmlElement) As Boolean
        Try
            Dim XsdXmlElement As System.Xml.XmlElement
            Dim idx_cli As Long

            Go_Memory2Xml_MasterFiles_Product = False

            If Not SAFTPT.MasterFiles.Product Is Nothing Then
                For idx_cli = 0 To UBound(SAFTPT.MasterFiles.Product)
                    With SAFTPT.MasterFiles.Product(idx_cli)
                        XsdXmlElement = Add_XmlElement(DocXML, Root, "Product", "", True)
                        Add_XmlElement(DocXML, XsdXmlElement, "ProductType", .ProductType, True)
                        Add_XmlElement(DocXML, XsdXmlElement, "ProductCode", .ProductCode, True)
                        Add_XmlElement(DocXML, XsdXmlElement, "ProductGroup", .ProductGroup, True)
                        Add_XmlElement(DocXML, XsdXmlElement, "ProductDescription", .ProductDescription, True)
                        Add_XmlElement(DocXML, XsdXmlElement, "ProductNumberCode", .ProductNumberCode, True)
                    End With
                Next

            End If

            Go_Memory2Xml_MasterFiles_Product = True
        Catch ex As Exception
            M_Log.WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.Error, False)
        End Try
    End Function
    ''' <summary>
    ''' Writes the TaxTable grouped by TaxCountryRegion in two passes. The first pass collects each
    ''' distinct region in the order it first appears; the second emits all entries of the first
    ''' region, then of the next, and so on. With entries in regions A, B, A, C the list becomes A,
    ''' B, C and the output order is entries 1, 3, 2, 4.
    ''' </summary>
    Private Function Go_Memory2Xml_MasterFiles_TaxTable(ByRef DocXML As System.Xml.XmlDocument, ByRef Root As System.Xml.XmlElement) As Boolean
        Try
            Dim XsdXmlElement As System.Xml.XmlElement
            Dim XsdXmlElement_aux As System.Xml.XmlElement
            Dim idx_tte As Long
            Dim aux_array_str(0) As String
            ' n_members = -1 means no region has been collected yet; the inner search loop then
            ' runs from 0 to -2 and so never executes.
            Dim n_members As Long = -1
            Dim idx_tte_aux As Long
            Dim idx_aux As Long
            Dim bFound As Boolean


            If Not SAFTPT.MasterFiles.TaxTable.TaxTableEntry Is Nothing Then
            For idx_tte = 0 To UBound(SAFTPT.MasterFiles.TaxTable.TaxTableEntry)

                bFound = False
                ' Exact string comparison against the regions already collected; the first match
                ' stops the search.
                For idx_tte_aux = 0 To n_members - 1
                    With SAFTPT.MasterFiles.TaxTable.TaxTableEntry(idx_tte)
                        If aux_array_str(idx_tte_aux) = .TaxCountryRegion Then
                            bFound = True
                            Exit For
                        End If
                    End With
                Next

                ' A new region grows the list by one and keeps the earlier entries through ReDim
                ' Preserve. The first region turns n_members from -1 into 1 and fills index 0 of
                ' the initial one-slot array.
                If bFound = False Then
                    If n_members = -1 Then
                        n_members = 1
                    Else
                        n_members = n_members + 1
                    End If
                    ReDim Preserve aux_array_str(n_members - 1)
                    aux_array_str(n_members - 1) = SAFTPT.MasterFiles.TaxTable.TaxTableEntry(idx_tte).TaxCountryRegion
                End If

            Next
            End If

            Go_Memory2Xml_MasterFiles_TaxTable = False

            ' With no tax entries the whole TaxTable element is left out and n_members stays -1,
            ' so the grouping loop would not run anyway.
            If Not SAFTPT.MasterFiles.TaxTable.TaxTableEntry Is Nothing Then

                XsdXmlElement = Add_XmlElement(DocXML, Root, "TaxTable", "", True)

                ' Entries whose region matches none of the collected values cannot exist, because
                ' every entry's region was added in the first pass, so each entry is written
                ' exactly once.
                For idx_aux = 0 To (n_members - 1)
                    For idx_tte = 0 To UBound(SAFTPT.MasterFiles.TaxTable.TaxTableEntry)
                        With SAFTPT.MasterFiles.TaxTable.TaxTableEntry(idx_tte)
                            If .TaxCountryRegion = aux_array_str(idx_aux) Then
                                XsdXmlElement_aux = Add_XmlElement(DocXML, XsdXmlElement, "TaxTableEntry", "", True)
                                Add_XmlElement(DocXML, XsdXmlElement_aux, "TaxType", .TaxType, True)
                                Add_XmlElement(DocXML, XsdXmlElement_aux, "TaxCountryRegion", .TaxCountryRegion, True)
                                Add_XmlElement(DocXML, XsdXmlElement_aux, "TaxCode", .TaxCode, True)
                                Add_XmlElement(DocXML, XsdXmlElement_aux, "Description", .Description, True)
                                Add_XmlElement(DocXML, XsdXmlElement_aux, "TaxPercentage", .TaxPercentage, True)
                            End If
                        End With
                    Next
                Next
            End If

            Go_Memory2Xml_MasterFiles_TaxTable = True
        Catch ex As Exception
            M_Log.WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.Error, False)
        End Try
    End Function

    ''' <summary>
    ''' Same two-pass grouping and output as Go_Memory2Xml_MasterFiles_TaxTable; this copy is the
    ''' one called by the 1.03 MasterFiles builder.
    ''' </summary>
    Private Function Go_Memory2Xml_MasterFiles_TaxTable_3(ByRef DocXML As System.Xml.XmlDocument, ByRef Root As System.Xml.XmlElement) As Boolean
        Try
            Dim XsdXmlElement As System.Xml.XmlElement
            Dim XsdXmlElement_aux As System.Xml.XmlElement
            Dim idx_tte As Long
            Dim aux_array_str(0) As String
            Dim n_members As Long = -1
            Dim idx_tte_aux As Long
            Dim idx_aux As Long
            Dim bFound As Boolean

            ' First pass: collect distinct TaxCountryRegion values in first-seen order, n_members
            ' = -1 meaning the list is still empty.
            If Not SAFTPT.MasterFiles.TaxTable.TaxTableEntry Is Nothing Then
            For idx_tte = 0 To UBound(SAFTPT.MasterFiles.TaxTable.TaxTableEntry)
                bFound = False
                For idx_tte_aux = 0 To n_members - 1
                    With SAFTPT.MasterFiles.TaxTable.TaxTableEntry(idx_tte)
                        If aux_array_str(idx_tte_aux) = .TaxCountryRegion Then
                            bFound = True
                            Exit For
                        End If
                    End With
                Next

                If bFound = False Then
                    If n_members = -1 Then
                        n_members = 1
                    Else
                        n_members = n_members + 1
                    End If
                    ReDim Preserve aux_array_str(n_members - 1)
                    aux_array_str(n_members - 1) = SAFTPT.MasterFiles.TaxTable.TaxTableEntry(idx_tte).TaxCountryRegion
                End If

            Next
            End If

            Go_Memory2Xml_MasterFiles_TaxTable_3 = False

            If Not SAFTPT.MasterFiles.TaxTable.TaxTableEntry Is Nothing Then

                XsdXmlElement = Add_XmlElement(DocXML, Root, "TaxTable", "", True)

                ' Second pass: one TaxTableEntry per source entry, grouped by region in the
                ' collected order.
                For idx_aux = 0 To (n_members - 1)
                    For idx_tte = 0 To UBound(SAFTPT.MasterFiles.TaxTable.TaxTableEntry)
                        With SAFTPT.MasterFiles.TaxTable.TaxTableEntry(idx_tte)
                            If .TaxCountryRegion = aux_array_str(idx_aux) Then
                                XsdXmlElement_aux = Add_XmlElement(DocXML, XsdXmlElement, "TaxTableEntry", "", True)
                                Add_XmlElement(DocXML, XsdXmlElement_aux, "TaxType", .TaxType, True)
                                Add_XmlElement(DocXML, XsdXmlElement_aux, "TaxCountryRegion", .TaxCountryRegion, True)
                                Add_XmlElement(DocXML, XsdXmlElement_aux, "TaxCode", .TaxCode, True)
                                Add_XmlElement(DocXML, XsdXmlElement_aux, "Description", .Description, True)
                                Add_XmlElement(DocXML, XsdXmlElement_aux, "TaxPercentage", .TaxPercentage, True)

                            End If
                        End With
                    Next
                Next

            End If

            Go_Memory2Xml_MasterFiles_TaxTable_3 = True
        Catch ex As Exception
            M_Log.WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.Error, False)
        End Try
    End Function
    ''' <summary>
    ''' Writes the MasterFiles element with the PT_1.02_01 namespace text and fills it with
    ''' customers, products and the tax table. All three sub-builders run even if an earlier one
    ''' fails, and the result is False if any of them returned False.
    ''' </summary>
    Private Function Go_Memory2Xml_MasterFiles(ByRef DocXML As System.Xml.XmlDocument, ByRef Root As System.Xml.XmlElement) As Boolean
        Try
            Dim XsdXmlElement As System.Xml.XmlElement
            Dim bHadErrors As Boolean

            bHadErrors = False
            Go_Memory2Xml_MasterFiles = False

            ' CreateElement plus AppendChild is used instead of Add_XmlElement, so the element is
            ' appended whatever its content.
            XsdXmlElement = DocXML.CreateElement("MasterFiles")
            Root.AppendChild(XsdXmlElement)
            Dim Atributo As System.Xml.XmlAttribute = DocXML.CreateAttribute("xmlns")
            Atributo.Value = "urn:OECD:StandardAuditFile-Tax:PT_1.02_01"
            XsdXmlElement.Attributes.Append(Atributo)
            With SAFTPT.MasterFiles
                If Not Go_Memory2Xml_MasterFiles_Customer(DocXML, XsdXmlElement) Then bHadErrors = True
                If Not Go_Memory2Xml_MasterFiles_Product(DocXML, XsdXmlElement) Then bHadErrors = True
                If Not Go_Memory2Xml_MasterFiles_TaxTable(DocXML, XsdXmlElement) Then bHadErrors = True
            End With
            Go_Memory2Xml_MasterFiles = True
            If bHadErrors Then
                Go_Memory2Xml_MasterFiles = False
            End If
        Catch ex As Exception
            M_Log.WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.Error, False)
        End Try
    End Function

    ''' <summary>
    ''' 1.03 variant of Go_Memory2Xml_MasterFiles: same order and error handling, PT_1.03_01
    ''' namespace text, and the _3 tax table builder.
    ''' </summary>
    Private Function Go_Memory2Xml_MasterFiles_3(ByRef DocXML As System.Xml.XmlDocument, ByRef Root As System.Xml.XmlElement) As Boolean
        Try
            Dim XsdXmlElement As System.Xml.XmlElement
            Dim bHadErrors As Boolean

            bHadErrors = False
            Go_Memory2Xml_MasterFiles_3 = False

            XsdXmlElement = DocXML.CreateElement("MasterFiles")
            Root.AppendChild(XsdXmlElement)
            Dim Atributo As System.Xml.XmlAttribute = DocXML.CreateAttribute("xmlns")
            Atributo.Value = "urn:OECD:StandardAuditFile-Tax:PT_1.03_01"
            XsdXmlElement.Attributes.Append(Atributo)
            With SAFTPT.MasterFiles
                If Not Go_Memory2Xml_MasterFiles_Customer(DocXML, XsdXmlElement) Then bHadErrors = True
                If Not Go_Memory2Xml_MasterFiles_Product(DocXML, XsdXmlElement) Then bHadErrors = True
                If Not Go_Memory2Xml_MasterFiles_TaxTable_3(DocXML, XsdXmlElement) Then bHadErrors = True
            End With
            ' Set True only after all three children ran, then downgraded if any of them reported
            ' a failure.
            Go_Memory2Xml_MasterFiles_3 = True
            If bHadErrors Then
                Go_Memory2Xml_MasterFiles_3 = False
            End If
        Catch ex As Exception
            M_Log.WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.Error, False)
        End Try
    End Function
    ''' <summary>
    ''' Writes the Line elements of invoice IdxInvoice under the Invoice element passed in as Root.
    ''' The result is False only when the References helper fails for some line; a failed element
    ''' write inside Add_XmlElement does not change it.
    ''' </summary>
    Private Function Go_Memory2Xml_SourceDocuments_SalesInvoices_Invoice_Line(ByRef DocXML As System.Xml.XmlDocument, ByRef Root As System.Xml.XmlElement, ByVal IdxInvoice As Long) As Boolean
        Try
            Dim xsdXmlElement As Xml.XmlElement
            Dim xsdXmlElement_aux As Xml.XmlElement
            Dim xsdXmlElement_aux_aux As Xml.XmlElement

            Dim idx_invl As Long

            Go_Memory2Xml_SourceDocuments_SalesInvoices_Invoice_Line = False

            Dim HadError As Boolean = False

            ' An invoice whose Line array is Nothing gets no Line elements.
            If Not SAFTPT.SourceDocuments.SalesInvoices.Invoice(IdxInvoice).Line Is Nothing Then
                For idx_invl = 0 To UBound(SAFTPT.SourceDocuments.SalesInvoices.Invoice(IdxInvoice).Line)
                    With SAFTPT.SourceDocuments.SalesInvoices.Invoice(IdxInvoice)
                        xsdXmlElement = Add_XmlElement(DocXML, Root, "Line", "", True)
                        Add_XmlElement(DocXML, xsdXmlElement, "LineNumber", .Line(idx_invl).LineNumber, True)
                        ' OrderReferences appears only when the order number or order date is
                        ' non-empty.
                        If .Line(idx_invl).OrderReferences.OriginatingON <> "" Or .Line(idx_invl).OrderReferences.OrderDate <> "" Then
                            xsdXmlElement_aux = Add_XmlElement(DocXML, xsdXmlElement, "OrderReferences", "", True)
                            Add_XmlElement(DocXML, xsdXmlElement_aux, "OriginatingON", .Line(idx_invl).OrderReferences.OriginatingON, False)
                            Add_XmlElement(DocXML, xsdXmlElement_aux, "OrderDate", .Line(idx_invl).OrderReferences.OrderDate, False)
                        End If
                        Add_XmlElement(DocXML, xsdXmlElement, "ProductCode", .Line(idx_invl).ProductCode, True)
                        Add_XmlElement(DocXML, xsdXmlElement, "ProductDescription", .Line(idx_invl).ProductDescription, True)
                        Add_XmlElement(DocXML, xsdXmlElement, "Quantity", .Line(idx_invl).Quantity, True)
                        Add_XmlElement(DocXML, xsdXmlElement, "UnitOfMeasure", .Line(idx_invl).UnitOfMeasure, True)
                        Add_XmlElement(DocXML, xsdXmlElement, "UnitPrice", .Line(idx_invl).UnitPrice, True)
                        Add_XmlElement(DocXML, xsdXmlElement, "TaxPointDate", .Line(idx_invl).TaxPointDate, True)

                        ' References must be written between TaxPointDate and Description, which
                        ' is why the helper is called here rather than after the amounts.
                        If Not Go_Memory2Xml_SourceDocuments_SalesInvoices_Invoice_Line_References(DocXML, xsdXmlElement, IdxInvoice, idx_invl) Then
                            HadError = True
                        End If

                        Add_XmlElement(DocXML, xsdXmlElement, "Description", .Line(idx_invl).Description, True)

                        ' Thousands separators, decimal separators and spaces are removed before
                        ' the numeric test, so both "1.234,50" and "1,234.50" become "123450". A
                        ' value that is still not numeric, such as "" or "abc", is overwritten
                        ' with 0 in SAFTPT itself and therefore in the caller's line array as
                        ' well.
                        If Not IsNumeric(Replace(Replace(Replace(.Line(idx_invl).DebitAmount, ".", ""), ",", ""), " ", "")) Then .Line(idx_invl).DebitAmount = 0
                        If Not IsNumeric(Replace(Replace(Replace(.Line(idx_invl).CreditAmount, ".", ""), ",", ""), " ", "")) Then .Line(idx_invl).CreditAmount = 0

                        ' Only one amount is written: DebitAmount when the stripped debit is above
                        ' zero, otherwise CreditAmount. The element text keeps the original
                        ' formatting; for example "12,50" becomes 1250 for the test and is written
                        ' as "12,50". A debit of "0,00" or "-5" falls to the credit branch, where
                        ' an empty CreditAmount writes nothing because it is optional.
                        If CDbl(Replace(Replace(Replace(.Line(idx_invl).DebitAmount, ".", ""), ",", ""), " ", "")) > 0 Then
                            Add_XmlElement(DocXML, xsdXmlElement, "DebitAmount", .Line(idx_invl).DebitAmount, False)
                        Else
                            Add_XmlElement(DocXML, xsdXmlElement, "CreditAmount", .Line(idx_invl).CreditAmount, False)
                        End If

                        ' The Tax element is always created; its type, region and code are
                        ' optional but TaxPercentage is written even when empty.
                        xsdXmlElement_aux_aux = Add_XmlElement(DocXML, xsdXmlElement, "Tax", "", True)

                        Add_XmlElement(DocXML, xsdXmlElement_aux_aux, "TaxType", .Line(idx_invl).Tax.TaxType, False)
                        Add_XmlElement(DocXML, xsdXmlElement_aux_aux, "TaxCountryRegion", .Line(idx_invl).Tax.TaxCountryRegion, False)
                        Add_XmlElement(DocXML, xsdXmlElement_aux_aux, "TaxCode", .Line(idx_invl).Tax.TaxCode, False)
                        Add_XmlElement(DocXML, xsdXmlElement_aux_aux, "TaxPercentage", .Line(idx_invl).Tax.TaxPercentage, True) ' 26-10-2018

                        ' A reason made only of spaces counts as empty and is not written.
                        If Trim(.Line(idx_invl).TaxExemptionReason) <> "" Then
                            Add_XmlElement(DocXML, xsdXmlElement, "TaxExemptionReason", .Line(idx_invl).TaxExemptionReason, True)
                        End If

                        If .Line(idx_invl).SettlementAmount <> "" Then
                            Add_XmlElement(DocXML, xsdXmlElement, "SettlementAmount", .Line(idx_invl).SettlementAmount, True)
                        End If

                    End With
                Next
            End If

            Go_Memory2Xml_SourceDocuments_SalesInvoices_Invoice_Line = True
            If HadError Then
                Go_Memory2Xml_SourceDocuments_SalesInvoices_Invoice_Line = False
            End If
        Catch ex As Exception
            M_Log.WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.Error, False)
        End Try
    End Function
    ''' <summary>
    ''' Writes one References element (Reference, and Reason when set) per credit-note reference of
    ''' line IdxLine of invoice IdxInvoice; a line without them gets none.
    ''' </summary>
    Private Function Go_Memory2Xml_SourceDocuments_SalesInvoices_Invoice_Line_References(ByRef DocXML As System.Xml.XmlDocument, ByRef Root As System.Xml.XmlElement, ByVal IdxInvoice As Long, ByVal IdxLine As Long) As Boolean
        ' Returns True unless an exception occurs; a line without credit-note references writes
        ' nothing and still succeeds.
        Try
            Dim xsdXmlElement As Xml.XmlElement
            Dim idx_ref As Long

            Go_Memory2Xml_SourceDocuments_SalesInvoices_Invoice_Line_References = False

            ' IdxInvoice and IdxLine must be valid indexes into the invoice and line arrays; the
            ' callers pass their own loop counters.
            With SAFTPT.SourceDocuments.SalesInvoices.Invoice(IdxInvoice).Line(IdxLine).References
                If Not .CreditNote Is Nothing Then
                    For idx_ref = 0 To UBound(.CreditNote)
                        ' Each reference becomes its own References element under the Line element
                        ' passed as Root.
                        xsdXmlElement = Add_XmlElement(DocXML, Root, "References", "", True)
                        Add_XmlElement(DocXML, xsdXmlElement, "Reference", .CreditNote(idx_ref).Reference, True)
                        Add_XmlElement(DocXML, xsdXmlElement, "Reason", .CreditNote(idx_ref).Reason, False)
                    Next
                End If
            End With

            Go_Memory2Xml_SourceDocuments_SalesInvoices_Invoice_Line_References = True
        Catch ex As Exception
            M_Log.WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.Error, False)
        End Try
    End Function
    ''' <summary>
    ''' Writes one Invoice element per sales invoice in the 1.02 layout, where SelfBillingIndicator
    ''' is a direct child taken from the invoice. Lines are written before DocumentTotals through
    ''' the line builder, and a line failure makes the overall result False without stopping the
    ''' remaining invoices.
    ''' </summary>
    Private Function Go_Memory2Xml_SourceDocuments_SalesInvoices_Invoice(ByRef DocXML As System.Xml.XmlDocument, ByRef Root As System.Xml.XmlElement) As Boolean
        Try
            Dim xsdXmlElement As Xml.XmlElement
            Dim xsdXmlElement_aux As Xml.XmlElement
            Dim xsdXmlElement_aux_aux As Xml.XmlElement
            Dim xsdXmlElement_aux_aux_aux As Xml.XmlElement
            Dim xsdXmlElement_aux_aux_aux_aux_aux As Xml.XmlElement

            Dim idx_invo As Long

            Go_Memory2Xml_SourceDocuments_SalesInvoices_Invoice = False

            Dim HadError As Boolean = False

            If Not SAFTPT.SourceDocuments.SalesInvoices.Invoice Is Nothing Then
                For idx_invo = 0 To UBound(SAFTPT.SourceDocuments.SalesInvoices.Invoice)
                    With SAFTPT.SourceDocuments.SalesInvoices.Invoice(idx_invo)
                        xsdXmlElement = Add_XmlElement(DocXML, Root, "Invoice", "", True)
                        Add_XmlElement(DocXML, xsdXmlElement, "InvoiceNo", .InvoiceNo, True)
                        ' DocumentStatus groups status, status date, SourceID and a SourceBilling
                        ' value that is always written as "P" regardless of the invoice data.
                        xsdXmlElement_aux = Add_XmlElement(DocXML, xsdXmlElement, "DocumentStatus", "", True)
                        Add_XmlElement(DocXML, xsdXmlElement_aux, "InvoiceStatus", .InvoiceStatus, True)
                        Add_XmlElement(DocXML, xsdXmlElement_aux, "InvoiceStatusDate", .InvoiceStatusDate, True)
                        Add_XmlElement(DocXML, xsdXmlElement_aux, "SourceID", .SourceID, True)
                        Add_XmlElement(DocXML, xsdXmlElement_aux, "SourceBilling", "P", True)
                        Add_XmlElement(DocXML, xsdXmlElement, "Hash", .Hash, True)
                        Add_XmlElement(DocXML, xsdXmlElement, "HashControl", .HashControl, True)
                        Add_XmlElement(DocXML, xsdXmlElement, "Period", .Period, True) 'This is an int16
                        Add_XmlElement(DocXML, xsdXmlElement, "InvoiceDate", .InvoiceDate, True)
                        Add_XmlElement(DocXML, xsdXmlElement, "InvoiceType", .InvoiceType, True) ' 26-10-2018
                        Add_XmlElement(DocXML, xsdXmlElement, "SelfBillingIndicator", .SelfBillingIndicator, True)

                        Add_XmlElement(DocXML, xsdXmlElement, "SourceID", .SourceID, True)
                        ' EACCode comes from the header's CAE, so every invoice in the file gets
                        ' the same value.
                        Add_XmlElement(DocXML, xsdXmlElement, "EACCode", SAFTPT.Header.CAE, True)
                        Add_XmlElement(DocXML, xsdXmlElement, "SystemEntryDate", .SystemEntryDate, True)
                        Add_XmlElement(DocXML, xsdXmlElement, "TransactionID", .TransactionID, False)
                        Add_XmlElement(DocXML, xsdXmlElement, "CustomerID", .CustomerID, True)

                        ' ShipTo is written only when DeliveryID or DeliveryDate is set; its
                        ' Address is written only when at least one address field is non-empty,
                        ' with the usual mandatory detail, city, postal code and country.
                        If .ShipTo.DeliveryID <> "" Or .ShipTo.DeliveryDate <> "" Then
                            xsdXmlElement_aux_aux = Add_XmlElement(DocXML, xsdXmlElement, "ShipTo", "", True)
                            Add_XmlElement(DocXML, xsdXmlElement_aux_aux, "DeliveryID", .ShipTo.DeliveryID, False)
                            Add_XmlElement(DocXML, xsdXmlElement_aux_aux, "DeliveryDate", .ShipTo.DeliveryDate, False)
                            If .ShipTo.Address.BuildingNumber <> "" Or .ShipTo.Address.StreetName <> "" _
                            Or .ShipTo.Address.AddressDetail <> "" Or .ShipTo.Address.City <> "" _
                            Or .ShipTo.Address.PostalCode <> "" Or .ShipTo.Address.Region <> "" _
                            Or .ShipTo.Address.Country <> "" Then
                                xsdXmlElement_aux_aux_aux = Add_XmlElement(DocXML, xsdXmlElement_aux_aux, "Address", "", True)
                                Add_XmlElement(DocXML, xsdXmlElement_aux_aux_aux, "BuildingNumber", .ShipTo.Address.BuildingNumber, False)
                                Add_XmlElement(DocXML, xsdXmlElement_aux_aux_aux, "StreetName", .ShipTo.Address.StreetName, False)
                                Add_XmlElement(DocXML, xsdXmlElement_aux_aux_aux, "AddressDetail", .ShipTo.Address.AddressDetail, True)
                                Add_XmlElement(DocXML, xsdXmlElement_aux_aux_aux, "City", .ShipTo.Address.City, True)
                                Add_XmlElement(DocXML, xsdXmlElement_aux_aux_aux, "PostalCode", .ShipTo.Address.PostalCode, True)
                                Add_XmlElement(DocXML, xsdXmlElement_aux_aux_aux, "Region", .ShipTo.Address.Region, False)
                                Add_XmlElement(DocXML, xsdXmlElement_aux_aux_aux, "Country", .ShipTo.Address.Country, True)
                            End If
                        End If

                        ' Same rule as ShipTo: no delivery ID or date means no ShipFrom, even when
                        ' address fields are filled.
                        If .ShipFrom.DeliveryID <> "" Or .ShipFrom.DeliveryDate <> "" Then
                            xsdXmlElement_aux_aux = Add_XmlElement(DocXML, xsdXmlElement, "ShipFrom", "", True)
                            Add_XmlElement(DocXML, xsdXmlElement_aux_aux, "DeliveryID", .ShipFrom.DeliveryID, False)
                            Add_XmlElement(DocXML, xsdXmlElement_aux_aux, "DeliveryDate", .ShipFrom.DeliveryDate, False)
                            If .ShipFrom.Address.BuildingNumber <> "" Or .ShipFrom.Address.StreetName <> "" _
                                Or .ShipFrom.Address.AddressDetail <> "" Or .ShipFrom.Address.City <> "" _
                                Or .ShipFrom.Address.PostalCode <> "" Or .ShipFrom.Address.Region <> "" _
                                Or .ShipFrom.Address.Country <> "" Then
                                xsdXmlElement_aux_aux_aux = Add_XmlElement(DocXML, xsdXmlElement_aux_aux, "Address", "", True)
                                Add_XmlElement(DocXML, xsdXmlElement_aux_aux_aux, "BuildingNumber", .ShipFrom.Address.BuildingNumber, False)
                                Add_XmlElement(DocXML, xsdXmlElement_aux_aux_aux, "StreetName", .ShipFrom.Address.StreetName, False)
                                Add_XmlElement(DocXML, xsdXmlElement_aux_aux_aux, "AddressDetail", .ShipFrom.Address.AddressDetail, True)
                                Add_XmlElement(DocXML, xsdXmlElement_aux_aux_aux, "City", .ShipFrom.Address.City, True)
                                Add_XmlElement(DocXML, xsdXmlElement_aux_aux_aux, "PostalCode", .ShipFrom.Address.PostalCode, True)
                                Add_XmlElement(DocXML, xsdXmlElement_aux_aux_aux, "Region", .ShipFrom.Address.Region, False)
                                Add_XmlElement(DocXML, xsdXmlElement_aux_aux_aux, "Country", .ShipFrom.Address.Country, True)
                            End If
                        End If

                        ' The line builder appends under xsdXmlElement, so Lines land after the
                        ' shipping blocks and before DocumentTotals.
                        If Not Go_Memory2Xml_SourceDocuments_SalesInvoices_Invoice_Line(DocXML, xsdXmlElement, idx_invo) Then
                            HadError = True
                        End If

                        xsdXmlElement_aux = Add_XmlElement(DocXML, xsdXmlElement, "DocumentTotals", "", True)
                        Add_XmlElement(DocXML, xsdXmlElement_aux, "TaxPayable", .DocumentTotals.TaxPayable, True)
                        Add_XmlElement(DocXML, xsdXmlElement_aux, "NetTotal", .DocumentTotals.NetTotal, True)
                        Add_XmlElement(DocXML, xsdXmlElement_aux, "GrossTotal", .DocumentTotals.GrossTotal, True)

                        ' 30-10-2018
                        If .DocumentTotals.Currency.CurrencyCode <> "" Or .DocumentTotals.Currency.CurrencyDebitAmount <> "" Or .DocumentTotals.Currency.CurrencyCreditAmount <> "" Then
                            xsdXmlElement_aux_aux = Add_XmlElement(DocXML, xsdXmlElement_aux, "Currency", "", True)
                            Add_XmlElement(DocXML, xsdXmlElement_aux_aux, "CurrencyCode", .DocumentTotals.Currency.CurrencyCode, False)
                            ' Val reads digits only up to the first character it cannot use and
                            ' takes the period as decimal point, so "7.5" gives 7.5 and "12,50"
                            ' gives 12. Debit wins when both are above zero; when neither is, only
                            ' CurrencyCode is written.
                            If Val(.DocumentTotals.Currency.CurrencyDebitAmount) > 0 Then
                                Add_XmlElement(DocXML, xsdXmlElement_aux_aux, "CurrencyDebitAmount", .DocumentTotals.Currency.CurrencyDebitAmount, False)
                            ElseIf Val(.DocumentTotals.Currency.CurrencyCreditAmount) > 0 Then
                                Add_XmlElement(DocXML, xsdXmlElement_aux_aux, "CurrencyCreditAmount", .DocumentTotals.Currency.CurrencyCreditAmount, False)
                            End If

                        End If
                        'End 30-10-2018

                        ' 30-10-2018
                        If .DocumentTotals.Settlement.SettlementDiscount <> "" Or .DocumentTotals.Settlement.SettlementAmount <> "" _
                            Or .DocumentTotals.Settlement.SettlementDate <> "" Or .DocumentTotals.Settlement.PaymentMechanism <> "" Then
                            ' Settlement is written when any of its four fields has text, and each
                            ' child is then left out when empty.
                            xsdXmlElement_aux_aux_aux_aux_aux = Add_XmlElement(DocXML, xsdXmlElement_aux, "Settlement", "", True)
                            Add_XmlElement(DocXML, xsdXmlElement_aux_aux_aux_aux_aux, "SettlementDiscount", .DocumentTotals.Settlement.SettlementDiscount, False)
                            Add_XmlElement(DocXML, xsdXmlElement_aux_aux_aux_aux_aux, "SettlementAmount", .DocumentTotals.Settlement.SettlementAmount, False)
                            Add_XmlElement(DocXML, xsdXmlElement_aux_aux_aux_aux_aux, "SettlementDate", .DocumentTotals.Settlement.SettlementDate, False)
                            Add_XmlElement(DocXML, xsdXmlElement_aux_aux_aux_aux_aux, "PaymentMechanism", .DocumentTotals.Settlement.PaymentMechanism, False)

                        End If
                        'End 30-10-2018

                    End With
                Next
            End If

            Go_Memory2Xml_SourceDocuments_SalesInvoices_Invoice = True
            If HadError Then
                Go_Memory2Xml_SourceDocuments_SalesInvoices_Invoice = False
            End If
        Catch ex As Exception
            M_Log.WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.Error, False)
        End Try
    End Function

    ''' <summary>
    ''' Writes the Invoice elements in the 1.03 layout. It differs from the 1.02 builder by a
    ''' SpecialRegimes block in place of the plain SelfBillingIndicator; lines, totals, currency and
    ''' settlement follow the same rules.
    ''' </summary>
    Private Function Go_Memory2Xml_SourceDocuments_SalesInvoices_Invoice_3(ByRef DocXML As System.Xml.XmlDocument, ByRef Root As System.Xml.XmlElement) As Boolean
        Try
            Dim xsdXmlElement As Xml.XmlElement
            Dim xsdXmlElement_aux As Xml.XmlElement
            Dim xsdXmlElement_aux_aux As Xml.XmlElement
            Dim xsdXmlElement_aux_aux_aux As Xml.XmlElement
            Dim xsdXmlElement_aux_aux_aux_aux_aux As Xml.XmlElement

            Dim idx_invo As Long

            Go_Memory2Xml_SourceDocuments_SalesInvoices_Invoice_3 = False

            Dim HadError As Boolean = False

            If Not SAFTPT.SourceDocuments.SalesInvoices.Invoice Is Nothing Then
                For idx_invo = 0 To UBound(SAFTPT.SourceDocuments.SalesInvoices.Invoice)
                    With SAFTPT.SourceDocuments.SalesInvoices.Invoice(idx_invo)
                        xsdXmlElement = Add_XmlElement(DocXML, Root, "Invoice", "", True)
                        Add_XmlElement(DocXML, xsdXmlElement, "InvoiceNo", .InvoiceNo, True)
                        xsdXmlElement_aux = Add_XmlElement(DocXML, xsdXmlElement, "DocumentStatus", "", True)
                        Add_XmlElement(DocXML, xsdXmlElement_aux, "InvoiceStatus", .InvoiceStatus, True)
                        Add_XmlElement(DocXML, xsdXmlElement_aux, "InvoiceStatusDate", .InvoiceStatusDate, True)
                        Add_XmlElement(DocXML, xsdXmlElement_aux, "SourceID", .SourceID, True)
                        ' SourceBilling is written as a fixed "P" for every invoice.
                        Add_XmlElement(DocXML, xsdXmlElement_aux, "SourceBilling", "P", True)
                        Add_XmlElement(DocXML, xsdXmlElement, "Hash", .Hash, True)
                        Add_XmlElement(DocXML, xsdXmlElement, "HashControl", .HashControl, True)
                        Add_XmlElement(DocXML, xsdXmlElement, "Period", .Period, True) 'This is an int16
                        Add_XmlElement(DocXML, xsdXmlElement, "InvoiceDate", .InvoiceDate, True)
                        Add_XmlElement(DocXML, xsdXmlElement, "InvoiceType", .InvoiceType, True) ' 26-10-2018
                        ' SpecialRegimes carries fixed "0" values for self-billing and third-party
                        ' billing, whatever the invoice's own SelfBillingIndicator holds, and
                        ' takes CashVATSchemeIndicator from the invoice's RIC field.
                        xsdXmlElement_aux = Add_XmlElement(DocXML, xsdXmlElement, "SpecialRegimes", "", True)
                        Add_XmlElement(DocXML, xsdXmlElement_aux, "SelfBillingIndicator", "0", True)
                        Add_XmlElement(DocXML, xsdXmlElement_aux, "CashVATSchemeIndicator", .RIC, True)
                        Add_XmlElement(DocXML, xsdXmlElement_aux, "ThirdPartiesBillingIndicator", "0", True)

                        Add_XmlElement(DocXML, xsdXmlElement, "SourceID", .SourceID, True)
                        ' EACCode is the header CAE, identical for every invoice.
                        Add_XmlElement(DocXML, xsdXmlElement, "EACCode", SAFTPT.Header.CAE, True)
                        Add_XmlElement(DocXML, xsdXmlElement, "SystemEntryDate", .SystemEntryDate, True)
                        Add_XmlElement(DocXML, xsdXmlElement, "TransactionID", .TransactionID, False)
                        Add_XmlElement(DocXML, xsdXmlElement, "CustomerID", .CustomerID, True)

                        ' ShipTo needs a delivery ID or date to appear; its Address needs at least
                        ' one non-empty field.
                        If .ShipTo.DeliveryID <> "" Or .ShipTo.DeliveryDate <> "" Then
                            xsdXmlElement_aux_aux = Add_XmlElement(DocXML, xsdXmlElement, "ShipTo", "", True)
                            Add_XmlElement(DocXML, xsdXmlElement_aux_aux, "DeliveryID", .ShipTo.DeliveryID, False)
                            Add_XmlElement(DocXML, xsdXmlElement_aux_aux, "DeliveryDate", .ShipTo.DeliveryDate, False)
                            If .ShipTo.Address.BuildingNumber <> "" Or .ShipTo.Address.StreetName <> "" _
                            Or .ShipTo.Address.AddressDetail <> "" Or .ShipTo.Address.City <> "" _
                            Or .ShipTo.Address.PostalCode <> "" Or .ShipTo.Address.Region <> "" _
                            Or .ShipTo.Address.Country <> "" Then
                                xsdXmlElement_aux_aux_aux = Add_XmlElement(DocXML, xsdXmlElement_aux_aux, "Address", "", True)
                                Add_XmlElement(DocXML, xsdXmlElement_aux_aux_aux, "BuildingNumber", .ShipTo.Address.BuildingNumber, False)
                                Add_XmlElement(DocXML, xsdXmlElement_aux_aux_aux, "StreetName", .ShipTo.Address.StreetName, False)
                                Add_XmlElement(DocXML, xsdXmlElement_aux_aux_aux, "AddressDetail", .ShipTo.Address.AddressDetail, True)
                                Add_XmlElement(DocXML, xsdXmlElement_aux_aux_aux, "City", .ShipTo.Address.City, True)
                                Add_XmlElement(DocXML, xsdXmlElement_aux_aux_aux, "PostalCode", .ShipTo.Address.PostalCode, True)
                                Add_XmlElement(DocXML, xsdXmlElement_aux_aux_aux, "Region", .ShipTo.Address.Region, False)
                                Add_XmlElement(DocXML, xsdXmlElement_aux_aux_aux, "Country", .ShipTo.Address.Country, True)
                            End If
                        End If

                        ' ShipFrom follows the same two-level presence test as ShipTo.
                        If .ShipFrom.DeliveryID <> "" Or .ShipFrom.DeliveryDate <> "" Then
                            xsdXmlElement_aux_aux = Add_XmlElement(DocXML, xsdXmlElement, "ShipFrom", "", True)
                            Add_XmlElement(DocXML, xsdXmlElement_aux_aux, "DeliveryID", .ShipFrom.DeliveryID, False)
                            Add_XmlElement(DocXML, xsdXmlElement_aux_aux, "DeliveryDate", .ShipFrom.DeliveryDate, False)
                            If .ShipFrom.Address.BuildingNumber <> "" Or .ShipFrom.Address.StreetName <> "" _
                                Or .ShipFrom.Address.AddressDetail <> "" Or .ShipFrom.Address.City <> "" _
                                Or .ShipFrom.Address.PostalCode <> "" Or .ShipFrom.Address.Region <> "" _
                                Or .ShipFrom.Address.Country <> "" Then
                                xsdXmlElement_aux_aux_aux = Add_XmlElement(DocXML, xsdXmlElement_aux_aux, "Address", "", True)
                                Add_XmlElement(DocXML, xsdXmlElement_aux_aux_aux, "BuildingNumber", .ShipFrom.Address.BuildingNumber, False)
                                Add_XmlElement(DocXML, xsdXmlElement_aux_aux_aux, "StreetName", .ShipFrom.Address.StreetName, False)
                                Add_XmlElement(DocXML, xsdXmlElement_aux_aux_aux, "AddressDetail", .ShipFrom.Address.AddressDetail, True)
                                Add_XmlElement(DocXML, xsdXmlElement_aux_aux_aux, "City", .ShipFrom.Address.City, True)
                                Add_XmlElement(DocXML, xsdXmlElement_aux_aux_aux, "PostalCode", .ShipFrom.Address.PostalCode, True)
                                Add_XmlElement(DocXML, xsdXmlElement_aux_aux_aux, "Region", .ShipFrom.Address.Region, False)
                                Add_XmlElement(DocXML, xsdXmlElement_aux_aux_aux, "Country", .ShipFrom.Address.Country, True)
                            End If
                        End If

                        ' HadError collects line failures across all invoices, while every invoice
                        ' is still written in full.
                        If Not Go_Memory2Xml_SourceDocuments_SalesInvoices_Invoice_Line(DocXML, xsdXmlElement, idx_invo) Then
                            HadError = True
                        End If

                        ' xsdXmlElement_aux is reused here: it held SpecialRegimes and
                        ' DocumentStatus earlier and now points at DocumentTotals, so the Currency
                        ' and Settlement blocks nest under the totals.
                        xsdXmlElement_aux = Add_XmlElement(DocXML, xsdXmlElement, "DocumentTotals", "", True)
                        Add_XmlElement(DocXML, xsdXmlElement_aux, "TaxPayable", .DocumentTotals.TaxPayable, True)
                        Add_XmlElement(DocXML, xsdXmlElement_aux, "NetTotal", .DocumentTotals.NetTotal, True)
                        Add_XmlElement(DocXML, xsdXmlElement_aux, "GrossTotal", .DocumentTotals.GrossTotal, True)

                        If .DocumentTotals.Currency.CurrencyCode <> "" Or .DocumentTotals.Currency.CurrencyDebitAmount <> "" Or .DocumentTotals.Currency.CurrencyCreditAmount <> "" Then
                            xsdXmlElement_aux_aux = Add_XmlElement(DocXML, xsdXmlElement_aux, "Currency", "", True)
                            Add_XmlElement(DocXML, xsdXmlElement_aux_aux, "CurrencyCode", .DocumentTotals.Currency.CurrencyCode, False)
                            ' Only one currency amount is written, chosen with Val, which stops at
                            ' the first character it cannot read; for example "0" debit and "7.5"
                            ' credit writes CurrencyCreditAmount 7.5.
                            If Val(.DocumentTotals.Currency.CurrencyDebitAmount) > 0 Then
                                Add_XmlElement(DocXML, xsdXmlElement_aux_aux, "CurrencyDebitAmount", .DocumentTotals.Currency.CurrencyDebitAmount, False)
                            ElseIf Val(.DocumentTotals.Currency.CurrencyCreditAmount) > 0 Then
                                Add_XmlElement(DocXML, xsdXmlElement_aux_aux, "CurrencyCreditAmount", .DocumentTotals.Currency.CurrencyCreditAmount, False)
                            End If

                        End If

                        ' Any non-empty settlement field triggers the block; empty children inside
                        ' it are left out.
                        If .DocumentTotals.Settlement.SettlementDiscount <> "" Or .DocumentTotals.Settlement.SettlementAmount <> "" _
                            Or .DocumentTotals.Settlement.SettlementDate <> "" Or .DocumentTotals.Settlement.PaymentMechanism <> "" Then
                            xsdXmlElement_aux_aux_aux_aux_aux = Add_XmlElement(DocXML, xsdXmlElement_aux, "Settlement", "", True)
                            Add_XmlElement(DocXML, xsdXmlElement_aux_aux_aux_aux_aux, "SettlementDiscount", .DocumentTotals.Settlement.SettlementDiscount, False)
                            Add_XmlElement(DocXML, xsdXmlElement_aux_aux_aux_aux_aux, "SettlementAmount", .DocumentTotals.Settlement.SettlementAmount, False)
                            Add_XmlElement(DocXML, xsdXmlElement_aux_aux_aux_aux_aux, "SettlementDate", .DocumentTotals.Settlement.SettlementDate, False)
                            Add_XmlElement(DocXML, xsdXmlElement_aux_aux_aux_aux_aux, "PaymentMechanism", .DocumentTotals.Settlement.PaymentMechanism, False)
                        End If
                    End With
                Next
            End If

            Go_Memory2Xml_SourceDocuments_SalesInvoices_Invoice_3 = True
            If HadError Then
                Go_Memory2Xml_SourceDocuments_SalesInvoices_Invoice_3 = False
            End If
        Catch ex As Exception
            M_Log.WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.Error, False)
        End Try
    End Function
    ''' <summary>
    ''' Writes SalesInvoices with its control totals copied as given, then the invoices. Both
    ''' SourceDocuments builders reach this method, and it always uses the 1.03 invoice layout.
    ''' </summary>
    Private Function Go_Memory2Xml_SourceDocuments_SalesInvoices(ByRef DocXML As System.Xml.XmlDocument, ByRef Root As System.Xml.XmlElement) As Boolean
        Try
            Dim XsdXmlElement As System.Xml.XmlElement
            Dim bHadErrors As Boolean


            Go_Memory2Xml_SourceDocuments_SalesInvoices = False
            ' No xmlns attribute is added here; the element sits under a SourceDocuments element
            ' that carries one.
            XsdXmlElement = DocXML.CreateElement("SalesInvoices")
            Root.AppendChild(XsdXmlElement)

            bHadErrors = False
            With SAFTPT.SourceDocuments.SalesInvoices
                Add_XmlElement(DocXML, XsdXmlElement, "NumberOfEntries", .NumberOfEntries, True)
                Add_XmlElement(DocXML, XsdXmlElement, "TotalDebit", .TotalDebit, True)
                Add_XmlElement(DocXML, XsdXmlElement, "TotalCredit", .TotalCredit, True)
                ' The control totals precede the invoices, which the schema sequence requires.
                If Not Go_Memory2Xml_SourceDocuments_SalesInvoices_Invoice_3(DocXML, XsdXmlElement) Then bHadErrors = True
            End With
            Go_Memory2Xml_SourceDocuments_SalesInvoices = True
            If bHadErrors Then
                Go_Memory2Xml_SourceDocuments_SalesInvoices = False
            End If
        Catch ex As Exception
            M_Log.WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.Error, False)
        End Try
    End Function
    ''' <summary>
    ''' Writes SourceDocuments with the PT_1.02_01 namespace text and only SalesInvoices beneath it.
    ''' It returns True only when the SalesInvoices builder succeeds.
    ''' </summary>
    Private Function Go_Memory2Xml_SourceDocuments(ByRef DocXML As System.Xml.XmlDocument, ByRef Root As System.Xml.XmlElement) As Boolean
        Try
            Dim XsdXmlElement As System.Xml.XmlElement

            Go_Memory2Xml_SourceDocuments = False

            XsdXmlElement = DocXML.CreateElement("SourceDocuments")
            Root.AppendChild(XsdXmlElement)
            Dim Atributo As System.Xml.XmlAttribute = DocXML.CreateAttribute("xmlns")
            Atributo.Value = "urn:OECD:StandardAuditFile-Tax:PT_1.02_01"
            XsdXmlElement.Attributes.Append(Atributo)

            If Go_Memory2Xml_SourceDocuments_SalesInvoices(DocXML, XsdXmlElement) Then
                Go_Memory2Xml_SourceDocuments = True
            End If
        Catch ex As Exception
            M_Log.WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.Error, False)
        End Try
    End Function
    ''' <summary>
    ''' Validates the XML file at path xmlf against the schema file xsdf registered under the
    ''' PT_1.02_01 namespace. Schema problems reach ValidationHandler one by one, while an
    ''' exception, for example an unreadable file or XML that is not well-formed, is only logged and
    ''' does not reach AuxStrXMLvsXSDValidation.
    ''' </summary>
    Private Sub ValidateIt(ByVal xmlf As String, ByVal xsdf As String)
        Dim vread As Xml.XmlTextReader
        Dim vreader As Xml.XmlValidatingReader
        Dim sc As Xml.Schema.XmlSchemaCollection
        Dim xd As Xml.XmlDocument

        vread = New Xml.XmlTextReader(xmlf)
        ' With DTD processing prohibited, a file containing a DTD raises an exception while
        ' loading, which ends up in the log.
        vread.DtdProcessing = Xml.DtdProcessing.Prohibit
        vreader = New Xml.XmlValidatingReader(vread)
        sc = New Xml.Schema.XmlSchemaCollection
        xd = New Xml.XmlDocument

        Try
            vreader.ValidationType = Xml.ValidationType.Schema
            ' The handler is attached before loading, so every validation event during xd.Load is
            ' recorded instead of being thrown.
            AddHandler vreader.ValidationEventHandler, AddressOf ValidationHandler

            sc.Add("urn:OECD:StandardAuditFile-Tax:PT_1.02_01", xsdf)

            vreader.Schemas.Add(sc)
            ' Loading through the validating reader is what drives validation; the loaded document
            ' itself is discarded in Finally.
            xd.Load(vreader)
        Catch ex As Exception
            M_Log.WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.Error, False)
        Finally
            sc = Nothing
            vread.Close()
            vread = Nothing
            vreader = Nothing
            xd = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Same validation as ValidateIt, but with the schema registered under the PT_1.03_01 namespace
    ''' used by Go_Memory2XmlFile.
    ''' </summary>
    Private Sub ValidateIt_3(ByVal xmlf As String, ByVal xsdf As String)
        Dim vread As Xml.XmlTextReader
        Dim vreader As Xml.XmlValidatingReader
        Dim sc As Xml.Schema.XmlSchemaCollection
        Dim xd As Xml.XmlDocument

        vread = New Xml.XmlTextReader(xmlf)
        vread.DtdProcessing = Xml.DtdProcessing.Prohibit
        vreader = New Xml.XmlValidatingReader(vread)
        sc = New Xml.Schema.XmlSchemaCollection
        xd = New Xml.XmlDocument

        Try
            vreader.ValidationType = Xml.ValidationType.Schema
            ' A fresh reader gets its own handler on each call, so repeated validations do not add
            ' duplicate handlers.
            AddHandler vreader.ValidationEventHandler, AddressOf ValidationHandler

            sc.Add("urn:OECD:StandardAuditFile-Tax:PT_1.03_01", xsdf)

            vreader.Schemas.Add(sc)
            ' Each schema event is appended to AuxStrXMLvsXSDValidation by ValidationHandler while
            ' the file is read.
            xd.Load(vreader)
        Catch ex As Exception
            M_Log.WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.Error, False)
        Finally
            sc = Nothing
            vread.Close()
            vread = Nothing
            vreader = Nothing
            xd = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Appends each event message after a line break, so the collected text starts with a line
    ''' break. Warnings are recorded as well as errors, since the event severity is not checked, and
    ''' either one makes the caller treat the file as failing validation.
    ''' </summary>
    Private Sub ValidationHandler(ByVal sender As Object, ByVal e As Xml.Schema.ValidationEventArgs)
        AuxStrXMLvsXSDValidation = AuxStrXMLvsXSDValidation & vbNewLine & e.Message
    End Sub

    ''' <summary>
    ''' Builds the document in memory, saves it, confirms the file is on disk and validates it,
    ''' moving the progress bar from 0 to 7 along the way. It returns the saved file path, or an
    ''' empty string when a builder failed, the file cannot be found after saving, or an exception
    ''' occurred. A file that fails validation is still kept and its path is returned.
    ''' </summary>
    Private Function Go_Memory2XmlFile(ByRef ProgBar As Windows.Forms.ProgressBar) As String

        Dim DocXML As New System.Xml.XmlDocument
        ' A newly created document has no DocumentElement, so this is Nothing, and InsertBefore
        ' with a Nothing reference appends the declaration, which puts it first in the still-empty
        ' document.
        Dim DocRot As System.Xml.XmlElement = DocXML.DocumentElement
        Dim Root As System.Xml.XmlElement
        Dim xmlDeclaration As System.Xml.XmlDeclaration
        Go_Memory2XmlFile = ""
        Try
            ProgBar.Maximum = 7
            ProgBar.Step = 1
            ProgBar.Minimum = 0
            ProgBar.Value = 0
            ProgBar.Value = 1

            xmlDeclaration = DocXML.CreateXmlDeclaration("1.0", Nothing, Nothing)
            ' The declaration names windows-1252 as the encoding; setting Standalone to an empty
            ' string leaves the standalone attribute out.
            xmlDeclaration.Encoding = "windows-1252"
            xmlDeclaration.Standalone = ""

            DocXML.InsertBefore(xmlDeclaration, DocRot)
            ' AuditFile is the single root; every section builder appends under it, and the xmlns
            ' attribute is added as plain attribute text.
            Root = DocXML.CreateElement("AuditFile")

            Dim Atributo As System.Xml.XmlAttribute = DocXML.CreateAttribute("xmlns")
            Atributo.Value = "urn:OECD:StandardAuditFile-Tax:PT_1.03_01"
            Root.Attributes.Append(Atributo)

            DocXML.AppendChild(Root)

            ProgBar.Value = 2
            ' Header, MasterFiles and SourceDocuments must be built in this order because each one
            ' appends to Root; any failure leaves the Try without saving, so the result stays an
            ' empty string and the progress bar stops where it was.
            If Not Go_Memory2Xml_Header_3(DocXML, Root) Then
                Exit Try
            End If
            ProgBar.Value = 3
            If Not Go_Memory2Xml_MasterFiles_3(DocXML, Root) Then
                Exit Try
            End If
            ProgBar.Value = 4
            If Not Go_Memory2Xml_SourceDocuments_3(DocXML, Root) Then
                Exit Try
            End If
            ProgBar.Value = 6
            ' The returned string is treated as the path of the saved file from here on.
            Go_Memory2XmlFile = Write_XmlFile(DocXML)


            Dim bExport As Boolean = False
            ' Dir with the Archive and ReadOnly flags returns an empty string when no such file
            ' exists; the path is then cleared so the caller sees a failed export.
            If Dir(Go_Memory2XmlFile, FileAttribute.Archive Or FileAttribute.ReadOnly) = "" Then
                MsgBox("Ocorreu um erro ao gravar o ficheiro «Ficheiro não detectado no disco»!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Atenção")
                Go_Memory2XmlFile = ""
            Else
                bExport = True
            End If


            ProgBar.Value = 7

            If bExport Then

                ' Validation only runs when the schema file exists at ModelosPath followed by
                ' XSDFileName; otherwise a warning is shown and the path is still returned.
                If Dir(PP.ModelosPath & PP.XSDFileName, FileAttribute.Archive Or FileAttribute.ReadOnly) <> "" Then

                    'Validação do ficheiro XML por comparação com o ficheiro XSD
                    AuxStrXMLvsXSDValidation = ""
                    ValidateIt_3(Go_Memory2XmlFile, PP.ModelosPath & PP.XSDFileName)
                    If AuxStrXMLvsXSDValidation <> "" Then
                        MsgBox("Foram encontrados erros na validação do ficheiro XML!", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Atenção")
                        Dim Log_Str As String
                        ' The log name is the export name with ".XML" swapped for ".LOG", for
                        ' example "SAFT.XML" becomes "SAFT.LOG". Replace compares case-sensitively
                        ' here, so a lower-case ".xml" is left unchanged and the log would take
                        ' the same name as the export.
                        Log_Str = Replace(FileName2Export, ".XML", ".LOG")
                        WriteFile(FilePath2Export & "LOG\" & Log_Str, AuxStrXMLvsXSDValidation, True)
                        ' The log sits in a LOG subfolder of the export folder and is opened with
                        ' explorer so the messages can be read right away.
                        Process.Start("explorer", """" & FilePath2Export & "LOG\" & Log_Str & """")
                    End If
                Else
                    MsgBox("Ficheiro de validação (.XSD) não encontrado!" & vbNewLine & "«" & PP.XSDFileName & "»", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Atenção")
                End If
            End If

        Catch ex As Exception
            M_Log.WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.Error, False)
        Finally
            Root = Nothing
            xmlDeclaration = Nothing
            DocXML = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Public entry point. It loads program properties for the requested version, copies the
    ''' structure into SAFTPT, records the export folder and file name used by the save and log
    ''' steps, shows the progress form and returns the path from Go_Memory2XmlFile, or an empty
    ''' string when properties fail to load or the export fails.
    ''' </summary>
    Public Function Go_SAFTPT2XML(ByRef SAFTPT_Structure As tSAFTPT, ByVal FilePath As String, ByVal FileName As String, Optional ByVal sSFATVersion As String = "1.03") As String
        Go_SAFTPT2XML = ""
        Try
            SAFTVersion = sSFATVersion

            ' Nothing is exported unless the properties load; in that case only an error message
            ' is shown and the result stays empty.
            If Fill_ProgramProperties_SAFTPT2XML(sSFATVersion) Then
                ' Assigning the structure copies it by value, but the arrays inside still refer to
                ' the caller's data, so amounts the invoice line builder rewrites are visible to
                ' the caller afterwards.
                SAFTPT = SAFTPT_Structure
                FilePath2Export = FilePath
                FileName2Export = FileName

                FormMain = New Form_MainS2X
                ' The form must be shown before the export because its progress bar is driven
                ' during the build.
                FormMain.Show()
                Go_SAFTPT2XML = Go_Memory2XmlFile(FormMain.ProgressBar2XML)

            Else
                MsgBox("Erro no carregamento das propriedades de programa", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Atenção")
            End If


        Catch ex As Exception
            M_Log.WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.Error, False)
        Finally
            ' The progress form is closed in Finally, so it disappears on success, on failure and
            ' after an exception alike.
            If Not FormMain Is Nothing Then
                FormMain.Close()
                FormMain = Nothing
            End If
        End Try
    End Function
    ''' <summary>
    ''' Writes SourceDocuments with the PT_1.03_01 namespace text, holding SalesInvoices and then
    ''' Payments. AndAlso skips Payments entirely when SalesInvoices fails, and the result is True
    ''' only when both succeed.
    ''' </summary>
    Private Function Go_Memory2Xml_SourceDocuments_3(ByRef DocXML As System.Xml.XmlDocument, ByRef Root As System.Xml.XmlElement) As Boolean
        Try
            Dim XsdXmlElement As System.Xml.XmlElement

            Go_Memory2Xml_SourceDocuments_3 = False

            XsdXmlElement = DocXML.CreateElement("SourceDocuments")
            Root.AppendChild(XsdXmlElement)
            Dim Atributo As System.Xml.XmlAttribute = DocXML.CreateAttribute("xmlns")
            Atributo.Value = "urn:OECD:StandardAuditFile-Tax:PT_1.03_01"
            XsdXmlElement.Attributes.Append(Atributo)

            If Go_Memory2Xml_SourceDocuments_SalesInvoices(DocXML, XsdXmlElement) AndAlso Go_Memory2Xml_SourceDocuments_Payments(DocXML, XsdXmlElement) Then
                Go_Memory2Xml_SourceDocuments_3 = True
            End If
        Catch ex As Exception
            M_Log.WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.Error, False)
        End Try
    End Function

    ''' <summary>
    ''' Writes the Payments section only when PaymentsNumberOfEntries_X is above zero. A count of
    ''' "0" writes nothing and still returns True; a non-numeric count makes the string-to-number
    ''' comparison throw, which is logged and returns False, so the whole export stops.
    ''' </summary>
    Private Function Go_Memory2Xml_SourceDocuments_Payments(ByRef DocXML As System.Xml.XmlDocument, ByRef Root As System.Xml.XmlElement) As Boolean
        Try
            Dim XsdXmlElement As System.Xml.XmlElement

            Go_Memory2Xml_SourceDocuments_Payments = False
            If SAFTPT.SourceDocuments.Payments.PaymentsNumberOfEntries_X > 0 Then
                XsdXmlElement = DocXML.CreateElement("Payments")
                Root.AppendChild(XsdXmlElement)

                ' Control totals are copied as given before the individual payments, matching the
                ' schema order; the result becomes True only if every payment was written without
                ' a line failure.
                With SAFTPT.SourceDocuments.Payments
                    Add_XmlElement(DocXML, XsdXmlElement, "NumberOfEntries", .PaymentsNumberOfEntries_X, True)
                    Add_XmlElement(DocXML, XsdXmlElement, "TotalDebit", .PaymentsTotalDebit, True)
                    Add_XmlElement(DocXML, XsdXmlElement, "TotalCredit", .PaymentsTotalCredit, True)
                    If Go_Memory2Xml_SourceDocuments_Payments_Payment(DocXML, XsdXmlElement) Then
                        Go_Memory2Xml_SourceDocuments_Payments = True
                    End If
                End With
            Else
                Go_Memory2Xml_SourceDocuments_Payments = True
            End If

        Catch ex As Exception
            M_Log.WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.Error, False)
        End Try
    End Function

    ''' <summary>
    ''' Writes one Payment element per entry, each with its identifying fields, DocumentStatus,
    ''' SourceID, SystemEntryDate, CustomerID, lines and DocumentTotals in that order. A line
    ''' failure in any payment makes the result False, while the remaining payments are still
    ''' written.
    ''' </summary>
    Private Function Go_Memory2Xml_SourceDocuments_Payments_Payment(ByRef DocXML As System.Xml.XmlDocument, ByRef Root As System.Xml.XmlElement) As Boolean
        Try
            Dim xsdXmlElement As Xml.XmlElement
            Dim xsdXmlElement_aux As Xml.XmlElement

            Dim idx_paym As Long

            Go_Memory2Xml_SourceDocuments_Payments_Payment = False

            Dim HadError As Boolean = False

            If Not SAFTPT.SourceDocuments.Payments.Payment Is Nothing Then
                For idx_paym = 0 To UBound(SAFTPT.SourceDocuments.Payments.Payment)
                    With SAFTPT.SourceDocuments.Payments.Payment(idx_paym)
                        xsdXmlElement = Add_XmlElement(DocXML, Root, "Payment", "", True)
                        Add_XmlElement(DocXML, xsdXmlElement, "PaymentRefNo", .PaymentRefNo, True)
                        ' Period is an Int32 and is turned into text when passed as element data,
                        ' for example 5 becomes "5".
                        Add_XmlElement(DocXML, xsdXmlElement, "Period", .Period, True)
                        Add_XmlElement(DocXML, xsdXmlElement, "TransactionDate", .TransactionDate, True)
                        Add_XmlElement(DocXML, xsdXmlElement, "PaymentType", .PaymentType, True)
                        Add_XmlElement(DocXML, xsdXmlElement, "Description", .Description, True)
                        Add_XmlElement(DocXML, xsdXmlElement, "SystemID", .SystemID, True)


                        ' DocumentStatus takes all four values from DocumentStatus, and all four
                        ' are written even when empty.
                        xsdXmlElement_aux = Add_XmlElement(DocXML, xsdXmlElement, "DocumentStatus", "", True)
                        Add_XmlElement(DocXML, xsdXmlElement_aux, "PaymentStatus", .DocumentStatus.PaymentStatus, True)
                        Add_XmlElement(DocXML, xsdXmlElement_aux, "PaymentStatusDate", .DocumentStatus.PaymentStatusDate, True)
                        Add_XmlElement(DocXML, xsdXmlElement_aux, "SourceID", .DocumentStatus.SourceID, True)
                        Add_XmlElement(DocXML, xsdXmlElement_aux, "SourcePayment", .DocumentStatus.SourcePayment, True)


                        Add_XmlElement(DocXML, xsdXmlElement, "SourceID", .SourceID, True)
                        Add_XmlElement(DocXML, xsdXmlElement, "SystemEntryDate", .SystemEntryDate, True)
                        Add_XmlElement(DocXML, xsdXmlElement, "CustomerID", .CustomerID, True)


                        ' Lines must be appended before DocumentTotals so they appear first under
                        ' the Payment element.
                        If Not Go_Memory2Xml_SourceDocuments_Payments_Payment_Line(DocXML, xsdXmlElement, idx_paym) Then
                            HadError = True
                        End If

                        ' Only the three text totals are written; the Settlement and Currency
                        ' parts of the totals are not.
                        xsdXmlElement_aux = Add_XmlElement(DocXML, xsdXmlElement, "DocumentTotals", "", True)
                        Add_XmlElement(DocXML, xsdXmlElement_aux, "TaxPayable", .DocumentTotals.TaxPayable, True)
                        Add_XmlElement(DocXML, xsdXmlElement_aux, "NetTotal", .DocumentTotals.NetTotal, True)
                        Add_XmlElement(DocXML, xsdXmlElement_aux, "GrossTotal", .DocumentTotals.GrossTotal, True)


                    End With
                Next
            End If

            Go_Memory2Xml_SourceDocuments_Payments_Payment = True
            If HadError Then
                Go_Memory2Xml_SourceDocuments_Payments_Payment = False
            End If
        Catch ex As Exception
            M_Log.WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.Error, False)
        End Try
    End Function

    ''' <summary>
    ''' Writes the Line elements of payment IdxPayment. Each line gets a SourceDocumentID block, one
    ''' amount, a Tax block and an optional exemption reason. An exception on any line is logged,
    ''' the rest of the lines are skipped, the elements already appended stay in the document, and
    ''' False is returned.
    ''' </summary>
    Private Function Go_Memory2Xml_SourceDocuments_Payments_Payment_Line(ByRef DocXML As System.Xml.XmlDocument, ByRef Root As System.Xml.XmlElement, ByVal IdxPayment As Long) As Boolean
        Try
            Dim xsdXmlElement As Xml.XmlElement
            Dim xsdXmlElement_aux As Xml.XmlElement
            Dim xsdXmlElement_aux_aux As Xml.XmlElement

            Dim idx_invl As Long

            Go_Memory2Xml_SourceDocuments_Payments_Payment_Line = False

            Dim HadError As Boolean = False

            ' A payment with a Nothing Line array gets no Line elements and returns True.
            If Not SAFTPT.SourceDocuments.Payments.Payment(IdxPayment).Line Is Nothing Then
                For idx_invl = 0 To UBound(SAFTPT.SourceDocuments.Payments.Payment(IdxPayment).Line)
                    With SAFTPT.SourceDocuments.Payments.Payment(IdxPayment)
                        xsdXmlElement = Add_XmlElement(DocXML, Root, "Line", "", True)
                        Add_XmlElement(DocXML, xsdXmlElement, "LineNumber", .Line(idx_invl).LineNumber, True)


                        ' SourceDocumentID is always written, with its three children mandatory;
                        ' the OriginatinON field feeds the OriginatingON element.
                        xsdXmlElement_aux = Add_XmlElement(DocXML, xsdXmlElement, "SourceDocumentID", "", True)
                        Add_XmlElement(DocXML, xsdXmlElement_aux, "OriginatingON", .Line(idx_invl).SourceDocumentID.OriginatinON, True)
                        Add_XmlElement(DocXML, xsdXmlElement_aux, "InvoiceDate", .Line(idx_invl).SourceDocumentID.InvoiceDate, True)
                        Add_XmlElement(DocXML, xsdXmlElement_aux, "Description", .Line(idx_invl).SourceDocumentID.Description, True)


                        ' The debit text is converted directly to a number for this test, with no
                        ' separator stripping as in invoice lines; for example "10" writes
                        ' DebitAmount, "0" writes CreditAmount, and an empty string throws, which
                        ' fails this payment's lines.
                        If .Line(idx_invl).PaymentDebitAmount > 0 Then
                            Add_XmlElement(DocXML, xsdXmlElement, "DebitAmount", .Line(idx_invl).PaymentDebitAmount, False)
                        Else
                            Add_XmlElement(DocXML, xsdXmlElement, "CreditAmount", .Line(idx_invl).PaymentCreditAmount, False)
                        End If

                        ' The Tax element is always created; TaxPercentage is mandatory while
                        ' type, region and code are written only when set.
                        xsdXmlElement_aux_aux = Add_XmlElement(DocXML, xsdXmlElement, "Tax", "", True)

                        Add_XmlElement(DocXML, xsdXmlElement_aux_aux, "TaxType", .Line(idx_invl).Tax.TaxType, False)
                        Add_XmlElement(DocXML, xsdXmlElement_aux_aux, "TaxCountryRegion", .Line(idx_invl).Tax.TaxCountryRegion, False)
                        Add_XmlElement(DocXML, xsdXmlElement_aux_aux, "TaxCode", .Line(idx_invl).Tax.TaxCode, False)
                        Add_XmlElement(DocXML, xsdXmlElement_aux_aux, "TaxPercentage", .Line(idx_invl).Tax.TaxPercentage, True)


                        ' The exemption reason comes from the line's Tax structure but is written
                        ' as a sibling after the Tax element, and only when it holds more than
                        ' spaces.
                        If Trim(.Line(idx_invl).Tax.TaxExemptionReason) <> "" Then
                            Add_XmlElement(DocXML, xsdXmlElement, "TaxExemptionReason", .Line(idx_invl).Tax.TaxExemptionReason, True)
                        End If

                    End With
                Next
            End If

            Go_Memory2Xml_SourceDocuments_Payments_Payment_Line = True
            If HadError Then
                Go_Memory2Xml_SourceDocuments_Payments_Payment_Line = False
            End If
        Catch ex As Exception
            M_Log.WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.Error, False)
        End Try
    End Function

End Class
