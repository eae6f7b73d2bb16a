' Builds the in-memory SAFTPT_104 audit structure from the billing database, one section at a
' time: header, customers, products, tax table, sales invoices, working documents and payments.
' Fill_SAFTPT_104 is the entry point. It first finds which login mode works and stores it in
' PP.IntegratedSecurity, then runs each filler in a fixed order and stops at the first one that
' returns False. Every filler opens its own cSQL connection from the PP settings, reads rows with
' a data reader, and appends entries by growing the target array with ReDim Preserve. Period
' filters come from the SafTPtBase fiscal year and month fields, and running totals live in
' SafTPtBase, SAFTPT_104 and the module's public Double fields. Option Compare Text makes every
' string = and <> in this module case-insensitive.
Option Compare Text

Imports Milevex.JPM
Imports Util.o.GenericLib
Imports Util.o.Log.clsMain
Imports System.Data.SqlClient
Imports MileVex.SAFTPT2XML

Partial Module M_PridaTec_104

    Public myEspacoFiscalCountry As String

    ''' <summary>
    ''' Source for SalesInvoices.TotalDebit and TotalCredit. Fill_SAFTPT_MasterFiles_SourceDocuments
    ''' sets both to 0 before its loop and formats whatever they hold afterwards, with two decimals
    ''' and a dot separator. That method itself only resets them.
    ''' </summary>
    Public auxTotDEBITO_SourceDocuments As Double
    Public auxTotCREDITO_SourceDocuments As Double

    ''' <summary>
    ''' Same role as the pair above, but for WorkingDocuments.TotalDebit and TotalCredit.
    ''' Fill_SAFTPT_MasterFiles_WorkingDocuments resets them to 0 and formats them after its loop.
    ''' </summary>
    Public auxTotDEBITO_WorkingDocuments As Double
    Public auxTotCREDITO_WorkingDocuments As Double

#Region "SAFTPT_1_04"

    ''' <summary>
    ''' Succeeds only if the tax-type fill succeeds. Any exception is logged and leaves the result
    ''' False, because the result is set to False before the call.
    ''' </summary>
    Private Function Fill_SAFTPT_MasterFiles_TaxTable() As Boolean
        Try
            Fill_SAFTPT_MasterFiles_TaxTable = False
            If Fill_SAFTPT_MasterFiles_TaxTable_TaxType() Then : Fill_SAFTPT_MasterFiles_TaxTable = True : End If
        Catch ex As Exception
            WriteLog(ex.ToString, eLogtype.ErrorLog, False)
        End Try
    End Function
    ''' <summary>
    ''' Appends one TaxTableEntry per tax rate used on an invoice line in the export period. Every
    ''' entry is typed "IVA", has TaxAmount "0", and has its region and percentage derived from the
    ''' tax row. The result is False only when an exception is caught. A query error shows a message
    ''' and logs it, but still ends in Return True.
    ''' </summary>
    Private Function Fill_SAFTPT_MasterFiles_TaxTable_TaxType() As Boolean

        Dim oSQL As New cSQL
        Dim mySQL As String
        Dim oDataReader As SqlDataReader

        Try
            Fill_SAFTPT_MasterFiles_TaxTable_TaxType = False
            Dim mycounter As Long = 0

            oSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

            ' The DISTINCT join through FACTURACAO_LINHAS keeps only rates that appear on at least
            ' one invoice. Each rate therefore appears once, however many lines use it, and rates
            ' never used in the period are left out.
            mySQL = "SELECT DISTINCT FACTURACAO_TAXAS.* FROM FACTURACAO_TAXAS " & _
                     " INNER JOIN FACTURACAO_LINHAS ON FACTURACAO_TAXAS.ID_TAXA =FACTURACAO_LINHAS.ID_TAXA " & _
                     "INNER JOIN FACTURACAO ON FACTURACAO_LINHAS.ID_FACTURACAO=FACTURACAO.ID_FACTURACAO where "
            ' Each invoice date becomes a yyyymmdd number and is compared with text built from the
            ' fiscal year and month. Year 2023 with month "03" gives the lower bound '20230301'.
            ' Using day 31 as the upper bound covers any month length, because the comparison is
            ' numeric and no date is built.
            mySQL = mySQL & _
                     " (YEAR(FACTURACAO.DATA)*10000+MONTH(FACTURACAO.DATA)*100+DAY(FACTURACAO.DATA)>='" & SafTPtBase.AnoFiscal & SafTPtBase.MesFiscal & "01' AND " & _
                     " YEAR(FACTURACAO.DATA)*10000+MONTH(FACTURACAO.DATA)*100+DAY(FACTURACAO.DATA)<='" & SafTPtBase.AnoFiscalFim & SafTPtBase.MesfiscalFim & "31')"

            oDataReader = oSQL.JExecuteSQL(mySQL, True, False)

            ' On a failed query the reader is not walked. Control still reaches JEndExecuteSQL and
            ' Return True below, so the table simply stays empty.
            If oSQL.ErrorNumber = 0 Then

                If oDataReader.HasRows Then

                    Do While oDataReader.Read()

                        With SAFTPT_104.MasterFiles.TaxTable
                            ' ReDim Preserve grows the array to mycounter+1 elements and keeps the
                            ' earlier entries. The counter is incremented right after, so
                            ' mycounter - 1 is the index of the entry being filled for the rest of
                            ' this block.
                            ReDim Preserve .TaxTableEntry(mycounter)

                            mycounter += 1
                            .TaxTableEntry(mycounter - 1).TaxType = "IVA"
                            .TaxTableEntry(mycounter - 1).Description = Trim(oDataReader.Item("TAXCODE_DES"))

                            ' Rates 20 and 21 get fixed expiration dates. These checks compare the
                            ' numeric TAXA column, so any other rate, apart from 23 below, gets no
                            ' expiration date at all.
                            If oDataReader.Item("TAXA") = 20 Then
                                .TaxTableEntry(mycounter - 1).TaxExpirationDate = "2010-06-30"
                            End If
                            If oDataReader.Item("TAXA") = 21 Then
                                .TaxTableEntry(mycounter - 1).TaxExpirationDate = "2010-12-31"
                            End If

                            If oDataReader.Item("TAXA") = 23 Then
                                ' For rate 23 the expiration year is the current year once the
                                ' clock is past 2011, otherwise 2011. The result is the year
                                ' followed by "-12-31".
                                .TaxTableEntry(mycounter - 1).TaxExpirationDate = IIf(Today.Year > 2011, Trim(Str(Today.Year)), "2011") & "-12-31"
                            End If

                            '#JURCLI-1734 (DEV-1773)

                            .TaxTableEntry(mycounter - 1).TaxCountryRegion = "PT"

                            ' The region defaults to "PT" and is switched to an autonomous-region
                            ' code for these four description codes. Because of Option Compare
                            ' Text, a description stored in lower case still matches.
                            If Trim(oDataReader.Item("TAXCODE_DES")) = "IVARAM" Or Trim(oDataReader.Item("TAXCODE_DES")) = "IRSRAM" Then
                                .TaxTableEntry(mycounter - 1).TaxCountryRegion = "PT-MA"
                            End If
                            If Trim(oDataReader.Item("TAXCODE_DES")) = "IVARAA" Or Trim(oDataReader.Item("TAXCODE_DES")) = "IRSRAA" Then
                                .TaxTableEntry(mycounter - 1).TaxCountryRegion = "PT-AC"
                            End If
                            '#JURCLI-1734 (DEV-1773)

                            .TaxTableEntry(mycounter - 1).TaxCode = Trim(oDataReader.Item("TAXCODE"))
                            ' TAXA is turned into text using the current culture, whole-number
                            ' ",000" suffixes are removed, and a remaining decimal comma becomes a
                            ' dot. So "23,000" becomes "23" and "6,5" becomes "6.5". Under a
                            ' culture that already uses a dot, the text passes through unchanged.
                            .TaxTableEntry(mycounter - 1).TaxPercentage = Replace(Replace(Trim(oDataReader.Item("TAXA")), ",000", ""), ",", ".")
                            .TaxTableEntry(mycounter - 1).TaxAmount = "0"

                        End With
                    Loop
                End If
            Else
                MsgBox("Erro no acesso aos dados de Taxas!", MsgBoxStyle.Critical + _
                 MsgBoxStyle.OkOnly, "Atenção")

                WriteLog("Erro no acesso aos dados de Taxas!", eLogtype.ErrorLog, False)

            End If

            oSQL.JEndExecuteSQL(oDataReader)
            oSQL.SqlCloseConnection()

            Return True

        Catch ex As Exception
            WriteLog(ex.ToString, eLogtype.ErrorLog, False)
        Finally
            oSQL = Nothing
            oDataReader = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns the named column of the current row, or Nothing when the lookup throws, for example
    ''' for a column the query did not select. The exception is swallowed without logging.
    ''' </summary>
    Private Function Get_FieldData(ByVal oDataReader As SqlDataReader, ByVal FieldName As String) As Object
        ''Obtem Info do oDataReader sem ocorrência de Erros
        Get_FieldData = Nothing
        Try
            Get_FieldData = oDataReader(FieldName)
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Turns every billing document of type C, D or F dated in the period into a
    ''' SalesInvoices.Invoice entry. It then calls the detail filler for that invoice's lines and
    ''' keeps running totals in SafTPtBase. It returns False when the query reports an error or an
    ''' exception is caught. An empty period shows an error message but still returns True with zero
    ''' entries.
    ''' </summary>
    Private Function Fill_SAFTPT_MasterFiles_SourceDocuments() As Boolean
        ''Factura a Consumidor Final (FT)
        '' Nota de Crédito (NC)
        '' Factura a Dinheiro (FR)
        '' Recibo (RG)
        '' Venda a Dinheiro (VD)
        Dim oSQL As New cSQL
        Dim mySQL As String
        Dim oDataReader As SqlDataReader

        Try
            Fill_SAFTPT_MasterFiles_SourceDocuments = False
            Dim mycounter As Long = 0

            ' Cleared here so that totals from an earlier export run do not leak into this file's
            ' SalesInvoices totals.
            auxTotDEBITO_SourceDocuments = 0
            auxTotCREDITO_SourceDocuments = 0

            oSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

            ' TotalDocs, TotalDebit and TotalCredit are restarted for this section. TotalDocs
            ' becomes the NumberOfEntries written after the loop.
            SafTPtBase.TotalDocs = 0
            SafTPtBase.TotalDebit = 0
            SafTPtBase.TotalCredit = 0


            ' The left join keeps documents that have no FACTURACAO_CERT row. COALESCE then gives
            ' them an empty HASH and HASH_CONTROL and an ATCUD of '0'. Source IDs and the
            ' credit-note motive become empty strings instead of NULL.
            mySQL = "SELECT FACTURACAO.*, COALESCE(FACTURACAO_CERT.HASH,'') AS HASH, COALESCE(FACTURACAO_CERT.HASH_CONTROL,'') AS HASH_CONTROL, COALESCE(FACTURACAO_CERT.ATCUD,'0') AS FACTURACAO_CERT_ATCUD, COALESCE(FACTURACAO.SOURCEID,'') AS FACTURACAO_SOURCEID, COALESCE(FACTURACAO.STATUSSOURCEID,'') AS FACTURACAO_STATUSSOURCEID, COALESCE(FACTURACAO.MOTIVONC,'') AS FACTURACAO_MOTIVONC " & _
                "FROM FACTURACAO LEFT OUTER JOIN FACTURACAO_CERT ON FACTURACAO.ID_FACTURACAO=FACTURACAO_CERT.ID_FACTURACAO" & _
                     " WHERE (FACTURACAO.TIPO IN ('C', 'D', 'F')) AND "
            ' The bounds are text such as '2023-3-01' and '2023-3-31', assembled from the
            ' SafTPtBase fiscal fields and left to SQL Server to convert when compared with the
            ' DATA column.
            mySQL = mySQL & _
                     " (FACTURACAO.DATA >='" & SafTPtBase.AnoFiscal & "-" & _
                     SafTPtBase.MesFiscal & "-01' And FACTURACAO.DATA <='" & _
                     SafTPtBase.AnoFiscalFim & "-" & _
                     SafTPtBase.MesfiscalFim & "-31')"
            ' Sorting by type, then number, then date groups each document type together in the
            ' array, in numbering order.
            mySQL = mySQL & _
                     " ORDER BY FACTURACAO.TIPO, FACTURACAO.NUMERO, FACTURACAO.DATA"

            oDataReader = oSQL.JExecuteSQL(mySQL, True, False)

            If oSQL.ErrorNumber = 0 Then

                If oDataReader.HasRows Then

                    Do While oDataReader.Read()

                        ' These two are declared inside the loop, so they start at 0 for every
                        ' document. Only the current row's amount is then added to the SafTPtBase
                        ' debit and credit totals below.
                        Dim productdeblinha As Double = 0
                        Dim productcrelinha As Double = 0

                        ' Grows the invoice array by one while keeping earlier invoices. mycounter
                        ' is the new last index until it is incremented at the end of the loop
                        ' body.
                        ReDim Preserve SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter)

                        SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).CustomerID = oDataReader.Item("ID_CLIENTE")

                        SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).SourceID = Trim(oDataReader.Item("FACTURACAO_SOURCEID"))
                        SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).RIC = oDataReader.Item("RIC")

                        ' The document number is the mapped type code, a space, the series, a
                        ' slash and the number. If GetTIPOFromDoc returns "FT" for series "A" and
                        ' number 15, the result is "FT A/15".
                        SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).InvoiceNo = GetTIPOFromDoc(Trim(oDataReader.Item("TIPO"))) & " " & _
                            Trim(oDataReader.Item("SERIE")) & "/" & Trim(oDataReader.Item("NRDOC"))

                        SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).ATCUD = Trim(oDataReader.Item("FACTURACAO_CERT_ATCUD"))

                        ' COALESCE only replaces NULL. A stored empty or all-blank ATCUD trims to
                        ' "" and is forced to "0" here as well.
                        If SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).ATCUD = "" Then
                            SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).ATCUD = "0"
                        End If

                        SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).Period = oDataReader.Item("INVOICE_PERIOD")

                        ' The formatted document date is used by default. It is overwritten
                        ' further down by the raw dataoriginal value when that column is not NULL.
                        SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).InvoiceDate = FormatStrDate(oDataReader.Item("DATA"))
                        SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).InvoiceType = GetTIPOFromDoc(Trim(oDataReader.Item("TIPO")))
                        SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).SystemEntryDate = Trim(DataHora2DateTimeStr(oDataReader.Item("SYSTEM_ENTRY_DATE"), "-", "T"))

                        ' Every document starts as normal ("N"). Only ANULADO = 1 turns it into an
                        ' annulled one ("A").
                        SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).DocumentStatus.InvoiceStatus = "N"

                        If oDataReader.Item("ANULADO") = 1 Then
                            SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).DocumentStatus.InvoiceStatus = "A"
                            If Information.IsDBNull(oDataReader.Item("FACTURACAO_MOTIVONC")) Then
                                SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).DocumentStatus.Reason = "anulado"
                            Else
                                ' The motive is cut to 50 characters. Because the query coalesces
                                ' a NULL motive to '', it is the empty check that usually supplies
                                ' the "anulado" fallback.
                                SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).DocumentStatus.Reason = Left(Trim(oDataReader.Item("FACTURACAO_MOTIVONC")), 50)
                                If SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).DocumentStatus.Reason = "" Then
                                    SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).DocumentStatus.Reason = "anulado"
                                End If

                            End If

                        Else
                            SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).DocumentStatus.Reason = "" 'não vai obrigatório enviar
                        End If


                        ' The status date defaults to the system entry date. It is replaced only
                        ' by a non-NULL INVOICESTATUSDATE greater than 0.
                        SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).DocumentStatus.InvoiceStatusDate = SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).SystemEntryDate

                        '#JURCLI-1628 (DEV-1672)
                        If Not Information.IsDBNull(oDataReader.Item("INVOICESTATUSDATE")) AndAlso oDataReader.Item("INVOICESTATUSDATE") > 0 Then
                            SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).DocumentStatus.InvoiceStatusDate = Trim(DataHora2DateTimeStr(oDataReader.Item("INVOICESTATUSDATE"), "-", "T"))
                        End If

                        SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).DocumentStatus.SourceID = Trim(oDataReader.Item("FACTURACAO_STATUSSOURCEID"))

                        ' A non-NULL dataoriginal marks a document carried over from elsewhere. It
                        ' takes its date, billing source and hash control from the row. Any other
                        ' document is marked "P" with hash control "1".
                        If Not Information.IsDBNull(oDataReader.Item("dataoriginal")) Then
                            SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).InvoiceDate = oDataReader.Item("dataoriginal")
                            SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).DocumentStatus.SourceBilling = Trim(oDataReader.Item("SOURCEBILLING"))
                            SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).HashControl = Trim(oDataReader.Item("HASH_CONTROL"))

                        Else
                            SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).DocumentStatus.SourceBilling = "P"
                            SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).HashControl = "1"
                        End If

                        SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).TransactionID = ""
                        SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).Hash = Trim(oDataReader.Item("HASH"))

                        SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).SelfBillingIndicator = "0"

                        ' The region defaults to "PT". Any non-NULL COUNTRYCODE, even an empty one
                        ' after trimming, replaces it.
                        SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).TaxCountryRegion = "PT"

                        If Not Information.IsDBNull(oDataReader.Item("COUNTRYCODE")) Then
                            SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).TaxCountryRegion = Trim(oDataReader.Item("COUNTRYCODE"))
                        End If

                        ''M01 Artigo 16.° do CIVA (6)
                        ''M02 Artigo 6.° do Decreto-Lei n.° 198/90, de 19 de Junho
                        ''M03 Exigibilidade de caixa
                        ''M04 Isento Artigo 13.° do CIVA
                        ''M05 Isento Artigo 14.º do CIVA
                        ''M06 Isento Artigo 15.° do CIVA
                        ''M07 Isento Artigo 9.º do CIVA
                        ''M08 IVA - Autoliquidação (7)
                        ''M09 IVA não confere direito a dedução
                        ''M10 IVA - Regime de isenção
                        ''M11 Regime particular do tabaco
                        ''M12 Regime da margem de lucro – Agências de viagens
                        ''M13 Regime da margem de lucro – Bens em segunda mão
                        ''M14 Regime da margem de lucro – Objetos de arte
                        ''M15 Regime da margem de lucro – Objetos de coleção e antiguidades
                        ''M16 Isento Artigo 14º do RITI
                        ''M20 IVA - Regime forfetário
                        ''M99 Não sujeito; não tributado (ou similar).
                        SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).TaxExemptionCode = ""
                        ' The exemption code and reason are set only when CODIGO is present and
                        ' not blank. A blank MENCAO falls back to the fixed "not subject" text.
                        If Not Information.IsDBNull(oDataReader.Item("CODIGO")) Then
                            If Trim(oDataReader.Item("CODIGO")) <> "" Then
                                SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).TaxExemptionCode = Trim(oDataReader.Item("CODIGO"))
                                SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).TaxExemptionReason = Trim(oDataReader.Item("MENCAO"))
                                If SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).TaxExemptionReason = "" Then
                                    SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).TaxExemptionReason = "Não sujeito; não tributado"
                                End If
                            End If

                        End If

                        '' Montagem das Totais
                        SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).DocumentTotals.TaxPayable = Replace(Format(oDataReader.Item("TOTALIVA") - oDataReader.Item("REGULARIZAIVA"), "##########0.00"), ",", ".")
                        ' Each total subtracts its regularisation and is printed with two
                        ' decimals, at least one integer digit, and a dot separator. For net 100,
                        ' VAT 23, REGULARIZASEMIVAIRS 10 and REGULARIZAIVA 2.3, this gives
                        ' NetTotal "90.00", TaxPayable "20.70" and GrossTotal "110.70".
                        SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).DocumentTotals.NetTotal = Replace(Format(oDataReader.Item("TOTALSEMIVAIRS") - oDataReader.Item("REGULARIZASEMIVAIRS"), "##########0.00"), ",", ".")
                        SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).DocumentTotals.GrossTotal = Replace(Format(oDataReader.Item("TOTALSEMIVAIRS") + oDataReader.Item("TOTALIVA") - (oDataReader.Item("REGULARIZASEMIVAIRS") + oDataReader.Item("REGULARIZAIVA")), "##########0.00"), ",", ".")

                        ' For an annulled document, any total that came out negative is written as
                        ' "0". Val reads the dot-formatted text, so "-5.00" is seen as -5.
                        If SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).DocumentStatus.InvoiceStatus = "A" Then
                            If Val(SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).DocumentTotals.TaxPayable) < 0 Then
                                SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).DocumentTotals.TaxPayable = "0"
                            End If

                            If Val(SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).DocumentTotals.NetTotal) < 0 Then
                                SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).DocumentTotals.NetTotal = "0"
                            End If

                            If Val(SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).DocumentTotals.GrossTotal) < 0 Then
                                SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).DocumentTotals.GrossTotal = "0"
                            End If

                            ' The annulment reason is rebuilt with the same 50-character cut and
                            ' "anulado" fallback used when the status was set.
                            If Information.IsDBNull(oDataReader.Item("FACTURACAO_MOTIVONC")) Then
                                SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).DocumentStatus.Reason = "anulado"
                            Else
                                SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).DocumentStatus.Reason = Left(Trim(oDataReader.Item("FACTURACAO_MOTIVONC")), 50)
                                If SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).DocumentStatus.Reason = "" Then
                                    SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).DocumentStatus.Reason = "anulado"
                                End If

                            End If


                        End If

                        ' Counted for every row, annulled ones included. NumberOfEntries therefore
                        ' equals the number of documents read, not only the active ones.
                        SafTPtBase.TotalDocs += 1

                        ' Only non-annulled documents move the SafTPtBase sums.
                        If SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).DocumentStatus.InvoiceStatus <> "A" Then

                            ' Types other than NC and VD add their regularised net, VAT and gross
                            ' amounts. NC and VD are compared after GetTIPOFromDoc mapping and
                            ' case-insensitively.
                            If SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).InvoiceType <> "NC" And _
                            SAFTPT_104.SourceDocuments.SalesInvoices.Invoice(mycounter).InvoiceType <> "VD" Then

                                SafTPtBase.TotalSemIVA += (oDataReader.Item("TOTALSEMIVAIRS") - oDataReader.Item("REGULARIZASEMIVAIRS"))
                                SafTPtBase.TotalIVA += (oDataReader.Item("TOTALIVA") - oDataReader.Item("REGULARIZAIVA"))
                                SafTPtBase.TotalComIVA = SafTPtBase.TotalComIVA + (oDataReader.Item("TOTALSEMIVAIRS") + oDataReader.Item("TOTALIVA")) - (oDataReader.Item("REGULARIZASEMIVAIRS") + oDataReader.Item("REGULARIZAIVA"))

                                'Débito
                                productdeblinha = productdeblinha + oDataReader.Item("TOTALSEMIVAIRS") - oDataReader.Item("REGULARIZASEMIVAIRS")
                            Else

                                ' For NC and VD, the raw totals are subtracted without their
                                ' regularisation amounts, unlike the branch above.
                                SafTPtBase.TotalSemIVA -= oDataReader.Item("TOTALSEMIVAIRS")
                                SafTPtBase.TotalIVA -= oDataReader.Item("TOTALIVA")
                                SafTPtBase.TotalComIVA -= (oDataReader.Item("TOTALSEMIVAIRS") + oDataReader.Item("TOTALIVA"))

                                'Crédito
                                productcrelinha += oDataReader.Item("TOTALSEMIVAIRS")

                            End If

                            ' Each per-row local holds at most this document's net amount, because
                            ' both were reset at the top of the loop.
                            SafTPtBase.TotalDebit += productcrelinha
                            SafTPtBase.TotalCredit += productdeblinha
                        End If

                        'produto
                        '-----------------------------------------------------------------------------------------------------------------------------------------------------
                        Fill_SAFTPT_MasterFiles_SourceDocumentsDetail(mycounter, oDataReader.Item("ID_FACTURACAO"), oDataReader.Item("ID_PARENT"), oDataReader.Item("TIPO"), oDataReader.Item("FACTURACAO_MOTIVONC"))
                        '-----------------------------------------------------------------------------------------------------------------------------------------------------

                        mycounter += 1

                    Loop
                Else
                    ' Reached when the query succeeded but returned no rows. After the message and
                    ' log, the method still fills the totals and returns True.
                    MsgBox("Erro no acesso aos dados de Facturação!", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Atenção")

                    WriteLog("Erro no acesso aos dados de Facturação!", eLogtype.ErrorLog, False)
                End If
            Else
                MsgBox("Erro no acesso aos dados de Facturação!", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Atenção")

                WriteLog("Erro no acesso aos dados de Facturação!" & oSQL.ErrorNumber & " - " & oSQL.ErrorDescription, eLogtype.ErrorLog, False)

                ' The only non-exception path that returns False. The reader and connection are
                ' released first, because the normal release below is skipped.
                oSQL.JEndExecuteSQL(oDataReader)
                oSQL.SqlCloseConnection()
                Return False
            End If

            ' Written after the loop, so they reflect every row read and whatever the two module
            ' fields hold at this point.
            SAFTPT_104.SourceDocuments.SalesInvoices.NumberOfEntries = SafTPtBase.TotalDocs
            SAFTPT_104.SourceDocuments.SalesInvoices.TotalDebit = Replace(Format(auxTotDEBITO_SourceDocuments, "##########0.00"), ",", ".")
            SAFTPT_104.SourceDocuments.SalesInvoices.TotalCredit = Replace(Format(auxTotCREDITO_SourceDocuments, "##########0.00"), ",", ".")
            oSQL.JEndExecuteSQL(oDataReader)
            oSQL.SqlCloseConnection()

            Return True

        Catch ex As Exception
            WriteLog(ex.ToString, eLogtype.ErrorLog, False)

        Finally
            oSQL = Nothing
            oDataReader = Nothing

        End Try
    End Function

    ''' <summary>
    ''' Turns every type N document dated in the period into a WorkingDocuments.WorkDocument entry.
    ''' For non-annulled documents, it looks up in HONOR whether the note was already invoiced.
    ''' Lines go through the detail filler. The result is True unless an exception is caught: a
    ''' query error or an empty period just leaves zero entries.
    ''' </summary>
    Private Function Fill_SAFTPT_MasterFiles_WorkingDocuments() As Boolean
        Dim oSQL As New cSQL
        Dim mySQL As String
        Dim oDataReader As SqlDataReader
        Dim Mycounter As Long

        ' A second connection is used for the per-document HONOR lookup while the main reader is
        ' still open on oSQL.
        Dim oSQL2 As New cSQL
        Dim oDataReader2 As SqlDataReader

        Try
            Fill_SAFTPT_MasterFiles_WorkingDocuments = False
            Mycounter = 0

            ' Reset so this run's WorkingDocuments totals start from zero.
            auxTotDEBITO_WorkingDocuments = 0
            auxTotCREDITO_WorkingDocuments = 0

            oSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

            Dim EntityCounter As Long = 0
            Dim myTotalSemIVA As Double = 0

            ' Unlike the invoice query, missing source IDs coalesce to '0' rather than '', and the
            ' motive is exposed as FACTURACAO_MOTIVO.
            mySQL = "SELECT FACTURACAO.*, COALESCE(FACTURACAO_CERT.HASH,'') AS HASH, COALESCE(FACTURACAO_CERT.HASH_CONTROL,'') AS HASH_CONTROL, " & _
                     " COALESCE(FACTURACAO_CERT.ATCUD,'0') AS FACTURACAO_CERT_ATCUD, COALESCE(FACTURACAO.SOURCEID,'0') AS FACTURACAO_SOURCEID, COALESCE(FACTURACAO.STATUSSOURCEID,'0') AS FACTURACAO_STATUSSOURCEID, COALESCE(FACTURACAO.MOTIVONC,'') AS FACTURACAO_MOTIVO " & _
                     "FROM FACTURACAO LEFT OUTER JOIN FACTURACAO_CERT ON FACTURACAO.ID_FACTURACAO=FACTURACAO_CERT.ID_FACTURACAO WHERE (FACTURACAO.TIPO IN ('N')) AND "
            mySQL = mySQL & _
                     " (FACTURACAO.DATA >='" & SafTPtBase.AnoFiscal & "-" & _
                     SafTPtBase.MesFiscal & "-01' And FACTURACAO.DATA <='" & _
                     SafTPtBase.AnoFiscalFim & "-" & _
                     SafTPtBase.MesfiscalFim & "-31')"

            ' Leaves out documents whose certificate row has a series starting with INT and an
            ' empty ATCUD. Ordering by date, series and number fixes the array order.
            mySQL = mySQL & _
                     " And FACTURACAO.ID_FACTURACAO Not In (Select ID_FACTURACAO FROM FACTURACAO_CERT WHERE SERIE Like 'INT%' AND ATCUD='') " & _
                     "ORDER BY FACTURACAO.DATA, FACTURACAO.serie, FACTURACAO.NRDOC"


            oDataReader = oSQL.JExecuteSQL(mySQL, True, False)

            If oSQL.ErrorNumber = 0 Then

                If oDataReader.HasRows Then

                    Do While oDataReader.Read()

                        ' Grows the work-document array by one while keeping earlier entries.
                        ' Mycounter is the current index until the end of the loop body.
                        ReDim Preserve SAFTPT_104.WorkingDocuments.WorkDocument(Mycounter)

                        SAFTPT_104.WorkingDocuments.WorkDocument(Mycounter).CustomerID = oDataReader.Item("ID_CLIENTE")
                        SAFTPT_104.WorkingDocuments.WorkDocument(Mycounter).SourceID = Trim(oDataReader.Item("FACTURACAO_SOURCEID"))
                        SAFTPT_104.WorkingDocuments.WorkDocument(Mycounter).DocumentNumber = GetTIPOFromDoc(Trim(oDataReader.Item("TIPO"))) & " " & Trim(oDataReader.Item("SERIE")) & "/" & Trim(oDataReader.Item("NRDOC"))

                        ' A blank ATCUD after trimming is written as "0", the same rule as for
                        ' invoices.
                        SAFTPT_104.WorkingDocuments.WorkDocument(Mycounter).ATCUD = Trim(oDataReader.Item("FACTURACAO_CERT_ATCUD"))

                        If SAFTPT_104.WorkingDocuments.WorkDocument(Mycounter).ATCUD = "" Then
                            SAFTPT_104.WorkingDocuments.WorkDocument(Mycounter).ATCUD = "0"
                        End If

                        ' The coalesced motive is the default reason. It is kept when the document
                        ' is neither annulled nor found in HONOR.
                        SAFTPT_104.WorkingDocuments.WorkDocument(Mycounter).DocumentStatus.Reason = oDataReader.Item("FACTURACAO_MOTIVO")

                        ' An annulled note takes its reason from the raw MOTIVONC column rather
                        ' than the coalesced one, and its totals are clamped further down.
                        If oDataReader.Item("ANULADO") = 1 Then
                            SAFTPT_104.WorkingDocuments.WorkDocument(Mycounter).DocumentStatus.WorkStatus = "A"
                            SAFTPT_104.WorkingDocuments.WorkDocument(Mycounter).DocumentStatus.Reason = Trim(oDataReader.Item("MOTIVONC"))
                        Else

                            ''--------------------------------------------------------------------------------------------
                            ''29.09.2021
                            'N -> Se não não estiver em modo faturação.
                            'F - Quando já tiver sido faturado - Caso notas avulsas com factura associada. Neste caso devem ter o Motivo}
                            ' Verificar se já foi descarregado para facturação e se a facturação está Activa e não anulada


                            oSQL2.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

                            ' The note's ID_DOCFACTURACAO is matched against HONOR.ID_HONOR. With
                            ' several matching rows, the last one read decides the status. With no
                            ' row, WorkStatus is left as it was.
                            oDataReader2 = oSQL2.JExecuteSQL("select id_factura from HONOR where ID_HONOR='" & oDataReader.Item("ID_DOCFACTURACAO") & "'", True, False)
                            If oSQL2.ErrorNumber = 0 Then
                                If oDataReader2.HasRows Then
                                    Do While oDataReader2.Read()
                                        ' A non-blank id_factura means the note was already
                                        ' invoiced, so it becomes "F" with reason "faturado".
                                        ' Otherwise it stays "N".
                                        If Trim(oDataReader2.Item("ID_factura")) <> "" Then
                                            SAFTPT_104.WorkingDocuments.WorkDocument(Mycounter).DocumentStatus.WorkStatus = "F"
                                            SAFTPT_104.WorkingDocuments.WorkDocument(Mycounter).DocumentStatus.Reason = "faturado"
                                        Else
                                            SAFTPT_104.WorkingDocuments.WorkDocument(Mycounter).DocumentStatus.WorkStatus = "N"
                                            ' The reason is a single space rather than an empty
                                            ' string.
                                            SAFTPT_104.WorkingDocuments.WorkDocument(Mycounter).DocumentStatus.Reason = " "
                                        End If
                                    Loop
                                End If
                                ' Only released when the lookup reported no error.
                                oSQL2.JEndExecuteSQL(oDataReader2)
                                oSQL2.SqlCloseConnection()
                            End If
                        End If
                        ''29.09.2021
                        ''--------------------------------------------------------------------------------------------

                        SAFTPT_104.WorkingDocuments.WorkDocument(Mycounter).Period = oDataReader.Item("INVOICE_PERIOD")

                        ' The work date is the formatted DATA column. Unlike invoices, there is no
                        ' dataoriginal override here.
                        SAFTPT_104.WorkingDocuments.WorkDocument(Mycounter).WorkDate = FormatStrDate(oDataReader.Item("DATA"))
                        SAFTPT_104.WorkingDocuments.WorkDocument(Mycounter).WorkType = GetTIPOFromDoc(Trim(oDataReader.Item("TIPO")))
                        SAFTPT_104.WorkingDocuments.WorkDocument(Mycounter).SystemEntryDate = Trim(DataHora2DateTimeStr(oDataReader.Item("SYSTEM_ENTRY_DATE"), "-", "T"))

                        ' The status date defaults to the system entry date, and is replaced by
                        ' INVOICESTATUSDATE when it is non-NULL and greater than 0.
                        SAFTPT_104.WorkingDocuments.WorkDocument(Mycounter).DocumentStatus.WorStatusDate = SAFTPT_104.WorkingDocuments.WorkDocument(Mycounter).SystemEntryDate

                        If Not Information.IsDBNull(oDataReader.Item("INVOICESTATUSDATE")) AndAlso oDataReader.Item("INVOICESTATUSDATE") > 0 Then
                            SAFTPT_104.WorkingDocuments.WorkDocument(Mycounter).DocumentStatus.WorStatusDate = Trim(DataHora2DateTimeStr(oDataReader.Item("INVOICESTATUSDATE"), "-", "T"))
                        End If

                        SAFTPT_104.WorkingDocuments.WorkDocument(Mycounter).DocumentStatus.SourceID = Trim(oDataReader.Item("FACTURACAO_STATUSSOURCEID"))
                        ' Every working document is marked "P" with hash control "1", whatever the
                        ' certificate row holds.
                        SAFTPT_104.WorkingDocuments.WorkDocument(Mycounter).DocumentStatus.SourceBilling = "P"

                        SAFTPT_104.WorkingDocuments.WorkDocument(Mycounter).TransactionID = ""
                        SAFTPT_104.WorkingDocuments.WorkDocument(Mycounter).Hash = Trim(oDataReader.Item("HASH"))
                        SAFTPT_104.WorkingDocuments.WorkDocument(Mycounter).HashControl = "1"

                        ' The code stays "PT" unless COUNTRYCODE is non-NULL and non-blank. It is
                        ' not stored on the document but passed to the detail filler with the
                        ' exemption values.
                        Dim myCountryCode As String
                        myCountryCode = "PT"
                        If Not Information.IsDBNull(oDataReader.Item("COUNTRYCODE")) Then
                            If Trim(oDataReader.Item("COUNTRYCODE")) <> "" Then
                                myCountryCode = Trim(oDataReader.Item("COUNTRYCODE"))
                            End If
                        End If

                        ' These stay empty unless CODIGO is present and non-blank. A blank MENCAO
                        ' then becomes the fixed "not subject" text.
                        Dim myreasoncode As String = ""
                        Dim myreason As String = ""

                        If Not Information.IsDBNull(oDataReader.Item("CODIGO")) AndAlso Trim(oDataReader.Item("CODIGO")) <> "" Then
                            myreasoncode = Trim(oDataReader.Item("CODIGO"))
                            myreason = Trim(oDataReader.Item("MENCAO"))
                            If myreason = "" Then
                                myreason = "Não sujeito; não tributado"
                            End If
                        End If

                        Dim aux_IVA As Double = 0
                        Dim aux_semIVAIRS As Double = 0
                        Dim aux_TOTAL As Double = 0

                        ' These use the same regularised sums and two-decimal dot format as the
                        ' invoice totals. For TOTALIVA 23 and REGULARIZAIVA 0, TaxPayable is
                        ' "23.00".
                        aux_IVA = oDataReader.Item("TOTALIVA") - oDataReader.Item("REGULARIZAIVA")
                        SAFTPT_104.WorkingDocuments.WorkDocument(Mycounter).DocumentTotals.TaxPayable = Replace(Format(aux_IVA, "##########0.00"), ",", ".")

                        aux_semIVAIRS = oDataReader.Item("TOTALSEMIVAIRS") - oDataReader.Item("REGULARIZASEMIVAIRS")
                        SAFTPT_104.WorkingDocuments.WorkDocument(Mycounter).DocumentTotals.NetTotal = Replace(Format(aux_semIVAIRS, "##########0.00"), ",", ".")

                        aux_TOTAL = oDataReader.Item("TOTALSEMIVAIRS") + oDataReader.Item("TOTALIVA") - (oDataReader.Item("REGULARIZASEMIVAIRS") + oDataReader.Item("REGULARIZAIVA"))
                        SAFTPT_104.WorkingDocuments.WorkDocument(Mycounter).DocumentTotals.GrossTotal = Replace(Format(aux_TOTAL, "##########0.00"), ",", ".")

                        ' For annulled notes, negative totals are written as "0".
                        If SAFTPT_104.WorkingDocuments.WorkDocument(Mycounter).DocumentStatus.WorkStatus = "A" Then

                            If Val(SAFTPT_104.WorkingDocuments.WorkDocument(Mycounter).DocumentTotals.TaxPayable) < 0 Then SAFTPT_104.WorkingDocuments.WorkDocument(Mycounter).DocumentTotals.TaxPayable = "0"
                            If Val(SAFTPT_104.WorkingDocuments.WorkDocument(Mycounter).DocumentTotals.NetTotal) < 0 Then SAFTPT_104.WorkingDocuments.WorkDocument(Mycounter).DocumentTotals.NetTotal = "0"
                            If Val(SAFTPT_104.WorkingDocuments.WorkDocument(Mycounter).DocumentTotals.GrossTotal) < 0 Then SAFTPT_104.WorkingDocuments.WorkDocument(Mycounter).DocumentTotals.GrossTotal = "0"

                        End If

                        ' Counted for every row, annulled ones included, and used as
                        ' NumberOfEntries.
                        EntityCounter += 1
                        ' Only non-annulled notes add to the WorkingDocuments sums. This method
                        ' does not reset those sums before the loop.
                        If SAFTPT_104.WorkingDocuments.WorkDocument(Mycounter).DocumentStatus.WorkStatus <> "A" Then
                            SAFTPT_104.WorkingDocuments.TotalSemIVA += oDataReader.Item("TOTALSEMIVAIRS") - oDataReader.Item("REGULARIZASEMIVAIRS")
                            SAFTPT_104.WorkingDocuments.TotalIVA += oDataReader.Item("TOTALIVA") - oDataReader.Item("REGULARIZAIVA")
                            SAFTPT_104.WorkingDocuments.TotalComIVA = SAFTPT_104.WorkingDocuments.TotalComIVA + (oDataReader.Item("TOTALSEMIVAIRS") + oDataReader.Item("TOTALIVA")) - (oDataReader.Item("REGULARIZASEMIVAIRS") + oDataReader.Item("REGULARIZAIVA"))

                            'Débito
                            myTotalSemIVA = myTotalSemIVA + oDataReader.Item("TOTALSEMIVAIRS") - oDataReader.Item("REGULARIZASEMIVAIRS")

                        End If
                        'produto / item
                        '-----------------------------------------------------------------------------------------------------------------------------------------------
                        Fill_SAFTPT_MasterFiles_WorkingDocumentsDetail(Mycounter, oDataReader.Item("ID_FACTURACAO"), oDataReader.Item("TIPO"), myCountryCode, myreasoncode, myreason)
                        '-----------------------------------------------------------------------------------------------------------------------------------------------
                        Mycounter += 1

                    Loop
                End If
            End If

            ' Reached after a query error or an empty period as well, which leaves zero entries.
            SAFTPT_104.WorkingDocuments.NumberOfEntries = EntityCounter
            SAFTPT_104.WorkingDocuments.TotalDebit = Replace(Format(auxTotDEBITO_WorkingDocuments, "##########0.00"), ",", ".")
            SAFTPT_104.WorkingDocuments.TotalCredit = Replace(Format(auxTotCREDITO_WorkingDocuments, "##########0.00"), ",", ".")

            Return True

        Catch ex As Exception
            WriteLog(ex.ToString, eLogtype.ErrorLog, False)
        Finally
            ' The main connection is closed even after an exception.
            oSQL.SqlCloseConnection()
        End Try
    End Function

    ''' <summary>
    ''' Reads the office's ESPACO_FISCAL setting and maps it to a region code. Any other text, no
    ''' row, or any exception leaves the result "", because errors are caught silently.
    ''' </summary>
    Private Function GetEspacoFiscal_() As String
        Dim oSQL As New cSQL
        Dim mySQL As String
        Dim oDataReader As SqlDataReader

        GetEspacoFiscal_ = ""
        Dim myEspacoFiscal As String = ""
        Try
            oSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

            mySQL = "select DES from ESCRITOR where NOME='ESPACO_FISCAL'"
            oDataReader = oSQL.JExecuteSQL(mySQL, True, False)


            If oSQL.ErrorNumber = 0 Then

                If oDataReader.HasRows Then
                    oDataReader.Read()
                    myEspacoFiscal = Trim(oDataReader.Item("DES"))
                    ' Option Compare Text lets "Madeira" or "açores" match as well as the
                    ' upper-case spellings.
                    If myEspacoFiscal = "CONTINENTE" Then
                        GetEspacoFiscal_ = "PT"
                    ElseIf myEspacoFiscal = "MADEIRA" Then
                        GetEspacoFiscal_ = "PT-MA"
                    ElseIf myEspacoFiscal = "AÇORES" Then
                        GetEspacoFiscal_ = "PT-AC"
                    End If

                End If
            End If

            ' Closes the reader on the normal path. If the query failed and no reader exists, the
            ' exception raised here is swallowed by the empty Catch.
            oSQL.JEndExecuteSQL(oDataReader)
            oDataReader.Close()
            oSQL.SqlCloseConnection()

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Finds the one certificate used by certified documents dated between the two yyyy-MM-dd
    ''' strings. It returns that ID, 0 when no document in the range is certified, and -1 when the
    ''' range spans several certificates or the query reports an error.
    ''' </summary>
    Private Function Get_IdCertificado4Period(StartDate As String, EndDate As String) As Long
        Dim myNcerts As Long
        Dim myIdCert As Long
        Dim mySQL As String
        Dim oSQL As New cSQL
        Dim oDataReader As SqlDataReader

        Get_IdCertificado4Period = -1

        myIdCert = -1
        oDataReader = Nothing

        Try

            'Milevex - 7869/02. Trabalhos
            '------------------------------------------------------------------------------------------------------------------
            mySQL = "SELECT ID_CERTIFICATE FROM FACTURACAO_CERT WHERE DATA >='" & _
                   StartDate & "' and DATA <= '" & _
                   EndDate & "' group by ID_CERTIFICATE "
            '------------------------------------------------------------------------------------------------------------------

            oSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            ' GROUP BY ID_CERTIFICATE makes each row a distinct certificate, so the row count
            ' below is the number of certificates in the period.
            oDataReader = oSQL.JExecuteSQL(mySQL, True, False)

            If oSQL.ErrorNumber = 0 Then
                If oDataReader.HasRows Then
                    ' Counts the certificates while keeping the last ID seen. With exactly one
                    ' row, that ID is the result.
                    Do While oDataReader.Read()
                        myNcerts += 1
                        myIdCert = oDataReader.Item("ID_CERTIFICATE")
                    Loop
                    ' Two or more certificates cannot be reported in one header, so this is logged
                    ' and treated like a lookup failure.
                    If myNcerts > 1 Then
                        WriteLog("Detectados multiplos certificados para o periodo de exportação selecionado «de " & StartDate & " to " & EndDate & "»", eLogtype.ErrorLog, False)
                        Return -1
                    End If
                Else
                    ' Zero means no certified documents in the range. The header fill then falls
                    ' back to certificate 1.
                    Return 0
                End If
            End If

        Catch ex As Exception
            WriteLog(ex.ToString, eLogtype.ErrorLog, False)
        Finally
            oDataReader.Close()
            oDataReader = Nothing
        End Try

        ' Still -1 here when the query reported an error, since neither early return ran.
        Return myIdCert

    End Function
    ''' <summary>
    ''' Fills SAFTPT_104.Header from the person linked to the office (ESCRITOR 'ID_PESSOA'), then
    ''' from the certificate valid for the period and two further office settings. It returns True
    ''' only when a certificate row was found. Without one, the export stops at this first step,
    ''' because the caller checks the result.
    ''' </summary>
    Private Function Fill_SAFTPT_Header_3() As Boolean

        Dim oSQL As New cSQL
        Dim mySQL As String
        Dim oDataReader As SqlDataReader

        Try
            Fill_SAFTPT_Header_3 = False

            oSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

            ' The office's person ID is stored in ESCRITOR.VALOR. The left join to PCOLEC keeps
            ' the person even without a matching row there.
            mySQL = "SELECT PCOLEC.CRC as CRC, PCOLEC.NUMCRC as NCRC, PESSOAS.NUMCONT as NUMCONT, PESSOAS.NOME as PNOME, " & _
                     "PESSOAS.MORADA as PMORADA, PESSOAS.LOCALIDADE as PLOCALIDADE, PESSOAS.CPDESC as PCPOSTAL, " & _
                     "PESSOAS.PAIS as PPAIS, PESSOAS.TELEFONE as PTELEFONE, PESSOAS.FAX as PFAX, " & _
                     "PESSOAS.EMAIL as PEMAIL, COALESCE(PESSOAS.COUNTRYCODE,'') AS PCOUNTRYCODE  " & _
                     "FROM ESCRITOR INNER JOIN PESSOAS ON ESCRITOR.VALOR = PESSOAS.ID_PESSOA " & _
                     "LEFT OUTER JOIN PCOLEC ON PESSOAS.ID_PESSOA = PCOLEC.ID_PESSOA " & _
                     "WHERE ESCRITOR.NOME = 'ID_PESSOA'"

            oDataReader = oSQL.JExecuteSQL(mySQL, True, False)


            If oSQL.ErrorNumber = 0 Then

                If oDataReader.HasRows Then

                    oDataReader.Read()

                    With SAFTPT_104.Header
                        ''Campos obrigatórios

                        .AuditFileVersion = "1.04_01"

                        .CompanyID = ""
                        ' The tax number passes through Cifrar with False and has every space
                        ' removed. TaxRegistrationNumber below repeats the same steps, so the two
                        ' fields hold the same value.
                        .CompanyID = Cifrar(Trim(oDataReader.Item("NUMCONT")), False)
                        .CompanyID = Replace(.CompanyID, " ", "") ' eliminar espaços

                        .TaxRegistrationNumber = Cifrar(Trim(oDataReader.Item("NUMCONT")), False)
                        .TaxRegistrationNumber = Replace(.TaxRegistrationNumber, " ", "") ' eliminar espaços

                        .TaxAccountingBasis = "F"

                        ' Name and address are cut to 60 characters after Cifrar. BusinessName
                        ' later copies the cut name.
                        .CompanyName = Left(Trim(Cifrar(oDataReader.Item("PNOME"), False)), 60)

                        .CompanyAddress.BuildingNumber = ""
                        .CompanyAddress.StreetName = ""
                        .CompanyAddress.AddressDetail = Left(Trim(Cifrar(oDataReader.Item("PMORADA"), False)), 60)
                        .CompanyAddress.City = Trim(Cifrar(oDataReader.Item("PLOCALIDADE"), False))
                        ' The postal code is parts 1 and 2 from Get_CPostalPart joined by a
                        ' hyphen, and part 3 becomes the region.
                        .CompanyAddress.PostalCode = Get_CPostalPart(Trim(oDataReader.Item("PCPOSTAL")), 1) & "-" & Get_CPostalPart(Trim(oDataReader.Item("PCPOSTAL")), 2)
                        .CompanyAddress.Region = Get_CPostalPart(Trim(oDataReader.Item("PCPOSTAL")), 3)

                        .CompanyAddress.Country = "PT"
                        .BusinessName = .CompanyName
                        .TaxEntity = "Global"

                        .FiscalYear = SafTPtBase.AnoFiscal

                        ' These must be set before the certificate lookup below, which receives
                        ' them as its date range.
                        .StartDate = Format(SafTPtBase.DataInicio, "yyyy-MM-dd")
                        .EndDate = Format(SafTPtBase.DataFim, "yyyy-MM-dd")

                        'Próximos dados devem ser definidos por software para cada ficheiro
                        'elaborado (alguns em concreto com base na versão de software certificada)

                        ''----------------------------------------------------------------------------------------

                        Dim myCertificateOK As Boolean = False
                        Dim oRstCertsx As SqlDataReader = Nothing
                        Try

                            ' -1 (several certificates or an error) logs "Certificado indefinido!"
                            ' and leaves myCertificateOK False. The header then returns False.
                            Dim MyIdCert As Long = Get_IdCertificado4Period(.StartDate, .EndDate)
                            If MyIdCert >= 0 Then
                                ' With no certified documents in the period, certificate 1 is used
                                ' instead.
                                If MyIdCert = 0 Then MyIdCert = 1

                                mySQL = "select EMPPRODNIF,CERTIFICATENUMBER,EMPPRODNAME,APPNAME from certificados" &
                                    " where id_certificado = " & CStr(MyIdCert)

                                oRstCertsx = oSQL.JExecuteSQL(mySQL, True, False)

                                If oSQL.ErrorNumber = 0 Then
                                    If oRstCertsx.HasRows Then
                                        oRstCertsx.Read()

                                        ' The product ID is the application name and producer name
                                        ' joined by "/".
                                        .ProductCompanyTaxID = Trim(oRstCertsx.Item("EMPPRODNIF"))
                                        .SoftwareCertificateNumber = Trim(oRstCertsx.Item("CERTIFICATENUMBER"))
                                        .ProductID = Trim(oRstCertsx.Item("APPNAME")) & "/" & Trim(oRstCertsx.Item("EMPPRODNAME"))
                                        myCertificateOK = True
                                    End If
                                End If
                            Else
                                WriteLog("Certificado indefinido!", eLogtype.ErrorLog, False)
                            End If
                        Catch ex As Exception
                            WriteLog(ex.ToString, eLogtype.ErrorLog, False)
                        Finally
                            If oRstCertsx IsNot Nothing Then oRstCertsx.Close()
                            oRstCertsx = Nothing
                        End Try

                        ' Set whether or not a certificate was found.
                        .ProductVersion = SafTPtBase.VersaoMilevex
                        ''----------------------------------------------------------------------------------------
                        '' Caso não existam Certificados não executa o resto
                        If myCertificateOK Then

                            .CurrencyCode = "EUR"


                            ' The creation date is the machine's current date as yyyy-MM-dd, built
                            ' from zero-padded parts so the culture cannot change the layout.
                            .DateCreated = Format(Now.Year, "0000") & "-" & Format(Now.Month, "00") & "-" & Format(Now.Day, "00")


                            .HeaderComment = ""


                            .Telephone = Trim(Cifrar(oDataReader.Item("PTELEFONE"), False))
                            .Fax = Trim(Cifrar(oDataReader.Item("PFAX"), False))
                            .Email = Trim(Cifrar(oDataReader.Item("PEMAIL"), False))
                            .WebSite = ""

                            ' The office reader and connection are released here because the CAE
                            ' and DEFGERAIS lookups reopen oSQL. The connection must be set up
                            ' again before each of them.
                            oSQL.JEndExecuteSQL(oDataReader)
                            oDataReader.Close()
                            oSQL.SqlCloseConnection()


                            ' JURCLI-5649
                            oSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                            oDataReader = Nothing

                            mySQL = "select VALOR from escritor WHERE NOME='JGCAE'"
                            ' The first JGCAE row read supplies the CAE. There is no ordering
                            ' here, unlike Get_EscritorioCAE.
                            oDataReader = oSQL.JExecuteSQL(mySQL, True, False)
                            If oSQL.ErrorNumber = 0 Then
                                If oDataReader.HasRows Then
                                    oDataReader.Read()
                                    .CAE = Trim(oDataReader.Item("VALOR"))
                                End If
                                oSQL.JEndExecuteSQL(oDataReader)
                                oDataReader.Close()
                                oSQL.SqlCloseConnection()
                            End If
                            ' JURCLI-5649

                            If .CAE = "" Then
                                ' Nothing also compares equal to "" in VB, so this covers both a
                                ' missing row and an empty value. The fallback is trimmed because
                                ' Str puts a leading space before positive numbers, and a result
                                ' of 0 becomes "0".
                                .CAE = Trim(Str(Get_EscritorioCAE()))
                            End If

                            'DEFGERAIS - TIPO IVA = REGIME DE CAIXA
                            oSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                            oDataReader = Nothing

                            mySQL = "select DES from escritor WHERE NOME='DEFGERAIS'"

                            oDataReader = oSQL.JExecuteSQL(mySQL, True, False)

                            If oSQL.ErrorNumber = 0 Then

                                If oDataReader.HasRows Then
                                    oDataReader.Read()
                                    ' The cash-VAT flag is the 116th character of the trimmed
                                    ' DEFGERAIS text. Mid returns "" when the text is shorter than
                                    ' 116 characters.
                                    .CashVatSchemeIndicator = Mid(Trim(oDataReader.Item("DES")), 116, 1)
                                End If

                                oSQL.JEndExecuteSQL(oDataReader)
                                oDataReader.Close()

                            End If

                            ' The only place the header reports success.
                            Fill_SAFTPT_Header_3 = True
                        End If
                    End With
                Else
                    ' No office person row: the message is shown and the result stays False.
                    MsgBox("Não foram detectados os dados do Escritório!", MsgBoxStyle.Critical +
                           MsgBoxStyle.OkOnly, "Atenção")

                End If
            Else
                MsgBox("Erro no acesso aos dados do Escritório!", MsgBoxStyle.Critical +
                       MsgBoxStyle.OkOnly, "Atenção")
                WriteLog(oSQL.ErrorNumber & " - " & oSQL.ErrorDescription, eLogtype.ErrorLog, False)
            End If

            ' Final release for the paths that did not return early. On the success path the
            ' reader was already closed above.
            oSQL.JEndExecuteSQL(oDataReader)
            oDataReader.Close()
            oSQL.SqlCloseConnection()
        Catch ex As Exception
            WriteLog(ex.ToString, eLogtype.ErrorLog, False)
        Finally
            oSQL = Nothing
            oDataReader = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Asks whether the export falls under professional secrecy. It sets myConfidentiality only
    ''' from this answer: True for Yes, False for No or when the prompt throws.
    ''' </summary>
    Private Sub Set_PrivacyOption()
        Try
            ' Reset first so an answer from an earlier export does not carry over.
            myConfidentiality = False
            If MsgBox("A INFORMAÇÃO QUE PRETENDE EXPORTAR ENCONTRA-SE AO ABRIGO DO SEGREDO PROFISSIONAL (Artigo 92.º da Lei n.º 145/2015 de 9 de setembro) ? (S/N)" & vbNewLine &
                          Environment.NewLine &
                          "(N) Responder - NÃO, na exportação a informação é uma cópia fiel dos movimentos descritos nas Facturas, Notas de Débito, Crédito e NDHs" & vbNewLine &
                          Environment.NewLine &
                          "(S) Responder - SIM, na exportação a informação é alterada para o seguinte descritivo - «PROTECÇÃO AO ABRIGO DO SEGREDO PROFISSIONAL, Artigo 92.º da Lei n.º 145/2015 de 9 de setembro»", vbQuestion + vbYesNo) = vbYes Then
                myConfidentiality = True
            End If

        Catch ex As Exception
            WriteLog(ex.ToString, eLogtype.ErrorLog, False)
        End Try

    End Sub

    ''' <summary>
    ''' Runs the whole export and returns True only if every section filled. ProgBar ends at the
    ''' number of steps completed, from 0 to 8, so a stalled bar shows which step failed. Each
    ''' failing step is also logged by name.
    ''' </summary>
    Public Function Fill_SAFTPT_104(ByRef ProgBar As System.Windows.Forms.ProgressBar) As Boolean

        Try
            Fill_SAFTPT_104 = False
            ' Eight steps: connection, header, customers, products, tax table, sales invoices,
            ' working documents, payments.
            ProgBar.Maximum = 8
            ProgBar.Step = 1
            ProgBar.Value = 0

            Dim conexao As Boolean = False

            Dim oSQL0 As New cSQL
            ' Integrated security is tried first. Only ErrorNumber is checked, and the returned
            ' reader is not kept. The mode that works is written to PP.IntegratedSecurity, which
            ' every filler passes to SetSQLServer.
            oSQL0.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, True)
            oSQL0.JExecuteSQL("SELECT * FROM ESCRITOR", True, False)
            If oSQL0.ErrorNumber = 0 Then
                PP.IntegratedSecurity = True
                conexao = True
                oSQL0.JEndExecuteSQL(Nothing)
            Else
                ' Falls back to the stored user name and password. If this also fails, conexao
                ' stays False and nothing else runs.
                oSQL0.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, False)
                oSQL0.JExecuteSQL("SELECT * FROM ESCRITOR", True, False)
                If oSQL0.ErrorNumber = 0 Then
                    PP.IntegratedSecurity = False
                    conexao = True
                    oSQL0.JEndExecuteSQL(Nothing)
                End If
            End If
            oSQL0 = Nothing

            If conexao Then

                ProgBar.Value = 1

                ' The privacy question is asked before any data is read, so the answer is known to
                ' every later step.
                Set_PrivacyOption()

                ' Each filler runs only if the previous one returned True, in this order.
                ' SourceDocuments resets the SafTPtBase document count and debit and credit totals
                ' before WorkingDocuments and payments run.
                If Fill_SAFTPT_Header_3() Then

                    ProgBar.Value = 2

                    If Fill_SAFTPT_MasterFiles_Customer() Then

                        ProgBar.Value = 3

                        If Fill_SAFTPT_MasterFiles_Product() Then

                            ProgBar.Value = 4

                            If Fill_SAFTPT_MasterFiles_TaxTable() Then

                                ProgBar.Value = 5

                                If Fill_SAFTPT_MasterFiles_SourceDocuments() Then

                                    ProgBar.Value = 6

                                    If Fill_SAFTPT_MasterFiles_WorkingDocuments() Then

                                        ProgBar.Value = 7

                                        If Fill_SAFTPT_MasterFiles_SourceDocumentsPayments() Then

                                            ProgBar.Value = 8

                                            Fill_SAFTPT_104 = True

                                        Else
                                            ' Only the name of the failing step is logged. The
                                            ' step itself logs its own details.
                                            WriteLog("Fill_SAFTPT_MasterFiles_SourceDocumentsPayments!", eLogtype.ErrorLog, False)
                                        End If
                                    Else
                                        WriteLog("Fill_SAFTPT_MasterFiles_WorkingDocuments!", eLogtype.ErrorLog, False)
                                    End If
                                Else
                                    WriteLog("Fill_SAFTPT_MasterFiles_SourceDocuments!", eLogtype.ErrorLog, False)
                                End If
                            Else
                                WriteLog("Fill_SAFTPT_MasterFiles_TaxTable!", eLogtype.ErrorLog, False)
                            End If
                        Else
                            WriteLog("Fill_SAFTPT_MasterFiles_Product!", eLogtype.ErrorLog, False)
                        End If
                    Else
                        WriteLog("Fill_SAFTPT_MasterFiles_Customer!", eLogtype.ErrorLog, False)
                    End If
                Else
                    WriteLog("Fill_SAFTPT_Header_3!", eLogtype.ErrorLog, False)
                End If
            Else
                WriteLog("Connection to DB not established!", eLogtype.ErrorLog, False)

            End If
        Catch ex As Exception
            WriteLog(ex.ToString, eLogtype.ErrorLog, False)

        End Try

    End Function
    ''' <summary>
    ''' Adds every product except code DSJUR to MasterFiles.Product. It returns True after a query
    ''' error too (after a message), and False only on an exception.
    ''' </summary>
    Private Function Fill_SAFTPT_MasterFiles_Product() As Boolean
        Dim oSQL As New cSQL
        Dim mySQL As String
        Dim oDataReader As SqlDataReader

        Try
            Fill_SAFTPT_MasterFiles_Product = False
            Dim mycounter As Long = 0
            oSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

            ' DSJUR is excluded by code, so an unexpected case variant of it would still be read.
            mySQL = "SELECT * FROM FACTURACAO_PRODUTOS where productcode<>'DSJUR'"
            oDataReader = oSQL.JExecuteSQL(mySQL, True, False)

            If oSQL.ErrorNumber = 0 Then

                If oDataReader.HasRows Then

                    Do While oDataReader.Read()
                        ReDim Preserve SAFTPT_104.MasterFiles.Product(mycounter)

                        With SAFTPT_104.MasterFiles.Product(mycounter)

                            .ProductCode = Trim(oDataReader.Item("PRODUCTCODE"))
                            .ProductDescription = Left(Trim(oDataReader.Item("DES")), 60)
                            .ProductGroup = Trim(oDataReader.Item("PRODUCTGROUP"))
                            .ProductNumberCode = Trim(oDataReader.Item("PRODUCTNUMBERCODE"))

                            .ProductType = Trim(oDataReader.Item("TIPO"))
                            ' Type "O" is exported as "S". The comparison ignores case under
                            ' Option Compare Text.
                            If .ProductType = "O" Then
                                .ProductType = "S"
                            End If

                            ' The group is appended after the 60-character cut. For a description
                            ' "Consulta" in group "JUR", the result is "Consulta - JUR", and a
                            ' long description can exceed 60 characters.
                            .ProductDescription = .ProductDescription & " - " & .ProductGroup

                            mycounter += 1

                        End With
                    Loop
                End If

            Else

                MsgBox("Erro no acesso aos dados de Produtos/Serviços!", MsgBoxStyle.Critical + _
            MsgBoxStyle.OkOnly, "Atenção")

                WriteLog("Erro no acesso aos dados de Produtos/Serviços!" & oSQL.ErrorNumber & " - " & oSQL.ErrorDescription, eLogtype.ErrorLog, False)

            End If

            ' Set regardless of whether the query succeeded.
            Fill_SAFTPT_MasterFiles_Product = True

            oSQL.JEndExecuteSQL(oDataReader)
            oSQL.SqlCloseConnection()

        Catch ex As Exception
            WriteLog(ex.ToString, eLogtype.ErrorLog, False)
        Finally
            oSQL = Nothing
            oDataReader = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Looks up the exemption code and reason of the document with the given type and
    ''' ID_DOCFACTURACAO. Results come back only through the two ByRef arguments, which are left
    ''' unchanged when no matching document is found. When several rows match, the first row read is
    ''' used.
    ''' </summary>
    Private Function Get_SAFT_TaxExceptionFields_4Payments(ByVal TipoDocRef As String, ByVal IdDocRef As Long, ByRef TaxExceptionCode As String, ByRef TaxExceptionReason As String) As Boolean
        '' Para fins de recuperação de valores de isenções para os recibos
        Dim oSQL As New cSQL
        Dim mySQL As String
        Dim oDataReader As SqlDataReader

        Try
            oSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

            ' The ID is placed inside quotes, so SQL Server converts the text when comparing it
            ' with ID_DOCFACTURACAO.
            mySQL = "SELECT FACTURACAO.CODIGO, FACTURACAO.MENCAO " &
                            "FROM FACTURACAO WHERE (FACTURACAO.TIPO ='" & TipoDocRef & "') AND (FACTURACAO.ID_DOCFACTURACAO ='" & IdDocRef & "') "

            oDataReader = oSQL.JExecuteSQL(mySQL, True, False)
            If oSQL.ErrorNumber = 0 Then
                If oDataReader.HasRows Then
                    oDataReader.Read()
                    TaxExceptionCode = Trim(oDataReader.Item("CODIGO"))
                    TaxExceptionReason = Left(Trim(oDataReader.Item("MENCAO")), 60)
                    ' Only M99 gets a default reason when MENCAO is blank. Other codes keep an
                    ' empty reason.
                    If Trim(TaxExceptionCode) = "M99" And Trim(TaxExceptionReason) = "" Then
                        TaxExceptionReason = "Não sujeito; não tributado"
                    End If
                End If
            End If
            oSQL.JEndExecuteSQL(oDataReader)
            oSQL.SqlCloseConnection()

        Catch ex As Exception
            WriteLog(ex.ToString, eLogtype.ErrorLog, False)
        Finally
            oSQL = Nothing
            oDataReader = Nothing
        End Try

    End Function
    ''' <summary>
    ''' Adds one MasterFiles.Customer per client that has a document of type C, D, F, R or N in the
    ''' period. Names, address and contact are taken from the document rows rather than the client
    ''' record. It returns True after a successful query, even one with no rows.
    ''' </summary>
    Private Function Fill_SAFTPT_MasterFiles_Customer() As Boolean
        Dim oSQL As New cSQL
        Dim mySQL As String
        Dim oDataReader As SqlDataReader

        Try
            Fill_SAFTPT_MasterFiles_Customer = False
            Dim mycounter As Long = 0

            oSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

            ' Name and address come from FACTURACAO, as stored on the documents. Phone, fax and
            ' e-mail come from the linked person.
            mySQL = "SELECT FACTURACAO.ID_CLIENTE as CIDCLIENTE, FACTURACAO.NCONTRIBUINTE as NUMCONT, FACTURACAO.NOME as PNOME, " &
                    "FACTURACAO.EMPRESA AS PEMPRESA, FACTURACAO.MORADA as PMORADA, FACTURACAO.LOCALIDADE as PLOCALIDADE, " &
                    "FACTURACAO.CPOSTAL as PCPOSTAL, FACTURACAO.PAIS as PPAIS, " &
                    "COALESCE(FACTURACAO.COUNTRYCODE,'') AS PCOUNTRYCODE, PESSOAS.TELEFONE as PTELEFONE, " &
                    "PESSOAS.FAX as PFAX, PESSOAS.EMAIL as PEMAIL, " &
                    "FACTURACAO.DATA as myCriterioData " &
                    "FROM CLIENTES INNER JOIN FACTURACAO ON CLIENTES.ID_CLIENTE=FACTURACAO.ID_CLIENTE INNER JOIN " &
                    "PESSOAS ON CLIENTES.ID_PESSOA = PESSOAS.ID_PESSOA " &
                    "WHERE (FACTURACAO.TIPO IN ('C', 'D', 'F', 'R', 'N')) AND "
            ' The same yyyymmdd numeric window as the tax table, with BETWEEN making both ends
            ' inclusive.
            mySQL = mySQL & "Year(FACTURACAO.DATA) * 10000 + Month(FACTURACAO.DATA) * 100 + Day(FACTURACAO.DATA) between '" & SafTPtBase.AnoFiscal & SafTPtBase.MesFiscal & "01' AND '" & SafTPtBase.AnoFiscalFim & SafTPtBase.MesfiscalFim & "31'"
            ' Grouping includes DATA and the address columns, so a client with several documents
            ' or addresses yields several rows. The ORDER BY keeps those rows next to each other.
            mySQL = mySQL & "GROUP BY FACTURACAO.ID_CLIENTE, FACTURACAO.NCONTRIBUINTE, FACTURACAO.NOME, FACTURACAO.EMPRESA, FACTURACAO.MORADA, FACTURACAO.LOCALIDADE, FACTURACAO.CPOSTAL, FACTURACAO.PAIS, COALESCE(FACTURACAO.COUNTRYCODE,''), PESSOAS.TELEFONE, PESSOAS.FAX, PESSOAS.EMAIL, FACTURACAO.DATA " &
                    "ORDER BY FACTURACAO.ID_CLIENTE"

            oDataReader = oSQL.JExecuteSQL(mySQL, True, False)

            If oSQL.ErrorNumber = 0 Then

                If oDataReader.HasRows Then

                    Dim idclientex As Long = 0

                    Do While oDataReader.Read()

                        ' Rows are sorted by client, so comparing with the previous ID keeps only
                        ' the first row of each client and skips the rest.
                        If Trim(oDataReader.Item("CIDCLIENTE")) <> idclientex Then

                            ReDim Preserve SAFTPT_104.MasterFiles.Customer(mycounter)

                            With SAFTPT_104.MasterFiles.Customer(mycounter)

                                .CustomerID = Trim(oDataReader.Item("CIDCLIENTE"))
                                ' Remembering the ID makes the following rows of the same client
                                ' skip. The tax ID set next comes from GetNIF, is cut to 20
                                ' characters, and has every "PT" removed regardless of case, so
                                ' "PT123456789" becomes "123456789".
                                idclientex = .CustomerID
                                '#JURCLI-5827
                                .CustomerTaxID = Left(GetNIF(oDataReader.Item("NUMCONT")), 20)

                                '#JURCLI-5350 (DEV-1559)
                                If InStr(UCase(.CustomerTaxID), "PT", vbTextCompare) > 0 Then .CustomerTaxID = Replace(.CustomerTaxID, "PT", "", vbTextCompare)

                                ' When a company name is present it becomes CompanyName. Otherwise
                                ' the person's name fills both fields. Contact always holds the
                                ' person's name, cut to 50 characters.
                                If Trim(Cifrar(oDataReader.Item("PEMPRESA"), False)) <> "" Then
                                    .CompanyName = Left(Trim(Cifrar(oDataReader.Item("PEMPRESA"), False)), 60)
                                    .Contact = Left(Trim(Cifrar(oDataReader.Item("PNOME"), False)), 50)
                                Else
                                    .CompanyName = Left(Trim(Cifrar(oDataReader.Item("PNOME"), False)), 60)
                                    .Contact = Left(Trim(Cifrar(oDataReader.Item("PNOME"), False)), 50)
                                End If

                                ' These fields get fixed values for every customer.
                                .AccountID = "Desconhecido"
                                .SelfBillingIndicator = "0"
                                .BillingAddress.BuildingNumber = ""
                                .BillingAddress.StreetName = ""
                                ' The address and city are copied without Cifrar, unlike the FULL
                                ' variant below. They are cut to 60 and 50 characters.
                                .BillingAddress.AddressDetail = Left(Trim(oDataReader.Item("PMORADA")), 60)
                                .BillingAddress.City = Left(Trim(oDataReader.Item("PLOCALIDADE")), 50)
                                ' Built the same way as the header postal code, then cut to 20
                                ' characters.
                                .BillingAddress.PostalCode = Get_CPostalPart(Trim(oDataReader.Item("PCPOSTAL")), 1) & "-" & Get_CPostalPart(Trim(oDataReader.Item("PCPOSTAL")), 2)
                                .BillingAddress.PostalCode = Left(.BillingAddress.PostalCode, 20)
                                ' JURCLI-2106
                                .BillingAddress.Region = Get_CPostalPart(Trim(oDataReader.Item("PCPOSTAL")), 3)

                                ' Only the first two characters of the country code are kept. An
                                ' empty code becomes "PT".
                                .BillingAddress.Country = Mid(Trim(oDataReader.Item("PCOUNTRYCODE")), 1, 2)

                                If .BillingAddress.Country = "" Then
                                    .BillingAddress.Country = "PT"
                                End If

                                mycounter += 1

                            End With
                        End If

                    Loop

                End If

                Fill_SAFTPT_MasterFiles_Customer = True

            Else
                MsgBox("Erro no acesso aos dados de Clientes!", _
                MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, _
                "Atenção")

                WriteLog("Erro no acesso aos dados de Clientes!" & oSQL.ErrorNumber & " - " & oSQL.ErrorDescription, eLogtype.ErrorLog, False)
            End If

            oSQL.JEndExecuteSQL(oDataReader)
            oSQL.SqlCloseConnection()

        Catch ex As Exception
            WriteLog(ex.ToString, eLogtype.ErrorLog, False)
        Finally
            oSQL = Nothing
            oDataReader = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Adds every client record to MasterFiles.Customer, with no period filter, taking name,
    ''' address and contacts from the linked person. It returns True after a successful query and
    ''' False after a query error or an exception.
    ''' </summary>
    Private Function Fill_SAFTPT_MasterFiles_Customer_FULL() As Boolean
        Dim oSQL As New cSQL
        Dim mySQL As String
        Dim oDataReader As SqlDataReader

        Try
            Fill_SAFTPT_MasterFiles_Customer_FULL = False
            Dim mycounter As Long = 0

            oSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

            ' This needs SAFTPT_104.Header.EndDate to hold a date, so the header must already be
            ' filled. CDate on an empty value throws, and the method then returns False after
            ' logging.
            Dim myEndDate As String = SAFTPT_104.Header.EndDate
            Dim mymonth = Trim(Str(Month(CDate(myEndDate)))) & "-" & Trim(Str(Year(CDate(myEndDate))))
            If Month(CDate(myEndDate)) < 10 Then mymonth = "0" & mymonth


            ' CASE on the person type splits the name: type 'I' fills PNOME and type 'C' fills
            ' PEMPRESA. A company therefore exports with an empty Contact, and a person with its
            ' name as CompanyName.
            mySQL = "SELECT CLIENTES.ID_CLIENTE as CIDCLIENTE, " &
                     "CASE pessoas.TIPO WHEN 'I' THEN pessoas.nome else '' End PNOME , " &
                     "CASE pessoas.TIPO WHEN 'C' THEN pessoas.nome else '' End PEMPRESA , " &
                     "PESSOAS.MORADA as PMORADA, PESSOAS.LOCALIDADE as PLOCALIDADE, PESSOAS.NUMCONT_DEC as PNUMCONT, " &
                     "PESSOAS.CPDESC as PCPOSTAL, COALESCE(PESSOAS.COUNTRYCODE,'') AS PCOUNTRYCODE, " &
                     "PESSOAS.TELEFONE as PTELEFONE, PESSOAS.FAX as PFAX, PESSOAS.EMAIL as PEMAIL " &
                     "FROM CLIENTES INNER JOIN PESSOAS ON CLIENTES.ID_PESSOA = PESSOAS.ID_PESSOA "
            oDataReader = oSQL.JExecuteSQL(mySQL, True, False)

            If oSQL.ErrorNumber = 0 Then

                If oDataReader.HasRows Then

                    Dim idclientex As Long = 0

                    Do While oDataReader.Read()

                        ' There is no ORDER BY here, so this skips only consecutive rows for the
                        ' same client.
                        If Trim(oDataReader.Item("CIDCLIENTE")) <> idclientex Then

                            ReDim Preserve SAFTPT_104.MasterFiles.Customer(mycounter)

                            With SAFTPT_104.MasterFiles.Customer(mycounter)

                                .CustomerID = Trim(oDataReader.Item("CIDCLIENTE"))
                                idclientex = .CustomerID
                                '#JURCLI-5827
                                .CustomerTaxID = Left(GetNIF(oDataReader.Item("PNUMCONT")), 20)

                                If Trim(Cifrar(oDataReader.Item("PEMPRESA"), False)) <> "" Then
                                    .CompanyName = Left(Trim(Cifrar(oDataReader.Item("PEMPRESA"), False)), 60)
                                    .Contact = Left(Trim(Cifrar(oDataReader.Item("PNOME"), False)), 50)
                                Else
                                    .CompanyName = Left(Trim(Cifrar(oDataReader.Item("PNOME"), False)), 60)
                                    .Contact = Left(Trim(Cifrar(oDataReader.Item("PNOME"), False)), 50)
                                End If

                                .AccountID = "Desconhecido"
                                .SelfBillingIndicator = "0"
                                .BillingAddress.BuildingNumber = ""
                                .BillingAddress.StreetName = ""
                                ' Unlike the period-based customer fill, address and city pass
                                ' through Cifrar before being cut to 60 and 50 characters.
                                .BillingAddress.AddressDetail = Left(Trim(Cifrar(oDataReader.Item("PMORADA"), False)), 60)
                                .BillingAddress.City = Left(Trim(Cifrar(oDataReader.Item("PLOCALIDADE"), False)), 50)
                                .BillingAddress.PostalCode = Get_CPostalPart(Trim(oDataReader.Item("PCPOSTAL")), 1) & "-" & Get_CPostalPart(Trim(oDataReader.Item("PCPOSTAL")), 2)
                                .BillingAddress.PostalCode = Left(.BillingAddress.PostalCode, 20)
                                ' JURCLI-2106
                                .BillingAddress.Region = Get_CPostalPart(Trim(oDataReader.Item("PCPOSTAL")), 3)

                                .BillingAddress.Country = Mid(Trim(oDataReader.Item("PCOUNTRYCODE")), 1, 2)

                                If .BillingAddress.Country = "" Then
                                    .BillingAddress.Country = "PT"
                                End If

                                mycounter += 1

                            End With
                        End If


                    Loop
                End If

                ' Set only after a successful query. An empty client table still returns True.
                Fill_SAFTPT_MasterFiles_Customer_FULL = True

            Else
                MsgBox("Erro no acesso aos dados de Clientes!", _
                MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Atenção")

                WriteLog("Erro no acesso aos dados de Clientes!", eLogtype.ErrorLog, False)
            End If

            oSQL.JEndExecuteSQL(oDataReader)
            oSQL.SqlCloseConnection()

        Catch ex As Exception
            WriteLog(ex.ToString, eLogtype.ErrorLog, False)
        Finally
            oSQL = Nothing
            oDataReader = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns the CAE stored under ESCRITOR 'JGCAE', taking the row with the highest id_campo. It
    ''' returns 0 when there is no row, the query fails, or the value cannot be read as a number.
    ''' </summary>
    Public Function Get_EscritorioCAE() As Long
        Dim oSQL As New cSQL
        Dim mySQL As String
        Dim oDataReader As SqlDataReader

        Try
            Get_EscritorioCAE = 0

            oSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

            ' Descending id_campo makes the first row read the most recently added setting when
            ' several exist.
            mySQL = "SELECT VALOR FROM ESCRITOR WHERE ESCRITOR.NOME = 'JGCAE' order by id_campo desc"

            oDataReader = oSQL.JExecuteSQL(mySQL, True, False)

            If oSQL.ErrorNumber = 0 Then

                If oDataReader.HasRows Then

                    oDataReader.Read()
                    ' VALOR is turned into text with Str, trimmed and converted to Long on
                    ' assignment. A non-numeric value throws, is logged, and leaves the result at
                    ' 0.
                    Get_EscritorioCAE = Trim(Str(oDataReader.Item("VALOR")))

                Else
                    ' Missing setting: a message is shown and 0 is returned. The header fill then
                    ' writes "0" as its CAE.
                    MsgBox("Não foram detectados os dados do Escritório!", MsgBoxStyle.Critical +
                           MsgBoxStyle.OkOnly, "Atenção")

                End If
            Else
                MsgBox("Erro no acesso aos dados do Escritório!", MsgBoxStyle.Critical +
                       MsgBoxStyle.OkOnly, "Atenção")

                WriteLog("Erro no acesso aos dados do Escritório!", eLogtype.ErrorLog, False)
            End If

            oSQL.JEndExecuteSQL(oDataReader)
            oDataReader.Close()
            oSQL.SqlCloseConnection()

        Catch ex As Exception
            WriteLog(ex.ToString, eLogtype.ErrorLog, False)
        Finally
            oSQL = Nothing
            oDataReader = Nothing
        End Try

    End Function

#End Region 'FUNÇÕES DE PREENCHIMENTO AFIM
End Module
