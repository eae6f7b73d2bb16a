Imports NUnit.Framework
Imports System.Windows.Forms
Imports System.Xml
Imports MileVex.FTE

' 020 FTE, the e-invoice program: its start (modEntrada.Main) loads a seeded document, asks for the
' CIUS-PT extra fields (FRMCampos) and writes the UBL XML into the data folder.
<TestFixture>
Public Class FteTests
    Inherits TestBase

    ''' <summary>
    ''' Office person 2001 has its text fields passed through Cifra, and ESCRITOR 'ID_PESSOA' points
    ''' the office at that person. Client 2001 is person 2002. Invoice 2001 (F, series T20, number
    ''' 7) has a 1000 line at the 23% rate and 2 × 100 at the 0% rate. Credit note 2002 is a child
    ''' of invoice 2001 through ID_PARENT. Only the invoice has a FACTURACAO_CERT row.
    ''' </summary>
    <OneTimeSetUp>
    Public Sub Seed()
        Exec("INSERT INTO PESSOAS (ID_PESSOA, NOME, NUMCONT, MORADA, LOCALIDADE, CPDESC, EMAIL) VALUES (2001, " & Cifra("Sociedade Teste") & ", " & Cifra("509000001") & ", " & Cifra("Rua Nova 1") & ", " & Cifra("Lisboa") & ", '1200-001 Lisboa', 'geral@teste.example'), " &
             "(2002, 'Cliente Teste', '509000002', '', '', '', 'contas@cliente.example')")
        Exec("INSERT INTO ESCRITOR (NOME, DES, VALOR) VALUES ('ID_PESSOA', 'Pessoa do escritorio', '2001')")
        Exec("INSERT INTO CLIENTES (ID_CLIENTE, ID_PESSOA, NUMERO) VALUES (2001, 2002, 'C2001')")
        Exec("INSERT INTO FACTURACAO_TAXAS (ID_TAXA, TAXCODE, TAXCODE_DES, TAXA) VALUES (2001, 'NOR', 'IVA', 23), (2002, 'ISE', 'IVAISE', 0)")
        Dim doc As String = "INSERT INTO FACTURACAO (ID_FACTURACAO, ID_DOCFACTURACAO, ID_PARENT, ID_CLIENTE, TIPO, SERIE, NRDOC, DATA, NCONTRIBUINTE, NOME, MORADA, LOCALIDADE, CPOSTAL, TOTALSEMIVAIRS, TOTALIVA, CODIGO, MENCAO, MOTIVONC) VALUES "
        Exec(doc & "(2001, 2001, 0, 2001, 'F', 'T20', 7, '2026-11-05', '509000002', " & Cifra("Cliente Teste") & ", 'Rua Velha 2', 'Porto', '4000-001 Porto', 1200, 230, 'M07', 'Isento artigo 9', NULL), " &
             "(2002, 2002, 2001, 2001, 'C', 'T20', 3, '2026-11-20', '509000002', " & Cifra("Cliente Teste") & ", 'Rua Velha 2', 'Porto', '4000-001 Porto', 100, 23, '', '', 'Desconto')")
        Exec("INSERT INTO FACTURACAO_LINHAS (ID_LINHA, ID_FACTURACAO, ID_TAXA, PRODUCTCODE, PRODUCTDES, DES, QT, VALOR_UNITARIO, VALOR_DEBITO, VALOR_CREDITO) VALUES " &
             "(2001, 2001, 2001, 'HON', 'Honorarios', 'Honorarios', 1, 1000, 1000, 0), (2002, 2001, 2002, 'DESP', 'Despesas', 'Custas', 2, 100, 200, 0), " &
             "(2003, 2002, 2001, 'HON', 'Honorarios', 'Desconto', 1, 100, 0, 100)")
        Exec("INSERT INTO FACTURACAO_CERT (ID_FACTURACAO, ID_CERTIFICATE, HASH_CONTROL, ATCUD) VALUES (2001, 1, 'Ab1C', 'TESTE20-7')")
    End Sub

    ''' <summary>
    ''' Removes the office pointer so other fixtures do not see this seeded office.
    ''' </summary>
    <OneTimeTearDown>
    Public Sub RemoveOffice()
        Exec("DELETE FROM ESCRITOR WHERE NOME = 'ID_PESSOA' AND VALOR = '2001'")
    End Sub

    ''' <summary>Runs the program on a document, answering the extra-fields question, and reads its XML.</summary>
    Private Function Run(type As String, id As Long, answer As DialogResult, file As String) As XmlDocument
        ' Message boxes are answered with the given result until Stop, and the Finally block stops
        ' answering even when Main throws. The XML is then read from the data folder under the
        ' expected name, such as Invoice_T20_7.xml for series T20, number 7.
        Dim t = AnswerMessageBoxes(answer)
        Try
            modEntrada.Main({type, CStr(id)})
        Finally
            t.Stop()
        End Try
        Dim xml As New XmlDocument
        xml.Load(DataFolder() & file)
        Return xml
    End Function

    Private Shared Function Text(xml As XmlDocument, xpath As String) As String()
        ' XPath matches namespaced UBL elements only through prefixes, so cbc and cac are
        ' registered here. The function returns the InnerText of every match, in document order.
        Dim ns As New XmlNamespaceManager(xml.NameTable)
        ns.AddNamespace("cbc", "urn:oasis:names:specification:ubl:schema:xsd:CommonBasicComponents-2")
        ns.AddNamespace("cac", "urn:oasis:names:specification:ubl:schema:xsd:CommonAggregateComponents-2")
        Return xml.SelectNodes(xpath, ns).Cast(Of XmlNode).Select(Function(n) n.InnerText).ToArray()
    End Function

    ''' <summary>Stores the fields through the form (answer Yes), with a contract number, a due date and, if given, the customer's e-mail.</summary>
    Private Sub Save(contract As String, Optional email As String = Nothing)
        ' Program properties are filled and the invoice loaded before FRMCampos is opened; the
        ' form shows the loaded document.
        Fill_ProgramProperties()
        Assert.IsTrue(modEntrada.Go_LoadDocumentFTE("FT", 2001))
        Dim t = AnswerMessageBoxes(DialogResult.Yes)
        Dim act As New Timer With {.Interval = 200}
        ' ShowDialog below blocks. The tick fills the contract, checks and sets the due date,
        ' types the e-mail if one was given, clicks Guardar and closes the form, which ends
        ' ShowDialog.
        AddHandler act.Tick, Sub()
                                 Dim f = Application.OpenForms.OfType(Of FRMCampos).FirstOrDefault()
                                 If f Is Nothing OrElse Not f.Visible Then Return
                                 act.Stop()
                                 DirectCast(Ctl(f, "TxtNrContrato"), TextBox).Text = contract
                                 DirectCast(Ctl(f, "CHKDataVencimento"), CheckBox).Checked = True
                                 DirectCast(Ctl(f, "DTPDataVencimento"), DateTimePicker).Value = New Date(2026, 1, 5)
                                 If email IsNot Nothing Then Ctl(f, "TXTEmailCliente").Text = email
                                 Handle(f, "BtnGuardar_Click")
                                 f.Close() ' a save that failed leaves it open
                             End Sub
        act.Start()
        Using f As New FRMCampos
            f.ShowDialog()
        End Using
        t.Stop()
    End Sub

    <Test>
    Public Sub Invoice_AnswerNo_WritesTheStoredFieldsDocumentCustomerLinesAndTaxTotal()
        ' A stored group whose first row is a field shown in the XML.
        Exec("INSERT INTO R_FTE (ID_CAMPO, NOME, VALOR) VALUES (2001, 'NrContrato', 'CT-1'), (2001, 'NrDocumento', 'T20/7')")
        ' Answering No skips the extra-fields form, so the XML uses the R_FTE group inserted just
        ' above.
        Dim xml = Run("FT", 2001, DialogResult.No, "Invoice_T20_7.xml")
        Exec("DELETE FROM R_FTE WHERE ID_CAMPO = 2001")
        Assert.AreEqual({"FT/7"}, Text(xml, "/*/cbc:ID"))
        Assert.AreEqual({"CT-1"}, Text(xml, "//cac:ContractDocumentReference/cbc:ID"))
        ' The AdditionalDocumentReference ID is the ATCUD from FACTURACAO_CERT, and the
        ' description is QR_CODE.
        Assert.AreEqual({"TESTE20-7", "QR_CODE"}, {Text(xml, "//cac:AdditionalDocumentReference/cbc:ID")(0), Text(xml, "//cbc:DocumentDescription")(0)})
        Assert.AreEqual({"Sociedade Teste"}, Text(xml, "//cac:AccountingSupplierParty//cbc:RegistrationName"))
        Assert.AreEqual({"PT509000001", "PT509000001"}, Text(xml, "//cac:AccountingSupplierParty//cbc:CompanyID"))
        Assert.AreEqual({"Cliente Teste"}, Text(xml, "//cac:AccountingCustomerParty//cbc:RegistrationName"))
        Assert.AreEqual({"PT509000002", "PT509000002"}, Text(xml, "//cac:AccountingCustomerParty//cbc:CompanyID"))
        ' One line amount per invoice line: 1000, and 2 × 100 = 200.
        Assert.AreEqual({"1000.00", "200.00"}, Text(xml, "//cac:InvoiceLine/cbc:LineExtensionAmount"))
        ' The tax total is the document's TOTALIVA, 230 (23% of 1000). The payable amount is
        ' TOTALSEMIVAIRS + TOTALIVA = 1200 + 230 = 1430.
        Assert.AreEqual({"230.00"}, Text(xml, "/*/cac:TaxTotal/cbc:TaxAmount"))
        ' There is one tax subtotal per rate: 1000 at 23% and 200 at 0%.
        Assert.AreEqual({"1000.00", "200.00"}, Text(xml, "//cac:TaxSubtotal/cbc:TaxableAmount"))
        Assert.AreEqual({"1430.00"}, Text(xml, "//cbc:PayableAmount"))
    End Sub

    <Test>
    Public Sub Guardar_Twice_UpdatesTheDocumentsRows()
        Save("CT-A")
        ' A Windows in English (United States) writes dates as M/d/yyyy.
        Dim before = Threading.Thread.CurrentThread.CurrentCulture
        ' The second save runs under en-US, where dates print as M/d/yyyy. The culture is restored
        ' in Finally so later tests keep their own.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
        Try
            Save("CT-B")
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = before
        End Try
        ' Two saves of the same document leave one field group, with no field name repeated inside
        ' it. The second save updated the group's rows instead of adding new ones.
        Assert.AreEqual(1, Scalar("SELECT COUNT(DISTINCT ID_CAMPO) FROM R_FTE WHERE NOME = 'NrDocumento' AND VALOR = 'T20/7'"))
        Assert.AreEqual(0, Scalar("SELECT COUNT(*) FROM (SELECT NOME FROM R_FTE GROUP BY ID_CAMPO, NOME HAVING COUNT(*) > 1) d"))
        Assert.AreEqual("CT-B", Scalar("SELECT VALOR FROM R_FTE WHERE NOME = 'NrContrato'"))
        ' The due date is stored as yyyy-MM-dd whatever the thread culture.
        Assert.AreEqual("2026-01-05", Scalar("SELECT VALOR FROM R_FTE WHERE NOME = 'DataVencimento'"))
        ' Clears R_FTE so the other tests start with no stored fields.
        Exec("DELETE FROM R_FTE")
    End Sub

    <Test>
    Public Sub CustomerEmailTypedInTheForm_IsTheOneWritten()
        Save("CT-E", "compras@cliente.example")
        Dim xml = Run("FT", 2001, DialogResult.No, "Invoice_T20_7.xml")
        Exec("DELETE FROM R_FTE")
        ' The e-mail typed in the form replaces the one stored on customer person 2002.
        Assert.AreEqual({"compras@cliente.example"}, Text(xml, "//cac:AccountingCustomerParty//cbc:EndpointID"))
    End Sub

    <Test>
    Public Sub CreditNote_ReferencesTheOriginalInvoice()
        ' Credit note 2002 is written as a CreditNote root. Its BillingReference carries the
        ' parent invoice's series/number and date.
        Dim xml = Run("NC", 2002, DialogResult.No, "CreditNote_T20_3.xml")
        Assert.AreEqual("CreditNote", xml.DocumentElement.Name)
        Assert.AreEqual({"T20/7", "2026-11-05"}, Text(xml, "//cac:BillingReference/cac:InvoiceDocumentReference/*"))
        Assert.AreEqual({"100.00"}, Text(xml, "//cac:CreditNoteLine/cbc:LineExtensionAmount"))
        ' This document has no FACTURACAO_CERT row, and the ID expected here is "0-3".
        Assert.AreEqual({"0-3"}, Text(xml, "//cac:AdditionalDocumentReference/cbc:ID"))
    End Sub

End Class
