Imports NUnit.Framework
Imports MileVex.Injuncoes2XML
Imports MileVex.Injuncoes2XML.clsInjuncoesMemStruct

' 021 Injuncoes2XML through ClsInjuncoesExport2XML, as 023 calls it, with the shipped schemas.
<TestFixture>
Public Class InjunctionXmlTests
    Inherits TestBase

    Private Const Inj As String = "http://www.tribunaisnet.mj.pt/xml/schemas/dgaj/injun/1.5/Injun.xsd"

    ''' <summary>
    ''' Fills every address field, so that only a field blanked on purpose makes validation fail.
    ''' </summary>
    Private Shared Function Entidade(nif As String, nome As String) As sDadosEntidade
        Return New sDadosEntidade With {.NIF = nif, .Nome = nome, .Morada = "Rua do Ouro 10", .CP4 = "1100", .CP3 = "060", .CPLocalidade = "Lisboa"}
    End Function

    Private Shared Function Requerido(id As Long, nif As String, nome As String) As sRequerido
        Dim e = Entidade(nif, nome)
        Return New sRequerido With {.Id = id, .NIF = e.NIF, .Nome = e.Nome, .Morada = e.Morada, .CP4 = e.CP4, .CP3 = e.CP3, .CPLocalidade = e.CPLocalidade,
                                    .domicilioConvencionado = "false", .TipoNotificacao = eTipoNotificacao.notifTribunal}
    End Function

    ''' <summary>
    ''' The arrays are 1-based, and index 0 stays Nothing. The two injunctions have capital 1000.50
    ''' and 2000.50. The second debtor of injunction 1 has an empty NIF. One fee summary covers both
    ''' injunctions: quantity 2 at 51.00.
    ''' </summary>
    Private Shared Function Lote() As sInjuncoesExport
        Dim d As New sInjuncoesExport
        d.Requerente.DadosEntidade = Entidade("500000003", "Construções Lopes SA")
        d.Requerente.DadosMandatario.DadosEntidade = Entidade("123456789", "Ana Advogada")
        d.Requerente.DadosMandatario.Cedula = "12345L"
        ReDim d.Injuncoes(2)
        For i As Integer = 1 To 2
            d.Injuncoes(i) = New sInjuncao With {.NumSeq = CStr(i), .Capital = (1000 * i).ToString() & ".50", .TaxaJustica = "51.00", .CausaPedir = "Fornecimento de bens",
                                                 .ContratoData = "2026-01-15", .NotifEmail = "false", .TipoTransaccaoComercial = "B2B", .Distribuicao = "false", .CelContrato = 1, .Id_Proc = 100 + i}
        Next
        d.Injuncoes(1).Requeridos = {Nothing, Requerido(11, "200000001", "Rui Devedor"), Requerido(12, "", "Maria Devedora")}
        d.Injuncoes(2).Requeridos = {Nothing, Requerido(13, "200000002", "Banco Exemplo SA")}
        d.ResumoTaxas = {Nothing, New sResumoTaxa With {.TaxaQuantidade = "2", .TaxaValor = "51.00"}}
        Return d
    End Function

    Private Function Export(d As sInjuncoesExport) As String
        ' The validation text is shared and keeps the previous export's messages, so it is cleared
        ' before each run.
        AuxStrXMLvsXSDValidation = ""
        Dim x As New ClsInjuncoesExport2XML With {.LogPath = WorkDir & "LOG", .RemotePath = DataFolder()}
        Using AnswerMessageBoxes(Windows.Forms.DialogResult.OK)
            Return x.Go_InjuncoesExport2XML(d, WorkDir, "lote.xml")
        End Using
    End Function

    <Test>
    Public Sub Batch_IsWrittenWithItsValues_AndValidates()
        Dim path As String = Export(Lote())
        Assert.AreEqual(WorkDir & "lote.xml", path)
        Assert.AreEqual("", AuxStrXMLvsXSDValidation)
        Dim doc As New Xml.XmlDocument
        doc.Load(path)
        Dim ns As New Xml.XmlNamespaceManager(doc.NameTable)
        ns.AddNamespace("inj", Inj)
        Assert.AreEqual("500000003", doc.SelectSingleNode("/inj:loteInjuncoes/inj:requerente/@inj:nif", ns).Value)
        Assert.AreEqual("12345L", doc.SelectSingleNode("//inj:mandatario/@inj:cedula", ns).Value)
        Assert.AreEqual(2, doc.SelectNodes("//inj:injuncao", ns).Count)
        Assert.AreEqual(3, doc.SelectNodes("//inj:requerido", ns).Count)
        Assert.AreEqual("2000.50", doc.SelectSingleNode("//inj:injuncao[@inj:numSeq='2']/@inj:capital", ns).Value)
        Assert.AreEqual("Banco Exemplo SA", doc.SelectSingleNode("//inj:injuncao[@inj:numSeq='2']/inj:requerido/@inj:nome", ns).Value)
        ' A debtor with an empty NIF gets no nif attribute at all.
        Assert.IsNull(doc.SelectSingleNode("//inj:requerido[@inj:nome='Maria Devedora']/@inj:nif", ns))
        Assert.AreEqual("2", doc.SelectSingleNode("//inj:taxa/@inj:taxaQuantidade", ns).Value)
    End Sub

    <Test>
    Public Sub MissingMandatoryValue_FailsValidation_AndWritesTheLog()
        Dim d = Lote()
        d.Requerente.DadosEntidade.Morada = ""
        ' A failed validation still writes the file and returns its path. The messages go both to
        ' the shared text and to a .log named after the file, under LogPath.
        Dim path As String = Export(d)
        Assert.AreEqual(WorkDir & "lote.xml", path)
        StringAssert.Contains("morada", AuxStrXMLvsXSDValidation)
        StringAssert.Contains("morada", IO.File.ReadAllText(WorkDir & "LOG/lote.log"))
    End Sub

    <Test>
    Public Sub CharacterAboveU0800_IsWrittenAsCharacterReference()
        Dim d = Lote()
        d.Injuncoes(1).Requeridos(1).Nome = "Rui ≥ Devedor"
        ' The file is read as ISO-8859-1, its declared encoding, so that "ç" and "õ" compare as
        ' written. "≥" is U+2265 = 8805, which has no ISO-8859-1 byte, so it appears as the
        ' reference &#8805;.
        Dim xml As String = IO.File.ReadAllText(Export(d), System.Text.Encoding.GetEncoding("ISO-8859-1"))
        StringAssert.Contains("Rui &#8805; Devedor", xml)
        StringAssert.Contains("Construções Lopes SA", xml)
        StringAssert.StartsWith("<?xml version=""1.0"" encoding=""ISO-8859-1""", xml)
    End Sub

End Class
