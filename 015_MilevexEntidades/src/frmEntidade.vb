' Shows one entity record in a modal dialog where its details can be viewed, edited and saved.
' Go_frmEntidade is the entry point: it builds the form, fills the top-level type list and shows
' or hides the two status checkboxes from that type's flags. It then either prepares a blank
' record dated today or loads an existing one and selects its type and subtype. Picking a
' top-level type refills the subtype list through the SelectedIndexChanged handler, so the
' top-level selection has to be made before the subtype selection. The toolbar switches between
' view and edit states, and the enabled state of the Alterar button is what the closing handler
' reads to tell whether an edit is open.
Option Explicit On

Imports System.Data.SqlClient


Public Class frmEntidade

    ''' <summary>
    ''' Id of the entity on screen: 0 while it is new, then replaced by the id GravarEntidade
    ''' returns, and returned to the caller after the dialog closes.
    ''' </summary>
    Public fIdEnt As Long
    Public fIsNew As Boolean
    ''' <summary>
    ''' Top-level type passed to Go_frmEntidade, stored as given.
    ''' </summary>
    Public fIdTEnt1 As Long

  
    ''' <summary>
    ''' True unlocks the data group box and enables Gravar and Cancelar; False locks it and enables
    ''' only Alterar. FormClosing treats a disabled Alterar as an edit in progress.
    ''' </summary>
    Public Sub Set_EditState(ByVal IsEdit As Boolean)
        Try

            gbEntidadeData.Enabled = IsEdit

            ToolStripGestEcraAlterar.Enabled = Not IsEdit
            ToolStripGestEcraGravar.Enabled = IsEdit
            ToolStripGestEcraCancelar.Enabled = ToolStripGestEcraGravar.Enabled

        Catch ex As Exception
            ModLog.Writelog(ex.ToString, ModLog.eLogType.ErrorApp, True, "")
        End Try

    End Sub

    ''' <summary>
    ''' Returns the value trimmed as a string, or "" for Nothing or DBNull; with On Error Resume
    ''' Next, a value that cannot be converted also leaves "".
    ''' </summary>
    Private Function Get_InforFrom(ByRef oinfo As Object) As String
        On Error Resume Next
        Get_InforFrom = ""

        If Not oinfo Is Nothing And Not IsDBNull(oinfo) Then
            Get_InforFrom = Trim(CType(oinfo, String))
        End If
    End Function

   

    ''' <summary>
    ''' Lists only the root types (ID_PARENT = 0), with no blank entry, unlike the subtype list. The
    ''' Boolean result is not assigned.
    ''' </summary>
    Private Function Fill_CmbTEnt1() As Boolean
        Dim tmpSql As String
        Dim TmpData As SqlDataReader
        Dim Val As cItemData
        Dim SqlC As New clsSQL

        Try
            cmbTipoEntidade1.Items.Clear()
            tmpSql = "SELECT * FROM T_ENT" & _
                            " WHERE ID_PARENT = 0"


            SqlC.jdbConnectionString = _ConnectionString
            TmpData = SqlC.JExecuteSQL(tmpSql, True, True)

            If SqlC.ErrorNumber = 0 Then
                If TmpData.HasRows Then
                    Do While TmpData.Read

                        Val = New cItemData(TmpData("ID_T_ENT"), CType(TmpData("DES"), String))
                        cmbTipoEntidade1.Items.Add(Val)
                    Loop
                End If
            End If

            SqlC.SqlCloseConnection()
        Catch ex As Exception
            ModLog.Writelog(ex.ToString, ModLog.eLogType.ErrorApp, True, "")
        Finally
            SqlC = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds the subtype list for parent type IdP. The blank item (0, "") always sits at index
    ''' 0, which the save handler reads as "no subtype".
    ''' </summary>
    Private Function Fill_CmbTEnt2(ByVal IdP As Long) As Boolean
        Dim tmpSql As String
        Dim TmpData As SqlDataReader
        Dim Val As cItemData
        Dim SqlC As New clsSQL

        Try

            cmbTipoEntidade2.Items.Clear()
            Val = New cItemData(0, "")
            cmbTipoEntidade2.Items.Add(Val)
            tmpSql = "SELECT * FROM T_ENT" & _
                            " WHERE ID_PARENT = " & CType(IdP, String)


            SqlC.jdbConnectionString = _ConnectionString
            TmpData = SqlC.JExecuteSQL(tmpSql, True, True)

            If SqlC.ErrorNumber = 0 Then
                If TmpData.HasRows Then
                    Do While TmpData.Read

                        Val = New cItemData(TmpData("ID_T_ENT"), CType(TmpData("DES"), String))
                        cmbTipoEntidade2.Items.Add(Val)
                    Loop
                End If
            End If

            SqlC.SqlCloseConnection()
        Catch ex As Exception
            ModLog.Writelog(ex.ToString, ModLog.eLogType.ErrorApp, True, "")
        Finally
            SqlC = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Loads the entity with id IdE from ENT or j_ent and reads only the first row returned. If
    ''' there is no row, for example id 0 on a new record, the controls keep whatever they already
    ''' show.
    ''' </summary>
    Private Function Go_FillEntityData(ByVal IdE As Long) As Boolean

        Dim tmpSql As String
        Dim TmpData As SqlDataReader
        Dim SqlC As New clsSQL
        Dim tmpSelectFields As String = ""
        tmpSql = ""
        Try

            ' Every text column is cast to VARCHAR(200), and OBSERVA, which the form does not limit,
            ' to VARCHAR(MAX), with one collation so both branches of the UNION ALL return identical
            ' column types. Longer values of the other columns come back cut, and the dates come
            ' back as text.
            tmpSelectFields = "ID_ENT, CAST(NOME AS VARCHAR(200)) COLLATE Latin1_General_CI_AI as NOME, CAST(MORADA AS VARCHAR(200)) COLLATE Latin1_General_CI_AI as MORADA, CAST(LOCALMORADA AS VARCHAR(200)) COLLATE Latin1_General_CI_AI as LOCALMORADA, CAST(CONTACTO AS VARCHAR(200)) COLLATE Latin1_General_CI_AI as CONTACTO, CAST(CPOSTAL AS VARCHAR(200)) COLLATE Latin1_General_CI_AI as CPOSTAL, CAST(LOCALIDADE AS VARCHAR(200)) COLLATE Latin1_General_CI_AI as LOCALIDADE, CAST(TELEFONE1 AS VARCHAR(200)) COLLATE Latin1_General_CI_AI as TELEFONE1, CAST(TELEFONE2 AS VARCHAR(200)) COLLATE Latin1_General_CI_AI as TELEFONE2, CAST(EMAIL AS VARCHAR(200)) COLLATE Latin1_General_CI_AI as EMAIL, CAST(EMAIL2 AS VARCHAR(200)) COLLATE Latin1_General_CI_AI as EMAIL2, CAST(WEBPAGE AS VARCHAR(200)) COLLATE Latin1_General_CI_AI as WEBPAGE, CAST(FAX AS VARCHAR(200)) COLLATE Latin1_General_CI_AI as FAX, CAST(OBSERVA AS VARCHAR(MAX)) COLLATE Latin1_General_CI_AI as OBSERVA, EXTINTO, CAST(DATAINSERCAO AS VARCHAR(200)) COLLATE Latin1_General_CI_AI as DATAINSERCAO, CAST(DATAALTERACAO AS VARCHAR(200)) COLLATE Latin1_General_CI_AI as DATAALTERACAO"
            tmpSql = "SELECT " & tmpSelectFields & " FROM ENT" & _
              " where ID_ENT = " & Trim(Str(IdE)) & " union all Select " & tmpSelectFields & " from j_ent" & _
              " where ID_ENT = " & Trim(Str(IdE))

            SqlC.jdbConnectionString = _ConnectionString
            TmpData = SqlC.JExecuteSQL(tmpSql, True, True)


            If SqlC.ErrorNumber = 0 Then

                If TmpData.HasRows Then
                    TmpData.Read()
                    ' The group box caption shows the entity id.
                    gbEntidadeData.Text = Get_InforFrom(TmpData("ID_ENT"))
                    txtNome.Text = Get_InforFrom(TmpData("NOME"))
                    txtMorada.Text = Get_InforFrom(TmpData("MORADA"))
                    txtLocalMorada.Text = Get_InforFrom(TmpData("LOCALMORADA"))
                    txtContacto.Text = Get_InforFrom(TmpData("CONTACTO"))
                    txtCPostal.Text = Get_InforFrom(TmpData("CPOSTAL"))
                    txtLocalidade.Text = Get_InforFrom(TmpData("LOCALIDADE"))
                    txtTelefone1.Text = Get_InforFrom(TmpData("TELEFONE1"))
                    txtTelefone2.Text = Get_InforFrom(TmpData("TELEFONE2"))
                    txtEmail1.Text = Get_InforFrom(TmpData("EMAIL"))
                    txtEmail2.Text = Get_InforFrom(TmpData("EMAIL2"))
                    txtWebPage.Text = Get_InforFrom(TmpData("WEBPAGE"))
                    txtFax.Text = Get_InforFrom(TmpData("FAX"))
                    txtObs.Text = Get_InforFrom(TmpData("OBSERVA"))
                    ' A single EXTINTO column holds both flags: 2 checks Diversos and 1 checks
                    ' Extinto, so a loaded record never has both checked.
                    chkDiversos.Checked = (TmpData("EXTINTO") = 2)
                    chkExtinto.Checked = (TmpData("EXTINTO") = 1)
                    txtDataInsercao.Text = Get_InforFrom(TmpData("DATAINSERCAO"))
                    txtDataAlteracao.Text = Get_InforFrom(TmpData("DATAALTERACAO"))
                End If
                SqlC.JEndExecuteSQL(TmpData)
            Else
                ' A query error is shown to the user here, while exceptions are only logged.
                MsgBox("Erro : " & CType(SqlC.ErrorNumber, String) & " - " & SqlC.ErrorDescription, MsgBoxStyle.Critical, "Atenção")
            End If
            SqlC.SqlCloseConnection()
        Catch ex As Exception
            ModLog.Writelog(ex.ToString, ModLog.eLogType.ErrorApp, True, "")
        End Try
    End Function


    ''' <summary>
    ''' Returns the type at position ResultLevel counted down from the root of the entity's type
    ''' chain, or -1 when the chain is not that deep. It reads the entity's ID_T_ENT, then follows
    ''' ID_PARENT through T_ENT until it reaches 0 or a missing row, storing each id from the leaf
    ''' upward in vLevel. Example: entity type 15 whose parent is 4, and 4's parent is 0, gives
    ''' vLevel = [15, 4]; level 0 returns vLevel(1) = 4 and level 1 returns vLevel(0) = 15.
    ''' </summary>
    Private Function Get_IdTEnt(ByVal IdEnt As Long, ByVal ResultLevel As Integer) As Long
        Dim tmpSql As String
        Dim TmpData As SqlDataReader
        Dim SqlC As New clsSQL
        Try


            Get_IdTEnt = -1
            Dim IDTent1 As Long = 0
            Dim vLevel() As Long
            Dim Nivel As Integer = -1
            ' vLevel starts with one element of 0, so if the entity has no row the loop never runs
            ' and level 0 returns 0, which matches no combo item.
            ReDim vLevel(0)
            SqlC.jdbConnectionString = _ConnectionString
            tmpSql = "SELECT ID_T_ENT FROM ENT WHERE ID_ENT = " & CType(IdEnt, String) & " UNION ALL SELECT ID_T_ENT FROM J_ENT WHERE ID_ENT = " & CType(IdEnt, String)

            TmpData = SqlC.JExecuteSQL(tmpSql, True, False)

            If SqlC.ErrorNumber = 0 Then
                If TmpData.HasRows Then
                    TmpData.Read()
                    IDTent1 = CType(TmpData("ID_T_ENT"), Long)
                End If
            End If
            SqlC.JEndExecuteSQL(TmpData)
            Do While IDTent1 > 0
                Nivel = Nivel + 1
                ' Nivel starts at -1, so the first pass overwrites element 0 instead of adding a
                ' second element.
                ReDim Preserve vLevel(Nivel)
                vLevel(Nivel) = IDTent1

                tmpSql = "SELECT ID_PARENT FROM T_ENT WHERE ID_t_ENT = " & CType(IDTent1, String)
                ' Reset before the lookup so a missing T_ENT row ends the loop.
                IDTent1 = 0

                TmpData = SqlC.JExecuteSQL(tmpSql, True, False)

                If SqlC.ErrorNumber = 0 Then
                    If TmpData.HasRows Then
                        TmpData.Read()
                        IDTent1 = CType(TmpData("ID_PARENT"), Long)
                    End If
                End If
                SqlC.JEndExecuteSQL(TmpData)
            Loop
            SqlC.SqlCloseConnection()
            If Not vLevel Is Nothing Then
                ' A top-level type gives vLevel = [4] and UBound 0, so asking for level 1 fails
                ' this test and the result stays -1.
                If ResultLevel <= UBound(vLevel) Then
                    Get_IdTEnt = CType(vLevel(UBound(vLevel) - ResultLevel), Long)
                End If
            End If
        Catch ex As Exception
            ModLog.Writelog(ex.ToString, ModLog.eLogType.ErrorApp, True, "")
        Finally
            SqlC = Nothing
        End Try
    End Function

    ''' <summary>
    ''' True only when the type's AllowExtinto value is 1; a missing row or a query error gives
    ''' False.
    ''' </summary>
    Private Function Get_AllowExtinto(ByVal IdTent As Long) As Boolean
        Dim tmpSql As String
        Dim TmpData As SqlDataReader
        Dim SqlC As New clsSQL

        Try
            Get_AllowExtinto = False
            SqlC.jdbConnectionString = _ConnectionString
            tmpSql = "SELECT AllowExtinto FROM T_ENT WHERE ID_T_ENT = " & CType(IdTent, String)

            TmpData = SqlC.JExecuteSQL(tmpSql, True, False)

            If SqlC.ErrorNumber = 0 Then
                If TmpData.HasRows Then
                    TmpData.Read()
                    If TmpData("AllowExtinto") = 1 Then
                        Get_AllowExtinto = True
                    End If

                End If
            End If
            SqlC.JEndExecuteSQL(TmpData)
            SqlC.SqlCloseConnection()
        Catch ex As Exception
            ModLog.Writelog(ex.ToString, ModLog.eLogType.ErrorApp, True, "")
        Finally
            SqlC = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Same rule as Get_AllowExtinto, applied to the Allowdiversos column.
    ''' </summary>
    Private Function Get_AllowDiversos(ByVal IdTent As Long) As Boolean
        Dim tmpSql As String
        Dim TmpData As SqlDataReader
        Dim SqlC As New clsSQL

        Try
            Get_AllowDiversos = False

            SqlC.jdbConnectionString = _ConnectionString
            tmpSql = "SELECT Allowdiversos FROM T_ENT WHERE ID_T_ENT = " & CType(IdTent, String)

            TmpData = SqlC.JExecuteSQL(tmpSql, True, False)

            If SqlC.ErrorNumber = 0 Then
                If TmpData.HasRows Then
                    TmpData.Read()
                    If TmpData("Allowdiversos") = 1 Then
                        Get_AllowDiversos = True
                    End If

                End If
            End If
            SqlC.JEndExecuteSQL(TmpData)
            SqlC.SqlCloseConnection()
        Catch ex As Exception
            ModLog.Writelog(ex.ToString, ModLog.eLogType.ErrorApp, True, "")
        Finally
            SqlC = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Opens the dialog for entity IdEnt, or a new one when IdEnt is 0, under top-level type
    ''' IDTEnt1, and returns fIdEnt after it closes. The result is 0 for a new record that was never
    ''' saved, and also 0 if an exception occurs first.
    ''' </summary>
    Public Shared Function Go_frmEntidade(ByVal IdEnt As Long, ByVal IDTEnt1 As Long) As Long
        Dim i As Integer
        Dim IdTEnt2 As Long
        Dim tmpFrm As New frmEntidade
        Try
            Go_frmEntidade = 0
            tmpFrm.fIdTEnt1 = IDTEnt1   'param shortcut

            tmpFrm.Fill_CmbTEnt1()
            ' The top-level type is fixed by the caller, so it is locked; only the subtype can be
            ' changed.
            tmpFrm.cmbTipoEntidade1.Enabled = False
            'Since father was the key selection...
            If tmpFrm.Get_AllowExtinto(IDTEnt1) Then
                tmpFrm.chkExtinto.Visible = True
            Else
                tmpFrm.chkExtinto.Visible = False
            End If

            If tmpFrm.Get_AllowDiversos(IDTEnt1) Then
                tmpFrm.chkDiversos.Visible = True
            Else
                tmpFrm.chkDiversos.Visible = False
            End If

            If IdEnt = 0 Then
                tmpFrm.fIsNew = True
                tmpFrm.fIdEnt = 0
                tmpFrm.txtDataAlteracao.Text = Format(Today, "yyyy-MM-dd")
                tmpFrm.txtDataInsercao.Text = Format(Today, "yyyy-MM-dd")
                ' Selecting the matching item raises SelectedIndexChanged, which fills the subtype
                ' list. If nothing matches, SelectedIndex stays -1 and the subtype list stays
                ' empty.
                For i = 0 To tmpFrm.cmbTipoEntidade1.Items.Count - 1
                    If CType(tmpFrm.cmbTipoEntidade1.Items(i), cItemData).Valor = IDTEnt1 Then
                        tmpFrm.cmbTipoEntidade1.SelectedIndex = i
                    End If
                Next
                ' New records open straight in edit mode.
                tmpFrm.Set_EditState(True)

            Else
                tmpFrm.fIsNew = False
                tmpFrm.fIdEnt = IdEnt
                ' Set before the data load so the record opens read-only.
                tmpFrm.Set_EditState(False)

                tmpFrm.Go_FillEntityData(IdEnt)

                ' Level 0 is the root of the stored type chain. Selecting it fills the subtype
                ' list that the next loop searches.
                IDTEnt1 = tmpFrm.Get_IdTEnt(IdEnt, 0)
                For i = 0 To tmpFrm.cmbTipoEntidade1.Items.Count - 1
                    If CType(tmpFrm.cmbTipoEntidade1.Items(i), cItemData).Valor = IDTEnt1 Then
                        tmpFrm.cmbTipoEntidade1.SelectedIndex = i
                    End If
                Next

                ' For an entity stored directly under a root type this returns -1, so no subtype
                ' is selected.
                IdTEnt2 = tmpFrm.Get_IdTEnt(IdEnt, 1)
                For i = 0 To tmpFrm.cmbTipoEntidade2.Items.Count - 1
                    If CType(tmpFrm.cmbTipoEntidade2.Items(i), cItemData).Valor = IdTEnt2 Then
                        tmpFrm.cmbTipoEntidade2.SelectedIndex = i
                    End If
                Next

                ' Overrides the state Set_EditState just set: positive ids can always be altered,
                ' negative ids only by the MILEVEXUSER user, and id 0 cannot reach this branch.
                If IdEnt > 0 Or (IdEnt < 0 And IdUtilizador = MILEVEXUSER) Then
                    tmpFrm.ToolStripGestEcraAlterar.Enabled = True
                Else
                    tmpFrm.ToolStripGestEcraAlterar.Enabled = False
                End If
            End If

            ' Blocks until the form closes, so fIdEnt reflects any save made in the dialog.
            tmpFrm.ShowDialog()
            Go_frmEntidade = tmpFrm.fIdEnt
        Catch ex As Exception
            ModLog.Writelog(ex.ToString, ModLog.eLogType.ErrorApp, True, "")
        Finally
            ' The form is disposed even on an exception; it exists only for this call.
            tmpFrm.Dispose()
            tmpFrm = Nothing
        End Try
    End Function

    Private Sub ToolStripGestEcraAlterar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripGestEcraAlterar.Click
        Try
            Call Set_EditState(True)

        Catch ex As Exception
            ModLog.Writelog(ex.ToString, ModLog.eLogType.ErrorApp, True, "")
        End Try

    End Sub

    Private Sub ToolStripGestEcraSair_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripGestEcraSair.Click
        Close()
    End Sub

    ''' <summary>
    ''' Saves the screen through modEntidade.GravarEntidade and keeps the id it returns.
    ''' </summary>
    Private Sub ToolStripGestEcraGravar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripGestEcraGravar.Click
        Try
            Dim tmpIdtEnt As Long

            ' Clearing the list resets SelectedIndex to -1, so with no subtype picked, or the
            ' blank entry, the top-level type is saved.
            If cmbTipoEntidade2.SelectedIndex > 0 Then
                tmpIdtEnt = CType(CType(cmbTipoEntidade2.SelectedItem, cItemData).Valor, Long)
            Else
                tmpIdtEnt = CType(CType(cmbTipoEntidade1.SelectedItem, cItemData).Valor, Long)
            End If

            fIdEnt = modEntidade.GravarEntidade(fIdEnt, tmpIdtEnt, txtNome.Text, txtMorada.Text, _
                                         txtLocalidade.Text, txtCPostal.Text, txtTelefone1.Text, _
                                         txtTelefone2.Text, txtFax.Text, txtContacto.Text, _
                                         txtEmail1.Text, CType(IIf(chkExtinto.Checked, 1, IIf(chkDiversos.Checked, 2, 0)), Integer), _
                                         txtObs.Text, txtEmail2.Text, txtLocalMorada.Text, _
                                         txtDataInsercao.Text, txtDataAlteracao.Text, txtWebPage.Text, CType(IIf(IdUtilizador = MILEVEXUSER, False, True), Boolean))
            ' The form leaves edit mode only for a positive id, or a negative id for MILEVEXUSER.
            ' With any other result the fields stay editable so the user can correct them and save
            ' again.
            If fIdEnt > 0 Or (fIdEnt < 0 And IdUtilizador = MILEVEXUSER) Then


                Call Set_EditState(False)
            End If

        Catch ex As Exception
            ModLog.Writelog(ex.ToString, ModLog.eLogType.ErrorApp, True, "")
        End Try
    End Sub

    Private Sub cmbTipoEntidade1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbTipoEntidade1.SelectedIndexChanged
        Try
            ' Raised both by the user and by the selection loops in Go_frmEntidade. Each change
            ' discards the current subtype selection, because the list is rebuilt.
            Call Fill_CmbTEnt2(CType(CType(cmbTipoEntidade1.SelectedItem, cItemData).Valor, Long))
        Catch ex As Exception
            ModLog.Writelog(ex.ToString, ModLog.eLogType.ErrorApp, True, "")
        End Try
    End Sub

    Private Sub ToolStripGestEcraCancelar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripGestEcraCancelar.Click
        Try
            ' Reloads from the database to discard edits. For a new record with fIdEnt = 0 nothing
            ' is found and the typed values remain.
            Call Go_FillEntityData(fIdEnt)
            Call Set_EditState(False)
        Catch ex As Exception
            ModLog.Writelog(ex.ToString, ModLog.eLogType.ErrorApp, True, "")
        End Try
    End Sub
    Private Sub frmEntidade_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' A disabled Alterar button counts as an open edit, so the user must confirm with Yes
            ' before leaving. Answering No cancels the close.
            If ToolStripGestEcraAlterar.Enabled = False Then
                If MessageBox.Show("Informação em edição..." & vbNewLine & "Quer sair do écran?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then
                    e.Cancel = False
                Else
                    e.Cancel = True
                End If
            End If
        Catch ex As Exception
            ModLog.Writelog(ex.ToString, ModLog.eLogType.ErrorApp, True, "")
        End Try
    End Sub
End Class
