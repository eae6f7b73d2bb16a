Option Compare Text

Imports Util.o.Log.clsMain
Imports System.Data.SqlClient
Imports MileVex.SAFTPT2XML

''' <summary>
''' The line fills of the 1.04 invoices and working documents, and the payments (receipts, TIPO
''' 'R') of both versions. Lines are read from FACTURACAO_LINHAS as the 1.03 export reads them.
''' </summary>
Partial Module M_PridaTec_104

    ''' <summary>
    ''' Replaces every invoice and working-document ProductDescription when myConfidentiality is
    ''' set; payment lines take their Description from DES regardless.
    ''' </summary>
    Private Const TEXTO_SEGREDO_PROFISSIONAL As String = "PROTECÇÃO AO ABRIGO DO SEGREDO PROFISSIONAL, Artigo 92.º da Lei n.º 145/2015 de 9 de setembro"
    ''' <summary>
    ''' Paired with code M99 whenever a zero-rate line gets no exemption code from its document, its
    ''' parameters or the receipt's parent document.
    ''' </summary>
    Private Const TEXTO_NAO_SUJEITO As String = "Não sujeito; não tributado"

    ''' <summary>
    ''' Shared by all three fills. The LEFT OUTER JOIN keeps lines that have no tax row, leaving
    ''' TAXCODE_DES, TAXA and TAXCODE as DBNull for them. ORDER BY ID_LINHA makes the output follow
    ''' the lines' ids.
    ''' </summary>
    Private Function Get_SQL_Linhas(ByVal ID_FACTURACAO As Long) As String
        Return "SELECT FACTURACAO_LINHAS.*, FACTURACAO_TAXAS.TAXCODE_DES, FACTURACAO_TAXAS.TAXA, FACTURACAO_TAXAS.TAXCODE " &
               "FROM FACTURACAO_LINHAS LEFT OUTER JOIN FACTURACAO_TAXAS ON FACTURACAO_LINHAS.ID_TAXA=FACTURACAO_TAXAS.ID_TAXA " &
               "WHERE FACTURACAO_LINHAS.ID_FACTURACAO = " & ID_FACTURACAO & " ORDER BY FACTURACAO_LINHAS.ID_LINHA"
    End Function

    ''' <summary>Two decimals with a dot, e.g. 1234.5 gives "1234.50".</summary>
    Private Function Get_Valor(ByVal Valor As Double) As String
        ' The format always keeps at least one integer digit, e.g. 0.5 gives "0.50" and -3 gives
        ' "-3.00". A culture that writes a decimal comma is turned to a dot, which also lets Val
        ' read these strings back correctly further down.
        Return Replace(Format(Valor, "##########0.00"), ",", ".")
    End Function

    ''' <summary>
    ''' The line's (DebitAmount, CreditAmount): an FT line's negative debit goes to the debit side,
    ''' every other amount to the opposite side of where it was entered. Annulled documents carry no
    ''' negative amounts.
    ''' </summary>
    Private Function Get_Valores_DebCred(ByVal oDataReader As SqlDataReader, ByVal TIPO As String, ByVal Anulado As Boolean) As String()
        Dim Valores() As String
        ' Index 0 is the DebitAmount and index 1 the CreditAmount. Example: an F line with
        ' VALOR_DEBITO -50 and VALOR_CREDITO 0 gives ("50.00", "0.00"); any line with VALOR_DEBITO
        ' 100 and VALOR_CREDITO 0 gives ("0.00", "100.00"). Trim lets a padded TIPO match, and
        ' Option Compare Text makes "f" match as well.
        If Trim(TIPO) = "F" And oDataReader.Item("VALOR_DEBITO") < 0 Then
            Valores = {Get_Valor(oDataReader.Item("VALOR_DEBITO") * -1), Get_Valor(oDataReader.Item("VALOR_CREDITO"))}
        Else
            Valores = {Get_Valor(oDataReader.Item("VALOR_CREDITO")), Get_Valor(oDataReader.Item("VALOR_DEBITO"))}
        End If
        ' Val reads the dot-formatted strings, so "-12.30" is -12.3 and is replaced by "0" (not
        ' "0.00"). Positive amounts of an annulled document are kept as they are.
        If Anulado Then
            If Val(Valores(0)) < 0 Then Valores(0) = "0"
            If Val(Valores(1)) < 0 Then Valores(1) = "0"
        End If
        Return Valores
    End Function

    ''' <summary>The line the file writes: DebitAmount when above zero, else CreditAmount.</summary>
    Private Sub Add_Totais(ByVal Valores() As String, ByRef TotDebito As Double, ByRef TotCredito As Double)
        ' Only one side is counted per line: ("20.00", "5.00") adds 20 to the debit total and
        ' nothing to the credit total. Zero or negative debit counts the credit side instead. The
        ' totals are ByRef, so they accumulate across every call on the caller's fields.
        If Val(Valores(0)) > 0 Then
            TotDebito += Val(Valores(0))
        Else
            TotCredito += Val(Valores(1))
        End If
    End Sub

    ''' <summary>
    ''' A VAT line of an invoice (an advance or provision movement at 0%) is not exported as a line
    ''' of its own, as in the 1.03 export.
    ''' </summary>
    Private Function Is_LinhaIVA(ByVal oDataReader As SqlDataReader, ByVal TIPO As String) As Boolean
        ' The And and Or operators here evaluate every operand. A TAXA that is DBNull from the
        ' join becomes "" and Val gives 0, so a movement line with no tax row also counts as a VAT
        ' line. Option Compare Text makes "p" and "a" match too.
        Return (oDataReader.Item("MOVDEBITO") = "P" Or oDataReader.Item("MOVDEBITO") = "A") And Trim(TIPO) = "F" And
            Val(oDataReader.Item("TAXA").ToString) = 0 And oDataReader.Item("ID_T_MOV") > 0
    End Function

    ''' <summary>
    ''' Fills the lines of invoice idx and adds the amounts of a document that is not annulled to
    ''' the SalesInvoices totals. An invoice without lines gets one line at zero.
    ''' </summary>
    Private Function Fill_SAFTPT_MasterFiles_SourceDocumentsDetail(ByVal idx As Long, ByVal ID_FACTURACAO As Long, ByVal ID_PARENT As Long, ByVal TIPO As String, ByVal MOTIVONC As String) As Boolean
        Dim oSQL As New cSQL
        Dim oDataReader As SqlDataReader = Nothing
        Dim Linhas() As ClsSAFTPT2XML_104.tLine = Nothing
        Dim iLine As Long = 0
        Dim Valores() As String

        Try
            ' Stays False if anything throws; the exception is only logged, and the caller sees
            ' False.
            Fill_SAFTPT_MasterFiles_SourceDocumentsDetail = False
            oSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            ' Opens its own connection from the PP settings; the Finally block ends the reader and
            ' closes that connection on every path.
            oDataReader = oSQL.JExecuteSQL(Get_SQL_Linhas(ID_FACTURACAO), True, False)

            With SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(idx)
                ' The annulled status comes from the invoice header, which must already be filled
                ' at idx before this is called.
                Dim Anulado As Boolean = (.DocumentStatus.InvoiceStatus = "A")

                ' AndAlso stops before Read when the query reported an error, so the loop ends
                ' with no lines rather than calling Read.
                Do While oSQL.ErrorNumber = 0 AndAlso oDataReader.Read()
                    ' Skipped VAT lines do not advance iLine, so Linhas stays dense with no empty
                    ' slots.
                    If Not Is_LinhaIVA(oDataReader, TIPO) Then
                        ReDim Preserve Linhas(iLine)
                        With Linhas(iLine)
                            ' LineNumber is the database line id, not a running count, so numbers
                            ' need not start at 1 or be consecutive.
                            .LineNumber = oDataReader.Item("ID_LINHA")
                            ' Order references point at the parent document (ID_PARENT) for every
                            ' invoice type except NC.
                            If SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(idx).InvoiceType <> "NC" Then
                                .OrderReferences.OriginatingON = SAFT_Get_OrderNumber(ID_PARENT, "")
                                .OrderReferences.OrderDate = SAFT_Get_OrderDate(ID_PARENT)
                            End If
                            ' Types C and D with a parent get one CreditNote reference, cut to 60
                            ' characters, with the reason cut to 50.
                            If (Trim(TIPO) = "C" Or Trim(TIPO) = "D") And ID_PARENT > 0 Then
                                ReDim .References.CreditNote(0)
                                .References.CreditNote(0).Reference = Left(SAFT_Get_OrderNumber(ID_PARENT, ""), 60)
                                .References.CreditNote(0).Reason = Left(Trim(MOTIVONC), 50)
                            End If
                            ' A negative unit price is written as its absolute value under product
                            ' code DSJUR, or as "0" when the invoice is annulled. The sign itself
                            ' is carried by the debit/credit split below.
                            If oDataReader.Item("VALOR_UNITARIO") < 0 Then
                                .UnitPrice = IIf(Anulado, "0", Get_Valor(oDataReader.Item("VALOR_UNITARIO") * -1))
                                .ProductCode = "DSJUR"
                            Else
                                .UnitPrice = Get_Valor(oDataReader.Item("VALOR_UNITARIO"))
                                .ProductCode = Trim(oDataReader.Item("PRODUCTCODE"))
                            End If
                            ' DES and PRODUCTDES are cut to 60 characters; trimming happens first,
                            ' so leading spaces do not use up that length.
                            .ProductDescription = IIf(myConfidentiality, TEXTO_SEGREDO_PROFISSIONAL, Left(Trim(oDataReader.Item("DES")), 60))
                            .Quantity = Get_Valor(oDataReader.Item("QT"))
                            .UnitOfMeasure = Trim(oDataReader.Item("UNITOFMEASURE").ToString)
                            ' An empty or DBNull unit of measure falls back to "UN".
                            If .UnitOfMeasure = "" Then .UnitOfMeasure = "UN"
                            .TaxPointDate = FormatStrDate(oDataReader.Item("TAXPOINTDATE"))
                            .Description = Left(Trim(oDataReader.Item("PRODUCTDES")), 60)

                            ' The amounts are written even for an annulled invoice, but only a
                            ' live invoice adds to the SalesInvoices totals.
                            Valores = Get_Valores_DebCred(oDataReader, TIPO, Anulado)
                            .DebitAmount = Valores(0)
                            .CreditAmount = Valores(1)
                            If Not Anulado Then Add_Totais(Valores, auxTotDEBITO_SourceDocuments, auxTotCREDITO_SourceDocuments)

                            ' With no tax row the Tax fields are left as they were. The zero-rate
                            ' test below then decides whether the exemption is applied.
                            If Not IsDBNull(oDataReader.Item("TAXCODE_DES")) Then
                                .Tax.TaxType = Left(Trim(oDataReader.Item("TAXCODE_DES")), 3)
                                .Tax.TaxCode = Trim(oDataReader.Item("TAXCODE"))
                                .Tax.TaxPercentage = CDbl2Str(oDataReader.Item("TAXA"), ",", ".", True)
                                .Tax.TaxCountryRegion = SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(idx).TaxCountryRegion
                            End If
                            ' The exemption comes from the invoice header. When the header has no
                            ' code, the line gets M99 with the not-subject text instead.
                            If Val(.Tax.TaxPercentage) = 0 Then
                                .TaxExemptionCode = SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(idx).TaxExemptionCode
                                .TaxExemptionReason = SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(idx).TaxExemptionReason
                                If .TaxExemptionCode = "" Then
                                    .TaxExemptionCode = "M99"
                                    .TaxExemptionReason = TEXTO_NAO_SUJEITO
                                End If
                            End If
                            .SettlementAmount = "0"
                        End With
                        iLine += 1
                    End If
                Loop

                ' Also reached when every row was a skipped VAT line, not only when the query
                ' returned nothing. The single zero placeholder adds nothing to the totals.
                If iLine = 0 Then
                    ReDim Linhas(0)
                    With Linhas(0)
                        .LineNumber = "0"
                        .ProductCode = "SJURHON"
                        .ProductDescription = "Prestação de Serviços Jurídicos"
                        .Description = .ProductDescription
                        .Quantity = "0.00"
                        .UnitOfMeasure = "Un"
                        .UnitPrice = "0.00"
                        ' The tax point date is the invoice's own date, since there is no line row
                        ' to take it from.
                        .TaxPointDate = SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(idx).InvoiceDate
                        .DebitAmount = "0.00"
                        .CreditAmount = "0.00"
                        .Tax.TaxType = "IVA"
                        .Tax.TaxCode = "NOR"
                        .Tax.TaxPercentage = "0"
                        .Tax.TaxCountryRegion = "PT"
                        .TaxExemptionCode = "M99"
                        .TaxExemptionReason = TEXTO_NAO_SUJEITO
                        .SettlementAmount = "0"
                    End With
                End If
                ' Assigning the array replaces any lines the invoice held before, so calling this
                ' twice for the same idx does not duplicate them.
                .Line = Linhas
            End With

            Fill_SAFTPT_MasterFiles_SourceDocumentsDetail = True
        Catch ex As Exception
            WriteLog(ex.ToString, eLogtype.ErrorLog, False)
        Finally
            ' Runs after both success and exception. oDataReader may still be Nothing if the
            ' failure came before the query.
            oSQL.JEndExecuteSQL(oDataReader)
            oSQL.SqlCloseConnection()
            oSQL = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Fills the lines of working document idx, with the document's country and exemption, and
    ''' adds the amounts of a document that is not annulled to the WorkingDocuments totals.
    ''' </summary>
    Private Function Fill_SAFTPT_MasterFiles_WorkingDocumentsDetail(ByVal idx As Long, ByVal ID_FACTURACAO As Long, ByVal TIPO As String, ByVal CountryCode As String, ByVal ReasonCode As String, ByVal Reason As String) As Boolean
        Dim oSQL As New cSQL
        Dim oDataReader As SqlDataReader = Nothing
        Dim Linhas() As ClsSAFTPT2XML_104.tLine_WD = Nothing
        Dim iLine As Long = 0
        Dim Valores() As String

        Try
            ' Same connection, logging and return pattern as the invoice fill.
            Fill_SAFTPT_MasterFiles_WorkingDocumentsDetail = False
            oSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            oDataReader = oSQL.JExecuteSQL(Get_SQL_Linhas(ID_FACTURACAO), True, False)

            With SAFTPT_104.WorkingDocuments.WorkDocument(idx)
                ' The annulled flag comes from the WorkStatus of the working document, which must
                ' already be filled at idx.
                Dim Anulado As Boolean = (.DocumentStatus.WorkStatus = "A")

                ' Unlike invoices, no VAT line is skipped. There is no placeholder either, so a
                ' document without lines is left with Line set to Nothing.
                Do While oSQL.ErrorNumber = 0 AndAlso oDataReader.Read()
                    ReDim Preserve Linhas(iLine)
                    With Linhas(iLine)
                        .LineNumber = oDataReader.Item("ID_LINHA")
                        .ProductCode = Trim(oDataReader.Item("PRODUCTCODE"))
                        .ProductDescription = IIf(myConfidentiality, TEXTO_SEGREDO_PROFISSIONAL, Left(Trim(oDataReader.Item("DES")), 60))
                        .Quantity = Get_Valor(oDataReader.Item("QT"))
                        .UnitOfMeasure = Trim(oDataReader.Item("UNITOFMEASURE").ToString)
                        If .UnitOfMeasure = "" Then .UnitOfMeasure = "UN"
                        ' The absolute value is used even for annulled documents, and ProductCode
                        ' always comes from the row.
                        .UnitPrice = Get_Valor(Math.Abs(oDataReader.Item("VALOR_UNITARIO")))
                        .TaxPointDate = FormatStrDate(oDataReader.Item("TAXPOINTDATE"))
                        .Description = Left(Trim(oDataReader.Item("PRODUCTDES")), 60)

                        Valores = Get_Valores_DebCred(oDataReader, TIPO, Anulado)
                        .DebitAmount = Valores(0)
                        .CreditAmount = Valores(1)
                        If Not Anulado Then Add_Totais(Valores, auxTotDEBITO_WorkingDocuments, auxTotCREDITO_WorkingDocuments)

                        ' ToString turns a DBNull from the join into "", so lines with no tax row
                        ' get empty TaxType and TaxCode and a rate read as 0.
                        .Tax.TaxType = Left(Trim(oDataReader.Item("TAXCODE_DES").ToString), 3)
                        .Tax.TaxCode = Trim(oDataReader.Item("TAXCODE").ToString)
                        .Tax.TaxPercentage = CDbl2Str(Val(oDataReader.Item("TAXA").ToString), ",", ".", True)
                        .Tax.TaxCountryRegion = CountryCode
                        ' The exemption comes from the caller's ReasonCode and Reason. An empty
                        ' ReasonCode gives M99 with the not-subject text.
                        If Val(.Tax.TaxPercentage) = 0 Then
                            .TaxExemptionCode = IIf(ReasonCode <> "", ReasonCode, "M99")
                            .TaxExemptionReason = IIf(ReasonCode <> "", Reason, TEXTO_NAO_SUJEITO)
                        End If
                        .SettlementAmount = "0"
                    End With
                    iLine += 1
                Loop
                ' Assigning the array replaces any earlier lines of this working document.
                .Line = Linhas
            End With

            Fill_SAFTPT_MasterFiles_WorkingDocumentsDetail = True
        Catch ex As Exception
            WriteLog(ex.ToString, eLogtype.ErrorLog, False)
        Finally
            oSQL.JEndExecuteSQL(oDataReader)
            oSQL.SqlCloseConnection()
            oSQL = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Fills the payments of the period: one Payment per receipt (FACTURACAO TIPO 'R'), whose
    ''' lines settle the document in ID_PARENT, with the count and the debit and credit totals of
    ''' the receipts that are not annulled. Fills the structure of the version being exported
    ''' (PP.SAFTVersion).
    ''' </summary>
    Public Function Fill_SAFTPT_MasterFiles_SourceDocumentsPayments() As Boolean
        Dim oSQL As New cSQL
        Dim mySQL As String
        Dim oDataReader As SqlDataReader = Nothing
        Dim oSQL2 As New cSQL
        Dim oDataReader2 As SqlDataReader = Nothing
        Dim Pagamentos() As ClsSAFTPT2XML_104.tPayment = Nothing
        Dim iPag As Long = 0
        Dim Valores() As String

        Try
            Fill_SAFTPT_MasterFiles_SourceDocumentsPayments = False
            ' The totals are reset before reading, so a second run starts at zero instead of
            ' adding to the first run's figures.
            SafTPtBase.PaymentsTotalDocs = 0
            SafTPtBase.PaymentsTotalDebit = 0
            SafTPtBase.PaymentsTotalCredit = 0

            oSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            ' The COALESCE calls give "0" for a missing ATCUD and "" for missing source ids. The
            ' self-join on ID_PARENT brings in the settled document's TIPO and number, which the
            ' exemption lookup needs.
            mySQL = "SELECT FACTURACAO.*, COALESCE(FACTURACAO_CERT.ATCUD,'0') AS FACTURACAO_CERT_ATCUD, COALESCE(FACTURACAO.SOURCEID,'') AS FACTURACAO_SOURCEID, " &
                    "COALESCE(FACTURACAO.STATUSSOURCEID,'') AS FACTURACAO_STATUSSOURCEID, COALESCE(PARENT.TIPO,'') AS PARENT_TIPO, COALESCE(PARENT.ID_DOCFACTURACAO,0) AS PARENT_ID_DOCFACTURACAO " &
                    "FROM FACTURACAO LEFT OUTER JOIN FACTURACAO_CERT ON FACTURACAO.ID_FACTURACAO=FACTURACAO_CERT.ID_FACTURACAO " &
                    "LEFT OUTER JOIN FACTURACAO PARENT ON FACTURACAO.ID_PARENT=PARENT.ID_FACTURACAO " &
                    "WHERE FACTURACAO.TIPO = 'R' AND FACTURACAO.DATA >= '" & SafTPtBase.AnoFiscal & "-" & SafTPtBase.MesFiscal & "-01' " &
                    "AND FACTURACAO.DATA <= '" & SafTPtBase.AnoFiscalFim & "-" & SafTPtBase.MesfiscalFim & "-31' ORDER BY FACTURACAO.SERIE, FACTURACAO.NRDOC"
            oDataReader = oSQL.JExecuteSQL(mySQL, True, False)

            ' Each pass builds one Payment from one receipt row; receipts come in series and
            ' number order.
            Do While oSQL.ErrorNumber = 0 AndAlso oDataReader.Read()
                ReDim Preserve Pagamentos(iPag)
                With Pagamentos(iPag)
                    ' Example: series "A" and number 12 give "RG A/12".
                    .PaymentRefNo = "RG " & Trim(oDataReader.Item("SERIE")) & "/" & Trim(oDataReader.Item("NRDOC"))
                    .ATCUD = Trim(oDataReader.Item("FACTURACAO_CERT_ATCUD"))
                    ' An ATCUD stored as blank spaces trims to "" and is also written as "0".
                    If .ATCUD = "" Then .ATCUD = "0"
                    .Period = oDataReader.Item("INVOICE_PERIOD")
                    .TransactionDate = FormatStrDate(oDataReader.Item("DATA"))
                    .PaymentType = "RG"
                    .Description = Trim(oDataReader.Item("OBSERVACOES").ToString)
                    .SystemID = Trim(oDataReader.Item("ID_FACTURACAO"))
                    .SystemEntryDate = Trim(DataHora2DateTimeStr(oDataReader.Item("SYSTEM_ENTRY_DATE"), "-", "T"))
                    ' Any ANULADO other than 1 gives status "N". The status date is the system
                    ' entry date.
                    .DocumentStatus.PaymentStatus = IIf(oDataReader.Item("ANULADO") = 1, "A", "N")
                    .DocumentStatus.PaymentStatusDate = .SystemEntryDate
                    .DocumentStatus.SourceID = Trim(oDataReader.Item("FACTURACAO_STATUSSOURCEID"))
                    .DocumentStatus.SourcePayment = "P"
                    .SourceID = Trim(oDataReader.Item("FACTURACAO_SOURCEID"))
                    .CustomerID = oDataReader.Item("ID_CLIENTE")
                    ' Regularizations are subtracted from each total. Example: net 100 and VAT 23,
                    ' with regularizations 10 and 2.3, give NetTotal "90.00", TaxPayable "20.70"
                    ' and GrossTotal "110.70". GrossTotal is also written as the payment amount.
                    .DocumentTotals.TaxPayable = Get_Valor(oDataReader.Item("TOTALIVA") - oDataReader.Item("REGULARIZAIVA"))
                    .DocumentTotals.NetTotal = Get_Valor(oDataReader.Item("TOTALSEMIVAIRS") - oDataReader.Item("REGULARIZASEMIVAIRS"))
                    .DocumentTotals.GrossTotal = Get_Valor(oDataReader.Item("TOTALSEMIVAIRS") + oDataReader.Item("TOTALIVA") - (oDataReader.Item("REGULARIZASEMIVAIRS") + oDataReader.Item("REGULARIZAIVA")))
                    .PaymentMethod.PaymentMechanism = "OU"
                    .PaymentMethod.PaymentAmount = .DocumentTotals.GrossTotal
                    .PaymentMethod.PaymentDate = .TransactionDate

                    Dim CodigoIsencao As String = ""
                    Dim MotivoIsencao As String = ""
                    ' The two locals start empty and are passed to the lookup with the parent's
                    ' TIPO and number. The lines below use whatever they hold after the call, and
                    ' still empty means M99.
                    Get_SAFT_TaxExceptionFields_4Payments(oDataReader.Item("PARENT_TIPO"), oDataReader.Item("PARENT_ID_DOCFACTURACAO"), CodigoIsencao, MotivoIsencao)

                    Dim Linhas() As ClsSAFTPT2XML_104.tPaymentLine = Nothing
                    Dim iLine As Long = 0
                    ' A second connection is opened for each receipt because the receipt reader on
                    ' oSQL is still open. That connection is closed again before the next receipt
                    ' is read.
                    oSQL2.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                    oDataReader2 = oSQL2.JExecuteSQL(Get_SQL_Linhas(oDataReader.Item("ID_FACTURACAO")), True, False)
                    Do While oSQL2.ErrorNumber = 0 AndAlso oDataReader2.Read()
                        ReDim Preserve Linhas(iLine)
                        ' Payment line numbers run from 1 in line order, unlike invoice lines,
                        ' which take the database id.
                        Linhas(iLine).LineNumber = iLine + 1
                        ' Every line of a receipt points at the same source document, the
                        ' receipt's parent.
                        Linhas(iLine).SourceDocumentID.OriginatinON = SAFT_Get_OrderNumber(oDataReader.Item("ID_PARENT"), "")
                        Linhas(iLine).SourceDocumentID.InvoiceDate = SAFT_Get_OrderDate(oDataReader.Item("ID_PARENT"))
                        Linhas(iLine).SourceDocumentID.Description = Left(Trim(oDataReader2.Item("DES")), 60)
                        ' TIPO "R" never takes the F branch, so each amount goes to the side
                        ' opposite to where it was entered. An annulled receipt has its negatives
                        ' zeroed.
                        Valores = Get_Valores_DebCred(oDataReader2, "R", .DocumentStatus.PaymentStatus = "A")
                        Linhas(iLine).PaymentDebitAmount = Valores(0)
                        Linhas(iLine).PaymentCreditAmount = Valores(1)
                        ' Only receipts that are not annulled add to the debit and credit totals.
                        If .DocumentStatus.PaymentStatus <> "A" Then Add_Totais(Valores, SafTPtBase.PaymentsTotalDebit, SafTPtBase.PaymentsTotalCredit)
                        Linhas(iLine).Tax.TaxType = Left(Trim(oDataReader2.Item("TAXCODE_DES").ToString), 3)
                        Linhas(iLine).Tax.TaxCode = Trim(oDataReader2.Item("TAXCODE").ToString)
                        Linhas(iLine).Tax.TaxPercentage = CDbl2Str(Val(oDataReader2.Item("TAXA").ToString), ",", ".", True)
                        ' The country is always "PT" here, whatever the parent document used.
                        Linhas(iLine).Tax.TaxCountryRegion = "PT"
                        If Val(Linhas(iLine).Tax.TaxPercentage) = 0 Then
                            Linhas(iLine).Tax.TaxExemptionCode = IIf(CodigoIsencao <> "", CodigoIsencao, "M99")
                            Linhas(iLine).Tax.TaxExemptionReason = IIf(CodigoIsencao <> "", MotivoIsencao, TEXTO_NAO_SUJEITO)
                        End If
                        iLine += 1
                    Loop
                    oSQL2.JEndExecuteSQL(oDataReader2)
                    oSQL2.SqlCloseConnection()
                    .Line = Linhas
                End With
                ' Counted for every receipt read, annulled ones included.
                SafTPtBase.PaymentsTotalDocs += 1
                iPag += 1
            Loop

            ' The 1.04 structure is always filled. For version "1.03" a copy in that layout is
            ' built from it.
            With SAFTPT_104.SourceDocuments.Payments
                .Payment = Pagamentos
                .PaymentsNumberOfEntries_X = SafTPtBase.PaymentsTotalDocs
                .PaymentsTotalDebit = Get_Valor(SafTPtBase.PaymentsTotalDebit)
                .PaymentsTotalCredit = Get_Valor(SafTPtBase.PaymentsTotalCredit)
            End With
            ' Option Compare Text makes this version check case-insensitive.
            If PP.SAFTVersion = "1.03" Then SAFTPT_103.SourceDocuments.Payments = Get_Payments_103(SAFTPT_104.SourceDocuments.Payments)

            Fill_SAFTPT_MasterFiles_SourceDocumentsPayments = True
        Catch ex As Exception
            WriteLog(ex.ToString, eLogtype.ErrorLog, False)
        Finally
            oSQL.JEndExecuteSQL(oDataReader)
            oSQL.SqlCloseConnection()
            oSQL = Nothing
            oSQL2 = Nothing
        End Try
    End Function

    ''' <summary>The same payments in the 1.03 layout, which has no ATCUD, payment method or exemption code.</summary>
    Private Function Get_Payments_103(ByVal Payments As ClsSAFTPT2XML_104.tPayments) As ClsSAFTPT2XML_103.tPayments
        ' The result is built field by field from the 1.04 payments, with the same counts and
        ' totals.
        Dim Payments_103 As ClsSAFTPT2XML_103.tPayments
        Payments_103.PaymentsNumberOfEntries_X = Payments.PaymentsNumberOfEntries_X
        Payments_103.PaymentsTotalDebit = Payments.PaymentsTotalDebit
        Payments_103.PaymentsTotalCredit = Payments.PaymentsTotalCredit
        ' No receipts gives no 1.03 payments, and the arrays are sized from the 1.04 ones so
        ' indexes match.
        Payments_103.Payment = Nothing
        If Payments.Payment IsNot Nothing Then
            ReDim Payments_103.Payment(UBound(Payments.Payment))
            For i As Long = 0 To UBound(Payments.Payment)
                With Payments_103.Payment(i)
                    .PaymentRefNo = Payments.Payment(i).PaymentRefNo
                    .Period = Payments.Payment(i).Period
                    .TransactionDate = Payments.Payment(i).TransactionDate
                    .PaymentType = Payments.Payment(i).PaymentType
                    .Description = Payments.Payment(i).Description
                    .SystemID = Payments.Payment(i).SystemID
                    .DocumentStatus.PaymentStatus = Payments.Payment(i).DocumentStatus.PaymentStatus
                    .DocumentStatus.PaymentStatusDate = Payments.Payment(i).DocumentStatus.PaymentStatusDate
                    .DocumentStatus.SourceID = Payments.Payment(i).DocumentStatus.SourceID
                    .DocumentStatus.SourcePayment = Payments.Payment(i).DocumentStatus.SourcePayment
                    .SourceID = Payments.Payment(i).SourceID
                    .SystemEntryDate = Payments.Payment(i).SystemEntryDate
                    .CustomerID = Payments.Payment(i).CustomerID
                    .DocumentTotals.TaxPayable = Payments.Payment(i).DocumentTotals.TaxPayable
                    .DocumentTotals.NetTotal = Payments.Payment(i).DocumentTotals.NetTotal
                    .DocumentTotals.GrossTotal = Payments.Payment(i).DocumentTotals.GrossTotal
                    ' A payment without lines keeps Line as Nothing in the copy as well.
                    If Payments.Payment(i).Line IsNot Nothing Then
                        ReDim .Line(UBound(Payments.Payment(i).Line))
                        For j As Long = 0 To UBound(.Line)
                            .Line(j).LineNumber = Payments.Payment(i).Line(j).LineNumber
                            .Line(j).SourceDocumentID.OriginatinON = Payments.Payment(i).Line(j).SourceDocumentID.OriginatinON
                            .Line(j).SourceDocumentID.InvoiceDate = Payments.Payment(i).Line(j).SourceDocumentID.InvoiceDate
                            .Line(j).SourceDocumentID.Description = Payments.Payment(i).Line(j).SourceDocumentID.Description
                            .Line(j).PaymentDebitAmount = Payments.Payment(i).Line(j).PaymentDebitAmount
                            .Line(j).PaymentCreditAmount = Payments.Payment(i).Line(j).PaymentCreditAmount
                            .Line(j).Tax.TaxType = Payments.Payment(i).Line(j).Tax.TaxType
                            .Line(j).Tax.TaxCountryRegion = Payments.Payment(i).Line(j).Tax.TaxCountryRegion
                            .Line(j).Tax.TaxCode = Payments.Payment(i).Line(j).Tax.TaxCode
                            .Line(j).Tax.TaxPercentage = Payments.Payment(i).Line(j).Tax.TaxPercentage
                            ' Only the exemption reason is carried over; the exemption code has no
                            ' place in this layout.
                            .Line(j).Tax.TaxExemptionReason = Payments.Payment(i).Line(j).Tax.TaxExemptionReason
                        Next
                    End If
                End With
            Next
        End If
        Return Payments_103
    End Function

End Module
