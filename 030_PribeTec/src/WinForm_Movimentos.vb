' Lists the e-mails of the logged-in user that are linked to a task or procedural act, filtered by
' direction and by one of two date ranges, and shows them in a grid. The refresh button runs a
' main query into aResult, adds recipients per e-mail, then runs a second pass per record to add
' folder, client and process text. GetDados copies aResult into aLista and FormatGrid loads that
' into Tabela, the grid's source. Both arrays start at index 1, so grid row n maps to aResult(n +
' 1); the row painter and the double-click handler rely on this. The grid can be exported to an
' Excel file or a row's stored .msg opened in Outlook.
Imports System.IO
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Outlook
Imports Microsoft.Office.Tools.Outlook.Extensions
Imports MileVex
Imports MileVex.ValdeRia


Partial Public Class WinForm_Movimentos
    ''' <summary>
    ''' Kept for the form's lifetime and reused on every refresh; FormatGrid adds its columns and
    ''' clears its rows each time.
    ''' </summary>
    Public Tabela As New DataTable("TabelaDados")

    ''' <summary>
    ''' Display rows built by GetDados; slot 0 is never filled, rows run from 1 to the record count.
    ''' </summary>
    Public aLista() As GridLista
    ''' <summary>
    ''' Records built by cmdActualizar_Click, 1-based like aLista; slot 0 comes from ReDim
    ''' aResult(0) and stays empty.
    ''' </summary>
    Public aResult() As Dados_Email

    ''' <summary>
    ''' One grid row as thirteen strings; myColunaN is written to column N of Tabela, so the field
    ''' order must match the column order in FormatGrid.
    ''' </summary>
    Structure GridLista
        Public myColuna0 As String
        Public myColuna1 As String
        Public myColuna2 As String
        Public myColuna3 As String
        Public myColuna4 As String
        Public myColuna5 As String
        Public myColuna6 As String
        Public myColuna7 As String
        Public myColuna8 As String
        Public myColuna9 As String
        Public myColuna10 As String
        Public myColuna11 As String
        Public myColuna12 As String
    End Structure

    ''' <summary>
    ''' One e-mail record, filled in two stages: the main EMAILS/DET query and recipient lookup
    ''' first, then folder, client, opposing party and process in a second pass. Some fields, such
    ''' as myDE, myENVIADO and myBcc_email, are filled but not copied to the grid.
    ''' </summary>
    Structure Dados_Email
        Public myIDEMAIL As Long
        Public myDE As String
        Public myDATA As String
        Public myASSUNTO As String
        Public myCLIENTE As String
        Public myPARTECONTRARIA As String
        Public myPASTA As String
        Public myTAREFA As String
        Public myPROCESSO As String
        Public myACTOPROCESSUAL As String
        Public myIDDET As Long
        Public myTIPO As Integer
        Public myENVIADO As String
        Public myIDCLIENTE As Long
        Public myDESTAREFA As String
        Public myDESACTO As String
        Public myFULLPATH_MSG As String
        Public myDe_email As String
        Public myPara_email As String
        Public myCc_email As String
        Public myBcc_email As String
    End Structure

    ''' <summary>
    ''' Direction filter chosen in cmbTipo: 0 all, 1 sent, 2 received; it picks the ENVIADO
    ''' condition in the main query.
    ''' </summary>
    Public myTipo As Integer


    ''' <summary>
    ''' The Outlook item opened most recently from the grid; each double-click replaces it, and
    ''' myItem_Close closes and releases it.
    ''' </summary>
    Public WithEvents myItem As Outlook.MailItem


    ''' <summary>
    ''' Sets up the form only when a user is logged in; otherwise it shows a message and skips the
    ''' rest.
    ''' </summary>
    Private Sub WinForm_Movimentos_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim myDay As Integer
        ' Format returns a two-digit string that is stored as an Integer, so the leading zero is
        ' lost here and added again when data2 is built.
        myDay = Format(DateAndTime.Day(Now()), "00")
        If ID_UTILIZADOR_CORRENTE = 0 Then
            MsgBox("Por favor, efectue o Login ", MsgBoxStyle.Information)
            Exit Sub
        End If
        Try
            myVersion = " v" & System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Major & "." & System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Minor & "." & System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Build
            lblWho.Text = "MileVex Emails" & myVersion & "- Login [" & Trim(GetLoginUtilizador) & "]"
            lblWho.Refresh()
            ' Builds a "yyyy-MM-01" string and parses it, so the range starts on the first day of
            ' the current month and ends today.
            data1.Value = CDate(Format(DateAndTime.Year(Now()), "0000") & "-" & Format(DateAndTime.Month(Now()), "00") + "-01")
            data2.Value = CDate(Format(DateAndTime.Year(Now()), "0000") & "-" & Format(DateAndTime.Month(Now()), "00") & "-" & myDay)
            CarregaCmbTipo()
            ' Refresh stays disabled until a direction is picked in cmbTipo, so myTipo is set
            ' before any query runs.
            cmdActualizar.Enabled = False
            UltraGrid1.Visible = False
        Catch ex As Exception
            MileVex.ValdeRiaLog.M_Log.ProcessError("WinForm_Movimentos_Load", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        End Try
    End Sub

    ''' <summary>
    ''' Items carry the numeric value that becomes myTipo; the order 0, 1, 2 matches the checks in
    ''' the refresh query.
    ''' </summary>
    Sub CarregaCmbTipo()
        cmbTipo.Items.Clear()
        cmbTipo.Items.Add(New ValueDescriptionPair(0, "Tudo"))
        cmbTipo.Items.Add(New ValueDescriptionPair(1, "Enviado"))
        cmbTipo.Items.Add(New ValueDescriptionPair(2, "Recebido"))
    End Sub

    Private Sub cmbTipo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbTipo.SelectedIndexChanged
        ' Reset first so a cleared selection means "all"; only a real selection enables the
        ' refresh button.
        myTipo = 0
        If Not cmbTipo.SelectedItem Is Nothing Then
            myTipo = CType(cmbTipo.SelectedItem, ValueDescriptionPair).Value
            cmdActualizar.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Copies the first myTotal records of aResult into aLista, mapping fields to grid columns,
    ''' then builds the grid.
    ''' </summary>
    Private Sub GetDados(ByVal myTotal As Long)
        Dim i As Integer
        Try
            ' Preserve keeps earlier entries; size myTotal gives indices 0 to myTotal, and index 0
            ' is left unused to match aResult.
            ReDim Preserve aLista(myTotal)
            For i = 1 To myTotal
                aLista(i).myColuna0 = aResult(i).myDATA
                aLista(i).myColuna1 = aResult(i).myASSUNTO
                aLista(i).myColuna2 = aResult(i).myCLIENTE
                aLista(i).myColuna3 = aResult(i).myPARTECONTRARIA
                aLista(i).myColuna4 = aResult(i).myPASTA
                aLista(i).myColuna5 = aResult(i).myDESTAREFA
                aLista(i).myColuna6 = aResult(i).myPROCESSO
                aLista(i).myColuna7 = aResult(i).myDESACTO
                ' The e-mail id goes to column 8; FormatGrid hides it and skips rows whose value
                ' is empty.
                aLista(i).myColuna8 = CStr(aResult(i).myIDEMAIL)
                aLista(i).myColuna9 = aResult(i).myFULLPATH_MSG
                aLista(i).myColuna10 = aResult(i).myDe_email
                aLista(i).myColuna11 = aResult(i).myPara_email
                aLista(i).myColuna12 = aResult(i).myCc_email
            Next
        Catch ex As Exception
        Finally
            ' Runs in Finally, so the grid is rebuilt and shown even if copying fails partway; the
            ' exception itself is swallowed.
            FormatGrid(myTotal)
            UltraGrid1.Visible = True
        End Try
    End Sub

    ''' <summary>
    ''' Adds the thirteen columns to Tabela, fills one row per aLista entry from 1 to myTotal, binds
    ''' the grid and hides the id and .msg path columns.
    ''' </summary>
    Public Sub FormatGrid(ByVal myTotal As Long)
        Dim myColumnData As New DataColumn("Data", GetType(System.String))

        Dim myColumnAssunto As New DataColumn("Assunto", GetType(System.String))
        Dim myColumnCliente As New DataColumn("Cliente", GetType(System.String))
        Dim myColumnPContraria As New DataColumn("Parte Contrária", GetType(System.String))
        Dim myColumnPasta As New DataColumn("Pasta", GetType(System.String))
        Dim myColumnTarefa As New DataColumn("Tarefa", GetType(System.String))
        Dim myColumnProcesso As New DataColumn("Processo", GetType(System.String))
        Dim myColumnActoPU As New DataColumn("Acto Processual", GetType(System.String))
        Dim myColumnIDEmail As New DataColumn("", GetType(System.String))
        Dim myColumnMSG As New DataColumn("*.msg", GetType(System.String))
        Dim myColumnDe As New DataColumn("De", GetType(System.String))
        Dim myColumnPara As New DataColumn("Para", GetType(System.String))
        Dim myColumnCc As New DataColumn("Cc", GetType(System.String))

        'Para mostrar os dados na grid:
        On Error Resume Next

        ' Under On Error Resume Next, a column Add that throws, for example because the column
        ' already exists from an earlier refresh, is skipped instead of stopping the method.
        Dim myColumns As DataColumnCollection
        Dim i As Integer
        Dim myRow As DataRow
        myColumns = Tabela.Columns
        myColumns.Add(myColumnData)
        myColumns.Add(myColumnAssunto)
        myColumns.Add(myColumnCliente)
        myColumns.Add(myColumnPContraria)
        myColumns.Add(myColumnPasta)
        myColumns.Add(myColumnTarefa)
        myColumns.Add(myColumnProcesso)
        myColumns.Add(myColumnActoPU)
        myColumns.Add(myColumnIDEmail)
        myColumns.Add(myColumnMSG)
        myColumns.Add(myColumnDe)
        myColumns.Add(myColumnPara)
        myColumns.Add(myColumnCc)
        myColumns = Nothing

        ' Rows are cleared on every call so a new refresh does not append to the previous result.
        Tabela.Rows.Clear() 'limpar os dados da tabela

        For i = 1 To CInt(myTotal)
            ' Only entries with an e-mail id in column 8 become rows.
            If CStr(aLista(i).myColuna8) <> "" Then
                myRow = Tabela.NewRow()
                myRow(0) = aLista(i).myColuna0
                myRow(1) = aLista(i).myColuna1
                myRow(2) = aLista(i).myColuna2
                myRow(3) = aLista(i).myColuna3
                myRow(4) = aLista(i).myColuna4
                myRow(5) = aLista(i).myColuna5
                myRow(6) = aLista(i).myColuna6
                myRow(7) = aLista(i).myColuna7
                myRow(8) = aLista(i).myColuna8
                myRow(9) = aLista(i).myColuna9
                myRow(10) = aLista(i).myColuna10
                myRow(11) = aLista(i).myColuna11
                myRow(12) = aLista(i).myColuna12
                Tabela.Rows.Add(myRow)
            End If
        Next

        With UltraGrid1
            ' Binding the DataTable makes the grid create one column per Tabela column in the same
            ' order, which the indices 8 and 9 below depend on.
            .DataSource = Tabela
            .AccessibleRole = System.Windows.Forms.AccessibleRole.Table
            .BackgroundColor = System.Drawing.Color.White
            .BorderStyle = System.Windows.Forms.BorderStyle.None
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToOrderColumns = True
            .ReadOnly = True
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .MultiSelect = False
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
            .AllowUserToResizeColumns = True
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            .AllowUserToResizeRows = False
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            .RowHeadersDefaultCellStyle.BackColor = System.Drawing.Color.Transparent
            .RowsDefaultCellStyle.BackColor = System.Drawing.Color.LightGray
            .AlternatingRowsDefaultCellStyle.BackColor = System.Drawing.Color.White
            ' Columns 8 (e-mail id) and 9 (.msg path) stay in the table but are hidden; the export
            ' copies only visible columns, so they are left out of Excel too.
            .Columns(8).Visible = False
            .Columns(9).Visible = False
        End With

    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        ' OK and Cancel both just dispose the form; nothing is saved.
        Me.Dispose()
    End Sub

    Private Sub cmdCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Rebuilds the result: the main query fills aResult with recipients, a second loop adds
    ''' folder, client and process, then GetDados shows it.
    ''' </summary>
    Private Sub cmdActualizar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdActualizar.Click
        Dim SQLServer As New cSQL
        Dim SQLServer2 As New cSQL
        Dim myRows As Long

        ' Grid columns and binding are removed first so the new data binds fresh.
        UltraGrid1.Columns.Clear() 'limpar os dados da grid
        UltraGrid1.DataSource = Nothing
        UltraGrid1.Refresh()
        myRows = 0

        aResult = Nothing
        ' Leaves a single empty slot 0, so the first record read goes to index 1.
        ReDim aResult(0)

        Dim myDataEmIni As String
        Dim myDataEmFim As String

        Dim sqlDate As New DateTime
        Dim sDate As String
        Dim ano As String
        Dim mes As String
        Dim dia As String

        Dim Param1 As String

        Dim Reader As SqlClient.SqlDataReader
        Dim Reader2 As SqlClient.SqlDataReader

        sqlDate = CDate(data1.Value) 'data
        ano = Format(sqlDate.Year, "0000")
        mes = Format(sqlDate.Month, "00")
        dia = Format(sqlDate.Day, "00")
        ' Start bound as yyyyMMdd plus "000000", the same text format the date columns are
        ' compared against, so the whole first day is included.
        myDataEmIni = ano & mes & dia & "000000"

        sqlDate = Nothing
        ano = ""
        mes = ""
        dia = ""

        sqlDate = CDate(data2.Value) 'data
        ano = Format(sqlDate.Year, "0000")
        mes = Format(sqlDate.Month, "00")
        dia = Format(sqlDate.Day, "00")
        ' End bound uses "235959" so e-mails from any time on the last day are included.
        myDataEmFim = ano & mes & dia & "235959"

        Cursor.Current = Cursors.WaitCursor
        ' DoEvents lets the wait cursor appear before the queries start.
        Application.DoEvents()

        Param1 = ""
        Reader2 = Nothing

        SQLServer.SetSQLServer(Principal.PP.DataSource, Principal.PP.Database, Principal.PP.UserName, Principal.PP.Password, Principal.PP.IntegratedSecurity)
        ' Base query: e-mails of the current user that have a DET record (ID_DET > 0). The
        ' conditions below are appended to it.
        mySQL = "SELECT ID_EMAIL, DE, DE_ENDERECO, ASSUNTO, ENVIADO, TDATA, DET.ID_DET AS D_IDDET, DES, TIPO, FULLPATH_MSG, T4DATAHORA, TDATAclassifica FROM EMAILS INNER JOIN DET ON EMAILS.ID_DET=DET.ID_DET WHERE(EMAILS.ID_DET > 0) AND (ID_UTILIZA=" & ID_UTILIZADOR_CORRENTE & ")"
        ' myTipo 1 keeps sent mail (ENVIADO=1), 2 keeps received (ENVIADO=0), 0 adds no condition.
        If myTipo = 1 Then
            mySQL = mySQL & " AND (EMAILS.ENVIADO=1)"
        ElseIf myTipo = 2 Then
            mySQL = mySQL & " AND (EMAILS.ENVIADO=0)"
        End If
        ' chkData1 filters by the e-mail's own date TDATA. The two boxes exclude each other, so at
        ' most one date filter is applied; with neither checked there is no date filter.
        If chkData1.Checked Then
            mySQL = mySQL & " AND ((EMAILS.TDATA>='" & myDataEmIni & "') AND (EMAILS.TDATA<='" & myDataEmFim & "'))"
        End If
        ' chkData2 filters by classification date: a row matches when either DET.T4DATAHORA or
        ' TDATAclassifica falls inside the range.
        If chkData2.Checked Then
            mySQL = mySQL & " AND (((DET.T4DATAHORA>='" & myDataEmIni & "') AND (DET.T4DATAHORA<='" & myDataEmFim & "')) or ((TDATAclassifica>='" & myDataEmIni & "') AND (emails.TDATAclassifica<='" & myDataEmFim & "')))"
        End If


        ' Errors are read from ErrorDescription instead of an exception; when it is non-empty the
        ' error is logged and no records are read.
        Reader = SQLServer.JExecuteSQL(mySQL, True, False)
        If SQLServer.ErrorDescription <> "" Then
            ValdeRiaLog.M_Log.ProcessError("cmdActualizar_Click WinForm_Movimentos", 0, SQLServer.ErrorDescription, mySQL, True, Trim(GetLoginUtilizador))
        Else
            If IsNothing(Reader) = False Then
                Do While Reader.Read
                    myRows = myRows + 1
                    ' Grows aResult by one per row, so after n rows UBound(aResult) = n and myRows
                    ' = n.
                    ReDim Preserve aResult(myRows)

                    With aResult(myRows)
                        .myIDEMAIL = Reader.Item("ID_EMAIL") 'id email

                        ' When an address exists the sender reads "name (address)", otherwise just
                        ' the name.
                        If Trim(Reader.Item("DE_ENDERECO")) <> "" Then
                            .myDE = Trim(Reader.Item("DE")) & " (" & Trim(Reader.Item("DE_ENDERECO")) & ")"  'De
                        Else
                            .myDE = Trim(Reader.Item("DE")) 'De
                        End If

                        .myASSUNTO = Trim(Reader.Item("ASSUNTO")) 'Assunto
                        ' The shown date follows the active filter: TDATA under chkData1,
                        ' otherwise T4DATAHORA, falling back to TDATAclassifica when T4DATAHORA is
                        ' "0".
                        If chkData1.Checked Then   'Data
                            .myDATA = CStr(Principal.RetornaData(Trim(Reader.Item("TDATA"))))
                        Else
                            If Reader.Item("T4DATAHORA").ToString = "0" Then
                                .myDATA = CStr(Principal.RetornaData(Trim(Reader.Item("TDATAclassifica"))))
                            Else
                                .myDATA = CStr(Principal.RetornaData(Trim(Reader.Item("T4DATAHORA"))))
                            End If
                        End If

                        ' Only ENVIADO = 1 counts as sent; any other value is shown as received.
                        If Reader.Item("ENVIADO") = 1 Then
                            .myENVIADO = "Enviado"
                        Else
                            .myENVIADO = "Recebido"
                        End If

                        .myIDDET = Reader.Item("D_IDDET") 'detalhe do email associado a uma tarefa ou acto processual
                        .myTIPO = Reader.Item("TIPO") 'tipo

                        ' TIPO 1 puts the DES text in the task column and any other value puts it
                        ' in the act column, so one of the two always stays empty.
                        If .myTIPO = 1 Then
                            .myDESTAREFA = Trim(Cifrar(Reader.Item("DES"), False))  'Desc Tarefa
                        Else
                            .myDESACTO = Trim(Cifrar(Reader.Item("DES"), False))  'Desc Acto Processual
                        End If

                        .myFULLPATH_MSG = Trim(Reader.Item("FULLPATH_MSG")) 'full path ficheiro *.msg

                        ' Recipient fields start empty because the concatenation below checks for
                        ' an empty string to decide whether to add the "; " separator.
                        .myDe_email = ""
                        .myPara_email = ""
                        .myCc_email = ""
                        .myBcc_email = ""

                        ' A second connection is opened for each e-mail, because the main reader
                        ' is still open on the first one while its rows are read.
                        SQLServer2.SetSQLServer(Principal.PP.DataSource, Principal.PP.Database, Principal.PP.UserName, Principal.PP.Password, Principal.PP.IntegratedSecurity)
                        Param1 = "select email, ID_tipo from R_CONTACTOSEMAILS where id_email=" & .myIDEMAIL
                        Reader2 = SQLServer2.JExecuteSQL(Param1, True, False)
                        If SQLServer2.ErrorDescription <> "" Then
                            ValdeRiaLog.M_Log.ProcessError("cmdActualizar_Click WinForm_Movimentos", 0, SQLServer2.ErrorDescription, Param1, True, Trim(GetLoginUtilizador))
                        Else
                            If IsNothing(Reader2) = False Then
                                Do While Reader2.Read()
                                    ' ID_tipo picks the recipient role: 1 To, 2 Cc, 3 Bcc, 4 From;
                                    ' other values are ignored.
                                    Select Case CInt(Reader2.Item("ID_tipo"))
                                        Case 1 'ENVIADO PARA
                                            ' Several addresses of one role are joined with "; ",
                                            ' so addresses a and b become "a; b".
                                            If .myPara_email <> "" Then
                                                .myPara_email = .myPara_email & "; " & Trim(Reader2.Item("email"))
                                            Else
                                                .myPara_email = Trim(Reader2.Item("email"))
                                            End If
                                        Case 2 'CC
                                            If .myCc_email <> "" Then
                                                .myCc_email = .myCc_email & "; " & Trim(Reader2.Item("email"))
                                            Else
                                                .myCc_email = Trim(Reader2.Item("email"))
                                            End If
                                        Case 3 'BCC
                                            If .myBcc_email <> "" Then
                                                .myBcc_email = .myBcc_email & "; " & Trim(Reader2.Item("email"))
                                            Else
                                                .myBcc_email = Trim(Reader2.Item("email"))
                                            End If
                                        Case 4 'DE
                                            ' Only one sender is kept; if several rows have
                                            ' ID_tipo 4, the last one read wins.
                                            .myDe_email = Trim(Reader2.Item("email"))
                                    End Select
                                Loop
                                ' The per-e-mail connection is closed only when its reader was
                                ' returned.
                                SQLServer2.SqlCloseConnection()
                            End If
                        End If
                    End With
                Loop
                ' The count shows rows read by the main query.
                lblCount.Text = CStr(myRows) & " Registos"
                lblCount.Refresh()
            Else
                Cursor.Current = Cursors.Default
                MsgBox("Não existem registos.", MsgBoxStyle.Information)
            End If
        End If

        ' The main connection is closed before the second pass, which reopens it once per record.
        SQLServer.SqlCloseConnection()

        ' Covers both a failed query and a query with no rows, since in both cases nothing was
        ' counted.
        If myRows = 0 Then
            Cursor.Current = Cursors.Default
            MsgBox("Não existem registos.", MsgBoxStyle.Information)
            Exit Sub
        End If

        ' Second pass over every record from 1 to UBound(aResult). It reuses myRows as the loop
        ' variable, so after the loop myRows is one past the last index.
        For myRows = 1 To UBound(aResult)
            ' The connection is opened at the start of each iteration and closed at its end.
            SQLServer.SetSQLServer(Principal.PP.DataSource, Principal.PP.Database, Principal.PP.UserName, Principal.PP.Password, Principal.PP.IntegratedSecurity)

            'TIPO TAREFA: Se TIPO=1 vai buscar a pasta
            If aResult(myRows).myTIPO = 1 Then
                ' For tasks, finds the folder and its client through TAREFAS, PASTAS, CLIENTES and
                ' PESSOAS by the record's DET id; tasks without a folder (ID_PASTA 0) return no
                ' row and keep empty folder and client fields.
                mySQL = "SELECT PASTAS.NUMERO AS PA_NUMERO, PASTAS.DES AS PA_DES, ID_PARENT, CLIENTES.ID_CLIENTE AS C_IDCLIENTE, CLIENTES.NUMERO AS C_NUMERO, NOME FROM TAREFAS INNER JOIN PASTAS ON TAREFAS.ID_PASTA=PASTAS.ID_PASTA INNER JOIN CLIENTES ON PASTAS.ID_CLIENTE=CLIENTES.ID_CLIENTE INNER JOIN PESSOAS ON CLIENTES.ID_PESSOA=PESSOAS.ID_PESSOA WHERE (TAREFAS.ID_DET =" & aResult(myRows).myIDDET & ") AND TAREFAS.ID_PASTA>0"
                Reader = SQLServer.JExecuteSQL(mySQL, True, False)
                If SQLServer.ErrorDescription <> "" Then
                    ValdeRiaLog.M_Log.ProcessError("cmdActualizar_Click WinForm_Movimentos", 0, SQLServer.ErrorDescription, mySQL, True, Trim(GetLoginUtilizador))
                Else
                    If IsNothing(Reader) = False Then
                        ' Only the first matching row is used.
                        If Reader.HasRows Then
                            Reader.Read()
                            aResult(myRows).myPASTA = Trim(Reader.Item("PA_NUMERO")) & " - " & Trim(Reader.Item("PA_DES")) 'numero da pasta
                            ' ID_PARENT 0 means the folder's client is the main client. Otherwise
                            ' the client found is stored as the opposing party and the main client
                            ' is fetched by ID_PARENT.
                            If Reader.Item("ID_PARENT") = 0 Then
                                'OK-encontrou o cliente
                                aResult(myRows).myCLIENTE = Trim(Reader.Item("C_NUMERO")) & " - " & Trim(Cifrar(Reader.Item("NOME"), False))
                            Else
                                'Encontrou cliente e Parte Contrário
                                aResult(myRows).myPARTECONTRARIA = Trim(Reader.Item("C_NUMERO")) & " - " & Trim(Cifrar(Reader.Item("NOME"), False))
                                ' The parent client is looked up by id, and its number and NOME,
                                ' passed through Cifrar, become the client text.
                                mySQL = "SELECT CLIENTES.NUMERO AS C_NUMERO, NOME FROM CLIENTES INNER JOIN PESSOAS ON CLIENTES.ID_PESSOA=PESSOAS.ID_PESSOA WHERE (CLIENTES.ID_CLIENTE =" & Reader.Item("ID_PARENT") & ")"
                                Reader = SQLServer.JExecuteSQL(mySQL, True, False)
                                If SQLServer.ErrorDescription <> "" Then
                                    ValdeRiaLog.M_Log.ProcessError("cmdActualizar_Click WinForm_Movimentos", 0, SQLServer.ErrorDescription, mySQL, True, Trim(GetLoginUtilizador))
                                Else
                                    If IsNothing(Reader) = False Then
                                        Reader.Read()
                                        aResult(myRows).myCLIENTE = Trim(Reader.Item("C_NUMERO")) & " - " & Trim(Cifrar(Reader.Item("NOME"), False))
                                        'OK-encontrou o cliente 
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            'TIPO ACTO PROCESSUAL: Vai buscar pasta e processo
            If aResult(myRows).myTIPO = 2 Then
                ' For procedural acts, the same lookup goes through ACTOS and PROC, so it also
                ' yields the process number and description besides folder and client.
                mySQL = "SELECT [PROC].NUMERO AS P_NUMERO, [PROC].DES AS P_DES, PASTAS.NUMERO AS PA_NUMERO, PASTAS.DES AS PA_DES, ID_PARENT, CLIENTES.ID_CLIENTE AS C_IDCLIENTE, CLIENTES.NUMERO AS C_NUMERO, NOME FROM ACTOS INNER JOIN [PROC] ON ACTOS.ID_PROC=[PROC].ID_PROC INNER JOIN PASTAS ON [PROC].ID_PASTA=PASTAS.ID_PASTA INNER JOIN CLIENTES ON PASTAS.ID_CLIENTE=CLIENTES.ID_CLIENTE INNER JOIN PESSOAS ON CLIENTES.ID_PESSOA=PESSOAS.ID_PESSOA WHERE (ACTOS.ID_DET =" & aResult(myRows).myIDDET & ") AND (ACTOS.ID_PROC > 0)"
                Reader = SQLServer.JExecuteSQL(mySQL, True, False)
                If SQLServer.ErrorDescription <> "" Then
                    ValdeRiaLog.M_Log.ProcessError("cmdActualizar_Click WinForm_Movimentos", 0, SQLServer.ErrorDescription, mySQL, True, Trim(GetLoginUtilizador))
                Else
                    If IsNothing(Reader) = False Then
                        If Reader.HasRows Then
                            Reader.Read()
                            ' Process and folder are shown as "number - description".
                            aResult(myRows).myPROCESSO = Trim(Reader.Item("P_NUMERO")) & " - " & Trim(Reader.Item("P_DES"))
                            aResult(myRows).myPASTA = Trim(Reader.Item("PA_NUMERO")) & " - " & Trim(Reader.Item("PA_DES")) 'numero da pasta
                            If Reader.Item("ID_PARENT") = 0 Then
                                'Encontrou o cliente-OK
                                aResult(myRows).myCLIENTE = Trim(Reader.Item("C_NUMERO")) & " - " & Trim(Cifrar(Reader.Item("NOME"), False))
                            Else
                                'Encontrou cliente e Parte Contrário
                                aResult(myRows).myPARTECONTRARIA = Trim(Reader.Item("C_NUMERO")) & " - " & Trim(Cifrar(Reader.Item("NOME"), False))
                                mySQL = "SELECT CLIENTES.NUMERO AS C_NUMERO, NOME FROM CLIENTES INNER JOIN PESSOAS ON CLIENTES.ID_PESSOA=PESSOAS.ID_PESSOA WHERE (CLIENTES.ID_CLIENTE =" & Reader.Item("ID_PARENT") & ")"
                                Reader = SQLServer.JExecuteSQL(mySQL, True, False)
                                If SQLServer.ErrorDescription <> "" Then
                                    ValdeRiaLog.M_Log.ProcessError("cmdActualizar_Click WinForm_Movimentos", 0, SQLServer.ErrorDescription, mySQL, True, Trim(GetLoginUtilizador))
                                Else
                                    If IsNothing(Reader) = False Then
                                        Reader.Read()
                                        aResult(myRows).myCLIENTE = Trim(Reader.Item("C_NUMERO")) & " - " & Trim(Cifrar(Reader.Item("NOME"), False))
                                        'Encontrou o cliente-OK
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' Closes this record's connection before the next iteration opens it again.
            SQLServer.SqlCloseConnection()
        Next
        SQLServer = Nothing
        Reader = Nothing
        mySQL = ""
        Reader2 = Nothing
        Param1 = ""

        Cursor.Current = Cursors.Default
        ' After the loop myRows is UBound + 1, so myRows - 1 is the record count: with 3 records
        ' the loop ends at 4 and GetDados gets 3.
        GetDados((myRows - 1))

    End Sub

    ''' <summary>
    ''' Double-clicking a row header opens that row's stored .msg file in Outlook, when the record
    ''' has a path.
    ''' </summary>
    Private Sub UltraGrid1_RowHeaderMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles UltraGrid1.RowHeaderMouseDoubleClick
        Dim myPath As String = ""
        Dim myRow As Integer

        ' Grid rows start at 0 and aResult at 1, so row 0 reads aResult(1).
        myRow = e.RowIndex + 1

        Try
            If aResult(myRow).myFULLPATH_MSG <> "" Then
                'abre ficheiro *.msg da central
                Dim app As New Outlook.Application
                ' The stored path is relative and is joined to PP.DocPath.
                myPath = PP.DocPath & aResult(myRow).myFULLPATH_MSG
                ' A new mail item is created only to reach the Outlook session, whose
                ' OpenSharedItem loads the .msg file from disk.
                Dim openItem As Outlook.MailItem = CType(app.CreateItem(Outlook.OlItemType.olMailItem), Outlook.MailItem)
                myItem = CType(openItem.Application.Session.OpenSharedItem(myPath), Outlook.MailItem)
                ' Hooks the item's Close event so myItem_Close discards and releases it when the
                ' user closes the window.
                AddHandler CType(myItem, Outlook.ItemEvents_10_Event).Close, AddressOf myItem_Close
                myItem.Display()
            End If
        Catch ex As Exception
            ValdeRiaLog.M_Log.ProcessError("WinForm_Movimentos_UltraGrid1_RowHeaderMouseDoubleClick", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        End Try
    End Sub

    ''' <summary>
    ''' After each row is painted, draws its 1-based number in the row header, plus an Outlook icon
    ''' when the record has a .msg file.
    ''' </summary>
    Private Sub UltraGrid1_RowPostPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowPostPaintEventArgs) Handles UltraGrid1.RowPostPaint
        Try
            Dim strRowNumber As String = (e.RowIndex + 1).ToString
            Dim format As New StringFormat
            ' The text box spans the full row-header width and the row height, at the row's own
            ' position.
            Dim bounds As New Rectangle(e.RowBounds.Left, e.RowBounds.Top, sender.RowHeadersWidth, e.RowBounds.Height)

            e.Graphics.DrawString(strRowNumber, Me.UltraGrid1.Font, SystemBrushes.ControlText, bounds, format)

            ' The row number string is converted to an index here, so header number n reads
            ' aResult(n), matching the 1-based array.
            If aResult(strRowNumber).myFULLPATH_MSG <> "" Then 'adiciona imagem se tem associado um ficheiro *.msg
                ' The bitmap and icon are created anew on every paint of a row with a file.
                Dim myBmp = New Bitmap(System.Drawing.Image.FromHbitmap(My.Resources.outlook_16x16.GetHbitmap))
                Dim myIcon = Icon.FromHandle(myBmp.GetHicon)
                ' The 16x16 icon starts at the middle of the header and is centred vertically: for
                ' a row height of 22 it starts (22 - 16) \ 2 = 3 pixels below the row top.
                e.Graphics.DrawIcon(myIcon, New Rectangle(e.RowBounds.X + UltraGrid1.RowHeadersWidth \ 2, e.RowBounds.Y + (UltraGrid1.Rows(e.RowIndex).Height - 16) \ 2, 16, 16))
            End If
        Catch ex As Exception
            ValdeRiaLog.M_Log.ProcessError("WinForm_Movimentos_UltraGrid1_RowPostPaint", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        End Try
    End Sub

    ''' <summary>
    ''' Runs when the opened Outlook item closes: it closes the item discarding any changes, then
    ''' releases the COM object.
    ''' </summary>
    Private Sub myItem_Close(ByRef Cancel As Boolean)
        Try
            myItem.Close(Outlook.OlInspectorClose.olDiscard)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(myItem)
        Catch ex As Exception
            If Not (myItem Is Nothing) Then
                ' If closing or releasing fails while the item is still referenced, two
                ' collect-and-finalize passes are forced so the runtime wrapper is finalized.
                System.GC.Collect()
                System.GC.WaitForPendingFinalizers()
                System.GC.Collect()
                System.GC.WaitForPendingFinalizers()
            End If
            ValdeRiaLog.M_Log.ProcessError("WinForm_Movimentos_myItem_Close", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        End Try
    End Sub

    Private Sub chkData1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkData1.CheckedChanged
        If chkData1.Checked Then
            ' Checking one date option clears the other, which keeps the refresh query to a single
            ' date filter.
            chkData2.Checked = False
        End If
    End Sub

    Private Sub chkData2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkData2.CheckedChanged
        If chkData2.Checked Then
            ' Same exclusivity from the other side; unchecking a box leaves both off.
            chkData1.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Copies the visible grid columns and all rows into a new workbook with a title block, saves
    ''' it under PP.RemotePath\EXPORTAR and opens it in Excel.
    ''' </summary>
    Private Sub cmdExportar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExportar.Click

        Cursor.Current = Cursors.WaitCursor
        Application.DoEvents()

        'Exportação para o Excel
        If UltraGrid1.Columns.Count = 0 Or UltraGrid1.Rows.Count = 0 Then
            'Não há nada para exportar
            Exit Sub
        End If

        ' Holds a copy of only the visible grid columns, so the hidden id and path columns are
        ' left out.
        Dim data As DataSet = New DataSet
        data.Tables.Add()

        Dim rowID As DataRow
        Dim ci As Integer

        For ci = 0 To UltraGrid1.ColumnCount - 1
            If UltraGrid1.Columns(ci).Visible = True Then
                data.Tables(0).Columns.Add(UltraGrid1.Columns(ci).HeaderText)
            End If
        Next

        ' tabela:

        For cj = 0 To UltraGrid1.RowCount - 1
            rowID = data.Tables(0).NewRow()
            ci = 0
            ' ci counts only visible columns, so values go into the right column of the copy even
            ' when hidden columns sit between them.
            For c = 0 To UltraGrid1.Columns.Count - 1
                If UltraGrid1.Columns(c).Visible = True Then
                    rowID.Item(ci) = UltraGrid1.Rows(cj).Cells(c).Value
                    ci = ci + 1
                End If
            Next
            data.Tables(0).Rows.Add(rowID)
        Next

        'EXPORTAR:
        Dim xlApp As New Excel.Application
        Dim xlWorkBook As Excel.Workbook
        Dim xlWorkSheet As Excel.Worksheet
        xlWorkBook = xlApp.Workbooks.Add
        xlWorkSheet = xlWorkBook.ActiveSheet
        Dim dt As DataTable = data.Tables(0)
        Dim dc As DataColumn
        Dim dr As DataRow
        Dim rowNum As Integer = 0
        Dim LineNumber As Integer = 0
        Dim LineDate As Date = Now
        Dim Format As String = "yyyyMMddHHmmss"
        Dim myTitulo As String = ""
        Dim myTitulo2 As String = ""

        ' The subtitle shows the range as text built from the two date pickers.
        myTitulo = "Entre " & CStr(data1.Value) & " e " & CStr(data2.Value)

        LineNumber = 1
        rowNum = 1
        ' In this code rowNum holds the column number and LineNumber the sheet row, so (1, 1) is
        ' cell A1 and (1, 2) is B1.
        xlWorkSheet.Cells(LineNumber, rowNum) = "Título"
        xlWorkSheet.Range("A" & Trim(Str(LineNumber))).Interior.ColorIndex = 33
        xlWorkSheet.Range("A" & Trim(Str(LineNumber))).Font.Size = 9
        xlWorkSheet.Range("A" & Trim(Str(LineNumber))).Font.Name = "Segoe UI"

        rowNum = 2
        xlWorkSheet.Cells(LineNumber, rowNum) = "Emails Classificados "
        xlWorkSheet.Range("B" & Trim(Str(LineNumber))).Font.Bold = True
        xlWorkSheet.Range("B" & Trim(Str(LineNumber))).Font.Size = 9
        xlWorkSheet.Range("B" & Trim(Str(LineNumber))).Font.Name = "Segoe UI"
        xlWorkSheet.Range("B" & Trim(Str(LineNumber))).HorizontalAlignment = 2
        xlWorkSheet.Range("B" & Trim(Str(LineNumber))).Interior.ColorIndex = 34

        LineNumber = 2
        rowNum = 1
        xlWorkSheet.Cells(LineNumber, rowNum) = "Sub-título"
        xlWorkSheet.Range("A" & Trim(Str(LineNumber))).Interior.ColorIndex = 33
        xlWorkSheet.Range("A" & Trim(Str(LineNumber))).Font.Size = 9
        xlWorkSheet.Range("A" & Trim(Str(LineNumber))).Font.Name = "Segoe UI"

        rowNum = 2
        xlWorkSheet.Cells(LineNumber, rowNum) = myTitulo
        xlWorkSheet.Range("B" & Trim(Str(LineNumber))).Font.Bold = True
        xlWorkSheet.Range("B" & Trim(Str(LineNumber))).Font.Size = 9
        xlWorkSheet.Range("B" & Trim(Str(LineNumber))).Font.Name = "Segoe UI"
        xlWorkSheet.Range("B" & Trim(Str(LineNumber))).HorizontalAlignment = 2
        xlWorkSheet.Range("B" & Trim(Str(LineNumber))).Interior.ColorIndex = 34

        LineNumber = 3
        rowNum = 1
        xlWorkSheet.Cells(LineNumber, rowNum) = "Critérios"
        xlWorkSheet.Range("A" & Trim(Str(LineNumber))).Interior.ColorIndex = 33
        xlWorkSheet.Range("B" & Trim(Str(LineNumber))).Font.Bold = True
        xlWorkSheet.Range("A" & Trim(Str(LineNumber))).Font.Size = 9
        xlWorkSheet.Range("A" & Trim(Str(LineNumber))).Font.Name = "Segoe UI"

        myTitulo2 = ""
        rowNum = 2
        ' The criteria line names the chkData1 date when it is checked, and the classification
        ' date otherwise, including when neither box is checked.
        xlWorkSheet.Cells(LineNumber, rowNum) = IIf(chkData1.Checked, "Por data de Entrada de Email", "Por data de Classificação de Email") & " " & myTitulo2
        xlWorkSheet.Range("B" & Trim(Str(LineNumber))).Font.Size = 9
        xlWorkSheet.Range("B" & Trim(Str(LineNumber))).Font.Name = "Segoe UI"
        xlWorkSheet.Range("B" & Trim(Str(LineNumber))).HorizontalAlignment = 2
        xlWorkSheet.Range("B" & Trim(Str(LineNumber))).Interior.ColorIndex = 34

        ' Header names go on row 5, leaving row 4 empty between the title block and the table.
        LineNumber = 5
        rowNum = 0
        For Each dc In dt.Columns
            rowNum = rowNum + 1
            xlApp.Cells(LineNumber, rowNum) = dc.ColumnName
            xlApp.Cells(LineNumber, rowNum).Font.Name = "Segoe UI"
            xlApp.Cells(LineNumber, rowNum).Font.Bold = True
            xlApp.Cells(LineNumber, rowNum).Font.Size = 9

            xlApp.Cells(LineNumber, rowNum).HorizontalAlignment = 2
            xlApp.Cells(LineNumber, rowNum).Borders.LineStyle = 1
            xlApp.Cells(LineNumber, rowNum).Borders.Weight = 2
        Next

        ' Data starts on row 6, one sheet row per table row, and every cell gets a font and a thin
        ' border.
        For Each dr In dt.Rows
            LineNumber = LineNumber + 1
            rowNum = 0
            For Each dc In dt.Columns
                rowNum = rowNum + 1
                xlApp.Cells(LineNumber, rowNum) = dr(dc.ColumnName)
                xlApp.Cells(LineNumber, rowNum).Font.Name = "Segoe UI"
                xlApp.Cells(LineNumber, rowNum).Font.Size = 9
                xlApp.Cells(LineNumber, rowNum).HorizontalAlignment = 2
                xlApp.Cells(LineNumber, rowNum).Borders.LineStyle = 1
                xlApp.Cells(LineNumber, rowNum).Borders.Weight = 2
            Next
        Next

        ' Auto-fit runs after all values are written so widths match the longest value in each
        ' column.
        xlWorkSheet.Columns.AutoFit()
        xlWorkSheet.Columns.BorderAround(, Excel.XlBorderWeight.xlThin, Excel.XlColorIndex.xlColorIndexAutomatic)
        ' The footer goes three rows below the last data row: with 3 data rows on rows 6 to 8, it
        ' lands on row 11.
        LineNumber = LineNumber + 3
        xlWorkSheet.Cells(LineNumber, 1) = "Produzido por - MileVex Emails" & myVersion
        xlWorkSheet.Range("A" & Trim(Str(LineNumber))).Font.Name = "Segoe UI"
        xlWorkSheet.Range("A" & Trim(Str(LineNumber))).Font.Size = 7
        xlWorkSheet.Range("A" & Trim(Str(LineNumber))).Font.Bold = True

        'seleciona path:
        If Dir(PP.RemotePath & "EXPORTAR\", vbDirectory) = "" Then
            ' The export folder is created on first use.
            MkDir(PP.RemotePath & "EXPORTAR\")
        End If

        ' The name ends with the current time as yyyyMMddHHmmss, so exports made in different
        ' seconds get different files.
        Dim FileName As String = PP.RemotePath & "EXPORTAR\EmailsClassificados_" & LineDate.ToString(Format) & ".xls"
        Try 'verifica se é possível abrir o ficheiro para escrita
            ' Opening and closing the file for writing checks that the path can be written; any
            ' error is ignored.
            File.OpenWrite(FileName).Close()
        Catch ex As Exception
        End Try
        ' The file created by the check above is deleted so SaveAs writes a new file instead of
        ' meeting an existing one.
        If File.Exists(FileName) Then
            File.Delete(FileName)
        End If
        xlWorkBook.SaveAs(FileName)

        ' The saved file is opened again in the same Excel instance, which is then made visible
        ' for the user.
        xlApp.Workbooks.Open(FileName) 'Abre o ficheiro com o Excel
        xlApp.Visible = True
        Cursor.Current = Cursors.Default
    End Sub
End Class
