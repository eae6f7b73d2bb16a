Imports NUnit.Framework
Imports System.Windows.Forms
Imports MileVexRestApi

' 031 RestApi, the e-invoice sending program, started by its Main with a seeded invoice and a
' Windows (integrated) database login, against the e-invoicing API stand-in (stubs/Saphety).
<TestFixture>
Public Class RestApiTests
    Inherits TestBase

    ''' <summary>
    ''' Texts of the message boxes shown during one RunProgram. The list is cleared at the start of
    ''' each run.
    ''' </summary>
    Private ReadOnly Messages As New List(Of String)

    <OneTimeSetUp>
    Public Sub Seed()
        ' The client has no person, so the invoice's name comes only from its own NOME.
        Exec("INSERT INTO CLIENTES (ID_CLIENTE, ID_PESSOA, NUMERO) VALUES (3101, NULL, 'C3101')")
        ' Invoice 3101 has series R31, number 5 and type F. Its issuer number is the one Main
        ' receives in RunProgram.
        Exec("INSERT INTO FACTURACAO (ID_FACTURACAO, ID_DOCFACTURACAO, ID_CLIENTE, TIPO, SERIE, NRDOC, DATA, NCONTRIBUINTE, NOME, TOTALSEMIVAIRS, TOTALIVA, TOTALCOMIVAIRS, ESCRITOR_NCONTRIBUINTE) " &
             "VALUES (3101, 3101, 3101, 'F', 'R31', 5, '2026-12-01', '509003101', " & Cifra("Cliente R") & ", 100, 23, 123, '500003101')")
        ' The invoice contact is tied to client 3101 in the next row.
        Exec("INSERT INTO CONTACTOS (IDCONTACTO, NOME, EMAIL, DOCSFACTURACAO) VALUES (3101, 'Contas', 'contas@r.example', '1011')")
        Exec("INSERT INTO R_CONTACTOS_CLIENTES (IDCONTACTO, ID_CLIENTE) VALUES (3101, 3101)")
    End Sub

    ''' <summary>Starts the program on the seeded invoice, runs act on its window, then closes it; message boxes are read and answered.</summary>
    Private Sub RunProgram(password As String, act As Action(Of Form))
        Messages.Clear()
        ' The timer checks every 200 ms for the program's window. Once it is visible the timer
        ' stops, so act runs exactly once; then the window is closed.
        Dim t As New Timer With {.Interval = 200}
        ' The Tick handler runs only while Main's window is pumping messages, so act runs inside
        ' the program's own run.
        AddHandler t.Tick, Sub()
                               Dim f = Application.OpenForms.OfType(Of Form_InterfaceMileVex).FirstOrDefault()
                               If f Is Nothing OrElse Not f.Visible Then Return
                               t.Stop()
                               act(f)
                               f.Close()
                           End Sub
        ' Boxes shown while Main runs are read into Messages. Reading stops once Main has
        ' returned.
        Dim boxes = ReadMessageBoxes(Messages)
        t.Start()
        ' The arguments give the invoice type, the issuer number, the seeded invoice id, the login
        ' and the password under test, the database server and name, and the data folder.
        modEntrada.Main({"INVOICE", "500003101", "3101", "suporte@escritorio.example", password, "127.0.0.1,14330", "MILEVEX", "", "", DataFolder()})
        boxes.Stop()
    End Sub

    ''' <summary>
    ''' Polls for up to 30 seconds, pumping window messages so that async work and the boxes it
    ''' raises can proceed. A timeout returns silently, and the asserts after it report the failure.
    ''' </summary>
    Private Shared Sub WaitFor(condition As Func(Of Boolean))
        Dim until As Date = Now.AddSeconds(30)
        While Not condition() AndAlso Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        End While
    End Sub

    <Test>
    Public Sub SendPdf_StoresTheOutboundId_AndPdfStateShowsTheStandInsState()
        RunProgram("Segredo1", Sub(f)
                                   ' What BtnFilePDF does once the user has picked the invoice's PDF.
                                   ClassSaphetyApi.TrataEnvioPDFSaphety(myIDDocument, "F", DataFolder() & "FACTURAS/FT/2026_FT_A_1.pdf", PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity, myUserAuthentication, myPwdAuthentication)
                                   ' The state is asked for only after the send has shown its "PDF
                                   ' - " message.
                                   WaitFor(Function() Messages.Any(Function(m) m.StartsWith("PDF - ")))
                                   Handle(f, "BtnPdfEstado_Click")
                                   WaitFor(Function() Messages.Any(Function(m) m.StartsWith("Estado: ")))
                               End Sub)
        Dim outbound As String = CStr(Scalar("SELECT OUTBOUNDID FROM DOCFACTAPI WHERE ID_DOCFACTURACAO = 3101 AND TIPO = 'F' AND TIPOFICHEIRO = 'pdf'"))
        ' The outbound id must be 36 characters of lower-case hex digits and dashes, the usual
        ' text form of a GUID.
        Assert.That(outbound, Does.Match("^[0-9a-f-]{36}$"))
        Assert.AreEqual({"R31", "5"}, {CStr(Scalar("SELECT SERIE FROM DOCFACTAPI WHERE ID_DOCFACTURACAO = 3101 AND TIPOFICHEIRO = 'pdf'")), CStr(Scalar("SELECT NRDOC FROM DOCFACTAPI WHERE ID_DOCFACTURACAO = 3101 AND TIPOFICHEIRO = 'pdf'"))})
        ' The stored name is the plain text that was given to Cifra when seeding.
        Assert.AreEqual("Cliente R", Principal.myAuxUploadDoc.myNomeCliente, "the recipient's name as the suite stores it")
        Dim state As String = Messages.First(Function(m) m.StartsWith("Estado: "))
        StringAssert.Contains("""DocumentNumber"": ""5""", state)
        StringAssert.Contains("""DocumentStatus"": ""Sent""", state)
        StringAssert.Contains("""NotificationStatus"": ""Sent""", state)
    End Sub

    <Test>
    Public Sub SendCiusPtXml_OfTheIssuer_IsFinishedAndStored_AnotherIssuersIsNot()
        Dim xml As New Xml.XmlDocument
        ' The CompanyID is the issuer's number with PT in front, and the name has accented
        ' letters.
        xml.LoadXml("<Invoice xmlns:cbc=""urn:oasis:names:specification:ubl:schema:xsd:CommonBasicComponents-2""><cbc:CompanyID>PT500003101</cbc:CompanyID><cbc:Name>Lâmpadas e Ação</cbc:Name></Invoice>")
        RunProgram("Segredo1", Sub(f)
                                   Dim api As New ClassSaphetyApi
                                   api.SendFileCIUSPTAsync(xml, "FT_X31_9.xml", "INVOICE", "PT500003101", myUserAuthentication, myPwdAuthentication, PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity, "")
                                   WaitFor(Function() Messages.Any(Function(m) m.StartsWith("O seu pedido")))
                                   ' The same XML is sent under a different issuer number. It must
                                   ' end in an error message and store no row.
                                   api.SendFileCIUSPTAsync(xml, "FT_X32_9.xml", "INVOICE", "PT599999999", myUserAuthentication, myPwdAuthentication, PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity, "")
                                   WaitFor(Function() Messages.Where(Function(m) m.StartsWith("O seu pedido")).Count() = 2)
                               End Sub)
        Assert.AreEqual({"O seu pedido foi concluída sem erros.", "O seu pedido apresenta erros, não foi submetido."}, Messages.Where(Function(m) m.StartsWith("O seu pedido")).ToArray())
        Assert.AreEqual(1, Scalar("SELECT COUNT(*) FROM DOCFACTAPI WHERE ID_DOCFACTURACAO = 3101 AND SERIE = 'X31' AND NRDOC = '9' AND TIPOFICHEIRO = 'xml'"))
        Assert.AreEqual(0, Scalar("SELECT COUNT(*) FROM DOCFACTAPI WHERE SERIE = 'X32'"))
        ' The service keeps the XML as it was sent, accents included.
        Dim sent As String = New Net.WebClient With {.Encoding = Text.Encoding.UTF8}.DownloadString(New Util.o.GenericLib.Registry().Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\SELNEFEN\MILEVEX", "SaphetyServer") & "/api/documents/" & CStr(Scalar("SELECT OUTBOUNDID FROM DOCFACTAPI WHERE SERIE = 'X31'")))
        StringAssert.Contains("Lâmpadas e Ação", sent)
    End Sub

    <Test>
    Public Sub SendThatFails_SaysWhy_AndEnds()
        ' The task is held outside act so its outcome can be checked after the program has ended.
        Dim send As Task(Of Net.HttpStatusCode) = Nothing
        RunProgram("Segredo1", Sub(f)
                                   ' No XML document loaded.
                                   send = New ClassSaphetyApi().SendFileCIUSPTAsync(Nothing, "FT_X34_9.xml", "INVOICE", "PT500003101", myUserAuthentication, myPwdAuthentication, PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity, "")
                                   WaitFor(Function() send.IsCompleted)
                               End Sub)
        ' Sending Nothing still completes the task normally; the failure is reported by a message
        ' box, not an exception.
        Assert.AreEqual(TaskStatus.RanToCompletion, send.Status)
        Assert.IsTrue(Messages.Any(Function(m) m.StartsWith("Erro - SendFileCIUSPTAsync: ")), String.Join("|", Messages))
    End Sub

    <Test>
    Public Sub WrongApiPassword_GetsNoToken_AndSendsNothing()
        Dim api As New ClassSaphetyApi
        ' A wrong password returns False and leaves no token.
        Assert.IsFalse(api.GetTokenAsync("suporte@escritorio.example", "Errada").Result)
        Assert.IsNull(api.Token)
        ' A token of an earlier login, as the program keeps it.
        api.GetTokenAsync("suporte@escritorio.example", "Segredo1").Wait()
        ' The kept token is valid, yet the run below, with the wrong password, must still fail
        ' authentication twice.
        Principal.KeepToken = api.Token
        Dim xml As New Xml.XmlDocument
        xml.LoadXml("<Invoice xmlns:cbc=""urn:oasis:names:specification:ubl:schema:xsd:CommonBasicComponents-2""><cbc:CompanyID>PT500003101</cbc:CompanyID></Invoice>")
        ' This pdf row gives the state button an outbound id to ask about. It is deleted after the
        ' run.
        Exec("INSERT INTO DOCFACTAPI (TIPO, ID_DOCFACTURACAO, SERIE, NRDOC, OUTBOUNDID, TIPOFICHEIRO) VALUES ('F', 3101, 'R31', '5', 'x', 'pdf')")
        RunProgram("Errada", Sub(f)
                                 Dim send = New ClassSaphetyApi().SendFileCIUSPTAsync(xml, "FT_X33_9.xml", "INVOICE", "PT500003101", myUserAuthentication, myPwdAuthentication, PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity, "")
                                 WaitFor(Function() send.IsCompleted)
                                 Handle(f, "BtnPdfEstado_Click")
                                 ' One failure comes from the send and one from the state request.
                                 WaitFor(Function() Messages.Where(Function(m) m = "Falha na autenticação.").Count() = 2)
                             End Sub)
        Exec("DELETE FROM DOCFACTAPI WHERE OUTBOUNDID = 'x'")
        ' No message other than the two failures appeared.
        Assert.AreEqual({"Falha na autenticação.", "Falha na autenticação."}, Messages.ToArray())
        Assert.AreEqual(0, Scalar("SELECT COUNT(*) FROM DOCFACTAPI WHERE SERIE = 'X33'"))
    End Sub

End Class
