' A document search form, backed by M_DatabaseIO for every database read. On load it sets the date
' range from the first of the month to today, fills the producer, document type and lookup combos,
' and locks the producer combo for a user with a startup id who is not a senior partner admin. The
' search button calls RefreshGrid, which passes the producer, dates, keywords, type, description
' and the subquery built by LoadFiltros to LoadGridDocuments. SelectionChanged stores a one-based
' row index in M_DatabaseIO.selectedDocument, and a double click opens the entry of lst_Documents
' at that index, so selection must be set before a row is opened.
Imports MileVex.JGWFLib

Public Class Form_Documentos


    ''' <summary>
    ''' Cancel only disposes the form; no filter or selection is handed back.
    ''' </summary>
    Private Sub btnCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelar.Click

        Me.Dispose()

    End Sub

    ''' <summary>
    ''' OK behaves exactly like Cancel and returns nothing to the caller.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        Me.Dispose()

    End Sub

    Private Sub Form_Documentos_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

        ' DateSerial gives midnight of each day, so on day 17 the range runs from day 1 to day 17
        ' of the current month; Clear restores the same pair.
        dateIni.Value = DateSerial(Now.Year, Now.Month, 1)
        dateEnd.Value = DateSerial(Now.Year, Now.Month, Now.Day)

        ' The producer combo is filled with the startup user's id passed in; the two False flags
        ' go to LoadExecutantes unchanged.
        M_DatabaseIO.LoadExecutantes(cmbExecutantes, M_DatabaseIO.theStartupID_UTILIZA, False, False)

        M_DatabaseIO.LoadTDOC(cmbTipoDocumento)
        ' No document type is selected after loading, so the first search has no type filter.
        cmbTipoDocumento.SelectedIndex = -1

        ' And evaluates both sides, which is harmless here; a user with a startup id who is not a
        ' senior partner admin keeps whatever producer the load selected and cannot search for
        ' another.
        If (M_DatabaseIO.theStartupID_UTILIZA > 0 And M_DatabaseIO.isPARTNER_SENIOR_ADMIN = False) Then

            cmbExecutantes.Enabled = False

        End If

            'carrega centros de resultados
            M_DatabaseIO.LoadTable2Combo(cmbCentroResultados, M_DatabaseIO.arrayCentros_Custo, "SELECT ID_CENTRO_CUSTO, DES FROM CENTROS_CUSTO", M_DatabaseIO.totCentros_Custo, M_DatabaseIO.lstCentros_Custo, M_DatabaseIO.isLoadingCentros_Custo, False, 0)

            'carrega departamentos
            M_DatabaseIO.LoadTable2Combo(cmbDepartamentos, M_DatabaseIO.arrayDepartamentos, "SELECT ID_DEPARTAMENTO, DES FROM DEPARTAMENTOS", M_DatabaseIO.totDepartamentos, M_DatabaseIO.lstDepartamentos, M_DatabaseIO.isLoadingDepartamentos, False, 0)

            Dim SqlOrder As String
            ' ISPASTA=1 lists the dynamic fields of folders in ORDEM order; LoadFiltros matches
            ' them through the TIPOCAMPOS_VALORES_PASTAS join that also requires ISPASTA=1.
            SqlOrder = "SELECT ID_CAMPOTIPO, NOME FROM CAMPOSTIPO WHERE ISPASTA=1 ORDER BY ORDEM"
            'carrega Campos Dinamicos
            M_DatabaseIO.LoadTable2Combo(cmbCamposDinamicosPasta, M_DatabaseIO.arrayCamposDinamicosPasta, SqlOrder, M_DatabaseIO.totCamposDinamicosPasta, M_DatabaseIO.lstCamposDinamicosPasta, M_DatabaseIO.isLoadingCamposDinamicosPasta, False, 0)

            ' Lists each entity id used by a process once, named from ENT or else J_ENT; both
            ' names are cast and given one collation so COALESCE and GROUP BY can treat them as
            ' one column, and ids of 0 or with no name in either table are left out.
            M_DatabaseIO.LoadTable2Combo(cmbTribunais, M_DatabaseIO.arrayTribunais, "SELECT [PROC].ID_ENT, COALESCE(CAST(ENT.NOME AS VARCHAR(300)) COLLATE Latin1_General_CI_AS,CAST(J_ENT.NOME AS VARCHAR(300)) COLLATE Latin1_General_CI_AS) AS DES FROM [PROC] LEFT OUTER JOIN ENT ON [PROC].ID_ENT=ENT.ID_ENT LEFT OUTER JOIN J_ENT ON [PROC].ID_ENT=J_ENT.ID_ENT WHERE [PROC].ID_ENT>0 AND (J_ENT.ID_ENT IS NOT NULL OR ENT.ID_ENT IS NOT NULL) GROUP BY [PROC].ID_ENT,COALESCE(CAST(ENT.NOME AS VARCHAR(300)) COLLATE Latin1_General_CI_AS,CAST(J_ENT.NOME AS VARCHAR(300)) COLLATE Latin1_General_CI_AS) ", M_DatabaseIO.totTribunais, M_DatabaseIO.lstTribunais, M_DatabaseIO.isLoadingTribunais, False, 0)
            M_DatabaseIO.LoadTable2Combo(cmbEspecies, M_DatabaseIO.arrayEspecies, "SELECT ID_ESPECIE, DES FROM ESPECIES", M_DatabaseIO.totEspecies, M_DatabaseIO.lstEspecies, M_DatabaseIO.isLoadingEspecies, False, 0)
            M_DatabaseIO.LoadTable2Combo(cmbTiposProc, M_DatabaseIO.arrayTiposProc, "SELECT ID_TIPO, DES FROM TIPOPROC", M_DatabaseIO.totTiposProc, M_DatabaseIO.lstTiposProc, M_DatabaseIO.isLoadingTiposProc, False, 0)

            ' ISPASTA=0 gives the process fields, matched later through the
            ' TIPOCAMPOS_VALORES_PROC join.
            SqlOrder = "SELECT ID_CAMPOTIPO, NOME FROM CAMPOSTIPO WHERE ISPASTA=0 ORDER BY ORDEM"
            'carrega Campos Dinamicos
            M_DatabaseIO.LoadTable2Combo(cmbCamposDinamicosProc, M_DatabaseIO.arrayCamposDinamicosProc, SqlOrder, M_DatabaseIO.totCamposDinamicosProc, M_DatabaseIO.lstCamposDinamicosProc, M_DatabaseIO.isLoadingCamposDinamicosProc, False, 0)

        Catch ex As Exception

        End Try

    End Sub

    Private Sub cmdCriterios_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCriterios.Click

        RefreshGrid()

    End Sub

    ''' <summary>
    ''' Doubles single quotes so typed text stays inside its quoted literal, e.g. O'Neil becomes
    ''' O''Neil; % and _ are left as they are and act as LIKE wildcards.
    ''' </summary>
    Private Function EscSql(ByVal value As String) As String

        Return Replace(value, "'", "''")

    End Function

    ''' <summary>
    ''' Builds a SELECT of DET.ID_DET whose WHERE gets one condition per filled field; conta counts
    ''' the conditions, and an empty string is returned when there are none, so the caller can tell
    ''' that no detail filter applies.
    ''' </summary>
    Private Function LoadFiltros() As String

        Dim returnS As String = ""

        Dim conta As Long = 0

        ' A DET row reaches a folder either through its task or through its act's process, hence
        ' the OR in the PASTAS join; PESQUISA is joined twice, with type 1 for the name and type 2
        ' for the NIF search values.
        Dim cmdText As String = "SELECT DET.ID_DET FROM DET LEFT OUTER JOIN TAREFAS ON DET.ID_DET=TAREFAS.ID_DET LEFT OUTER JOIN ACTOS ON DET.ID_DET=ACTOS.ID_DET LEFT OUTER JOIN [PROC] ON ACTOS.ID_PROC=[PROC].ID_PROC LEFT OUTER JOIN PASTAS ON (TAREFAS.ID_PASTA=PASTAS.ID_PASTA OR [PROC].ID_PASTA=PASTAS.ID_PASTA) LEFT OUTER JOIN CLIENTES ON PASTAS.ID_CLIENTE=CLIENTES.ID_CLIENTE LEFT OUTER JOIN PESSOAS ON CLIENTES.ID_PESSOA=PESSOAS.ID_PESSOA LEFT OUTER JOIN PASTAS_EXT ON PASTAS.ID_PASTA=PASTAS_EXT.ID_PASTA LEFT OUTER JOIN PROCTRIB ON [PROC].ID_PROC=PROCTRIB.ID_PROC LEFT OUTER JOIN PROC_EXT ON [PROC].ID_PROC=PROC_EXT.ID_PROC LEFT OUTER JOIN ESPECIES ON [PROC].ID_ESPECIE=ESPECIES.ID_ESPECIE LEFT OUTER JOIN TIPOPROC ON [PROC].ID_TIPO=TIPOPROC.ID_TIPO LEFT OUTER JOIN CENTROS_CUSTO ON PASTAS.ID_CENTRO_CUSTO=CENTROS_CUSTO.ID_CENTRO_CUSTO LEFT OUTER JOIN DEPARTAMENTOS ON PASTAS.ID_DEPARTAMENTO=DEPARTAMENTOS.ID_DEPARTAMENTO LEFT OUTER JOIN TIPOCAMPOS_VALORES TIPOCAMPOS_VALORES_PASTAS ON PASTAS.ID_PASTA=TIPOCAMPOS_VALORES_PASTAS.ID_TIPO AND TIPOCAMPOS_VALORES_PASTAS.ISPASTA=1 LEFT OUTER JOIN TIPOCAMPOS_VALORES TIPOCAMPOS_VALORES_PROC ON [PROC].ID_PROC=TIPOCAMPOS_VALORES_PROC.ID_TIPO AND TIPOCAMPOS_VALORES_PROC.ISPASTA=0 LEFT OUTER JOIN PESQUISA PESQUISA_NOME ON (PESSOAS.ID_PESSOA=PESQUISA_NOME.ID_KEY AND PESQUISA_NOME.ID_T_PESQUISA=1) LEFT OUTER JOIN PESQUISA PESQUISA_NUMCONT ON (PESSOAS.ID_PESSOA=PESQUISA_NUMCONT.ID_KEY AND PESQUISA_NUMCONT.ID_T_PESQUISA=2) WHERE "

        ' Text filters are substring matches, because each value is wrapped in % on both sides.
        If (Trim(txtNumCliente.Text) <> "") Then

            conta = conta + 1

            ' The first condition gets no prefix and every later one gets AND, e.g. a client
            ' number and a folder number give CLIENTES.NUMERO LIKE '%x%' AND PASTAS.NUMERO LIKE
            ' '%y%'.
            cmdText = cmdText & IIf(conta > 1, " AND ", "") & "CLIENTES.NUMERO LIKE '%" & EscSql(Trim(txtNumCliente.Text)) & "%' "

        End If

        'NIF
        If (Trim(txtNIFCliente.Text) <> "") Then

            conta = conta + 1

            Dim ris As String
            ' The NIF is not matched as typed; it is first passed through CifrarMini and compared
            ' with PESQUISA_NUMCONT.DES, so that column must hold values produced the same way.
            ris = M_Cifrar.CifrarMini(Trim(txtNIFCliente.Text), False)

            ' The last two characters of the encoded text are removed, and only the remainder is
            ' searched for anywhere inside DES.
            ris = ris.Substring(0, Len(ris) - 2)

            cmdText = cmdText & IIf(conta > 1, " AND ", "") & "PESQUISA_NUMCONT.DES LIKE '%" & EscSql(ris) & "%' "

        End If

        If (Trim(txtNomeCliente.Text) <> "") Then

            conta = conta + 1

            Dim ris As String
            ' The client name goes through the same encoding and two-character trim and is matched
            ' against PESQUISA_NOME.DES.
            ris = M_Cifrar.CifrarMini(Trim(txtNomeCliente.Text), False)

            ris = ris.Substring(0, Len(ris) - 2)

            cmdText = cmdText & IIf(conta > 1, " AND ", "") & "PESQUISA_NOME.DES LIKE '%" & EscSql(ris) & "%' "

        End If

        If (Trim(txtNumPasta.Text) <> "") Then

            conta = conta + 1

            cmdText = cmdText & IIf(conta > 1, " AND ", "") & "PASTAS.NUMERO LIKE '%" & EscSql(Trim(txtNumPasta.Text)) & "%' "

        End If

        If (Trim(txtNInternoPasta.Text) <> "") Then

            conta = conta + 1

            cmdText = cmdText & IIf(conta > 1, " AND ", "") & "PASTAS_EXT.NINTERNO LIKE '%" & EscSql(Trim(txtNInternoPasta.Text)) & "%' "

        End If

        If (Trim(txtContratoPasta.Text) <> "") Then

            conta = conta + 1

            cmdText = cmdText & IIf(conta > 1, " AND ", "") & "PASTAS_EXT.NRCONTRATO LIKE '%" & EscSql(Trim(txtContratoPasta.Text)) & "%' "

        End If

        If (Trim(txtDescPasta.Text) <> "") Then

            conta = conta + 1

            cmdText = cmdText & IIf(conta > 1, " AND ", "") & "PASTAS.DES LIKE '%" & EscSql(Trim(txtDescPasta.Text)) & "%' "

        End If

        ' Index 0 and -1 add no condition; any other item's ValueDescriptionPair value is appended
        ' unquoted as a numeric id, and the other lookup combos follow the same rule.
        If (cmbCentroResultados.SelectedIndex > 0) Then

            conta = conta + 1

            cmdText = cmdText & IIf(conta > 1, " AND ", "") & "PASTAS.ID_CENTRO_CUSTO=" & CType(cmbCentroResultados.Items(cmbCentroResultados.SelectedIndex), ValueDescriptionPair).Value & " "

        End If

        If (cmbDepartamentos.SelectedIndex > 0) Then

            conta = conta + 1

            cmdText = cmdText & IIf(conta > 1, " AND ", "") & "PASTAS.ID_DEPARTAMENTO=" & CType(cmbDepartamentos.Items(cmbDepartamentos.SelectedIndex), ValueDescriptionPair).Value & " "

        End If

        If (cmbCamposDinamicosPasta.SelectedIndex > 0) Then

            conta = conta + 1

            ' The folder field type and its text are matched together; with an empty text box the
            ' LIKE '%%' accepts any non-null value stored for that field.
            cmdText = cmdText & IIf(conta > 1, " AND ", "") & "(TIPOCAMPOS_VALORES_PASTAS.ISPASTA=1 AND TIPOCAMPOS_VALORES_PASTAS.ID_CAMPOTIPO=" & CType(cmbCamposDinamicosPasta.Items(cmbCamposDinamicosPasta.SelectedIndex), ValueDescriptionPair).Value & " AND TIPOCAMPOS_VALORES_PASTAS.DES LIKE '%" & EscSql(Trim(txtCampoDinamicoPasta.Text)) & "%') "

        End If

        If (Trim(txtNumProc.Text) <> "") Then

            conta = conta + 1

            cmdText = cmdText & IIf(conta > 1, " AND ", "") & "[PROC].NUMERO LIKE '%" & EscSql(Trim(txtNumProc.Text)) & "%' "

        End If

        If (Trim(txtDescProc.Text) <> "") Then

            conta = conta + 1

            cmdText = cmdText & IIf(conta > 1, " AND ", "") & "[PROC].DES LIKE '%" & EscSql(Trim(txtDescProc.Text)) & "%' "

        End If

        If (Trim(txtNumTribProc.Text) <> "") Then

            conta = conta + 1

            cmdText = cmdText & IIf(conta > 1, " AND ", "") & "PROCTRIB.NUMTRIB LIKE '%" & EscSql(Trim(txtNumTribProc.Text)) & "%' "

        End If

        If (Trim(txtContratoProc.Text) <> "") Then

            conta = conta + 1

            cmdText = cmdText & IIf(conta > 1, " AND ", "") & "PROCTRIB.CONTRATO LIKE '%" & EscSql(Trim(txtContratoProc.Text)) & "%' "

        End If

        If (Trim(txtValorProc.Text) <> "") Then

            conta = conta + 1

            ' Spaces are removed from the text box itself, so the user sees the normalized value
            ' after searching.
            txtValorProc.Text = Replace(txtValorProc.Text, " ", "", 1, -1, CompareMethod.Text)

            ' A comma becomes a decimal point and the text is parsed with the invariant culture,
            ' e.g. "1 234,50" becomes 1234.50; "1.234,50" becomes 1.234.50, which fails to parse.
            Dim valor As String = Replace(txtValorProc.Text, ",", ".", 1, -1, CompareMethod.Text)
            Dim valorNum As Double
            If Not Double.TryParse(valor, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, valorNum) Then
                ' On a failed parse the condition becomes VALOR=NULL, which under standard SQL
                ' null comparison matches no row; on success the checked text, not valorNum, is
                ' what goes into the SQL.
                valor = "NULL"
            End If

            cmdText = cmdText & IIf(conta > 1, " AND ", "") & "[PROC].VALOR=" & valor & " "

        End If

        If (cmbTribunais.SelectedIndex > 0) Then

            conta = conta + 1

            cmdText = cmdText & IIf(conta > 1, " AND ", "") & "[PROC].ID_ENT=" & CType(cmbTribunais.Items(cmbTribunais.SelectedIndex), ValueDescriptionPair).Value & " "

        End If

        If (cmbEspecies.SelectedIndex > 0) Then

            conta = conta + 1

            cmdText = cmdText & IIf(conta > 1, " AND ", "") & "[PROC].ID_ESPECIE=" & CType(cmbEspecies.Items(cmbEspecies.SelectedIndex), ValueDescriptionPair).Value & " "

        End If

        If (cmbTiposProc.SelectedIndex > 0) Then

            conta = conta + 1

            cmdText = cmdText & IIf(conta > 1, " AND ", "") & "[PROC].ID_TIPO=" & CType(cmbTiposProc.Items(cmbTiposProc.SelectedIndex), ValueDescriptionPair).Value & " "

        End If

        If (cmbCamposDinamicosProc.SelectedIndex > 0) Then

            conta = conta + 1

            ' Process dynamic fields are matched the same way as folder fields, with ISPASTA=0.
            cmdText = cmdText & IIf(conta > 1, " AND ", "") & "(TIPOCAMPOS_VALORES_PROC.ISPASTA=0 AND TIPOCAMPOS_VALORES_PROC.ID_CAMPOTIPO=" & CType(cmbCamposDinamicosProc.Items(cmbCamposDinamicosProc.SelectedIndex), ValueDescriptionPair).Value & " AND TIPOCAMPOS_VALORES_PROC.DES LIKE '%" & EscSql(Trim(txtCampoDinamicoProc.Text)) & "%') "

        End If

        ' With no condition the SELECT ending in WHERE is discarded and the empty string is
        ' returned.
        If (conta > 0) Then

            returnS = cmdText

        End If

        Return returnS

    End Function


    ''' <summary>
    ''' LoadFiltros is rebuilt on every refresh, so the grid always reflects the current filter
    ''' controls.
    ''' </summary>
    Private Sub RefreshGrid()

        M_DatabaseIO.LoadGridDocuments(DataGridViewDocuments, cmbExecutantes, cmbExecutantes.SelectedIndex, M_DataHora.Date2Str(dateIni.Value), M_DataHora.Date2Str(dateEnd.Value), LoadFiltros(), txtKeyWords.Text, cmbTipoDocumento, cmbTipoDocumento.SelectedIndex, txtDescricao.Text)

        ' The label shows the grid's row count after loading.
        labelTotDocumentos.Text = DataGridViewDocuments.RowCount

    End Sub

    ''' <summary>
    ''' Wired to CellDoubleClick despite its name; it relies on selectedDocument having been set by
    ''' the selection handler, and lst_Documents is indexed with that one-based value.
    ''' </summary>
    Private Sub DataGridViewDocuments_CellContentDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewDocuments.CellDoubleClick

        Try

            Dim theForm As New Form_DetalheDocumento

            With M_DatabaseIO.lst_Documents(M_DatabaseIO.selectedDocument)
                theForm.InitForm(.theID_DOC, .theID_DET, .theFULLPATH, .theID_UTILIZA, .theNOME, .theDATA, .theDES, .theDOCTIPO)
            End With
            ' The detail form is modal and is disposed only after it closes.
            theForm.ShowDialog()

            theForm.Dispose()

        Catch ex As Exception

        End Try

    End Sub

    Private Sub DataGridViewdocuments_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataGridViewDocuments.SelectionChanged

        ' Nothing changes when no row is selected, so the previous selectedDocument value remains.
        If (DataGridViewDocuments.Rows.Count > 0 And DataGridViewDocuments.SelectedRows.Count > 0) Then

            ' Adds 1 to the zero-based grid row index, e.g. the first row gives 1, matching how
            ' the double-click handler indexes lst_Documents.
            M_DatabaseIO.selectedDocument = DataGridViewDocuments.SelectedRows(0).Index + 1

        End If

    End Sub

    ''' <summary>
    ''' Resets every filter to its load-time state but does not search again, so the grid keeps its
    ''' last results until the search button is pressed.
    ''' </summary>
    Private Sub cmdLimpar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpar.Click

        Try

            ' A producer filter locked at load stays as it is.
            If cmbExecutantes.Enabled Then cmbExecutantes.SelectedIndex = 0
            ' Same default range as at load.
            dateIni.Value = DateSerial(Now.Year, Now.Month, 1)
            dateEnd.Value = DateSerial(Now.Year, Now.Month, Now.Day)
            txtNumCliente.Text = ""
            txtNIFCliente.Text = ""
            txtNomeCliente.Text = ""
            txtNumPasta.Text = ""
            txtNInternoPasta.Text = ""
            txtContratoPasta.Text = ""
            txtDescPasta.Text = ""
            txtDescricao.Text = ""
            txtKeyWords.Text = ""
            ' -1 removes the document type filter, as at load. A bound combo takes -1 only when it
            ' is set twice.
            cmbTipoDocumento.SelectedIndex = -1

            If (cmbTipoDocumento.Items.Count > 0) Then
                cmbTipoDocumento.SelectedIndex = -1
            End If

            ' The guard avoids setting index 0 on an empty combo, which would throw; index 0 is
            ' what LoadFiltros treats as no filter, and the later combos follow the same rule.
            If (cmbCentroResultados.Items.Count > 0) Then
                cmbCentroResultados.SelectedIndex = 0
            End If

            If (cmbDepartamentos.Items.Count > 0) Then
                cmbDepartamentos.SelectedIndex = 0
            End If

            If (cmbCamposDinamicosPasta.Items.Count > 0) Then
                cmbCamposDinamicosPasta.SelectedIndex = 0
            End If

            ' The dynamic field text is cleared along with its combo, so no leftover text is
            ' matched when a field is chosen again.
            txtCampoDinamicoPasta.Text = ""
            txtNumProc.Text = ""
            txtNumTribProc.Text = ""
            txtContratoProc.Text = ""
            txtDescProc.Text = ""
            txtValorProc.Text = ""

            If (cmbTribunais.Items.Count > 0) Then
                cmbTribunais.SelectedIndex = 0
            End If

            If (cmbEspecies.Items.Count > 0) Then
                cmbEspecies.SelectedIndex = 0
            End If

            If (cmbTiposProc.Items.Count > 0) Then
                cmbTiposProc.SelectedIndex = 0
            End If

            If (cmbCamposDinamicosProc.Items.Count > 0) Then
                cmbCamposDinamicosProc.SelectedIndex = 0
            End If

            txtCampoDinamicoProc.Text = ""

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Clears only the document type filter and does not refresh the grid.
    ''' </summary>
    Private Sub butClearTipo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butClearTipo.Click

        Try
            ' -1 removes the document type filter. A bound combo takes -1 only when it is set twice.
            cmbTipoDocumento.SelectedIndex = -1
            cmbTipoDocumento.SelectedIndex = -1

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Cell content clicks do nothing; opening a document is handled by the double-click handler.
    ''' </summary>
    Private Sub DataGridViewDocuments_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewDocuments.CellContentClick

    End Sub
End Class
