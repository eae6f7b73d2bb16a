' Builds the in-memory SAF-T (PT) audit structure SAFTPT_103 from SQL Server tables and from the
' fiscal period held in SafTPtBase. Fill_ProgramProperties first derives folder paths and
' connection values. Fill_SAFTPT then finds a login mode that can read ESCRITOR and runs the fill
' steps as a fixed chain: header, customers, products, tax table, invoices, and payments for
' version 1.03. Each step starts only when the one before returned True. The header must come
' first because later queries read Header.EndDate. Failures are logged and become False, and
' Option Compare Text makes every string comparison here case-insensitive.
Option Compare Text

Imports Milevex.PridaTec.M_GenericSAFTPT

Module M_PridaTec

    ''' <summary>
    ''' Sets the folder paths and the database connection values that every fill step later passes
    ''' to SetSQLServer. Returns True when no exception is raised, even when no ConnectionString
    ''' property exists, because the built-in defaults are then kept.
    ''' </summary>
    Public Function Fill_ProgramProperties() As Boolean
        Try
            ' Assigned first so that an exception caught below leaves the function returning
            ' False.
            Fill_ProgramProperties = False

            ' GetDirectoryName returns the folder without a trailing separator, so a backslash is
            ' appended. RemotePath may fall back to this value, and the LOG and Exportar
            ' subfolders are concatenated straight onto it.
            PP.AppPath = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) & "\"

            ' Ler Propriedades
            M_JPM.Read_Get_Prop_From_File()

            ' An empty or whitespace-only property falls back to the application folder. A
            ' configured value must already end with a backslash, because the subfolder names
            ' below are appended without adding one.
            Dim RemotePath As String = M_JPM.Get_MileVexProperty("RemotePath", True)
            If Trim(RemotePath) = "" Then
                RemotePath = PP.AppPath
            End If

            PP.RemotePath = RemotePath
            PP.LogPath = RemotePath & "LOG\" & "PridaTec\"
            PP.SAFTPT_DefaultExportPath = RemotePath & "Exportar\SAF-T-PT\"

            ' Selects logging as the error handling mode, matching the WriteLog calls every
            ' function here makes in its Catch block.
            PP.ErrorProcess = eTipoErrorProcess.WriteLog

            ' Determinar Configuração de Acesso à Base de Dados
            PP.Database = "Milevex"
            ' These defaults stay in force when the ConnectionString property is empty. In that
            ' case the user name and password stay empty.
            PP.DataSource = "DBSERVER\SQLEXPRESS"
            PP.UserName = ""
            PP.Password = ""

            Dim DB_Auth, ConexProperty As String
            Dim i As Int64

            ' The connection string is only parsed by hand for four keys. Any other keys it
            ' contains are ignored, and IntegratedSecurity is decided later by the access probe in
            ' Fill_SAFTPT.
            DB_Auth = M_JPM.Get_MileVexProperty("ConnectionString", True) 'Get ConnectionString

            If DB_Auth <> "" Then
                ' Guarantees that the last key's value also ends in a semicolon, so the length
                ' computed from InStr(..., ";") is never based on a missing terminator.
                If Right(DB_Auth, 1) <> ";" Then DB_Auth = DB_Auth & ";"
                ConexProperty = "INITIAL CATALOG="
                ' InStr returns a 1-based position, so adding the key length lands on the first
                ' character of the value.
                i = InStr(UCase(DB_Auth), ConexProperty)
                ' Key matching is case-insensitive because the connection string is upper-cased,
                ' but values keep their case. Each value runs up to the next ";", which is appended
                ' above when the string lacks a final one. For example, "Initial Catalog=Milevex;"
                ' gives Database "Milevex".
                PP.Database = Mid(DB_Auth, i + Len(ConexProperty), InStr(Mid(DB_Auth, i + Len(ConexProperty)), ";") - 1)

                ' Parsed exactly like the catalog. The value runs from just after "DATA SOURCE="
                ' to the next semicolon, so a named instance with a backslash is kept whole.
                ConexProperty = "DATA SOURCE="
                i = InStr(UCase(DB_Auth), ConexProperty)
                PP.DataSource = Mid(DB_Auth, i + Len(ConexProperty), InStr(Mid(DB_Auth, i + Len(ConexProperty)), ";") - 1)

                ConexProperty = "USER ID="
                i = InStr(UCase(DB_Auth), ConexProperty)
                ' Parsed only when the key exists, otherwise the empty default stays. For "User
                ' ID=sa;Password=x;", i is 1, the value starts at 1+8=9, Mid gives
                ' "sa;Password=x;", the first ";" is at 3, so the length is 2 and the user name is
                ' "sa".
                If i > 0 Then PP.UserName = Mid(DB_Auth, i + Len(ConexProperty), InStr(Mid(DB_Auth, i + Len(ConexProperty)), ";") - 1)

                ConexProperty = "PASSWORD="
                i = InStr(UCase(DB_Auth), ConexProperty)
                ' Same extraction as the user name. A password that itself contains a semicolon
                ' would be cut at that semicolon.
                If i > 0 Then PP.Password = Mid(DB_Auth, i + Len(ConexProperty), InStr(Mid(DB_Auth, i + Len(ConexProperty)), ";") - 1)
            End If
            ' Reached only when no exception occurred during any of the steps above.
            Fill_ProgramProperties = True

        Catch ex As Exception
            ' The exception is written to the log and the function returns the False set at its
            ' start.
            WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.TraceData, False)
        End Try

    End Function

    ''' <summary>
    ''' Set by the yes/no prompt at the start of Fill_SAFTPT_MasterFiles_SourceDocuments. When True,
    ''' every exported invoice line gets the fixed confidentiality text instead of its own
    ''' description.
    ''' </summary>
    Public myConfidentiality As Boolean

    ''' <summary>
    ''' Thin wrapper whose result is exactly the result of the TaxType fill. An exception in the
    ''' call is logged here and also yields False.
    ''' </summary>
    Private Function Fill_SAFTPT_MasterFiles_TaxTable() As Boolean

        Try

            Fill_SAFTPT_MasterFiles_TaxTable = False

            If Fill_SAFTPT_MasterFiles_TaxTable_TaxType() = True Then

                Fill_SAFTPT_MasterFiles_TaxTable = True

            End If

        Catch ex As Exception
            WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.TraceData, False)
        End Try

    End Function

    ''' <summary>
    ''' Appends one TaxTableEntry per FACTURACAO_TAXAS row, sorted by description, to
    ''' SAFTPT_103.MasterFiles.TaxTable. Returns True on an empty table as well. Returns False only
    ''' on a query error or an exception.
    ''' </summary>
    Private Function Fill_SAFTPT_MasterFiles_TaxTable_TaxType() As Boolean
        Dim cSQL1 As New cSQL
        Dim SQL As String
        Dim dr As SqlClient.SqlDataReader

        Try

            Fill_SAFTPT_MasterFiles_TaxTable_TaxType = False

            Dim i As Int64 : i = 0

            ' Every fill step opens its own connection from the same stored settings.
            ' IntegratedSecurity is whatever the probe in Fill_SAFTPT chose, so that probe has to
            ' run before this function.
            cSQL1.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

            SQL = "SELECT * FROM FACTURACAO_TAXAS ORDER BY TAXCODE_DES"

            dr = cSQL1.JExecuteSQL(SQL, True, False)

            ' The code treats ErrorNumber 0 as the only success signal from JExecuteSQL. Any other
            ' value takes the message box and log path.
            If cSQL1.ErrorNumber = 0 Then

                If dr.HasRows Then

                    Do While dr.Read = True

                        With SAFTPT_103.MasterFiles.TaxTable

                            ' The array grows by one slot per row and keeps the earlier entries. i
                            ' is incremented right after, so i - 1 is the new slot: the first row
                            ' does ReDim(0), i becomes 1, and index 0 is filled.
                            ReDim Preserve SAFTPT_103.MasterFiles.TaxTable.TaxTableEntry(i)

                            i = i + 1

                            ' Every entry gets TaxType IVA, whatever the description, including
                            ' the IRS descriptions tested below.
                            .TaxTableEntry(i - 1).TaxType = "IVA"
                            .TaxTableEntry(i - 1).Description = Trim(dr.Item("TAXCODE_DES"))
                            ' Rates 20 and 21 get fixed expiration dates. Other rates get none,
                            ' except 23, handled below.
                            If dr.Item("TAXA") = 20 Then
                                .TaxTableEntry(i - 1).TaxExpirationDate = "2010-06-30"
                            End If
                            If dr.Item("TAXA") = 21 Then
                                .TaxTableEntry(i - 1).TaxExpirationDate = "2010-12-31"
                            End If
                            If dr.Item("TAXA") = 23 Then
                                ' For rate 23 the year is the current year once that passes the
                                ' hard-coded year, otherwise the hard-coded year. Str puts a
                                ' leading space before a positive number, which Trim removes
                                ' before "-12-31" is appended.
                                .TaxTableEntry(i - 1).TaxExpirationDate = IIf(Today.Year > 2011, Trim(Str(Today.Year)), "2011") & "-12-31"
                            End If
                            .TaxTableEntry(i - 1).TaxCountryRegion = "PT"
                            ' Region defaults to PT and is overridden for four specific
                            ' descriptions: IVARAM and IRSRAM give PT-MA, IVARAA and IRSRAA give
                            ' PT-AC. Under Option Compare Text, lower-case descriptions match too.
                            If Trim(dr.Item("TAXCODE_DES")) = "IVARAM" Or Trim(dr.Item("TAXCODE_DES")) = "IRSRAM" Then
                                .TaxTableEntry(i - 1).TaxCountryRegion = "PT-MA"
                            End If
                            If Trim(dr.Item("TAXCODE_DES")) = "IVARAA" Or Trim(dr.Item("TAXCODE_DES")) = "IRSRAA" Then
                                .TaxTableEntry(i - 1).TaxCountryRegion = "PT-AC"
                            End If
                            .TaxTableEntry(i - 1).TaxCode = Trim(dr.Item("TAXCODE"))
                            ' TAXA is turned into text in the current culture, then ",000" is
                            ' removed and any remaining comma becomes a dot. For example "23,000"
                            ' becomes "23" and "6,500" becomes "6.500".
                            .TaxTableEntry(i - 1).TaxPercentage = Replace(Replace(Trim(dr.Item("TAXA")), ",000", ""), ",", ".")
                            .TaxTableEntry(i - 1).TaxAmount = "0"
                        End With

                    Loop

                Else
                    'Não há registos
                End If

                ' True here even when the table had no rows, so an empty tax table does not stop
                ' the chain in Fill_SAFTPT.
                Fill_SAFTPT_MasterFiles_TaxTable_TaxType = True

            Else
                ' Erro no Executa SQL
                MsgBox("Erro no acesso aos dados de Taxas!", MsgBoxStyle.Critical, "Atenção")
                WriteLog("Erro no acesso aos dados de Taxas!", Util.o.Log.clsMain.eLogtype.TraceData, False)
            End If

            ' The reader is ended and the connection closed after both the success path and the
            ' query-error path.
            cSQL1.JEndExecuteSQL(dr)
            cSQL1.SqlCloseConnection()


        Catch ex As Exception
            WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.TraceData, False)
        Finally
            cSQL1 = Nothing
            dr = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Builds MasterFiles.Customer with one entry per distinct client that has billing records of
    ''' type C, D or F, plus R for version 1.03, inside the fiscal period. The period end comes from
    ''' SAFTPT_103.Header.EndDate, so the header must already be filled.
    ''' </summary>
    Private Function Fill_SAFTPT_MasterFiles_Customer() As Boolean
        Dim cSQL1 As New cSQL
        Dim SQL As String
        Dim dr As SqlClient.SqlDataReader

        Try

            Fill_SAFTPT_MasterFiles_Customer = False

            Dim i As Int64 : i = 0

            cSQL1.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

            Dim DataFimMesFiscal, DataFimMesFiscal2 As String
            ' Header.EndDate is in yyyy-MM-dd form, so its first seven characters give the
            ' "yyyy-MM" upper bound used for dates stored year first.
            DataFimMesFiscal = SAFTPT_103.Header.EndDate

            ' Builds the "MM-yyyy" form of the end month for dates stored month first. Month 3
            ' gives "3-" plus the year, then gets padded to "03-" plus the year. Str adds a
            ' leading space that Trim removes.
            DataFimMesFiscal2 = Trim(Str(Month(CDate(DataFimMesFiscal)))) & "-" & Trim(Str(Year(CDate(DataFimMesFiscal))))

            If Month(CDate(DataFimMesFiscal)) < 10 Then
                DataFimMesFiscal2 = "0" + DataFimMesFiscal2
            End If

            ' The two queries differ only in the TIPO list: version 1.03 also takes type R. Both
            ' match DATA either by its first seven characters ("yyyy-MM") or by its last seven
            ' ("MM-yyyy"). These are string comparisons, so MesFiscal must be two digits for the
            ' bounds to order correctly.
            If PP.SAFTVersion <> "1.03" Then
                ' GROUP BY removes identical billing rows. ORDER BY ID_CLIENTE keeps all rows of
                ' one client together, which the loop below relies on to keep only the first row
                ' per client.
                SQL = "SELECT FACTURACAO.ID_CLIENTE as CIDCLIENTE, FACTURACAO.NCONTRIBUINTE as NUMCONT, FACTURACAO.NOME as PNOME, " & _
                                    "FACTURACAO.EMPRESA AS PEMPRESA, FACTURACAO.MORADA as PMORADA, FACTURACAO.LOCALIDADE as PLOCALIDADE, " & _
                                    "FACTURACAO.CPOSTAL as PCPOSTAL, FACTURACAO.PAIS as PPAIS, COALESCE(FACTURACAO.COUNTRYCODE,'') AS PCOUNTRYCODE, " & _
                                    "PESSOAS.TELEFONE as PTELEFONE, PESSOAS.FAX as PFAX, PESSOAS.EMAIL as PEMAIL " & _
                                    "FROM CLIENTES " & _
                                    "INNER JOIN FACTURACAO ON CLIENTES.ID_CLIENTE=FACTURACAO.ID_CLIENTE " & _
                                    "INNER JOIN PESSOAS ON CLIENTES.ID_PESSOA = PESSOAS.ID_PESSOA " & _
                                    "WHERE (FACTURACAO.TIPO IN ('C', 'D', 'F')) AND " & _
                                            "((LEFT(FACTURACAO.DATA, 7) >= '" & SafTPtBase.AnoFiscal & "-" & SafTPtBase.MesFiscal & "' AND LEFT(FACTURACAO.DATA, 7) <= '" & Left(DataFimMesFiscal, 7) & "') " & _
                                             " OR (RIGHT(RTRIM(FACTURACAO.DATA), 7) >= '" & SafTPtBase.MesFiscal & "-" & SafTPtBase.AnoFiscal & "' AND RIGHT(RTRIM(FACTURACAO.DATA), 7) <= '" & Left(DataFimMesFiscal2, 7) & "') ) " & _
                                    "GROUP BY FACTURACAO.ID_CLIENTE, FACTURACAO.NCONTRIBUINTE, FACTURACAO.NOME, " & _
                                    "FACTURACAO.EMPRESA, FACTURACAO.MORADA, FACTURACAO.LOCALIDADE, FACTURACAO.CPOSTAL, " & _
                                    "FACTURACAO.PAIS, COALESCE(FACTURACAO.COUNTRYCODE,''), PESSOAS.TELEFONE, PESSOAS.FAX, PESSOAS.EMAIL " & _
                                    "ORDER BY FACTURACAO.ID_CLIENTE"
            Else
                ' Same query as above with type R added to the TIPO list.
                SQL = "SELECT FACTURACAO.ID_CLIENTE as CIDCLIENTE, FACTURACAO.NCONTRIBUINTE as NUMCONT, FACTURACAO.NOME as PNOME, " & _
                                    "FACTURACAO.EMPRESA AS PEMPRESA, FACTURACAO.MORADA as PMORADA, FACTURACAO.LOCALIDADE as PLOCALIDADE, " & _
                                    "FACTURACAO.CPOSTAL as PCPOSTAL, FACTURACAO.PAIS as PPAIS, COALESCE(FACTURACAO.COUNTRYCODE,'') AS PCOUNTRYCODE, " & _
                                    "PESSOAS.TELEFONE as PTELEFONE, PESSOAS.FAX as PFAX, PESSOAS.EMAIL as PEMAIL " & _
                                    "FROM CLIENTES " & _
                                    "INNER JOIN FACTURACAO ON CLIENTES.ID_CLIENTE=FACTURACAO.ID_CLIENTE " & _
                                    "INNER JOIN PESSOAS ON CLIENTES.ID_PESSOA = PESSOAS.ID_PESSOA " & _
                                    "WHERE (FACTURACAO.TIPO IN ('C', 'D', 'F', 'R')) AND " & _
                                            "((LEFT(FACTURACAO.DATA, 7) >= '" & SafTPtBase.AnoFiscal & "-" & SafTPtBase.MesFiscal & "' AND LEFT(FACTURACAO.DATA, 7) <= '" & Left(DataFimMesFiscal, 7) & "') " & _
                                             " OR (RIGHT(RTRIM(FACTURACAO.DATA), 7) >= '" & SafTPtBase.MesFiscal & "-" & SafTPtBase.AnoFiscal & "' AND RIGHT(RTRIM(FACTURACAO.DATA), 7) <= '" & Left(DataFimMesFiscal2, 7) & "') ) " & _
                                    "GROUP BY FACTURACAO.ID_CLIENTE, FACTURACAO.NCONTRIBUINTE, FACTURACAO.NOME, " & _
                                    "FACTURACAO.EMPRESA, FACTURACAO.MORADA, FACTURACAO.LOCALIDADE, FACTURACAO.CPOSTAL, " & _
                                    "FACTURACAO.PAIS, COALESCE(FACTURACAO.COUNTRYCODE,''), PESSOAS.TELEFONE, PESSOAS.FAX, PESSOAS.EMAIL " & _
                                    "ORDER BY FACTURACAO.ID_CLIENTE"
            End If

            dr = cSQL1.JExecuteSQL(SQL, True, False)

            If cSQL1.ErrorNumber = 0 Then

                If dr.HasRows Then

                    ' Holds the ID of the last client written. Starting at 0 means the first row
                    ' is always written unless a client ID is 0.
                    Dim AuxCliente As Int64 : AuxCliente = 0

                    Do While dr.Read = True

                        ' Rows for the same client are adjacent, so only the first row of each
                        ' client is turned into an entry. IDs 5, 5, 7 produce two customers. A
                        ' client whose billing name or address differs between documents keeps
                        ' only its first grouped row.
                        If CDbl(Trim(dr.Item("CIDCLIENTE"))) <> AuxCliente Then
                            ReDim Preserve SAFTPT_103.MasterFiles.Customer(i)

                            With SAFTPT_103.MasterFiles.Customer(i)

                                .CustomerID = Trim(dr.Item("CIDCLIENTE"))
                                AuxCliente = CLng(.CustomerID)
                                ' The tax number goes through GetNIF and is then cut to 20
                                ' characters.
                                .CustomerTaxID = Left(GetNIF(dr.Item("NUMCONT")), 20)

                                ' CompanyName 60    String
                                If Trim(Cifrar(dr.Item("PEMPRESA"), False)) <> "" Then
                                    ' When a company name is present it becomes CompanyName and
                                    ' the person name becomes Contact. Otherwise the person name
                                    ' fills both fields. The caps are 60 and 50 characters.
                                    .CompanyName = Left(Trim(Cifrar(dr.Item("PEMPRESA"), False)), 60)
                                    .Contact = Left(Trim(Cifrar(dr.Item("PNOME"), False)), 50)
                                Else
                                    ' Person-only client: the same name is used for the company
                                    ' and the contact.
                                    .CompanyName = Left(Trim(Cifrar(dr.Item("PNOME"), False)), 60)
                                    .Contact = Left(Trim(Cifrar(dr.Item("PNOME"), False)), 50)
                                End If

                                ' AccountID 40  String
                                .AccountID = "Desconhecido"
                                ' SelfBillingIndicator 1    Integer
                                .SelfBillingIndicator = "0"

                                ' BillingAddress.BuildingNumber 5   String
                                .BillingAddress.BuildingNumber = ""
                                ' BillingAddress.StreetName 90  String
                                .BillingAddress.StreetName = ""
                                ' AddressDetail 60  String
                                .BillingAddress.AddressDetail = Left(Trim(dr.Item("PMORADA")), 60)
                                ' City  50  String
                                .BillingAddress.City = Left(Trim(dr.Item("PLOCALIDADE")), 50)
                                ' PostalCode    20  String
                                .BillingAddress.PostalCode = Get_CPostalPart(Trim(dr.Item("PCPOSTAL")), 1) & "-" & Get_CPostalPart(Trim(dr.Item("PCPOSTAL")), 2)
                                ' The postal code is part 1 and part 2 of PCPOSTAL joined by a
                                ' hyphen, then capped at 20 characters. Part 3 becomes the Region
                                ' below.
                                .BillingAddress.PostalCode = Left(.BillingAddress.PostalCode, 20)
                                ' Province  50  String
                                .BillingAddress.Region = Get_CPostalPart(Trim(dr.Item("PCPOSTAL")), 3)
                                ' Country   2   String
                                .BillingAddress.Country = Mid(Trim(dr.Item("PCOUNTRYCODE")), 1, 2)
                                ' The query's COALESCE turns a null country code into "", and only
                                ' the first two characters are kept, so a missing code is exported
                                ' as PT.
                                If .BillingAddress.Country = "" Then
                                    .BillingAddress.Country = "PT"
                                End If

                            End With

                            ' i advances only when a customer is written, so the array has no
                            ' empty slots.
                            i = i + 1

                        End If

                    Loop

                Else
                    ' contacto sem nenhuma encomenda
                End If

                ' True also when no client matched the period. The chain continues with an empty
                ' customer list.
                Fill_SAFTPT_MasterFiles_Customer = True

            Else
                ' Erro no Executa SQL
                MsgBox("Erro no acesso aos dados de Clientes!", MsgBoxStyle.Critical, "Atenção")
                WriteLog("Erro no acesso aos dados de Clientes!", Util.o.Log.clsMain.eLogtype.TraceData, False)
            End If

            ' The reader and connection are released for both the success path and the query-error
            ' path.
            cSQL1.JEndExecuteSQL(dr)
            cSQL1.SqlCloseConnection()

        Catch ex As Exception
            WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.TraceData, False)
        Finally
            cSQL1 = Nothing
            dr = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Fills SAFTPT_103.Header for versions other than 1.03. The office's person record is found
    ''' through the ESCRITOR row named ID_PESSOA, and only its first row is read. A second query
    ''' then fetches the CAE. Returns True only when the office row exists and no exception occurs.
    ''' </summary>
    Private Function Fill_SAFTPT_Header_2() As Boolean
        Dim cSQL1 As New cSQL
        Dim SQL As String
        Dim dr As SqlClient.SqlDataReader

        Try

            Fill_SAFTPT_Header_2 = False

            cSQL1.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

            SQL = "SELECT PCOLEC.CRC as CRC, PCOLEC.NUMCRC as NCRC, PESSOAS.NUMCONT as NUMCONT, " & _
                                 "PESSOAS.NOME as PNOME, PESSOAS.MORADA as PMORADA, PESSOAS.LOCALIDADE as PLOCALIDADE, " & _
                                 "PESSOAS.CPDESC as PCPOSTAL, PESSOAS.PAIS as PPAIS, PESSOAS.TELEFONE as PTELEFONE, " & _
                                 "PESSOAS.FAX as PFAX, PESSOAS.EMAIL as PEMAIL, COALESCE(PESSOAS.COUNTRYCODE,'') AS PCOUNTRYCODE " & _
                               " FROM ESCRITOR INNER JOIN PESSOAS ON ESCRITOR.VALOR = PESSOAS.ID_PESSOA " & _
                                "LEFT OUTER JOIN PCOLEC ON PESSOAS.ID_PESSOA = PCOLEC.ID_PESSOA" & _
                               " WHERE ESCRITOR.NOME = 'ID_PESSOA'"


            dr = cSQL1.JExecuteSQL(SQL, True, False)

            If cSQL1.ErrorNumber = 0 Then
                If dr.HasRows Then

                    ' Only the first matching row is used, even if the PCOLEC join returns more
                    ' than one.
                    dr.Read()
                    With SAFTPT_103.Header

                        ' Version string written for this header variant. Fill_SAFTPT_Header_3
                        ' writes a different one.
                        .AuditFileVersion = "1.02_01"

                        .CompanyID = ""
                        ' CompanyID and TaxRegistrationNumber come from the same NUMCONT value
                        ' with every space removed, so "123 456 789" becomes "123456789".
                        .CompanyID = Cifrar(Trim(dr.Item("NUMCONT")), False)
                        .CompanyID = Replace(.CompanyID, " ", "")
                        .TaxRegistrationNumber = Cifrar(Trim(dr.Item("NUMCONT")), False)
                        .TaxRegistrationNumber = Replace(.TaxRegistrationNumber, " ", "")

                        .TaxAccountingBasis = "F"

                        .CompanyName = Left(Trim(Cifrar(dr.Item("PNOME"), False)), 60)
                        .CompanyAddress.BuildingNumber = ""
                        .CompanyAddress.StreetName = ""
                        .CompanyAddress.AddressDetail = Left(Trim(Cifrar(dr.Item("PMORADA"), False)), 60)
                        ' City is trimmed but, unlike the name and address, not capped in length.
                        .CompanyAddress.City = Trim(Cifrar(dr.Item("PLOCALIDADE"), False))
                        ' Split the same way as the customer postal code: parts 1 and 2 joined by
                        ' a hyphen, part 3 into Region.
                        .CompanyAddress.PostalCode = Get_CPostalPart(Trim(dr.Item("PCPOSTAL")), 1) & "-" & Get_CPostalPart(Trim(dr.Item("PCPOSTAL")), 2)
                        .CompanyAddress.Region = Get_CPostalPart(Trim(dr.Item("PCPOSTAL")), 3)
                        ' A non-blank PCOUNTRYCODE is used as is. Without one, the later
                        ' assignment wins, so the stored country is always PT.
                        If Trim(dr.Item("PCOUNTRYCODE")) <> "" Then
                            .CompanyAddress.Country = Trim(dr.Item("PCOUNTRYCODE"))
                        Else
                            .CompanyAddress.Country = Trim(Cifrar(dr.Item("PPAIS"), False))
                            .CompanyAddress.Country = "PT"
                        End If

                        ' BusinessName is a copy of the already capped CompanyName.
                        .BusinessName = .CompanyName

                        .TaxEntity = "Global"

                        ' Fixed strings written for every export.
                        .ProductCompanyTaxID = "000000000"
                        .SoftwareCertificateNumber = "0000"

                        ' Fiscal year and period bounds come from SafTPtBase and are formatted as
                        ' yyyy-MM-dd. The customer and invoice queries later read EndDate back
                        ' from here.
                        .FiscalYear = SafTPtBase.AnoFiscal

                        .StartDate = Format(SafTPtBase.DataInicio, "yyyy-MM-dd")
                        .EndDate = Format(SafTPtBase.DataFim, "yyyy-MM-dd")



                        .CurrencyCode = "EUR"
                        ' Built from Now with zero padding, so month 3 gives "03" and the result
                        ' has the same yyyy-MM-dd form as the period dates.
                        .DateCreated = Format(Now.Year, "0000") & "-" & Format(Now.Month, "00") & "-" & Format(Now.Day, "00")
                        .ProductID = "Milevex/Selnefen"
                        .ProductVersion = SafTPtBase.VersaoMilevex
                        .HeaderComment = ""


                        'Telephone     20 String
                        .Telephone = Trim(Cifrar(dr.Item("PTELEFONE"), False))
                        'Fax   20  String
                        .Fax = Trim(Cifrar(dr.Item("PFAX"), False))
                        'Email 60  String
                        .Email = Trim(Cifrar(dr.Item("PEMAIL"), False))
                        'Website   60  String
                        .WebSite = ""

                    End With

                    ' The first reader and its connection are released before the CAE query
                    ' reopens with the same settings.
                    cSQL1.JEndExecuteSQL(dr)
                    dr.Close()
                    cSQL1.SqlCloseConnection()

                    cSQL1.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                    dr = Nothing
                    ' The CAE is read from the ESCRITOR row named JGCAE. If that row is missing,
                    ' only the first row is used and the value stays as it was.
                    SQL = "select VALOR from escritor WHERE NOME='JGCAE'"
                    dr = cSQL1.JExecuteSQL(SQL, True, False)
                    If cSQL1.ErrorNumber = 0 Then

                        If (dr.HasRows) Then
                            dr.Read()
                            SAFTPT_103.Header.CAE = Trim(dr.Item("VALOR"))
                        End If
                        cSQL1.JEndExecuteSQL(dr)
                        dr.Close()
                    End If
                    ' In Visual Basic a Nothing string compares equal to "", so the fallback also
                    ' runs when CAE was never assigned. Str adds a leading space that Trim
                    ' removes.
                    If SAFTPT_103.Header.CAE = "" Then
                        SAFTPT_103.Header.CAE = Trim(Str(Get_EscritorioCAE()))
                    End If

                    ' Success requires only that the office row was found. A missing CAE row does
                    ' not change the result.
                    Fill_SAFTPT_Header_2 = True

                Else
                    ' Não há registos
                    MsgBox("Não foram detectados os dados do Escritório!", MsgBoxStyle.Critical, "Atenção")
                End If

            Else
                ' Erro no Executa SQL
                MsgBox("Erro no acesso aos dados do Escritório!", MsgBoxStyle.Critical, "Atenção")
                WriteLog("Erro no acesso aos dados do Escritório!", Util.o.Log.clsMain.eLogtype.TraceData, False)
            End If

            ' Common cleanup reached after success, a missing office row or a query error.
            cSQL1.JEndExecuteSQL(dr)
            dr.Close()
            cSQL1.SqlCloseConnection()

        Catch ex As Exception
            WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.TraceData, False)
        Finally
            cSQL1 = Nothing
            dr = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Same header fill as Fill_SAFTPT_Header_2, but it writes the 1.03 version string and adds a
    ''' third query for CashVatSchemeIndicator. Fill_SAFTPT calls this variant only when the
    ''' configured SAF-T version is 1.03.
    ''' </summary>
    Private Function Fill_SAFTPT_Header_3() As Boolean
        Dim cSQL1 As New cSQL
        Dim SQL As String
        Dim dr As SqlClient.SqlDataReader

        Try

            Fill_SAFTPT_Header_3 = False

            cSQL1.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

            SQL = "SELECT PCOLEC.CRC as CRC, PCOLEC.NUMCRC as NCRC, PESSOAS.NUMCONT as NUMCONT, " & _
                                 "PESSOAS.NOME as PNOME, PESSOAS.MORADA as PMORADA, PESSOAS.LOCALIDADE as PLOCALIDADE, " & _
                                 "PESSOAS.CPDESC as PCPOSTAL, PESSOAS.PAIS as PPAIS, PESSOAS.TELEFONE as PTELEFONE, " & _
                                 "PESSOAS.FAX as PFAX, PESSOAS.EMAIL as PEMAIL, COALESCE(PESSOAS.COUNTRYCODE,'') AS PCOUNTRYCODE " & _
                               " FROM ESCRITOR INNER JOIN PESSOAS ON ESCRITOR.VALOR = PESSOAS.ID_PESSOA " & _
                                "LEFT OUTER JOIN PCOLEC ON PESSOAS.ID_PESSOA = PCOLEC.ID_PESSOA" & _
                               " WHERE ESCRITOR.NOME = 'ID_PESSOA'"


            dr = cSQL1.JExecuteSQL(SQL, True, False)

            If cSQL1.ErrorNumber = 0 Then
                If dr.HasRows Then

                    dr.Read()
                    With SAFTPT_103.Header

                        ' Version string that separates this header from the one written by
                        ' Fill_SAFTPT_Header_2.
                        .AuditFileVersion = "1.03_01"

                        .CompanyID = ""
                        .CompanyID = Cifrar(Trim(dr.Item("NUMCONT")), False)
                        .CompanyID = Replace(.CompanyID, " ", "")
                        .TaxRegistrationNumber = Cifrar(Trim(dr.Item("NUMCONT")), False)
                        .TaxRegistrationNumber = Replace(.TaxRegistrationNumber, " ", "")

                        .TaxAccountingBasis = "F"

                        .CompanyName = Left(Trim(Cifrar(dr.Item("PNOME"), False)), 60)
                        .CompanyAddress.BuildingNumber = ""
                        .CompanyAddress.StreetName = ""
                        .CompanyAddress.AddressDetail = Left(Trim(Cifrar(dr.Item("PMORADA"), False)), 60)
                        .CompanyAddress.City = Trim(Cifrar(dr.Item("PLOCALIDADE"), False))
                        .CompanyAddress.PostalCode = Get_CPostalPart(Trim(dr.Item("PCPOSTAL")), 1) & "-" & Get_CPostalPart(Trim(dr.Item("PCPOSTAL")), 2)
                        .CompanyAddress.Region = Get_CPostalPart(Trim(dr.Item("PCPOSTAL")), 3)
                        If Trim(dr.Item("PCOUNTRYCODE")) <> "" Then
                            .CompanyAddress.Country = Trim(dr.Item("PCOUNTRYCODE"))
                        Else
                            .CompanyAddress.Country = Trim(Cifrar(dr.Item("PPAIS"), False))
                            .CompanyAddress.Country = "PT"
                        End If

                        .BusinessName = .CompanyName

                        .TaxEntity = "Global"

                        .ProductCompanyTaxID = "000000000"
                        .SoftwareCertificateNumber = "0000"

                        .FiscalYear = SafTPtBase.AnoFiscal

                        .StartDate = Format(SafTPtBase.DataInicio, "yyyy-MM-dd")
                        .EndDate = Format(SafTPtBase.DataFim, "yyyy-MM-dd")



                        .CurrencyCode = "EUR"
                        .DateCreated = Format(Now.Year, "0000") & "-" & Format(Now.Month, "00") & "-" & Format(Now.Day, "00")
                        .ProductID = "Milevex/Selnefen"
                        .ProductVersion = SafTPtBase.VersaoMilevex
                        .HeaderComment = ""


                        'Telephone     20 String
                        .Telephone = Trim(Cifrar(dr.Item("PTELEFONE"), False))
                        'Fax   20  String
                        .Fax = Trim(Cifrar(dr.Item("PFAX"), False))
                        'Email 60  String
                        .Email = Trim(Cifrar(dr.Item("PEMAIL"), False))
                        'Website   60  String
                        .WebSite = ""

                    End With

                    ' The first reader and connection are released before the CAE query reopens.
                    cSQL1.JEndExecuteSQL(dr)
                    dr.Close()
                    cSQL1.SqlCloseConnection()

                    cSQL1.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                    dr = Nothing
                    SQL = "select VALOR from escritor WHERE NOME='JGCAE'"
                    dr = cSQL1.JExecuteSQL(SQL, True, False)
                    If cSQL1.ErrorNumber = 0 Then

                        If (dr.HasRows) Then
                            dr.Read()
                            SAFTPT_103.Header.CAE = Trim(dr.Item("VALOR"))
                        End If
                        cSQL1.JEndExecuteSQL(dr)
                        dr.Close()
                    End If
                    If SAFTPT_103.Header.CAE = "" Then
                        SAFTPT_103.Header.CAE = Trim(Str(Get_EscritorioCAE()))
                    End If

                    ' The connection is closed between the CAE query and the settings query so
                    ' that each query starts from a fresh SetSQLServer call.
                    cSQL1.SqlCloseConnection()

                    cSQL1.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                    dr = Nothing
                    ' Reads DES from the ESCRITOR row named DEFGERAIS. Only its first row is used.
                    SQL = "select DES from escritor WHERE NOME='DEFGERAIS'"
                    dr = cSQL1.JExecuteSQL(SQL, True, False)
                    If cSQL1.ErrorNumber = 0 Then

                        If (dr.HasRows) Then
                            dr.Read()
                            ' Takes the single character at position 116 of the trimmed DES. Trim
                            ' removes leading spaces, which shifts positions, and a shorter string
                            ' makes Mid return "".
                            SAFTPT_103.Header.CashVatSchemeIndicator = Mid(Trim(dr.Item("DES")), 116, 1)
                        End If
                        cSQL1.JEndExecuteSQL(dr)
                        dr.Close()
                    End If

                    ' Success depends only on the office row. The CAE and settings queries can
                    ' each fail without changing the result.
                    Fill_SAFTPT_Header_3 = True

                Else
                    ' Não há registos
                    MsgBox("Não foram detectados os dados do Escritório!", MsgBoxStyle.Critical, "Atenção")
                End If

            Else
                ' Erro no Executa SQL
                MsgBox("Erro no acesso aos dados do Escritório!", MsgBoxStyle.Critical, "Atenção")
                WriteLog("Erro no acesso aos dados do Escritório!", Util.o.Log.clsMain.eLogtype.TraceData, False)
            End If

            cSQL1.JEndExecuteSQL(dr)
            dr.Close()
            cSQL1.SqlCloseConnection()

        Catch ex As Exception
            WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.TraceData, False)
        Finally
            cSQL1 = Nothing
            dr = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Copies every FACTURACAO_PRODUTOS row into MasterFiles.Product with no period filter. Only
    ''' the description is capped, at 60 characters. An empty table still returns True.
    ''' </summary>
    Private Function Fill_SAFTPT_MasterFiles_Product() As Boolean
        Dim cSQL1 As New cSQL
        Dim SQL As String
        Dim dr As SqlClient.SqlDataReader

        Try

            Fill_SAFTPT_MasterFiles_Product = False

            Dim i As Int64 : i = 0

            cSQL1.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

            SQL = "SELECT * FROM FACTURACAO_PRODUTOS"

            dr = cSQL1.JExecuteSQL(SQL, True, False)

            If cSQL1.ErrorNumber = 0 Then

                If dr.HasRows Then

                    Do While dr.Read = True

                        ' Grows the array by one slot per row. i is advanced after the fill, so it
                        ' always points at the next free index.
                        ReDim Preserve SAFTPT_103.MasterFiles.Product(i)

                        With SAFTPT_103.MasterFiles.Product(i)

                            .ProductCode = Trim(dr.Item("PRODUCTCODE"))
                            .ProductDescription = Left(Trim(dr.Item("DES")), 60)
                            .ProductGroup = Trim(dr.Item("PRODUCTGROUP"))
                            .ProductNumberCode = Trim(dr.Item("PRODUCTNUMBERCODE"))
                            .ProductType = Trim(dr.Item("TIPO"))
                        End With
                        i = i + 1

                    Loop

                Else
                    ' Não há registos
                End If

                Fill_SAFTPT_MasterFiles_Product = True
            Else
                ' Erro no Executa SQL
                MsgBox("Erro no acesso aos dados de Produtos/Serviços!", MsgBoxStyle.Critical, "Atenção")
                WriteLog("Erro no acesso aos dados de Produtos/Serviços!", Util.o.Log.clsMain.eLogtype.TraceData, False)
            End If


            cSQL1.JEndExecuteSQL(dr)
            cSQL1.SqlCloseConnection()

        Catch ex As Exception
            WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.TraceData, False)
        Finally
            cSQL1 = Nothing
            dr = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the named column's value, or Nothing when reading it throws, for example when the
    ''' result set has no such column. A database null comes back as DBNull.Value, not Nothing, so
    ''' callers using IsNothing only detect a missing column.
    ''' </summary>
    Private Function Get_FieldData(ByVal oDataReader As SqlClient.SqlDataReader, ByVal FieldName As String) As Object
        Dim RetObj As Object = Nothing
        Try
            RetObj = oDataReader.Item(FieldName)
        Catch ex As Exception

        End Try
        Return RetObj
    End Function

    ''' <summary>
    ''' Asks the confidentiality question, resets the file totals and reads every C, D or F billing
    ''' document in the period, each with its certification hash. Each document becomes one Invoice,
    ''' with its lines from a second query or a single zero line when none are found. The header
    ''' counters are written at the end.
    ''' </summary>
    Private Function Fill_SAFTPT_MasterFiles_SourceDocuments() As Boolean
        Dim cSQL1 As New cSQL
        Dim SQL, SQL2 As String
        Dim dr, dr2 As SqlClient.SqlDataReader

        Try

            'SAFTPT2XML

            Dim sResult As MsgBoxResult = MsgBox("A INFORMAÇÃO QUE PRETENDE EXPORTAR ENCONTRA-SE AO ABRIGO DO SEGREDO PROFISSIONAL (Artº 87º do EOA) ? (S/N)" & vbNewLine & Environment.NewLine & "(N) Responder - NÃO, na exportação a informação é uma cópia fiel dos movimentos descritos nas Facturas, Notas de Débito e Crédito " & vbNewLine & Environment.NewLine & "(S) Responder - SIM, na exportação a informação é alterada para o seguinte descritivo - PROTECÇÃO AO ABRIGO DO SEGREDO PROFISSIONAL, Artº 87ºEOA - ", MsgBoxStyle.YesNo + MsgBoxStyle.Question)

            ' Yes sets the module flag that replaces every line's ProductDescription with the
            ' fixed confidentiality text.
            If sResult = MsgBoxResult.Yes Then
                myConfidentiality = True
            Else
                myConfidentiality = False
            End If

            ' Set after the prompt, so the answer is recorded even when a later step fails. The
            ' True at the end is set whenever no exception occurs, including after a query error.
            Fill_SAFTPT_MasterFiles_SourceDocuments = False

            Dim i As Int64 : i = 0

            cSQL1.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

            Dim DataFimMesFiscal, DataFimMesFiscal2 As String
            DataFimMesFiscal = SAFTPT_103.Header.EndDate

            DataFimMesFiscal2 = Trim(Str(Month(CDate(DataFimMesFiscal)))) & "-" & Trim(Str(Year(CDate(DataFimMesFiscal))))

            If Month(CDate(DataFimMesFiscal)) < 10 Then
                DataFimMesFiscal2 = "0" + DataFimMesFiscal2
            End If

            'zerar totais do ficheiro
            SafTPtBase.TotalDocs = 0
            ' These three counters restart at zero on every call and become NumberOfEntries,
            ' TotalCredit and TotalDebit after the loop.
            SafTPtBase.TotalDebit = 0
            SafTPtBase.TotalCredit = 0


            ' Per-invoice amounts, reset at the top of each row so that the file totals receive
            ' only the current document's value.
            Dim TotalD As Double
            Dim TotalC As Double

            ' Same two-form period filter as the customer query. Sorting by type, number and date
            ' fixes the order in which invoices are numbered in the array.
            SQL = "SELECT FACTURACAO.*, COALESCE(FACTURACAO_CERT.HASH,'') AS HASH, COALESCE(FACTURACAO_CERT.HASH_CONTROL,'') AS HASH_CONTROL " & _
                        "FROM FACTURACAO " & _
                        "LEFT OUTER JOIN FACTURACAO_CERT ON FACTURACAO.ID_FACTURACAO=FACTURACAO_CERT.ID_FACTURACAO " & _
                        "WHERE (FACTURACAO.TIPO IN ('C', 'D', 'F')) AND " & _
                                "((LEFT(FACTURACAO.DATA, 7) >= '" & SafTPtBase.AnoFiscal & "-" & SafTPtBase.MesFiscal & "' AND LEFT(FACTURACAO.DATA, 7) <= '" & Left(DataFimMesFiscal, 7) & "') " & _
                                 " OR (RIGHT(RTRIM(FACTURACAO.DATA), 7) >= '" & SafTPtBase.MesFiscal & "-" & SafTPtBase.AnoFiscal & "' AND RIGHT(RTRIM(FACTURACAO.DATA), 7) <= '" & Left(DataFimMesFiscal2, 7) & "') ) " & _
                        "ORDER BY FACTURACAO.TIPO, FACTURACAO.NUMERO, FACTURACAO.DATA"

            dr = cSQL1.JExecuteSQL(SQL, True, False)

            If cSQL1.ErrorNumber = 0 Then

                If dr.HasRows Then

                    Do While dr.Read = True

                        TotalC = 0
                        TotalD = 0

                        ReDim Preserve SAFTPT_103.SourceDocuments.SalesInvoices.Invoice(i)

                        With SAFTPT_103.SourceDocuments.SalesInvoices.Invoice(i)

                            .CustomerID = dr.Item("ID_CLIENTE")
                            .SourceID = PP.ID_Utilizador

                            .RIC = dr.Item("RIC")
                            ' Built as type, space, series, slash, number, so type FT, series A
                            ' and document 12 give "FT A/12".
                            .InvoiceNo = GetTIPOFromDoc(Trim(dr.Item("TIPO"))) & " " & Trim(dr.Item("SERIE")) & "/" & Trim(dr.Item("NRDOC"))
                            ' InvoiceStatus 1   String
                            .InvoiceStatus = "N"

                            ' ANULADO equal to 1 marks the document as annulled, which later
                            ' clamps negative totals to zero and keeps it out of the debit and
                            ' credit sums.
                            If dr.Item("ANULADO") = 1 Then
                                .InvoiceStatus = "A"
                            End If

                            Dim auxPeriod As Integer
                            auxPeriod = dr.Item("INVOICE_PERIOD")

                            ' Converts the calendar month into a position in the fiscal year. With
                            ' a fiscal start month of 4, invoice month 4 gives 1, and invoice
                            ' month 2 gives 2 - 4 + 1 = -1, which wraps to 11.
                            auxPeriod = auxPeriod - CDbl(SafTPtBase.MesFiscal) + 1
                            If (auxPeriod <= 0) Then
                                auxPeriod = auxPeriod + 12
                            End If
                            .Period = auxPeriod


                            .InvoiceDate = FormatStrDate(dr.Item("DATA"))
                            .InvoiceType = GetTIPOFromDoc(Trim(dr.Item("TIPO")))


                            ' Converted by DataHora2DateTimeStr with "-" and "T" as its separator
                            ' arguments, and reused as the status date when that column is
                            ' missing.
                            .SystemEntryDate = Trim(DataHora2DateTimeStr(dr.Item("SYSTEM_ENTRY_DATE"), "-", "T"))


                            ' A data a considerar deve ser a data/hora de EMISSÃO do documento. InvoiceStatusDate   DateTime
                            .InvoiceStatusDate = ""
                            ' INVOICESTATUSDATE is read only when the result set has that column.
                            ' Otherwise the system entry date is copied.
                            If IsNothing(Get_FieldData(dr, "INVOICESTATUSDATE")) = False Then
                                .InvoiceStatusDate = Trim(dr.Item("INVOICESTATUSDATE"))
                            Else
                                .InvoiceStatusDate = .SystemEntryDate
                            End If

                            .TransactionID = ""

                            ' Quando existe certificação
                            .Hash = Trim(dr.Item("HASH"))
                            ' Quando existe certificação
                            .HashControl = "1"

                            ' SelfBillingIndicator  1   Integer
                            .SelfBillingIndicator = "0"

                            ' A data de emissão corresponde à data da última rectificação
                            'Logo isto significa que só deverá existir um movimento rectificativo de cada vez! 
                            'Isenção de IVA do emitente do documento 
                            .TaxCountryRegion = "PT"
                            ' A null country code leaves PT. The region chosen here is copied into
                            ' every line's tax region below.
                            If IsDBNull(dr.Item("COUNTRYCODE")) = False Then
                                .TaxCountryRegion = Trim(dr.Item("COUNTRYCODE"))
                            End If

                            .CodigoIsencao = ""
                            ' A non-null exemption code is joined to its MENCAO text with a space.
                            ' Lines with a zero tax rate use this as their exemption reason.
                            If IsDBNull(dr.Item("CODIGO")) = False Then
                                .CodigoIsencao = Trim(dr.Item("CODIGO")) & " " & Trim(dr.Item("MENCAO"))
                            End If

                            'tDocumentTotals.TaxPayable    17,2 Amount  
                            .DocumentTotals.TaxPayable = Replace(Format(dr.Item("TOTALIVA") - dr.Item("REGULARIZAIVA"), "##########0.00"), ",", ".")
                            'tDocumentTotals.NetTotal  17,2 Amount  
                            .DocumentTotals.NetTotal = Replace(Format((dr.Item("TOTALSEMIVAIRS") - dr.Item("REGULARIZASEMIVAIRS")), "##########0.00"), ",", ".")
                            'tDocumentTotals.GrossTotal    17,2 Amount  
                            .DocumentTotals.GrossTotal = Replace(Format((dr.Item("TOTALSEMIVAIRS") + dr.Item("TOTALIVA") - (dr.Item("REGULARIZASEMIVAIRS") + dr.Item("REGULARIZAIVA"))), "##########0.00"), ",", ".")


                            ' The totals above are the stored totals minus regularizations, with
                            ' two decimals and a dot. For an annulled document a negative result
                            ' is replaced by "0": TOTALIVA 23 with REGULARIZAIVA 30 gives "-7.00",
                            ' then "0". Val always reads the dot as the decimal point.
                            If .InvoiceStatus = "A" Then
                                If Val(.DocumentTotals.TaxPayable) < 0 Then
                                    .DocumentTotals.TaxPayable = "0"
                                End If

                                If Val(.DocumentTotals.NetTotal) < 0 Then
                                    .DocumentTotals.NetTotal = "0"
                                End If

                                If Val(.DocumentTotals.GrossTotal) < 0 Then
                                    .DocumentTotals.GrossTotal = "0"
                                End If
                            End If

                            ' Counts every document, annulled ones included, and becomes
                            ' NumberOfEntries.
                            SafTPtBase.TotalDocs = SafTPtBase.TotalDocs + 1


                            ' Annulled documents are left out of the sums. An NC or VD subtracts
                            ' its raw totals, without regularizations, and adds its net amount to
                            ' debit. Other types add the net minus regularization to credit: an FT
                            ' of 100 with 10 regularized adds 90 to credit.
                            If SAFTPT_103.SourceDocuments.SalesInvoices.Invoice(i).InvoiceStatus <> "A" Then
                                If SAFTPT_103.SourceDocuments.SalesInvoices.Invoice(i).InvoiceType <> "NC" And SAFTPT_103.SourceDocuments.SalesInvoices.Invoice(i).InvoiceType <> "VD" Then
                                    'BASE INCIDENCIA
                                    SafTPtBase.TotalSemIVA = SafTPtBase.TotalSemIVA + (dr.Item("TOTALSEMIVAIRS") - dr.Item("REGULARIZASEMIVAIRS"))
                                    'TOTAL IVA NO DOCUMENTO - apurado
                                    SafTPtBase.TotalIVA = SafTPtBase.TotalIVA + (dr.Item("TOTALIVA") - dr.Item("REGULARIZAIVA"))
                                    'TOTAL DOCUMENTO
                                    SafTPtBase.TotalComIVA = SafTPtBase.TotalComIVA + (dr.Item("TOTALSEMIVAIRS") + dr.Item("TOTALIVA")) - (dr.Item("REGULARIZASEMIVAIRS") + dr.Item("REGULARIZAIVA"))
                                    TotalC = TotalC + dr.Item("TOTALSEMIVAIRS") - dr.Item("REGULARIZASEMIVAIRS")
                                Else
                                    SafTPtBase.TotalSemIVA = SafTPtBase.TotalSemIVA - (dr.Item("TOTALSEMIVAIRS"))
                                    'TOTAL IVA NO DOCUMENTO - apurado
                                    SafTPtBase.TotalIVA = SafTPtBase.TotalIVA - (dr.Item("TOTALIVA"))
                                    'TOTAL DOCUMENTO
                                    SafTPtBase.TotalComIVA = SafTPtBase.TotalComIVA - (dr.Item("TOTALSEMIVAIRS") + dr.Item("TOTALIVA"))
                                    TotalD = TotalD + dr.Item("TOTALSEMIVAIRS")
                                End If
                                ' Both per-invoice amounts are added every time. One of them is
                                ' always zero, so each document feeds only one side.
                                SafTPtBase.TotalDebit = SafTPtBase.TotalDebit + TotalD
                                SafTPtBase.TotalCredit = SafTPtBase.TotalCredit + TotalC
                            End If

                            ' Line Start *************************
                            Dim iLine As Int64 : iLine = 0

                            ' The line query uses the document ID from the outer reader, which
                            ' stays open while it runs on the same cSQL1. The LEFT JOIN leaves the
                            ' tax columns null for lines without a tax row.
                            SQL2 = "SELECT FACTURACAO_LINHAS.*,coalesce(facturacao_linhas.unitofmeasure,'') as UNITOFMEASURE, FACTURACAO_TAXAS.TAXCODE_DES, FACTURACAO_TAXAS.TAXA, FACTURACAO_TAXAS.TAXCODE " & _
                                      "FROM FACTURACAO_LINHAS " & _
                                      "LEFT OUTER JOIN FACTURACAO_TAXAS ON FACTURACAO_LINHAS.ID_TAXA=FACTURACAO_TAXAS.ID_TAXA " & _
                                      "WHERE FACTURACAO_LINHAS.ID_FACTURACAO = " & dr.Item("ID_FACTURACAO") & " " & _
                                      "ORDER BY FACTURACAO_LINHAS.ID_FACTURACAO, FACTURACAO_LINHAS.ID_LINHA"

                            dr2 = cSQL1.JExecuteSQL(SQL2, True, False)

                            ' A failed query or a document without lines goes to the else branch,
                            ' which writes one zero-value line.
                            If cSQL1.ErrorNumber = 0 AndAlso dr2.HasRows Then

                                Do While dr2.Read = True

                                    ' A Linha de IVA não devera ser movimento de debito e nem uma palavra do texto de taba
                                    If Not ((dr2.Item("MOVDEBITO") = "P" Or dr2.Item("MOVDEBITO") = "A") And Trim(dr.Item("TIPO")) = "F" And dr2.Item("TAXA") = 0 And dr2.Item("ID_T_MOV") > 0) Then

                                        ' Type F lines with MOVDEBITO P or A, a zero tax rate and
                                        ' a positive ID_T_MOV are skipped. iLine advances only for
                                        ' kept lines, so the array has no gaps, while LineNumber
                                        ' keeps ID_LINHA and may skip numbers.
                                        ReDim Preserve SAFTPT_103.SourceDocuments.SalesInvoices.Invoice(i).Line(iLine)

                                        'Line Start
                                        .Line(iLine).LineNumber = dr2.Item("ID_LINHA")


                                        ' Order references are filled from the parent document for
                                        ' every type except NC.
                                        If SAFTPT_103.SourceDocuments.SalesInvoices.Invoice(i).InvoiceType <> "NC" Then
                                            .Line(iLine).OrderReferences.OriginatingON = SAFT_Get_OrderNumber(dr.Item("ID_PARENT"), "")
                                            .Line(iLine).OrderReferences.OrderDate = SAFT_Get_OrderDate(dr.Item("ID_PARENT"))
                                        End If


                                        ' Format follows the current culture and the comma is then
                                        ' replaced, so 2.5 becomes "2,50" and then "2.50".
                                        .Line(iLine).Quantity = Replace(Format(dr2.Item("QT"), "##########0.00"), ",", ".")

                                        ' UnitOfMeasure 20  String
                                        If IsDBNull(dr2.Item("UNITOFMEASURE")) = False Then
                                            ' A null unit of measure falls back to UN.
                                            .Line(iLine).UnitOfMeasure = Trim(dr2.Item("UNITOFMEASURE"))
                                        Else
                                            .Line(iLine).UnitOfMeasure = "UN"
                                        End If
                                        .Line(iLine).TaxPointDate = FormatStrDate(dr2.Item("TAXPOINTDATE"))

                                        ' CreditNote  Componente Complexa  0..1   

                                        If (SAFTPT_103.SourceDocuments.SalesInvoices.Invoice(i).InvoiceType = "NC" Or SAFTPT_103.SourceDocuments.SalesInvoices.Invoice(i).InvoiceType = "ND") AndAlso IsDBNull(dr.Item("ID_PARENT")) = False AndAlso dr.Item("ID_PARENT") > 0 Then

                                            ' For an NC or ND with a positive parent ID,
                                            ' References.CreditNote is replaced by a one-element
                                            ' array. It holds the parent's number, capped at 60
                                            ' characters, and the line text, capped at 50.
                                            ReDim .Line(iLine).References.CreditNote(0)

                                            .Line(iLine).References.CreditNote(0).Reference = Left(SAFT_Get_OrderNumber(dr.Item("ID_PARENT"), ""), 60)
                                            .Line(iLine).References.CreditNote(0).Reason = Left(Trim(dr2.Item("DES")), 50)

                                            Debug.Print("duvida no 1.02")
                                        End If

                                        .Line(iLine).Description = Left(Trim(dr2.Item("PRODUCTDES")), 60)
                                        ' Enviar o item 11.3.1 com o preço unitário negativo, ou seja colocado na mesma coluna (débito ou crédito) em oposição à originalmente registada.
                                        If dr2.Item("VALOR_UNITARIO") < 0 Then
                                            ' A negative unit price is exported as its absolute
                                            ' value with product code DSJUR, so -20 becomes
                                            ' "20.00". For an annulled document the price becomes
                                            ' "0".
                                            If SAFTPT_103.SourceDocuments.SalesInvoices.Invoice(i).InvoiceStatus = "A" Then
                                                .Line(iLine).UnitPrice = "0"
                                            Else
                                                .Line(iLine).UnitPrice = Replace(Format(dr2.Item("VALOR_UNITARIO") * -1, "##########0.00"), ",", ".")
                                            End If
                                            .Line(iLine).ProductCode = "DSJUR"
                                        Else
                                            ' A non-negative price and its own product code pass
                                            ' through unchanged apart from the formatting.
                                            .Line(iLine).UnitPrice = Replace(Format(dr2.Item("VALOR_UNITARIO"), "##########0.00"), ",", ".")
                                            .Line(iLine).ProductCode = Trim(dr2.Item("PRODUCTCODE"))
                                        End If


                                        ' The module flag set by the prompt decides whether the
                                        ' line text or the fixed confidentiality sentence is
                                        ' exported.
                                        If myConfidentiality Then
                                            .Line(iLine).ProductDescription = "PROTECÇÃO AO ABRIGO DO SEGREDO PROFISSIONAL, Artº 87ºEOA"
                                        Else
                                            .Line(iLine).ProductDescription = Left(Trim(dr2.Item("DES")), 60) 'Descrição
                                        End If

                                        ' tLine.Debit     17,2
                                        If SAFTPT_103.SourceDocuments.SalesInvoices.Invoice(i).InvoiceType = "FT" Then
                                            ' Enviar o item 11.3.1 com o preço unitário negativo, ou seja colocado na mesma coluna (débito ou crédito) em oposição à originalmente registada. 
                                            If dr2.Item("VALOR_DEBITO") < 0 Then
                                                ' For FT lines, a negative VALOR_DEBITO is exported
                                                ' as a positive debit and VALOR_CREDITO as credit.
                                                ' Otherwise the columns swap: VALOR_DEBITO 100 with
                                                ' VALOR_CREDITO 0 gives CreditAmount "100.00" and
                                                ' DebitAmount "0.00".
                                                .Line(iLine).DebitAmount = Replace(Format(dr2.Item("VALOR_DEBITO") * -1, "##########0.00"), ",", ".")
                                                .Line(iLine).CreditAmount = Replace(Format(dr2.Item("VALOR_CREDITO"), "##########0.00"), ",", ".")
                                            Else
                                                .Line(iLine).CreditAmount = Replace(Format(dr2.Item("VALOR_DEBITO"), "##########0.00"), ",", ".")
                                                .Line(iLine).DebitAmount = Replace(Format(dr2.Item("VALOR_CREDITO"), "##########0.00"), ",", ".")
                                            End If
                                            ' For annulled documents, negative line amounts are
                                            ' clamped to "0", the same way as the document totals.
                                            If .InvoiceStatus = "A" Then
                                                If Val(.Line(iLine).CreditAmount) < 0 Then
                                                    .Line(iLine).CreditAmount = "0"
                                                End If
                                                If Val(.Line(iLine).DebitAmount) < 0 Then
                                                    .Line(iLine).DebitAmount = "0"
                                                End If
                                            End If
                                        Else
                                            ' Non-FT types always use the swapped mapping, without
                                            ' the sign flip, and then get the same clamping for
                                            ' annulled documents.
                                            .Line(iLine).CreditAmount = Replace(Format(dr2.Item("VALOR_DEBITO"), "##########0.00"), ",", ".")
                                            .Line(iLine).DebitAmount = Replace(Format(dr2.Item("VALOR_CREDITO"), "##########0.00"), ",", ".")
                                            If .InvoiceStatus = "A" Then
                                                If Val(.Line(iLine).CreditAmount) < 0 Then
                                                    .Line(iLine).CreditAmount = "0"
                                                End If
                                                If Val(.Line(iLine).DebitAmount) < 0 Then
                                                    .Line(iLine).DebitAmount = "0"
                                                End If
                                            End If
                                        End If
                                        ' Tax    Componente Complexa    1   
                                        ' TaxType   20  String

                                        If IsDBNull(dr2.Item("TAXCODE_DES")) = False Then
                                            ' Filled only when the line has a tax row. TaxType is
                                            ' the first three characters of the description, so
                                            ' IVARAM gives IVA. The region is the invoice's
                                            ' TaxCountryRegion.
                                            .Line(iLine).Tax.TaxType = Left(Trim(dr2.Item("TAXCODE_DES")), 3) 'Nome do imposto
                                            ' TaxCode   10  String
                                            .Line(iLine).Tax.TaxCode = Trim(dr2.Item("TAXCODE")) 'Id imposto
                                            ' TaxPercentage    5,2 Percentage
                                            .Line(iLine).Tax.TaxPercentage = CDbl2Str(dr2.Item("TAXA"), ",", ".", True)
                                            ' TaxCountryRegion 10  String
                                            .Line(iLine).Tax.TaxCountryRegion = .TaxCountryRegion
                                        End If

                                        ' TaxExemptionReason   60  String

                                        'Recibos é escolhido um código de justificação de insenção de iva(M40 – Artigo 16.º, n.º 2, como “outras situações de isenção”) e coloca obrigatório o campo 11.3.8 com o mesmo texto do recibo(“PROTECÇÃO AO ABRIGO DO SEGREDO PROFISSIONAL, Artº 87ºEOA")  
                                        '11.3.8 - TaxExemptionReason    Opcional Insenção de IVA aplicada a documentos de ter.ros emitentes Obrigatório para taxas de iva = “0” ou quando o campo 11.3.5 indica “isento”. Ex: “Isenção ao abrigo do n.º 5 do Dec-Lei 198/98 8-12-1998 (Transposição da Dir.º 96/06/CE, do Conselho, de 19-2-1996)”  String  60 MNO
                                        If Val(.Line(iLine).Tax.TaxPercentage) = 0 Then
                                            ' A zero-rate line takes the document's exemption code
                                            ' first. Without one it takes OBSERVACOES when that
                                            ' has at least three characters after trimming,
                                            ' otherwise a fixed sentence.
                                            If .CodigoIsencao <> "" Then
                                                .Line(iLine).TaxExemptionReason = .CodigoIsencao
                                            Else
                                                ' ToString turns a database null into "", so a null
                                                ' or two-character observation such as "ab" produces
                                                ' the fixed sentence.
                                                If Len(Trim(dr("OBSERVACOES").ToString)) < 3 Then
                                                    .Line(iLine).TaxExemptionReason = "Documento sem imposto calculado"
                                                Else
                                                    .Line(iLine).TaxExemptionReason = Trim(dr("OBSERVACOES").ToString)
                                                End If

                                            End If
                                        End If
                                        'not used!! 
                                        .Line(iLine).SettlementAmount = "0"

                                        ' Advanced only inside the kept-line branch, matching the
                                        ' ReDim at its top.
                                        iLine = iLine + 1
                                    End If
                                Loop
                            Else
                                'se não existirem linhas colocar uma só linha a 0
                                Debug.Print("adicionar 1 linha do documento correspondente a totais")
                                ' Fallback line with zero quantity, price, debit and credit, a
                                ' fixed product code and description, and tax IVA/NOR at 0% in
                                ' region PT, so every invoice carries at least one line.
                                ReDim Preserve SAFTPT_103.SourceDocuments.SalesInvoices.Invoice(i).Line(iLine)

                                'Line Start
                                .Line(iLine).LineNumber = "0"
                                'documentos em referencia
                                'order references
                                If IsDBNull(dr("ID_PARENT")) = False Then
                                    ' The parent's order number when a parent ID exists, otherwise
                                    ' an empty reference.
                                    .Line(iLine).OrderReferences.OriginatingON = SAFT_Get_OrderNumber(dr.Item("ID_PARENT"), "")
                                Else
                                    .Line(iLine).OrderReferences.OriginatingON = ""
                                End If

                                ' The order date is looked up only when the parent ID is present.
                                If IsDBNull(dr.Item("ID_PARENT")) = False Then
                                    ' Por omissão é sempre colocada a data do documento em causa
                                    .Line(iLine).OrderReferences.OrderDate = SAFT_Get_OrderDate(dr.Item("ID_PARENT"))
                                Else
                                    .Line(iLine).OrderReferences.OriginatingON = ""
                                End If
                                .Line(iLine).ProductCode = "SJURHON"
                                .Line(iLine).ProductDescription = "Prestação de Serviços Jurídicos"
                                .Line(iLine).Quantity = "0.00"
                                .Line(iLine).UnitOfMeasure = "Un"
                                .Line(iLine).UnitPrice = "0.00"
                                ' The tax point date is the invoice date passed through
                                ' FormatStrDate again.
                                .Line(iLine).TaxPointDate = FormatStrDate(.InvoiceDate)

                                ' CreditNote  Componente Complexa  0..1   
                                If (.InvoiceType = "NC" Or .InvoiceType = "ND") AndAlso IsDBNull(dr.Item("ID_PARENT")) = False AndAlso dr.Item("ID_PARENT") > 0 Then

                                    ' Replaces References.CreditNote with a single entry for NC or
                                    ' ND documents that have a positive parent ID, as in the line
                                    ' branch above.
                                    ReDim .Line(iLine).References.CreditNote(0)
                                    If IsDBNull(dr.Item("ID_PARENT")) = False Then
                                        .Line(iLine).References.CreditNote(0).Reference = Left(SAFT_Get_OrderNumber(dr.Item("ID_PARENT"), ""), 60)
                                    Else
                                        .Line(iLine).References.CreditNote(0).Reference = ""
                                    End If

                                    ' Reason    50  String  
                                    If dr2.HasRows = True Then
                                        If IsDBNull(dr2.Item("DES")) = False Then
                                            .Line(iLine).References.CreditNote(0).Reason = Left(Trim(dr2.Item("DES")), 50)
                                            Debug.Print("duvida no 1.02")
                                        Else
                                            .Line(iLine).References.CreditNote(0).Reason = ""
                                        End If
                                    End If
                                End If

                                ' Line.ProductCode    10  String  Item de BD
                                ' Line.ProductDescription 60
                                'Descrição
                                .Line(iLine).Description = "Prestação de Serviços Jurídicos" 'Descrição
                                '11.3.23 - Line.SettlementAmount    Opcional Valor do desconto comercial (financeiro) de linha.  Decimal 17 MNO

                                ' tLine.Debit     17,2
                                .Line(iLine).DebitAmount = "0.00"
                                ' Both amounts are zero, so this line adds nothing to any total.
                                .Line(iLine).CreditAmount = "0.00"
                                ' Tax    Componente Complexa    1   
                                ' TaxType   20  String

                                .Line(iLine).Tax.TaxType = "IVA" 'Nome do imposto
                                ' TaxCode   10  String
                                .Line(iLine).Tax.TaxCode = "NOR" 'Id imposto
                                ' TaxPercentage    5,2 Percentage
                                .Line(iLine).Tax.TaxPercentage = CDbl2Str(0, ",", ".", True)
                                ' TaxCountryRegion 10  String
                                .Line(iLine).Tax.TaxCountryRegion = "PT"
                                ' TaxExemptionReason   60  String
                                'recibos é escolhido um código de justificação de insenção de iva(M40 – Artigo 16.º, n.º 2, como “outras situações de isenção”) e coloca obrigatório o campo 11.3.8 com o mesmo texto do recibo(“PROTECÇÃO AO ABRIGO DO SEGREDO PROFISSIONAL, Artº 87ºEOA")  
                                '11.3.8 - TaxExemptionReason    Opcional Insenção de IVA aplicada a documentos de ter.ros emitentes Obrigatório para taxas de iva = “0” ou quando o campo 11.3.5 indica “isento”. Ex: “Isenção ao abrigo do n.º 5 do Dec-Lei 198/98 8-12-1998 (Transposição da Dir.º 96/06/CE, do Conselho, de 19-2-1996)”  String  60 MNO
                                .Line(iLine).TaxExemptionReason = ""
                                'not used!! 
                                .Line(iLine).SettlementAmount = "0"
                                ' Keeps the line counter consistent with the single slot created
                                ' by the ReDim above.
                                iLine = iLine + 1
                            End If

                        End With
                        ' *** Line End *************************
                        cSQL1.JEndExecuteSQL(dr2)

                        ' Advanced once per document read, so the invoice array matches TotalDocs.
                        i = i + 1

                    Loop
                Else
                    ' Shown when the period has no documents. Execution continues, so the file is
                    ' produced with no invoices, zero totals and a True result.
                    MsgBox("ATENÇÃO: Não há documentos de facturação a exportar no período de tempo seleccionado. " & vbNewLine & "O ficheiro será exportado sem documentos de facturação, não devendo por isso ser realizado o envio para a DGCI/AT por não haver nada a reportar nesse período.", MsgBoxStyle.Exclamation)

                End If

            Else
                ' Erro no Executa SQL
                MsgBox("Erro no acesso aos dados de Facturação!", MsgBoxStyle.Critical, "Atenção")
                WriteLog("Erro no acesso aos dados de Facturação!", Util.o.Log.clsMain.eLogtype.TraceData, False)
            End If

            ' Header counters are written after the loop, with the amounts in two-decimal dot
            ' form, for example 1234.5 becomes "1234.50".
            SAFTPT_103.SourceDocuments.SalesInvoices.NumberOfEntries = SafTPtBase.TotalDocs
            SAFTPT_103.SourceDocuments.SalesInvoices.TotalCredit = Replace(Format(SafTPtBase.TotalCredit, "##########0.00"), ",", ".")
            SAFTPT_103.SourceDocuments.SalesInvoices.TotalDebit = Replace(Format(SafTPtBase.TotalDebit, "##########0.00"), ",", ".")

            cSQL1.JEndExecuteSQL(dr)
            cSQL1.SqlCloseConnection()


            Fill_SAFTPT_MasterFiles_SourceDocuments = True

        Catch ex As Exception
            WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.TraceData, False)
            ' Cleanup after an exception runs in its own Try that ignores errors, so a failing
            ' close cannot hide the exception already logged.
            Try
                If dr2 IsNot Nothing Then dr2.Close()
                If dr IsNot Nothing Then dr.Close()
                cSQL1.SqlCloseConnection()
            Catch
            End Try
        Finally
            cSQL1 = Nothing
            dr = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Entry point: picks a working login mode, then runs the fill steps in order and moves ProgBar
    ''' after each success. The bar's value shows the last completed stage. Returns True only when
    ''' every step of the selected chain returned True.
    ''' </summary>
    Public Function Fill_SAFTPT(ByRef ProgBar As ProgressBar) As Boolean
        Try
            Fill_SAFTPT = False

            ' Six steps: one for the access probe and five for the fill stages, so the bar reaches
            ' its maximum only on full success.
            ProgBar.Maximum = 6
            ProgBar.Step = 1
            ProgBar.Value = 0

            Dim b_Escritor_Ok As Boolean : b_Escritor_Ok = False

            Dim cSQL1 As New cSQL

            ' The first attempt uses integrated security. Reading ESCRITOR proves both the login
            ' and that the office table is reachable.
            cSQL1.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, True)
            cSQL1.JExecuteSQL("SELECT * FROM ESCRITOR", True, False)

            If cSQL1.ErrorNumber = 0 Then
                ' Every fill step passes this flag to SetSQLServer, so the mode found here is used
                ' for the whole export.
                PP.IntegratedSecurity = True
                b_Escritor_Ok = True
                ' No reader is kept from the probe, so Nothing is passed to end the execution.
                cSQL1.JEndExecuteSQL(Nothing)
            Else

                ' Second attempt with the parsed user name and password. If this also fails, the
                ' function returns False without a message.
                cSQL1.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, False)
                cSQL1.JExecuteSQL("SELECT * FROM ESCRITOR", True, False)

                If cSQL1.ErrorNumber = 0 Then
                    PP.IntegratedSecurity = False
                    b_Escritor_Ok = True
                    cSQL1.JEndExecuteSQL(Nothing)
                End If

            End If
            cSQL1 = Nothing


            If b_Escritor_Ok Then

                ProgBar.Value = 1

                ' Versions other than 1.03 use the older header and only invoices. Version 1.03
                ' uses Fill_SAFTPT_Header_3 and also needs the payments fill.
                If PP.SAFTVersion <> "1.03" Then

                    ' The header runs first because the customer and invoice queries read
                    ' Header.EndDate.
                    If Fill_SAFTPT_Header_2() = True Then

                        ProgBar.Value = 2

                        If Fill_SAFTPT_MasterFiles_Customer() = True Then

                            ProgBar.Value = 3

                            If Fill_SAFTPT_MasterFiles_Product() = True Then

                                ProgBar.Value = 4

                                If Fill_SAFTPT_MasterFiles_TaxTable() = True Then

                                    ProgBar.Value = 5

                                    If Fill_SAFTPT_MasterFiles_SourceDocuments() = True Then

                                        ProgBar.Value = 6

                                        Fill_SAFTPT = True

                                    End If

                                End If

                            End If

                        End If

                    End If

                Else

                    If Fill_SAFTPT_Header_3() = True Then

                        ProgBar.Value = 2

                        If Fill_SAFTPT_MasterFiles_Customer() = True Then

                            ProgBar.Value = 3

                            If Fill_SAFTPT_MasterFiles_Product() = True Then

                                ProgBar.Value = 4

                                If Fill_SAFTPT_MasterFiles_TaxTable() = True Then

                                    ProgBar.Value = 5

                                    ' AndAlso runs the payments fill only after the invoices
                                    ' succeed, and both must return True for the export to count
                                    ' as complete.
                                    If Fill_SAFTPT_MasterFiles_SourceDocuments() = True AndAlso Fill_SAFTPT_MasterFiles_SourceDocumentsPayments() = True Then

                                        ProgBar.Value = 6

                                        Fill_SAFTPT = True

                                    End If

                                End If

                            End If

                        End If

                    End If

                End If

            End If

        Catch ex As Exception
            ' Any unexpected exception is logged and the result stays False, with the bar left at
            ' the last completed stage.
            WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.TraceData, False)
        End Try

    End Function

End Module
