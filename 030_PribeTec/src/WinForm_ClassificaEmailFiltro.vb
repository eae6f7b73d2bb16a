' Lets the user file the currently selected Outlook message against folders, processes or clients
' found by a free-text search. The search builds a LIKE filter over folder, process and tribunal
' fields, optionally widened by client names matched in GetFilterIdCliente. It reads the joined
' rows into aResultFiltro, copies them to aListaFiltro in GetDadosFiltro, and binds them to the
' grid through TabelaFiltro in FormatGridFiltro. Grid clicks set a task flag or an act flag on the
' matching aResultFiltro entry. cmdClassificar_Click then creates a task or act for each flagged
' row and stores the message, attachments and recipients against it, using the Principal.myItem
' chosen at load by GetEmail2ClassificarFiltro.
Imports MileVex.ValdeRia
Imports MileVex.ValdeRiaLog
Imports System.Data.SqlClient
Imports System.DirectoryServices

Public Class WinForm_ClassificaEmailFiltro

    ''' <summary>
    ''' One search result: the two flags the user toggles in the grid, plus the ids and texts read
    ''' from the query. Index 0 of aResultFiltro is never filled by the search loop, so real rows
    ''' start at 1.
    ''' </summary>
    Public Structure DadosFiltro
        ''' <summary>
        ''' The click handler keeps this and ECriarActo from both being True on one row, and
        ''' cmdClassificar_Click tests this flag first.
        ''' </summary>
        Dim ECriarTarefa As Boolean
        Dim ECriarActo As Boolean
        Dim myIdCliente As Int64
        Dim myIdPasta As Int64
        Dim myIdProc As Int64
        Dim myNrCliente As String
        Dim myNome As String
        Dim myNrPasta As String
        Dim myPastaDes As String
        Dim myNrInternoPasta As String
        Dim myNrContratoPasta As String
        Dim myNrProc As String
        Dim myProcDes As String
        Dim myNrTribunal As String
        Dim myNrContratoProc As String
    End Structure

    ''' <summary>
    ''' String copy of a DadosFiltro row, field for field in the same order. The two Boolean flags
    ''' become the strings produced by VB's Boolean-to-String conversion, and the ids become their
    ''' decimal text.
    ''' </summary>
    Public Structure GridListaFiltro
        Dim myColuna0 As String
        Dim myColuna1 As String
        Dim myColuna2 As String
        Dim myColuna3 As String
        Dim myColuna4 As String
        Dim myColuna5 As String
        Dim myColuna6 As String
        Dim myColuna7 As String
        Dim myColuna8 As String
        Dim myColuna9 As String
        Dim myColuna10 As String
        Dim myColuna11 As String
        Dim myColuna12 As String
        Dim myColuna13 As String
        Dim myColuna14 As String
    End Structure

    ''' <summary>
    ''' Sized to the row count of the last search, so UBound gives that count. Its slot n belongs to
    ''' row n-1 of TabelaFiltro.
    ''' </summary>
    Public aResultFiltro() As DadosFiltro
    ''' <summary>
    ''' Resized with ReDim Preserve to each new total, so it can shrink as well as grow between
    ''' searches.
    ''' </summary>
    Public aListaFiltro() As GridListaFiltro
    ''' <summary>
    ''' Shared by FormatGridFiltro, which fills and binds it, and by the grid click handler, which
    ''' maps a clicked grid row back to its position in this table.
    ''' </summary>
    Public TabelaFiltro As New Data.DataTable("TabelaDadosFiltro")

    ''' <summary>
    ''' Builds a WHERE clause from txtFiltro, runs the joined query, and rebuilds aResultFiltro from
    ''' the rows. It then hands the row count to GetDadosFiltro to refresh the grid, which discards
    ''' any flags set earlier.
    ''' </summary>
    Private Sub cmdSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSearch.Click
        Dim myCSQL As New cSQL
        Dim myCounter As Int64

        Try

            ' DoEvents lets the wait cursor appear before the blocking queries start.
            Cursor.Current = Cursors.WaitCursor
            Application.DoEvents()

            Dim mySearchAll As String = String.Empty
            Dim myWHERE As String = String.Empty
            Dim mySearchItem As String = String.Empty
            Dim myIdClienteFilter As String = String.Empty
            Dim myCLIdFilter As String = String.Empty
            Dim myIdEntidadeFilter As String = String.Empty
            Dim tFIlter As Boolean = False

            mySearchAll = Trim(Me.txtFiltro.Text)
            If mySearchAll = String.Empty Then Exit Sub

            ' Semicolons separate terms, and each term adds its own OR group of eight LIKE tests.
            ' For example, "abc;d e" yields the group for '%abc%' followed by "or" and the group
            ' for '%d%e%'. Empty pieces such as a trailing ";" are dropped by RemoveEmptyEntries.
            If InStr(mySearchAll, ";", CompareMethod.Text) > 0 Then
                Dim mySearch() As String = mySearchAll.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)

                For imySearch As Int32 = 0 To mySearch.Length - 1
                    mySearchItem = mySearch(imySearch)

                    ' Client names are matched on the raw term before it is escaped. Each term
                    ' appends its own client-id condition to its group.
                    If Me.chkClientes.Checked Then myIdClienteFilter = GetFilterIdCliente(mySearchItem)
                    ' Doubling quotes keeps the term inside the SQL string literal. Turning spaces
                    ' into % lets "d e" match a "d" followed anywhere later by an "e".
                    mySearch(imySearch) = Replace(Replace(mySearch(imySearch), "'", "''"), " ", "%")

                    ' Only the first term's group starts without a leading "or".
                    If imySearch = 0 Then
                        myWHERE = myWHERE & " (pastas.numero like '%" & mySearch(imySearch) & "%') or (pastas.des like '%" & mySearch(imySearch) & "%') or " & _
                                  "(pastas_ext.ninterno like '%" & mySearch(imySearch) & "%') or (pastas_ext.nrcontrato like '%" & mySearch(imySearch) & "%') or " & _
                                  "([proc].numero like '%" & mySearch(imySearch) & "%') or ([proc].des like '%" & mySearch(imySearch) & "%') or " & _
                                  "(proctrib.numtrib like '%" & mySearch(imySearch) & "%') or (proctrib.contrato like '%" & mySearch(imySearch) & "%')" & myIdClienteFilter
                    Else
                        myWHERE = myWHERE & " or (pastas.numero like '%" & mySearch(imySearch) & "%') or (pastas.des like '%" & mySearch(imySearch) & "%') or " & _
                                  "(pastas_ext.ninterno like '%" & mySearch(imySearch) & "%') or (pastas_ext.nrcontrato like '%" & mySearch(imySearch) & "%') or " & _
                                  "([proc].numero like '%" & mySearch(imySearch) & "%') or ([proc].des like '%" & mySearch(imySearch) & "%') or " & _
                                  "(proctrib.numtrib like '%" & mySearch(imySearch) & "%') or (proctrib.contrato like '%" & mySearch(imySearch) & "%')" & myIdClienteFilter
                    End If
                Next

            Else
                ' Single-term path: the same eight LIKE tests, built once from the whole input.
                If Me.chkClientes.Checked Then myIdClienteFilter = GetFilterIdCliente(mySearchAll)
                mySearchItem = mySearchAll

                If InStr(mySearchAll, " ", CompareMethod.Text) > 0 Then
                    mySearchAll = Replace(mySearchAll, " ", "%")
                End If
                mySearchAll = Replace(mySearchAll, "'", "''")
                myWHERE = " (pastas.numero like '%" & mySearchAll & "%') or (pastas.des like '%" & mySearchAll & "%') or " & _
                          "(pastas_ext.ninterno like '%" & mySearchAll & "%') or (pastas_ext.nrcontrato like '%" & mySearchAll & "%') or " & _
                          "([proc].numero like '%" & mySearchAll & "%') or ([proc].des like '%" & mySearchAll & "%') or " & _
                          "(proctrib.numtrib like '%" & mySearchAll & "%') or (proctrib.contrato like '%" & mySearchAll & "%')" & myIdClienteFilter
            End If

            ' Points myCSQL at the database using the values passed from Principal.PP.
            ' GetFilterIdCliente makes the same call with its own instance.
            myCSQL.SetSQLServer(Principal.PP.DataSource, Principal.PP.Database, Principal.PP.UserName, Principal.PP.Password, Principal.PP.IntegratedSecurity)

            ' The inner joins keep only clients with a person and at least one folder. The outer
            ' joins keep folders that have no ext, process or tribunal rows, with NULLs in those
            ' fields. A folder with several processes therefore yields one row per process. The
            ' column aliases are the names read back below.
            Principal.mySQL = "select clientes.id_cliente as CLI_IDCLIENTE, clientes.numero AS CLI_NUMERO , pessoas.nome AS CLI_NOME, " & _
                              " pastas.id_pasta AS PAS_IDPASTA, pastas.numero AS PAS_NUMERO, pastas.des AS PAS_DES, pastas_ext.ninterno AS PAS_NINTERNO, " & _
                              "pastas_ext.nrcontrato AS PAS_NRCONTRATO, [proc].id_proc AS PROC_IDPROC, [proc].numero AS PROC_NUMERO, [proc].des AS PROC_DES, " & _
                              "proctrib.numtrib AS PROC_NUMTRIB, proctrib.contrato AS PROC_CONTRATO " & _
                              "from clientes inner join pessoas on clientes.id_pessoa=pessoas.id_pessoa inner join pastas on clientes.ID_CLIENTE = pastas.id_cliente " & _
                              "left outer join pastas_ext on pastas.id_pasta=pastas_ext.id_pasta " & _
                              "left outer join [proc] on pastas.id_pasta=[proc].id_pasta " & _
                              "left outer join proctrib on [proc].id_proc=proctrib.id_proc " & _
                              "where" & myWHERE

            Dim myReader As SqlDataReader = myCSQL.JExecuteSQL(Principal.mySQL, True, False)

            ' cSQL reports failures through ErrorDescription rather than by throwing. tFIlter then
            ' stays False and the grid is left as it was.
            If myCSQL.ErrorDescription <> "" Then
                M_Log.ProcessError("cmdSearch_Click WinForm_ClassificaEmailFiltro", 0, myCSQL.ErrorDescription, Principal.mySQL, True, Trim(Principal.GetLoginUtilizador))

            Else
                If Not IsNothing(myReader) Then
                    ' Set whenever a reader exists, even with zero rows. GetDadosFiltro(0) then
                    ' shows an emptied grid instead of the stale results.
                    tFIlter = True
                    ' Drops the previous results, including their task and act flags.
                    ReDim aResultFiltro(0)
                    Do Until myReader.Read = False
                        myCounter += 1

                        ' Grows the array one slot per row, so each row's index equals myCounter
                        ' (1, 2, 3, ...).
                        ReDim Preserve aResultFiltro(myCounter)
                        With aResultFiltro(myCounter)
                            ' Defaults are set first, so a DBNull column leaves 0 or an empty
                            ' string instead of a stale value.
                            .ECriarTarefa = False
                            .ECriarActo = False
                            .myIdCliente = 0
                            .myIdPasta = 0
                            .myIdProc = 0
                            .myNrCliente = ""
                            .myNome = ""
                            .myNrPasta = ""
                            .myPastaDes = ""
                            .myNrInternoPasta = ""
                            .myNrContratoPasta = ""
                            .myNrProc = ""
                            .myProcDes = ""
                            .myNrTribunal = ""
                            .myNrContratoProc = ""
                            If Not IsDBNull(myReader.Item("CLI_IDCLIENTE")) Then .myIdCliente = myReader.Item("CLI_IDCLIENTE")
                            If Not IsDBNull(myReader.Item("PAS_IDPASTA")) Then .myIdPasta = myReader.Item("PAS_IDPASTA")
                            If Not IsDBNull(myReader.Item("PROC_IDPROC")) Then .myIdProc = myReader.Item("PROC_IDPROC")
                            If Not IsDBNull(myReader.Item("CLI_NUMERO")) Then .myNrCliente = Trim(myReader.Item("CLI_NUMERO"))
                            ' The person name is passed through M_Cifrar.Cifrar with False before
                            ' it is trimmed and shown. GetFilterIdCliente does the same before
                            ' comparing.
                            If Not IsDBNull(myReader.Item("CLI_NOME")) Then .myNome = Trim(M_Cifrar.Cifrar(myReader.Item("CLI_NOME"), False))
                            If Not IsDBNull(myReader.Item("PAS_NUMERO")) Then .myNrPasta = Trim(myReader.Item("PAS_NUMERO"))
                            If Not IsDBNull(myReader.Item("PAS_DES")) Then .myPastaDes = Trim(myReader.Item("PAS_DES"))
                            If Not IsDBNull(myReader.Item("PAS_NINTERNO")) Then .myNrInternoPasta = Trim(myReader.Item("PAS_NINTERNO"))
                            If Not IsDBNull(myReader.Item("PAS_NRCONTRATO")) Then .myNrContratoPasta = Trim(myReader.Item("PAS_NRCONTRATO"))
                            If Not IsDBNull(myReader.Item("PROC_NUMERO")) Then .myNrProc = Trim(myReader.Item("PROC_NUMERO"))
                            If Not IsDBNull(myReader.Item("PROC_DES")) Then .myProcDes = Trim(myReader.Item("PROC_DES"))
                            If Not IsDBNull(myReader.Item("PROC_NUMTRIB")) Then .myNrTribunal = Trim(myReader.Item("PROC_NUMTRIB"))
                            If Not IsDBNull(myReader.Item("PROC_CONTRATO")) Then .myNrContratoProc = Trim(myReader.Item("PROC_CONTRATO"))
                        End With
                    Loop
                Else
                    Cursor.Current = Cursors.Default
                    ' Shown only when no reader came back. A query that returns no rows shows an
                    ' empty grid and no message.
                    MsgBox("Não existem registos.", MsgBoxStyle.Information)

                End If
            End If
            myCSQL.SqlCloseConnection()

            myCSQL = Nothing
            myReader = Nothing
            Principal.mySQL = ""

            Cursor.Current = Cursors.Default
            Application.DoEvents()

            ' The grid is filled only after the connection is closed and the cursor restored.
            If tFIlter Then GetDadosFiltro(myCounter)

        Catch ex As Exception
            M_Log.ProcessError(" WinForm_ClassificaEmailFiltro -> cmdSearch_Click", 0, ex.Message, ex.ToString, True, Trim(Principal.GetLoginUtilizador))
        End Try
    End Sub

    ''' <summary>
    ''' Returns " or Clientes.id_cliente in (…)" listing every client whose name contains the text,
    ''' ready to append to a LIKE group. Matching happens in memory because each stored name must
    ''' first go through M_Cifrar.Cifrar, which the SQL query cannot apply. With no match, an error
    ''' or no reader, it returns "", leaving the WHERE clause unchanged.
    ''' </summary>
    Private Function GetFilterIdCliente(ByVal myString2Compare As String) As String
        GetFilterIdCliente = ""

        Dim myCSQL As New cSQL
        Try

            Dim mySQLEntidades As String = String.Empty
            Dim mysMyString2Compare As String = String.Empty
            Dim mysPartesFilter As String = String.Empty
            Dim myIdClientes As String = ""

            myCSQL.SetSQLServer(Principal.PP.DataSource, Principal.PP.Database, Principal.PP.UserName, Principal.PP.Password, Principal.PP.IntegratedSecurity)

            ' Reads every client with its person name, so cost grows with the whole client table
            ' on each call.
            mySQLEntidades = "select id_cliente, nome from clientes inner join PESSOAS on clientes.ID_PESSOA=PESSOAS.ID_PESSOA"
            Dim myReader As SqlClient.SqlDataReader = myCSQL.JExecuteSQL(mySQLEntidades, True, False)

            If myCSQL.ErrorDescription <> "" Then
                M_Log.ProcessError("GetFilterIdCliente WinForm_ClassificaEmailFiltro", 0, myCSQL.ErrorDescription, mySQLEntidades, True, Trim(Principal.GetLoginUtilizador))

            Else
                If Not IsNothing(myReader) Then
                    Do Until myReader.Read = False
                        If Not IsDBNull(myReader.Item("NOME")) Then
                            mysMyString2Compare = "" : mysMyString2Compare = UCase(M_Cifrar.Cifrar(myReader.Item("NOME"), False))

                            ' Case-insensitive substring test, since both sides are upper-cased
                            ' and Text compare is used. For example, "silva" matches a name "ANA
                            ' SILVA".
                            If InStr(1, mysMyString2Compare, UCase(myString2Compare), CompareMethod.Text) > 0 Then
                                ' Builds a comma list. Matches on ids 3 and 17 give "3,17".
                                If myIdClientes = "" Then
                                    myIdClientes = myReader.Item("ID_CLIENTE")
                                Else
                                    myIdClientes = myIdClientes + "," & myReader.Item("ID_CLIENTE")
                                End If
                            End If
                        End If
                    Loop
                    myCSQL.JEndExecuteSQL(myReader)

                    If myIdClientes <> "" Then
                        ' Because the main WHERE joins everything with OR, this condition only
                        ' widens the match to all folders of those clients.
                        GetFilterIdCliente = " or Clientes.id_cliente in (" & myIdClientes & ")"
                    Else
                        GetFilterIdCliente = ""
                    End If
                End If
            End If
        Catch ex As Exception
            M_Log.ProcessError("WinForm_ClassificaEmailFiltro_GetFilterIdCliente", 0, ex.Message, ex.ToString, True, Trim(Principal.GetLoginUtilizador))
        End Try
    End Function

    ''' <summary>
    ''' Copies rows 1..myTotal of aResultFiltro into aListaFiltro. The Finally block rebuilds and
    ''' shows the grid even if the copy fails partway.
    ''' </summary>
    Private Sub GetDadosFiltro(ByVal myTotal As Int64)
        Try

            ReDim Preserve aListaFiltro(myTotal)
            For myCount As Int32 = 1 To myTotal
                ' Implicit conversion to String. For example, an id of 42 becomes "42".
                aListaFiltro(myCount).myColuna0 = aResultFiltro(myCount).ECriarTarefa
                aListaFiltro(myCount).myColuna1 = aResultFiltro(myCount).ECriarActo
                aListaFiltro(myCount).myColuna2 = aResultFiltro(myCount).myIdCliente
                aListaFiltro(myCount).myColuna3 = aResultFiltro(myCount).myIdPasta
                aListaFiltro(myCount).myColuna4 = aResultFiltro(myCount).myIdProc
                aListaFiltro(myCount).myColuna5 = aResultFiltro(myCount).myNrCliente
                aListaFiltro(myCount).myColuna6 = aResultFiltro(myCount).myNome
                aListaFiltro(myCount).myColuna7 = aResultFiltro(myCount).myNrPasta
                aListaFiltro(myCount).myColuna8 = aResultFiltro(myCount).myPastaDes
                aListaFiltro(myCount).myColuna9 = aResultFiltro(myCount).myNrInternoPasta
                aListaFiltro(myCount).myColuna10 = aResultFiltro(myCount).myNrContratoPasta
                aListaFiltro(myCount).myColuna11 = aResultFiltro(myCount).myNrProc
                aListaFiltro(myCount).myColuna12 = aResultFiltro(myCount).myProcDes
                aListaFiltro(myCount).myColuna13 = aResultFiltro(myCount).myNrTribunal
                aListaFiltro(myCount).myColuna14 = aResultFiltro(myCount).myNrContratoProc
            Next
        Catch ex As Exception
            M_Log.ProcessError("WinForm_ClassificaEmailFiltro_GetDadosFiltro", 0, ex.Message, ex.ToString, True, Trim(Principal.GetLoginUtilizador))
        Finally
            FormatGridFiltro(myTotal)
            Me.UltraGridFiltro.Visible = True
        End Try

    End Sub

    ''' <summary>
    ''' Adds the 15 columns in the order of the GridListaFiltro fields, reloads the rows from
    ''' aListaFiltro, binds TabelaFiltro to the grid and sets its layout. Column positions matter,
    ''' because the click handler reads cells 0, 1 and 4 by index.
    ''' </summary>
    Public Sub FormatGridFiltro(ByVal myTotal As Int64)
        Dim myTField0 As New Data.DataColumn("Tarefa", GetType(Boolean))
        Dim myTField1 As New Data.DataColumn("Acto", GetType(Boolean))
        Dim myTField2 As New Data.DataColumn("IdCliente", GetType(String))
        Dim myTField3 As New Data.DataColumn("IdPasta", GetType(String))
        Dim myTField4 As New Data.DataColumn("IdProc", GetType(String))
        Dim myTField5 As New Data.DataColumn("Nr Cliente", GetType(String))
        Dim myTField6 As New Data.DataColumn("Nome", GetType(String))
        Dim myTField7 As New Data.DataColumn("Nr Pasta", GetType(String))
        Dim myTField8 As New Data.DataColumn("Pasta Descrição", GetType(String))
        Dim myTField9 As New Data.DataColumn("Nr Interno Pasta", GetType(String))
        Dim myTField10 As New Data.DataColumn("Nr Contrato Pasta", GetType(String))
        Dim myTField11 As New Data.DataColumn("Nr Proc", GetType(String))
        Dim myTField12 As New Data.DataColumn("Proc Descrição", GetType(String))
        Dim myTField13 As New Data.DataColumn("Nr Tribunal", GetType(String))
        Dim myTField14 As New Data.DataColumn("Nr Contrato Proc", GetType(String))

        Dim myTRow As Data.DataRow
        Dim myCounter As Int32

        ' On later searches each Add raises because a column of that name already exists. Resume
        ' Next skips those errors, so the schema from the first call is kept and only the rows are
        ' replaced.
        On Error Resume Next

        With TabelaFiltro.Columns
            .Add(myTField0)
            .Add(myTField1)
            .Add(myTField2)
            .Add(myTField3)
            .Add(myTField4)
            .Add(myTField5)
            .Add(myTField6)
            .Add(myTField7)
            .Add(myTField8)
            .Add(myTField9)
            .Add(myTField10)
            .Add(myTField11)
            .Add(myTField12)
            .Add(myTField13)
            .Add(myTField14)
        End With
        ' Removes the rows of the previous search before refilling.
        TabelaFiltro.Rows.Clear()

        ' Starts at 1 to match the array base, so table row n holds array entry n+1.
        For myCounter = 1 To myTotal

            myTRow = TabelaFiltro.NewRow()

            myTRow.Item(0) = aListaFiltro(myCounter).myColuna0
            myTRow.Item(1) = aListaFiltro(myCounter).myColuna1
            myTRow.Item(2) = aListaFiltro(myCounter).myColuna2
            myTRow.Item(3) = aListaFiltro(myCounter).myColuna3
            myTRow.Item(4) = aListaFiltro(myCounter).myColuna4
            myTRow.Item(5) = aListaFiltro(myCounter).myColuna5
            myTRow.Item(6) = aListaFiltro(myCounter).myColuna6
            myTRow.Item(7) = aListaFiltro(myCounter).myColuna7
            myTRow.Item(8) = aListaFiltro(myCounter).myColuna8
            myTRow.Item(9) = aListaFiltro(myCounter).myColuna9
            myTRow.Item(10) = aListaFiltro(myCounter).myColuna10
            myTRow.Item(11) = aListaFiltro(myCounter).myColuna11
            myTRow.Item(12) = aListaFiltro(myCounter).myColuna12
            myTRow.Item(13) = aListaFiltro(myCounter).myColuna13
            myTRow.Item(14) = aListaFiltro(myCounter).myColuna14

            TabelaFiltro.Rows.Add(myTRow)

        Next

        With Me.UltraGridFiltro
            .DataSource = TabelaFiltro
            .AccessibleRole = AccessibleRole.Table
            .BackgroundColor = Color.White
            .BorderStyle = BorderStyle.None
            .Font = New Font("Microsoft Sans Serif", 7)
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToOrderColumns = True
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .MultiSelect = True

            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.DisplayedCells
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            .AllowUserToResizeRows = False
            .RowHeadersVisible = False

            ' The three id columns are hidden but stay in each row. The click handler still reads
            ' IdProc from cell 4.
            .Columns(2).Visible = False
            .Columns(3).Visible = False
            .Columns(4).Visible = False

            .Enabled = True
            .DefaultCellStyle.WrapMode = DataGridViewTriState.True
            ' Freezes each column at its current auto width. The loop reads the width, turns auto
            ' sizing off, then re-applies the width so the column does not jump when auto sizing
            ' stops.
            Dim y As Integer = .Columns.Count - 1
            For myCounter = 0 To y
                Dim Width As Integer = .Columns.Item(myCounter).Width
                .Columns.Item(myCounter).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                .Columns.Item(myCounter).Width = Width
            Next

            ' The two checkbox columns are set narrow after the freeze, so these values win.
            .Columns(0).Width = 60
            .Columns(1).Width = 60

        End With

    End Sub

    ''' <summary>
    ''' Shows the version and login in lblWho, then loads the selected message. Without a current
    ''' user id it stops early and leaves the form empty.
    ''' </summary>
    Private Sub WinForm_ClassificaEmailFiltro_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If Principal.ID_UTILIZADOR_CORRENTE = 0 Then
            MsgBox("Por favor, efectue o Login ", MsgBoxStyle.Information)
            Exit Sub
        End If

        Try
            Principal.myVersion = " v" & Reflection.Assembly.GetExecutingAssembly().GetName().Version.Major & "." & _
                                            Reflection.Assembly.GetExecutingAssembly().GetName().Version.Minor & "." & _
                                            Reflection.Assembly.GetExecutingAssembly().GetName().Version.Build
            Me.lblWho.Text = "MileVex Emails" & Principal.myVersion & "- Login [" & Trim(Principal.GetLoginUtilizador) & "]"
            Me.lblWho.Refresh()

            If Principal.ID_UTILIZADOR_CORRENTE = 0 Then
                MsgBox("Por favor, efectue o Login ", MsgBoxStyle.Information)
                Exit Sub
            End If

            Me.GetEmail2ClassificarFiltro()

        Catch ex As Exception
            M_Log.ProcessError("WinForm_ClassificarEmailFiltro_Load", 0, ex.Message, ex.ToString, True, Trim(Principal.GetLoginUtilizador))
        End Try
    End Sub

    ''' <summary>
    ''' Takes the first selected item in the active Outlook explorer as Principal.myItem. It lets
    ''' Principal.IdentificaEmail fill the message data, shows the subject, and calls CheckEmail_BD
    ''' with the resolved sender. If no message can be taken, it warns the user and closes the form,
    ''' so later handlers can rely on Principal.myItem being set.
    ''' </summary>
    Public Sub GetEmail2ClassificarFiltro()
        Dim myItem As Object
        Dim tOK As Boolean
        Dim myToWho As String

        Try
            tOK = False

            If Not IsNothing(Principal.myApp.ActiveExplorer) Then
                ' Nothing is read when the current folder path is exactly "\\Personal Folders".
                ' The code then falls through to Quit and closes.
                If Principal.myApp.ActiveExplorer.CurrentFolder.FolderPath <> "\\" & "Personal Folders" Then
                    myItem = Principal.myApp.ActiveExplorer.Selection
                    If Not IsNothing(myItem) Then
                        ' An empty selection jumps to Quit, leaving tOK False.
                        If myItem.count = 0 Then GoTo Quit
                        tOK = True
                        ' With more than one item selected, the first item is used.
                        If myItem.count >= 1 Then
                            Principal.myItem = Nothing
                            Principal.myItem = myItem.item(1)
                            Principal.IdentificaEmail(Principal.myItem)
                            txtEmailAssunto.Text = Principal.mySubject
                        End If

                        ' A sender address containing "/CN=" is not an SMTP address, so it is
                        ' replaced by the one GetSenderSMTPAddress resolves.
                        myToWho = "" : myToWho = Principal.myItem.SenderEmailAddress
                        If InStr(myToWho, "/CN=", CompareMethod.Text) > 0 Then myToWho = GetSenderSMTPAddress(Principal.myItem)
                        Principal.CheckEmail_BD(Principal.myDataEmail, Principal.myItem.Subject, myToWho)
                        ' Returning here skips the Quit label and the close below.
                        Exit Sub
                    End If
                End If
            End If

' Reached when there is no active explorer, the folder check fails, the selection is Nothing or it
' is empty.
Quit:       tOK = False

        Catch ex As Exception
            tOK = False
            M_Log.ProcessError("WinForm_ClassificarEmailFiltro_GetEmail2ClassificarFiltro", 0, ex.Message, ex.ToString, True, Trim(Principal.GetLoginUtilizador))
        End Try

        If Not tOK Then
            MsgBox("ATENÇÃO: Para executar a classificação de correio electrónico tem que ter uma mensagem seleccionada.", MsgBoxStyle.Exclamation)
            Me.Close()
            Application.DoEvents()

        End If
    End Sub

    ''' <summary>
    ''' Resolves an SMTP address for the sender of Principal.myItem. It reads the item's Sender, not
    ''' objMsg. The result is "" for senders whose type is not "EX", when no ExchangeUser is
    ''' returned, or when any call throws, since the error is logged and not rethrown.
    ''' </summary>
    Function GetSenderSMTPAddress(ByVal objMsg As Object) As String
        GetSenderSMTPAddress = ""
        Try
            If Principal.myItem.SenderEmailType = "EX" Then
                Dim sender As Microsoft.Office.Interop.Outlook.AddressEntry = Principal.myItem.Sender
                ' Exchange users, local or remote, give PrimarySmtpAddress through their
                ' ExchangeUser object.
                If sender.AddressEntryUserType = Microsoft.Office.Interop.Outlook.OlAddressEntryUserType.olExchangeUserAddressEntry Or _
                    sender.AddressEntryUserType = Microsoft.Office.Interop.Outlook.OlAddressEntryUserType.olExchangeRemoteUserAddressEntry Then
                    Dim exchUser As Microsoft.Office.Interop.Outlook.ExchangeUser = sender.GetExchangeUser
                    If exchUser Is Nothing Then
                        GetSenderSMTPAddress = ""
                    Else
                        GetSenderSMTPAddress = exchUser.PrimarySmtpAddress
                    End If
                Else
                    ' Other entry types are read through PropertyAccessor with the given MAPI
                    ' property tag.
                    GetSenderSMTPAddress = sender.PropertyAccessor.GetProperty( _
                        "http://schemas.microsoft.com/mapi/proptag/0x39FE001E").ToString
                End If
            End If
        Catch ex As Exception
            M_Log.ProcessError("WinForm_ClassificarEmailFiltro_GetSenderSMTPAddress", 0, ex.Message, ex.ToString, True, Trim(Principal.GetLoginUtilizador))
        End Try
    End Function

    ''' <summary>
    ''' Toggles the task flag (column 0) or the act flag (column 1) of a row, in both the grid cell
    ''' and the matching aResultFiltro entry. Switching one flag on switches the other off, so each
    ''' row asks for at most one record.
    ''' </summary>
    Private Sub UltraGridFiltro_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles UltraGridFiltro.CellContentClick
        Dim nrRow As Int32 = 0
        nrRow = e.RowIndex
        ' A header click reports row -1 and is ignored.
        If nrRow < 0 Then Exit Sub
        ' The position comes from the bound DataRow, not from the display index, so sorting the
        ' grid does not break the mapping. For example, if the first displayed row is table row 4,
        ' nrDados is 5.
        Dim nrDados As Int32 = TabelaFiltro.Rows.IndexOf(CType(UltraGridFiltro.Rows(nrRow).DataBoundItem, Data.DataRowView).Row) + 1

        If e.ColumnIndex = 0 Then
            If UltraGridFiltro.Rows(nrRow).Cells(0).Value = True Then
                UltraGridFiltro.Rows(nrRow).Cells(0).Value = False
                ' The data row at position n in TabelaFiltro maps to aResultFiltro(n + 1), because
                ' the array is filled from index 1. The position is taken from the bound row, so
                ' it holds whatever order the grid shows.
                Me.aResultFiltro(nrDados).ECriarTarefa = False
            Else
                ' Turning task on also clears act in both the cell and the array.
                Me.aResultFiltro(nrDados).ECriarTarefa = True
                UltraGridFiltro.Rows(nrRow).Cells(0).Value = True
                UltraGridFiltro.Rows(nrRow).Cells(1).Value = False
                Me.aResultFiltro(nrDados).ECriarActo = False
            End If

        ElseIf e.ColumnIndex = 1 And CLng(Val(UltraGridFiltro.Rows(nrRow).Cells(4).Value.ToString > 0)) Then
            ' The act toggle mirrors the task toggle: turning act on clears the task flag.
            If UltraGridFiltro.Rows(nrRow).Cells(1).Value = True Then
                UltraGridFiltro.Rows(nrRow).Cells(1).Value = False
                Me.aResultFiltro(nrDados).ECriarActo = False
            Else
                Me.aResultFiltro(nrDados).ECriarActo = True
                UltraGridFiltro.Rows(nrRow).Cells(1).Value = True
                UltraGridFiltro.Rows(nrRow).Cells(0).Value = False
                Me.aResultFiltro(nrDados).ECriarTarefa = False
            End If
        Else
            ' Clicks on any other column change nothing and skip the refresh.
            Exit Sub
        End If
        UltraGridFiltro.Refresh()
    End Sub

    ''' <summary>
    ''' Walks aResultFiltro in order. For each flagged row it creates a task (needs a folder id) or
    ''' an act (needs a process id). It then replaces any stored copy of the message with a new one
    ''' linked to that record and saves the .msg, attachments and recipients. Rows before a failure
    ''' stay classified, because the loop stops at the first failure.
    ''' </summary>
    Private Sub cmdClassificar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClassificar.Click
        Try

            ' Disabled for the run so a second click cannot start a parallel pass. Every exit path
            ' below re-enables it.
            cmdClassificar.Enabled = False
            Cursor.Current = Cursors.WaitCursor
            Application.DoEvents()

            Dim myIdTarefaActo As Int64
            Dim myIDEmail As Int64
            Dim myAssunto As String
            Dim myToWho As String


            ' Slot 0 is skipped as it never holds a result. If no search has run, aResultFiltro is
            ' Nothing, UBound raises, and the Catch logs it.
            For x As Int32 = 1 To UBound(aResultFiltro)
                myIdTarefaActo = 0

                ' Read from the textbox on each row, so an edited subject is used for every record
                ' created.
                myAssunto = Trim(txtEmailAssunto.Text)
                ' Task wins when both flags are set. Rows with neither flag jump to NextLine.
                If aResultFiltro(x).ECriarTarefa Then
                    If aResultFiltro(x).myIdPasta > 0 Then
                        If Principal.CriarTAREFA(myAssunto, aResultFiltro(x).myIdPasta, Nothing) > 0 Then
                            myIdTarefaActo = Principal.Det_NewTarefa
                        End If
                    End If
                ElseIf aResultFiltro(x).ECriarActo Then
                    If aResultFiltro(x).myIdProc > 0 Then
                        If Principal.CriarACTO(myAssunto, aResultFiltro(x).myIdProc, Nothing) > 0 Then
                            myIdTarefaActo = Principal.Det_NewActo
                        End If
                    End If
                Else
                    GoTo NextLine
                End If

                ' Zero means no record was created: the id was missing, the create call returned
                ' 0, or no new id was returned. The whole run stops here without a message.
                If myIdTarefaActo = 0 Then
                    cmdClassificar.Enabled = True
                    Cursor.Current = Cursors.Default
                    Exit Sub
                End If
                ' Sender resolution repeats the logic of GetEmail2ClassificarFiltro, using the
                ' same "/CN=" test.
                myToWho = "" : myToWho = Principal.myItem.SenderEmailAddress
                If InStr(myToWho, "/CN=", CompareMethod.Text) > 0 Then myToWho = GetSenderSMTPAddress(Principal.myItem)

                Principal.CheckEmail_BD(Principal.myDataEmail, myAssunto, myToWho)
                ' When CheckEmail_BD sets Principal.tFound, the stored message with this date,
                ' subject and sender is removed before the new insert.
                If Principal.tFound Then Principal.RemoveEmail_BD(Principal.myDataEmail, myAssunto, myToWho)


                myIDEmail = 0
                ' InsereEmail returns the new message id, and 0 is treated as failure.
                myIDEmail = Principal.InsereEmail(Principal.myDataEmail, Principal.myItem.SenderName, myAssunto, myToWho, Principal.myItem.Body, myIdTarefaActo, 0)

                If myIDEmail = 0 Then
                    MsgBox("Ocorreu um erro a mensagem não foi Classsificada.Por favor, tente novamente!", MsgBoxStyle.Information)
                    cmdClassificar.Enabled = True
                    Cursor.Current = Cursors.Default
                    Exit Sub
                End If

                ' Principal.myDataEmail must be 14 digits in yyyyMMddHHmmss form. Any other text
                ' makes ParseExact throw, and the Catch ends the run.
                Principal.SaveMessageAsMsg(myIDEmail, myIdTarefaActo, Date.ParseExact(Principal.myDataEmail, "yyyyMMddHHmmss", Nothing))

                If Principal.myItem.Attachments.Count > 0 Then
                    ' The attachment collection is 1-based, so the loop runs from 1 to Count,
                    ' passing each file name.
                    For x1 As Int32 = 1 To Principal.myItem.Attachments.Count
                        Principal.InsereEmail_Attachs(myIDEmail, myIdTarefaActo, Principal.myItem, Principal.myDataEmail, Principal.myItem.Attachments.Item(x1).FileName.ToString)
                    Next
                End If

                ' Stores the sender address with code 4. The To, Cc and Bcc calls that follow pass
                ' an empty address and rely on Principal's arrays.
                Principal.GravaToCcBcc(myIDEmail, 4, myToWho)

                ' Called only when the array's upper bound is above 1.
                If UBound(Principal.myArrayTo) > 1 Then Principal.GravaToCcBcc(myIDEmail, 1, "")

                'CC
                If UBound(Principal.myArrayCc) > 1 Then Principal.GravaToCcBcc(myIDEmail, 2, "")

                'BCC
                If UBound(Principal.myArrayBcc) > 1 Then Principal.GravaToCcBcc(myIDEmail, 3, "")

' Label for rows skipped because neither flag is set.
NextLine:
            Next
            cmdClassificar.Enabled = True
            Cursor.Current = Cursors.Default
            ' Shown even when no row was flagged and nothing was created.
            MsgBox("Classsificação efectuada com sucesso!", MsgBoxStyle.Information)
            Me.Close()
            Application.DoEvents()
        Catch ex As Exception
            ' On error the form stays open with the button re-enabled, so the user can retry.
            ' Records already created remain.
            M_Log.ProcessError("WinForm_ClassificarEmailFiltro_cmdClassificar_Click", 0, ex.Message, ex.ToString, True, Trim(Principal.GetLoginUtilizador))
            cmdClassificar.Enabled = True
            Cursor.Current = Cursors.Default
            Application.DoEvents()

        End Try
    End Sub

    Private Sub cmdCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        ' Disposes the form directly, without saving anything or checking flags.
        MyBase.Dispose()
    End Sub

End Class
