Imports System.Data.SqlClient

''' <summary>
''' Start of the e-invoice program and the document data that FRMCampos and clsFTE_XMLWriter read:
''' the document, its lines, the office and the customer, loaded from the invoicing tables.
'''   MileVexFTE.exe FT|NC|ND ID_DOCFACTURACAO
''' </summary>
Module modEntrada

    ''' <summary>
    ''' Holds the upper-cased first argument (FT, NC or ND).
    ''' </summary>
    Public myDocumentType As String
    Public myIDDocument As Long

    ''' <summary>
    ''' DataFTE is a structure, so the With blocks below change this module field in place; a local
    ''' copy would not update it.
    ''' </summary>
    Public myDataFTE As DataFTE
    ''' <summary>
    ''' Slot 0 is left unused; the lines fill slots 1 to Count.
    ''' </summary>
    Public myAuxLinhas() As LinhaFTE
    Public the_SQL As String
    Public mySerieOri As String
    Public myNrDocOri As String
    Public myDataOri As String
    ''' <summary>
    ''' Holds only the code part of the stored ATCUD, before the first "-".
    ''' </summary>
    Public H_ATCUD As String
    ''' <summary>
    ''' Holds the QR fields joined by "*", as UTF-8 encoded in Base64.
    ''' </summary>
    Public auxBase64 As String
    Public inputFileName As String
    Public PDFbase64String As String

    Sub Main(args As String())
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
        ' OrElse skips Fill_ProgramProperties when fewer than two arguments are given; either
        ' failure ends the program before anything is loaded.
        If args.Length < 2 OrElse Not Fill_ProgramProperties() Then Exit Sub
        myDocumentType = UCase(args(0))
        myIDDocument = CLng(args(1))
        ' A failed load ends the program without showing FRMCampos.
        If Not Go_LoadDocumentFTE(myDocumentType, myIDDocument) Then Exit Sub
        Using f As New FRMCampos
            f.ShowDialog()
        End Using
        ' Writes the XML once the window closes, however it was closed.
        Go_WriteFTE(PP.RemotePath)
    End Sub

    ''' <summary>Writes the XML of the loaded document's type into the folder given.</summary>
    Public Function Go_WriteFTE(ByVal myFolder As String) As Boolean
        ' FT_CERT_TIPO is the upper-cased type stored by the loader; any other value writes
        ' nothing and returns False.
        Select Case myDataFTE.FT_CERT_TIPO
            Case "FT" : Return New clsFTE_XMLWriter().FTE_Invoice(myFolder)
            Case "NC" : Return New clsFTE_XMLWriter().FTE_CreditNote(myFolder)
            Case "ND" : Return New clsFTE_XMLWriter().FTE_DebitNote(myFolder)
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Loads the document of type FT, NC or ND (FACTURACAO.TIPO F, C, D) with that ID_DOCFACTURACAO
    ''' into myDataFTE and myAuxLinhas (from index 1), its original document (ID_PARENT), ATCUD and QR
    ''' data. Returns False when there is no such document.
    ''' </summary>
    Public Function Go_LoadDocumentFTE(ByVal myTipo As String, ByVal myID As Long) As Boolean
        Try
            ' A new structure resets every field, including the tax accumulators added up below,
            ' so a second load does not add to the first.
            myDataFTE = New DataFTE
            ' FT, NC, ND are FACTURACAO's types F, C, D; another type throws and loads nothing.
            Dim tipo As String = Mid("F C D", InStr("FTNCND", myTipo), 1)
            ' These globals sit outside myDataFTE, so they are cleared by hand; a document without
            ' a parent keeps them empty.
            mySerieOri = "" : myNrDocOri = "" : myDataOri = "" : H_ATCUD = "" : auxBase64 = "" : inputFileName = "" : PDFbase64String = ""
            ' The LEFT JOINs still load a document that has no certificate, customer or parent,
            ' and COALESCE turns those missing columns into '' or 0, so the direct assignments
            ' below do not meet DBNull.
            Dim doc As DataTable = Get_Table("SELECT F.*, COALESCE(C.ATCUD,'') AS CERT_ATCUD, COALESCE(C.HASH_CONTROL,'') AS CERT_HASH_CONTROL, " &
                "COALESCE(CE.CERTIFICATENUMBER,'') AS CERT_NUMBER, COALESCE(P.EMAIL,'') AS CLIENTE_EMAIL, " &
                "COALESCE(O.SERIE,'') AS ORI_SERIE, COALESCE(O.NRDOC,0) AS ORI_NRDOC, COALESCE(O.DATA,'') AS ORI_DATA, " &
                "COALESCE(O.CODIGO,'') AS ORI_CODIGO, COALESCE(O.MENCAO,'') AS ORI_MENCAO " &
                "FROM FACTURACAO F LEFT OUTER JOIN FACTURACAO_CERT C ON F.ID_FACTURACAO=C.ID_FACTURACAO " &
                "LEFT OUTER JOIN CERTIFICADOS CE ON C.ID_CERTIFICATE=CE.ID_CERTIFICADO " &
                "LEFT OUTER JOIN CLIENTES CL ON F.ID_CLIENTE=CL.ID_CLIENTE LEFT OUTER JOIN PESSOAS P ON CL.ID_PESSOA=P.ID_PESSOA " &
                "LEFT OUTER JOIN FACTURACAO O ON F.ID_PARENT=O.ID_FACTURACAO " &
                "WHERE F.ID_DOCFACTURACAO=@ID AND F.TIPO=@TIPO", myID, tipo)
            ' No matching row returns False with myDataFTE already reset.
            If doc.Rows.Count = 0 Then Return False
            Dim r As DataRow = doc.Rows(0)
            With myDataFTE
                .ID_DOCFACTURACAO = myID
                .FT_CERT_TIPO = myTipo
                .Serie = Trim(r("SERIE")) : .NrDoc = CStr(r("NRDOC")) : .FT_CERT_Nrdoc = .NrDoc : .Data = Trim(r("DATA"))
                .Nome = Get_Text(r("NOME")) : .Empresa = Get_Text(r("EMPRESA"))
                .Morada = r("MORADA") : .Localidade = r("LOCALIDADE") : .CPostal = r("CPOSTAL") : .Pais = r("PAIS")
                ' An empty or null country code becomes "PT", which also feeds QR field C.
                .CountryCode = If(IsDBNull(r("COUNTRYCODE")) OrElse Trim(r("COUNTRYCODE")) = "", "PT", Trim(r("COUNTRYCODE")))
                .NContribuinte = r("NCONTRIBUINTE") : .myEmail = r("CLIENTE_EMAIL")
                .Codigo = r("CODIGO") : .Mencao = r("MENCAO") : .myObservacoes = r("OBSERVACOES")
                .myDESNC = If(IsDBNull(r("MOTIVONC")), "", r("MOTIVONC")) : .myCodigoNC = r("ORI_CODIGO") : .myMencaoNC = r("ORI_MENCAO")
                .TotalSemIvaIrs = r("TOTALSEMIVAIRS") : .TotalIva = r("TOTALIVA") : .TotalIrs = r("TOTALIRS") : .myIRS = r("IRS")
                .RegularizaSemIvaIrs = r("REGULARIZASEMIVAIRS")
                ' Both totals take the same sum, so IRS is not added: 100 regularised plus 23 IVA
                ' gives 123 for each.
                .RegularizaComIva = r("REGULARIZASEMIVAIRS") + r("REGULARIZAIVA")
                .RegularizaComIvaIrs = .RegularizaComIva
                .Hash_Control = r("CERT_HASH_CONTROL") : .NumCertificado = r("CERT_NUMBER")
            End With
            ' FACTURACAO_CERT keeps the whole ATCUD (code-number); the writer adds the number itself.
            H_ATCUD = Split(Trim(r("CERT_ATCUD")), "-")(0)
            ' In a single-line If, all three colon-separated assignments depend on the condition;
            ' with no parent, the original fields stay "".
            If r("ID_PARENT") > 0 Then mySerieOri = r("ORI_SERIE") : myNrDocOri = CStr(r("ORI_NRDOC")) : myDataOri = r("ORI_DATA")

            ' The office: its person (ESCRITOR ID_PESSOA) and its bank settings.
            For Each o As DataRow In Get_Table("SELECT E.NOME, E.VALOR, COALESCE(P.NOME,'') AS PNOME, COALESCE(P.MORADA,'') AS MORADA, " &
                    "COALESCE(P.LOCALIDADE,'') AS LOCALIDADE, COALESCE(P.CPDESC,'') AS CPDESC, COALESCE(P.NUMCONT,'') AS NUMCONT, COALESCE(P.EMAIL,'') AS EMAIL " &
                    "FROM ESCRITOR E LEFT OUTER JOIN PESSOAS P ON E.NOME='ID_PESSOA' AND P.ID_PESSOA=E.VALOR " &
                    "WHERE E.NOME IN ('ID_PESSOA','IBAN','BANCO','SWIFT','PRAZOPAGAMENTO')", 0, "").Rows
                ' ESCRITOR holds name/value pairs; the join attaches a PESSOAS row only to the
                ' ID_PESSOA pair. The query takes no parameters, but Get_Table always adds @ID and
                ' @TIPO, so 0 and "" are passed.
                With myDataFTE
                    ' Trim lets padded setting names still match.
                    Select Case Trim(o("NOME"))
                        Case "ID_PESSOA"
                            .Escritor_Nome = Get_Text(o("PNOME")) : .Escritor_Morada = Get_Text(o("MORADA"))
                            .Escritor_Localidade = Get_Text(o("LOCALIDADE")) : .Escritor_NContribuinte = Get_Text(o("NUMCONT"))
                            ' CPDESC is copied as stored, without Get_Text.
                            .Escritor_CPostal = o("CPDESC") : .Escritor_Email = Get_Text(o("EMAIL"))
                        Case "IBAN" : .myIBAN = o("VALOR")
                        Case "BANCO" : .myBANCO = o("VALOR")
                        Case "SWIFT" : .mySWIFT = o("VALOR")
                        Case "PRAZOPAGAMENTO" : .myPrazodePagamento = o("VALOR")
                    End Select
                End With
            Next

            ' Lines from index 1; taxed and exempt (ISE) amounts for the tax totals.
            Dim lines As DataTable = Get_Table("SELECT L.*, COALESCE(T.TAXCODE,'') AS TAXCODE, COALESCE(T.TAXA,0) AS TAXA, COALESCE(PR.PRODUCTGROUP,'') AS PRODUCTGROUP " &
                "FROM FACTURACAO_LINHAS L INNER JOIN FACTURACAO F ON L.ID_FACTURACAO=F.ID_FACTURACAO " &
                "LEFT OUTER JOIN FACTURACAO_TAXAS T ON L.ID_TAXA=T.ID_TAXA LEFT OUTER JOIN FACTURACAO_PRODUTOS PR ON L.PRODUCTCODE=PR.PRODUCTCODE " &
                "WHERE F.ID_DOCFACTURACAO=@ID AND F.TIPO=@TIPO ORDER BY L.ID_LINHA", myID, tipo)
            ' ReDim(n) gives slots 0 to n, so three lines give four slots and zero lines leave
            ' only slot 0.
            ReDim myAuxLinhas(lines.Rows.Count)
            For i As Integer = 1 To lines.Rows.Count
                ' i - 1 maps the 1-based slot to the DataTable's 0-based row.
                Dim l As DataRow = lines.Rows(i - 1)
                With myAuxLinhas(i)
                    .DES = l("DES") : .PRODUCTCODE = l("PRODUCTCODE") : .PRODUCTDES = l("PRODUCTDES") : .PRODUCTGROUP = l("PRODUCTGROUP")
                    .QT = l("QT") : .TAXA = l("TAXA") : .TAXCODE = Trim(l("TAXCODE"))
                    .VALOR_UNITARIO = l("VALOR_UNITARIO") : .VALOR_DEBITO = l("VALOR_DEBITO") : .VALOR_CREDITO = l("VALOR_CREDITO")
                    ' With a taxed line of 100 and an exempt line of 50, myTaxExclusiveAmount is
                    ' 100 and myTaxISEAmount is 50.
                    If .TAXCODE = "ISE" Then
                        myDataFTE.myTaxISEAmount += .VALOR_DEBITO + .VALOR_CREDITO
                    Else
                        myDataFTE.myTaxExclusiveAmount += .VALOR_DEBITO + .VALOR_CREDITO
                        ' With several taxed lines, the code and rate of the last one in ID_LINHA
                        ' order are kept.
                        myDataFTE.myTaxCode = .TAXCODE : myDataFTE.myTaxPercentage = Format(.TAXA, "0.00")
                    End If
                End With
            Next

            ' The AT QR code data (A supplier, B customer, C country, D type, E state, F date,
            ' G document, H ATCUD, I1 tax region, N tax, O total, Q hash, R certificate).
            With myDataFTE
                ' Amounts are formatted and commas turned into points, so a total of 100 with 23
                ' IVA gives "O:123.00". F drops the dashes from Data. H falls back to "0" when no
                ' ATCUD is stored, as in "H:0-15" for document 15.
                auxBase64 = Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(String.Join("*",
                    "A:" & .Escritor_NContribuinte, "B:" & .NContribuinte, "C:" & .CountryCode, "D:" & .FT_CERT_TIPO, "E:N",
                    "F:" & Replace(.Data, "-", ""), "G:" & .FT_CERT_TIPO & " " & .Serie & "/" & .NrDoc, "H:" & If(H_ATCUD = "", "0", H_ATCUD) & "-" & .NrDoc, "I1:PT",
                    "N:" & Replace(Format(.TotalIva, "0.00"), ",", "."), "O:" & Replace(Format(.TotalSemIvaIrs + .TotalIva, "0.00"), ",", "."),
                    "Q:" & .Hash_Control, "R:" & .NumCertificado)))
            End With
            Return True
        Catch ex As Exception
            ' Any exception is reported and returns False, leaving whatever had been loaded so
            ' far.
            ProcessError("Go_LoadDocumentFTE: " & ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>A value kept enciphered (ending in "@@") is read through Cifrar, as ElsaTix reads them.</summary>
    Private Function Get_Text(ByVal myValue As String) As String
        ' RTrim runs first, so padding after "@@" does not hide the marker.
        Return If(Right(RTrim(myValue), 2) = "@@", Trim(Cifrar(myValue, False)), Trim(myValue))
    End Function

    Private Function Get_Table(ByVal mySQL As String, ByVal myID As Long, ByVal myTipo As String) As DataTable
        ClsSQL = New cSQL
        ClsSQL.SetSQLServer(Ref_myDataSource, Ref_myDataBase, Ref_myUserName, Ref_myPassword, Ref_myIntegratedSecurity)
        ClsSQL.jdbConnectionString = ""
        Using cn As New SqlConnection(ClsSQL.jdbConnectionString), cmd As New SqlCommand(mySQL, cn)
            ' Both parameters are always added; a query that does not use them leaves them unused.
            ' AddWithValue takes bigint from the Long and nvarchar from the String.
            cmd.Parameters.AddWithValue("@ID", myID)
            cmd.Parameters.AddWithValue("@TIPO", myTipo)
            cn.Open()
            Dim t As New DataTable
            ' Load reads every row before the Using closes the connection, so the returned table
            ' stays usable afterwards.
            t.Load(cmd.ExecuteReader())
            Return t
        End Using
    End Function

    Public Structure DataFTE
        Public ID_DOCFACTURACAO As Long
        Public FT_CERT_TIPO, FT_CERT_Nrdoc, Serie, NrDoc, Data, Hash_Control, NumCertificado As String
        Public Nome, Empresa, Morada, Localidade, CPostal, Pais, CountryCode, NContribuinte, myEmail As String
        Public Escritor_Nome, Escritor_Morada, Escritor_Localidade, Escritor_CPostal, Escritor_NContribuinte, Escritor_Email As String
        Public Codigo, Mencao, myCodigoNC, myMencaoNC, myDESNC, myObservacoes As String
        Public myIBAN, myBANCO, mySWIFT, myPrazodePagamento, myTaxCode, myTaxPercentage As String
        ''' <summary>
        ''' The DataRow values assigned to these fields are converted implicitly to Decimal.
        ''' </summary>
        Public TotalSemIvaIrs, TotalIva, TotalIrs, myIRS, RegularizaSemIvaIrs, RegularizaComIva, RegularizaComIvaIrs As Decimal
        Public myTaxExclusiveAmount, myTaxISEAmount As Decimal
    End Structure

    Public Structure LinhaFTE
        Public DES, PRODUCTCODE, PRODUCTDES, PRODUCTGROUP, TAXCODE As String
        Public QT, TAXA, VALOR_UNITARIO, VALOR_DEBITO, VALOR_CREDITO As Decimal
    End Structure

End Module
