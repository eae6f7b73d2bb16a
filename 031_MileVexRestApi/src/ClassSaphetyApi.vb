' Sends invoice documents to the Saphety DCN web API and reports back through message boxes. Every
' flow first logs in with GetTokenAsync on a fresh instance and copies the bearer token into the
' shared Principal.KeepToken, which all later requests use. After that, an XML document or a PDF
' is posted to an asynchronous endpoint, and the status of the returned request id is checked
' once. A "Finished" result is recorded through Principal.TrataGravaDocFactApi. The shared helpers
' then read a stored document's state, or open its link, by its outbound document id.
Imports System.Net
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Text
Imports System.Threading.Tasks
Imports System.Xml
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Diagnostics

''' <summary>
''' Instances hold the token, request id and last async status from their own calls. The shared
''' methods create throwaway instances only to log in, and they pass the token on through
''' Principal.KeepToken.
''' </summary>
Public Class ClassSaphetyApi

    ' The service's address: the registry value SaphetyServer when set (a local stand-in), else
    ' the production address.
    Shared ReadOnly server_base_adress As String = New Registry().Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\SELNEFEN\MILEVEX", "SaphetyServer") & ""
    ''' <summary>
    ''' The registry value is read once, when the class's shared fields are first used. Appending ""
    ''' turns a missing value (Nothing) into "", so the test falls back to the production address.
    ''' "/api/" is appended directly, so a registry value ending in a slash would produce a double
    ''' slash.
    ''' </summary>
    Shared ReadOnly server_api As String = If(server_base_adress <> "", server_base_adress, "https://dcn-solution.saphety.com/Dcn.Business.WebApi") & "/api/"

    'producao:
    Shared ReadOnly TokenUri As String = server_api & "Account/getToken"

    ''' <summary>
    ''' The {IssuerNIF} and {DocumentType} placeholders are replaced in SendFileCIUSPTAsync. The
    ''' trailing country segment is fixed as PT.
    ''' </summary>
    Shared ReadOnly SendFileUri As String = server_api & "CountryFormatAsyncRequest/processDocument/{IssuerNIF}/{DocumentType}/PT"

    ''' <summary>
    ''' Every {RequestId} template below is filled with String.Replace by the method that uses it.
    ''' </summary>
    Shared ReadOnly GetStatusByRequestIDUri As String = server_api & "CountryFormatAsyncRequest/{RequestId}"

    ''' <summary>
    ''' Used by PdfAsyncRequest for the single status check after a PDF upload.
    ''' </summary>
    Shared ReadOnly GetStatusPDFRequestID As String = server_api & "PdfAsyncRequest/{RequestId}"

    ''' <summary>
    ''' Takes an outbound document id rather than an async request id, and is queried by
    ''' EstadoDocumentoSaphety.
    ''' </summary>
    Shared ReadOnly GetStatusByDocumentPDF As String = server_api & "OutboundFinancialDocument/{RequestId}"

    ''' <summary>
    ''' Returns an array of formats for an outbound document id. LinkPDFSaphety opens the link of
    ''' its first entry.
    ''' </summary>
    Shared ReadOnly GetStatusByDocumentKeyUri As String = server_api & "OutboundFinancialDocument/documentFormats/{RequestId}"

    Public Const V As String = "Authorization"

    ''' <summary>
    ''' Set only by GetTokenAsync on a valid login. The shared flows read it directly from the
    ''' instance they created.
    ''' </summary>
    Public _token As String
    ReadOnly Property Token As String
        Get
            Return _token
        End Get
    End Property

    ''' <summary>
    ''' No code in this class assigns it, so response returns Nothing.
    ''' </summary>
    Private _response As String
    ReadOnly Property response As String
        Get
            Return _response
        End Get
    End Property

    ''' <summary>
    ''' Written by SendFileCIUSPTAsync on the instance it is called on, not on the login instance it
    ''' creates.
    ''' </summary>
    Private _RequestID As String
    ReadOnly Property RequestID As String
        Get
            Return _RequestID
        End Get
    End Property

    ''' <summary>
    ''' Set only by GetStatusByRequestIDAsync, to the AsyncStatus text of its last valid reply.
    ''' </summary>
    Private _RequestStatus As String
    ReadOnly Property RequestStatus As String
        Get
            Return _RequestStatus
        End Get
    End Property

    ''' <summary>
    ''' Returns the same text as RequestStatus, not a separate error list.
    ''' </summary>
    ReadOnly Property Errors As String
        Get
            Return RequestStatus
        End Get
    End Property

    ''' <summary>
    ''' Splitting on '_' needs at least three parts, and the middle one is returned. For
    ''' "FT_A_123.xml" the parts are "FT", "A" and "123.xml", so the result is "A". With
    ''' "FT_123.xml" there are only two parts, so the result is empty.
    ''' </summary>
    Public Shared Function ExtrairValor(ByVal input As String) As String
        Dim partes() As String = input.Split("_"c)
        If partes.Length >= 3 Then
            Return partes(1)
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' This is the third '_' part with everything from its first '.' removed. For "FT_A_123.xml"
    ''' the result is "123". With four parts, as in "X_A_12_b.xml", the result is still "12", and
    ''' fewer than three parts give an empty string.
    ''' </summary>
    Public Shared Function ExtrairNumero(ByVal input As String) As String
        Dim partes() As String = input.Split("_"c)
        If partes.Length >= 3 Then
            Return partes(2).Split("."c)(0)
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' The result is True only for an HTTP 200 whose JSON has a true IsValid. Any other status, or
    ''' IsValid false or missing, returns False. A non-JSON body makes JObject.Parse throw, and
    ''' because the method has no Try, the exception reaches the caller.
    ''' </summary>
    Public Async Function GetTokenAsync(username_ As String, password_ As String) As Task(Of Boolean)
        Dim success As Boolean

        ' The credential object is serialized to JSON, so the request body carries its UserName
        ' and Password properties.
        Dim networkcredentials As New System.Net.NetworkCredential With {.UserName = username_, .Password = password_}

        ' A new HttpClient is created per call, and no headers are set on it.
        Dim client As New Net.Http.HttpClient

        Dim json As String = JsonConvert.SerializeObject(networkcredentials)

        Dim mediaType As String = "application/json"
        Dim requestContent As New StringContent(json, Encoding.UTF8, mediaType) ' network credentials or username+password

        Dim response As HttpResponseMessage = Await client.PostAsync(TokenUri, requestContent)

        If response.StatusCode = HttpStatusCode.OK Then

            Dim content As String = Await response.Content.ReadAsStringAsync()
            ' TOKEN is inside DATA
            Dim jsonResponse As JObject = JObject.Parse(content)

            ' Only a valid answer logs in; a refused one leaves _token as it was, Nothing on a new
            ' instance.
            If Convert.ToBoolean(jsonResponse("IsValid")) Then
                _token = CType(jsonResponse("Data"), String)
                success = True
            End If

        End If

        Return success

    End Function

    ''' <summary>
    ''' The return value is the HTTP status of the document POST, not of the status check.
    ''' FunctionResult is a ByVal local that only holds the message shown; the caller never sees it.
    ''' Any exception is shown and mapped to InternalServerError.
    ''' </summary>
    Public Async Function SendFileCIUSPTAsync(thefile As XmlDocument, theFileName As String, DocType As String, IssuerNIF As String, myWhatUserName As String, myWhatPassword As String, myDataSource As String, myDataBase As String, myUserName As String, myPassword As String, myIntegratedSecurity As Boolean, FunctionResult As String) As Task(Of System.Net.HttpStatusCode)

        ' token operation - Authentification

        Dim thetoken As New ClassSaphetyApi()

        Try

            Cursor.Current = Cursors.WaitCursor

            ' The login uses a separate instance, so the token travels to the requests below only
            ' through Principal.KeepToken.
            Dim IsAuthenticated As Boolean = Await thetoken.GetTokenAsync(myWhatUserName, myWhatPassword)
            If IsAuthenticated Then
                MessageBox.Show("Autenticação com sucesso!")

                Principal.KeepToken = thetoken.Token
            Else
                MessageBox.Show("Falha na autenticação.")
                ' Nothing is sent when login fails, and the method reports Unauthorized instead.
                Return HttpStatusCode.Unauthorized
            End If

            If Principal.KeepToken Is Nothing Then
                MessageBox.Show("Falha na autenticação.")

            End If

            ' The document's markup is posted as-is, as UTF-8 text with the application/xml
            ' content type.
            Dim theStringContent = thefile.InnerXml

            Dim theHttpClient As New HttpClient()
            ' Example: IssuerNIF "500000000" and DocType "INVOICE" give
            ' ".../processDocument/500000000/INVOICE/PT".
            Dim EndpointUrl As String = SendFileUri.Replace("{IssuerNIF}", IssuerNIF).Replace("{DocumentType}", DocType)
            Dim request As New HttpRequestMessage(HttpMethod.Post, EndpointUrl)
            request.Headers.Add("User-Agent", "ENIGMA AGENT")
            request.Headers.Authorization = New AuthenticationHeaderValue("Bearer", Principal.KeepToken)
            request.Content = New StringContent(theStringContent, System.Text.Encoding.UTF8, "application/xml")

            ' Only status 200 continues below. Any other code returns directly from the final
            ' Return with no message.
            Dim response As HttpResponseMessage = Await theHttpClient.SendAsync(request)

            ' atrasar
            Await Task.Delay(1000)

            If response.StatusCode = HttpStatusCode.OK Then
                ' pode ser tratado via funcao
                Dim content As String = Await response.Content.ReadAsStringAsync()

                ' The raw body is stored first. If IsValid turns out false, RequestID keeps that
                ' whole body and no status check is made.
                _RequestID = content
                Dim jsonResponse As JObject = JObject.Parse(content)

                If Convert.ToBoolean(jsonResponse("IsValid")) Then
                    _RequestID = CType(jsonResponse("Data"), String)

                    ' A null or empty Data compares equal to "" in Visual Basic, so such a reply
                    ' returns 200 without querying the status.
                    If RequestID = "" Then
                        Return response.StatusCode
                    End If

                    ' The status is checked exactly once, with no retry loop. Queued or Running
                    ' replies only tell the user to check again later.
                    Dim LinkURL As String = GetStatusByRequestIDUri.Replace("{RequestId}", RequestID)
                    Console.WriteLine("Status URL: " & LinkURL)

                    Dim statusRequest As New HttpRequestMessage(HttpMethod.Get, LinkURL)
                    statusRequest.Headers.Authorization = New AuthenticationHeaderValue("Bearer", Principal.KeepToken)

                    Dim statusResponse As HttpResponseMessage = Await theHttpClient.SendAsync(statusRequest)
                    Dim statusContent As String = Await statusResponse.Content.ReadAsStringAsync()
                    ' If Data is not a JSON object, DirectCast throws. The Catch then reports
                    ' InternalServerError even though the upload itself returned 200.
                    Dim dataObject As JObject = DirectCast(JObject.Parse(statusContent)("Data"), JObject)

                    ' Get the "AsyncStatus" property from the "Data" object
                    Dim asyncStatus As String = dataObject("AsyncStatus").ToString()

                    ' The match is exact and case-sensitive. Any other AsyncStatus value matches
                    ' no case and shows nothing.
                    Select Case asyncStatus

                        Case "Finished"
                            Dim theDocumentId As String = dataObject("OutboundFinancialDocumentId").ToString()
                            Console.WriteLine("You have created the outbound document id: " & theDocumentId)

                            Dim theNome As String = ExtrairValor(theFileName)
                            Dim theNumero As String = ExtrairNumero(theFileName)

                            Dim theTipo As String
                            ' The upload type is mapped to the one-letter code used for saving:
                            ' "INVOICE" becomes F, "CREDIT_NOTE" becomes C, and every other value
                            ' becomes D.
                            If DocType = "INVOICE" Then
                                theTipo = "F"
                            Else
                                If DocType = "CREDIT_NOTE" Then
                                    theTipo = "C"
                                Else
                                    theTipo = "D"
                                End If
                            End If
                            ' The XML record is saved with the document's ID_DOCFACTURACAO, as the
                            ' PDF path saves it; its série and number come from the file name.
                            Principal.TrataGravaDocFactApi(myIDDocument, theTipo, theNome, theNumero, theDocumentId, "xml", myDataSource, myDataBase, myUserName, myPassword, myIntegratedSecurity)

                            FunctionResult = "O seu pedido foi concluída sem erros."
                            MessageBox.Show(FunctionResult)
                        Case "Queued"
                            FunctionResult = "O seu pedido está na fila para ser processado. Verifique o status novamente em alguns segundos."
                            MessageBox.Show(FunctionResult)
                        Case "Running"
                            FunctionResult = "O seu pedido ainda está em execução. Verifique o status novamente em alguns segundos."
                            MessageBox.Show(FunctionResult)
                        Case "Error"
                            FunctionResult = "O seu pedido apresenta erros, não foi submetido."
                            MessageBox.Show(FunctionResult)

                    End Select

                End If

            End If

            Return response.StatusCode

        Catch ex As Exception
            MessageBox.Show("Erro - SendFileCIUSPTAsync: " & ex.Message)
            Return HttpStatusCode.InternalServerError
        End Try

    End Function

    ''' <summary>
    ''' Any of the {RequestId} URL templates can be passed as TheURL. The caller supplies the token,
    ''' so no login happens here.
    ''' </summary>
    Public Async Function GetStatusByRequestIDAsync(ID As String, token As String, TheURL As String) As Task(Of System.Net.HttpStatusCode)

        Try

            ' Do this means we have the token
            Dim client As New Net.Http.HttpClient

            Dim inputId As String = ID

            Dim LinkURL As String = TheURL.Replace("{RequestId}", inputId)

            Dim request As New HttpRequestMessage(HttpMethod.Get, LinkURL)
            request.Headers.Add("User-Agent", "ENIGMA AGENT")
            request.Headers.Authorization = New AuthenticationHeaderValue("Bearer", token)

            Dim response As HttpResponseMessage = Await client.SendAsync(request)
            If response.StatusCode = HttpStatusCode.OK Then

                Dim content As String = Await response.Content.ReadAsStringAsync()
                Dim jsonResponse As JObject = JObject.Parse(content)

                ' Data must be an object containing AsyncStatus. A null Data makes the indexer
                ' throw, and the Catch reports InternalServerError.
                If Convert.ToBoolean(jsonResponse("IsValid")) Then

                    _RequestStatus = CType(jsonResponse("Data")("AsyncStatus"), String)
                    MessageBox.Show("Estado: " & _RequestStatus)

                End If

            End If

            ' A non-200 reply returns its own code without a message, and _RequestStatus keeps its
            ' previous value.
            Return response.StatusCode

        Catch ex As Exception
            MessageBox.Show("Erro - GetStatusByRequestIDAsync: " & ex.Message)
            Return HttpStatusCode.InternalServerError
        End Try

    End Function

    ''' <summary>
    ''' The document fields come from Principal.myAuxUploadDoc and the PDF from
    ''' Principal.PDFbase64String, so both must be filled before calling; TrataEnvioPDFSaphety does
    ''' this in order. The result is the status message, the error text, or, when Data is empty, the
    ''' FunctionResult passed in.
    ''' </summary>
    Public Shared Async Function PdfAsyncRequest(DocType As String, token As String, myDataSource As String, myDataBase As String, myUserName As String, myPassword As String, myIntegratedSecurity As Boolean, FunctionResult As String) As Task(Of String)
        Try

            Cursor.Current = Cursors.WaitCursor

            Dim thetoken As New ClassSaphetyApi()

            Dim strURL As String = server_api & "PdfAsyncRequest/processDocument"

            Dim destinationEmails As New List(Of Object)

            ' Only the whole e-mail string is trimmed, so "a; b" keeps the leading space on the
            ' second address. A trailing ';' adds an entry with an empty Email. An empty or
            ' missing address list still yields one entry with an empty Email.
            Dim theMaillist() As String = Trim(Principal.myAuxUploadDoc.myClienteEmail).Split(";"c)

            For i As Integer = 0 To UBound(theMaillist)
                Dim emailObj As New Dictionary(Of String, Object) From {
                        {"Email", theMaillist(i)},
                        {"SendAttachment", True},
                        {"LanguageCode", "PT"}
                    }
                destinationEmails.Add(emailObj)
            Next

            ' Every field is sent as trimmed text, including the date and total. The currency is
            ' always EUR.
            Dim payload As New Dictionary(Of String, Object) From {
                {"IntlVatCode", Trim(Principal.myAuxUploadDoc.myNIFFornecedor)},
                {"DocumentType", Trim(DocType)},
                {"DocumentDate", Trim(Principal.myAuxUploadDoc.myDataDocumento)},
                {"DocumentNumber", Trim(Principal.myAuxUploadDoc.myNrDoc)},
                {"ReceiverIntlVatCode", Trim(Principal.myAuxUploadDoc.myNIFCliente)},
                {"ReceiverName", Trim(Principal.myAuxUploadDoc.myNomeCliente)},
                {"DocumentTotal", Trim(Principal.myAuxUploadDoc.myTotalDocumento)},
                {"CurrencyCode", "EUR"},
                {"DestinationEmails", destinationEmails},
                {"SerializedInput", Principal.PDFbase64String},
                {"ContentType", "application/pdf"}
            }

            Using client As New HttpClient()

                client.DefaultRequestHeaders.Authorization = New AuthenticationHeaderValue("Bearer", token)
                client.DefaultRequestHeaders.Accept.Add(New MediaTypeWithQualityHeaderValue("application/json"))

                Dim requestBody As String = JsonConvert.SerializeObject(payload)
                Dim content As New StringContent(requestBody, Encoding.UTF8, "application/json")

                ' The request uses the Bearer header and the JSON Accept header set on the client
                ' above. The status check below reuses the same client.
                Dim response As HttpResponseMessage = Await client.PostAsync(strURL, content)

                ' A three-second pause separates the upload from the single status check below,
                ' which runs only if the upload succeeds.
                Await Task.Delay(3000)

                If response.IsSuccessStatusCode Then

                    Dim responseContent As String = Await response.Content.ReadAsStringAsync()

                    ' Response contains RequestId, e.g.: {"IsValid":true,"Data":"ef7537bd-1e0f-4ab8-8943-eb2e913779d0"}

                    ' quero obter o RequestId para pesquisar pelo satus do PDF
                    Dim theRequestId As String = JObject.Parse(responseContent)("Data").ToString()

                    ' An empty request id skips the status check, and the method ends by returning
                    ' the FunctionResult it received.
                    If theRequestId <> "" Then

                        Dim LinkURL As String = GetStatusPDFRequestID.Replace("{RequestId}", theRequestId)
                        Console.WriteLine("Status URL: " & LinkURL)

                        Dim statusRequest As New HttpRequestMessage(HttpMethod.Get, LinkURL)
                        statusRequest.Headers.Authorization = New AuthenticationHeaderValue("Bearer", token)

                        Dim statusResponse As HttpResponseMessage = Await client.SendAsync(statusRequest)
                        Dim statusContent As String = Await statusResponse.Content.ReadAsStringAsync()
                        Dim dataObject As JObject = DirectCast(JObject.Parse(statusContent)("Data"), JObject)

                        ' Get the "AsyncStatus" property from the "Data" object
                        Dim asyncStatus As String = dataObject("AsyncStatus").ToString()

                        Select Case asyncStatus

                            Case "Finished"

                                Dim theDocumentId As String = dataObject("OutboundFinancialDocumentId").ToString()
                                Console.WriteLine("You have created the outbound document id: " & theDocumentId)

                                FunctionResult = "PDF - O seu pedido foi concluída sem erros."
                                MessageBox.Show(FunctionResult)
                                ' The record is saved only for "Finished". It takes its id, type,
                                ' série and number from myAuxUploadDoc and is tagged "pdf".
                                Principal.TrataGravaDocFactApi(Principal.myAuxUploadDoc.myID_DOCFACTURACAO, Principal.myAuxUploadDoc.myTipoDocumento, Principal.myAuxUploadDoc.mySerie, Principal.myAuxUploadDoc.myNrDoc, theDocumentId, "pdf", myDataSource, myDataBase, myUserName, myPassword, myIntegratedSecurity)
                            Case "Queued"
                                FunctionResult = "O seu pedido está na fila para ser processado. Verifique o status novamente em alguns segundos."
                                MessageBox.Show(FunctionResult)
                            Case "Running"
                                FunctionResult = "O seu pedido ainda está em execução. Verifique o status novamente em alguns segundos"
                                MessageBox.Show(FunctionResult)
                            Case "Error"
                                FunctionResult = "O seu pedido apresenta erros, não foi submetido"
                                MessageBox.Show(FunctionResult)
                        End Select

                        Return FunctionResult

                    End If
                Else
                    ' A rejected upload shows the HTTP code and reason, then returns the
                    ' FunctionResult passed in.
                    MessageBox.Show($"Falha no envio do PDF: {response.StatusCode} - {response.ReasonPhrase}")
                End If

            End Using

            Cursor.Current = Cursors.Default

        Catch ex As Exception
            Return "Erro - envio PDF: " & ex.Message
        End Try

        Return FunctionResult

    End Function

    ''' <summary>
    ''' The steps run in order: load the document data, require a PDF path, encode the PDF, log in,
    ''' map the type code, and start the upload. Each failing step shows a message or exits before
    ''' any request is sent. Being an Async Sub, it cannot be awaited by its caller.
    ''' </summary>
    Public Shared Async Sub TrataEnvioPDFSaphety(the_ID As Long, the_Tipo As String, theFileDocumentPath As String, myDataSource As String, myDataBase As String, myUserName As String, myPassword As String, myIntegratedSecurity As Boolean, myWhatUserName As String, myWhatPassword As String)

        Dim thetoken As New ClassSaphetyApi()

        Try

            ' o primeiro passo é preencher o objecto myAuxUploadDoc
            If Principal.GetDataDoc(the_Tipo, the_ID, myDataSource, myDataBase, myUserName, myPassword, myIntegratedSecurity) = False Then
                Exit Sub
            End If

            ' dá erro caso PDF está em branco
            If theFileDocumentPath = "" Then
                MessageBox.Show("PDF não encontrado!")
                Exit Sub
            End If

            ' Processa o PDF - Get the pdf to Base 64 String
            Principal.Get_Document2Base64(theFileDocumentPath)

            ' get a valid token
            Dim IsAuthenticated As Boolean = Await thetoken.GetTokenAsync(myWhatUserName, myWhatPassword)
            If IsAuthenticated Then
                MessageBox.Show("Autenticação com sucesso!")

                Principal.KeepToken = thetoken._token
            Else
                MessageBox.Show("Falha na autenticação.")
                Exit Sub
            End If

            If Principal.KeepToken Is Nothing Then
                MessageBox.Show("Falha na autenticação.")
                Exit Sub
            End If

            Dim myDocType As String = ""

            ' The mapping is the reverse of the one in SendFileCIUSPTAsync but uses mixed-case
            ' names. A type other than F, C or D sends an empty DocumentType.
            Select Case the_Tipo
                Case "F"
                    myDocType = "Invoice"
                Case "C"
                    myDocType = "Credit_Note"
                Case "D"
                    myDocType = "Debit_Note"
            End Select

            PdfAsyncRequest(myDocType, Principal.KeepToken, myDataSource, myDataBase, myUserName, myPassword, myIntegratedSecurity, "PDF request")

        Catch ex As Exception
            MessageBox.Show("Erro - TrataEnvioPDFSaphety: " & ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' The argument must be an outbound financial document id. Status is read from the
    ''' OutboundFinancialDocument endpoint, not from an async request id. Every exception is caught
    ''' and discarded, so a failed or non-200 call shows nothing.
    ''' </summary>
    Public Shared Async Function EstadoDocumentoSaphety(IDDocument As String, myWhatUserName As String, myWhatPassword As String) As Task

        Dim thetoken As New ClassSaphetyApi()

        Try

            Dim IsAuthenticated As Boolean = Await thetoken.GetTokenAsync(myWhatUserName, myWhatPassword)
            If IsAuthenticated Then
                MessageBox.Show("Autenticação com sucesso!")

                Principal.KeepToken = thetoken._token
            Else
                MessageBox.Show("Falha na autenticação.")
                Exit Function
            End If

            If Principal.KeepToken Is Nothing Then
                MessageBox.Show("Falha na autenticação.")

            End If

            ' apenas pode ser chamada após a geracao do PDF, que ocorre após a geração da Fatura

            Dim client As New HttpClient()

            Dim inputId As String = IDDocument

            Dim LinkURL As String = GetStatusByDocumentPDF.Replace("{RequestId}", inputId)

            Dim request As New HttpRequestMessage(HttpMethod.Get, LinkURL)
            request.Headers.Add("User-Agent", "ENIGMA AGENT")
            request.Headers.Authorization = New AuthenticationHeaderValue("Bearer", Principal.KeepToken)

            Dim response As HttpResponseMessage = Await client.SendAsync(request)
            If response.StatusCode = HttpStatusCode.OK Then

                Dim content As String = Await response.Content.ReadAsStringAsync()
                Dim jsonResponse As JObject = JObject.Parse(content)

                If Convert.ToBoolean(jsonResponse("IsValid")) Then
                    ' Only nine fields of Data are copied into a new object, so the message shows
                    ' a short indented summary rather than the whole reply.
                    Dim theDataObject As JToken = CType(jsonResponse("Data"), JToken)

                    Dim dataSelected As New JObject()
                    dataSelected.Add("DocumentType", theDataObject("DocumentType"))
                    dataSelected.Add("DocumentDate", theDataObject("DocumentDate"))
                    dataSelected.Add("DocumentNumber", theDataObject("DocumentNumber"))
                    dataSelected.Add("DocumentStatus", theDataObject("DocumentStatus"))
                    dataSelected.Add("DocumentSource", theDataObject("DocumentSource"))
                    dataSelected.Add("NotificationStatus", theDataObject("NotificationStatus"))
                    dataSelected.Add("IntegrationStatus", theDataObject("IntegrationStatus"))
                    dataSelected.Add("IntegrationDate", theDataObject("IntegrationDate"))
                    dataSelected.Add("Errors", theDataObject("Errors"))

                    Dim formattedJson As String = dataSelected.ToString(Newtonsoft.Json.Formatting.Indented, New Newtonsoft.Json.JsonConverter() {})
                    MessageBox.Show("Estado: " & formattedJson)

                End If

            End If

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' The first entry of the document's formats array is opened. An empty array or a missing
    ''' DocumentLink throws, and the empty Catch hides that.
    ''' </summary>
    Public Shared Async Function LinkPDFSaphety(IDDocument As String, myWhatUserName As String, myWhatPassword As String) As Task

        Dim thetoken As New ClassSaphetyApi()

        Try

            Dim IsAuthenticated As Boolean = Await thetoken.GetTokenAsync(myWhatUserName, myWhatPassword)
            If IsAuthenticated Then
                MessageBox.Show("Autenticação com sucesso!")

                Principal.KeepToken = thetoken._token
            Else
                MessageBox.Show("Falha na autenticação.")
                Exit Function
            End If

            ' LINK to APP

            Dim client As New HttpClient()

            Dim inputId As String = IDDocument

            Dim LinkURL As String = GetStatusByDocumentKeyUri.Replace("{RequestId}", inputId)

            Dim request As New HttpRequestMessage(HttpMethod.Get, LinkURL)
            request.Headers.Add("User-Agent", "ENIGMA AGENT")
            request.Headers.Authorization = New AuthenticationHeaderValue("Bearer", Principal.KeepToken)

            Dim response As HttpResponseMessage = Await client.SendAsync(request)
            If response.StatusCode = HttpStatusCode.OK Then

                Dim content As String = Await response.Content.ReadAsStringAsync()
                Dim jsonResponse As JObject = JObject.Parse(content)

                If Convert.ToBoolean(jsonResponse("IsValid")) Then
                    Dim documentLink As String = jsonResponse("Data")(0)("DocumentLink").ToString()
                    ' With UseShellExecute the shell opens the link with its registered handler
                    ' instead of treating it as an executable path.
                    Process.Start(New ProcessStartInfo(documentLink) With {.UseShellExecute = True})
                End If

            End If

        Catch ex As Exception

        End Try

    End Function

End Class
