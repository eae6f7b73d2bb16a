' Modal search dialog that returns the ID of a chosen client, opposing-party client or lawyer
' record. Go_FindEntidade stores the entity type and parent client in fields, shows the form, and
' reads FrmResult back once the dialog closes. The search button or Enter in the text box runs
' Find_Records, which loads every row of the chosen kind from the database and keeps those whose
' name or code contains the typed text. Matching rows fill the grid, and OK copies the hidden ID
' column of the selected row into FrmResult.
Imports System.Data.SqlClient

Public Class frmFindEntidade

    ''' <summary>
    ''' Value handed back by Go_FindEntidade: -1 if the form is closed without OK or Cancel, 0 after
    ''' Cancel, otherwise the ID of the selected row.
    ''' </summary>
    Private FrmResult As Long

    Public Enum eTipoEntidade
        te_Cliente = 0
        te_ParteContraria = 1
        te_Advogado = 2
    End Enum

    ''' <summary>
    ''' Set by Go_FindEntidade before ShowDialog; Find_Records uses it to choose the columns, the
    ''' query and the filter.
    ''' </summary>
    Private FrmTipoEntidade As eTipoEntidade
    ''' <summary>
    ''' Only used for opposing parties, where a value above 0 limits results to rows whose ID_PARENT
    ''' equals it.
    ''' </summary>
    Private FrmClienteRef As Long

    Public Function Go_FindEntidade(ByVal RefTipoEntidade As eTipoEntidade, ByVal ClienteRef As Long) As Long

        Try

            ' FrmResult is reset on every call so that a value left from an earlier use of the
            ' same form is not returned.
            FrmResult = -1

            ' Assigned before ShowDialog so that an exception leaves the function returning -1.
            Go_FindEntidade = FrmResult

            FrmTipoEntidade = RefTipoEntidade
            FrmClienteRef = ClienteRef

            Me.ShowDialog()

            Go_FindEntidade = FrmResult

        Catch ex As Exception
            Call M_Log.ProcessError("Go_FindEntidade", ex.ToString)
        End Try

    End Function

    Private Sub butOk_Click(sender As System.Object, e As System.EventArgs) Handles butOk.Click

        Try

            If GridFoundRecords.SelectedRows.Count > 0 Then

                ' The grid is bound to a DataTable whose ID column was added without a type, so
                ' this string value is converted to Long on assignment. With no row selected,
                ' nothing happens and the form stays open.
                FrmResult = GridFoundRecords.Rows(GridFoundRecords.SelectedRows(0).Index).Cells(0).Value
                Me.Close()

            End If

        Catch ex As Exception
            Call M_Log.ProcessError("butOk_Click", ex.ToString)
        End Try

    End Sub

    Private Sub butKo_Click(sender As System.Object, e As System.EventArgs) Handles butKo.Click

        Try

            FrmResult = 0
            Me.Close()

        Catch ex As Exception
            Call M_Log.ProcessError("butKo_Click", ex.ToString)
        End Try

    End Sub

    Private Sub txt2Find_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt2Find.KeyPress

        Try

            ' Enter in the search box runs the same search as the button.
            If e.KeyChar = vbCr Then

                Call butFind_Click(sender, e)

            End If

        Catch ex As Exception
            Call M_Log.ProcessError("txt2Find_KeyPress", ex.ToString)
        End Try

    End Sub

    Private Sub butFind_Click(sender As System.Object, e As System.EventArgs) Handles butFind.Click

        Try

            Me.Cursor = Cursors.WaitCursor
            ' gbMain stays disabled while Find_Records runs, because its DoEvents calls would
            ' otherwise let clicks and keys in that group box be handled mid-search. Find_Records
            ' catches its own exceptions, so both lines below still run.
            gbMain.Enabled = False
            Call Find_Records()
            Me.Cursor = Cursors.Default
            gbMain.Enabled = True

            GridFoundRecords.Focus()

        Catch ex As Exception
            Call M_Log.ProcessError("butFind_Click", ex.ToString)
        End Try

    End Sub

    Private Function Find_Records() As Boolean

        Dim FDTResultados As New DataTable
        Dim FResultRow As DataRow
        Dim rBase As SqlDataReader
        Dim Bases As New cSQL
        Dim StrSql As String

        Try

            ' Column 1 is NUMERO for clients and INICIAIS for lawyers, so the grid layout below
            ' can address columns by index for every type.
            FDTResultados.Columns.Clear()

            FDTResultados.Columns.Add("ID")
            Select Case FrmTipoEntidade
                Case eTipoEntidade.te_Cliente : FDTResultados.Columns.Add("NUMERO")
                Case eTipoEntidade.te_ParteContraria : FDTResultados.Columns.Add("NUMERO")
                Case eTipoEntidade.te_Advogado : FDTResultados.Columns.Add("INICIAIS")
            End Select
            FDTResultados.Columns.Add("DESCRICAO")

            StrSql = ""
            Select Case FrmTipoEntidade
                Case eTipoEntidade.te_Cliente
                    StrSql = "SELECT ID_CLIENTE, NUMERO, NOME FROM CLIENTES INNER JOIN PESSOAS ON CLIENTES.ID_PESSOA = PESSOAS.ID_PESSOA "
                    StrSql = StrSql & "WHERE "
                    StrSql = StrSql & "CONTENCIOSO = 0"
                Case eTipoEntidade.te_ParteContraria
                    StrSql = "SELECT ID_CLIENTE, NUMERO, NOME FROM CLIENTES INNER JOIN PESSOAS ON CLIENTES.ID_PESSOA = PESSOAS.ID_PESSOA "
                    StrSql = StrSql & "WHERE "
                    StrSql = StrSql & "CONTENCIOSO = 1"
                    ' For example, a ClienteRef of 42 adds "AND ID_PARENT = 42", while 0 returns
                    ' all opposing parties.
                    If FrmClienteRef > 0 Then
                        StrSql = StrSql & " AND ID_PARENT = " & CStr(FrmClienteRef)
                    End If
                Case eTipoEntidade.te_Advogado
                    StrSql = "SELECT ID_ADV, INICIAIS, NOME FROM ADV INNER JOIN PESSOAS ON ADV.ID_PESSOA = PESSOAS.ID_PESSOA WHERE INACTIVO = 0 "
            End Select

            Bases.jdbConnectionString = _ConnectionString
            rBase = Bases.JExecuteSQL(StrSql, True, False)

            ' Bases.ErrorNumber of 0 means the query ran; any other value is shown to the user and
            ' the grid is bound to an empty table.
            If Bases.ErrorNumber = 0 Then 'OPCAO SEM ERRO

                Do While rBase.Read

                    Select Case FrmTipoEntidade
                        Case eTipoEntidade.te_Cliente, eTipoEntidade.te_ParteContraria
                            ' Filtering happens here rather than in SQL, since NOME is passed
                            ' through Get_StringCifra before comparison. The typed text is trimmed
                            ' and upper-cased. If it is empty, InStr returns 1, so every row
                            ' matches and the whole list is shown.
                            If (InStr(UCase(Get_StringCifra(rBase("NOME"))), UCase(Trim(txt2Find.Text)), CompareMethod.Text) > 0) Or (InStr(UCase(Trim(rBase("NUMERO"))), UCase(Trim(txt2Find.Text)), CompareMethod.Text) > 0) Then
                                FResultRow = FDTResultados.NewRow
                                FResultRow("ID") = rBase("ID_CLIENTE")
                                FResultRow("NUMERO") = Trim(rBase("NUMERO"))
                                FResultRow("DESCRICAO") = Get_StringCifra(rBase("NOME"))
                                FDTResultados.Rows.Add(FResultRow)
                            End If
                        Case eTipoEntidade.te_Advogado

                            If (InStr(UCase(Get_StringCifra(rBase("NOME"))), UCase(Trim(txt2Find.Text)), CompareMethod.Text) > 0) Or (InStr(UCase(Trim(rBase("INICIAIS"))), UCase(Trim(txt2Find.Text)), CompareMethod.Text) > 0) Then
                                FResultRow = FDTResultados.NewRow
                                FResultRow("ID") = rBase("ID_ADV")
                                FResultRow("INICIAIS") = Trim(rBase("INICIAIS"))
                                FResultRow("DESCRICAO") = Get_StringCifra(rBase("NOME"))
                                FDTResultados.Rows.Add(FResultRow)
                            End If

                    End Select

                    ' Lets the form process pending messages on each row, so a long read does not
                    ' freeze the window.
                    System.Windows.Forms.Application.DoEvents()

                Loop

                ' Closes the reader once all rows are read; the connection is closed on the next
                ' step on both the success and error paths.
                Call Bases.JEndExecuteSQL(rBase)

            Else
                'OPCAO COM ERRO

                MsgBox("Erro : " & Bases.ErrorNumber & " - " & Bases.ErrorDescription, MsgBoxStyle.Critical, "Atenção")

            End If

            Call Bases.SqlCloseConnection()

            GridFoundRecords.DataSource = FDTResultados
            GridFoundRecords.MultiSelect = False
            GridFoundRecords.AllowDrop = False
            GridFoundRecords.AllowUserToAddRows = False
            GridFoundRecords.AllowUserToDeleteRows = False
            GridFoundRecords.EditMode = DataGridViewEditMode.EditProgrammatically
            GridFoundRecords.RowHeadersBorderStyle = DataGridViewHeaderBorderStyle.None
            GridFoundRecords.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            GridFoundRecords.RowHeadersVisible = False
            ' Column 0 holds the ID, which is needed by OK but hidden from the user; the code
            ' column fits its content and the description fills the remaining width.
            GridFoundRecords.Columns(0).Visible = False
            GridFoundRecords.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            GridFoundRecords.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            GridFoundRecords.AllowUserToResizeRows = False
            GridFoundRecords.StandardTab = True
            GridFoundRecords.Refresh()

        Catch ex As Exception
            Call M_Log.ProcessError("Find_Records", ex.ToString)
        Finally

            ' Only true when an exception left the reader open mid-read; in that case the reader
            ' and then the connection are closed here.
            If rBase IsNot Nothing AndAlso Not rBase.IsClosed Then
                rBase.Close()
                Call Bases.SqlCloseConnection()
            End If

            Bases = Nothing

        End Try

    End Function

    Private Sub frmFindEntidade_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated

        Try

            ' Focus goes to the search box each time the form is activated, so the user can type
            ' at once.
            txt2Find.Focus()

        Catch ex As Exception
            Call M_Log.ProcessError("frmFindEntidade_Activated", ex.ToString)
        End Try

    End Sub

End Class
