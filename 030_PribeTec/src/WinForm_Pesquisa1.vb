' Lets the user find a client, contrary party, folder or case and hands the chosen IDs back to the
' window that opened the search. Picking an option in one of three checked lists (chkClientePc,
' chkPastas, chkProcessos) makes that list the active group and loads an XML template. The
' template's SQLSEARCH SELECT, FROM and WHERE nodes become mySearchSQL, a query holding the
' [JSEARCH_TXT] placeholder. cmdPesquisa fills the placeholder with the typed text, reads the rows
' into the 1-based aLista array, and has FormatGrid show them in UltraGrid1. cmdOK maps the
' current grid row back to aLista, sets the module-level myIDCLIENTE, myIDPASTA and myIDPROC, and
' delivers them through EntregaResultado. The calls must come in that order: option, then search,
' then confirm.
Imports System.Xml
Imports MileVex.ValdeRia
Imports MileVex.ValdeRia.Principal
Imports MileVex.ValdeRiaLog

Public Class WinForm_Pesquisa1

#Region " Variaveis "
    ''' <summary>
    ''' One search result row with ten text slots. What each slot holds depends on the active group,
    ''' the saved option index and ECliente. cmdPesquisa fills the slots and FormatGrid reads them
    ''' in the same order, so the two methods must change together.
    ''' </summary>
    Structure GridResult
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
    End Structure
#End Region

#Region " Variaveis Privadas "
    ''' <summary>
    ''' True when the combo's selected item has value 0 ("Clientes") and False for value 1. It picks
    ''' the client or contrary-party template and the matching grid layout.
    ''' </summary>
    Private ECliente As Boolean
    ''' <summary>
    ''' Query built from the chosen XML template, still holding [JSEARCH_TXT]. An empty value means
    ''' no usable option is chosen, and cmdPesquisa then does nothing.
    ''' </summary>
    Private mySearchSQL As String
    ''' <summary>
    ''' Trimmed text of the clicked list item, matched against the option captions in the
    ''' SelectedIndexChanged handlers.
    ''' </summary>
    Private aa As String
    ''' <summary>
    ''' Class-level loop counter shared by several handlers' For loops, so its value after any
    ''' method has no meaning.
    ''' </summary>
    Private i As Integer
    ''' <summary>
    ''' Item index stored by each list's Click handler. FormatGrid and cmdPesquisa branch on it,
    ''' while the SelectedIndexChanged handlers branch on the item text. The item order in each list
    ''' must therefore match the index cases used for the layouts.
    ''' </summary>
    Private GuardaIndiceCli As Integer
    Private GuardaIndicePas As Integer
    Private GuardaIndiceProc As Integer
    ''' <summary>
    ''' Exactly one of these three flags is set by the most recent Click on a list. It decides which
    ''' list's layout, row mapping and OK handling apply.
    ''' </summary>
    Private eGroupClientePC As Boolean
    Private eGroupPastas As Boolean
    Private eGroupProcessos As Boolean
    ''' <summary>
    ''' Set by the SelectedIndexChanged handlers. When True, cmdPesquisa passes the search text
    ''' through M_Cifrar before substitution; eNumber then chooses Cifrar over CifrarMini.
    ''' </summary>
    Private eCampoCifrado As Boolean
    Private eNumber As Boolean
    ''' <summary>
    ''' Windows that may receive the result, registered through the SetForm_* methods. Each one that
    ''' is not Nothing gets the result in EntregaResultado.
    ''' </summary>
    Private myDados As WinForm_ClassificarEmail
    Private myDados1 As WinForm_Task
    Private myDados2 As WinForm_CriaRules
    ''' <summary>
    ''' Value of CLIENTES.CONTENCIOSO for the client of the last folder looked up by GetIDCLIENTE.
    ''' It is 0 when the lookup finds nothing or fails. cmdOK treats 0 as a client and anything else
    ''' as a contrary party.
    ''' </summary>
    Private xContencioso As Integer
#End Region

#Region " Variaveis Publicas "
    ''' <summary>
    ''' Search results indexed from 1. Slot 0 is left empty by cmdPesquisa, so grid row n maps to
    ''' aLista(n + 1).
    ''' </summary>
    Public aLista() As GridResult
#End Region

    ''' <summary>
    ''' Resets the search state and the module-level IDs so that a reused session starts empty.
    ''' </summary>
    Private Sub WinForm_Pesquisa1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ECliente = False
        eGroupClientePC = False
        eGroupPastas = False
        eGroupProcessos = False
        mySearchSQL = ""
        ' These module-level IDs are what the receiving windows read, so they are cleared before
        ' any selection is made.
        myIDCLIENTE = 0
        myIDPASTA = 0
        myIDPROC = 0
        ' Setting SelectedIndex to 0 inside CarregaCmbClientePC raises
        ' cmbClientePC1_SelectedIndexChanged. That handler sets ECliente back to True, overriding
        ' the False assigned just above.
        CarregaCmbClientePC()
        ' Set to True so that cmdOK delivers a result. cmdCancelar sets it back to False.
        Vem_ClassificarEmail = True
        eNumber = False
        ' Builds Major.Minor.Build: version 2.1.305 gives " v2.1.305", and the label then reads
        ' "MileVex Emails v2.1.305- Login [name]".
        myVersion = " v" & Reflection.Assembly.GetExecutingAssembly.GetName.Version.Major & "." & Reflection.Assembly.GetExecutingAssembly.GetName.Version.Minor & "." & Reflection.Assembly.GetExecutingAssembly.GetName.Version.Build
        lblWho.Text = "MileVex Emails" & myVersion & "- Login [" & Trim(GetLoginUtilizador) & "]"
        lblWho.Refresh()
    End Sub

    ''' <summary>
    ''' Stores the caller's window so that cmdOK can send it the result. The three SetForm_* methods
    ''' are independent, and any mix of them may be set.
    ''' </summary>
    Public Sub SetForm_ClassificarEmail(ByRef myForm As WinForm_ClassificarEmail)
        myDados = myForm
    End Sub

    Public Sub SetForm_ClassificarTask(ByRef myForm As WinForm_Task)
        myDados1 = myForm
    End Sub

    Public Sub SetForm_CriaRule(ByRef myForm As WinForm_CriaRules)
        myDados2 = myForm
    End Sub

    ''' <summary>
    ''' Hands the chosen client, folder and case to the window that opened the search: the classify
    ''' window and the task window through their ResultadoPesquisa, the rule window by selecting them
    ''' in its lists.
    ''' </summary>
    Private Sub EntregaResultado(ByVal ECliente As Boolean)
        ' The classify and task windows receive only the ECliente flag. They must read the chosen
        ' IDs themselves from the module-level myIDCLIENTE, myIDPASTA and myIDPROC.
        If Not myDados Is Nothing Then myDados.ResultadoPesquisa(ECliente)
        If Not myDados1 Is Nothing Then myDados1.ResultadoPesquisaTask(ECliente)
        If Not myDados2 Is Nothing Then
            ' Pairs each of the rule window's three combos with the ID it should show, so one loop
            ' selects all three.
            For Each myPar In {New KeyValuePair(Of ComboBox, Long)(myDados2.cmbClientesRule, myIDCLIENTE),
                               New KeyValuePair(Of ComboBox, Long)(myDados2.cmbPastasRule, myIDPASTA),
                               New KeyValuePair(Of ComboBox, Long)(myDados2.cmbProcessosRule, myIDPROC)}
                ' This loop's own Integer i hides the class field i. Exit For leaves only this
                ' inner search, so every combo is still visited. A combo with no item matching its
                ' ID keeps its current selection.
                For i As Integer = 0 To myPar.Key.Items.Count - 1
                    ' Each combo item must be a ValueDescriptionPair; otherwise the CType throws.
                    ' A chosen ID of 0 selects an item whose Value is 0, if one exists.
                    If CType(myPar.Key.Items(i), ValueDescriptionPair).Value = myPar.Value Then myPar.Key.SelectedIndex = i : Exit For
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Fills the selector with two fixed entries. Value 0 means clients and value 1 means contrary
    ''' parties, and cmbClientePC1_SelectedIndexChanged tests for 0.
    ''' </summary>
    Public Sub CarregaCmbClientePC()
        cmbClientePC1.Items.Clear()
        cmbClientePC1.Items.Add(New ValueDescriptionPair(0, "Clientes"))
        cmbClientePC1.Items.Add(New ValueDescriptionPair(1, "Partes Contrárias"))
        ' Moving from -1 after Clear to 0 raises SelectedIndexChanged, which sets ECliente.
        cmbClientePC1.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Switching between clients and contrary parties invalidates the loaded template. The handler
    ''' unchecks every option and empties mySearchSQL, so the user must pick an option again before
    ''' cmdPesquisa will run.
    ''' </summary>
    Private Sub cmbClientePC1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbClientePC1.SelectedIndexChanged
        If CInt(CType(cmbClientePC1.SelectedItem, ValueDescriptionPair).Value) = 0 Then
            ECliente = True
        Else
            ECliente = False
        End If
        ' Unchecks only the client/contrary-party list. The folder and case lists are left as they
        ' are.
        For i = 0 To chkClientePc.Items.Count - 1
            chkClientePc.SetItemCheckState(i, CheckState.Unchecked)
        Next
        mySearchSQL = ""
    End Sub

    ''' <summary>
    ''' Builds a DataTable of string columns whose layout matches what cmdPesquisa stored for the
    ''' active group and option, then binds it to UltraGrid1. Rows come from aLista(1) up to
    ''' aLista(myTotal). For example, a myTotal of 3 yields three rows from aLista(1), aLista(2) and
    ''' aLista(3). If no group flag is set, the table has no columns.
    ''' </summary>
    Private Sub FormatGrid(ByVal myTotal As Long)
        Dim mydata As New DataTable("TabelaDados")
        Dim myRow As DataRow
        Dim i As Integer
        ' Client/contrary-party layouts, chosen by the saved option index and by ECliente. The
        ' column order follows the slot order cmdPesquisa used for the same case.
        If eGroupClientePC = True Then
            'selecionou um dos checkbox's
            Select Case GuardaIndiceCli
                Case 0
                    If ECliente = True Then
                        Dim myIDClienteC As New DataColumn("ID", System.Type.GetType("System.String"))
                        Dim myNumAdvResp As New DataColumn("Adv. Responsável", System.Type.GetType("System.String"))
                        Dim myNomeCliente As New DataColumn("Nome Cliente", System.Type.GetType("System.String"))
                        Dim myNumCliente As New DataColumn("Nº Cliente", System.Type.GetType("System.String"))
                        mydata.Columns.Add(myIDClienteC)
                        mydata.Columns.Add(myNumAdvResp)
                        mydata.Columns.Add(myNomeCliente)
                        mydata.Columns.Add(myNumCliente)
                        mydata.Rows.Clear()
                        For i = 1 To CInt(myTotal)
                            myRow = mydata.NewRow
                            myRow.Item(0) = aLista(i).myColuna0
                            myRow.Item(1) = aLista(i).myColuna1
                            myRow.Item(2) = aLista(i).myColuna2
                            myRow.Item(3) = aLista(i).myColuna3
                            mydata.Rows.Add(myRow)
                        Next i
                    Else
                        Dim myIDClienteC As New DataColumn("ID", System.Type.GetType("System.String"))
                        Dim myNumAdvResp As New DataColumn("Adv. Responsável", System.Type.GetType("System.String"))
                        Dim myNomePC As New DataColumn("Nome PC", System.Type.GetType("System.String"))
                        Dim myNumCliente As New DataColumn("NºCliente", System.Type.GetType("System.String"))
                        Dim myNomeCliente As New DataColumn("Nome Cliente", System.Type.GetType("System.String"))
                        mydata.Columns.Add(myIDClienteC)
                        mydata.Columns.Add(myNumAdvResp)
                        mydata.Columns.Add(myNomePC)
                        mydata.Columns.Add(myNumCliente)
                        mydata.Columns.Add(myNomeCliente)
                        mydata.Rows.Clear()
                        For i = 1 To CInt(myTotal)
                            myRow = mydata.NewRow
                            myRow.Item(0) = aLista(i).myColuna0
                            myRow.Item(1) = aLista(i).myColuna1
                            myRow.Item(2) = aLista(i).myColuna2
                            myRow.Item(3) = aLista(i).myColuna3
                            myRow.Item(4) = aLista(i).myColuna4
                            mydata.Rows.Add(myRow)
                        Next i
                    End If
                ' Indexes 1 and 2 share one layout and one row mapping in cmdPesquisa.
                Case 1, 2
                    If ECliente = True Then
                        Dim myIDClienteC As New DataColumn("ID", System.Type.GetType("System.String"))
                        Dim myNumCliente As New DataColumn("Nº Cliente", System.Type.GetType("System.String"))
                        Dim myNomeCliente As New DataColumn("Nome Cliente", System.Type.GetType("System.String"))
                        mydata.Columns.Add(myIDClienteC)
                        mydata.Columns.Add(myNumCliente)
                        mydata.Columns.Add(myNomeCliente)
                        mydata.Rows.Clear()
                        For i = 1 To CInt(myTotal)
                            myRow = mydata.NewRow
                            myRow.Item(0) = aLista(i).myColuna0
                            myRow.Item(1) = aLista(i).myColuna1
                            myRow.Item(2) = aLista(i).myColuna2
                            mydata.Rows.Add(myRow)
                        Next i
                    Else
                        Dim myIDClienteC As New DataColumn("ID", System.Type.GetType("System.String"))
                        Dim myNumPartesC As New DataColumn("Nº PC", System.Type.GetType("System.String"))
                        Dim myNomePC As New DataColumn("Nome PC", System.Type.GetType("System.String"))
                        Dim myNumCliente As New DataColumn("Nº Cliente", System.Type.GetType("System.String"))
                        Dim myNomeCliente As New DataColumn("Nome Cliente", System.Type.GetType("System.String"))
                        mydata.Columns.Add(myIDClienteC)
                        mydata.Columns.Add(myNumPartesC)
                        mydata.Columns.Add(myNomePC)
                        mydata.Columns.Add(myNumCliente)
                        mydata.Columns.Add(myNomeCliente)
                        mydata.Rows.Clear()
                        For i = 1 To CInt(myTotal)
                            myRow = mydata.NewRow
                            myRow.Item(0) = aLista(i).myColuna0
                            myRow.Item(1) = aLista(i).myColuna1
                            myRow.Item(2) = aLista(i).myColuna2
                            myRow.Item(3) = aLista(i).myColuna3
                            myRow.Item(4) = aLista(i).myColuna4
                            mydata.Rows.Add(myRow)
                        Next i
                    End If
                ' For contrary parties this layout has six columns and copies slots 0 to 5.
                Case 3
                    If ECliente = True Then
                        Dim myIDClienteC As New DataColumn("ID", System.Type.GetType("System.String"))
                        Dim myNumNIF As New DataColumn("NIF", System.Type.GetType("System.String"))
                        Dim myNomeCliente As New DataColumn("Nome Cliente", System.Type.GetType("System.String"))
                        Dim myNumCliente As New DataColumn("Nº Cliente", System.Type.GetType("System.String"))
                        mydata.Columns.Add(myIDClienteC)
                        mydata.Columns.Add(myNumNIF)
                        mydata.Columns.Add(myNomeCliente)
                        mydata.Columns.Add(myNumCliente)
                        mydata.Rows.Clear()
                        For i = 1 To CInt(myTotal)
                            myRow = mydata.NewRow
                            myRow.Item(0) = aLista(i).myColuna0
                            myRow.Item(1) = aLista(i).myColuna1
                            myRow.Item(2) = aLista(i).myColuna2
                            myRow.Item(3) = aLista(i).myColuna3
                            mydata.Rows.Add(myRow)
                        Next i
                    Else
                        Dim myIDClienteC As New DataColumn("ID", System.Type.GetType("System.String"))
                        Dim myNumNIF As New DataColumn("NIF", System.Type.GetType("System.String"))
                        Dim myNumPartesC As New DataColumn("NºPC", System.Type.GetType("System.String"))
                        Dim myNomePC As New DataColumn("Nome PC", System.Type.GetType("System.String"))
                        Dim myNumCliente As New DataColumn("NºCliente", System.Type.GetType("System.String"))
                        Dim myNomeCliente As New DataColumn("Nome Cliente", System.Type.GetType("System.String"))
                        mydata.Columns.Add(myIDClienteC)
                        mydata.Columns.Add(myNumNIF)
                        mydata.Columns.Add(myNumPartesC)
                        mydata.Columns.Add(myNomePC)
                        mydata.Columns.Add(myNumCliente)
                        mydata.Columns.Add(myNomeCliente)
                        mydata.Rows.Clear()
                        For i = 1 To CInt(myTotal)
                            myRow = mydata.NewRow
                            myRow.Item(0) = aLista(i).myColuna0
                            myRow.Item(1) = aLista(i).myColuna1
                            myRow.Item(2) = aLista(i).myColuna2
                            myRow.Item(3) = aLista(i).myColuna3
                            myRow.Item(4) = aLista(i).myColuna4
                            myRow.Item(5) = aLista(i).myColuna5
                            mydata.Rows.Add(myRow)
                        Next i
                    End If
            End Select
        End If
        ' Folder layouts: index 0 shows the responsible lawyer in the second column, and every
        ' other index shows the folder number. Both layouts copy seven slots.
        If eGroupPastas = True Then
            If GuardaIndicePas = 0 Then
                Dim myIDC As New DataColumn("ID", System.Type.GetType("System.String"))
                Dim myNumAdvResp As New DataColumn("Adv. Responsável", System.Type.GetType("System.String"))
                Dim myNomePasta As New DataColumn("Pasta", System.Type.GetType("System.String"))
                Dim myNumPC As New DataColumn("Nº PC", System.Type.GetType("System.String"))
                Dim myNomePC As New DataColumn("Nome PC", System.Type.GetType("System.String"))
                Dim myNumCliente As New DataColumn("NºCliente", System.Type.GetType("System.String"))
                Dim myNomeCliente As New DataColumn("Nome Cliente", System.Type.GetType("System.String"))
                mydata.Columns.Add(myIDC)
                mydata.Columns.Add(myNumAdvResp)
                mydata.Columns.Add(myNomePasta)
                mydata.Columns.Add(myNumPC)
                mydata.Columns.Add(myNomePC)
                mydata.Columns.Add(myNumCliente)
                mydata.Columns.Add(myNomeCliente)
                mydata.Rows.Clear()
                For i = 1 To CInt(myTotal)
                    myRow = mydata.NewRow
                    myRow.Item(0) = aLista(i).myColuna0
                    myRow.Item(1) = aLista(i).myColuna1
                    myRow.Item(2) = aLista(i).myColuna2
                    myRow.Item(3) = aLista(i).myColuna3
                    myRow.Item(4) = aLista(i).myColuna4
                    myRow.Item(5) = aLista(i).myColuna5
                    myRow.Item(6) = aLista(i).myColuna6
                    mydata.Rows.Add(myRow)
                Next i
            Else
                Dim myIDC As New DataColumn("ID", System.Type.GetType("System.String"))
                Dim myNumPasta As New DataColumn("NºPasta", System.Type.GetType("System.String"))
                Dim myNomePasta As New DataColumn("Pasta", System.Type.GetType("System.String"))
                Dim myNumPC As New DataColumn("NºPC", System.Type.GetType("System.String"))
                Dim myNomePC As New DataColumn("Nome PC", System.Type.GetType("System.String"))
                Dim myNumCliente As New DataColumn("NºCliente", System.Type.GetType("System.String"))
                Dim myNomeCliente As New DataColumn("Nome Cliente", System.Type.GetType("System.String"))
                mydata.Columns.Add(myIDC)
                mydata.Columns.Add(myNumPasta)
                mydata.Columns.Add(myNomePasta)
                mydata.Columns.Add(myNumPC)
                mydata.Columns.Add(myNomePC)
                mydata.Columns.Add(myNumCliente)
                mydata.Columns.Add(myNomeCliente)
                mydata.Rows.Clear()
                For i = 1 To CInt(myTotal)
                    myRow = mydata.NewRow
                    myRow.Item(0) = aLista(i).myColuna0
                    myRow.Item(1) = aLista(i).myColuna1
                    myRow.Item(2) = aLista(i).myColuna2
                    myRow.Item(3) = aLista(i).myColuna3
                    myRow.Item(4) = aLista(i).myColuna4
                    myRow.Item(5) = aLista(i).myColuna5
                    myRow.Item(6) = aLista(i).myColuna6
                    mydata.Rows.Add(myRow)
                Next i
            End If
        End If
        ' Case layouts copy all ten slots. The fourth column ("ID_Pasta") holds the slot that
        ' cmdOK reads as the case's folder ID, so the slot's position must not move.
        If eGroupProcessos = True Then
            If GuardaIndiceProc = 0 Then
                Dim myIDC As New DataColumn("ID", System.Type.GetType("System.String"))
                Dim myNumAdvResp As New DataColumn("Adv. Responsável", System.Type.GetType("System.String"))
                Dim myNomeProcesso As New DataColumn("Processo", System.Type.GetType("System.String"))
                Dim myIDPATAProcesso As New DataColumn("ID_Pasta", System.Type.GetType("System.String"))
                Dim myNumPastaP As New DataColumn("Nº Pasta", System.Type.GetType("System.String"))
                Dim myNomePasta As New DataColumn("Pasta", System.Type.GetType("System.String"))
                Dim myNumPC As New DataColumn("NºPC", System.Type.GetType("System.String"))
                Dim myNomePC As New DataColumn("Nome PC", System.Type.GetType("System.String"))
                Dim myNumCliente As New DataColumn("NºCliente", System.Type.GetType("System.String"))
                Dim myNomeCliente As New DataColumn("Nome Cliente", System.Type.GetType("System.String"))
                mydata.Columns.Add(myIDC)
                mydata.Columns.Add(myNumAdvResp)
                mydata.Columns.Add(myNomeProcesso)
                mydata.Columns.Add(myIDPATAProcesso)
                mydata.Columns.Add(myNumPastaP)
                mydata.Columns.Add(myNomePasta)
                mydata.Columns.Add(myNumPC)
                mydata.Columns.Add(myNomePC)
                mydata.Columns.Add(myNumCliente)
                mydata.Columns.Add(myNomeCliente)
                mydata.Rows.Clear()
                For i = 1 To CInt(myTotal)
                    myRow = mydata.NewRow
                    myRow.Item(0) = aLista(i).myColuna0
                    myRow.Item(1) = aLista(i).myColuna1
                    myRow.Item(2) = aLista(i).myColuna2
                    myRow.Item(3) = aLista(i).myColuna3
                    myRow.Item(4) = aLista(i).myColuna4
                    myRow.Item(5) = aLista(i).myColuna5
                    myRow.Item(6) = aLista(i).myColuna6
                    myRow.Item(7) = aLista(i).myColuna7
                    myRow.Item(8) = aLista(i).myColuna8
                    myRow.Item(9) = aLista(i).myColuna9
                    mydata.Rows.Add(myRow)
                Next i
            Else
                Dim myIDC As New DataColumn("ID", System.Type.GetType("System.String"))
                Dim myNumDest As New DataColumn("Nr.Processo", System.Type.GetType("System.String"))
                Dim myNomeProcesso As New DataColumn("Processo", System.Type.GetType("System.String"))
                Dim myIDPATAProcesso As New DataColumn("ID_Pasta", System.Type.GetType("System.String"))
                Dim myNumPastaP As New DataColumn("Nº Pasta", System.Type.GetType("System.String"))
                Dim myNomePasta As New DataColumn("Pasta", System.Type.GetType("System.String"))
                Dim myNumPC As New DataColumn("Nº PC", System.Type.GetType("System.String"))
                Dim myNomePC As New DataColumn("Nome PC", System.Type.GetType("System.String"))
                Dim myNumCliente As New DataColumn("Nº Cliente", System.Type.GetType("System.String"))
                Dim myNomeCliente As New DataColumn("Nome Cliente", System.Type.GetType("System.String"))
                mydata.Columns.Add(myIDC)
                mydata.Columns.Add(myNumDest)
                mydata.Columns.Add(myNomeProcesso)
                mydata.Columns.Add(myIDPATAProcesso)
                mydata.Columns.Add(myNumPastaP)
                mydata.Columns.Add(myNomePasta)
                mydata.Columns.Add(myNumPC)
                mydata.Columns.Add(myNomePC)
                mydata.Columns.Add(myNumCliente)
                mydata.Columns.Add(myNomeCliente)
                mydata.Rows.Clear()
                For i = 1 To CInt(myTotal)
                    myRow = mydata.NewRow
                    myRow.Item(0) = aLista(i).myColuna0
                    myRow.Item(1) = aLista(i).myColuna1
                    myRow.Item(2) = aLista(i).myColuna2
                    myRow.Item(3) = aLista(i).myColuna3
                    myRow.Item(4) = aLista(i).myColuna4
                    myRow.Item(5) = aLista(i).myColuna5
                    myRow.Item(6) = aLista(i).myColuna6
                    myRow.Item(7) = aLista(i).myColuna7
                    myRow.Item(8) = aLista(i).myColuna8
                    myRow.Item(9) = aLista(i).myColuna9
                    mydata.Rows.Add(myRow)
                Next i
            End If
        End If
        ' Binding replaces whatever the grid showed before. Row order in the grid is what cmdOK
        ' relies on to find the matching aLista entry.
        With UltraGrid1
            .DataSource = mydata
            .AccessibleRole = Windows.Forms.AccessibleRole.Table
        End With
    End Sub

    ''' <summary>
    ''' Clicking an option makes the client/contrary-party list the only active group. It stores the
    ''' clicked index, unchecks the other two lists and empties the grid so that no stale rows can
    ''' be confirmed.
    ''' </summary>
    Private Sub chkClientePC_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkClientePc.Click
        ' The sender is read late-bound, so selectedindex is resolved at run time on the list
        ' control.
        GuardaIndiceCli = sender.selectedindex
        Clear_chkPastas()
        Clear_chk_Processos()
        eGroupClientePC = True
        eGroupPastas = False
        eGroupProcessos = False
        UltraGrid1.DataSource = Nothing
        UltraGrid1.Refresh()
    End Sub

    ''' <summary>
    ''' Loads the XML template for the chosen client or contrary-party option and builds mySearchSQL
    ''' from it. The handler resets both text-transform flags first, so each option sets only the
    ''' flags it needs.
    ''' </summary>
    Private Sub chkClientePC_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkClientePc.SelectedIndexChanged
        Dim myXML As New XmlDocument()
        mySearchSQL = ""
        aa = ""
        aa = Trim(sender.text)
        eCampoCifrado = False
        eNumber = False
        ' The handler unchecks every item and then checks only the one at GuardaIndiceCli, so at
        ' most one option appears checked.
        For i = 0 To chkClientePc.Items.Count - 1
            chkClientePc.SetItemCheckState(i, CheckState.Unchecked)
        Next
        For i = 0 To chkClientePc.Items.Count - 1
            If GuardaIndiceCli = i Then
                chkClientePc.SetItemCheckState(i, CheckState.Checked)
                Exit For
            End If
        Next
        Try
            ' An item text that matches no case leaves myXML empty. DocumentElement is then
            ' Nothing, the line that builds mySearchSQL throws, and the error is logged.
            ' mySearchSQL stays empty, so searching does nothing.
            Select Case aa
                Case "Por Adv.Responsável"
                    eCampoCifrado = True
                    If ECliente = True Then
                        myXML.Load(PP.RemotePath & "MODELOS\JSEARCH\CLIENTES_POR_ADVOGADO_RESPONSAVEL.XML")
                    Else
                        myXML.Load(PP.RemotePath & "MODELOS\JSEARCH\PARTES_CONTRARIAS_POR_ADVOGADO_RESPONSAVEL.XML")
                    End If
                Case "Por Nome"
                    eCampoCifrado = True
                    If ECliente = True Then
                        myXML.Load(PP.RemotePath & "MODELOS\JSEARCH\CLIENTES_POR_NOME.XML")
                    Else
                        myXML.Load(PP.RemotePath & "MODELOS\JSEARCH\PARTES_CONTRARIAS_POR_NOME.XML")
                    End If
                Case "Por Número"
                    eCampoCifrado = False
                    If ECliente = True Then
                        myXML.Load(PP.RemotePath & "MODELOS\JSEARCH\CLIENTES_POR_NUMERO.XML")
                    Else
                        myXML.Load(PP.RemotePath & "MODELOS\JSEARCH\PARTES_CONTRARIAS_POR_NUMERO.XML")
                    End If
                Case "Por Nr.Contribuinte"
                    eCampoCifrado = True
                    eNumber = True
                    If ECliente = True Then
                        myXML.Load(PP.RemotePath & "MODELOS\JSEARCH\CLIENTES_POR_NUMERO_CONTRIBUINTE.XML")
                        ' The loaded WHERE is replaced with a fixed condition. CONTENCIOSO=0
                        ' selects clients and CONTENCIOSO=1 selects contrary parties, the same
                        ' values cmdOK checks through xContencioso. [JSEARCH_TXT] is kept so the
                        ' typed text can still be substituted.
                        myXML.DocumentElement.SelectSingleNode("SQLSEARCH/WHERE").InnerText = "CLIENTES.CONTENCIOSO=0 AND PESSOAS.NUMCONT LIKE '[JSEARCH_TXT]%'"
                    Else
                        myXML.Load(PP.RemotePath & "MODELOS\JSEARCH\PARTES_CONTRARIAS_POR_NUMERO_CONTRIBUINTE.XML")
                        myXML.DocumentElement.SelectSingleNode("SQLSEARCH/WHERE").InnerText = "CLIENTES.CONTENCIOSO=1 AND PESSOAS.NUMCONT LIKE '[JSEARCH_TXT]%'"
                    End If
            End Select
            ' The template must provide the SQLSEARCH/SELECT, FROM and WHERE nodes. WHERE must not
            ' be empty, because cmdPesquisa appends " AND ..." after it.
            mySearchSQL = myXML.DocumentElement.SelectSingleNode("SQLSEARCH/SELECT").InnerText & " FROM " & myXML.DocumentElement.SelectSingleNode("SQLSEARCH/FROM").InnerText & " WHERE " & myXML.DocumentElement.SelectSingleNode("SQLSEARCH/WHERE").InnerText
        Catch ex As Exception
            ' A missing template file or node ends up here. The failure is logged, and mySearchSQL
            ' keeps the empty value set above.
            M_Log.ProcessError("chkClientePC_SelectedIndexChanged Winform_Pesquisa", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        Finally
            myXML = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Makes the folder list the only active group. It works the same way as the client list's
    ''' Click handler, with GuardaIndicePas.
    ''' </summary>
    Private Sub chkPastas_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPastas.Click
        GuardaIndicePas = sender.selectedindex
        Clear_chkClientesPC()
        Clear_chk_Processos()
        eGroupClientePC = False
        eGroupPastas = True
        eGroupProcessos = False
        UltraGrid1.DataSource = Nothing
        UltraGrid1.Refresh()
    End Sub

    ''' <summary>
    ''' Loads the folder template for the chosen option. The two number options set eNumber, but
    ''' with eCampoCifrado False the search text is not transformed for them.
    ''' </summary>
    Private Sub chkPastas_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPastas.SelectedIndexChanged
        Dim myXML As New XmlDocument()
        eCampoCifrado = False
        eNumber = False
        mySearchSQL = ""
        aa = ""
        aa = Trim(sender.text)
        For i = 0 To chkPastas.Items.Count - 1
            chkPastas.SetItemCheckState(i, CheckState.Unchecked)
        Next
        For i = 0 To chkPastas.Items.Count - 1
            If GuardaIndicePas = i Then
                chkPastas.SetItemCheckState(i, CheckState.Checked)
                Exit For
            End If
        Next
        Try
            ' Item text that matches no case is handled as in the client handler, so mySearchSQL
            ' stays empty.
            Select Case aa
                Case "Por Adv.Responsável"
                    eCampoCifrado = True
                    myXML.Load(PP.RemotePath & "MODELOS\JSEARCH\PASTAS_POR_ADVOGADO_RESPONSAVEL.XML")
                Case "Por Descrição"
                    eCampoCifrado = False
                    myXML.Load(PP.RemotePath & "MODELOS\JSEARCH\PASTAS_POR_DESCRICAO.XML")
                Case "Por Número"
                    eCampoCifrado = False
                    myXML.Load(PP.RemotePath & "MODELOS\JSEARCH\PASTAS_POR_NUMERO.XML")
                Case "Por Nr.Contrato"
                    eNumber = True
                    eCampoCifrado = False
                    myXML.Load(PP.RemotePath & "MODELOS\JSEARCH\PASTAS_POR_NUMERO_CONTRATO.XML")
                Case "Por Nr.Interno"
                    eNumber = True
                    eCampoCifrado = False
                    myXML.Load(PP.RemotePath & "MODELOS\JSEARCH\PASTAS_POR_NUMERO_INTERNO.XML")
            End Select
            ' The same three-node template rule applies here as for clients.
            mySearchSQL = myXML.DocumentElement.SelectSingleNode("SQLSEARCH/SELECT").InnerText & " FROM " & myXML.DocumentElement.SelectSingleNode("SQLSEARCH/FROM").InnerText & " WHERE " & myXML.DocumentElement.SelectSingleNode("SQLSEARCH/WHERE").InnerText
        Catch ex As Exception
            M_Log.ProcessError("chkPastas_SelectedIndexChanged", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        Finally
            myXML = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Makes the case list the only active group, with GuardaIndiceProc.
    ''' </summary>
    Private Sub chkProcessos_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkProcessos.Click
        GuardaIndiceProc = sender.selectedindex
        Clear_chkClientesPC()
        Clear_chkPastas()
        eGroupClientePC = False
        eGroupPastas = False
        eGroupProcessos = True
        UltraGrid1.DataSource = Nothing
        UltraGrid1.Refresh()
    End Sub

    ''' <summary>
    ''' Loads the case template for the chosen option. Only the responsible-lawyer option sets
    ''' eCampoCifrado.
    ''' </summary>
    Private Sub chkProcessos_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkProcessos.SelectedIndexChanged
        Dim myXML As New XmlDocument()
        eCampoCifrado = False
        eNumber = False
        mySearchSQL = ""
        aa = ""
        aa = Trim(sender.text)
        For i = 0 To chkProcessos.Items.Count - 1
            chkProcessos.SetItemCheckState(i, CheckState.Unchecked)
        Next
        For i = 0 To chkProcessos.Items.Count - 1
            If GuardaIndiceProc = i Then
                chkProcessos.SetItemCheckState(i, CheckState.Checked)
                Exit For
            End If
        Next
        Try
            Select Case aa
                Case "Por Adv.Responsável"
                    eCampoCifrado = True
                    myXML.Load(PP.RemotePath & "MODELOS\JSEARCH\PROCESSOS_POR_ADVOGADO_RESPONSAVEL.XML")
                Case "Por Descrição"
                    eCampoCifrado = False
                    myXML.Load(PP.RemotePath & "MODELOS\JSEARCH\PROCESSOS_POR_DESCRICAO.XML")
                Case "Por Número"
                    eCampoCifrado = False
                    myXML.Load(PP.RemotePath & "MODELOS\JSEARCH\PROCESSOS_POR_NUMERO.XML")
                Case "Por Nr.Contrato"
                    eNumber = True
                    eCampoCifrado = False
                    myXML.Load(PP.RemotePath & "MODELOS\JSEARCH\PROCESSOS_POR_NUMERO_CONTRATO.XML")
                ' This option leaves eNumber False, which has no effect because eCampoCifrado is
                ' also False.
                Case "Por Nr.Tribunal"
                    eCampoCifrado = False
                    myXML.Load(PP.RemotePath & "MODELOS\JSEARCH\PROCESSOS_POR_NUMERO_TRIBUNAL.XML")
            End Select
            ' The same three-node template rule applies here as for clients.
            mySearchSQL = myXML.DocumentElement.SelectSingleNode("SQLSEARCH/SELECT").InnerText & " FROM " & myXML.DocumentElement.SelectSingleNode("SQLSEARCH/FROM").InnerText & " WHERE " & myXML.DocumentElement.SelectSingleNode("SQLSEARCH/WHERE").InnerText
        Catch ex As Exception
            M_Log.ProcessError("chkProcessos_SelectedIndexChanged", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        Finally
            myXML = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Unchecks every item of one list. The Click handlers use these helpers to keep a single group
    ''' active.
    ''' </summary>
    Private Sub Clear_chkClientesPC()
        For i = 0 To chkClientePc.Items.Count - 1
            chkClientePc.SetItemCheckState(i, CheckState.Unchecked)
        Next
        chkClientePc.Refresh()
    End Sub

    Private Sub Clear_chkPastas()
        For i = 0 To chkPastas.Items.Count - 1
            chkPastas.SetItemCheckState(i, CheckState.Unchecked)
        Next
        chkPastas.Refresh()
    End Sub

    Private Sub Clear_chk_Processos()
        For i = 0 To chkProcessos.Items.Count - 1
            chkProcessos.SetItemCheckState(i, CheckState.Unchecked)
        Next
        chkProcessos.Refresh()
    End Sub

    ''' <summary>
    ''' Returns the ID of the client that owns folder xIDPASTA, read from the first row of a
    ''' CLIENTES/PASTAS join. As a side effect it stores that client's CONTENCIOSO in xContencioso.
    ''' </summary>
    Private Function GetIDCLIENTE(ByVal xIDPASTA As Long) As Long
        Dim mySQLQuery As String
        Dim mySQL As New cSQL
        Dim mySqlDR As SqlClient.SqlDataReader = Nothing
        Dim myReturnID As Long
        mySQLQuery = ""
        myReturnID = 0
        ' Reset before the query, so any failure or empty result leaves xContencioso at 0, which
        ' cmdOK treats as a client.
        xContencioso = 0
        Try
            mySQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            mySQLQuery = "SELECT CLIENTES.ID_CLIENTE AS CLI_IDCLIENTE, CLIENTES.CONTENCIOSO AS CLI_CONTENCIOSO "
            ' xIDPASTA is a Long and is concatenated as a number, so no quoting is needed.
            mySQLQuery = mySQLQuery & "FROM CLIENTES INNER JOIN PASTAS ON CLIENTES.ID_CLIENTE=PASTAS.ID_CLIENTE WHERE PASTAS.ID_PASTA=" & xIDPASTA
            mySqlDR = mySQL.JExecuteSQL(mySQLQuery, True, False)
            ' cSQL reports query errors through ErrorDescription rather than by throwing. An error
            ' is logged with the query text, and the method returns 0.
            If mySQL.ErrorDescription <> "" Then
                M_Log.ProcessError("GetIDCLIENTE WinForm_Pesquisa", 0, mySQL.ErrorDescription, mySQLQuery, True, Trim(GetLoginUtilizador))
            Else
                If Not IsNothing(mySqlDR) Then
                    ' Only the first row is used. If there is no row, Read returns False and
                    ' reading a field throws. The Catch then logs the error, and the method
                    ' returns 0.
                    mySqlDR.Read()
                    myReturnID = CLng(mySqlDR("CLI_IDCLIENTE"))
                    xContencioso = CInt(mySqlDR("CLI_CONTENCIOSO"))
                End If
            End If
        Catch ex As Exception
            M_Log.ProcessError("GetIDCLIENTE", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        Finally
            ' Runs on every path so that the reader is handed back to cSQL even after an error.
            mySQL.JEndExecuteSQL(mySqlDR)
            mySQL = Nothing
            mySqlDR = Nothing
        End Try
        Return myReturnID
    End Function

    ''' <summary>
    ''' Turns the current grid row into IDs and hands them to the opener. The form is disposed
    ''' whether or not this succeeds.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Cursor = Cursors.WaitCursor
        Application.DoEvents()
        Dim myIndice As Integer
        Try
            ' Grid row n maps to aLista(n + 1) because aLista starts at 1. For example, the first
            ' row (index 0) uses aLista(1). With no current row, the access throws and the error
            ' is logged.
            If UltraGrid1.CurrentRow.Index >= 0 Then
                myIndice = 0
                myIndice = UltraGrid1.CurrentRow.Index
                myIndice = myIndice + 1
            End If
            If eGroupClientePC = True Then
                ' Val parses the leading number of the ID text, so an empty slot gives 0.
                myIDCLIENTE = CType(Val(aLista(myIndice).myColuna0), Long)
                ' The result goes to the window that opened the search (SetForm_*).
                If Vem_ClassificarEmail = True Then
                    EntregaResultado(ECliente)
                End If
            End If
            ' A folder result carries no client, so the owning client is looked up. CONTENCIOSO of
            ' that client then decides whether the result is delivered as a client or as a
            ' contrary party.
            If eGroupPastas = True Then
                myIDPASTA = CType(Val(aLista(myIndice).myColuna0), Long)
                myIDCLIENTE = GetIDCLIENTE(myIDPASTA)
                If Vem_ClassificarEmail = True Then
                    If xContencioso = 0 Then
                        'Tem de ser Cliente
                        EntregaResultado(True)
                    Else
                        'Tem de ser PC
                        EntregaResultado(False)
                    End If
                End If
            End If
            If eGroupProcessos = True Then
                myIDPROC = CType(Val(aLista(myIndice).myColuna0), Long)
                ' Slot 3 holds the folder ID for case results, as shown in the grid's "ID_Pasta"
                ' column.
                myIDPASTA = CType(Val(aLista(myIndice).myColuna3), Long)
                myIDCLIENTE = GetIDCLIENTE(myIDPASTA)
                If Vem_ClassificarEmail = True Then
                    If xContencioso = 0 Then
                        'Tem de ser Cliente
                        EntregaResultado(True)
                    Else
                        'Tem de ser PC
                        EntregaResultado(False)
                    End If
                End If
            End If
        Catch ex As Exception
            ' Errors are logged, and execution then falls through to dispose the form, so the IDs
            ' set before the failure stay in the module-level variables.
            Cursor = Cursors.Arrow
            M_Log.ProcessError("UltraButton1_Click WinForm_Pesquisa", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        End Try
        Cursor = Cursors.Arrow
        ' Disposes the form directly, so a caller waiting for a dialog result gets none. The
        ' caller reads the module-level IDs or has already received them through EntregaResultado.
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Clears the shared IDs and both origin flags so that the calling windows see no selection.
    ''' </summary>
    Private Sub cmdCancelar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        myIDCLIENTE = 0
        myIDPASTA = 0
        myIDPROC = 0
        Vem_ClassificarEmail = False
        Vem_Task = False
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Runs the prepared query with the typed text and loads the rows into aLista, then formats the
    ''' grid. The search does nothing when the text is blank or no option has produced mySearchSQL.
    ''' </summary>
    Private Sub cmdPesquisa_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPesquisa.Click
        Dim mySQL As New cSQL
        Dim mySQLResult As SqlClient.SqlDataReader
        UltraGrid1.DataSource = Nothing
        UltraGrid1.Refresh()
        ' Empties earlier results. Slot 0 is created here and never filled.
        ReDim aLista(0)
        Dim myIndice As Long
        myIndice = 0
        Dim xnTxt As String
        xnTxt = ""
        xnTxt = Trim(txtPesquisa.Text)
        If xnTxt = "" Then
            Exit Sub
        End If
        If mySearchSQL = "" Then
            Exit Sub
        End If
        ' Options whose stored column is passed through M_Cifrar get the same transform on the
        ' search text. myLeft is then given the length minus 2, so two characters come off the
        ' transformed text before it goes into the LIKE pattern.
        If eCampoCifrado = True Then
            If eNumber = True Then
                'Número
                xnTxt = M_Cifrar.Cifrar(xnTxt, False)
            Else
                'Texto
                xnTxt = M_Cifrar.CifrarMini(xnTxt, False)
            End If
            xnTxt = myLeft(xnTxt, Len(xnTxt) - 2)
        End If
        ' Single quotes are doubled so that the text stays inside the template's quoted literal.
        ' For example, O'Neil becomes O''Neil.
        xnTxt = Replace(xnTxt, "'", "''")
        ' The text is substituted into a copy, so mySearchSQL keeps [JSEARCH_TXT] for the next
        ' search with the same option.
        Dim myQuery As String
        myQuery = Replace(mySearchSQL, "[JSEARCH_TXT]", xnTxt)
        ' Appended after the template's WHERE. The template's FROM must therefore include a
        ' HISTORIC table, and its WHERE must be a complete condition.
        myQuery = myQuery & " AND HISTORIC.ID_HISTOR IS NULL"
        Cursor = Cursors.WaitCursor
        Application.DoEvents()
        Try
        mySQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
        ' The query runs through cSQL, which reports errors through ErrorDescription; those are
        ' logged together with the full query.
        mySQLResult = mySQL.JExecuteSQL(myQuery, True, False)
        If mySQL.ErrorDescription <> "" Then
            M_Log.ProcessError("cmdPesquisa_Click WinForm_Pesquisa", 0, mySQL.ErrorDescription, myQuery, True, Trim(GetLoginUtilizador))
        Else
            ' A reader that is Nothing leads to the "no records" message. A reader that returns no
            ' rows ends with myIndice 0 and a disabled OK button, without any message.
            If Not IsNothing(mySQLResult) Then
                'aqui carrego a minha grid
                Do While mySQLResult.Read
                    ' The array grows by one slot per row, so the number of results equals the
                    ' highest index.
                    myIndice = myIndice + 1
                    ReDim Preserve aLista(myIndice)
                    ' Every slot starts empty, so columns a layout does not use, or DBNull values
                    ' that are skipped, appear as empty text.
                    aLista(myIndice).myColuna0 = ""
                    aLista(myIndice).myColuna1 = ""
                    aLista(myIndice).myColuna2 = ""
                    aLista(myIndice).myColuna3 = ""
                    aLista(myIndice).myColuna4 = ""
                    aLista(myIndice).myColuna5 = ""
                    aLista(myIndice).myColuna6 = ""
                    aLista(myIndice).myColuna7 = ""
                    aLista(myIndice).myColuna8 = ""
                    aLista(myIndice).myColuna9 = ""
                    ' The row mapping per group and option mirrors FormatGrid's column order.
                    ' Values read through M_Cifrar.Cifrar correspond to the options whose search
                    ' text is transformed above. Only the columns tested with IsDBNull may be
                    ' null; a null in any other column fails the Trim and ends the loop in the
                    ' Catch.
                    If eGroupClientePC = True Then
                        Select Case GuardaIndiceCli
                        Case 0
                            If ECliente = True Then
                                aLista(myIndice).myColuna0 = mySQLResult("JSEARCH_ID")
                                aLista(myIndice).myColuna1 = Trim(M_Cifrar.Cifrar(mySQLResult("JSEARCH_COLUMN"), False))
                                aLista(myIndice).myColuna2 = Trim(M_Cifrar.Cifrar(mySQLResult("JSEARCH_DESC"), False))
                                aLista(myIndice).myColuna3 = Trim(mySQLResult("JSEARCH_COLUMN01"))
                            Else
                                aLista(myIndice).myColuna0 = mySQLResult("JSEARCH_ID")
                                aLista(myIndice).myColuna1 = Trim(M_Cifrar.Cifrar(mySQLResult("JSEARCH_COLUMN"), False))
                                aLista(myIndice).myColuna2 = Trim(M_Cifrar.Cifrar(mySQLResult("JSEARCH_DESC"), False))
                                If Not IsDBNull(mySQLResult("JSEARCH_COLUMN01")) Then
                                    aLista(myIndice).myColuna3 = Trim(mySQLResult("JSEARCH_COLUMN01"))
                                End If
                                If Not IsDBNull(mySQLResult("JSEARCH_COLUMN02")) Then
                                    aLista(myIndice).myColuna4 = Trim(M_Cifrar.Cifrar(mySQLResult("JSEARCH_COLUMN02"), False))
                                End If
                            End If
                        Case 1, 2
                            If ECliente = True Then
                                aLista(myIndice).myColuna0 = mySQLResult("JSEARCH_ID")
                                aLista(myIndice).myColuna1 = Trim(mySQLResult("JSEARCH_COLUMN"))
                                aLista(myIndice).myColuna2 = Trim(M_Cifrar.Cifrar(mySQLResult("JSEARCH_DESC"), False))
                            Else
                                aLista(myIndice).myColuna0 = mySQLResult("JSEARCH_ID")
                                aLista(myIndice).myColuna1 = Trim(mySQLResult("JSEARCH_COLUMN"))
                                aLista(myIndice).myColuna2 = Trim(M_Cifrar.Cifrar(mySQLResult("JSEARCH_DESC"), False))
                                If Not IsDBNull(mySQLResult("JSEARCH_COLUMN01")) Then
                                    aLista(myIndice).myColuna3 = Trim(mySQLResult("JSEARCH_COLUMN01"))
                                End If
                                If Not IsDBNull(mySQLResult("JSEARCH_COLUMN02")) Then
                                    aLista(myIndice).myColuna4 = Trim(M_Cifrar.Cifrar(mySQLResult("JSEARCH_COLUMN02"), False))
                                End If
                            End If
                        Case 3
                            If ECliente = True Then
                                aLista(myIndice).myColuna0 = mySQLResult("JSEARCH_ID")
                                aLista(myIndice).myColuna1 = Trim(M_Cifrar.Cifrar(mySQLResult("JSEARCH_COLUMN"), False))
                                aLista(myIndice).myColuna2 = Trim(M_Cifrar.Cifrar(mySQLResult("JSEARCH_DESC"), False))
                                aLista(myIndice).myColuna3 = Trim(mySQLResult("JSEARCH_COLUMN01"))
                            Else
                                aLista(myIndice).myColuna0 = mySQLResult("JSEARCH_ID")
                                aLista(myIndice).myColuna1 = Trim(M_Cifrar.Cifrar(mySQLResult("JSEARCH_COLUMN"), False))
                                ' For contrary parties the contrary-party number goes in slot 2
                                ' and the name in slot 3, matching FormatGrid's NIF, NºPC, Nome PC
                                ' order after the ID.
                                aLista(myIndice).myColuna2 = Trim(mySQLResult("JSEARCH_COLUMN03"))
                                aLista(myIndice).myColuna3 = Trim(M_Cifrar.Cifrar(mySQLResult("JSEARCH_DESC"), False))
                                aLista(myIndice).myColuna6 = mySQLResult("JSEARCH_COLUMN06")
                                If Not IsDBNull(mySQLResult("JSEARCH_COLUMN01")) Then
                                    aLista(myIndice).myColuna4 = Trim(mySQLResult("JSEARCH_COLUMN01"))
                                End If
                                If Not IsDBNull(mySQLResult("JSEARCH_COLUMN02")) Then
                                    aLista(myIndice).myColuna5 = Trim(M_Cifrar.Cifrar(mySQLResult("JSEARCH_COLUMN02"), False))
                                End If
                            End If
                        End Select
                    End If
                    ' Both folder layouts read the same result columns. Only the second grid
                    ' column differs: the lawyer column goes through M_Cifrar.Cifrar, and the
                    ' number column is used as it is.
                    If eGroupPastas = True Then
                        If GuardaIndicePas = 0 Then
                            aLista(myIndice).myColuna0 = mySQLResult("JSEARCH_ID")
                            aLista(myIndice).myColuna1 = Trim(M_Cifrar.Cifrar(mySQLResult("JSEARCH_COLUMN"), False))
                            aLista(myIndice).myColuna2 = Trim(mySQLResult("JSEARCH_DESC"))
                            aLista(myIndice).myColuna3 = Trim(mySQLResult("JSEARCH_COLUMN01"))
                            aLista(myIndice).myColuna4 = Trim(M_Cifrar.Cifrar(mySQLResult("JSEARCH_COLUMN02"), False))
                            If Not IsDBNull(mySQLResult("JSEARCH_COLUMN03")) Then
                                aLista(myIndice).myColuna5 = Trim(mySQLResult("JSEARCH_COLUMN03"))
                            End If
                            If Not IsDBNull(mySQLResult("JSEARCH_COLUMN04")) Then
                                aLista(myIndice).myColuna6 = Trim(M_Cifrar.Cifrar(mySQLResult("JSEARCH_COLUMN04"), False))
                            End If
                        Else
                            aLista(myIndice).myColuna0 = mySQLResult("JSEARCH_ID")
                            aLista(myIndice).myColuna1 = Trim(mySQLResult("JSEARCH_COLUMN"))
                            aLista(myIndice).myColuna2 = Trim(mySQLResult("JSEARCH_DESC"))
                            aLista(myIndice).myColuna3 = Trim(mySQLResult("JSEARCH_COLUMN01"))
                            aLista(myIndice).myColuna4 = Trim(M_Cifrar.Cifrar(mySQLResult("JSEARCH_COLUMN02"), False))
                            If Not IsDBNull(mySQLResult("JSEARCH_COLUMN03")) Then
                                aLista(myIndice).myColuna5 = Trim(mySQLResult("JSEARCH_COLUMN03"))
                            End If
                            If Not IsDBNull(mySQLResult("JSEARCH_COLUMN04")) Then
                                aLista(myIndice).myColuna6 = Trim(M_Cifrar.Cifrar(mySQLResult("JSEARCH_COLUMN04"), False))
                            End If
                        End If
                    End If
                    ' Case rows take JSEARCH_COLUMN05 into slot 3, the folder ID that cmdOK later
                    ' reads to look up the client.
                    If eGroupProcessos = True Then
                        If GuardaIndiceProc = 0 Then
                            aLista(myIndice).myColuna0 = mySQLResult("JSEARCH_ID")
                            aLista(myIndice).myColuna1 = Trim(M_Cifrar.Cifrar(mySQLResult("JSEARCH_COLUMN"), False))
                            aLista(myIndice).myColuna2 = Trim(mySQLResult("JSEARCH_DESC"))
                            aLista(myIndice).myColuna3 = Trim(mySQLResult("JSEARCH_COLUMN05"))
                            aLista(myIndice).myColuna4 = Trim(mySQLResult("JSEARCH_COLUMN06"))
                            aLista(myIndice).myColuna5 = Trim(mySQLResult("JSEARCH_COLUMN07"))
                            aLista(myIndice).myColuna6 = Trim(mySQLResult("JSEARCH_COLUMN01"))
                            aLista(myIndice).myColuna7 = Trim(M_Cifrar.Cifrar(mySQLResult("JSEARCH_COLUMN02"), False))
                            If Not IsDBNull(mySQLResult("JSEARCH_COLUMN03")) Then
                                aLista(myIndice).myColuna8 = Trim(mySQLResult("JSEARCH_COLUMN03"))
                            End If
                            If Not IsDBNull(mySQLResult("JSEARCH_COLUMN04")) Then
                                aLista(myIndice).myColuna9 = Trim(M_Cifrar.Cifrar(mySQLResult("JSEARCH_COLUMN04"), False))
                            End If
                        Else
                            aLista(myIndice).myColuna0 = mySQLResult("JSEARCH_ID")
                            aLista(myIndice).myColuna1 = Trim(mySQLResult("JSEARCH_COLUMN"))
                            aLista(myIndice).myColuna2 = Trim(mySQLResult("JSEARCH_DESC"))
                            aLista(myIndice).myColuna3 = Trim(mySQLResult("JSEARCH_COLUMN05"))
                            aLista(myIndice).myColuna4 = Trim(mySQLResult("JSEARCH_COLUMN06"))
                            aLista(myIndice).myColuna5 = Trim(mySQLResult("JSEARCH_COLUMN07"))
                            aLista(myIndice).myColuna6 = Trim(mySQLResult("JSEARCH_COLUMN01"))
                            aLista(myIndice).myColuna7 = Trim(M_Cifrar.Cifrar(mySQLResult("JSEARCH_COLUMN02"), False))
                            If Not IsDBNull(mySQLResult("JSEARCH_COLUMN03")) Then
                                aLista(myIndice).myColuna8 = Trim(mySQLResult("JSEARCH_COLUMN03"))
                            End If
                            If Not IsDBNull(mySQLResult("JSEARCH_COLUMN04")) Then
                                aLista(myIndice).myColuna9 = Trim(M_Cifrar.Cifrar(mySQLResult("JSEARCH_COLUMN04"), False))
                            End If
                        End If
                    End If
                Loop
            Else
                ' The cursor is restored before the message box so that the user can interact with
                ' it.
                Cursor = Cursors.Arrow
                MsgBox("Não existem registos.", MsgBoxStyle.Information)
            End If
        End If
        Catch ex As Exception
            M_Log.ProcessError("cmdPesquisa_Click WinForm_Pesquisa", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        Finally
            ' The connection is closed whether the search succeeded or failed.
            mySQL.SqlCloseConnection()
            Cursor = Cursors.Arrow
        End Try
        mySQL = Nothing
        mySQLResult = Nothing
        ' Clears the module-level Principal.mySQL string after each search.
        Principal.mySQL = ""
        ' OK is enabled only when at least one row was read. This keeps cmdOK from indexing an
        ' empty aLista.
        If myIndice > 0 Then
            cmdOK.Enabled = True
            FormatGrid(myIndice)
        Else
            cmdOK.Enabled = False
        End If
    End Sub
End Class
