' Shows a modal dialog that loads one person's identification and contact data for a process, lets
' the user edit it, and saves it as a PESSOAS_INJUNCOES record. Go_frmPessoaInfo stores the person
' id, process id and entity type in form fields, then calls Clear_DadosEcra, then Fill_DadosEcra,
' and only then shows the form, so both helpers read those fields. Fill_DadosEcra prefers an
' already saved PESSOAS_INJUNCOES row and falls back to the general PESSOAS tables, then uses the
' entity type to show a panel and load a cedula or notification settings. OK saves through
' Gravar_Dados and sets the result to the person id; any other way of closing leaves -1. Each text
' box is tinted yellow whenever Go_ValidateInfo rejects its text.
Imports System.Data.SqlClient

Imports MileVex.Injuncoes2XML

Public Class frmPessoaInfo

    ''' <summary>
    ''' Value handed back by Go_frmPessoaInfo: -1 until ButOk_Click saves successfully, then the
    ''' person id.
    ''' </summary>
    Private FrmResult As Long
    ''' <summary>
    ''' Person whose data is loaded and saved; Fill_DadosEcra refuses to load anything when this is
    ''' zero or negative.
    ''' </summary>
    Private FrmIdPessoa As Long
    ''' <summary>
    ''' Only read when no saved row exists, to take notification defaults from the process; zero
    ''' skips that lookup.
    ''' </summary>
    Private FrmIdProcesso As Long
    ''' <summary>
    ''' Selects which panel Fill_DadosEcra shows, which validator txtCEDULA_TextChanged uses, and is
    ''' passed on to the save.
    ''' </summary>
    Private FrmeTipoEntidade As eTipoEntidade

    ''' <summary>
    ''' The Short TipoEntidade is stored directly into the enum field. Callers test the return
    ''' value: the person id means saved, -1 means cancelled or failed.
    ''' </summary>
    Public Function Go_frmPessoaInfo(ByVal IdPessoa As Long, Optional ByVal IdProcesso As Long = 0, Optional ByVal TipoEntidade As Short = 0) As Long
        Try
            FrmResult = -1
            ' Set before any work so that an exception caught below still returns -1.
            Go_frmPessoaInfo = FrmResult

            FrmIdPessoa = IdPessoa
            FrmIdProcesso = IdProcesso
            FrmeTipoEntidade = TipoEntidade

            ' Clear must run before Fill: it loads the solicitor combo items that Get_cmbIndexFrom
            ' searches in Fill_DadosEcra, and it wipes values left from an earlier call.
            Clear_DadosEcra()
            Fill_DadosEcra()

            ' Blocks until the form closes; FrmResult is read only after that, once the buttons
            ' have set it.
            Me.ShowDialog()
            Go_frmPessoaInfo = FrmResult

        Catch ex As Exception
            ProcessError("Go_frmPessoaInfo", ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Returns True only when GravarPESSOAS_INJUNCOES returns True; a failed save or a caught
    ''' exception leaves the default False.
    ''' </summary>
    Private Function Gravar_Dados() As Boolean
        Dim cST As New clsMilevexDBStore

        Try
            ' The notification type is saved as the combo's position, not an item value.
            ' Fill_DadosEcra puts TIPONOTIFICACAO straight back into SelectedIndex, so reordering
            ' the combo's items would change what stored numbers mean (a saved 2 reopens as
            ' whatever item sits at index 2).
            Dim FrmTipoNot As Long = 0
            If cmbTipoNotificacao.SelectedIndex >= 0 Then
                FrmTipoNot = cmbTipoNotificacao.SelectedIndex
            End If
            ' No selection saves 0; otherwise the selected item's IdValue is saved, which
            ' Fill_DadosEcra later maps back to a position through Get_cmbIndexFrom.
            Dim FrmIDSolAgent As Long = 0
            If cmbSolicitadorExec.SelectedIndex >= 0 Then
                FrmIDSolAgent = cmbSolicitadorExec.SelectedItem.IdValue
            End If

            ' Stored as 0 or 1; when reloading, Fill_DadosEcra treats any non-zero value as
            ' checked.
            Dim conv As Short = 0
            If cbDOMICILIOCONVENCIONADO.Checked Then
                conv = 1
            End If

            If cST.GravarPESSOAS_INJUNCOES(FrmIdPessoa, txtNIF.Text, txtBI.Text, txtNOME.Text,
                                          txtMORADA.Text, txtMORADACOMPLEMENTO.Text,
                                          txtCP4.Text, txtCP3.Text, txtCPLOCALIDADE.Text,
                                          txtTELEFONE.Text, txtFAX.Text, txtEMAIL.Text, txtCEDULA.Text, conv, FrmTipoNot, FrmIDSolAgent, FrmeTipoEntidade) Then
                Gravar_Dados = True
            End If

        Catch ex As Exception
            ProcessError("Gravar_Dados", ex.ToString)
        Finally
            cST = Nothing
        End Try
    End Function

    ''' <summary>
    ''' The dialog closes only after a successful save; on failure it stays open with the user's
    ''' edits so they can retry.
    ''' </summary>
    Private Sub ButOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButOk.Click
        Try
            If Gravar_Dados() Then
                ' Must be set before Close, because Go_frmPessoaInfo reads FrmResult as soon as
                ' ShowDialog returns.
                FrmResult = FrmIdPessoa
                Me.Close()
            Else
                MsgBox("Erro na gravação dos dados!", MsgBoxStyle.Critical, "Atenção")
            End If
        Catch ex As Exception
            ProcessError("ButOk_Click", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Closes without touching FrmResult, so the caller receives -1.
    ''' </summary>
    Private Sub ButCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButCancelar.Click
        Try
            Me.Close()
        Catch ex As Exception
            ProcessError("ButCancelar_Click", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Resets every editable control to its empty state and reloads the solicitor list, so each
    ''' opening of the form starts from the same defaults.
    ''' </summary>
    Private Function Clear_DadosEcra() As Boolean
        Try
            txtBI.Text = ""
            txtCEDULA.Text = ""
            txtCP3.Text = ""
            txtCP4.Text = ""
            txtCPLOCALIDADE.Text = ""
            txtEMAIL.Text = ""
            txtFAX.Text = ""
            txtMORADA.Text = ""
            txtMORADACOMPLEMENTO.Text = ""
            txtNIF.Text = ""
            txtNOME.Text = ""
            txtTELEFONE.Text = ""
            cbDOMICILIOCONVENCIONADO.Checked = False

            Dim SQLString As String
            ' Offers every SOLMAND row that joins to a person, showing the person's name.
            SQLString = "SELECT ID_SOLMAND,NOME FROM SOLMAND INNER JOIN PESSOAS ON SOLMAND.ID_PESSOA = PESSOAS.ID_PESSOA "
            Fill_cmbFromSQLCommand(SQLString, cmbSolicitadorExec, " ")

            ' Setting index 0 fires cmbTipoNotificacao_SelectedIndexChanged, which resets the
            ' solicitor combo to index 0 and disables it, because only notification type 2 enables
            ' it.
            cmbTipoNotificacao.SelectedIndex = 0
            cmbSolicitadorExec.SelectedIndex = 0

        Catch ex As Exception
            ProcessError("Clear_DadosEcra", ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Loads the screen in two stages. IsSaved means a PESSOAS_INJUNCOES row exists, which has
    ''' every column. IsFound also covers the fallback PESSOAS row, which lacks CEDULA,
    ''' DOMICILIOCONVENCIONADO, TIPONOTIFICACAO and ID_SOLMAND, so those are read from rs only when
    ''' IsSaved.
    ''' </summary>
    Private Function Fill_DadosEcra() As Boolean
        Dim Sql As String
        Dim IsFound As Boolean = False
        Dim IsSaved As Boolean = False
        Dim rs As SqlClient.SqlDataReader
        Dim rs1 As SqlClient.SqlDataReader
        Dim MileVexDB As New cSQL

        Try
            ' With no person id the user is warned and the form shows the defaults set by
            ' Clear_DadosEcra.
            If FrmIdPessoa > 0 Then
                ' The saved row rebuilds one CPOSTAL column from CP4, CP3 and CPLOCALIDADE. It
                ' also aliases MORADACOMPLEMENTO as LOCALIDADE, so both queries expose the same
                ' column names to the shared filling code below.
                Sql = "SELECT ID_PESSOA, NIF, BI, NOME, MORADA, MORADACOMPLEMENTO as LOCALIDADE, rtrim(CP4) + '-' + rtrim(CP3) + ' ' + rtrim(CPLOCALIDADE) as CPOSTAL, TELEFONE, FAX, EMAIL, CEDULA, DOMICILIOCONVENCIONADO, TIPONOTIFICACAO, ID_SOLMAND, TIPOENTIDADE FROM PESSOAS_INJUNCOES WHERE ID_PESSOA = " & FrmIdPessoa
                MileVexDB.jdbConnectionString = _ConnectionString
                rs = MileVexDB.JExecuteSQL(Sql, True, False)
                ' JExecuteSQL reports failure through ErrorNumber, which must be checked before
                ' the reader is used.
                If MileVexDB.ErrorNumber = 0 Then
                    If rs.HasRows Then
                        ' Only the first matching row is read.
                        rs.Read()
                        IsFound = True
                        IsSaved = True
                    Else
                        ' Closes the first query's connection before MileVexDB is reused for the
                        ' fallback query.
                        MileVexDB.SqlCloseConnection()

                        ' Fallback for a person not yet saved here: NIF comes from NUMCONT and the
                        ' BI number is reached through PINDI. Both joins are outer joins, so a
                        ' person without a BI link still returns a row with BI null.
                        Sql = "SELECT PESSOAS.ID_PESSOA as ID_PESSOA, PESSOAS.CPDESC as CPOSTAL, PESSOAS.MORADA as MORADA, PESSOAS.LOCALIDADE as LOCALIDADE, " _
                                    & " PESSOAS.NUMCONT as NIF, PESSOAS.NOME as NOME, PESSOAS.TELEFONE as TELEFONE," _
                                    & " PESSOAS.FAX as FAX, PESSOAS.EMAIL as EMAIL, BI.NUMBI as BI FROM PESSOAS" _
                                    & " LEFT OUTER JOIN PINDI ON PESSOAS.ID_PESSOA = PINDI.ID_PESSOA" _
                                    & " LEFT OUTER JOIN BI ON PINDI.ID_BI = BI.ID_BI" _
                                    & " WHERE PESSOAS.ID_PESSOA = " & FrmIdPessoa

                        MileVexDB.jdbConnectionString = _ConnectionString
                        rs = MileVexDB.JExecuteSQL(Sql, True, False)
                        If MileVexDB.ErrorNumber = 0 Then
                            If rs.HasRows Then
                                rs.Read()
                                IsFound = True
                            End If
                        Else
                            ' On a fallback error IsFound stays False, so the fields keep their
                            ' cleared values.
                            MsgBox("Erro no acesso aos dados!" & vbCrLf & MileVexDB.ErrorNumber & " - " & MileVexDB.ErrorDescription, MsgBoxStyle.Critical, "Atenção")
                        End If
                    End If

                    If IsFound Then
                        txtBI.Text = Get_StringCifra(rs.Item("BI"))
                        ' CPOSTAL is split three times, taking parts 1, 2 and 3 for the four-digit
                        ' code, the three-digit code and the locality; a null CPOSTAL leaves all
                        ' three empty.
                        txtCP4.Text = IIf(Not IsDBNull(rs.Item("CPOSTAL")), Get_CPostalPart(Get_StringCifra(rs.Item("CPOSTAL")), 1), "")
                        txtCP3.Text = IIf(Not IsDBNull(rs.Item("CPOSTAL")), Get_CPostalPart(Get_StringCifra(rs.Item("CPOSTAL")), 2), "")
                        txtCPLOCALIDADE.Text = IIf(Not IsDBNull(rs.Item("CPOSTAL")), Get_CPostalPart(Get_StringCifra(rs.Item("CPOSTAL")), 3), "")
                        txtEMAIL.Text = IIf(Not IsDBNull(rs.Item("EMAIL")), Get_StringCifra(rs.Item("EMAIL")), "")
                        txtFAX.Text = IIf(Not IsDBNull(rs.Item("FAX")), Get_StringCifra(rs.Item("FAX")), "")
                        txtMORADA.Text = IIf(Not IsDBNull(rs.Item("MORADA")), Get_StringCifra(rs.Item("MORADA")), "")
                        txtMORADACOMPLEMENTO.Text = IIf(Not IsDBNull(rs.Item("LOCALIDADE")), Get_StringCifra(rs.Item("LOCALIDADE")), "")
                        txtNIF.Text = IIf(Not IsDBNull(rs.Item("NIF")), Get_StringCifra(rs.Item("NIF")), "")
                        txtNOME.Text = IIf(Not IsDBNull(rs.Item("NOME")), Get_StringCifra(rs.Item("NOME")), "")
                        txtTELEFONE.Text = IIf(Not IsDBNull(rs.Item("TELEFONE")), Get_StringCifra(rs.Item("TELEFONE")), "")

                        ' Both panels are hidden first, and at most one is shown again: Indefinido
                        ' and Requerente show neither.
                        PanAdv.Visible = False
                        PanRequerido.Visible = False

                        Select Case FrmeTipoEntidade
                            Case eTipoEntidade.ete_Indefinido
                                ' Nada
                            Case eTipoEntidade.ete_Requerente
                                ' Nada
                            Case eTipoEntidade.ete_Mandatario
                                PanAdv.Visible = True
                                ' A saved row already holds the cedula; otherwise it is looked up
                                ' as NUMERO in ADV for this person, and if none is found the box
                                ' stays empty.
                                If IsSaved Then
                                    txtCEDULA.Text = Get_StringCifra(rs.Item("CEDULA"))
                                Else
                                    Sql = "SELECT NUMERO AS CEDULA FROM ADV WHERE ID_PESSOA = " & FrmIdPessoa
                                    ' Runs on the same cSQL object that produced rs, reusing the
                                    ' connection string set above.
                                    rs1 = MileVexDB.JExecuteSQL(Sql, True, False)
                                    If MileVexDB.ErrorNumber = 0 Then
                                        If rs1.HasRows Then
                                            rs1.Read()
                                            txtCEDULA.Text = Get_StringCifra(rs1.Item("CEDULA"))
                                        End If
                                        MileVexDB.SqlCloseConnection()
                                    Else
                                        MsgBox("Erro no acesso aos dados de Advogado!", MsgBoxStyle.Critical, "Atenção")
                                    End If
                                End If
                            Case eTipoEntidade.ete_Requerido
                                PanRequerido.Visible = True
                                If IsSaved Then
                                    ' Any non-zero value checks the box, matching the 0/1 written
                                    ' by Gravar_Dados.
                                    If rs.Item("DOMICILIOCONVENCIONADO") = 0 Then
                                        cbDOMICILIOCONVENCIONADO.Checked = False
                                    Else
                                        cbDOMICILIOCONVENCIONADO.Checked = True
                                    End If
                                    ' This fires the notification handler, which resets the
                                    ' solicitor combo to index 0 unless the index is 2. The
                                    ' solicitor is therefore set on the next line, after the
                                    ' handler; the reverse order would lose it for non-2 types.
                                    cmbTipoNotificacao.SelectedIndex = rs.Item("TIPONOTIFICACAO")
                                    cmbSolicitadorExec.SelectedIndex = Get_cmbIndexFrom(rs.Item("ID_SOLMAND"), cmbSolicitadorExec)
                                Else
                                    ' With no saved row, notification defaults come from the
                                    ' process's contentious execution record, and only when a
                                    ' process id was given; otherwise Clear_DadosEcra's defaults
                                    ' stay.
                                    If FrmIdProcesso > 0 Then
                                        ' Each of TIPO, ID_SOLMAND and DOMCONVENCIONADO is applied
                                        ' only when not null, so a null column keeps its cleared
                                        ' default. TIPO is applied before ID_SOLMAND for the same
                                        ' handler ordering reason as above.
                                        Sql = "SELECT TIPO, ID_SOLMAND, DOMCONVENCIONADO FROM CONTENCIOSO INNER JOIN CONTEXECUCOES ON CONTENCIOSO.ID_CONTEXECUCAO = CONTEXECUCOES.ID_CONTEXECUCAO WHERE ID_PROC = " & FrmIdProcesso
                                        rs1 = MileVexDB.JExecuteSQL(Sql, True, False)
                                        If MileVexDB.ErrorNumber = 0 Then
                                            If rs1.HasRows Then
                                                rs1.Read()
                                                If Not IsDBNull(rs1.Item("DOMCONVENCIONADO")) Then
                                                    If rs1.Item("DOMCONVENCIONADO") = 0 Then
                                                        cbDOMICILIOCONVENCIONADO.Checked = False
                                                    Else
                                                        cbDOMICILIOCONVENCIONADO.Checked = True
                                                    End If
                                                End If
                                                If Not IsDBNull(rs1.Item("TIPO")) Then
                                                    cmbTipoNotificacao.SelectedIndex = rs1.Item("TIPO")
                                                End If
                                                If Not IsDBNull(rs1.Item("ID_SOLMAND")) Then
                                                    cmbSolicitadorExec.SelectedIndex = Get_cmbIndexFrom(rs1.Item("ID_SOLMAND"), cmbSolicitadorExec)
                                                End If
                                            End If
                                            MileVexDB.SqlCloseConnection()
                                        Else
                                            MsgBox("Erro no acesso aos dados de Notificações!", MsgBoxStyle.Critical, "Atenção")
                                        End If
                                    End If
                                End If
                            ' Same as the Mandatario case, except that the unsaved cedula comes
                            ' from SOLMAND instead of ADV.
                            Case eTipoEntidade.ete_Solicitador
                                PanAdv.Visible = True
                                If IsSaved Then
                                    txtCEDULA.Text = Get_StringCifra(rs.Item("CEDULA"))
                                Else
                                    Sql = "SELECT NUMERO AS CEDULA FROM SOLMAND WHERE ID_PESSOA = " & FrmIdPessoa
                                    rs1 = MileVexDB.JExecuteSQL(Sql, True, False)
                                    If MileVexDB.ErrorNumber = 0 Then
                                        If rs1.HasRows Then
                                            rs1.Read()
                                            txtCEDULA.Text = Get_StringCifra(rs1.Item("CEDULA"))
                                        End If
                                        MileVexDB.SqlCloseConnection()
                                    Else
                                        MsgBox("Erro no acesso aos dados de Solicitador!", MsgBoxStyle.Critical, "Atenção")
                                    End If
                                End If
                        End Select
                    End If

                    ' Closes the connection once all readers have been consumed.
                    MileVexDB.SqlCloseConnection()
                Else
                    MsgBox("Erro no acesso aos dados!" & vbCrLf & MileVexDB.ErrorNumber & " - " & MileVexDB.ErrorDescription, MsgBoxStyle.Critical, "Atenção")
                End If
            Else
                MsgBox("Pessoa não identificada!", MsgBoxStyle.Exclamation, "Atenção")
            End If

        Catch ex As Exception
            ProcessError("Fill_DadosEcra", ex.ToString)
        Finally
            ' Runs on every path, including exceptions, so the connection is always closed before
            ' the cSQL object is released.
            MileVexDB.SqlCloseConnection()
            MileVexDB = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Notification type 2 is the only one that allows choosing a solicitor. Any other type forces
    ''' the solicitor back to index 0 and disables it, so Gravar_Dados saves item 0's IdValue. For
    ''' example, choosing type 2, picking a solicitor, then switching to type 1 discards that pick.
    ''' </summary>
    Private Sub cmbTipoNotificacao_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbTipoNotificacao.SelectedIndexChanged
        Try
            If cmbTipoNotificacao.SelectedIndex = 2 Then
                cmbSolicitadorExec.Enabled = True
            Else
                cmbSolicitadorExec.SelectedIndex = 0
                cmbSolicitadorExec.Enabled = False
            End If

        Catch ex As Exception
            ProcessError("cmbTipoNotificacao_SelectedIndexChanged", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Validation is only visual: yellow when Go_ValidateInfo rejects the text, white otherwise.
    ''' Gravar_Dados does not check these colours, so a yellow field does not block saving.
    ''' </summary>
    Private Sub txtNIF_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNIF.TextChanged
        Try
            If Not Go_ValidateInfo(txtNIF.Text, InfoValidator.NIF) Then
                txtNIF.BackColor = Color.Yellow
            Else
                txtNIF.BackColor = Color.White
            End If
        Catch ex As Exception
            ProcessError("txtNIF_TextChanged", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on every keystroke and also when Clear_DadosEcra or Fill_DadosEcra change the text, so
    ''' loaded values are coloured on opening.
    ''' </summary>
    Private Sub txtBI_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBI.TextChanged
        Try
            If Not Go_ValidateInfo(txtBI.Text, InfoValidator.BI) Then
                txtBI.BackColor = Color.Yellow
            Else
                txtBI.BackColor = Color.White
            End If
        Catch ex As Exception
            ProcessError("txtBI_TextChanged", ex.ToString)
        End Try
    End Sub

    Private Sub txtNOME_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNOME.TextChanged
        Try
            If Not Go_ValidateInfo(txtNOME.Text, InfoValidator.NOME) Then
                txtNOME.BackColor = Color.Yellow
            Else
                txtNOME.BackColor = Color.White
            End If
        Catch ex As Exception
            ProcessError("txtNOME_TextChanged", ex.ToString)
        End Try
    End Sub

    Private Sub txtMORADA_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMORADA.TextChanged
        Try
            If Not Go_ValidateInfo(txtMORADA.Text, InfoValidator.MORADA) Then
                txtMORADA.BackColor = Color.Yellow
            Else
                txtMORADA.BackColor = Color.White
            End If
        Catch ex As Exception
            ProcessError("txtMORADA_TextChanged", ex.ToString)
        End Try
    End Sub

    Private Sub txtMORADACOMPLEMENTO_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMORADACOMPLEMENTO.TextChanged
        Try
            If Not Go_ValidateInfo(txtMORADACOMPLEMENTO.Text, InfoValidator.MORADACOMPLEMENTO) Then
                txtMORADACOMPLEMENTO.BackColor = Color.Yellow
            Else
                txtMORADACOMPLEMENTO.BackColor = Color.White
            End If
        Catch ex As Exception
            ProcessError("txtMORADACOMPLEMENTO_TextChanged", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' The postal code is validated in three separate boxes, matching the three parts that
    ''' Fill_DadosEcra splits CPOSTAL into.
    ''' </summary>
    Private Sub txtCP4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCP4.TextChanged
        Try
            If Not Go_ValidateInfo(txtCP4.Text, InfoValidator.CP4) Then
                txtCP4.BackColor = Color.Yellow
            Else
                txtCP4.BackColor = Color.White
            End If
        Catch ex As Exception
            ProcessError("txtCP4_TextChanged", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' The cedula rule depends on the entity type, using the Mandatario or the Solicitador
    ''' validator. For any other type the colour is left unchanged, since the cedula panel is not
    ''' shown then.
    ''' </summary>
    Private Sub txtCEDULA_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCEDULA.TextChanged
        Try
            If FrmeTipoEntidade = eTipoEntidade.ete_Mandatario Then
                If Not Go_ValidateInfo(txtCEDULA.Text, InfoValidator.CEDULAMandatario) Then
                    txtCEDULA.BackColor = Color.Yellow
                Else
                    txtCEDULA.BackColor = Color.White
                End If
            ElseIf FrmeTipoEntidade = eTipoEntidade.ete_Solicitador Then
                If Not Go_ValidateInfo(txtCEDULA.Text, InfoValidator.CEDULASolicitador) Then
                    txtCEDULA.BackColor = Color.Yellow
                Else
                    txtCEDULA.BackColor = Color.White
                End If
            End If
        Catch ex As Exception
            ProcessError("txtCEDULA_TextChanged", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Validates the three-digit part of the postal code that Fill_DadosEcra fills from part 2 of
    ''' CPOSTAL.
    ''' </summary>
    Private Sub txtCP3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCP3.TextChanged
        Try
            If Not Go_ValidateInfo(txtCP3.Text, InfoValidator.CP3) Then
                txtCP3.BackColor = Color.Yellow
            Else
                txtCP3.BackColor = Color.White
            End If
        Catch ex As Exception
            ProcessError("txtCP3_TextChanged", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Validates the locality taken from part 3 of CPOSTAL, which is separate from
    ''' txtMORADACOMPLEMENTO.
    ''' </summary>
    Private Sub txtCPLOCALIDADE_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCPLOCALIDADE.TextChanged
        Try
            If Not Go_ValidateInfo(txtCPLOCALIDADE.Text, InfoValidator.CPLOCALIDADE) Then
                txtCPLOCALIDADE.BackColor = Color.Yellow
            Else
                txtCPLOCALIDADE.BackColor = Color.White
            End If
        Catch ex As Exception
            ProcessError("txtCPLOCALIDADE_TextChanged", ex.ToString)
        End Try
    End Sub

    Private Sub txtTELEFONE_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTELEFONE.TextChanged
        Try
            If Not Go_ValidateInfo(txtTELEFONE.Text, InfoValidator.TELEFONE) Then
                txtTELEFONE.BackColor = Color.Yellow
            Else
                txtTELEFONE.BackColor = Color.White
            End If
        Catch ex As Exception
            ProcessError("txtTELEFONE_TextChanged", ex.ToString)
        End Try
    End Sub

    Private Sub txtFAX_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFAX.TextChanged
        Try
            If Not Go_ValidateInfo(txtFAX.Text, InfoValidator.FAX) Then
                txtFAX.BackColor = Color.Yellow
            Else
                txtFAX.BackColor = Color.White
            End If
        Catch ex As Exception
            ProcessError("txtFAX_TextChanged", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Like the other fields, an empty or rejected address only changes the colour; the text is
    ''' still passed to GravarPESSOAS_INJUNCOES unchanged.
    ''' </summary>
    Private Sub txtEMAIL_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtEMAIL.TextChanged
        Try
            If Not Go_ValidateInfo(txtEMAIL.Text, InfoValidator.EMAIL) Then
                txtEMAIL.BackColor = Color.Yellow
            Else
                txtEMAIL.BackColor = Color.White
            End If
        Catch ex As Exception
            ProcessError("txtEMAIL_TextChanged", ex.ToString)
        End Try
    End Sub

End Class
