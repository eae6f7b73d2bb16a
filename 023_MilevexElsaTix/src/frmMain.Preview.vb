Imports System.Globalization
Imports MileVex.Injuncoes2XML.clsInjuncoesMemStruct

''' <summary>
''' The preview page's core: Fill_Data2ExportStructure reads the batch to export from the
''' database into M_Base.Data2Export, and Fill_TreePreview shows it in TreeViewPreview with every
''' value checked against M_Base.InfoValidator (errors and warnings listed for frmListaWarnings).
''' </summary>
Partial Class frmMain

    ''' <summary>
    ''' Invariant culture makes dates and amounts come out the same whatever the Windows regional
    ''' settings are: 1234.5 is written "1234.50", not "1234,50", and dates are written as
    ''' yyyy-MM-dd.
    ''' </summary>
    Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

    ''' <summary>Person id behind the requerente and the mandatário of the batch (tree tags).</summary>
    Private IdPessoaRequerente As Long
    ''' <summary>
    ''' Stays 0 when no lawyer is chosen in cmbAdvRequerente. Fill_TreePreview builds the mandatário
    ''' node's tag from this value.
    ''' </summary>
    Private IdPessoaMandatario As Long

    ''' <summary>A person as the batch needs it, with the notification data of a requerido.</summary>
    Private Structure sPessoaInjuncao
        Dim Entidade As sDadosEntidade
        ''' <summary>
        ''' The professional number of a lawyer or enforcement agent. It stays empty for requerentes
        ''' and for requeridos without saved data.
        ''' </summary>
        Dim Cedula As String
        ''' <summary>
        ''' Held as the text "true" or "false", not as a Boolean. Get_PessoaInjuncao starts it at
        ''' "false".
        ''' </summary>
        Dim DomicilioConvencionado As String
        ''' <summary>
        ''' Defaults to notifTribunal. It changes only when saved data or the case's enforcement
        ''' record gives a value.
        ''' </summary>
        Dim TipoNotificacao As eTipoNotificacao
        ''' <summary>
        ''' A SOLMAND id, not a person id. Get_Requerido looks up its ID_PESSOA before reading the
        ''' agent's data.
        ''' </summary>
        Dim IdSolMand As Long
    End Structure

    ''' <summary>Runs a query with its values as parameters (@p0, @p1...).</summary>
    Private Shared Function Get_DataTable(ByVal Sql As String, ByVal ParamArray Values() As Object) As DataTable
        ' Every call opens its own connection. SqlDataAdapter.Fill opens it and closes it again,
        ' so no connection is kept between queries.
        Get_DataTable = New DataTable
        Using cn As New SqlClient.SqlConnection(M_Base._ConnectionString), cmd As New SqlClient.SqlCommand(Sql, cn)
            ' Parameters are named by position. The first value becomes @p0 and the second @p1, so
            ' the SQL text must use the same numbering as the argument order.
            For i As Integer = 0 To Values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, Values(i))
            Next
            Using da As New SqlClient.SqlDataAdapter(cmd)
                da.Fill(Get_DataTable)
            End Using
        End Using
    End Function

    Private Shared Function Get_Field(ByVal Row As DataRow, ByVal Name As String) As String
        ' A missing column, a DBNull or a missing row all give "". Callers can therefore read
        ' columns that only one of two query shapes returns.
        If Row Is Nothing OrElse Not Row.Table.Columns.Contains(Name) OrElse IsDBNull(Row(Name)) Then Return ""
        If TypeOf Row(Name) Is Date Then Return CDate(Row(Name)).ToString("yyyy-MM-dd", Inv)
        ' Decimal and Double values always get two decimals with a dot. For example, 50 becomes
        ' "50.00". Val can later read such a value back exactly.
        If TypeOf Row(Name) Is Decimal OrElse TypeOf Row(Name) Is Double Then Return CDbl(Row(Name)).ToString("0.00", Inv)
        ' Booleans become lowercase "true"/"false", the same text the injunção flags use
        ' elsewhere.
        If TypeOf Row(Name) Is Boolean Then Return IIf(CBool(Row(Name)), "true", "false")
        ' Any other type goes through M_DBFunctions.Get_StringCifra.
        Return M_DBFunctions.Get_StringCifra(Row(Name))
    End Function

    ''' <summary>
    ''' The person's injunction data (PESSOAS_INJUNCOES, as frmPessoaInfo saves it), else the person
    ''' record (PESSOAS and BI) with the cédula of the lawyer (ADV) or enforcement agent (SOLMAND)
    ''' and, for a requerido, the notification of the case's enforcement record (CONTEXECUCOES).
    ''' </summary>
    Private Function Get_PessoaInjuncao(ByVal IdPessoa As Long, ByVal Tipo As M_Base.eTipoEntidade, Optional ByVal IdProc As Long = 0) As sPessoaInjuncao
        Dim p As New sPessoaInjuncao
        p.TipoNotificacao = eTipoNotificacao.notifTribunal
        p.DomicilioConvencionado = "false"
        Dim Row As DataRow = Nothing
        ' A non-empty result from Get_PessoasInjuncao_SQL means a saved PESSOAS_INJUNCOES record
        ' exists. That saved record then takes precedence over every type-specific lookup below.
        Dim Saved As Boolean = Get_PessoasInjuncao_SQL("", IdPessoa) <> ""
        Dim dt As DataTable
        If Saved Then
            ' MORADACOMPLEMENTO is aliased as LOCALIDADE. This lets the same Get_Field call fill
            ' MoradaComplemento from either query.
            dt = Get_DataTable("SELECT NIF, BI, NOME, MORADA, MORADACOMPLEMENTO AS LOCALIDADE, CP4, CP3, CPLOCALIDADE, TELEFONE, FAX, EMAIL, CEDULA, DOMICILIOCONVENCIONADO, TIPONOTIFICACAO, ID_SOLMAND FROM PESSOAS_INJUNCOES WHERE ID_PESSOA = @p0", IdPessoa)
        Else
            dt = Get_DataTable("SELECT PESSOAS.NUMCONT AS NIF, BI.NUMBI AS BI, PESSOAS.NOME AS NOME, PESSOAS.MORADA AS MORADA, PESSOAS.LOCALIDADE AS LOCALIDADE, PESSOAS.CPDESC AS CPOSTAL, PESSOAS.TELEFONE AS TELEFONE, PESSOAS.FAX AS FAX, PESSOAS.EMAIL AS EMAIL " &
                               "FROM PESSOAS LEFT OUTER JOIN PINDI ON PESSOAS.ID_PESSOA = PINDI.ID_PESSOA LEFT OUTER JOIN BI ON PINDI.ID_BI = BI.ID_BI WHERE PESSOAS.ID_PESSOA = @p0", IdPessoa)
        End If
        ' When the person does not exist, the defaults set above come back with an empty Entidade.
        ' That is what happens, for example, when IdPessoa is 0 and no row matches.
        If dt.Rows.Count = 0 Then Return p
        Row = dt.Rows(0)
        With p.Entidade
            .NIF = Get_Field(Row, "NIF")
            .BI = Get_Field(Row, "BI")
            .Nome = Get_Field(Row, "NOME")
            .Morada = Get_Field(Row, "MORADA")
            .MoradaComplemento = Get_Field(Row, "LOCALIDADE")
            If Saved Then
                .CP4 = Get_Field(Row, "CP4")
                .CP3 = Get_Field(Row, "CP3")
                .CPLocalidade = Get_Field(Row, "CPLOCALIDADE")
            ElseIf Get_Field(Row, "CPOSTAL") <> "" Then
                .CP4 = M_Generic.Get_CPostalPart(Get_Field(Row, "CPOSTAL"), 1)
                .CP3 = M_Generic.Get_CPostalPart(Get_Field(Row, "CPOSTAL"), 2)
                .CPLocalidade = M_Generic.Get_CPostalPart(Get_Field(Row, "CPOSTAL"), 3)
            End If
            .Telefone = Get_Field(Row, "TELEFONE")
            .Fax = Get_Field(Row, "FAX")
            .Email = Get_Field(Row, "EMAIL")
        End With
        If Saved Then
            p.Cedula = Get_Field(Row, "CEDULA")
            p.DomicilioConvencionado = IIf(Val(Get_Field(Row, "DOMICILIOCONVENCIONADO")) <> 0, "true", "false")
            ' The stored notification type is shifted up by one before the cast. A stored 0
            ' becomes the eTipoNotificacao member whose value is 1.
            p.TipoNotificacao = CType(Val(Get_Field(Row, "TIPONOTIFICACAO")) + 1, eTipoNotificacao)
            p.IdSolMand = CLng(Val(Get_Field(Row, "ID_SOLMAND")))
        ElseIf Tipo = M_Base.eTipoEntidade.ete_Mandatario Then
            dt = Get_DataTable("SELECT NUMERO FROM ADV WHERE ID_PESSOA = @p0", IdPessoa)
            If dt.Rows.Count > 0 Then p.Cedula = Get_Field(dt.Rows(0), "NUMERO")
        ElseIf Tipo = M_Base.eTipoEntidade.ete_Solicitador Then
            dt = Get_DataTable("SELECT NUMERO FROM SOLMAND WHERE ID_PESSOA = @p0", IdPessoa)
            If dt.Rows.Count > 0 Then p.Cedula = Get_Field(dt.Rows(0), "NUMERO")
        ElseIf Tipo = M_Base.eTipoEntidade.ete_Requerido AndAlso IdProc > 0 Then
            dt = Get_DataTable("SELECT TIPO, ID_SOLMAND, DOMCONVENCIONADO FROM CONTENCIOSO INNER JOIN CONTEXECUCOES ON CONTENCIOSO.ID_CONTEXECUCAO = CONTEXECUCOES.ID_CONTEXECUCAO WHERE ID_PROC = @p0", IdProc)
            If dt.Rows.Count > 0 Then
                p.DomicilioConvencionado = IIf(Val(Get_Field(dt.Rows(0), "DOMCONVENCIONADO")) <> 0, "true", "false")
                p.TipoNotificacao = CType(Val(Get_Field(dt.Rows(0), "TIPO")) + 1, eTipoNotificacao)
                p.IdSolMand = CLng(Val(Get_Field(dt.Rows(0), "ID_SOLMAND")))
            End If
        End If
        Return p
    End Function

    Private Function Get_Requerido(ByVal IdPessoa As Long, ByVal IdProc As Long, ByVal isCliente As Boolean, ByVal isIntervPasta As Boolean) As sRequerido
        ' Requeridos take the same person data as every other entity, plus the notification
        ' fields. The person record is then copied field by field into the sRequerido.
        Dim p As sPessoaInjuncao = Get_PessoaInjuncao(IdPessoa, M_Base.eTipoEntidade.ete_Requerido, IdProc)
        Dim r As New sRequerido
        With p.Entidade
            r.NIF = .NIF : r.BI = .BI : r.Nome = .Nome : r.Morada = .Morada : r.MoradaComplemento = .MoradaComplemento
            r.CP4 = .CP4 : r.CP3 = .CP3 : r.CPLocalidade = .CPLocalidade : r.Telefone = .Telefone : r.Fax = .Fax : r.Email = .Email
        End With
        r.domicilioConvencionado = p.DomicilioConvencionado
        r.TipoNotificacao = p.TipoNotificacao
        ' The enforcement agent's data is fetched only when notification goes through a
        ' solicitador and an agent id is present. Otherwise SolicitadorExecucao stays empty.
        If p.TipoNotificacao = eTipoNotificacao.notifSolicitador AndAlso p.IdSolMand > 0 Then
            Dim dt As DataTable = Get_DataTable("SELECT ID_PESSOA FROM SOLMAND WHERE ID_SOLMAND = @p0", p.IdSolMand)
            If dt.Rows.Count > 0 Then
                ' The agent is read as a solicitador without a case id, so the requerido-only
                ' CONTEXECUCOES branch is skipped.
                Dim s As sPessoaInjuncao = Get_PessoaInjuncao(CLng(dt.Rows(0)("ID_PESSOA")), M_Base.eTipoEntidade.ete_Solicitador)
                r.SolicitadorExecucao.DadosEntidade = s.Entidade
                r.SolicitadorExecucao.Cedula = s.Cedula
            End If
        End If
        r.Id = IdPessoa
        r.isCliente = isCliente
        r.isIntervPasta = isIntervPasta
        Return r
    End Function

    ''' <summary>
    ''' Builds Data2Export for the cases of ListaProcIds: the requerente (the office's person,
    ''' ESCRITOR 'ID_PESSOA', or the chosen client or sub-client, which becomes frmIdCliente) with
    ''' the chosen mandatário; one injunção per case from its CONTENCIOSO row, with its requeridos
    ''' (the case's opposing party, or its interveners of the ticked types by folder or by case);
    ''' the court fee of each case (calculated from the fee table as the export options ask); and
    ''' the fee summary (how many injunções pay each fee).
    ''' </summary>
    Private Sub Fill_Data2ExportStructure()
        Dim dt As DataTable
        Try
            ' Both arrays start with a single slot at index 0, which stays unused. Entries live
            ' from 1 upward, so UBound is the number of entries.
            M_Base.Data2Export = New sInjuncoesExport
            ReDim M_Base.Data2Export.Injuncoes(0)
            ReDim M_Base.Data2Export.ResumoTaxas(0)

            IdPessoaRequerente = 0
            ' Choosing the office as requerente resets frmIdCliente to 0. The requerente's person
            ' id is then read from the ESCRITOR setting named ID_PESSOA.
            If rbRequerente1.Checked Then
                frmIdCliente = 0
                dt = Get_DataTable("SELECT VALOR FROM ESCRITOR WHERE NOME = 'ID_PESSOA'")
                If dt.Rows.Count > 0 Then IdPessoaRequerente = CLng(Val(Get_Field(dt.Rows(0), "VALOR")))
            Else
                frmIdCliente = cmbCliente.SelectedItem.IdValue
                ' A selected sub-client with an id above 0 replaces the client. Its person then
                ' becomes the requerente.
                If cmbSubCliente.SelectedIndex >= 0 AndAlso cmbSubCliente.SelectedItem.IdValue > 0 Then frmIdCliente = cmbSubCliente.SelectedItem.IdValue
                dt = Get_DataTable("SELECT ID_PESSOA FROM CLIENTES WHERE ID_CLIENTE = @p0", frmIdCliente)
                If dt.Rows.Count > 0 Then IdPessoaRequerente = CLng(dt.Rows(0)("ID_PESSOA"))
            End If
            M_Base.Data2Export.Requerente.DadosEntidade = Get_PessoaInjuncao(IdPessoaRequerente, M_Base.eTipoEntidade.ete_Requerente).Entidade

            IdPessoaMandatario = 0
            ' With no lawyer chosen, IdPessoaMandatario stays 0 and the lookup below runs with 0.
            If cmbAdvRequerente.SelectedIndex >= 0 AndAlso cmbAdvRequerente.SelectedItem.IdValue > 0 Then
                dt = Get_DataTable("SELECT ID_PESSOA FROM ADV WHERE ID_ADV = @p0", cmbAdvRequerente.SelectedItem.IdValue)
                If dt.Rows.Count > 0 Then IdPessoaMandatario = CLng(dt.Rows(0)("ID_PESSOA"))
            End If
            Dim m As sPessoaInjuncao = Get_PessoaInjuncao(IdPessoaMandatario, M_Base.eTipoEntidade.ete_Mandatario)
            M_Base.Data2Export.Requerente.DadosMandatario.DadosEntidade = m.Entidade
            M_Base.Data2Export.Requerente.DadosMandatario.Cedula = m.Cedula

            Dim TiposInterv As New List(Of Long)
            ' Collects the ids of the ticked intervener types. The filter below applies only when
            ' requeridos come from interveners.
            For Each item As Object In clbTiposIntervenientes.CheckedItems
                TiposInterv.Add(item.IdValue)
            Next

            ' ListaProcIds is read from index 1, so its slot 0 is never exported.
            For i As Long = 1 To UBound(ListaProcIds)
                Dim IdProc As Long = ListaProcIds(i)
                ' The inner join to PASTAS skips a case without a folder entirely. The left join
                ' to CONTENCIOSO still exports a case that has no CONTENCIOSO row, with its values
                ' empty.
                dt = Get_DataTable("SELECT [PROC].NUMERO AS PROC_NUMERO, PASTAS.ID_CLIENTE AS ID_CLIENTE, CONTENCIOSO.* FROM [PROC] INNER JOIN PASTAS ON [PROC].ID_PASTA = PASTAS.ID_PASTA LEFT OUTER JOIN CONTENCIOSO ON [PROC].ID_PROC = CONTENCIOSO.ID_PROC WHERE [PROC].ID_PROC = @p0", IdProc)
                If dt.Rows.Count = 0 Then Continue For
                Dim Row As DataRow = dt.Rows(0)
                Dim inj As New sInjuncao
                inj.Id_Proc = IdProc
                ' Numbered before the append. The first injunção gets "1", because UBound is still
                ' 0 at that point.
                inj.NumSeq = CStr(UBound(M_Base.Data2Export.Injuncoes) + 1)
                ' With no NREFERENCIA, the trimmed case number is used as the reference.
                inj.nReferencia = IIf(Get_Field(Row, "NREFERENCIA") <> "", Get_Field(Row, "NREFERENCIA"), Trim(Get_Field(Row, "PROC_NUMERO")))
                inj.Capital = Get_Field(Row, "CAPITAL")
                inj.Juros = Get_Field(Row, "JUROS")
                inj.JurosTaxa = Get_Field(Row, "JUROSTAXA")
                inj.JurosData = Get_Field(Row, "JUROSDATA")
                inj.OutroValor = Get_Field(Row, "OUTROVALOR")
                inj.TaxaJustica = Get_Field(Row, "TAXAJUSTICA")
                ' Empty values count as 0 through Val. For example, Capital "1000.00", Juros
                ' "50.00" and an empty OutroValor give 1050.
                Dim Valor As Double = Val(inj.Capital) + Val(inj.Juros) + Val(inj.OutroValor)
                ' The fee is recalculated for every case when CalcularTaxaJustica_Todas is set.
                ' When only CalcularTaxaJustica_ValoresNPreenchidos is set, it is recalculated
                ' only where the stored fee reads as 0.
                If M_OpcoesExportacao.OpcoesExportacao.CalcularTaxaJustica_Todas Or (M_OpcoesExportacao.OpcoesExportacao.CalcularTaxaJustica_ValoresNPreenchidos And Val(inj.TaxaJustica) = 0) Then
                    inj.TaxaJustica = M_JUtilFunctions.Get_TaxaJustica(Valor).ToString("0.00", Inv)
                End If
                inj.CausaPedir = Get_Field(Row, "CAUSAPEDIR")
                inj.ContratoData = Get_Field(Row, "CONTRATODATA")
                inj.ContratoDataInicio = Get_Field(Row, "CONTRATODATAINICIO")
                inj.ContratoDataFim = Get_Field(Row, "CONTRATODATAFIM")
                inj.NotifEmail = IIf(Val(Get_Field(Row, "NOTIFEMAIL")) <> 0, "true", "false")
                inj.TipoTransaccaoComercial = Get_Field(Row, "TIPOTRANSCOMERCIAL")
                inj.Distribuicao = IIf(Val(Get_Field(Row, "DISTRIBUICAO")) <> 0, "true", "false")
                inj.DistribCodTrib = Get_Field(Row, "DISTRIBCODTRIB")
                inj.ComplementoCausaPedir = Get_Field(Row, "COMPLEMENTOCAUSAPEDIR")
                inj.CelContrato = CInt(Val(Get_Field(Row, "CELCONTRATO")))

                ReDim inj.Requeridos(0)
                Dim Pessoas As DataTable
                ' With rbRequeridos1, the requerido is the client of the case's folder. The other
                ' two choices read the interveners linked to the folder or to the case.
                If rbRequeridos1.Checked Then
                    Pessoas = Get_DataTable("SELECT ID_PESSOA FROM CLIENTES WHERE ID_CLIENTE = @p0", CLng(Row("ID_CLIENTE")))
                ElseIf rbIntervPasta.Checked Then
                    Pessoas = Get_DataTable("SELECT INTER.ID_PESSOA, INTER.ID_T_INTER FROM INTER INNER JOIN R_PASTAS_I ON INTER.ID_INTER = R_PASTAS_I.ID_INTER INNER JOIN [PROC] ON R_PASTAS_I.ID_PASTA = [PROC].ID_PASTA WHERE [PROC].ID_PROC = @p0", IdProc)
                Else
                    Pessoas = Get_DataTable("SELECT INTER.ID_PESSOA, INTER.ID_T_INTER FROM INTER INNER JOIN R_PROC_I ON INTER.ID_INTER = R_PROC_I.ID_INTER WHERE R_PROC_I.ID_PROC = @p0", IdProc)
                End If
                For Each p As DataRow In Pessoas.Rows
                    ' The client query has no ID_T_INTER column. The type filter is therefore
                    ' skipped for it rather than comparing against 0.
                    If Not rbRequeridos1.Checked AndAlso Not TiposInterv.Contains(CLng(Val(Get_Field(p, "ID_T_INTER")))) Then Continue For
                    ReDim Preserve inj.Requeridos(UBound(inj.Requeridos) + 1)
                    ' isCliente is True only for the folder-client choice. isIntervPasta is True
                    ' only when interveners are chosen and they are taken by folder.
                    inj.Requeridos(UBound(inj.Requeridos)) = Get_Requerido(CLng(p("ID_PESSOA")), IdProc, rbRequeridos1.Checked, rbRequeridos2.Checked And rbIntervPasta.Checked)
                Next

                ReDim Preserve M_Base.Data2Export.Injuncoes(UBound(M_Base.Data2Export.Injuncoes) + 1)
                M_Base.Data2Export.Injuncoes(UBound(M_Base.Data2Export.Injuncoes)) = inj

                ' Counts the case under the first summary entry with the same numeric fee. For
                ' example, fees 102.00, 153.00 and 102.00 give two entries: 102.00 × 2 and 153.00
                ' × 1.
                Dim Found As Boolean = False
                For t As Long = 1 To UBound(M_Base.Data2Export.ResumoTaxas)
                    If Val(M_Base.Data2Export.ResumoTaxas(t).TaxaValor) = Val(inj.TaxaJustica) Then
                        M_Base.Data2Export.ResumoTaxas(t).TaxaQuantidade = CStr(Val(M_Base.Data2Export.ResumoTaxas(t).TaxaQuantidade) + 1)
                        Found = True
                    End If
                Next
                If Not Found Then
                    ReDim Preserve M_Base.Data2Export.ResumoTaxas(UBound(M_Base.Data2Export.ResumoTaxas) + 1)
                    M_Base.Data2Export.ResumoTaxas(UBound(M_Base.Data2Export.ResumoTaxas)).TaxaQuantidade = "1"
                    ' New entries store the fee with two decimals, so later comparisons through
                    ' Val match "102" and "102.00".
                    M_Base.Data2Export.ResumoTaxas(UBound(M_Base.Data2Export.ResumoTaxas)).TaxaValor = Val(inj.TaxaJustica).ToString("0.00", Inv)
                End If
                ' Lets the window repaint between cases while the queries run.
                Application.DoEvents()
            Next
        Catch ex As Exception
            ' On an error, Data2Export keeps the injunções built so far, and the error is only
            ' logged.
            M_Log.ProcessError("Fill_Data2ExportStructure", ex.ToString)
        End Try
    End Sub

    ''' <summary>One node per person with its fields, each checked against its rule.</summary>
    Private Function AddEntidade2TreePreview(ByVal NodeRef As TreeNode, ByVal Title As String, ByRef e As sDadosEntidade, ByVal TagRef As String) As TreeNode
        ' The node text is the title plus the person's name. Each child row below is validated
        ' with the matching InfoValidator rule.
        Dim n As TreeNode = NodeRef.Nodes.Add(Title & ": " & e.Nome)
        n.Tag = TagRef
        With M_Base.InfoValidator
            AddNode2TreePreview(n, "NIF: ", e.NIF, TagRef, .NIF, False)
            ' The True flag goes with BI, complemento, phone, fax and email. These are the same
            ' five fields the requerido loop copies back from e after this call.
            AddNode2TreePreview(n, "BI: ", e.BI, TagRef, .BI, True)
            AddNode2TreePreview(n, "Nome: ", e.Nome, TagRef, .NOME, False)
            AddNode2TreePreview(n, "Morada: ", e.Morada, TagRef, .MORADA, False)
            AddNode2TreePreview(n, "Morada (complemento): ", e.MoradaComplemento, TagRef, .MORADACOMPLEMENTO, True)
            AddNode2TreePreview(n, "CP4: ", e.CP4, TagRef, .CP4, False)
            AddNode2TreePreview(n, "CP3: ", e.CP3, TagRef, .CP3, False)
            AddNode2TreePreview(n, "Localidade: ", e.CPLocalidade, TagRef, .CPLOCALIDADE, False)
            AddNode2TreePreview(n, "Telefone: ", e.Telefone, TagRef, .TELEFONE, True)
            AddNode2TreePreview(n, "Fax: ", e.Fax, TagRef, .FAX, True)
            AddNode2TreePreview(n, "Email: ", e.Email, TagRef, .EMAIL, True)
        End With
        Return n
    End Function

    ''' <summary>
    ''' Shows Data2Export as a tree (requerente and mandatário, each injunção with its values and
    ''' requeridos, the fee summary) and lists each value that breaks its rule in
    ''' aListaErrorsExportacao (the references say where). Optional values may be dropped from
    ''' Data2Export as the export options ask (AddNode2TreePreview).
    ''' </summary>
    Private Sub Fill_TreePreview()
        Try
            ' A warnings window still open from an earlier preview is closed, so it cannot show a
            ' stale list.
            If frmWarningsErrors IsNot Nothing Then
                frmWarningsErrors.Close()
                frmWarningsErrors = Nothing
            End If
            TreeViewPreview.Nodes.Clear()
            ' Resets both lists to the unused slot 0. The rebuilt tree then records its errors and
            ' warnings from scratch.
            ReDim M_Base.aListaErrorsExportacao(0)
            ReDim M_Base.aListaWarningsExportacao(0)

            With M_Base.Data2Export
                Dim Root As TreeNode = TreeViewPreview.Nodes.Add("Requerente")
                ' TagReferenciaWarning is set before each group, so every error or warning logged
                ' while that group is added names where it came from.
                M_Base.TagReferenciaWarning = "Requerente"
                ' The tag holds the person id and the entity type as "PES<id>|TPO<type>". The
                ' mandatário node is nested under the requerente node.
                Dim n As TreeNode = AddEntidade2TreePreview(Root, "Requerente", .Requerente.DadosEntidade, "PES" & IdPessoaRequerente & "|TPO" & CInt(M_Base.eTipoEntidade.ete_Requerente))
                M_Base.TagReferenciaWarning = "Mandatário"
                Dim a As TreeNode = AddEntidade2TreePreview(n, "Mandatário", .Requerente.DadosMandatario.DadosEntidade, "PES" & IdPessoaMandatario & "|TPO" & CInt(M_Base.eTipoEntidade.ete_Mandatario))
                AddNode2TreePreview(a, "Cédula: ", .Requerente.DadosMandatario.Cedula, CStr(a.Tag), M_Base.InfoValidator.CEDULAMandatario, False)

                ' The header shows the number of injunções, which is UBound because slot 0 is
                ' unused.
                Dim Injs As TreeNode = TreeViewPreview.Nodes.Add("Injunções (" & UBound(.Injuncoes) & ")")
                For i As Long = 1 To UBound(.Injuncoes)
                    Dim Tag As String = "PRO" & .Injuncoes(i).Id_Proc
                    M_Base.TagReferenciaWarning = "Injunção " & .Injuncoes(i).NumSeq & " (" & .Injuncoes(i).nReferencia & ")"
                    Dim j As TreeNode = Injs.Nodes.Add(M_Base.TagReferenciaWarning)
                    j.Tag = Tag
                    ' CelContrato is a number, so it is turned into text for display and
                    ' validation. A change made to this local copy is not stored back.
                    Dim CelContrato As String = CStr(.Injuncoes(i).CelContrato)
                    With M_Base.InfoValidator
                        ' Each value is passed from the array element itself rather than from the
                        ' With block. If AddNode2TreePreview drops an optional value, the change
                        ' then lands in Data2Export.
                        AddNode2TreePreview(j, "Nº Sequência: ", M_Base.Data2Export.Injuncoes(i).NumSeq, Tag, .NumSeq, False)
                        AddNode2TreePreview(j, "Referência: ", M_Base.Data2Export.Injuncoes(i).nReferencia, Tag, .nReferencia, True)
                        AddNode2TreePreview(j, "Capital: ", M_Base.Data2Export.Injuncoes(i).Capital, Tag, .Capital, False)
                        AddNode2TreePreview(j, "Juros: ", M_Base.Data2Export.Injuncoes(i).Juros, Tag, .Juros, True)
                        AddNode2TreePreview(j, "Taxa de juros: ", M_Base.Data2Export.Injuncoes(i).JurosTaxa, Tag, .JurosTaxa, True)
                        AddNode2TreePreview(j, "Data dos juros: ", M_Base.Data2Export.Injuncoes(i).JurosData, Tag, .JurosData, True)
                        AddNode2TreePreview(j, "Outro valor: ", M_Base.Data2Export.Injuncoes(i).OutroValor, Tag, .OutroValor, True)
                        AddNode2TreePreview(j, "Taxa de justiça: ", M_Base.Data2Export.Injuncoes(i).TaxaJustica, Tag, .TaxaJustica, False)
                        AddNode2TreePreview(j, "Causa de pedir: ", M_Base.Data2Export.Injuncoes(i).CausaPedir, Tag, .enumCausaPedir, False)
                        AddNode2TreePreview(j, "Data do contrato: ", M_Base.Data2Export.Injuncoes(i).ContratoData, Tag, .ContratoData, False)
                        AddNode2TreePreview(j, "Início do contrato: ", M_Base.Data2Export.Injuncoes(i).ContratoDataInicio, Tag, .ContratoDataInicio, True)
                        AddNode2TreePreview(j, "Fim do contrato: ", M_Base.Data2Export.Injuncoes(i).ContratoDataFim, Tag, .ContratoDataFim, True)
                        AddNode2TreePreview(j, "Notificação por email: ", M_Base.Data2Export.Injuncoes(i).NotifEmail, Tag, .NotifEmail, False)
                        AddNode2TreePreview(j, "Transacção comercial: ", M_Base.Data2Export.Injuncoes(i).TipoTransaccaoComercial, Tag, .TipoTransaccaoComercial, False)
                        AddNode2TreePreview(j, "Distribuição: ", M_Base.Data2Export.Injuncoes(i).Distribuicao, Tag, .Distribuicao, False)
                        AddNode2TreePreview(j, "Tribunal: ", M_Base.Data2Export.Injuncoes(i).DistribCodTrib, Tag, .distribCodTrib, False)
                        AddNode2TreePreview(j, "Complemento da causa de pedir: ", M_Base.Data2Export.Injuncoes(i).ComplementoCausaPedir, Tag, .ComplementoCausaPedir, True)
                        AddNode2TreePreview(j, "Contrato: ", CelContrato, Tag, .CelContrato, False)
                    End With
                    ' An injunção with no requeridos is marked as an error, but it still appears
                    ' in the tree.
                    If UBound(.Injuncoes(i).Requeridos) = 0 Then
                        Go_ProcessInfoWarningError("Requeridos: ", "", "Injunção sem requeridos", j, M_Base.eWarningErrorTipo.ewet_Error)
                    End If
                    For k As Long = 1 To UBound(.Injuncoes(i).Requeridos)
                        Dim q As sRequerido = M_Base.Data2Export.Injuncoes(i).Requeridos(k)
                        M_Base.TagReferenciaWarning = "Injunção " & M_Base.Data2Export.Injuncoes(i).NumSeq & " - Requerido " & q.Nome
                        ' The requerido's fields are copied into an sDadosEntidade so that
                        ' AddEntidade2TreePreview, which takes that type by reference, can show
                        ' and check them.
                        Dim e As New sDadosEntidade
                        e.NIF = q.NIF : e.BI = q.BI : e.Nome = q.Nome : e.Morada = q.Morada : e.MoradaComplemento = q.MoradaComplemento
                        e.CP4 = q.CP4 : e.CP3 = q.CP3 : e.CPLocalidade = q.CPLocalidade : e.Telefone = q.Telefone : e.Fax = q.Fax : e.Email = q.Email
                        ' A requerido's tag adds the case tag, for example "PES12|TPO<type>|PRO45"
                        ' for person 12 in case 45. Both the person and the case can then be
                        ' found.
                        Dim r As TreeNode = AddEntidade2TreePreview(j, "Requerido", e, "PES" & q.Id & "|TPO" & CInt(M_Base.eTipoEntidade.ete_Requerido) & "|" & Tag)
                        ' Copies back the five optional fields, which are the only ones
                        ' AddEntidade2TreePreview is given with the optional flag.
                        q.BI = e.BI : q.MoradaComplemento = e.MoradaComplemento : q.Telefone = e.Telefone : q.Fax = e.Fax : q.Email = e.Email
                        AddNode2TreePreview(r, "Domicílio convencionado: ", q.domicilioConvencionado, CStr(r.Tag), M_Base.InfoValidator.domicilioConvencionado, False)
                        ' Court and mandatário notification add only a label. Solicitador
                        ' notification shows the agent's data, and checks the agent's cédula.
                        Select Case q.TipoNotificacao
                            Case eTipoNotificacao.notifTribunal : r.Nodes.Add("Notificação: Tribunal")
                            Case eTipoNotificacao.notifMandatario : r.Nodes.Add("Notificação: Mandatário")
                            Case eTipoNotificacao.notifSolicitador
                                Dim s As TreeNode = AddEntidade2TreePreview(r, "Notificação: Solicitador", q.SolicitadorExecucao.DadosEntidade, CStr(r.Tag))
                                AddNode2TreePreview(s, "Cédula: ", q.SolicitadorExecucao.Cedula, CStr(r.Tag), M_Base.InfoValidator.CEDULASolicitador, False)
                        End Select
                        ' Writes q back into the array, so the fields copied back from e are kept
                        ' in Data2Export.
                        M_Base.Data2Export.Injuncoes(i).Requeridos(k) = q
                    Next
                Next

                Dim Taxas As TreeNode = TreeViewPreview.Nodes.Add("Resumo de taxas")
                M_Base.TagReferenciaWarning = "Resumo de taxas"
                For t As Long = 1 To UBound(.ResumoTaxas)
                    Dim x As TreeNode = Taxas.Nodes.Add("Taxa " & t)
                    ' Fee summary rows get an empty tag.
                    AddNode2TreePreview(x, "Quantidade: ", .ResumoTaxas(t).TaxaQuantidade, "", M_Base.InfoValidator.TaxaQuantidade, False)
                    AddNode2TreePreview(x, "Valor: ", .ResumoTaxas(t).TaxaValor, "", M_Base.InfoValidator.TaxaValor, False)
                Next
            End With
            ' Only the Requerente root is expanded. The injunções and fee summary stay collapsed
            ' until the user opens them.
            TreeViewPreview.Nodes(0).Expand()
        Catch ex As Exception
            ' A failure leaves the tree and the error lists partly built, and it is only logged.
            M_Log.ProcessError("Fill_TreePreview", ex.ToString)
        End Try
    End Sub

End Class
