' Converts an in-memory SAF-T PT structure (tSAFTPT) into an XmlDocument under an AuditFile root,
' saves it through Write_XmlFile and, when the XSD file is present, validates the saved file.
' Go_SAFTPT2XML is the entry point: it loads program properties, stores the structure in the
' SAFTPT field, shows a progress form and calls Go_Memory2XmlFile, which writes Header, then
' MasterFiles, then SourceDocuments, each only if the previous part succeeded. Every
' Go_Memory2Xml_* writer reads the shared SAFTPT field and appends elements under the parent it
' receives, through Add_XmlElement. Each writer logs exceptions with WriteLog and returns a
' Boolean that its caller combines. The final result is the saved file path, or an empty string on
' failure.
Imports System.Xml

Public Class ClsSAFTPT2XML_104

    ''' <summary>
    ''' Set by Go_SAFTPT2XML from its optional argument (default "1.04") and passed to
    ''' Fill_ProgramProperties_SAFTPT2XML; the XML writers do not read it.
    ''' </summary>
    Public SAFTVersion As String
    ''' <summary>
    ''' The data that every Go_Memory2Xml_* method reads; it must be assigned, as Go_SAFTPT2XML
    ''' does, before any writer runs, since they index its arrays directly.
    ''' </summary>
    Public SAFTPT As tSAFTPT

    ''' <summary>
    ''' Reads and writes M_Main._JRemotePath, so the value lives in module state shared by every
    ''' instance of this class rather than in the object.
    ''' </summary>
    Public Property JRemotePath() As String
        Get
            Return M_Main._JRemotePath
        End Get
        Set(ByVal value As String)
            M_Main._JRemotePath = value
        End Set
    End Property
    ''' <summary>
    ''' Same pass-through to M_Main._JIdUtiliza; setting it on one instance changes it for all of
    ''' them.
    ''' </summary>
    Public Property JIdUtiliza() As Long
        Get
            Return M_Main._JIdUtiliza
        End Get
        Set(ByVal value As Long)
            M_Main._JIdUtiliza = value
        End Set
    End Property
#Region "Ficheiro XML"

    ''' <summary>
    ''' Creates ElementName with ElementData as its text, appends it to ParentXmlElement and returns
    ''' it so callers can nest children under it. An element is made only when the name is non-empty
    ''' and either the field is mandatory or the data is non-empty. VB string comparison treats
    ''' Nothing like "", so a Nothing value counts as empty. A mandatory empty field therefore
    ''' yields an empty element, while an optional empty one is skipped and Nothing is returned.
    ''' </summary>
    Private Function Add_XmlElement(ByVal DocXml As XmlDocument, ByRef ParentXmlElement As XmlElement, ByVal ElementName As String, ByVal ElementData As String, ByVal MandatoryField As Boolean) As XmlElement
        Try
            Add_XmlElement = Nothing
            ' Example: ("Fax", "", False) adds nothing; ("City", "", True) adds an empty City
            ' element. Non-string arguments such as 0 or an Integer Period arrive converted to
            ' text like "0", which is never empty.
            If ElementName <> vbNullString AndAlso (MandatoryField Or ElementData <> vbNullString) Then
                Add_XmlElement = DocXml.CreateElement(ElementName)
                Add_XmlElement.InnerText = ElementData
                ParentXmlElement.AppendChild(Add_XmlElement)
            End If
        Catch ex As Exception
            WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.Erro, False)
            Add_XmlElement = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Writes the Header element and its children in a fixed order, with CompanyAddress nested
    ''' right after BusinessName. Add_XmlElement catches its own errors, so a single failing field
    ''' does not make this method return False.
    ''' </summary>
    Private Function Go_Memory2Xml_Header(ByRef DocXML As XmlDocument, ByRef Root As XmlElement) As Boolean
        Try
            ' The result stays False only when an exception reaches the Catch below.
            Go_Memory2Xml_Header = False
            Dim Header As XmlElement = Add_XmlElement(DocXML, Root, "Header", "", True)
            Dim tag As XmlElement

            ' Mandatory fields (last argument True) always produce an element, possibly empty; the
            ' optional ones (HeaderComment, Telephone, Fax, Email, WebSite) are left out when
            ' blank. Output order follows call order, so a new field must be inserted where it
            ' belongs in the element sequence.
            With SAFTPT.Header
                Add_XmlElement(DocXML, Header, "AuditFileVersion", .AuditFileVersion, True)
                Add_XmlElement(DocXML, Header, "CompanyID", .CompanyID, True)
                Add_XmlElement(DocXML, Header, "TaxRegistrationNumber", .TaxRegistrationNumber, True)
                Add_XmlElement(DocXML, Header, "TaxAccountingBasis", .TaxAccountingBasis, True)
                Add_XmlElement(DocXML, Header, "CompanyName", .CompanyName, True)
                Add_XmlElement(DocXML, Header, "BusinessName", .BusinessName, True)

                ' CompanyAddress is always written; inside it BuildingNumber, StreetName and
                ' Region are optional and the other four are mandatory.
                tag = Add_XmlElement(DocXML, Header, "CompanyAddress", "", True)
                Add_XmlElement(DocXML, tag, "BuildingNumber", .CompanyAddress.BuildingNumber, False)
                Add_XmlElement(DocXML, tag, "StreetName", .CompanyAddress.StreetName, False)
                Add_XmlElement(DocXML, tag, "AddressDetail", .CompanyAddress.AddressDetail, True)
                Add_XmlElement(DocXML, tag, "City", .CompanyAddress.City, True)
                Add_XmlElement(DocXML, tag, "PostalCode", .CompanyAddress.PostalCode, True)
                Add_XmlElement(DocXML, tag, "Region", .CompanyAddress.Region, False)
                Add_XmlElement(DocXML, tag, "Country", .CompanyAddress.Country, True)

                Add_XmlElement(DocXML, Header, "FiscalYear", .FiscalYear, True)
                Add_XmlElement(DocXML, Header, "StartDate", .StartDate, True)
                Add_XmlElement(DocXML, Header, "EndDate", .EndDate, True)
                Add_XmlElement(DocXML, Header, "CurrencyCode", .CurrencyCode, True)
                Add_XmlElement(DocXML, Header, "DateCreated", .DateCreated, True)
                Add_XmlElement(DocXML, Header, "TaxEntity", .TaxEntity, True)
                Add_XmlElement(DocXML, Header, "ProductCompanyTaxID", .ProductCompanyTaxID, True)
                Add_XmlElement(DocXML, Header, "SoftwareCertificateNumber", .SoftwareCertificateNumber, True)
                Add_XmlElement(DocXML, Header, "ProductID", .ProductID, True)
                Add_XmlElement(DocXML, Header, "ProductVersion", .ProductVersion, True)
                Add_XmlElement(DocXML, Header, "HeaderComment", .HeaderComment, False)
                Add_XmlElement(DocXML, Header, "Telephone", .Telephone, False)
                Add_XmlElement(DocXML, Header, "Fax", .Fax, False)
                Add_XmlElement(DocXML, Header, "Email", .Email, False)
                Add_XmlElement(DocXML, Header, "WebSite", .WebSite, False)
            End With
            Go_Memory2Xml_Header = True
        Catch ex As Exception
            WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.Erro, False)
        End Try
    End Function

    ''' <summary>
    ''' Appends one Customer element per entry of SAFTPT.MasterFiles.Customer, directly under the
    ''' MasterFiles element passed as Root. A Nothing array writes nothing and still returns True.
    ''' </summary>
    Private Function Go_Memory2Xml_MasterFiles_Customer(ByRef DocXML As XmlDocument, ByRef Root As XmlElement) As Boolean
        Try
            Go_Memory2Xml_MasterFiles_Customer = False

            If SAFTPT.MasterFiles.Customer IsNot Nothing Then
                Dim Customer As XmlElement
                Dim ContaCustomer As Long, Tag As XmlElement
                ' UBound gives the last index, so an array dimensioned (2) yields three customers,
                ' indices 0 to 2.
                For ContaCustomer = 0 To UBound(SAFTPT.MasterFiles.Customer)
                    With SAFTPT.MasterFiles.Customer(ContaCustomer)
                        Customer = Add_XmlElement(DocXML, Root, "Customer", "", True)

                        Add_XmlElement(DocXML, Customer, "CustomerID", .CustomerID, True)
                        Add_XmlElement(DocXML, Customer, "AccountID", .AccountID, True)
                        Add_XmlElement(DocXML, Customer, "CustomerTaxID", .CustomerTaxID, True)
                        Add_XmlElement(DocXML, Customer, "CompanyName", .CompanyName, True)
                        Add_XmlElement(DocXML, Customer, "Contact", .Contact, False)

                        ' BillingAddress is written for every customer. When all its fields are
                        ' blank, AddressDetail, City, PostalCode and Country still appear as empty
                        ' elements.
                        Tag = Add_XmlElement(DocXML, Customer, "BillingAddress", "", True)
                        Add_XmlElement(DocXML, Tag, "BuildingNumber", .BillingAddress.BuildingNumber, False)
                        Add_XmlElement(DocXML, Tag, "StreetName", .BillingAddress.StreetName, False)
                        Add_XmlElement(DocXML, Tag, "AddressDetail", .BillingAddress.AddressDetail, True)
                        Add_XmlElement(DocXML, Tag, "City", .BillingAddress.City, True)
                        Add_XmlElement(DocXML, Tag, "PostalCode", .BillingAddress.PostalCode, True)
                        Add_XmlElement(DocXML, Tag, "Region", .BillingAddress.Region, False)
                        Add_XmlElement(DocXML, Tag, "Country", .BillingAddress.Country, True)

                        ' ShipToAddress is optional: it is written only when at least one of its
                        ' seven fields is non-empty, with Nothing counting as empty.
                        If (.ShipToAddress.BuildingNumber <> vbNullString Or .ShipToAddress.StreetName <> vbNullString Or .ShipToAddress.AddressDetail <> vbNullString _
                            Or .ShipToAddress.City <> vbNullString Or .ShipToAddress.PostalCode <> vbNullString Or .ShipToAddress.Region <> vbNullString Or .ShipToAddress.Country <> vbNullString) Then
                            Tag = Add_XmlElement(DocXML, Customer, "ShipToAddress", "", True)
                            Add_XmlElement(DocXML, Tag, "BuildingNumber", .ShipToAddress.BuildingNumber, False)
                            Add_XmlElement(DocXML, Tag, "StreetName", .ShipToAddress.StreetName, False)
                            Add_XmlElement(DocXML, Tag, "AddressDetail", .ShipToAddress.AddressDetail, True)
                            Add_XmlElement(DocXML, Tag, "City", .ShipToAddress.City, True)
                            Add_XmlElement(DocXML, Tag, "PostalCode", .ShipToAddress.PostalCode, True)
                            Add_XmlElement(DocXML, Tag, "Region", .ShipToAddress.Region, False)
                            Add_XmlElement(DocXML, Tag, "Country", .ShipToAddress.Country, True)
                        End If

                        ' Contact details and SelfBillingIndicator are optional and are left out
                        ' when blank.
                        Add_XmlElement(DocXML, Customer, "Telephone", .Telephone, False)
                        Add_XmlElement(DocXML, Customer, "Fax", .Fax, False)
                        Add_XmlElement(DocXML, Customer, "Email", .Email, False)
                        Add_XmlElement(DocXML, Customer, "Website", .Website, False)
                        Add_XmlElement(DocXML, Customer, "SelfBillingIndicator", .SelfBillingIndicator, False)
                    End With
                Next
            End If
            Go_Memory2Xml_MasterFiles_Customer = True
        Catch ex As Exception
            WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.Erro, False)
        End Try
    End Function

    ''' <summary>
    ''' Appends one Product element per entry of SAFTPT.MasterFiles.Product. All five children are
    ''' mandatory, so blank values become empty elements rather than being left out. A Nothing array
    ''' writes nothing and returns True.
    ''' </summary>
    Private Function Go_Memory2Xml_MasterFiles_Product(ByRef DocXML As XmlDocument, ByRef Root As XmlElement) As Boolean
        Try
            Go_Memory2Xml_MasterFiles_Product = False

            If SAFTPT.MasterFiles.Product IsNot Nothing Then
                Dim Tag As XmlElement
                Dim ContaProduct As Long
                For ContaProduct = 0 To UBound(SAFTPT.MasterFiles.Product)
                    With SAFTPT.MasterFiles.Product(ContaProduct)
                        Tag = Add_XmlElement(DocXML, Root, "Product", "", True)

                        Add_XmlElement(DocXML, Tag, "ProductType", .ProductType, True)
                        Add_XmlElement(DocXML, Tag, "ProductCode", .ProductCode, True)
                        Add_XmlElement(DocXML, Tag, "ProductGroup", .ProductGroup, True)
                        Add_XmlElement(DocXML, Tag, "ProductDescription", .ProductDescription, True)
                        Add_XmlElement(DocXML, Tag, "ProductNumberCode", .ProductNumberCode, True)
                    End With
                Next
            End If
            Go_Memory2Xml_MasterFiles_Product = True
        Catch ex As Exception
            WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.Erro, False)
        End Try
    End Function

    ''' <summary>
    ''' Writes a single TaxTable whose TaxTableEntry children are grouped by TaxCountryRegion, with
    ''' the groups ordered by the first appearance of each region. The first pass collects distinct
    ''' regions into arTaxCountryRegion. The second pass takes each region in turn, scans all
    ''' entries and writes the matching ones. Example: entries with regions PT, PT-AC, PT give
    ''' arTaxCountryRegion = {PT, PT-AC}, so the output order is entry 0, entry 2, entry 1.
    ''' </summary>
    Private Function Go_Memory2Xml_MasterFiles_TaxTable(ByRef DocXML As XmlDocument, ByRef Root As XmlElement) As Boolean
        Try
            Dim Tax As XmlElement, Tag As XmlElement
            Dim arTaxCountryRegion(0) As String
            ' Holds the count of distinct regions found so far; -1 means none yet. While it is -1
            ' the search loop below runs from 0 to -2 and does nothing, so the first entry always
            ' adds a region.
            Dim CompArTaxCountryRegion As Long = -1

            If SAFTPT.MasterFiles.TaxTable.TaxTableEntry IsNot Nothing Then
                Dim ContaTaxTableEntry As Long, ContaTaxCountryRegion As Long, ContaRegion As Long
                Dim flg_Ok As Boolean
                For ContaTaxTableEntry = 0 To UBound(SAFTPT.MasterFiles.TaxTable.TaxTableEntry)
                    flg_Ok = False
                    ' Linear search of the regions already collected, using the = string
                    ' comparison; values must be spelled identically to fall into one group.
                    For ContaTaxCountryRegion = 0 To CompArTaxCountryRegion - 1
                        With SAFTPT.MasterFiles.TaxTable.TaxTableEntry(ContaTaxTableEntry)
                            If arTaxCountryRegion(ContaTaxCountryRegion) = .TaxCountryRegion Then
                                flg_Ok = True
                                Exit For
                            End If
                        End With
                    Next
                    If Not flg_Ok Then
                        ' The count moves from -1 straight to 1 and is otherwise incremented, so
                        ' after n distinct regions it equals n and the array's last index is n -
                        ' 1.
                        If CompArTaxCountryRegion = -1 Then
                            CompArTaxCountryRegion = 1
                        Else
                            CompArTaxCountryRegion = CompArTaxCountryRegion + 1
                        End If

                        ' ReDim Preserve keeps the earlier regions while adding one slot, and the
                        ' new region goes into that last slot.
                        ReDim Preserve arTaxCountryRegion(CompArTaxCountryRegion - 1)
                        arTaxCountryRegion(CompArTaxCountryRegion - 1) = SAFTPT.MasterFiles.TaxTable.TaxTableEntry(ContaTaxTableEntry).TaxCountryRegion
                    End If
                Next

                ' From here the result is False until the writing loop completes. If the entry
                ' array is Nothing, the whole block is skipped and the method returns True without
                ' a TaxTable element.
                Go_Memory2Xml_MasterFiles_TaxTable = False
                If SAFTPT.MasterFiles.TaxTable.TaxTableEntry IsNot Nothing Then
                    Tax = Add_XmlElement(DocXML, Root, "TaxTable", "", True)

                    ' The nested loops make regions × entries comparisons. Each entry matches
                    ' exactly one collected region, so every entry is written once.
                    For ContaRegion = 0 To CompArTaxCountryRegion - 1
                        For ContaTaxTableEntry = 0 To UBound(SAFTPT.MasterFiles.TaxTable.TaxTableEntry)
                            With SAFTPT.MasterFiles.TaxTable.TaxTableEntry(ContaTaxTableEntry)
                                If .TaxCountryRegion = arTaxCountryRegion(ContaRegion) Then
                                    Tag = Add_XmlElement(DocXML, Tax, "TaxTableEntry", "", True)
                                    Add_XmlElement(DocXML, Tag, "TaxType", .TaxType, True)
                                    Add_XmlElement(DocXML, Tag, "TaxCountryRegion", .TaxCountryRegion, True)
                                    Add_XmlElement(DocXML, Tag, "TaxCode", .TaxCode, True)
                                    Add_XmlElement(DocXML, Tag, "Description", .Description, True)
                                    Add_XmlElement(DocXML, Tag, "TaxPercentage", .TaxPercentage, True)
                                End If
                            End With
                        Next
                    Next
                End If
            End If
            Go_Memory2Xml_MasterFiles_TaxTable = True
        Catch ex As Exception
            WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.Erro, False)
        End Try
    End Function

    ''' <summary>
    ''' Creates MasterFiles under Root and fills it with customers, products and the tax table, in
    ''' that order. Unlike Go_Memory2Xml_SourceDocuments, all three writers run even if an earlier
    ''' one fails. Any False makes this result False, which stops Go_Memory2XmlFile before
    ''' SourceDocuments.
    ''' </summary>
    Private Function Go_Memory2Xml_MasterFiles(ByRef DocXML As XmlDocument, ByRef Root As XmlElement) As Boolean
        Try
            Go_Memory2Xml_MasterFiles = False
            Dim Tag As XmlElement
            Dim flg_Erro As Boolean

            flg_Erro = False

            ' CreateElement is called directly, so MasterFiles is appended even when all three
            ' arrays are Nothing.
            Tag = DocXML.CreateElement("MasterFiles")
            Root.AppendChild(Tag)

            With SAFTPT
                'Clientes
                If Go_Memory2Xml_MasterFiles_Customer(DocXML, Tag) = False Then
                    flg_Erro = True
                End If

                'Produto/Serviços
                If Go_Memory2Xml_MasterFiles_Product(DocXML, Tag) = False Then
                    flg_Erro = True
                End If

                'Tabela de impostos
                If Go_Memory2Xml_MasterFiles_TaxTable(DocXML, Tag) = False Then
                    flg_Erro = True
                End If
            End With

            ' The result is True only when none of the three writers reported False.
            Go_Memory2Xml_MasterFiles = True
            If flg_Erro Then
                Go_Memory2Xml_MasterFiles = False
            End If
        Catch ex As Exception
            WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.Erro, False)
        End Try
    End Function

    ''' <summary>
    ''' Appends one Line element per line of the invoice at index IdxInvoice, as children of the
    ''' Invoice element passed as Root. The result is False if the References helper fails for any
    ''' line, or if an exception reaches the Catch.
    ''' </summary>
    Private Function Go_Memory2Xml_SourceDocuments_SalesInvoices_Invoice_Line(ByRef DocXML As XmlDocument, ByRef Root As XmlElement, ByVal IdxInvoice As Long) As Boolean
        Try
            Go_Memory2Xml_SourceDocuments_SalesInvoices_Invoice_Line = False
            Dim Linha As XmlElement, Header As XmlElement, Tax As XmlElement
            Dim ContaLine As Long
            Dim flg_Erro As Boolean

            flg_Erro = False

            ' IdxInvoice must be a valid index into SAFTPT.SourceDocuments.SalesInvoices.Invoice;
            ' the caller passes its own loop counter.
            If SAFTPT.SourceDocuments.SalesInvoices.Invoice(IdxInvoice).Line IsNot Nothing Then
                For ContaLine = 0 To UBound(SAFTPT.SourceDocuments.SalesInvoices.Invoice(IdxInvoice).Line)
                    With SAFTPT.SourceDocuments.SalesInvoices.Invoice(IdxInvoice)
                        Linha = Add_XmlElement(DocXML, Root, "Line", "", True)
                        Add_XmlElement(DocXML, Linha, "LineNumber", .Line(ContaLine).LineNumber, True)
                        ' OrderReferences is written only when OriginatingON or OrderDate is set,
                        ' and each of its children is then optional.
                        If (.Line(ContaLine).OrderReferences.OriginatingON <> vbNullString Or .Line(ContaLine).OrderReferences.OrderDate <> vbNullString) Then
                            Header = Add_XmlElement(DocXML, Linha, "OrderReferences", "", True)
                            Add_XmlElement(DocXML, Header, "OriginatingON", .Line(ContaLine).OrderReferences.OriginatingON, False)
                            Add_XmlElement(DocXML, Header, "OrderDate", .Line(ContaLine).OrderReferences.OrderDate, False)
                        End If
                        Add_XmlElement(DocXML, Linha, "ProductCode", .Line(ContaLine).ProductCode, True)
                        Add_XmlElement(DocXML, Linha, "ProductDescription", .Line(ContaLine).ProductDescription, True)
                        Add_XmlElement(DocXML, Linha, "Quantity", .Line(ContaLine).Quantity, True)
                        Add_XmlElement(DocXML, Linha, "UnitOfMeasure", .Line(ContaLine).UnitOfMeasure, True)
                        Add_XmlElement(DocXML, Linha, "UnitPrice", .Line(ContaLine).UnitPrice, True)
                        Add_XmlElement(DocXML, Linha, "TaxPointDate", .Line(ContaLine).TaxPointDate, True)

                        ' References sit between TaxPointDate and Description, so this call must
                        ' stay here to keep the element order.
                        If Go_Memory2Xml_SourceDocuments_SalesInvoices_Invoice_Line_References(DocXML, Linha, IdxInvoice, ContaLine) = False Then
                            flg_Erro = True
                        End If
                        Add_XmlElement(DocXML, Linha, "Description", .Line(ContaLine).Description, True)

                        ' Before debit or credit is chosen, each amount is tested after stripping
                        ' dots, commas and spaces, which accepts both "1.234,50" and "1,234.50". A
                        ' value that is still not numeric, including an empty one, is replaced
                        ' with 0 so the CDbl below does not raise.
                        If Not IsNumeric(Replace(Replace(Replace(.Line(ContaLine).DebitAmount, ".", ""), ",", ""), " ", "")) Then .Line(ContaLine).DebitAmount = 0
                        If Not IsNumeric(Replace(Replace(Replace(.Line(ContaLine).CreditAmount, ".", ""), ",", ""), " ", "")) Then .Line(ContaLine).CreditAmount = 0

                        ' Only one of DebitAmount and CreditAmount is written. DebitAmount
                        ' "1.234,50" becomes "123450" for the test, is above 0, and is written
                        ' with its original text "1.234,50". DebitAmount "0,00" becomes "000",
                        ' equals 0, so CreditAmount is written instead, even when it is "0". A
                        ' negative debit such as "-5" also falls to the credit branch.
                        If CDbl(Replace(Replace(Replace(.Line(ContaLine).DebitAmount, ".", ""), ",", ""), " ", "")) > 0 Then
                            Add_XmlElement(DocXML, Linha, "DebitAmount", .Line(ContaLine).DebitAmount, False)
                        Else
                            Add_XmlElement(DocXML, Linha, "CreditAmount", .Line(ContaLine).CreditAmount, False)
                        End If

                        ' Tax is always written; inside it TaxType, TaxCountryRegion and TaxCode
                        ' are optional and TaxPercentage is mandatory.
                        Tax = Add_XmlElement(DocXML, Linha, "Tax", "", True)
                        Add_XmlElement(DocXML, Tax, "TaxType", .Line(ContaLine).Tax.TaxType, False)
                        Add_XmlElement(DocXML, Tax, "TaxCountryRegion", .Line(ContaLine).Tax.TaxCountryRegion, False)
                        Add_XmlElement(DocXML, Tax, "TaxCode", .Line(ContaLine).Tax.TaxCode, False)
                        Add_XmlElement(DocXML, Tax, "TaxPercentage", .Line(ContaLine).Tax.TaxPercentage, True)

                        ' Exemption elements appear only when TaxExemptionCode is non-blank after
                        ' Trim. The reason comes before the code and is cut to its first 60
                        ' characters by Left.
                        If Trim(.Line(ContaLine).TaxExemptionCode) <> vbNullString Then
                            Add_XmlElement(DocXML, Linha, "TaxExemptionReason", Left(.Line(ContaLine).TaxExemptionReason, 60), True)
                            Add_XmlElement(DocXML, Linha, "TaxExemptionCode", .Line(ContaLine).TaxExemptionCode, True)
                        End If

                        ' SettlementAmount is written only when non-empty, but then as mandatory,
                        ' so any non-empty value, "0" included, appears.
                        If .Line(ContaLine).SettlementAmount <> vbNullString Then
                            Add_XmlElement(DocXML, Linha, "SettlementAmount", .Line(ContaLine).SettlementAmount, True)
                        End If
                    End With
                Next
            End If

            ' Success requires the loop to finish and every References call to return True.
            Go_Memory2Xml_SourceDocuments_SalesInvoices_Invoice_Line = True
            If flg_Erro Then Go_Memory2Xml_SourceDocuments_SalesInvoices_Invoice_Line = False
        Catch ex As Exception
            WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.Erro, False)
        End Try
    End Function
    ''' <summary>
    ''' One References element (Reference, and Reason when set) per credit-note reference of the
    ''' invoice line; a line without them gets none.
    ''' </summary>
    Private Function Go_Memory2Xml_SourceDocuments_SalesInvoices_Invoice_Line_References(ByRef DocXML As XmlDocument, ByRef Root As XmlElement, ByVal IdxInvoice As Long, ByVal IdxLine As Long) As Boolean
        Try
            Go_Memory2Xml_SourceDocuments_SalesInvoices_Invoice_Line_References = False
            Dim Tag As XmlElement
            ' IdxInvoice and IdxLine must both be valid indices; otherwise this access raises and
            ' the Catch leaves the result False.
            With SAFTPT.SourceDocuments.SalesInvoices.Invoice(IdxInvoice).Line(IdxLine).References
                If .CreditNote IsNot Nothing Then
                    ' Each credit-note entry gets its own References element, so two entries
                    ' produce two sibling References elements under the line.
                    For ContaRef As Long = 0 To UBound(.CreditNote)
                        Tag = Add_XmlElement(DocXML, Root, "References", "", True)
                        Add_XmlElement(DocXML, Tag, "Reference", .CreditNote(ContaRef).Reference, True)
                        Add_XmlElement(DocXML, Tag, "Reason", .CreditNote(ContaRef).Reason, False)
                    Next
                End If
            End With
            Go_Memory2Xml_SourceDocuments_SalesInvoices_Invoice_Line_References = True
        Catch ex As Exception
            WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.Erro, False)
        End Try
    End Function

    ''' <summary>
    ''' Writes one Invoice element per entry of SAFTPT.SourceDocuments.SalesInvoices.Invoice under
    ''' the SalesInvoices element. Each gets header fields, optional ShipTo and ShipFrom, its lines
    ''' through the Line writer, then DocumentTotals. A failed Line writer makes the result False,
    ''' but the remaining invoices are still written.
    ''' </summary>
    Private Function Go_Memory2Xml_SourceDocuments_SalesInvoices_Invoice(ByRef DocXML As XmlDocument, ByRef Root As XmlElement) As Boolean
        Try
            Go_Memory2Xml_SourceDocuments_SalesInvoices_Invoice = False
            Dim Invoice As XmlElement, Tag As XmlElement, Header As XmlElement, Address As XmlElement, DocumentTotals As XmlElement, Currency As XmlElement, Settlement As XmlElement
            Dim ContaInvoice As Long
            Dim flg_Erro As Boolean

            flg_Erro = False

            If SAFTPT.SourceDocuments.SalesInvoices.Invoice IsNot Nothing Then
                For ContaInvoice = 0 To UBound(SAFTPT.SourceDocuments.SalesInvoices.Invoice)
                    With SAFTPT.SourceDocuments.SalesInvoices.Invoice(ContaInvoice)
                        Invoice = Add_XmlElement(DocXML, Root, "Invoice", "", True)
                        Add_XmlElement(DocXML, Invoice, "InvoiceNo", .InvoiceNo, True)
                        Add_XmlElement(DocXML, Invoice, "ATCUD", .ATCUD, True)

                        ' DocumentStatus receives InvoiceStatus and its date, then Reason only
                        ' when the status is exactly "A", then SourceID and SourceBilling. The
                        ' test compares the raw string, so " A" does not add Reason.
                        Tag = Add_XmlElement(DocXML, Invoice, "DocumentStatus", "", True)
                        Add_XmlElement(DocXML, Tag, "InvoiceStatus", .DocumentStatus.InvoiceStatus, True)
                        Add_XmlElement(DocXML, Tag, "InvoiceStatusDate", .DocumentStatus.InvoiceStatusDate, True)

                        If .DocumentStatus.InvoiceStatus = "A" Then
                            Add_XmlElement(DocXML, Tag, "Reason", .DocumentStatus.Reason, True)
                        End If

                        Add_XmlElement(DocXML, Tag, "SourceID", .DocumentStatus.SourceID, True)
                        Add_XmlElement(DocXML, Tag, "SourceBilling", .DocumentStatus.SourceBilling, True)

                        Add_XmlElement(DocXML, Invoice, "Hash", .Hash, True)
                        Add_XmlElement(DocXML, Invoice, "HashControl", .HashControl, True)
                        Add_XmlElement(DocXML, Invoice, "Period", .Period, True)
                        Add_XmlElement(DocXML, Invoice, "InvoiceDate", .InvoiceDate, True)
                        Add_XmlElement(DocXML, Invoice, "InvoiceType", .InvoiceType, True)

                        ' SpecialRegimes is always written. SelfBillingIndicator and
                        ' ThirdPartiesBillingIndicator are fixed at "0" whatever the invoice
                        ' holds, and CashVATSchemeIndicator comes from the invoice's RIC field.
                        Tag = Add_XmlElement(DocXML, Invoice, "SpecialRegimes", "", True)
                        Add_XmlElement(DocXML, Tag, "SelfBillingIndicator", 0, True)
                        Add_XmlElement(DocXML, Tag, "CashVATSchemeIndicator", .RIC, True)
                        Add_XmlElement(DocXML, Tag, "ThirdPartiesBillingIndicator", 0, True)

                        Add_XmlElement(DocXML, Invoice, "SourceID", .SourceID, True)
                        ' EACCode is not taken from the invoice: every invoice gets
                        ' SAFTPT.Header.CAE.
                        Add_XmlElement(DocXML, Invoice, "EACCode", SAFTPT.Header.CAE, True)
                        Add_XmlElement(DocXML, Invoice, "SystemEntryDate", .SystemEntryDate, True)
                        Add_XmlElement(DocXML, Invoice, "TransactionID", .TransactionID, False)
                        Add_XmlElement(DocXML, Invoice, "CustomerID", .CustomerID, True)

                        ' ShipTo is written only when DeliveryID or DeliveryDate is set. An
                        ' address alone does not create it, because the address test sits inside
                        ' this block.
                        If (.ShipTo.DeliveryID <> vbNullString Or .ShipTo.DeliveryDate <> vbNullString) Then
                            Header = Add_XmlElement(DocXML, Invoice, "ShipTo", "", True)
                            Add_XmlElement(DocXML, Header, "DeliveryID", .ShipTo.DeliveryID, False)
                            Add_XmlElement(DocXML, Header, "DeliveryDate", .ShipTo.DeliveryDate, False)

                            ' Address follows the same rule as a customer's ShipToAddress: it is
                            ' present when any of its fields is non-empty, and AddressDetail,
                            ' City, PostalCode and Country are then mandatory.
                            If (.ShipTo.Address.BuildingNumber <> vbNullString Or .ShipTo.Address.StreetName <> vbNullString Or .ShipTo.Address.AddressDetail <> vbNullString _
                                Or .ShipTo.Address.City <> vbNullString Or .ShipTo.Address.PostalCode <> vbNullString Or .ShipTo.Address.Region <> vbNullString Or .ShipTo.Address.Country <> vbNullString) Then
                                Address = Add_XmlElement(DocXML, Header, "Address", "", True)
                                Add_XmlElement(DocXML, Address, "BuildingNumber", .ShipTo.Address.BuildingNumber, False)
                                Add_XmlElement(DocXML, Address, "StreetName", .ShipTo.Address.StreetName, False)
                                Add_XmlElement(DocXML, Address, "AddressDetail", .ShipTo.Address.AddressDetail, True)
                                Add_XmlElement(DocXML, Address, "City", .ShipTo.Address.City, True)
                                Add_XmlElement(DocXML, Address, "PostalCode", .ShipTo.Address.PostalCode, True)
                                Add_XmlElement(DocXML, Address, "Region", .ShipTo.Address.Region, False)
                                Add_XmlElement(DocXML, Address, "Country", .ShipTo.Address.Country, True)
                            End If
                        End If

                        ' ShipFrom mirrors ShipTo: DeliveryID or DeliveryDate must be set for the
                        ' block, including its address, to appear.
                        If (.ShipFrom.DeliveryID <> vbNullString Or .ShipFrom.DeliveryDate <> vbNullString) Then
                            Header = Add_XmlElement(DocXML, Invoice, "ShipFrom", "", True)
                            Add_XmlElement(DocXML, Header, "DeliveryID", .ShipFrom.DeliveryID, False)
                            Add_XmlElement(DocXML, Header, "DeliveryDate", .ShipFrom.DeliveryDate, False)

                            If (.ShipFrom.Address.BuildingNumber <> vbNullString Or .ShipFrom.Address.StreetName <> vbNullString Or .ShipFrom.Address.AddressDetail <> vbNullString _
                                Or .ShipFrom.Address.City <> vbNullString Or .ShipFrom.Address.PostalCode <> vbNullString Or .ShipFrom.Address.Region <> vbNullString Or .ShipFrom.Address.Country <> vbNullString) Then
                                Address = Add_XmlElement(DocXML, Header, "Address", "", True)
                                Add_XmlElement(DocXML, Address, "BuildingNumber", .ShipFrom.Address.BuildingNumber, False)
                                Add_XmlElement(DocXML, Address, "StreetName", .ShipFrom.Address.StreetName, False)
                                Add_XmlElement(DocXML, Address, "AddressDetail", .ShipFrom.Address.AddressDetail, True)
                                Add_XmlElement(DocXML, Address, "City", .ShipFrom.Address.City, True)
                                Add_XmlElement(DocXML, Address, "PostalCode", .ShipFrom.Address.PostalCode, True)
                                Add_XmlElement(DocXML, Address, "Region", .ShipFrom.Address.Region, False)
                                Add_XmlElement(DocXML, Address, "Country", .ShipFrom.Address.Country, True)
                            End If
                        End If


                        ' Lines must be written before DocumentTotals so that the Line elements
                        ' precede it; ContaInvoice tells the Line writer which invoice to read.
                        If Go_Memory2Xml_SourceDocuments_SalesInvoices_Invoice_Line(DocXML, Invoice, ContaInvoice) = False Then
                            flg_Erro = True
                        End If

                        DocumentTotals = Add_XmlElement(DocXML, Invoice, "DocumentTotals", "", True)
                        Add_XmlElement(DocXML, DocumentTotals, "TaxPayable", .DocumentTotals.TaxPayable, True)
                        Add_XmlElement(DocXML, DocumentTotals, "NetTotal", .DocumentTotals.NetTotal, True)
                        Add_XmlElement(DocXML, DocumentTotals, "GrossTotal", .DocumentTotals.GrossTotal, True)
                        ' Currency appears when any of its three fields is set, and
                        ' CurrencyDebitAmount takes precedence over CurrencyCreditAmount. Val
                        ' reads only a leading number with "." as the decimal point, so "12,50"
                        ' counts as 12 and "0,50" as 0. Example: debit "0,50" with credit "3"
                        ' writes CurrencyCreditAmount "3". If neither amount reads above 0, only
                        ' CurrencyCode is written.
                        If (.DocumentTotals.Currency.CurrencyCode <> vbNullString Or .DocumentTotals.Currency.CurrencyDebitAmount <> vbNullString Or .DocumentTotals.Currency.CurrencyCreditAmount <> vbNullString) Then
                            Currency = Add_XmlElement(DocXML, DocumentTotals, "Currency", "", True)
                            Add_XmlElement(DocXML, Currency, "CurrencyCode", .DocumentTotals.Currency.CurrencyCode, False)
                            If Val(.DocumentTotals.Currency.CurrencyDebitAmount) > 0 Then
                                Add_XmlElement(DocXML, Currency, "CurrencyDebitAmount", .DocumentTotals.Currency.CurrencyDebitAmount, False)
                            ElseIf Val(.DocumentTotals.Currency.CurrencyCreditAmount) > 0 Then
                                Add_XmlElement(DocXML, Currency, "CurrencyCreditAmount", .DocumentTotals.Currency.CurrencyCreditAmount, False)
                            End If
                        End If

                        ' Settlement appears when any of its four fields is set; each child is
                        ' then optional, so blank ones are left out.
                        If (.DocumentTotals.Settlement.SettlementDiscount <> vbNullString Or .DocumentTotals.Settlement.SettlementAmount <> vbNullString Or .DocumentTotals.Settlement.SettlementDate <> vbNullString _
                            Or .DocumentTotals.Settlement.PaymentMechanism <> vbNullString) Then
                            Settlement = Add_XmlElement(DocXML, DocumentTotals, "Settlement", "", True)
                            Add_XmlElement(DocXML, Settlement, "SettlementDiscount", .DocumentTotals.Settlement.SettlementDiscount, False)
                            Add_XmlElement(DocXML, Settlement, "SettlementAmount", .DocumentTotals.Settlement.SettlementAmount, False)
                            Add_XmlElement(DocXML, Settlement, "SettlementDate", .DocumentTotals.Settlement.SettlementDate, False)
                            Add_XmlElement(DocXML, Settlement, "PaymentMechanism", .DocumentTotals.Settlement.PaymentMechanism, False)
                        End If
                    End With
                Next
            End If
            ' True only when the loop ends and every invoice's Line writer returned True.
            Go_Memory2Xml_SourceDocuments_SalesInvoices_Invoice = True
            If flg_Erro Then Go_Memory2Xml_SourceDocuments_SalesInvoices_Invoice = False
        Catch ex As Exception
            WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.Erro, False)
        End Try
    End Function

    ''' <summary>
    ''' Creates SalesInvoices under SourceDocuments, writes its three totals, then the invoices. The
    ''' element and totals are written even when there are no invoices, and the result is that of
    ''' the invoice writer.
    ''' </summary>
    Private Function Go_Memory2Xml_SourceDocuments_SalesInvoices(ByRef DocXML As XmlDocument, ByRef Root As XmlElement) As Boolean
        Try
            Go_Memory2Xml_SourceDocuments_SalesInvoices = False
            Dim Invoice As XmlElement

            Invoice = DocXML.CreateElement("SalesInvoices")
            Root.AppendChild(Invoice)

            With SAFTPT.SourceDocuments.SalesInvoices
                ' NumberOfEntries, TotalDebit and TotalCredit are copied from the structure as
                ' given; they are not recomputed from the invoices here.
                Add_XmlElement(DocXML, Invoice, "NumberOfEntries", .NumberOfEntries, True)
                Add_XmlElement(DocXML, Invoice, "TotalDebit", .TotalDebit, True)
                Add_XmlElement(DocXML, Invoice, "TotalCredit", .TotalCredit, True)

                If Go_Memory2Xml_SourceDocuments_SalesInvoices_Invoice(DocXML, Invoice) Then
                    Go_Memory2Xml_SourceDocuments_SalesInvoices = True
                End If

            End With
        Catch ex As Exception
            WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.Erro, False)
        End Try
    End Function

    ''' <summary>
    ''' Builds the whole document and saves it. The progress bar runs 0..6 and is set to 1 at the
    ''' start, 2 after the root, 3 after Header, 4 after MasterFiles and 6 after SourceDocuments.
    ''' Each section is attempted only if the previous one returned True. A failure therefore leaves
    ''' the bar at the last stage reached and returns "" without writing a file.
    ''' </summary>
    Private Function Go_Memory2XmlFile(ByRef ProgBar As System.Windows.Forms.ProgressBar) As String
        Dim XMLSaftPT As New XmlDocument
        Dim Root As XmlElement
        Dim Document As XmlDeclaration

        ' DocumentElement of a new, empty XmlDocument is Nothing; Root is replaced below by the
        ' created AuditFile element.
        Root = XMLSaftPT.DocumentElement

        Go_Memory2XmlFile = ""

        Try

            ProgBar.Maximum = 6
            ProgBar.Step = 1
            ProgBar.Minimum = 0
            ProgBar.Value = 0

            ProgBar.Value = 1

            ' The declaration names windows-1252 as its encoding; Standalone is set empty so that
            ' no standalone attribute is written.
            Document = XMLSaftPT.CreateXmlDeclaration("1.0", Nothing, Nothing)
            Document.Encoding = "windows-1252"
            Document.Standalone = ""

            Dim Attr As XmlAttribute
            Dim RootElement As XmlElement = XMLSaftPT.DocumentElement
            ' There is no root yet, so RootElement is Nothing, and InsertBefore with a Nothing
            ' reference node appends. The declaration thus becomes the first node, ahead of
            ' AuditFile.
            XMLSaftPT.InsertBefore(Document, RootElement)

            ' AuditFile is created without a namespace URI, and the SAF-T PT 1.04 namespace is
            ' added as an ordinary xmlns attribute. All child elements are likewise created
            ' without a namespace.
            Root = XMLSaftPT.CreateElement("AuditFile")
            Attr = XMLSaftPT.CreateAttribute("xmlns")
            Attr.Value = "urn:OECD:StandardAuditFile-Tax:PT_1.04_01"
            Root.Attributes.Append(Attr)
            XMLSaftPT.AppendChild(Root)

            ProgBar.Value = 2

            If Go_Memory2Xml_Header(XMLSaftPT, Root) Then
                ProgBar.Value = 3
                If Go_Memory2Xml_MasterFiles(XMLSaftPT, Root) Then
                    ProgBar.Value = 4
                    If Go_Memory2Xml_SourceDocuments(XMLSaftPT, Root) Then
                        ProgBar.Value = 6
                        'Chamar função para gravar o ficheiro em disco
                        Go_Memory2XmlFile = Write_XmlFile(XMLSaftPT)
                        ' Write_XmlFile is expected to return the saved path. The result is
                        ' rejected when it is empty or when Dir finds no such file; the user is
                        ' then told that the file was not found on disk, and "" is returned.
                        If Dir(Go_Memory2XmlFile, FileAttribute.ReadOnly Or FileAttribute.Archive) = "" Or Go_Memory2XmlFile = "" Then
                            MsgBox("Ocorreu um erro ao gravar o ficheiro «Ficheiro não detectado no disco»!", MsgBoxStyle.Exclamation, "Atenção")
                            Go_Memory2XmlFile = ""
                        End If
                        ' The saved file is checked against the 1.04 schema, as the 1.03 export checks its own;
                        ' the errors go to LOG\<name>.LOG beside the file.
                        If Go_Memory2XmlFile <> "" AndAlso Dir(PP.ModelosPath & PP.XSDFileName, FileAttribute.Archive Or FileAttribute.ReadOnly) <> "" Then
                            ' The module-level result string is cleared first, so that text left
                            ' from an earlier run cannot be read as new errors.
                            M_ValidateXML.AuxStrXMLvsXSDValidation = ""
                            ValidateIt_XMLXSD(Go_Memory2XmlFile, PP.ModelosPath & PP.XSDFileName)
                            ' A non-empty AuxStrXMLvsXSDValidation after ValidateIt_XMLXSD counts
                            ' as errors. They trigger a warning but do not clear the returned
                            ' path. Example: FileName2Export "SAFT.XML" gives a log named
                            ' SAFT.LOG; Replace matches ".XML" as written, so a name ending in
                            ' ".xml" keeps that ending.
                            If M_ValidateXML.AuxStrXMLvsXSDValidation <> "" Then
                                MsgBox("Foram encontrados erros na validação do ficheiro XML!", MsgBoxStyle.Critical, "Atenção")
                                WriteFile(FilePath2Export & "LOG\" & Replace(FileName2Export, ".XML", ".LOG"), M_ValidateXML.AuxStrXMLvsXSDValidation, True)
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any unexpected exception is logged, and the function returns whatever value it held
            ' at that moment, normally "".
            WriteLog(ex.ToString(), Util.o.Log.clsMain.eLogtype.Erro, False)
        Finally
            Root = Nothing
            Document = Nothing
            XMLSaftPT = Nothing
        End Try
    End Function

#End Region

#Region "Public"

    ''' <summary>
    ''' Public entry point. It loads program properties for the requested version and, if that
    ''' fails, shows an error and returns "". Otherwise it stores the structure and sets the export
    ''' folder and name in M_Main; FilePath2Export and FileName2Export are read again when the
    ''' validation log is written. It then shows the progress form and runs Go_Memory2XmlFile.
    ''' Returns the saved file path or "".
    ''' </summary>
    Public Function Go_SAFTPT2XML(ByRef SAFTPT_Structure As tSAFTPT, ByVal FilePath As String, ByVal FileName As String, _
                                  Optional ByVal sSFATVersion As String = "1.04") As String
        Go_SAFTPT2XML = ""
        Try
            SAFTVersion = sSFATVersion
            If Fill_ProgramProperties_SAFTPT2XML(SAFTVersion) Then
                ' SAFTPT must be set before Go_Memory2XmlFile runs, because every writer reads
                ' this field rather than taking the structure as an argument.
                SAFTPT = SAFTPT_Structure
                M_Main.FilePath2Export = FilePath
                M_Main.FileName2Export = FileName

                'Lança o Form
                M_Main.FormMain = New Form_MainS2X
                M_Main.FormMain.Show()

                'Executar as funções iniciais
                Go_SAFTPT2XML = Go_Memory2XmlFile(M_Main.FormMain.ProgressBar2XML)
            Else
                MsgBox("Erro no carregamento das propriedades de programa", MsgBoxStyle.Critical, "Atenção")
            End If
        Catch ex As Exception
            WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.Erro, False)
        Finally
            ' Finally closes and clears M_Main.FormMain on every path, failures included, so that
            ' the shared reference does not keep a closed form.
            If M_Main.FormMain IsNot Nothing Then
                M_Main.FormMain.Close()
                M_Main.FormMain = Nothing
            End If
        End Try
    End Function

#Region "SourceDocuments"

    ''' <summary>
    ''' Creates SourceDocuments under AuditFile, adds the same xmlns attribute as the root, then
    ''' writes SalesInvoices, WorkingDocuments and Payments in that order. AndAlso stops at the
    ''' first False. A failed SalesInvoices therefore leaves out WorkingDocuments and Payments
    ''' entirely and stops the export.
    ''' </summary>
    Private Function Go_Memory2Xml_SourceDocuments(ByRef DocXML As XmlDocument, ByRef Root As XmlElement) As Boolean
        Try
            Go_Memory2Xml_SourceDocuments = False
            Dim Section As XmlElement
            Dim Attr As XmlAttribute

            Section = DocXML.CreateElement("SourceDocuments")
            Root.AppendChild(Section)

            Attr = DocXML.CreateAttribute("xmlns")
            Attr.Value = "urn:OECD:StandardAuditFile-Tax:PT_1.04_01"
            Section.Attributes.Append(Attr)

            ' The order of the three calls is the order of the sections inside SourceDocuments.
            ' WorkingDocuments is written here even though the structure keeps it at
            ' SAFTPT.WorkingDocuments, outside SourceDocuments.
            If Go_Memory2Xml_SourceDocuments_SalesInvoices(DocXML, Section) AndAlso Go_Memory2Xml_WorkingDocuments(DocXML, Section) AndAlso Go_Memory2Xml_SourceDocuments_Payments(DocXML, Section) Then
                Go_Memory2Xml_SourceDocuments = True
            End If
        Catch ex As Exception
            WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.Erro, False)
        End Try
    End Function

    ''' <summary>
    ''' Writes Payments only when PaymentsNumberOfEntries_X converts to a number above 0; "0"
    ''' returns True with no element. The value must be numeric text: CDbl raises on an empty or
    ''' non-numeric string, the Catch logs it and the result stays False, which stops
    ''' SourceDocuments.
    ''' </summary>
    Private Function Go_Memory2Xml_SourceDocuments_Payments(ByRef DocXML As XmlDocument, ByRef Root As XmlElement) As Boolean
        Try
            Go_Memory2Xml_SourceDocuments_Payments = False

            If CDbl(SAFTPT.SourceDocuments.Payments.PaymentsNumberOfEntries_X) > 0 Then
                Dim Section As XmlElement = DocXML.CreateElement("Payments")
                Root.AppendChild(Section)

                With SAFTPT.SourceDocuments.Payments
                    ' The count and totals are copied as stored, not derived from the Payment
                    ' array.
                    Add_XmlElement(DocXML, Section, "NumberOfEntries", .PaymentsNumberOfEntries_X, True)
                    Add_XmlElement(DocXML, Section, "TotalDebit", .PaymentsTotalDebit, True)
                    Add_XmlElement(DocXML, Section, "TotalCredit", .PaymentsTotalCredit, True)

                    If Go_Memory2Xml_SourceDocuments_Payments_Payment(DocXML, Section) Then
                        Go_Memory2Xml_SourceDocuments_Payments = True
                    End If
                End With
            Else
                Go_Memory2Xml_SourceDocuments_Payments = True
            End If
        Catch ex As Exception
            WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.Erro, False)
        End Try
    End Function

    ''' <summary>
    ''' Writes one Payment element per entry of SAFTPT.SourceDocuments.Payments.Payment. Each gets
    ''' header fields, DocumentStatus, one PaymentMethod, its lines and DocumentTotals, in that
    ''' order. A failing Line writer makes the result False, but the loop continues through the
    ''' remaining payments.
    ''' </summary>
    Private Function Go_Memory2Xml_SourceDocuments_Payments_Payment(ByRef DocXML As XmlDocument, ByRef Root As XmlElement) As Boolean
        Try
            Go_Memory2Xml_SourceDocuments_Payments_Payment = False
            Dim Section As XmlElement, Tag As XmlElement, Tax As XmlElement
            Dim ContaPayment As Long
            Dim flg_Erro As Boolean

            flg_Erro = False

            If SAFTPT.SourceDocuments.Payments.Payment IsNot Nothing Then
                For ContaPayment = 0 To UBound(SAFTPT.SourceDocuments.Payments.Payment)
                    With SAFTPT.SourceDocuments.Payments.Payment(ContaPayment)
                        Section = Add_XmlElement(DocXML, Root, "Payment", "", True)

                        Add_XmlElement(DocXML, Section, "PaymentRefNo", .PaymentRefNo, True)
                        Add_XmlElement(DocXML, Section, "ATCUD", .ATCUD, True)
                        ' Period is an Integer, so it always converts to non-empty text, such as
                        ' "0", and the element always has content.
                        Add_XmlElement(DocXML, Section, "Period", .Period, True)
                        Add_XmlElement(DocXML, Section, "TransactionDate", .TransactionDate, True)
                        Add_XmlElement(DocXML, Section, "PaymentType", .PaymentType, True)
                        Add_XmlElement(DocXML, Section, "Description", .Description, True)
                        Add_XmlElement(DocXML, Section, "SystemID", .SystemID, True)

                        Tag = Add_XmlElement(DocXML, Section, "DocumentStatus", "", True)
                        Add_XmlElement(DocXML, Tag, "PaymentStatus", .DocumentStatus.PaymentStatus, True)
                        Add_XmlElement(DocXML, Tag, "PaymentStatusDate", .DocumentStatus.PaymentStatusDate, True)
                        Add_XmlElement(DocXML, Tag, "SourceID", .DocumentStatus.SourceID, True)
                        Add_XmlElement(DocXML, Tag, "SourcePayment", .DocumentStatus.SourcePayment, True)

                        ' Only one PaymentMethod is written per payment, built from its single
                        ' PaymentMethod structure.
                        Tag = Add_XmlElement(DocXML, Section, "PaymentMethod", "", True)
                        Add_XmlElement(DocXML, Tag, "PaymentMechanism", .PaymentMethod.PaymentMechanism, True)
                        Add_XmlElement(DocXML, Tag, "PaymentAmount", .PaymentMethod.PaymentAmount, True)
                        Add_XmlElement(DocXML, Tag, "PaymentDate", .PaymentMethod.PaymentDate, True)

                        Add_XmlElement(DocXML, Section, "SourceID", .SourceID, True)
                        Add_XmlElement(DocXML, Section, "SystemEntryDate", .SystemEntryDate, True)
                        Add_XmlElement(DocXML, Section, "CustomerID", .CustomerID, True)

                        If Go_Memory2Xml_SourceDocuments_Payments_Payment_Line(DocXML, Section, ContaPayment) = False Then
                            flg_Erro = True
                        End If

                        Tax = Add_XmlElement(DocXML, Section, "DocumentTotals", "", True)
                        Add_XmlElement(DocXML, Tax, "TaxPayable", .DocumentTotals.TaxPayable, True)
                        Add_XmlElement(DocXML, Tax, "NetTotal", .DocumentTotals.NetTotal, True)
                        Add_XmlElement(DocXML, Tax, "GrossTotal", .DocumentTotals.GrossTotal, True)
                    End With
                Next
            End If
            Go_Memory2Xml_SourceDocuments_Payments_Payment = True
            If flg_Erro Then
                Go_Memory2Xml_SourceDocuments_Payments_Payment = False
            End If
        Catch ex As Exception
            WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.Erro, False)
        End Try
    End Function

    ''' <summary>
    ''' Writes one Line element per line of the payment at IdxPayment. Each line gets
    ''' SourceDocumentID, one of DebitAmount or CreditAmount, Tax, and optional exemption elements.
    ''' The result is False only when an exception reaches the Catch.
    ''' </summary>
    Private Function Go_Memory2Xml_SourceDocuments_Payments_Payment_Line(ByRef DocXML As XmlDocument, ByRef Root As XmlElement, ByVal IdxPayment As Long) As Boolean
        Try
            Go_Memory2Xml_SourceDocuments_Payments_Payment_Line = False
            Dim Linha As XmlElement, Tag As XmlElement, Tax As XmlElement
            Dim ContaLine As Long
            Dim flg_Erro As Boolean

            flg_Erro = False

            If SAFTPT.SourceDocuments.Payments.Payment(IdxPayment).Line IsNot Nothing Then
                For ContaLine = 0 To UBound(SAFTPT.SourceDocuments.Payments.Payment(IdxPayment).Line)
                    With SAFTPT.SourceDocuments.Payments.Payment(IdxPayment)
                        Linha = Add_XmlElement(DocXML, Root, "Line", "", True)

                        ' LineNumber is an Integer and is written as its decimal text.
                        Add_XmlElement(DocXML, Linha, "LineNumber", .Line(ContaLine).LineNumber, True)
                        Tag = Add_XmlElement(DocXML, Linha, "SourceDocumentID", "", True)
                        ' OriginatingON is read from the field spelled OriginatinON in
                        ' tPaymentSourceDocument.
                        Add_XmlElement(DocXML, Tag, "OriginatingON", .Line(ContaLine).SourceDocumentID.OriginatinON, True)
                        Add_XmlElement(DocXML, Tag, "InvoiceDate", .Line(ContaLine).SourceDocumentID.InvoiceDate, True)
                        Add_XmlElement(DocXML, Tag, "Description", .Line(ContaLine).SourceDocumentID.Description, True)

                        ' Uses the same stripping as the invoice line, but without the IsNumeric
                        ' guard. PaymentDebitAmount must therefore be numeric once dots, commas
                        ' and spaces are removed; otherwise CDbl raises and the Catch returns
                        ' False. Example: "25,00" becomes "2500" and writes DebitAmount "25,00";
                        ' "0" writes CreditAmount from PaymentCreditAmount.
                        If CDbl(Replace(Replace(Replace(.Line(ContaLine).PaymentDebitAmount, ".", ""), ",", ""), " ", "")) > 0 Then
                            Add_XmlElement(DocXML, Linha, "DebitAmount", .Line(ContaLine).PaymentDebitAmount, False)
                        Else
                            Add_XmlElement(DocXML, Linha, "CreditAmount", .Line(ContaLine).PaymentCreditAmount, False)
                        End If

                        Tax = Add_XmlElement(DocXML, Linha, "Tax", "", True)
                        Add_XmlElement(DocXML, Tax, "TaxType", .Line(ContaLine).Tax.TaxType, False)
                        Add_XmlElement(DocXML, Tax, "TaxCountryRegion", .Line(ContaLine).Tax.TaxCountryRegion, False)
                        Add_XmlElement(DocXML, Tax, "TaxCode", .Line(ContaLine).Tax.TaxCode, False)
                        Add_XmlElement(DocXML, Tax, "TaxPercentage", .Line(ContaLine).Tax.TaxPercentage, True)

                        ' Unlike the invoice line, the exemption code and reason are read from the
                        ' line's Tax structure. They are written only when the code is non-blank,
                        ' with the reason first and cut to 60 characters.
                        If Trim(.Line(ContaLine).Tax.TaxExemptionCode) <> vbNullString Then
                            Add_XmlElement(DocXML, Linha, "TaxExemptionReason", Left(.Line(ContaLine).Tax.TaxExemptionReason, 60), True)
                            Add_XmlElement(DocXML, Linha, "TaxExemptionCode", .Line(ContaLine).Tax.TaxExemptionCode, True)
                        End If
                    End With
                Next
            End If

            Go_Memory2Xml_SourceDocuments_Payments_Payment_Line = True
            If flg_Erro Then Go_Memory2Xml_SourceDocuments_Payments_Payment_Line = False
        Catch ex As Exception
            WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.Erro, False)
        End Try
    End Function


    ''' <summary>
    ''' Writes one Line element per line of the work document at IdxWorkDocument, under its
    ''' WorkDocument element. The result is False when either the References helper or the
    ''' ProductSerialNumber helper fails for any line.
    ''' </summary>
    Private Function Go_Memory2Xml_WorkingDocuments_WorkDocument_Line(ByRef DocXML As XmlDocument, ByRef Root As XmlElement, ByVal IdxWorkDocument As Long) As Boolean
        Try
            Go_Memory2Xml_WorkingDocuments_WorkDocument_Line = False
            Dim Row As XmlElement, Tax As XmlElement
            Dim ContaLine As Long
            Dim flg_Erro As Boolean

            flg_Erro = False

            If SAFTPT.WorkingDocuments.WorkDocument(IdxWorkDocument).Line IsNot Nothing Then
                For ContaLine = 0 To UBound(SAFTPT.WorkingDocuments.WorkDocument(IdxWorkDocument).Line)
                    With SAFTPT.WorkingDocuments.WorkDocument(IdxWorkDocument)
                        Row = Add_XmlElement(DocXML, Root, "Line", "", True)
                        Add_XmlElement(DocXML, Row, "LineNumber", .Line(ContaLine).LineNumber, True)
                        Add_XmlElement(DocXML, Row, "ProductCode", .Line(ContaLine).ProductCode, True)
                        Add_XmlElement(DocXML, Row, "ProductDescription", .Line(ContaLine).ProductDescription, True)
                        Add_XmlElement(DocXML, Row, "Quantity", .Line(ContaLine).Quantity, True)
                        Add_XmlElement(DocXML, Row, "UnitOfMeasure", .Line(ContaLine).UnitOfMeasure, True)
                        Add_XmlElement(DocXML, Row, "UnitPrice", .Line(ContaLine).UnitPrice, True)
                        ' TaxBase is optional and is left out when blank, unlike the mandatory
                        ' quantity and price fields around it.
                        Add_XmlElement(DocXML, Row, "TaxBase", .Line(ContaLine).TaxBase, False)
                        Add_XmlElement(DocXML, Row, "TaxPointDate", .Line(ContaLine).TaxPointDate, True)
                        ' References go between TaxPointDate and Description, and
                        ' ProductSerialNumber right after Description; moving these calls changes
                        ' the element order.
                        If Go_Memory2Xml_WorkingDocuments_WorkDocument_Line_References(DocXML, Row, IdxWorkDocument, ContaLine) = False Then flg_Erro = True
                        Add_XmlElement(DocXML, Row, "Description", .Line(ContaLine).Description, True)
                        If Go_Memory2Xml_WorkingDocuments_WorkDocument_Line_ProductSerialNumber(DocXML, Row, IdxWorkDocument, ContaLine) = False Then flg_Erro = True
                        ' There is no IsNumeric guard here either: DebitAmount must be numeric
                        ' after stripping dots, commas and spaces, or CDbl raises and the method
                        ' returns False. A value above 0 writes DebitAmount. Zero or a negative
                        ' value writes CreditAmount, which is optional and is skipped when blank.
                        If CDbl(Replace(Replace(Replace(.Line(ContaLine).DebitAmount, ".", ""), ",", ""), " ", "")) > 0 Then
                            Add_XmlElement(DocXML, Row, "DebitAmount", .Line(ContaLine).DebitAmount, False)
                        Else
                            Add_XmlElement(DocXML, Row, "CreditAmount", .Line(ContaLine).CreditAmount, False)
                        End If
                        ' Here TaxType, TaxCountryRegion and TaxCode are mandatory while
                        ' TaxPercentage and TaxAmount are optional. On the invoice line, by
                        ' contrast, only TaxPercentage is mandatory.
                        Tax = Add_XmlElement(DocXML, Row, "Tax", "", True)
                        Add_XmlElement(DocXML, Tax, "TaxType", .Line(ContaLine).Tax.TaxType, True)
                        Add_XmlElement(DocXML, Tax, "TaxCountryRegion", .Line(ContaLine).Tax.TaxCountryRegion, True)
                        Add_XmlElement(DocXML, Tax, "TaxCode", .Line(ContaLine).Tax.TaxCode, True)
                        Add_XmlElement(DocXML, Tax, "TaxPercentage", .Line(ContaLine).Tax.TaxPercentage, False)
                        Add_XmlElement(DocXML, Tax, "TaxAmount", .Line(ContaLine).Tax.TaxAmount, False)
                        ' Exemption elements need a non-blank code. Both are optional here, so a
                        ' blank reason is left out while the code is still written.
                        If Trim(.Line(ContaLine).TaxExemptionCode) <> vbNullString Then
                            Add_XmlElement(DocXML, Row, "TaxExemptionReason", Left(.Line(ContaLine).TaxExemptionReason, 60), False)
                            Add_XmlElement(DocXML, Row, "TaxExemptionCode", .Line(ContaLine).TaxExemptionCode, False)
                        End If
                        If .Line(ContaLine).SettlementAmount <> vbNullString Then
                            Add_XmlElement(DocXML, Row, "SettlementAmount", .Line(ContaLine).SettlementAmount, False)
                        End If
                    End With
                Next
            End If

            Go_Memory2Xml_WorkingDocuments_WorkDocument_Line = True
            If flg_Erro Then Go_Memory2Xml_WorkingDocuments_WorkDocument_Line = False
        Catch ex As Exception
            WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.Erro, False)
        End Try
    End Function
    ''' <summary>
    ''' One References element (Reference, and Reason when set) per reference of the work-document
    ''' line.
    ''' </summary>
    Private Function Go_Memory2Xml_WorkingDocuments_WorkDocument_Line_References(ByRef DocXML As XmlDocument, ByRef Root As XmlElement, ByVal IdxWorkDocument As Long, ByVal IdxLine As Long) As Boolean
        Try
            Go_Memory2Xml_WorkingDocuments_WorkDocument_Line_References = False
            Dim Tag As XmlElement
            ' IdxWorkDocument and IdxLine must be valid indices; otherwise this access raises into
            ' the Catch.
            With SAFTPT.WorkingDocuments.WorkDocument(IdxWorkDocument).Line(IdxLine)
                If .References IsNot Nothing Then
                    ' References is an array on the line itself, not wrapped as the invoice's
                    ' CreditNote is; each entry still gets its own References element.
                    For ContaRef As Long = 0 To UBound(.References)
                        Tag = Add_XmlElement(DocXML, Root, "References", "", True)
                        Add_XmlElement(DocXML, Tag, "Reference", .References(ContaRef).Reference, True)
                        Add_XmlElement(DocXML, Tag, "Reason", .References(ContaRef).Reason, False)
                    Next
                End If
            End With
            Go_Memory2Xml_WorkingDocuments_WorkDocument_Line_References = True
        Catch ex As Exception
            WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.Erro, False)
        End Try
    End Function
    ''' <summary>
    ''' One ProductSerialNumber element holding a SerialNumber per serial number of the
    ''' work-document line; a line without them gets none.
    ''' </summary>
    Private Function Go_Memory2Xml_WorkingDocuments_WorkDocument_Line_ProductSerialNumber(ByRef DocXML As XmlDocument, ByRef Root As XmlElement, ByVal IdxWorkDocument As Long, ByVal IdxLine As Long) As Boolean
        Try
            Go_Memory2Xml_WorkingDocuments_WorkDocument_Line_ProductSerialNumber = False
            Dim Tag As XmlElement
            With SAFTPT.WorkingDocuments.WorkDocument(IdxWorkDocument).Line(IdxLine)
                If .ProductSerialNumber IsNot Nothing Then
                    ' A non-Nothing array always produces the wrapper. Each SerialNumber is
                    ' mandatory, so a blank serial appears as an empty element.
                    Tag = Add_XmlElement(DocXML, Root, "ProductSerialNumber", "", True)
                    For ContaSerial As Long = 0 To UBound(.ProductSerialNumber)
                        Add_XmlElement(DocXML, Tag, "SerialNumber", .ProductSerialNumber(ContaSerial).SerialNumber, True)
                    Next
                End If
            End With
            Go_Memory2Xml_WorkingDocuments_WorkDocument_Line_ProductSerialNumber = True
        Catch ex As Exception
            WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.Erro, False)
        End Try
    End Function

    ''' <summary>
    ''' Writes one WorkDocument per entry of SAFTPT.WorkingDocuments.WorkDocument, with its status,
    ''' header fields, lines and DocumentTotals. A failed Line writer turns the result False while
    ''' the loop continues.
    ''' </summary>
    Private Function Go_Memory2Xml_WorkingDocuments_WorkDocument(ByRef DocXML As XmlDocument, ByRef Root As XmlElement) As Boolean
        Try
            Go_Memory2Xml_WorkingDocuments_WorkDocument = False
            Dim Section As XmlElement, Tag As XmlElement, DocumentTotals As XmlElement, Currencia As XmlElement
            Dim ContaWorkDocument As Long
            Dim flg_Erro As Boolean

            flg_Erro = False

            If SAFTPT.WorkingDocuments.WorkDocument IsNot Nothing Then
                For ContaWorkDocument = 0 To UBound(SAFTPT.WorkingDocuments.WorkDocument)
                    With SAFTPT.WorkingDocuments.WorkDocument(ContaWorkDocument)
                        Section = Add_XmlElement(DocXML, Root, "WorkDocument", "", True)

                        Add_XmlElement(DocXML, Section, "DocumentNumber", .DocumentNumber, True)
                        Add_XmlElement(DocXML, Section, "ATCUD", .ATCUD, True)
                        Tag = Add_XmlElement(DocXML, Section, "DocumentStatus", "", True)
                        Add_XmlElement(DocXML, Tag, "WorkStatus", .DocumentStatus.WorkStatus, True)
                        ' The status date comes from the field spelled WorStatusDate in
                        ' tDocumentStatus_WD.
                        Add_XmlElement(DocXML, Tag, "WorkStatusDate", .DocumentStatus.WorStatusDate, True)
                        ' Reason is optional and is written whenever set, whatever WorkStatus
                        ' holds; for invoices it depends on status "A".
                        Add_XmlElement(DocXML, Tag, "Reason", .DocumentStatus.Reason, False)
                        Add_XmlElement(DocXML, Tag, "SourceID", .DocumentStatus.SourceID, True)
                        Add_XmlElement(DocXML, Tag, "SourceBilling", .DocumentStatus.SourceBilling, True)
                        Add_XmlElement(DocXML, Section, "Hash", .Hash, True)
                        Add_XmlElement(DocXML, Section, "HashControl", .HashControl, True)
                        ' Period is an Integer, so even 0 becomes "0" and this optional element is
                        ' always written.
                        Add_XmlElement(DocXML, Section, "Period", .Period, False)
                        Add_XmlElement(DocXML, Section, "WorkDate", .WorkDate, True)
                        Add_XmlElement(DocXML, Section, "WorkType", .WorkType, True)
                        Add_XmlElement(DocXML, Section, "SourceID", .SourceID, True)
                        ' As for invoices, EACCode comes from SAFTPT.Header.CAE, not from the work
                        ' document's own EACCode field.
                        Add_XmlElement(DocXML, Section, "EACCode", SAFTPT.Header.CAE, True)
                        Add_XmlElement(DocXML, Section, "SystemEntryDate", .SystemEntryDate, True)
                        Add_XmlElement(DocXML, Section, "TransactionID", .TransactionID, False)
                        Add_XmlElement(DocXML, Section, "CustomerID", .CustomerID, True)
                        If Go_Memory2Xml_WorkingDocuments_WorkDocument_Line(DocXML, Section, ContaWorkDocument) = False Then flg_Erro = True
                        DocumentTotals = Add_XmlElement(DocXML, Section, "DocumentTotals", "", True)
                        Add_XmlElement(DocXML, DocumentTotals, "TaxPayable", .DocumentTotals.TaxPayable, True)
                        Add_XmlElement(DocXML, DocumentTotals, "NetTotal", .DocumentTotals.NetTotal, True)
                        Add_XmlElement(DocXML, DocumentTotals, "GrossTotal", .DocumentTotals.GrossTotal, True)
                        ' Currency appears when CurrencyCode or CurrencyAmount is set. All three
                        ' children are then mandatory, so a blank ExchangeRate gives an empty
                        ' element.
                        If .DocumentTotals.Currency.CurrencyCode <> vbNullString Or .DocumentTotals.Currency.CurrencyAmount <> vbNullString Then
                            Currencia = Add_XmlElement(DocXML, DocumentTotals, "Currency", "", True)
                            Add_XmlElement(DocXML, Currencia, "CurrencyCode", .DocumentTotals.Currency.CurrencyCode, True)
                            Add_XmlElement(DocXML, Currencia, "CurrencyAmount", .DocumentTotals.Currency.CurrencyAmount, True)
                            Add_XmlElement(DocXML, Currencia, "ExchangeRate", .DocumentTotals.Currency.ExchangeRate, True)
                        End If
                    End With
                Next
            End If

            Go_Memory2Xml_WorkingDocuments_WorkDocument = True
            If flg_Erro Then Go_Memory2Xml_WorkingDocuments_WorkDocument = False
        Catch ex As Exception
            WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.Erro, False)
        End Try
    End Function

    ''' <summary>
    ''' Writes WorkingDocuments under SourceDocuments unless NumberOfEntries is 0; in that case it
    ''' returns True at once and adds nothing. Otherwise the result is that of the WorkDocument
    ''' writer.
    ''' </summary>
    Private Function Go_Memory2Xml_WorkingDocuments(ByRef DocXML As XmlDocument, ByRef Root As XmlElement) As Boolean
        Try
            Go_Memory2Xml_WorkingDocuments = False

            If SAFTPT.WorkingDocuments.NumberOfEntries = 0 Then
                Go_Memory2Xml_WorkingDocuments = True
                ' GoTo jumps past End Try to LsaiSub and leaves the function with True; no element
                ' is created on this path.
                GoTo LsaiSub
            End If

            Dim Section As XmlElement = DocXML.CreateElement("WorkingDocuments")
            Root.AppendChild(Section)

            With SAFTPT.WorkingDocuments
                ' NumberOfEntries is a Long and is written as its decimal text; the totals are
                ' copied as stored.
                Add_XmlElement(DocXML, Section, "NumberOfEntries", .NumberOfEntries, True)
                Add_XmlElement(DocXML, Section, "TotalDebit", .TotalDebit, True)
                Add_XmlElement(DocXML, Section, "TotalCredit", .TotalCredit, True)
                If Go_Memory2Xml_WorkingDocuments_WorkDocument(DocXML, Section) Then
                    Go_Memory2Xml_WorkingDocuments = True
                End If
            End With
        Catch ex As Exception
            WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.Erro, False)
        End Try
LsaiSub:
    End Function

#End Region
#End Region

#Region "Structures"
#Region "SAFTPT"
    ''' <summary>
    ''' Root of the in-memory data, assigned to the SAFTPT field by Go_SAFTPT2XML. Header,
    ''' MasterFiles and SourceDocuments map to the AuditFile sections of the same names.
    ''' </summary>
    Public Structure tSAFTPT
        Public Header As tHeader
        Public MasterFiles As tMasterFiles
        Public SourceDocuments As tSourceDocuments
        Public WorkingDocuments As tWorkingDocuments
    End Structure
    ''' <summary>
    ''' Tabela com os dados da empresa que gerou o SAFTPT
    ''' </summary>
    ''' <remarks>Variável SAFTPT.Header</remarks>
    Public Structure tHeader
        ''' <summary>
        ''' CAE is written as EACCode in every Invoice and WorkDocument, not in the Header element.
        ''' </summary>
        Public CAE As String
        Public AuditFileVersion As String
        Public CashVatSchemeIndicator As String
        Public CompanyID As String
        Public TaxRegistrationNumber As String
        Public TaxAccountingBasis As String
        Public CompanyName As String
        ''' <summary>
        ''' The Header writer always emits CompanyAddress, so its mandatory parts appear even when
        ''' empty.
        ''' </summary>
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

#End Region

#Region "MasterFiles"
    Public Structure tMasterFiles
        ''' <summary>
        ''' Customer and Product are arrays that may be Nothing; the writers then emit no entries
        ''' for them.
        ''' </summary>
        Public Customer() As tCustomer
        Public Product() As tProduct
        Public TaxTable As tTaxTable
    End Structure
    ''' <summary>
    ''' Tabela com os dados dos clientes
    ''' </summary>
    ''' <remarks>Variável SAFTPT.MasterFiles.Customer</remarks>
    Public Structure tCustomer
        Public CustomerID As String
        Public CustomerTaxID As String
        Public CompanyName As String
        Public Contact As String
        Public AccountID As String
        Public SelfBillingIndicator As String
        Public BillingAddress As tAddressStructure
        ''' <summary>
        ''' A ShipToAddress whose fields are all empty or Nothing is omitted from the output.
        ''' </summary>
        Public ShipToAddress As tAddressStructure
        Public Telephone As String
        Public Fax As String
        Public Email As String
        Public Website As String
    End Structure
    Public Structure tProduct
        Public ProductType As String
        Public ProductCode As String
        Public ProductGroup As String
        Public ProductDescription As String
        Public ProductNumberCode As String
    End Structure
    ''' <summary>
    ''' Used for company, customer and delivery addresses. Whenever the address is written,
    ''' AddressDetail, City, PostalCode and Country are always emitted; the other three appear only
    ''' when non-empty.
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
    Public Structure tTaxTable
        Public TaxTableEntry() As tTaxTableEntry
    End Structure
    ''' <summary>
    ''' Entries are regrouped by TaxCountryRegion on output, so their array order is kept only
    ''' within each region.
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
#End Region

#Region "SourceDocuments"

    Public Structure tSourceDocuments
        Public SalesInvoices As tSalesInvoices
        Public Payments As tPayments
    End Structure
    Public Structure tCreditNote
        Public Reference As String
        Public Reason As String
    End Structure
    ''' <summary>
    ''' Only one of CurrencyDebitAmount and CurrencyCreditAmount reaches the output; the debit takes
    ''' precedence when Val reads it above 0.
    ''' </summary>
    Public Structure tCurrency
        Public CurrencyCode As String
        Public CurrencyDebitAmount As String
        Public CurrencyCreditAmount As String
    End Structure
    Public Structure tCustomerInformation
        Public ARCNo As String
        Public IECAmount As String
    End Structure
    Public Structure tDocumentStatus
        Public InvoiceStatus As String
        Public InvoiceStatusDate As String
        Public Reason As String
        Public SourceID As String
        Public SourceBilling As String
    End Structure
    Public Structure tDocumentTotals
        Public TaxPayable As String
        Public NetTotal As String
        Public GrossTotal As String
        Public Currency As tCurrency
        Public Settlement As tSettlement
    End Structure
    ''' <summary>
    ''' DebitAmount and CreditAmount are text. The invoice writer compares them as numbers after
    ''' stripping separators and replaces a non-numeric one with 0 before choosing.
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
        Public TaxExemptionCode As String
        Public SettlementAmount As String
    End Structure
    ''' <summary>
    ''' RIC feeds CashVATSchemeIndicator, and DocumentStatus.InvoiceStatus "A" adds Reason to the
    ''' status.
    ''' </summary>
    Public Structure tInvoice
        Public SourceID As String
        Public InvoiceNo As String
        Public ATCUD As String
        Public DocumentStatus As tDocumentStatus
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
        Public TaxExemptionCode As String
        Public ShipTo As tShipStructure
        Public ShipFrom As tShipStructure
        Public Line() As tLine
        Public DocumentTotals As tDocumentTotals
    End Structure
    Public Structure tOrderReferences
        Public OriginatingON As String
        Public OrderDate As String
    End Structure
    ''' <summary>
    ''' Wraps the credit-note array; a line whose CreditNote is Nothing writes no References.
    ''' </summary>
    Public Structure tReferences
        Public CreditNote() As tCreditNote
    End Structure
    ''' <summary>
    ''' NumberOfEntries, TotalDebit and TotalCredit are written as given, whatever the Invoice array
    ''' holds.
    ''' </summary>
    Public Structure tSalesInvoices
        Public NumberOfEntries As String
        Public TotalDebit As String
        Public TotalCredit As String
        Public Invoice() As tInvoice
    End Structure
    Public Structure tSettlement
        Public SettlementDiscount As String
        Public SettlementAmount As String
        Public SettlementDate As String
        Public PaymentMechanism As String
    End Structure
    Public Structure tShipStructure
        Public DeliveryID As String
        Public DeliveryDate As String
        Public Address As tAddressStructure
    End Structure
    Public Structure tTax
        Public TaxType As String
        Public TaxCountryRegion As String
        Public TaxCode As String
        Public TaxPercentage As String
        Public TaxAmount As String
    End Structure
#Region "Payments"

    Public Structure tPayments
        ''' <summary>
        ''' Must hold numeric text: Go_Memory2Xml_SourceDocuments_Payments converts it with CDbl to
        ''' decide whether the Payments section exists.
        ''' </summary>
        Public PaymentsNumberOfEntries_X As String
        Public PaymentsTotalDebit As String
        Public PaymentsTotalCredit As String
        Public Payment() As tPayment
    End Structure
    Public Structure tPayment
        Public PaymentRefNo As String
        Public ATCUD As String
        ''' <summary>
        ''' An Integer, so the Period element always carries a number, 0 included.
        ''' </summary>
        Public Period As Integer
        Public TransactionID As String
        Public TransactionDate As String
        Public PaymentType As String
        Public Description As String
        Public SystemID As String
        Public DocumentStatus As tPaymentDocumentStatus
        Public PaymentMethod As tPaymentMethod
        Public SourceID As String
        Public SystemEntryDate As String
        Public CustomerID As String
        ''' <summary>
        ''' May be Nothing, which gives a payment without Line elements.
        ''' </summary>
        Public Line() As tPaymentLine
        Public DocumentTotals As tPaymentDocumentsTotal
        Public WithholdingTax As tPaymentWithholdingTax
    End Structure
    Public Structure tPaymentStatus
        Public atPaymentStatus As Integer
        Public Const N As String = "N"
        Public Const A As String = "A"
    End Structure
    Public Structure tPaymentDocumentStatus
        Public PaymentStatus As String
        Public PaymentStatusDate As String
        Public Reason As String
        Public SourceID As String
        Public SourcePayment As String
    End Structure
    Public Structure tSAFTSourcePayment
        Public a As Integer
        Public Const P As String = "P"
        Public Const I As String = "I"
        Public Const M As String = "M"
    End Structure

    Public Structure tPaymentMethod
        Public PaymentMechanism As String
        Public PaymentAmount As String
        Public PaymentDate As String
    End Structure
    Public Structure tPaymentMechanism
        Public a As Integer
        Public Const CC As String = "CC"
        Public Const CD As String = "CD"
        Public Const CH As String = "CH"
        Public Const CO As String = "CO"
        Public Const CS As String = "CS"
        Public Const DE As String = "DE"
        Public Const LC As String = "LC"
        Public Const MB As String = "MB"
        Public Const NU As String = "NU"
        Public Const OU As String = "OU"
        Public Const PR As String = "PR"
        Public Const TB As String = "TB"
        Public Const TR As String = "TR"
    End Structure
    ''' <summary>
    ''' PaymentDebitAmount and PaymentCreditAmount are text; the debit must be numeric once dots,
    ''' commas and spaces are removed.
    ''' </summary>
    Public Structure tPaymentLine
        Public LineNumber As Integer
        Public SourceDocumentID As tPaymentSourceDocument
        Public SettlementAmount As Double
        Public PaymentDebitAmount As String
        Public PaymentCreditAmount As String
        Public Tax As tPaymentTax
    End Structure
    Public Structure tPaymentSourceDocument
        Public OriginatinON As String
        Public InvoiceDate As String
        Public Description As String
    End Structure
    Public Structure tPaymentTax
        Public TaxType As String
        Public TaxCountryRegion As String
        Public TaxCode As String
        Public TaxPercentage As String
        Public TaxExemptionCode As String
        Public TaxExemptionReason As String
    End Structure
    Public Structure tPaymentDocumentsTotal
        Public TaxPayable As String
        Public NetTotal As String
        Public GrossTotal As String
        Public Settlement As tPaymentSettlement
        Public Currency As tPaymentCurrency
    End Structure
    Public Structure tPaymentSettlement
        Public SettlementAmount As Double
    End Structure
    Public Structure tPaymentCurrency
        Public CurrencyCode As String
        Public CurrencyAmount As Double
        Public ExchangeRate As Double
    End Structure
    Public Structure tPaymentWithholdingTax
        Public Const TaxType_IRS As String = "IRS"
        Public Const TaxType_IRC As String = "IRC"
        Public Const TaxType_IS As String = "IS"
        Public WithholdingTaxAmount As Double
    End Structure

#End Region

#End Region

#Region "WorkingDocuments"

    Public Structure tWorkingDocuments
        ''' <summary>
        ''' A Long; the value 0 makes the WorkingDocuments section disappear entirely.
        ''' </summary>
        Public NumberOfEntries As Long
        Public TotalDebit As String
        Public TotalCredit As String
        Public TotalSemIVA As Double
        Public TotalIVA As Double
        Public TotalComIVA As Double
        Public WorkDocument() As tWorkDocument
    End Structure
    Public Structure tWorkDocument
        Public DocumentNumber As String
        Public ATCUD As String
        Public DocumentStatus As tDocumentStatus_WD
        Public Hash As String
        Public HashControl As String
        ''' <summary>
        ''' An Integer, so the optional Period element is still always written.
        ''' </summary>
        Public Period As Integer
        Public WorkDate As String
        Public WorkType As String
        Public SourceID As String
        Public EACCode As String
        Public SystemEntryDate As String
        Public TransactionID As String
        Public CustomerID As String
        ''' <summary>
        ''' May be Nothing, which gives a WorkDocument without Line elements.
        ''' </summary>
        Public Line() As tLine_WD
        Public DocumentTotals As tDocumentTotals_WD
    End Structure
    Public Structure tDocumentStatus_WD
        Public WorkStatus As String
        Public WorStatusDate As String
        Public Reason As String
        Public SourceID As String
        Public SourceBilling As String
    End Structure
    ''' <summary>
    ''' References and ProductSerialNumber are arrays; when they are Nothing, the line gets neither
    ''' element.
    ''' </summary>
    Public Structure tLine_WD
        Public LineNumber As String
        Public OrderReferences() As tOrderReferences_WD
        Public ProductCode As String
        Public ProductDescription As String
        Public Quantity As String
        Public UnitOfMeasure As String
        Public UnitPrice As String
        Public TaxBase As String
        Public TaxPointDate As String
        Public References() As tReferences_WD
        Public Description As String
        Public ProductSerialNumber() As tProductSerialNumber_WD
        Public DebitAmount As String
        Public CreditAmount As String
        Public Tax As tTax_WD
        Public TaxExemptionReason As String
        Public TaxExemptionCode As String
        Public SettlementAmount As String
        Public ARCNo As String
        Public IECAmount As String
    End Structure
    Public Structure tOrderReferences_WD
        Public OriginatingON As String
        Public OrderDate As String
    End Structure
    Public Structure tReferences_WD
        Public Reference As String
        Public Reason As String
    End Structure
    Public Structure tProductSerialNumber_WD
        Public SerialNumber As String
    End Structure
    Public Structure tTax_WD
        Public TaxType As String
        Public TaxCountryRegion As String
        Public TaxCode As String
        Public TaxPercentage As String
        Public TaxAmount As String
    End Structure
    Public Structure tDocumentTotals_WD
        Public TaxPayable As String
        Public NetTotal As String
        Public GrossTotal As String
        Public Currency As tCurrency_WD
    End Structure
    ''' <summary>
    ''' Written only when CurrencyCode or CurrencyAmount is non-empty, and then with all three
    ''' fields.
    ''' </summary>
    Public Structure tCurrency_WD
        Public CurrencyCode As String
        Public CurrencyAmount As String
        Public ExchangeRate As String
    End Structure
#End Region

#End Region

End Class
