Imports NUnit.Framework
Imports System.Xml

' 024 PridaTec's SAF-T PT export through its window (Form_Main), with 027 writing the files, on a
' month of seeded billing documents: two customers, two products, two invoices, a credit note and a
' receipt.
<TestFixture>
Public Class SaftExportTests
    Inherits TestBase

    ''' <summary>
    ''' Seeds one month of billing data once for the fixture, drives Form_Main's export button with
    ''' the version and month picked in its combo boxes, and then checks the written XML against its
    ''' XSD from the data folder. Values are read back with namespace-aware XPath and compared with
    ''' figures derived from the seeded rows. Every test sees the same four documents, but each
    ''' needs the fresh WorkDir from TestBase, because Export takes the single XML file found there.
    ''' Cifra quotes text as M_Cifrar enciphers it, for columns whose values are stored enciphered,
    ''' and doubles apostrophes so the result stays a valid SQL literal.
    ''' </summary>
    Private Shared Function Cifra(text As String) As String
        Return "'" & MileVex.JGWFLib.M_Cifrar.Cifrar(text).Replace("'", "''") & "'"
    End Function

    <OneTimeSetUp>
    Public Sub Seed()
        ' Person 2401 is the exporting office, with its fields enciphered; 2402 and 2403 are
        ' plain-text persons behind the two customers.
        Exec("INSERT INTO PESSOAS (ID_PESSOA, NOME, NUMCONT, MORADA, LOCALIDADE, CPDESC, TELEFONE, FAX, EMAIL, COUNTRYCODE) VALUES (2401, " & Cifra("Sociedade de Advogados SP") & ", " & Cifra("500100200") & ", " &
             Cifra("Rua Augusta 2") & ", " & Cifra("Lisboa") & ", '1100-053 Lisboa', " & Cifra("210000000") & ", " & Cifra("210000001") & ", " & Cifra("geral@sociedade.example") & ", 'PT'), (2402, 'Cliente Um', '', '', '', '', '', '', '', 'PT'), (2403, 'Cliente Dois', '', '', '', '', '', '', '', 'PT')")
        ' The ESCRITOR row named ID_PESSOA points at person 2401, and the test expects the
        ' header's CompanyID and CompanyName to come from that person.
        Exec("INSERT INTO ESCRITOR (NOME, DES, VALOR, ID_CAMPO) VALUES ('ID_PESSOA', 'Pessoa do escritorio', '2401', 1), ('JGCAE', 'CAE', '69101', 2)")
        ' The file's CustomerID is expected to be the client's ID_CLIENTE (2401, 2402), not the
        ' person's ID.
        Exec("INSERT INTO CLIENTES (ID_CLIENTE, ID_PESSOA, NUMERO) VALUES (2401, 2402, 'C2401'), (2402, 2403, 'C2402')")
        ' Tax 2401 is the normal 23% rate; 2402 is exempt at 0%.
        Exec("INSERT INTO FACTURACAO_TAXAS (ID_TAXA, TAXCODE, TAXCODE_DES, TAXA) VALUES (2401, 'NOR', 'IVA', 23), (2402, 'ISE', 'IVAISE', 0)")
        Exec("INSERT INTO FACTURACAO_PRODUTOS (PRODUCTCODE, DES, PRODUCTGROUP, PRODUCTNUMBERCODE, TIPO) VALUES ('HON', 'Honorarios', 'Servicos', 'HON', 'S'), ('DESP', 'Despesas', 'Servicos', 'DESP', 'O')")
        ' Shared column list for the four documents; ID_PARENT links the credit note and the
        ' receipt to invoice 2401.
        Dim doc As String = "INSERT INTO FACTURACAO (ID_FACTURACAO, ID_DOCFACTURACAO, ID_PARENT, ID_CLIENTE, TIPO, SERIE, NRDOC, DATA, INVOICE_PERIOD, SYSTEM_ENTRY_DATE, NCONTRIBUINTE, NOME, EMPRESA, MORADA, LOCALIDADE, CPOSTAL, TOTALSEMIVAIRS, TOTALIVA, CODIGO, MENCAO, MOTIVONC) VALUES "
        ' Invoice FT A/1: net 1000 plus VAT 230, so gross 1230. The tax ID is stored with spaces,
        ' and the test expects them removed in the file.
        Exec(doc & "(2401, 11, 0, 2401, 'F', 'A', 1, '2025-03-05', 3, 20250305100000, '501 000 001', " & Cifra("Rui Lopes") & ", " & Cifra("Construcoes Lopes SA") & ", 'Rua do Ouro 10', 'Lisboa', '1100-060 Lisboa', 1000, 230, '', '', NULL)")
        ' Exempt invoice FT A/2 (net 200, VAT 0), with an exemption code and text. Its company is
        ' empty, so the customer's name is expected in CompanyName.
        Exec(doc & "(2402, 12, 0, 2402, 'F', 'A', 2, '2025-03-10', 3, 20250310100000, '502000002', " & Cifra("Maria Reis") & ", '', 'Av. Central 5', 'Porto', '4000-100 Porto', 200, 0, 'M07', 'Isento artigo 9.º do CIVA', NULL)")
        ' Credit note NC A/1 against FT A/1: net 100 plus VAT 23 gives gross 123, with its reason
        ' in MOTIVONC.
        Exec(doc & "(2403, 13, 2401, 2401, 'C', 'A', 1, '2025-03-20', 3, 20250320100000, '501 000 001', " & Cifra("Rui Lopes") & ", " & Cifra("Construcoes Lopes SA") & ", 'Rua do Ouro 10', 'Lisboa', '1100-060 Lisboa', 100, 23, '', '', 'Desconto acordado')")
        ' Receipt RG A/1 for FT A/1. The test expects it under Payments rather than among the
        ' invoices.
        Exec(doc & "(2404, 14, 2401, 2401, 'R', 'A', 1, '2025-03-25', 3, 20250325100000, '501 000 001', " & Cifra("Rui Lopes") & ", " & Cifra("Construcoes Lopes SA") & ", 'Rua do Ouro 10', 'Lisboa', '1100-060 Lisboa', 1000, 230, '', '', NULL)")
        Dim line As String = "INSERT INTO FACTURACAO_LINHAS (ID_LINHA, ID_FACTURACAO, ID_TAXA, PRODUCTCODE, PRODUCTDES, DES, QT, VALOR_UNITARIO, VALOR_DEBITO, VALOR_CREDITO, TAXPOINTDATE) VALUES "
        Exec(line & "(1, 2401, 2401, 'HON', 'Honorarios', 'Honorarios de marco', 1, 1000, 1000, 0, '2025-03-05')")
        Exec(line & "(2, 2402, 2402, 'DESP', 'Despesas', 'Custas judiciais', 2, 100, 200, 0, '2025-03-10')")
        ' The credit note's line is held as VALOR_CREDITO 100, and the test expects it as a
        ' DebitAmount in the file, while the invoices' debit lines come out as CreditAmount.
        Exec(line & "(3, 2403, 2401, 'HON', 'Honorarios', 'Desconto', 1, 100, 0, 100, '2025-03-20')")
        Exec(line & "(4, 2404, 2401, 'HON', 'Honorarios', 'Pagamento', 1, 1000, 1000, 0, '2025-03-25')")
    End Sub

    ''' <summary>Exports one month of 2025 with the given version, as the window's Exportar does; returns the file.</summary>
    Private Function Export(version As String, month As String) As XmlDocument
        ' Message boxes are answered No while the export runs; the timer is disposed with the form
        ' at the end of the block.
        Using answers = AnswerMessageBoxes(Windows.Forms.DialogResult.No), form As New Milevex.PridaTec.Form_Main
            form.Show()
            DirectCast(Ctl(form, "cmbMesFiscal"), Windows.Forms.ComboBox).SelectedItem = month
            DirectCast(Ctl(form, "cmbMesFiscalFim"), Windows.Forms.ComboBox).SelectedItem = month
            DirectCast(Ctl(form, "cmbAnoFiscal"), Windows.Forms.ComboBox).SelectedItem = "2025"
            DirectCast(Ctl(form, "cmbSAFTVersion"), Windows.Forms.ComboBox).SelectedItem = version
            Ctl(form, "txtExportPath").Text = WorkDir
            ' For version "1.04" the file name is SAFT104, which is also what the SAFT_EXPORT
            ' queries match with LIKE.
            Ctl(form, "txtFileName").Text = "SAFT" & version.Replace(".", "")
            Handle(form, "ButGoExportar_Click")
        End Using
        ' Single fails unless exactly one XML file was written into this test's folder.
        Dim file As String = IO.Directory.GetFiles(WorkDir, "*.XML").Single()
        Assert.IsFalse(IO.Directory.Exists(WorkDir & "LOG"), "the export found no error against its XSD")
        Dim xml As New XmlDocument
        xml.Load(file)
        Dim errors As New List(Of String)
        Dim settings As New XmlReaderSettings With {.ValidationType = ValidationType.Schema}
        ' The schema file name is built from the version, so each version is validated against its
        ' own XSD.
        settings.Schemas.Add(xml.DocumentElement.NamespaceURI, IO.Path.Combine(DataFolder(), "Modelos", "SAFTPT", "SAFTPT" & version & "_01.XSD"))
        AddHandler settings.ValidationEventHandler, Sub(s, e) errors.Add(e.Message)
        ' Reading the whole file through the validating reader is what raises the validation
        ' events collected in errors.
        Using reader = XmlReader.Create(file, settings)
            While reader.Read()
            End While
        End Using
        Assert.IsEmpty(errors, "the file validates against its XSD")
        Return xml
    End Function

    Private Shared Function Texts(xml As XmlDocument, path As String) As String()
        Dim ns As New XmlNamespaceManager(xml.NameTable)
        ns.AddNamespace("s", xml.DocumentElement.NamespaceURI)
        ' A path such as "Header/CompanyID" becomes "//s:Header/s:CompanyID". Each step needs the
        ' prefix because the elements are in the document's default namespace. Matches come back
        ' in document order.
        Return xml.SelectNodes("//s:" & path.Replace("/", "/s:"), ns).Cast(Of XmlNode).Select(Function(n) n.InnerText).ToArray()
    End Function

    <TestCase("1.03", "Desconto")>
    <TestCase("1.04", "Desconto acordado")>
    Public Sub Export_WritesCustomersInvoicesReferencesPaymentsAndTotals(version As String, creditNoteReason As String)
        ' Reasons differ by version: 1.03 is expected to carry the credit line's description, and
        ' 1.04 the document's MOTIVONC.
        Dim xml = Export(version, "03")
        Assert.AreEqual({"500100200", "Sociedade de Advogados SP"}, {Texts(xml, "Header/CompanyID")(0), Texts(xml, "Header/CompanyName")(0)})
        Assert.AreEqual({"2401", "2402"}, Texts(xml, "Customer/CustomerID"))
        Assert.AreEqual({"Construcoes Lopes SA", "Maria Reis"}, Texts(xml, "Customer/CompanyName"))
        Assert.AreEqual({"501000001", "502000002"}, Texts(xml, "Customer/CustomerTaxID"))
        ' The receipt is left out of the invoices, so there are 3 entries. The debit of 100 is the
        ' credit note; the credit is 1000 + 200 = 1200 from the two invoices.
        Assert.AreEqual({"3", "100.00", "1200.00"}, {Texts(xml, "SalesInvoices/NumberOfEntries")(0), Texts(xml, "SalesInvoices/TotalDebit")(0), Texts(xml, "SalesInvoices/TotalCredit")(0)})
        ' The credit note is expected before the invoices in the file.
        Assert.AreEqual({"NC A/1", "FT A/1", "FT A/2"}, Texts(xml, "Invoice/InvoiceNo"))
        Assert.AreEqual({"100.00"}, Texts(xml, "Invoice/Line/DebitAmount"))
        Assert.AreEqual({"1000.00", "200.00"}, Texts(xml, "Invoice/Line/CreditAmount"))
        Assert.AreEqual({"FT A/1"}, Texts(xml, "Line/References/Reference"))
        Assert.AreEqual({creditNoteReason}, Texts(xml, "Line/References/Reason"))
        ' Gross totals follow the invoice order above: 100+23, 1000+230 and 200+0.
        Assert.AreEqual({"123.00", "1230.00", "200.00"}, Texts(xml, "Invoice/DocumentTotals/GrossTotal"))
        Assert.AreEqual({"1", "0.00", "1000.00"}, {Texts(xml, "Payments/NumberOfEntries")(0), Texts(xml, "Payments/TotalDebit")(0), Texts(xml, "Payments/TotalCredit")(0)})
        ' The payment line points back to FT A/1 and carries that invoice's date and its net 1000.
        Assert.AreEqual({"RG A/1", "FT A/1", "2025-03-05", "1000.00"}, {Texts(xml, "Payment/PaymentRefNo")(0), Texts(xml, "Payment/Line/SourceDocumentID/OriginatingON")(0),
                                                                    Texts(xml, "Payment/Line/SourceDocumentID/InvoiceDate")(0), Texts(xml, "Payment/Line/CreditAmount")(0)})
        ' Each export is also recorded in SAFT_EXPORT, keyed by the first day of the exported
        ' month and a name containing the version digits.
        Assert.AreEqual(1, Scalar("SELECT COUNT(*) FROM SAFT_EXPORT WHERE DATAINICIO = '2025-03-01' AND NOME LIKE '%" & version.Replace(".", "") & "%'"))
        ' The stored CONTENT must contain the exemption text seeded on FT A/2.
        StringAssert.Contains("artigo 9.º do CIVA", CStr(Scalar("SELECT CONTENT FROM SAFT_EXPORT WHERE DATAINICIO = '2025-03-01' AND NOME LIKE '%" & version.Replace(".", "") & "%'")))
    End Sub

    <Test>
    Public Sub Export_OfAMonthWithoutDocuments_WritesAFileWithoutInvoices()
        ' June has no seeded documents, yet the file must still validate and carry a zero count.
        Dim xml = Export("1.04", "06")
        Assert.AreEqual({"0"}, Texts(xml, "SalesInvoices/NumberOfEntries"))
        Assert.IsEmpty(Texts(xml, "Invoice/InvoiceNo"))
        Assert.IsEmpty(Texts(xml, "Payment/PaymentRefNo"))
    End Sub

    <Test>
    Public Sub ChosenExportFolder_IsOfferedAgainAtTheNextStart()
        Dim folder As String = WorkDir.TrimEnd("/"c)
        ' Message boxes get Cancel while the folder button runs, so the typed path is what the
        ' form keeps.
        Using answers = AnswerMessageBoxes(Windows.Forms.DialogResult.Cancel), form As New Milevex.PridaTec.Form_Main
            form.Show()
            Ctl(form, "txtExportPath").Text = folder
            Handle(form, "ButSelectFolder_Click")
        End Using
        ' A second window must offer the chosen folder again, ending in a backslash.
        Using form As New Milevex.PridaTec.Form_Main
            form.Show()
            Assert.AreEqual(folder & "\", Ctl(form, "txtExportPath").Text)
        End Using
    End Sub

End Class
