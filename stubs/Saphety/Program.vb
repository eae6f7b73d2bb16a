' Stand-in for the Saphety e-invoicing web API (not the service): the endpoints that 031 calls, on
' http://127.0.0.1:<port>/Dcn.Business.WebApi/api/, with the service's {"IsValid", "Data"} answers.
'   Saphety --port 8089 --user suporte@escritorio.example --password Segredo1
' A token is given only for the configured user and password and is asked for on every other call.
' Each document sent is kept with its request id: a CIUS-PT XML is Finished when it is well formed
' and names the issuer's NIF of its address as a CompanyID, a PDF when its content is a PDF with a
' recipient's e-mail and the issuer's VAT code; else the request ends in Error. A finished request
' makes an outbound document, whose state is read back and whose link serves the document sent.
Imports System.Collections.Concurrent
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.Json
Imports System.Text.Json.Nodes

''' <summary>
''' Answers the endpoints on a single HttpListener loop that hands each request to its own task, and
''' keeps every token, request, outbound document and PDF only in this process's concurrent
''' dictionaries. Tokens never expire, and everything is lost when the program stops, unlike the
''' real service, which keeps its records on its own servers.
''' </summary>
Module Program

    Private Options As New Dictionary(Of String, String) From {{"port", "8089"}, {"user", "suporte@escritorio.example"}, {"password", "Segredo1"}}
    Private ReadOnly Tokens As New ConcurrentDictionary(Of String, Boolean)
    Private ReadOnly Requests As New ConcurrentDictionary(Of String, JsonObject)
    Private ReadOnly Documents As New ConcurrentDictionary(Of String, JsonObject)
    Private ReadOnly Pdfs As New ConcurrentDictionary(Of String, Byte())
    Private Const Root As String = "/Dcn.Business.WebApi/api/"

    Sub Main(args As String())
        For i As Integer = 0 To args.Length - 2 Step 2
            Options(args(i).TrimStart("-"c)) = args(i + 1)
        Next
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://127.0.0.1:" & Options("port") & "/")
        listener.Start()
        Console.WriteLine("Saphety stand-in listening on 127.0.0.1:" & Options("port"))
        Do
            Dim ctx As HttpListenerContext = listener.GetContext()
            Threading.Tasks.Task.Run(Sub() Serve(ctx))
        Loop
    End Sub

    Private Sub Serve(ctx As HttpListenerContext)
        Try
            Dim path As String = ctx.Request.Url.AbsolutePath
            Dim body As String = New StreamReader(ctx.Request.InputStream, Encoding.UTF8).ReadToEnd()
            Dim parts() As String = If(path.StartsWith(Root, StringComparison.OrdinalIgnoreCase), path.Substring(Root.Length), "").Split("/"c)
            If ctx.Request.HttpMethod = "GET" AndAlso parts(0) = "documents" Then
                Dim pdf() As Byte = Nothing
                If Pdfs.TryGetValue(parts(1), pdf) Then Reply(ctx, 200, pdf, "application/pdf") Else Reply(ctx, 404, {}, "text/plain")
                Return
            End If
            If parts(0) = "Account" Then
                Dim cred = JsonNode.Parse(body)
                Dim ok As Boolean = CStr(cred("UserName")) = Options("user") AndAlso CStr(cred("Password")) = Options("password")
                Dim token As String = If(ok, Guid.NewGuid().ToString("N"), Nothing)
                If ok Then Tokens(token) = True
                Answer(ctx, ok, If(ok, JsonValue.Create(token), Nothing))
                Return
            End If
            Dim auth As String = ctx.Request.Headers("Authorization") & ""
            If Not auth.StartsWith("Bearer ") OrElse Not Tokens.ContainsKey(auth.Substring(7)) Then
                Reply(ctx, 401, {}, "text/plain")
                Return
            End If
            Dim found As JsonObject = Nothing
            Select Case parts(0) & "/" & parts(1)
                Case "CountryFormatAsyncRequest/processDocument"
                    Dim nif As String = parts(2), finished As Boolean = False
                    Try
                        Dim xml As New Xml.XmlDocument
                        xml.LoadXml(body)
                        finished = xml.GetElementsByTagName("CompanyID", "urn:oasis:names:specification:ubl:schema:xsd:CommonBasicComponents-2").Cast(Of Xml.XmlNode).Any(Function(n) n.InnerText = nif)
                    Catch ex As Xml.XmlException
                    End Try
                    Answer(ctx, True, JsonValue.Create(NewRequest(finished, parts(3), "", "", "CountryFormat", Encoding.UTF8.GetBytes(body))))
                Case "PdfAsyncRequest/processDocument"
                    Dim p = JsonNode.Parse(body)
                    Dim pdf() As Byte = {}
                    Try
                        pdf = Convert.FromBase64String(CStr(p("SerializedInput")))
                    Catch ex As FormatException
                    End Try
                    Dim mails = p("DestinationEmails").AsArray().Select(Function(m) CStr(m("Email")).Trim())
                    Dim finished As Boolean = pdf.Length > 4 AndAlso Encoding.ASCII.GetString(pdf, 0, 4) = "%PDF" AndAlso
                        mails.Any(Function(m) m.Contains("@")) AndAlso CStr(p("IntlVatCode")) <> ""
                    Answer(ctx, True, JsonValue.Create(NewRequest(finished, CStr(p("DocumentType")), CStr(p("DocumentDate")), CStr(p("DocumentNumber")), "Pdf", If(finished, pdf, Nothing), mails.Any(Function(m) m <> ""))))
                Case Else
                    If parts(0) = "OutboundFinancialDocument" AndAlso parts(1) = "documentFormats" AndAlso Documents.ContainsKey(parts(2)) Then
                        Dim link As String = "http://127.0.0.1:" & Options("port") & Root & "documents/" & parts(2)
                        Answer(ctx, True, New JsonArray(New JsonObject From {{"DocumentFormat", "PDF"}, {"DocumentLink", link}}))
                    ElseIf parts(0) = "OutboundFinancialDocument" AndAlso Documents.TryGetValue(parts(1), found) Then
                        Answer(ctx, True, found.DeepClone())
                    ElseIf (parts(0) = "CountryFormatAsyncRequest" OrElse parts(0) = "PdfAsyncRequest") AndAlso Requests.TryGetValue(parts(1), found) Then
                        Answer(ctx, True, found.DeepClone())
                    Else
                        Answer(ctx, False, Nothing)
                    End If
            End Select
        Catch ex As Exception
            Console.Error.WriteLine(ex.ToString())
            Try
                Reply(ctx, 500, Encoding.UTF8.GetBytes(ex.Message), "text/plain")
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>Keeps a request and, when it finished, its outbound document; returns the request id.</summary>
    Private Function NewRequest(finished As Boolean, type As String, docDate As String, number As String, source As String, pdf() As Byte, Optional notify As Boolean = False) As String
        Dim id As String = Guid.NewGuid().ToString()
        Dim req As New JsonObject From {{"AsyncStatus", If(finished, "Finished", "Error")}}
        If finished Then
            Dim docId As String = Guid.NewGuid().ToString()
            req("OutboundFinancialDocumentId") = docId
            Documents(docId) = New JsonObject From {{"DocumentType", type}, {"DocumentDate", docDate}, {"DocumentNumber", number},
                {"DocumentStatus", "Sent"}, {"DocumentSource", source}, {"NotificationStatus", If(notify, "Sent", "NotSent")},
                {"IntegrationStatus", "Integrated"}, {"IntegrationDate", DateTime.Now.ToString("yyyy-MM-ddTHH:mm:ss")}, {"Errors", New JsonArray()}}
            If pdf IsNot Nothing Then Pdfs(docId) = pdf
        End If
        Requests(id) = req
        Return id
    End Function

    Private Sub Answer(ctx As HttpListenerContext, valid As Boolean, data As JsonNode)
        Dim o As New JsonObject From {{"IsValid", valid}, {"Data", data}, {"Errors", New JsonArray()}}
        If Not valid Then o("Errors").AsArray().Add("Invalid request or credentials")
        Reply(ctx, 200, Encoding.UTF8.GetBytes(o.ToJsonString()), "application/json")
    End Sub

    Private Sub Reply(ctx As HttpListenerContext, status As Integer, data() As Byte, type As String)
        ctx.Response.StatusCode = status
        ctx.Response.ContentType = type
        ctx.Response.OutputStream.Write(data, 0, data.Length)
        ctx.Response.Close()
    End Sub

End Module
