''' <summary>
''' Turns the in-memory batch held in LoteInjuncoes into an XML file, validates it against XSD
''' schemas, and reports each stage on a progress bar. Go_Memory2XmlFile builds the declaration and
''' the root element, then calls three private builders in a fixed chain (applicant, injunctions,
''' fee summary). Each builder appends one section under the root and returns False on an exception,
''' which stops the chain with a message box. When all succeed, the document is saved, its presence
''' on disk is checked, encoding markers become character references, and the file is validated,
''' with any error text written to a log. LoteInjuncoes must be filled beforehand, injNamespace is
''' assigned here before the M_Export2XML_Generic helpers read it, and AuxStrXMLvsXSDValidation
''' carries validation error text from ValidateIt back to this module.
''' </summary>
Public Module M_Export2XML

    ''' <summary>
    ''' Cleared before ValidateIt runs and read right after it; any non-empty text counts as a
    ''' validation failure and becomes the contents of the log file.
    ''' </summary>
    Public AuxStrXMLvsXSDValidation As String

    ''' <summary>
    ''' Source of all exported data; its arrays are read from index 1 to UBound, so element 0 is
    ''' never written.
    ''' </summary>
    Public LoteInjuncoes As clsInjuncoesMemStruct.sInjuncoesExport

    ''' <summary>
    ''' Returns the full path of the saved XML, or an empty string when a section builder fails, the
    ''' saved file is not found on disk, or an exception occurs before the path is assigned; a file
    ''' that fails schema validation still returns its path. Frm is repainted after each progress
    ''' step because all the work runs on the calling thread.
    ''' </summary>
    Public Function Go_Memory2XmlFile(ByRef Frm As System.Windows.Forms.Form, ByRef ProgBar As System.Windows.Forms.ProgressBar, FilePath As String, FileName As String) As String

        Dim DocXML As New System.Xml.XmlDocument
        Dim rootXML As System.Xml.XmlElement, rootXMLDeclaration As System.Xml.XmlDeclaration
        Dim strPath As String

        Dim AuxAtributeFull As System.Xml.XmlAttribute

        Dim RootNode As System.Xml.XmlNode = DocXML.DocumentElement

        Go_Memory2XmlFile = ""

        Try

            ' The bar runs from 0 to 6: 1 after setup, 2 once the root exists, 3, 4 and 5 after
            ' each section, and 6 after the save check.
            ProgBar.Maximum = 6
            ProgBar.Step = 1
            ProgBar.Minimum = 0
            Frm.Refresh()
            ProgBar.Value = 0
            Frm.Refresh()

            ProgBar.Value = 1
            Frm.Refresh()

            ' The declared encoding decides how XmlDocument.Save writes the file, and
            ' Go_ReplaceTags later reads and rewrites the file with the same ISO-8859-1 encoding;
            ' an empty Standalone leaves that attribute out of the declaration.
            rootXMLDeclaration = DocXML.CreateXmlDeclaration("1.0", vbNullString, vbNullString)
            rootXMLDeclaration.Encoding = "ISO-8859-1"

            ' Must be set before any Add_XmlElement or Add_XmlAttribute call, since those helpers
            ' create every node in this namespace with the inj prefix.
            injNamespace = "http://www.tribunaisnet.mj.pt/xml/schemas/dgaj/injun/1.5/Injun.xsd"
            rootXMLDeclaration.Standalone = ""

            ' The document has no element yet, so the reference node is Nothing and the
            ' declaration is appended as the first child; the root appended later lands after it.
            DocXML.InsertBefore(rootXMLDeclaration, DocXML.DocumentElement)
            rootXML = Nothing

            rootXML = DocXML.CreateElement("inj", "loteInjuncoes", injNamespace)

            AuxAtributeFull = DocXML.CreateAttribute("inj", "dataFicheiro", injNamespace)
            ' Builds a year-month-day value with the year padded to four digits and the month and
            ' day to two, so month 3 becomes 03.
            AuxAtributeFull.Value = Format([DateTime].Now.Year, "0000") & "-" & Format([DateTime].Now.Month, "00") & "-" & Format([DateTime].Now.Day, "00")

            rootXML.Attributes.Append(AuxAtributeFull)

            AuxAtributeFull = DocXML.CreateAttribute("inj", "versaoSchema", injNamespace)
            AuxAtributeFull.Value = "1.5"

            rootXML.Attributes.Append(AuxAtributeFull)

            ' The namespace declarations are added as explicit xmlns attributes so that the
            ' prefixes are declared on the root element itself.
            AuxAtributeFull = DocXML.CreateAttribute("xmlns:inj")
            AuxAtributeFull.Value = injNamespace
            rootXML.Attributes.Append(AuxAtributeFull)

            AuxAtributeFull = DocXML.CreateAttribute("xmlns:dgaj")
            AuxAtributeFull.Value = "http://www.tribunaisnet.mj.pt/xml/schemas/dgaj/general/enums/tribunais/1.1/tribunais.xsd"
            rootXML.Attributes.Append(AuxAtributeFull)

            AuxAtributeFull = DocXML.CreateAttribute("xmlns:xsi")
            AuxAtributeFull.Value = "http://www.w3.org/2001/XMLSchema-instance"
            rootXML.Attributes.Append(AuxAtributeFull)

            ' Pairs the namespace with a relative schema file name, separated by a space.
            AuxAtributeFull = DocXML.CreateAttribute("xsi", "schemaLocation", "http://www.w3.org/2001/XMLSchema-instance")
            AuxAtributeFull.Value = "http://www.tribunaisnet.mj.pt/xml/schemas/dgaj/injun/1.5/Injun.xsd InjunLote_1_5.xsd"
            rootXML.Attributes.Append(AuxAtributeFull)

            DocXML.AppendChild(rootXML)

            ProgBar.Value = 2
            Frm.Refresh()

            ' The nested checks fix the order of the root's children as applicant, injunctions,
            ' fee summary, because each builder appends to the end of the root; a False from any
            ' builder skips all later sections and the save.
            If Go_Memory2XML_Requerente(DocXML, rootXML) Then
                ProgBar.Value = 3
                Frm.Refresh()

                If Go_Memory2XML_Injuncoes(DocXML, rootXML) Then
                    ProgBar.Value = 4
                    Frm.Refresh()

                    If Go_Memory2XML_ResumoTaxas(DocXML, rootXML) Then
                        ProgBar.Value = 5
                        Frm.Refresh()


                        ' The path is returned as soon as the file is written, then cleared again
                        ' below if Dir cannot find the file.
                        strPath = Write_XmlFile(DocXML, FilePath, FileName)
                        Go_Memory2XmlFile = strPath

                        Dim ExistFile As Boolean = False

                        ' Dir returns an empty string when no matching file exists; the attribute
                        ' mask lets read-only and archive files be found as well.
                        If Dir(strPath, vbReadOnly Or vbArchive) = "" Then
                            MsgBox("Ocorreu um erro ao gravar o ficheiro «Ficheiro não detectado no disco»!", MsgBoxStyle.Exclamation, "Atenção")
                            strPath = ""
                            Go_Memory2XmlFile = strPath
                        Else
                            ExistFile = True
                        End If

                        ProgBar.Value = 6
                        Frm.Refresh()

                        If ExistFile Then
                            ' Both schema files must be present or validation is skipped with a
                            ' warning; only the injunction schema path is handed to ValidateIt.
                            If Dir(_XSDFilePath & _XSDFileNameInjuncao, vbReadOnly Or vbArchive) <> "" And Dir(_XSDFilePath & _XSDFileNameTribunais, vbReadOnly Or vbArchive) <> "" Then
                                ' Reset so that only errors from this validation are seen.
                                AuxStrXMLvsXSDValidation = ""

                                ' Must run after saving and before validation, because markers the
                                ' helpers wrote into the text only become numeric character
                                ' references here; this call also empties the marker list for the
                                ' next export.
                                M_Export2XML_Generic.Go_ReplaceTags(strPath)
                                ValidateIt(strPath, _XSDFilePath & _XSDFileNameInjuncao)

                                If AuxStrXMLvsXSDValidation <> "" Then
                                    MsgBox("Foram encontrados erros na validação do ficheiro XML!", MsgBoxStyle.Critical, "Atenção")
                                    ' The log takes the XML file name with .xml replaced by .log,
                                    ' so lote.xml gives lote.log, and goes into a LOG subfolder
                                    ' under FilePath, which therefore needs a trailing separator.
                                    Dim AuxLogName = Replace(FileName, ".xml", ".log")
                                    WriteFile(FilePath & "LOG\" & AuxLogName, AuxStrXMLvsXSDValidation, True)

                                    ' If a non-empty path comes back, Windows Explorer opens it
                                    ' without the code waiting for it.
                                    Dim FN As String = Go_SaveAsFile(FilePath & "LOG\" & AuxLogName, ".log", "Log", "log|*.log|todos|*.*")
                                    If FN <> "" Then
                                        Shell("explorer """ & FN & """", AppWinStyle.NormalFocus, False)
                                    End If


                                End If


                            Else
                                MsgBox("Ficheiro(s) de validação (.XSD) não encontrado(s)!" & vbNewLine & "«" & _XSDFileNameInjuncao & "»" & vbNewLine & "«" & _XSDFileNameTribunais & "»", MsgBoxStyle.Exclamation, "Atenção")
                            End If

                        End If

                    Else
                        MsgBox("Erro na gravação dos dados de Resumo Taxas!", MsgBoxStyle.Critical, "Atenção")
                    End If

                Else
                    MsgBox("Erro na gravação dos dados de Injuncoes!", MsgBoxStyle.Critical, "Atenção")
                End If

            Else
                MsgBox("Erro na gravação dos dados de Requerente!", MsgBoxStyle.Critical, "Atenção")
            End If


        Catch ex As Exception
            ' The function then returns the value last assigned, which is the empty string unless
            ' the save had already succeeded; the Finally block drops the document references in
            ' both cases.
            Call ProcessError("Go_Memory2XmlFile", ex.ToString)
        Finally
            rootXML = Nothing
            rootXMLDeclaration = Nothing
            DocXML = Nothing
        End Try

    End Function


    ''' <summary>
    ''' Writes one requerente element under the root with the applicant's identity and address
    ''' attributes, and a nested mandatario element with the same set plus cedula. Attributes passed
    ''' with True are written even when blank, while those passed with False are left out when
    ''' blank, so a missing telefone produces no attribute. Returns False only if an exception
    ''' escapes in this method; failures inside the helpers are caught there and do not change the
    ''' result.
    ''' </summary>
    Private Function Go_Memory2XML_Requerente(ByRef DocXML As System.Xml.XmlDocument, ByRef Root As System.Xml.XmlElement) As Boolean
        Try

            Go_Memory2XML_Requerente = False

            Dim XML_Elem_XMLElement As System.Xml.XmlElement, XML_Req_Element As System.Xml.XmlElement

            With LoteInjuncoes.Requerente
                XML_Elem_XMLElement = Add_XmlElement(DocXML, Root, "requerente", "", True)
                Add_XmlAttribute(DocXML, XML_Elem_XMLElement, "nif", .DadosEntidade.NIF, True)
                Add_XmlAttribute(DocXML, XML_Elem_XMLElement, "bi", .DadosEntidade.BI, False)
                Add_XmlAttribute(DocXML, XML_Elem_XMLElement, "nome", .DadosEntidade.Nome, True)
                Add_XmlAttribute(DocXML, XML_Elem_XMLElement, "morada", .DadosEntidade.Morada, True)
                Add_XmlAttribute(DocXML, XML_Elem_XMLElement, "moradaComplemento", .DadosEntidade.MoradaComplemento, False)
                Add_XmlAttribute(DocXML, XML_Elem_XMLElement, "cp4", .DadosEntidade.CP4, True)
                Add_XmlAttribute(DocXML, XML_Elem_XMLElement, "cp3", .DadosEntidade.CP3, True)
                Add_XmlAttribute(DocXML, XML_Elem_XMLElement, "cpLocalidade", .DadosEntidade.CPLocalidade, True)
                Add_XmlAttribute(DocXML, XML_Elem_XMLElement, "telefone", .DadosEntidade.Telefone, False)
                Add_XmlAttribute(DocXML, XML_Elem_XMLElement, "fax", .DadosEntidade.Fax, False)
                Add_XmlAttribute(DocXML, XML_Elem_XMLElement, "email", .DadosEntidade.Email, False)

                ' The mandatario element is nested inside requerente, not under the root.
                XML_Req_Element = Add_XmlElement(DocXML, XML_Elem_XMLElement, "mandatario", "", True)
                Add_XmlAttribute(DocXML, XML_Req_Element, "nif", .DadosMandatario.DadosEntidade.NIF, True)
                Add_XmlAttribute(DocXML, XML_Req_Element, "bi", .DadosMandatario.DadosEntidade.BI, False)
                Add_XmlAttribute(DocXML, XML_Req_Element, "nome", .DadosMandatario.DadosEntidade.Nome, True)
                Add_XmlAttribute(DocXML, XML_Req_Element, "morada", .DadosMandatario.DadosEntidade.Morada, True)
                Add_XmlAttribute(DocXML, XML_Req_Element, "moradaComplemento", .DadosMandatario.DadosEntidade.MoradaComplemento, False)
                Add_XmlAttribute(DocXML, XML_Req_Element, "cp4", .DadosMandatario.DadosEntidade.CP4, True)
                Add_XmlAttribute(DocXML, XML_Req_Element, "cp3", .DadosMandatario.DadosEntidade.CP3, True)
                Add_XmlAttribute(DocXML, XML_Req_Element, "cpLocalidade", .DadosMandatario.DadosEntidade.CPLocalidade, True)
                Add_XmlAttribute(DocXML, XML_Req_Element, "telefone", .DadosMandatario.DadosEntidade.Telefone, False)
                Add_XmlAttribute(DocXML, XML_Req_Element, "fax", .DadosMandatario.DadosEntidade.Fax, False)
                Add_XmlAttribute(DocXML, XML_Req_Element, "email", .DadosMandatario.DadosEntidade.Email, False)
                Add_XmlAttribute(DocXML, XML_Req_Element, "cedula", .DadosMandatario.Cedula, True)

            End With

            Go_Memory2XML_Requerente = True


        Catch ex As Exception
            Call ProcessError("Go_Memory2XML_Requerente", ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Writes an injuncoes container under the root. For each injunction from index 1 to UBound, it
    ''' adds an injuncao element holding its attributes, an optional complementoCausaPedir text
    ''' child, one contract element and one requerido element per defendant. An array with UBound 0
    ''' yields an empty container; an unset array makes UBound throw, which is caught and returns
    ''' False.
    ''' </summary>
    Private Function Go_Memory2XML_Injuncoes(ByRef DocXML As System.Xml.XmlDocument, ByRef Root As System.Xml.XmlElement) As Boolean

        Try
            Go_Memory2XML_Injuncoes = False

            Dim LenXMLInjuncoes As Long = UBound(LoteInjuncoes.Injuncoes)

            Dim XML_Elem_XMLElement As System.Xml.XmlElement, XML_Req_Element As System.Xml.XmlElement, XML_Sol_Element As System.Xml.XmlElement, XML_CelContrato_Element As System.Xml.XmlElement
            Dim Ix As Long, JX As Long

            Dim CurrentRootElem As System.Xml.XmlElement = Add_XmlElement(DocXML, Root, "injuncoes", "", True)

            With LoteInjuncoes
                For Ix = 1 To LenXMLInjuncoes
                    With .Injuncoes(Ix)
                        XML_Elem_XMLElement = Add_XmlElement(DocXML, CurrentRootElem, "injuncao", "", True)
                        Add_XmlAttribute(DocXML, XML_Elem_XMLElement, "numSeq", .NumSeq, True)
                        Add_XmlAttribute(DocXML, XML_Elem_XMLElement, "nReferencia", .nReferencia, False)
                        Add_XmlAttribute(DocXML, XML_Elem_XMLElement, "capital", .Capital, True)
                        Add_XmlAttribute(DocXML, XML_Elem_XMLElement, "juros", .Juros, False)
                        Add_XmlAttribute(DocXML, XML_Elem_XMLElement, "jurosTaxa", .JurosTaxa, False)
                        Add_XmlAttribute(DocXML, XML_Elem_XMLElement, "jurosData", .JurosData, False)
                        Add_XmlAttribute(DocXML, XML_Elem_XMLElement, "outroValor", .OutroValor, False)
                        Add_XmlAttribute(DocXML, XML_Elem_XMLElement, "taxaJustica", .TaxaJustica, True)
                        Add_XmlAttribute(DocXML, XML_Elem_XMLElement, "causaPedir", .CausaPedir, True)
                        Add_XmlAttribute(DocXML, XML_Elem_XMLElement, "contratoData", .ContratoData, True)
                        Add_XmlAttribute(DocXML, XML_Elem_XMLElement, "contratoDataInicio", .ContratoDataInicio, False)
                        Add_XmlAttribute(DocXML, XML_Elem_XMLElement, "contratoDataFim", .ContratoDataFim, False)
                        Add_XmlAttribute(DocXML, XML_Elem_XMLElement, "notifEmail", .NotifEmail, True)
                        Add_XmlAttribute(DocXML, XML_Elem_XMLElement, "tipoTransComercial", .TipoTransaccaoComercial, True)
                        Add_XmlAttribute(DocXML, XML_Elem_XMLElement, "distribuicao", .Distribuicao, True)
                        Add_XmlAttribute(DocXML, XML_Elem_XMLElement, "distribCodTrib", .DistribCodTrib, False)
                        ' Unlike the other fields, this one is a child element with text content,
                        ' and it is omitted when blank.
                        Add_XmlElement(DocXML, XML_Elem_XMLElement, "complementoCausaPedir", .ComplementoCausaPedir, False)

                        ' CelContrato 1 writes the non-consumer contract element; 2 writes the
                        ' consumer contract element with ComportaClausulasGerais true, and any
                        ' other value, such as 0 or 3, writes it with false.
                        If .CelContrato = 1 Then
                            Add_XmlElement(DocXML, XML_Elem_XMLElement, "contratoNaoCelebradoComConsumidor", "", True)
                        Else
                            XML_CelContrato_Element = Add_XmlElement(DocXML, XML_Elem_XMLElement, "contratoCelebradoComConsumidor", "", True)
                            If .CelContrato = 2 Then
                                Add_XmlAttribute(DocXML, XML_CelContrato_Element, "ComportaClausulasGerais", "true", True)
                            Else
                                Add_XmlAttribute(DocXML, XML_CelContrato_Element, "ComportaClausulasGerais", "false", True)
                            End If
                        End If

                        ' Defendants are also read from index 1, so a UBound of 0 writes no
                        ' requerido for this injunction.
                        For JX = 1 To UBound(.Requeridos)
                            XML_Req_Element = Add_XmlElement(DocXML, XML_Elem_XMLElement, "requerido", "", True)
                            ' Here nif is optional while nome and the address parts stay
                            ' mandatory, unlike the applicant, where nif is required.
                            Add_XmlAttribute(DocXML, XML_Req_Element, "nif", .Requeridos(JX).NIF, False)
                            Add_XmlAttribute(DocXML, XML_Req_Element, "bi", .Requeridos(JX).BI, False)
                            Add_XmlAttribute(DocXML, XML_Req_Element, "nome", .Requeridos(JX).Nome, True)
                            Add_XmlAttribute(DocXML, XML_Req_Element, "morada", .Requeridos(JX).Morada, True)
                            Add_XmlAttribute(DocXML, XML_Req_Element, "moradaComplemento", .Requeridos(JX).MoradaComplemento, False)
                            Add_XmlAttribute(DocXML, XML_Req_Element, "cp4", .Requeridos(JX).CP4, True)
                            Add_XmlAttribute(DocXML, XML_Req_Element, "cp3", .Requeridos(JX).CP3, True)
                            Add_XmlAttribute(DocXML, XML_Req_Element, "cpLocalidade", .Requeridos(JX).CPLocalidade, True)
                            Add_XmlAttribute(DocXML, XML_Req_Element, "telefone", .Requeridos(JX).Telefone, False)
                            Add_XmlAttribute(DocXML, XML_Req_Element, "fax", .Requeridos(JX).Fax, False)
                            Add_XmlAttribute(DocXML, XML_Req_Element, "email", .Requeridos(JX).Email, False)

                            Add_XmlAttribute(DocXML, XML_Req_Element, "domicilioConvencionado", .Requeridos(JX).domicilioConvencionado, True)

                            ' One notification child is written for each of the three known
                            ' values; any other value leaves the requerido without one.
                            Select Case .Requeridos(JX).TipoNotificacao
                                Case clsInjuncoesMemStruct.eTipoNotificacao.notifTribunal
                                    Add_XmlElement(DocXML, XML_Req_Element, "notifTribunal", "", True)

                                Case clsInjuncoesMemStruct.eTipoNotificacao.notifMandatario
                                    Add_XmlElement(DocXML, XML_Req_Element, "notifMandatario", "", True)

                                Case clsInjuncoesMemStruct.eTipoNotificacao.notifSolicitador
                                    ' Carries the entity attributes of SolicitadorExecucao plus
                                    ' cedula, with nif, nome, the address parts and cedula always
                                    ' written.
                                    XML_Sol_Element = Add_XmlElement(DocXML, XML_Req_Element, "notifSolicitador", "", True)
                                    Add_XmlAttribute(DocXML, XML_Sol_Element, "nif", .Requeridos(JX).SolicitadorExecucao.DadosEntidade.NIF, True)
                                    Add_XmlAttribute(DocXML, XML_Sol_Element, "bi", .Requeridos(JX).SolicitadorExecucao.DadosEntidade.BI, False)
                                    Add_XmlAttribute(DocXML, XML_Sol_Element, "nome", .Requeridos(JX).SolicitadorExecucao.DadosEntidade.Nome, True)
                                    Add_XmlAttribute(DocXML, XML_Sol_Element, "morada", .Requeridos(JX).SolicitadorExecucao.DadosEntidade.Morada, True)
                                    Add_XmlAttribute(DocXML, XML_Sol_Element, "moradaComplemento", .Requeridos(JX).SolicitadorExecucao.DadosEntidade.MoradaComplemento, False)
                                    Add_XmlAttribute(DocXML, XML_Sol_Element, "cp4", .Requeridos(JX).SolicitadorExecucao.DadosEntidade.CP4, True)
                                    Add_XmlAttribute(DocXML, XML_Sol_Element, "cp3", .Requeridos(JX).SolicitadorExecucao.DadosEntidade.CP3, True)
                                    Add_XmlAttribute(DocXML, XML_Sol_Element, "cpLocalidade", .Requeridos(JX).SolicitadorExecucao.DadosEntidade.CPLocalidade, True)
                                    Add_XmlAttribute(DocXML, XML_Sol_Element, "telefone", .Requeridos(JX).SolicitadorExecucao.DadosEntidade.Telefone, False)
                                    Add_XmlAttribute(DocXML, XML_Sol_Element, "Fax", .Requeridos(JX).SolicitadorExecucao.DadosEntidade.Fax, False)
                                    Add_XmlAttribute(DocXML, XML_Sol_Element, "email", .Requeridos(JX).SolicitadorExecucao.DadosEntidade.Email, False)
                                    Add_XmlAttribute(DocXML, XML_Sol_Element, "cedula", .Requeridos(JX).SolicitadorExecucao.Cedula, True)


                            End Select

                            ' DoEvents lets the form repaint and handle messages during long
                            ' batches, since the export runs on the UI thread.
                            System.Windows.Forms.Application.DoEvents()

                        Next JX

                    End With
                    System.Windows.Forms.Application.DoEvents()
                Next Ix
            End With

            Go_Memory2XML_Injuncoes = True

        Catch ex As Exception
            Call ProcessError("Go_Memory2XML_Injuncoes", ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Always writes a resumoTaxas container, then one taxa element per entry from index 1 to
    ''' UBound, whose quantity and value are always written. An exception, such as UBound on an
    ''' unset array, returns False.
    ''' </summary>
    Private Function Go_Memory2XML_ResumoTaxas(ByRef DocXML As System.Xml.XmlDocument, ByRef Root As System.Xml.XmlElement) As Boolean

        Try

            Go_Memory2XML_ResumoTaxas = False

            Dim XML_Elem_XMLElement As System.Xml.XmlElement, XML_ResumoTaxas_Elem As System.Xml.XmlElement

            Dim LenXMLResumoTaxas As Long, JX As Long

            With LoteInjuncoes

                XML_Elem_XMLElement = Add_XmlElement(DocXML, Root, "resumoTaxas", "", True)

                LenXMLResumoTaxas = UBound(.ResumoTaxas)

                For JX = 1 To LenXMLResumoTaxas
                    XML_ResumoTaxas_Elem = Add_XmlElement(DocXML, XML_Elem_XMLElement, "taxa", "", True)
                    Add_XmlAttribute(DocXML, XML_ResumoTaxas_Elem, "taxaQuantidade", .ResumoTaxas(JX).TaxaQuantidade, True)
                    Add_XmlAttribute(DocXML, XML_ResumoTaxas_Elem, "taxaValor", .ResumoTaxas(JX).TaxaValor, True)
                    System.Windows.Forms.Application.DoEvents()
                Next JX
            End With
            Go_Memory2XML_ResumoTaxas = True

        Catch ex As Exception
            Call ProcessError("Go_Memory2XML_ResumoTaxas", ex.ToString)
        End Try
    End Function


End Module
