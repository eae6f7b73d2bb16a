Imports System.Data.SqlClient
Imports System.IO
Imports System.Windows.Forms
Imports MileVex.ZaldaDex
Imports Util.o.GenericLib
Imports MileVex.JPM

''' <summary>
''' Holds the shared lists and SQL Server routines behind a document classification workflow. Load
''' routines clear a module-level set (a tot counter, a lst array used from index 1, and an
''' ArrayList of ValueDescriptionPair), refill it from concatenated SQL and bind the result to a
''' ComboBox or DataGridView; each builds a new cSQL from the PP settings and INTEGRATEDSECURITY and
''' reads rows only when ClsSQL.ErrorNumber is 0. LoadActivities or LoadGridActivities must fill
''' lstWF_Activities before Delegar or Classificar run, because those two receive indices into it.
''' Classificar copies each pre-classified file into the document tree, records it in DOC, and links
''' it to an existing task or act or to one it creates through CriarTAREFA or CriarACTO. ClsSQL,
''' dbDataReader and sSQL are shared module fields that most routines reset, so a routine that calls
''' another must re-create its own connection afterwards.
''' </summary>
Public Module M_DatabaseIO
    ''' <summary>
    ''' Shared SQL text that most routines assign just before running it. Delegar, CriarTAREFA and
    ''' CriarACTO declare a local sSQL that hides this one.
    ''' </summary>
    Public sSQL As String
    ''' <summary>
    ''' Shared reader for the most recent query. The Load routines set it to Nothing in their
    ''' cleanup, so no caller can rely on it after one of them returns.
    ''' </summary>
    Public dbDataReader As SqlDataReader
    ''' <summary>
    ''' Shared connection helper. Most routines replace it with a new cSQL on entry and set it to
    ''' Nothing on exit, so a routine that calls one of them loses its own instance.
    ''' Get_IDPessoaFrom uses it without creating one and needs the caller to have set it up.
    ''' </summary>
    Public ClsSQL As cSQL
    Public isPARTNER_SENIOR_ADMIN As Boolean
    Public exitApp As Boolean

#Region "Estruturas"

    Structure structExecutantes
        Dim theID_UTILIZA As Long
        Dim theNOME As String
    End Structure
    ''' <summary>
    ''' One WF_REGRAS row, as LoadRegrasList reads it and GravarRegra writes it. The columns that
    ''' may be NULL (SEARCHFIELD through ID_PCT_FIND) get 0 or an empty string when they are absent.
    ''' </summary>
    Structure structREGRA
        Dim theID_REGRA As Long
        Dim theDES As String
        Dim theKEYWORD As String
        Dim theTIPO As Long
        Dim theID_UTILIZA As Long
        Dim theID_CLIENTE As Long
        Dim theID_PC As Long
        Dim theID_PASTA As Long
        Dim theID_PROC As Long
        Dim theID_TAREFA As Long
        Dim theID_ACTO As Long
        Dim theID_DET As Long
        Dim theCRIARDET As Boolean
        Dim theACTIVA As Boolean
        Dim theSearchField As Integer
        Dim theEXECUTARDILIGENCIA As Integer
        Dim theTRATARNOMEAGRAVAR As Integer
        Dim theREPLACECHAR As String
        Dim theSPLITCHAR As String
        Dim TaskName As String
        Dim TheID_ClIENTE_FIND As Long
        Dim TheID_PCT_FIND As Long
    End Structure
    ''' <summary>
    ''' One filter definition that LoadFilterEntities reads from WFRULESFILTER.XML. FILTER_CLI and
    ''' FILTER_PCT stay Nothing when the XML node lacks them. The built-in entry at index 0 has ID 0
    ''' and an empty Query.
    ''' </summary>
    Structure structFilterdEntities
        Dim ID As Long
        Dim ReturnType As String
        Dim Nome As String
        Dim Query As String
        Dim FILTER_CLI As String
        Dim FILTER_PCT As String
    End Structure
    ''' <summary>
    ''' One T_DOC document type. lstTDOC stores these from index 2 upward, because the placeholder
    ''' already takes count 1.
    ''' </summary>
    Structure structTDOC
        Dim ID_T_DOC As Long
        Dim DES As String
    End Structure
    ''' <summary>
    ''' Generic value and text pair used by every combo list. theDES is the text shown, often the
    ''' NUMERO and DES or NOME columns joined by ' - '.
    ''' </summary>
    Structure structCombo
        Dim theID As Long
        Dim theNUMERO As String
        Dim theDES As String
    End Structure
    ''' <summary>
    ''' One DOC row as LoadGridDocuments shows it. theID_UTILIZA is 0 when the DET person has no
    ''' UTILIZA row. theDOCTIPO is the trimmed T_DOC description, or an empty string when there is
    ''' none.
    ''' </summary>
    Structure struct_Documents
        Dim theID_DOC As Long
        Dim theID_DET As Long
        Dim theID_UTILIZA As Long
        Dim theDATA As String
        Dim theNOME As String
        Dim theDES As String
        Dim theFULLPATH As String
        Dim theDOCTIPO As String
    End Structure
    ''' <summary>
    ''' One WF_ACTIVITIES row plus the joined person name. theDATAHORA holds the DATAHORA number
    ''' already converted by DataHora2DateTimeStr. TABELA, CAMPO, ID_CAMPO and ID_T_CAMPO record
    ''' what Classificar linked the activity to: either TAREFAS, ID_TAREFA, the task id and 1, or
    ''' ACTOS, ID_ACTO, the act id and 2.
    ''' </summary>
    Structure structWF_Activities
        Dim theID_GLOBAL_ACTIVITY As Long
        Dim theID_ACTIVITY As Long
        Dim theID_WF_STATUS As Long
        Dim theACTIVITY_COUNTER As Long
        Dim theIS_DOC As Boolean
        Dim theFULLPATH As String
        Dim theID_VISUAL As Long
        Dim theDES As String
        Dim theDATAHORA As String
        Dim theID_UTILIZA As Long
        Dim theNOME As String
        Dim theTABELA As String
        Dim theCAMPO As String
        Dim theID_CAMPO As Long
        Dim theID_T_CAMPO As Long
        Dim theCLASSIFICADO As Boolean
    End Structure
#End Region 'Estruturas

#Region "Iniciar Base de Dados"

    '''<summary>
    '''Inicia a base de dados
    '''</summary>
    '''<remarks>
    '''</remarks>
    Public Sub StartDB()
        Dim thePP_Loaded As Boolean
        thePP_Loaded = False
        ' INTEGRATEDSECURITY is refreshed only after Fill_ProgramProperties reports success; on
        ' False it keeps whatever value it already had. Every later cSQL.SetSQLServer call passes
        ' it along with the PP connection settings.
        thePP_Loaded = Fill_ProgramProperties()
        If thePP_Loaded Then
            INTEGRATEDSECURITY = Get_IntegratedSecurity()
        End If
    End Sub

#End Region 'Iniciar Base de Dados

#Region "Listas"

    ''' <summary>
    ''' Linear search that starts at index 1, because the lists are filled from 1 and index 0 is
    ''' left unused. Returns the index of the first match, or 0 when the list is Nothing or has no
    ''' match, so 0 means both not found and empty. Example: ids 10, 20 and 30 at indices 1 to 3,
    ''' with theID 20, give 2.
    ''' </summary>
    Public Function GetListIDIndex(ByVal theList() As structCombo, ByVal theID As Long) As Long
        GetListIDIndex = 0
        If theList IsNot Nothing Then
            For theI As Long = 1 To UBound(theList)
                If theList(theI).theID = theID Then
                    GetListIDIndex = theI
                    Exit For
                End If
            Next
        End If
    End Function
    ''' <summary>
    ''' Same search over executantes, by theID_UTILIZA. After a special load, index 1 holds the -1
    ''' sub-responsible entry, so asking for -1 returns 1. After a normal load, index 1 holds ID 0,
    ''' so asking for 0 returns 1.
    ''' </summary>
    Public Function GetListID_UTILIZAIndex(ByVal theList() As structExecutantes, ByVal theID_UTILIZA As Long) As Long
        GetListID_UTILIZAIndex = 0
        If theList IsNot Nothing Then
            For theI As Long = 1 To UBound(theList)
                If theList(theI).theID_UTILIZA = theID_UTILIZA Then
                    GetListID_UTILIZAIndex = theI
                    Exit For
                End If
            Next
        End If
    End Function
    ''' <summary>
    ''' Position 0 is the blank placeholder that the loaders put first, so both 0 and -1 (no
    ''' selection) return 0. Otherwise the selected item's Value is converted to Long. Any failure,
    ''' such as an item that is not a ValueDescriptionPair, is swallowed and also gives 0.
    ''' </summary>
    Public Function GetComboArrayValue(ByVal theCombo As ComboBox) As Long
        GetComboArrayValue = 0
        Try
            If theCombo.SelectedIndex > 0 Then
                GetComboArrayValue = CLng(CType(theCombo.Items(theCombo.SelectedIndex), ValueDescriptionPair).Value)
            End If
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Same rule as GetComboArrayValue, but returns the Description text. The placeholder, no
    ''' selection and a failed cast all give an empty string.
    ''' </summary>
    Public Function GetComboArrayDescription(ByVal theCombo As ComboBox) As String
        GetComboArrayDescription = ""
        Try
            If theCombo.SelectedIndex > 0 Then
                GetComboArrayDescription = CType(theCombo.Items(theCombo.SelectedIndex), ValueDescriptionPair).Description
            End If
        Catch ex As Exception
        End Try
    End Function

#End Region 'Listas

#Region "Lista Executantes"

    ''' <summary>
    ''' Each list region below keeps the same set. tot counts the entries and is the highest index
    ''' used in lst. lst stores entries from index 1. array is the ArrayList of ValueDescriptionPair
    ''' bound as the combo DataSource, with a blank entry at position 0. isLoading is True only
    ''' while the matching loader runs.
    ''' </summary>
    Public totExecutantes As Long
    Public lstExecutantes() As structExecutantes
    Public arrayExecutantes As New ArrayList

#End Region 'Lista Executantes

#Region "Lista Tipos de Documento"

    Public totTDOC As Long
    Public lstTDOC() As structTDOC
    Public arrayTDOC As New ArrayList

#End Region 'Lista Tipos de Documento

#Region "Lista Regras"

    Public totRegras As Long
    Public lstRegras() As structCombo
    Public arrayRegras As New ArrayList
    Public isLoadingRegras As Boolean
    ''' <summary>
    ''' Full rule records, filled by LoadRegrasList. LoadRegras fills lstRegras and arrayRegras
    ''' instead. Both routines use totRegras, so it describes whichever of the two ran last.
    ''' </summary>
    Public theRegras() As structREGRA

#End Region 'Lista Regras

#Region "Lista Clientes"

    Public totClientes As Long
    Public lstClientes() As structCombo
    Public arrayClientes As New ArrayList
    ''' <summary>
    ''' Separate list bound by LoadFindClientes, so loading the find combo does not clear the list
    ''' bound to the combo that LoadClientes fills.
    ''' </summary>
    Public arrayFindClientes As New ArrayList
    Public isLoadingClientes As Boolean

#End Region 'Lista Clientes

#Region "Lista PCs"

    Public totPCs As Long
    Public lstPCs() As structCombo
    Public arrayPCs As New ArrayList
    ''' <summary>
    ''' Separate list for LoadFindPCs, kept apart from arrayPCs for the same reason as
    ''' arrayFindClientes.
    ''' </summary>
    Public arrayFindPCs As New ArrayList
    Public isLoadingPCs As Boolean

#End Region 'Lista PCs

#Region "Lista Pastas"

    Public totPastas As Long
    Public lstPastas() As structCombo
    Public arrayPastas As New ArrayList
    Public isLoadingPastas As Boolean

#End Region 'Lista Pastas

#Region "Lista Tarefas"

    Public totTarefas As Long
    Public lstTarefas() As structCombo
    Public arrayTarefas As New ArrayList
    Public isLoadingTarefas As Boolean

#End Region 'Lista Tarefas

#Region "Lista Processos"

    Public totProcessos As Long
    Public lstProcessos() As structCombo
    Public arrayProcessos As New ArrayList
    Public isLoadingProcessos As Boolean

#End Region 'Lista Processos

#Region "Lista Actos"

    Public totActos As Long
    Public lstActos() As structCombo
    Public arrayActos As New ArrayList
    Public isLoadingActos As Boolean

#End Region 'Lista Actos

#Region "Lista Centros Custo"

    Public totCentros_Custo As Long
    Public lstCentros_Custo() As structCombo
    Public arrayCentros_Custo As New ArrayList
    Public isLoadingCentros_Custo As Boolean

#End Region 'Lista Centros Custo

#Region "Lista Departementos"

    Public totDepartamentos As Long
    Public lstDepartamentos() As structCombo
    Public arrayDepartamentos As New ArrayList
    Public isLoadingDepartamentos As Boolean

#End Region 'Lista Departementos

#Region "Lista Campos Dinamicos Pasta"

    Public totCamposDinamicosPasta As Long
    Public lstCamposDinamicosPasta() As structCombo
    Public arrayCamposDinamicosPasta As New ArrayList
    Public isLoadingCamposDinamicosPasta As Boolean

#End Region 'Lista Campos Dinamicos Pasta

#Region "Lista Tribunais"

    Public totTribunais As Long
    Public lstTribunais() As structCombo
    Public arrayTribunais As New ArrayList
    Public isLoadingTribunais As Boolean

#End Region 'Lista Tribunais

#Region "Lista Especies"

    Public totEspecies As Long
    Public lstEspecies() As structCombo
    Public arrayEspecies As New ArrayList
    Public isLoadingEspecies As Boolean

#End Region 'Lista Especies

#Region "Lista Tipos Proc"

    Public totTiposProc As Long
    Public lstTiposProc() As structCombo
    Public arrayTiposProc As New ArrayList
    Public isLoadingTiposProc As Boolean

#End Region 'Lista Tipos Proc

#Region "Lista Campos Dinamicos Processo"

    Public totCamposDinamicosProc As Long
    Public lstCamposDinamicosProc() As structCombo
    Public arrayCamposDinamicosProc As New ArrayList
    Public isLoadingCamposDinamicosProc As Boolean

#End Region 'Lista Campos Dinamicos Processo

#Region "WorkFlows"

    Public theStartupID_UTILIZA As Long

#End Region 'WorkFlows

#Region "Lista WF_Activities"

    Public totWF_Activities As Long
    ''' <summary>
    ''' Filled from index 1 by LoadActivities or LoadGridActivities. In the grid, row r (counting
    ''' from 0) shows lstWF_Activities(r + 1).
    ''' </summary>
    Public lstWF_Activities() As structWF_Activities
    Public selectedActivity As Long
    ''' <summary>
    ''' Has the type of the theSelectedList arguments of Delegar and Classificar, which read
    ''' positions from 0 as indices into lstWF_Activities.
    ''' </summary>
    Public selectedActivitiesList() As Long
    Public totSelectedActivities As Long

#End Region 'Lista WF_Activities

#Region "Lista Documentos"

    Public tot_Documents As Long
    ''' <summary>
    ''' Filled from index 1 by LoadGridDocuments. Grid row r (counting from 0) shows lst_Documents(r
    ''' + 1), because skipped rows are left out of both.
    ''' </summary>
    Public lst_Documents() As struct_Documents
    Public selectedDocument As Long

#End Region 'Lista Documentos

#Region "Tipos de Documento"
    'Obter lista de tipos de documento
    Public Sub LoadTDOC(ByRef theCombo As ComboBox)
        ' Rebuilds the document type list. The placeholder is counted in totTDOC but not stored in
        ' lstTDOC, so totTDOC is at least 1 and the combo is bound even when T_DOC is empty or the
        ' query fails.
        ClsSQL = New cSQL
        totTDOC = 0
        lstTDOC = Nothing
        arrayTDOC.Clear()
        Try
            ' Value 0 stands for no type. LoadGridDocuments turns the selected position into a
            ' DOC.ID_T_DOC filter, so choosing this entry filters on ID_T_DOC = 0.
            arrayTDOC.Add(New ValueDescriptionPair(0, " -- sem tipo associado -- "))
            totTDOC = totTDOC + 1
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)
            sSQL = "SELECT ID_T_DOC, DES FROM T_DOC "

            dbDataReader = ClsSQL.JExecuteSQL(sSQL)
            If ClsSQL.ErrorNumber = 0 Then
                Do While dbDataReader.Read
                    totTDOC = totTDOC + 1
                    ' The placeholder already made the count 1, so the first row lands in
                    ' lstTDOC(2) while it sits at position 1 of arrayTDOC. lstTDOC(n) always
                    ' matches arrayTDOC position n - 1, and lstTDOC(0) and lstTDOC(1) stay empty.
                    ReDim Preserve lstTDOC(totTDOC)
                    lstTDOC(totTDOC).ID_T_DOC = dbDataReader.Item("ID_T_DOC")
                    lstTDOC(totTDOC).DES = Trim(dbDataReader.Item("DES"))
                    arrayTDOC.Add(New ValueDescriptionPair(lstTDOC(totTDOC).ID_T_DOC, lstTDOC(totTDOC).DES))
                Loop
            Else
                ' On a query error the user sees a message, and the combo is still bound with just
                ' the placeholder because totTDOC is already 1.
                MsgBox("Erro na recolha dos tipos de documentos!" & ClsSQL.ErrorNumber & " - " & ClsSQL.ErrorDescription, MsgBoxStyle.Critical, "Atenção")
            End If
            If totTDOC > 0 Then
                With theCombo
                    .DisplayMember = "Description"
                    .ValueMember = "Value"
                    .DataSource = arrayTDOC
                End With
            End If
            ClsSQL.SqlCloseConnection()
        Catch ex As Exception
        End Try

        ' Runs whether or not an exception was swallowed above, leaving the shared ClsSQL and
        ' dbDataReader empty for the next routine.
        ClsSQL = Nothing
        dbDataReader = Nothing
    End Sub

#End Region 'Tipos de Documento

#Region "Executantes"
    'Obter lista de executantes
    Public Sub LoadExecutantes(ByRef theCombo As ComboBox, Optional ByVal selectedUser As Long = 0, Optional ByVal hideTodos As Boolean = False, Optional ByVal SpecialLoad As Boolean = False)
        ' Holds a user ID that is matched against item Values, not a combo position. It stays 0
        ' unless set below, and 0 selects the blank entry.
        Dim selectedUserIndex As Long

        ClsSQL = New cSQL
        totExecutantes = 0
        lstExecutantes = Nothing
        arrayExecutantes.Clear()
        Try
            If SpecialLoad Then
                arrayExecutantes.Add(New ValueDescriptionPair(0, ""))
                totExecutantes = totExecutantes + 1
                ReDim Preserve lstExecutantes(totExecutantes)
                lstExecutantes(totExecutantes).theID_UTILIZA = -1
                lstExecutantes(totExecutantes).theNOME = "-- SUB-RESPONSÁVEL (CLIENTE) --"
                arrayExecutantes.Add(New ValueDescriptionPair(lstExecutantes(totExecutantes).theID_UTILIZA, lstExecutantes(totExecutantes).theNOME))
                selectedUserIndex = selectedUser
            End If
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)
            ' Lists only active users (INACTIVO=0) that have a PESSOAS row. There is no ORDER BY,
            ' so the order is whatever the server returns.
            sSQL = "SELECT ID_UTILIZA, NOME " & _
                    "FROM UTILIZA, PESSOAS " & _
                    "WHERE PESSOAS.ID_PESSOA=UTILIZA.ID_PESSOA" & _
                    " AND UTILIZA.INACTIVO=0"

            dbDataReader = ClsSQL.JExecuteSQL(sSQL)
            If ClsSQL.ErrorNumber = 0 Then
                Do While dbDataReader.Read
                    If totExecutantes = 0 Then
                        arrayExecutantes.Add(New ValueDescriptionPair(0, ""))
                        totExecutantes = totExecutantes + 1
                        If Not hideTodos Then
                            ReDim Preserve lstExecutantes(totExecutantes)
                            lstExecutantes(totExecutantes).theID_UTILIZA = 0
                            lstExecutantes(totExecutantes).theNOME = "-- Todos --"
                            arrayExecutantes.Add(New ValueDescriptionPair(999999, "-- Todos --"))
                            If selectedUser = 0 Then
                                selectedUserIndex = 1
                            End If
                        ElseIf selectedUser = 0 Then
                            selectedUserIndex = 0
                        End If
                    End If
                    totExecutantes = totExecutantes + 1
                    ReDim Preserve lstExecutantes(totExecutantes)
                    lstExecutantes(totExecutantes).theID_UTILIZA = dbDataReader.Item("ID_UTILIZA")
                    ' The NOME column is passed through Cifrar before it is trimmed and shown.
                    lstExecutantes(totExecutantes).theNOME = Trim(Cifrar(dbDataReader.Item("NOME")))
                    arrayExecutantes.Add(New ValueDescriptionPair(lstExecutantes(totExecutantes).theID_UTILIZA, lstExecutantes(totExecutantes).theNOME))
                    ' When the preselected user appears in the list, the target becomes that
                    ' user's ID, which the final loop then finds among the Values.
                    If selectedUser = lstExecutantes(totExecutantes).theID_UTILIZA Then selectedUserIndex = selectedUser
                Loop
            Else
                MsgBox("Erro na recolha dos executantes!" & ClsSQL.ErrorNumber & " - " & ClsSQL.ErrorDescription, MsgBoxStyle.Critical, "Atenção")
            End If
            If totExecutantes > 0 Then
                With theCombo
                    .DisplayMember = "Description"
                    .ValueMember = "Value"
                    .DataSource = arrayExecutantes
                End With
            End If
            ClsSQL.SqlCloseConnection()
        Catch ex As Exception
        End Try

        ClsSQL = Nothing
        dbDataReader = Nothing

        ' Walks the combo items from position 0 and selects the first whose Value equals
        ' selectedUserIndex. The loop runs for totExecutantes + 1 items.
        If theCombo.Items.Count > 0 Then
            For theI As Long = 1 To totExecutantes + 1
                If selectedUserIndex = DirectCast(theCombo.Items(theI - 1), MileVex.JGWFLib.ValueDescriptionPair).Value Then
                    theCombo.SelectedIndex = theI - 1
                    Exit For
                End If
            Next

        End If
    End Sub

#End Region 'Executantes


#Region "FilterEntities"
    Public lstFilterEntities() As structFilterdEntities
    ''' <summary>
    ''' Rebuilds lstFilterEntities and, when theCombo is given, a parallel list of 'ID - Nome'
    ''' strings, so combo position n matches lstFilterEntities(n). Index 0 is always the built-in
    ''' 'Especifico' entry. The other entries come from WFRULESFILTER.XML under MODELOS\XMLDB in
    ''' PP.RemotePath, and none are added when that file is missing.
    ''' </summary>
    Public Sub LoadFilterEntities(ByRef theCombo As ComboBox, Optional ByVal selectedUser As Long = 0, Optional ByVal hideTodos As Boolean = False)
        Dim theNode As Xml.XmlNode
        Dim theNodeList As Xml.XmlNodeList
        Dim theI As Integer
        Dim theXMLDOC As Xml.XmlDocument
        Try
            If Not theCombo Is Nothing Then theCombo.Items.Clear()
            theI = 0
            ReDim lstFilterEntities(theI)
            lstFilterEntities(theI).ID = 0
            lstFilterEntities(theI).Nome = "Especifico"
            lstFilterEntities(theI).Query = ""
            lstFilterEntities(theI).ReturnType = ""
            If Not theCombo Is Nothing Then theCombo.Items.Add(lstFilterEntities(0).ID & " - " & lstFilterEntities(0).Nome)
            theXMLDOC = New Xml.XmlDocument()
            ' With no resolver, the XmlDocument does not fetch external DTDs or entities that the
            ' file refers to.
            theXMLDOC.XmlResolver = Nothing
            If File.Exists(PP.RemotePath & "MODELOS\XMLDB\WFRULESFILTER.XML") Then
                theXMLDOC.Load(PP.RemotePath & "MODELOS\XMLDB\WFRULESFILTER.XML")
                ' Each TABELA/REGISTOS/REGISTO node becomes one entry, in document order, starting
                ' at index 1.
                theNodeList = theXMLDOC.SelectNodes("TABELA/REGISTOS/REGISTO")
                For Each theNode In theNodeList
                    theI = theI + 1
                    ReDim Preserve lstFilterEntities(theI)
                    ' The ID, NOME, QUERY and RETURNTYPE children must exist. If one is missing,
                    ' Item returns Nothing, the InnerText access throws, and the Catch ends
                    ' loading with the entries read so far. Val turns a non-numeric ID into 0.
                    lstFilterEntities(theI).ID = Val(theNode.Item("ID").InnerText)
                    lstFilterEntities(theI).Nome = theNode.Item("NOME").InnerText
                    lstFilterEntities(theI).Query = theNode.Item("QUERY").InnerText
                    lstFilterEntities(theI).ReturnType = theNode.Item("RETURNTYPE").InnerText
                    If theNode.Item("FILTER_CLI") IsNot Nothing Then lstFilterEntities(theI).FILTER_CLI = theNode.Item("FILTER_CLI").InnerText
                    If theNode.Item("FILTER_PCT") IsNot Nothing Then lstFilterEntities(theI).FILTER_PCT = theNode.Item("FILTER_PCT").InnerText
                    If Not theCombo Is Nothing Then theCombo.Items.Add(lstFilterEntities(theI).ID & " - " & lstFilterEntities(theI).Nome)
                    ' Lets the window process pending messages between nodes while a long file
                    ' loads.
                    System.Windows.Forms.Application.DoEvents()
                Next
            End If
        Catch ex As Exception
        Finally
            theXMLDOC = Nothing
        End Try
    End Sub

#End Region 'FilterEntities

#Region "Documentos"

    '''<summary>
    '''Carrega uma datagrid com os documentos a classificar
    '''</summary>
    '''<param name="theDataGridView">datagrid de referencia</param>
    '''<remarks>
    '''</remarks>
    Public Sub AddDataGridDocumentRow(ByRef theDataGridView As DataGridView, ByVal theField As Object, ByVal theFieldName As String, Optional ByVal withCifra As Boolean = False, Optional ByVal validateAsNumeric As Boolean = False, Optional ByVal formatAsCurrency As Boolean = False)
        Dim rowData() As Object
        Dim theSTR As String
        Dim theADD As Boolean

        ' Three slots, of which only the label and value are set. The grid gets the field label in
        ' column 0 and the text in column 1.
        ReDim rowData(2)
        theFieldName = Trim(theFieldName)
        Try
            theADD = False
            ' DBNull values add no row at all, which is how LoadGridDocument ends up showing only
            ' the fields that hold data.
            If Not IsDBNull(theField) Then
                theSTR = Trim(CStr(IIf(withCifra, Cifrar(theField), theField)))
                ' Text mode drops values that are empty after Trim. Numeric mode drops zero and
                ' throws on non-numeric text, which the Catch reports through ProcessError.
                ' Example: PROC_VALOR 0 adds nothing, while 1500 adds a row.
                If Not validateAsNumeric Then
                    If theSTR <> "" Then theADD = True
                Else
                    If CDbl(theSTR) <> 0 Then theADD = True
                End If
                If theADD Then
                    rowData(0) = theFieldName
                    If Not formatAsCurrency Then
                        rowData(1) = theSTR
                    Else
                        ' Currency mode groups digits with the literal spaces of the pattern,
                        ' keeps two decimals and appends ' €'. The decimal point follows the
                        ' current culture.
                        rowData(1) = Format(CDbl(theSTR), "## ### ##0.00") & " €"
                    End If
                    theDataGridView.Rows.Add(rowData)
                End If
            End If
        Catch ex As Exception
            ProcessError("AddDataGridDocumentRow", 0, ex.Message, ex.ToString, "Selnefen.MileVex.JGWFLib.M_DatabaseIO")
        End Try
    End Sub
    ''' <summary>
    ''' Fills a two-column label and value grid showing where one DET entry belongs: client, then
    ''' folder and its custom fields, then process and its custom fields. Each result row of the
    ''' query appends another full set of grid rows. Only non-empty values appear, as enforced by
    ''' AddDataGridDocumentRow.
    ''' </summary>
    Public Sub LoadGridDocument(ByRef theDataGridView As DataGridView, ByVal theID_DET As Long)
        Dim sqlDataReaderDYN As SqlDataReader
        Dim theID_PASTA As Long
        Dim theID_PROC As Long

        ClsSQL = New cSQL
        theDataGridView.Rows.Clear()
        theID_PASTA = 0
        theID_PROC = 0
        Try
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)
            ' The DET reaches a folder either through a task (TAREFAS.ID_PASTA) or through an
            ' act's process (PROC.ID_PASTA). All joins are outer, so an existing DET with neither
            ' still returns one row of NULLs, which adds nothing to the grid. The two tribunal
            ' names are cast and given one collation so COALESCE can combine them, preferring ENT
            ' over J_ENT.
            sSQL = "SELECT CLIENTES.NUMERO AS CLIENTES_NUMERO, COALESCE(PESSOAS.NOME,'') AS CLIENTES_NOME, PESSOAS.NUMCONT AS CLIENTES_CONTRIBUINTE, " & _
                    "PASTAS.ID_PASTA AS PASTAS_ID_PASTA, PASTAS.NUMERO AS PASTAS_NUMERO, PASTAS.DES AS PASTAS_DES, " & _
                    "PASTAS_EXT.NINTERNO AS PASTAS_EXT_NINTERNO, PASTAS_EXT.NRCONTRATO AS PASTAS_EXT_NRCONTRATO, " & _
                    "CENTROS_CUSTO.DES AS CENTROS_CUSTO_DES, " & _
                    "DEPARTAMENTOS.DES AS DEPARTAMENTOS_DES, " & _
                    "[PROC].ID_PROC AS PROC_ID_PROC, [PROC].NUMERO AS PROC_NUMERO, [PROC].DES AS PROC_DES, " & _
                    "PROCTRIB.NUMTRIB AS PROCTRIB_NUMTRIB, PROCTRIB.CONTRATO AS PROCTRIB_CONTRATO, " & _
                    "[PROC].VALOR AS PROC_VALOR, " & _
                    "ESPECIES.DES AS ESPECIES_DES, " & _
                    "TIPOPROC.DES AS TIPOPROC_DES, " & _
                    "COALESCE(CAST(ENT.NOME AS VARCHAR(300)) COLLATE Latin1_General_CI_AS,CAST(J_ENT.NOME AS VARCHAR(300)) COLLATE Latin1_General_CI_AS) AS PROC_TRIBUNAL, " & _
                    "COALESCE(PESSOAS2.NOME,'') AS ADV_NOME " & _
                    "FROM DET " & _
                    "LEFT OUTER JOIN TAREFAS ON DET.ID_DET=TAREFAS.ID_DET " & _
                    "LEFT OUTER JOIN ACTOS ON DET.ID_DET=ACTOS.ID_DET " & _
                    "LEFT OUTER JOIN [PROC] ON ACTOS.ID_PROC=[PROC].ID_PROC " & _
                    "LEFT OUTER JOIN PASTAS ON (TAREFAS.ID_PASTA=PASTAS.ID_PASTA OR [PROC].ID_PASTA=PASTAS.ID_PASTA) " & _
                    "LEFT OUTER JOIN CLIENTES ON PASTAS.ID_CLIENTE=CLIENTES.ID_CLIENTE " & _
                    "LEFT OUTER JOIN PESSOAS ON CLIENTES.ID_PESSOA=PESSOAS.ID_PESSOA " & _
                    "LEFT OUTER JOIN PASTAS_EXT ON PASTAS.ID_PASTA=PASTAS_EXT.ID_PASTA " & _
                    "LEFT OUTER JOIN PROCTRIB ON [PROC].ID_PROC=PROCTRIB.ID_PROC " & _
                    "LEFT OUTER JOIN PROC_EXT ON [PROC].ID_PROC=PROC_EXT.ID_PROC " & _
                    "LEFT OUTER JOIN ESPECIES ON [PROC].ID_ESPECIE=ESPECIES.ID_ESPECIE " & _
                    "LEFT OUTER JOIN TIPOPROC ON [PROC].ID_TIPO=TIPOPROC.ID_TIPO " & _
                    "LEFT OUTER JOIN CENTROS_CUSTO ON PASTAS.ID_CENTRO_CUSTO=CENTROS_CUSTO.ID_CENTRO_CUSTO " & _
                    "LEFT OUTER JOIN DEPARTAMENTOS ON PASTAS.ID_DEPARTAMENTO=DEPARTAMENTOS.ID_DEPARTAMENTO " & _
                    "LEFT OUTER JOIN ADV ON [PROC].ID_ADV=ADV.ID_ADV " & _
                    "LEFT OUTER JOIN PESSOAS PESSOAS2 ON ADV.ID_PESSOA=PESSOAS2.ID_PESSOA " & _
                    "LEFT OUTER JOIN ENT ON [PROC].ID_ENT=ENT.ID_ENT " & _
                    "LEFT OUTER JOIN J_ENT ON [PROC].ID_ENT=J_ENT.ID_ENT " & _
                    "WHERE DET.ID_DET=" & theID_DET
            dbDataReader = ClsSQL.JExecuteSQL(sSQL)
            If ClsSQL.ErrorNumber = 0 Then
                Do While dbDataReader.Read
                    ' The labels are fixed here, and the grid order is the order of these calls.
                    ' Client name, NIF and lawyer name are the fields passed through Cifrar.
                    AddDataGridDocumentRow(theDataGridView, dbDataReader.Item("CLIENTES_NUMERO"), "Nº Cliente", False, False, False)
                    AddDataGridDocumentRow(theDataGridView, dbDataReader.Item("CLIENTES_NOME"), "Nome", True, False, False)
                    AddDataGridDocumentRow(theDataGridView, dbDataReader.Item("CLIENTES_CONTRIBUINTE"), "NIF", True, False, False)
                    ' The folder and process ids are remembered across rows. A later row with a
                    ' NULL folder or process keeps the id from an earlier row.
                    If Not IsDBNull(dbDataReader.Item("PASTAS_ID_PASTA")) Then theID_PASTA = dbDataReader.Item("PASTAS_ID_PASTA")
                    AddDataGridDocumentRow(theDataGridView, dbDataReader.Item("PASTAS_NUMERO"), "Nº Pasta", False, False, False)
                    AddDataGridDocumentRow(theDataGridView, dbDataReader.Item("PASTAS_DES"), "Pasta", False, False, False)
                    AddDataGridDocumentRow(theDataGridView, dbDataReader.Item("PASTAS_EXT_NINTERNO"), "Nº Interno", False, False, False)
                    AddDataGridDocumentRow(theDataGridView, dbDataReader.Item("PASTAS_EXT_NRCONTRATO"), "Nº Contrato", False, False, False)
                    AddDataGridDocumentRow(theDataGridView, dbDataReader.Item("CENTROS_CUSTO_DES"), "Centro de Resultados", False, False, False)
                    AddDataGridDocumentRow(theDataGridView, dbDataReader.Item("DEPARTAMENTOS_DES"), "Departamento", False, False, False)
                    If theID_PASTA > 0 Then
                        ' Folder custom fields are the TIPOCAMPOS_VALORES rows flagged ISPASTA=1
                        ' whose ID_TIPO is this folder's id. Each is labelled with CAMPOSTIPO.NOME
                        ' and ordered by CAMPOSTIPO.ORDEM.
                        sSQL = "SELECT CAMPOSTIPO.NOME AS CAMPOSTIPO_NOME, TIPOCAMPOS_VALORES.DES AS TIPOCAMPOS_VALORES_DES " & _
                               "FROM TIPOCAMPOS_VALORES INNER JOIN CAMPOSTIPO " & _
                               "ON TIPOCAMPOS_VALORES.ID_CAMPOTIPO=CAMPOSTIPO.ID_CAMPOTIPO AND TIPOCAMPOS_VALORES.ISPASTA=1 AND CAMPOSTIPO.ISPASTA=1 " & _
                               "WHERE TIPOCAMPOS_VALORES.ID_TIPO=" & theID_PASTA & " " & _
                               "ORDER BY CAMPOSTIPO.ORDEM ASC"
                        sqlDataReaderDYN = ClsSQL.JExecuteSQL(sSQL)
                        If ClsSQL.ErrorNumber = 0 Then
                            Do While sqlDataReaderDYN.Read
                                AddDataGridDocumentRow(theDataGridView, sqlDataReaderDYN.Item("TIPOCAMPOS_VALORES_DES"), CStr(sqlDataReaderDYN.Item("CAMPOSTIPO_NOME")), False, False, False)
                            Loop
                        End If
                    End If
                    If Not IsDBNull(dbDataReader.Item("PROC_ID_PROC")) Then theID_PROC = dbDataReader.Item("PROC_ID_PROC")
                    AddDataGridDocumentRow(theDataGridView, dbDataReader.Item("PROC_NUMERO"), "Nº Processo", False, False, False)
                    AddDataGridDocumentRow(theDataGridView, dbDataReader.Item("PROCTRIB_NUMTRIB"), "Nº Proc. Tribunal", False, False, False)
                    AddDataGridDocumentRow(theDataGridView, dbDataReader.Item("PROCTRIB_CONTRATO"), "Nº Contrato", False, False, False)
                    AddDataGridDocumentRow(theDataGridView, dbDataReader.Item("PROC_DES"), "Processo", False, False, False)
                    ' The action value is the only field checked as a number and shown as
                    ' currency, so a zero value is hidden.
                    AddDataGridDocumentRow(theDataGridView, dbDataReader.Item("PROC_VALOR"), "Valor da Acção", False, True, True)
                    AddDataGridDocumentRow(theDataGridView, dbDataReader.Item("PROC_TRIBUNAL"), "Tribunal", False, False, False)
                    AddDataGridDocumentRow(theDataGridView, dbDataReader.Item("ADV_NOME"), "Advogado Responsável", True, False, False)
                    AddDataGridDocumentRow(theDataGridView, dbDataReader.Item("ESPECIES_DES"), "Espécie", False, False, False)
                    AddDataGridDocumentRow(theDataGridView, dbDataReader.Item("TIPOPROC_DES"), "Tipo", False, False, False)
                    If theID_PROC > 0 Then
                        ' Process custom fields use the same tables with ISPASTA=0 and ID_TIPO
                        ' equal to the process id.
                        sSQL = "SELECT CAMPOSTIPO.NOME AS CAMPOSTIPO_NOME, TIPOCAMPOS_VALORES.DES AS TIPOCAMPOS_VALORES_DES " & _
                               "FROM TIPOCAMPOS_VALORES INNER JOIN CAMPOSTIPO " & _
                               "ON TIPOCAMPOS_VALORES.ID_CAMPOTIPO=CAMPOSTIPO.ID_CAMPOTIPO AND TIPOCAMPOS_VALORES.ISPASTA=0 AND CAMPOSTIPO.ISPASTA=0 " & _
                               "WHERE TIPOCAMPOS_VALORES.ID_TIPO=" & theID_PROC & " " & _
                               "ORDER BY CAMPOSTIPO.ORDEM ASC"
                        sqlDataReaderDYN = ClsSQL.JExecuteSQL(sSQL)
                        If ClsSQL.ErrorNumber = 0 Then
                            Do While sqlDataReaderDYN.Read
                                AddDataGridDocumentRow(theDataGridView, sqlDataReaderDYN.Item("TIPOCAMPOS_VALORES_DES"), CStr(sqlDataReaderDYN.Item("CAMPOSTIPO_NOME")), False, False, False)
                            Loop
                        End If
                    End If
                Loop
            End If
            ClsSQL.SqlCloseConnection()
        Catch ex As Exception
            ProcessError("LoadGridDocument", 0, ex.Message, ex.ToString, "Selnefen.MileVex.JGWFLib.M_DatabaseIO")
        Finally
            ' Cleanup runs on success and failure alike, so the shared fields are always empty
            ' afterwards.
            ClsSQL = Nothing
            dbDataReader = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Reloads lstWF_Activities and the grid together from WF_ACTIVITIES, with the assigned user's
    ''' name. Up to three filters apply: unclassified only, one user, and a date range.
    ''' </summary>
    Public Sub LoadGridActivities(ByRef theDataGridView As DataGridView, ByVal theComboExecutantes As ComboBox, Optional ByVal onlyNaoClassificadas As Boolean = True, Optional ByVal theExecutantesIndex As Long = 0, Optional ByVal theDataIni As String = "", Optional ByVal theDataEnd As String = "")
        Dim rowData As Object()
        Dim theID_UTILIZA As Long

        ClsSQL = New cSQL
        totWF_Activities = 0
        lstWF_Activities = Nothing
        theDataGridView.Rows.Clear()
        Try
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)
            theID_UTILIZA = 0
            If theExecutantesIndex > 1 Then theID_UTILIZA = CLng(CType(theComboExecutantes.Items(theExecutantesIndex), ValueDescriptionPair).Value)
            ' In VB, And binds tighter than Or, so WHERE is emitted when onlyNaoClassificadas is
            ' set, when a user is chosen, or when both date strings parse as dates. Example:
            ' onlyNaoClassificadas True and user 17 give ' WHERE  WF_ACTIVITIES.CLASSIFICADO=0
            ' AND  WF_ACTIVITIES.ID_UTILIZA=17'.
            sSQL = "SELECT WF_ACTIVITIES.*, COALESCE(PESSOAS.NOME,'') AS NOME FROM WF_ACTIVITIES " & _
                    "LEFT OUTER JOIN UTILIZA ON WF_ACTIVITIES.ID_UTILIZA=UTILIZA.ID_UTILIZA " & _
                    "LEFT OUTER JOIN PESSOAS ON UTILIZA.ID_PESSOA=PESSOAS.ID_PESSOA " & _
                    IIf(onlyNaoClassificadas Or theID_UTILIZA > 0 Or IsDate(theDataIni) And IsDate(theDataEnd), " WHERE ", "") & _
                    IIf(onlyNaoClassificadas, " WF_ACTIVITIES.CLASSIFICADO=0", "") & " " & _
                    IIf(theID_UTILIZA > 0, IIf(onlyNaoClassificadas, " AND ", "") & " WF_ACTIVITIES.ID_UTILIZA=" & theID_UTILIZA, "")
            ' The date range needs both strings to be non-empty, and it is joined with AND only
            ' when an earlier filter exists. The end date is converted with 23:59:59, so the whole
            ' end day is included.
            If theDataIni <> "" And theDataEnd <> "" Then
                sSQL = sSQL & IIf(onlyNaoClassificadas Or theID_UTILIZA > 0, " AND ", "")
                sSQL = sSQL & " (WF_ACTIVITIES.DATAHORA>=" & DateStr2DataHora(theDataIni) & " AND WF_ACTIVITIES.DATAHORA<=" & DateStr2DataHora(theDataEnd, 23, 59, 59) & ") "
            End If
            ' Ordering by global id and then DATAHORA fixes the row order, which is the order of
            ' both lstWF_Activities and the grid.
            sSQL = sSQL & " ORDER BY WF_ACTIVITIES.ID_GLOBAL_ACTIVITY ASC, WF_ACTIVITIES.DATAHORA ASC"
            dbDataReader = ClsSQL.JExecuteSQL(sSQL)
            If ClsSQL.ErrorNumber = 0 Then
                Do While dbDataReader.Read
                    totWF_Activities = totWF_Activities + 1
                    ReDim Preserve lstWF_Activities(totWF_Activities)
                    With lstWF_Activities(totWF_Activities)
                        .theID_GLOBAL_ACTIVITY = dbDataReader.Item("ID_GLOBAL_ACTIVITY")
                        .theID_ACTIVITY = dbDataReader.Item("ID_ACTIVITY")
                        .theID_WF_STATUS = dbDataReader.Item("ID_WF_STATUS")
                        .theACTIVITY_COUNTER = dbDataReader.Item("ACTIVITY_COUNTER")
                        ' IS_DOC and CLASSIFICADO are stored as numbers, and only 1 counts as
                        ' True.
                        .theIS_DOC = CBool(IIf(dbDataReader.Item("IS_DOC") = 1, True, False))
                        .theFULLPATH = Trim(dbDataReader.Item("FULLPATH"))
                        .theID_VISUAL = dbDataReader.Item("ID_VISUAL")
                        .theDES = Trim(dbDataReader.Item("DES"))
                        .theDATAHORA = DataHora2DateTimeStr(CDbl(dbDataReader.Item("DATAHORA")))
                        .theID_UTILIZA = dbDataReader.Item("ID_UTILIZA")
                        ' Activities with no linked person show '-----'. Other names are passed
                        ' through Cifrar.
                        If Trim(dbDataReader.Item("NOME")) = "" Then
                            .theNOME = "-----"
                        Else
                            .theNOME = Trim(Cifrar(dbDataReader.Item("NOME")))
                        End If
                        .theTABELA = dbDataReader.Item("TABELA")
                        .theCAMPO = dbDataReader.Item("CAMPO")
                        .theID_CAMPO = dbDataReader.Item("ID_CAMPO")
                        .theID_T_CAMPO = dbDataReader.Item("ID_T_CAMPO")
                        .theCLASSIFICADO = CBool(IIf(dbDataReader.Item("CLASSIFICADO") = 1, True, False))
                        ' The array is sized from the query's column count, but only the first
                        ' sixteen slots are filled. They follow the grid's column order: global
                        ' id, status, counter, activity id, date, user id, name, IS_DOC, path,
                        ' visual id, description, table, field, linked id, link type and
                        ' classified flag.
                        ReDim rowData(dbDataReader.FieldCount)
                        rowData(0) = .theID_GLOBAL_ACTIVITY
                        rowData(1) = .theID_WF_STATUS
                        rowData(2) = .theACTIVITY_COUNTER
                        rowData(3) = .theID_ACTIVITY
                        rowData(4) = .theDATAHORA
                        rowData(5) = .theID_UTILIZA
                        rowData(6) = .theNOME
                        rowData(7) = .theIS_DOC
                        rowData(8) = .theFULLPATH
                        rowData(9) = .theID_VISUAL
                        rowData(10) = .theDES
                        rowData(11) = .theTABELA
                        rowData(12) = .theCAMPO
                        rowData(13) = .theID_CAMPO
                        rowData(14) = .theID_T_CAMPO
                        rowData(15) = .theCLASSIFICADO
                        theDataGridView.Rows.Add(rowData)
                    End With
                Loop
            End If
            ClsSQL.SqlCloseConnection()
        Catch ex As Exception
            ProcessError("LoadGridActivities", 0, ex.Message, ex.ToString, "Selnefen.MileVex.JGWFLib.M_DatabaseIO")
        Finally
            ClsSQL = Nothing
            dbDataReader = Nothing
        End Try
    End Sub

#End Region 'Documentos

#Region "Actividades"

    ''' <summary>
    ''' Lists filed documents (DOC.PADRAO=0) with the DET person's name and the document type,
    ''' newest first, filling lst_Documents and the grid in step. Every filter is optional and
    ''' joined with AND: user, date range, keywords, type, description text, and a caller-supplied
    ''' ID_DET subquery.
    ''' </summary>
    Public Sub LoadGridDocuments(ByRef theDataGridView As DataGridView, ByRef theComboExecutantes As ComboBox, Optional ByVal theExecutantesIndex As Long = 0, Optional ByVal theDataIni As String = "", Optional ByVal thedataEnd As String = "", Optional ByVal innerSelect As String = "", Optional ByVal KEYWORDS As String = "", Optional ByRef theComboTDOC As ComboBox = Nothing, Optional ByVal ID_T_DOCidx As Long = -1, Optional ByVal DES As String = "")
        Dim rowData As Object()
        Dim theID_UTILIZA As Long

        ClsSQL = New cSQL
        tot_Documents = 0
        lst_Documents = Nothing
        theDataGridView.Rows.Clear()
        Try
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)
            theID_UTILIZA = 0
            ' Same combo position rule as LoadGridActivities, but here the user filter is applied
            ' while reading rows rather than in the SQL.
            If theExecutantesIndex > 1 Then theID_UTILIZA = CLng(CType(theComboExecutantes.Items(theExecutantesIndex), ValueDescriptionPair).Value)
            sSQL = "SELECT DOC.*, COALESCE(PESSOAS.NOME,'') AS NOME, COALESCE(UTILIZA.ID_UTILIZA,0) AS ID_UTILIZA, rtrim(Coalesce(T_DOC.DES,'')) as DOCTIPODES FROM DOC " & _
                    "INNER JOIN DET ON DOC.ID_DET=DET.ID_DET " & _
                    "LEFT OUTER JOIN UTILIZA ON DET.ID_PESSOA=UTILIZA.ID_PESSOA " & _
                    "LEFT OUTER JOIN PESSOAS ON UTILIZA.ID_PESSOA=PESSOAS.ID_PESSOA " & _
                    "LEFT OUTER JOIN T_DOC ON DOC.id_t_doc = T_DOC.id_t_doc " & _
                    "WHERE DOC.PADRAO = 0 "
            If theDataIni <> "" And thedataEnd <> "" Then
                sSQL = sSQL & " AND "
                ' DOC.DATA is compared as text, so the two strings must use the same layout as the
                ' stored values. Single quotes are doubled.
                sSQL = sSQL & " (DOC.DATA>='" & Replace(theDataIni, "'", "''") & "' AND DOC.DATA<='" & Replace(thedataEnd, "'", "''") & "') "
            End If
            If KEYWORDS <> "" Then
                sSQL = sSQL & " AND "
                sSQL = sSQL & " ( "
                ' Keywords are split on single spaces, and each becomes a LIKE '%word%' test on
                ' DOC.KEYWORDS, joined with OR. Example: 'renda contrato' gives (DOC.KEYWORDS like
                ' '%renda%') OR (DOC.KEYWORDS like '%contrato%'). Two spaces in a row yield an
                ' empty word, and its LIKE '%%' matches any non-NULL value.
                Dim theKEYWORDS() As String = Split(KEYWORDS, " ", , CompareMethod.Binary)
                For theK As Integer = 0 To theKEYWORDS.Length - 1
                    sSQL = sSQL & "  (DOC.KEYWORDS like '%" & Replace(Trim(theKEYWORDS(theK)), "'", "''") & "%') "
                    If theK < theKEYWORDS.Length - 1 Then
                        sSQL = sSQL & " OR "
                    End If
                Next
                sSQL = sSQL & " )"
            End If
            ' -1 means no type filter. Any other value is a position in theComboTDOC, which must
            ' then be supplied. Position 0 is the placeholder, so it filters on DOC.ID_T_DOC = 0.
            If ID_T_DOCidx >= 0 Then
                sSQL = sSQL & " AND "
                Dim ID_T_DOC As Long = CType(theComboTDOC.Items(ID_T_DOCidx), ValueDescriptionPair).Value
                sSQL = sSQL & " (DOC.ID_T_DOC = " & ID_T_DOC & ")"
            End If
            If DES <> "" Then
                sSQL = sSQL & " AND "
                sSQL = sSQL & " ( "
                sSQL = sSQL & "  (DOC.DES like '%" & Replace(DES, "'", "''") & "%') "
                sSQL = sSQL & " )"
            End If
            If innerSelect <> "" Then
                sSQL = sSQL & " AND "
                ' innerSelect is inserted as it stands, so it must be a SELECT that returns ID_DET
                ' values.
                sSQL = sSQL & "DOC.ID_DET IN (" & innerSelect & ") "
            End If
            sSQL = sSQL & " ORDER BY DOC.DATA DESC, DOC.ID_DOC DESC"
            dbDataReader = ClsSQL.JExecuteSQL(sSQL)
            If ClsSQL.ErrorNumber = 0 Then
                Do While dbDataReader.Read
                    ' When a user is chosen, rows for other users are skipped before they are
                    ' counted. Documents with no UTILIZA row read as 0 through COALESCE, so they
                    ' are skipped too.
                    If theID_UTILIZA > 0 AndAlso dbDataReader.Item("ID_UTILIZA") <> theID_UTILIZA Then Continue Do
                    tot_Documents = tot_Documents + 1
                    ReDim Preserve lst_Documents(tot_Documents)
                    With lst_Documents(tot_Documents)
                        .theID_DOC = dbDataReader.Item("ID_DOC")
                        .theID_DET = dbDataReader.Item("ID_DET")
                        .theDATA = dbDataReader.Item("DATA")
                        .theDES = Trim(dbDataReader.Item("DES"))
                        .theFULLPATH = Trim(dbDataReader.Item("FULLPATH"))
                        .theID_UTILIZA = dbDataReader.Item("ID_UTILIZA")
                        .theDOCTIPO = dbDataReader.Item("DOCTIPODES")
                        If Trim(dbDataReader.Item("NOME")) = "" Then
                            .theNOME = "-----"
                        Else
                            .theNOME = Trim(Cifrar(dbDataReader.Item("NOME")))
                        End If
                        ' Grid columns: document id, date text, person name, description and type
                        ' description.
                        ReDim rowData(4)
                        rowData(0) = .theID_DOC
                        rowData(1) = .theDATA
                        rowData(2) = .theNOME
                        rowData(3) = .theDES
                        rowData(4) = .theDOCTIPO
                        theDataGridView.Rows.Add(rowData)
                    End With
                Loop
            End If
            ClsSQL.SqlCloseConnection()
        Catch ex As Exception
            ProcessError("LoadGridDocuments", 0, ex.Message, ex.ToString, "Selnefen.MileVex.JGWFLib.M_DatabaseIO")
        Finally
            ClsSQL = Nothing
            dbDataReader = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Fills lstWF_Activities with the same query and row mapping as LoadGridActivities, but with
    ''' no date filter and no grid, and returns the count read. Here theID_UTILIZA is the user id
    ''' itself, not a combo position. If an exception occurs, the rows read so far stay loaded and
    ''' their count is returned. hideMessages suppresses the error report.
    ''' </summary>
    Public Function LoadActivities(Optional ByVal onlyNaoClassificadas As Boolean = True, Optional ByVal theID_UTILIZA As Long = 0, Optional ByVal hideMessages As Boolean = False) As Long

        ClsSQL = New cSQL
        totWF_Activities = 0
        lstWF_Activities = Nothing
        Try
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)
            sSQL = "SELECT WF_ACTIVITIES.*, COALESCE(PESSOAS.NOME,'') AS NOME FROM WF_ACTIVITIES " & _
                    "LEFT OUTER JOIN UTILIZA ON WF_ACTIVITIES.ID_UTILIZA=UTILIZA.ID_UTILIZA " & _
                    "LEFT OUTER JOIN PESSOAS ON UTILIZA.ID_PESSOA=PESSOAS.ID_PESSOA " & _
                    IIf(onlyNaoClassificadas Or theID_UTILIZA > 0, " WHERE ", "") & _
                    IIf(onlyNaoClassificadas, " WF_ACTIVITIES.CLASSIFICADO=0", "") & " " & _
                    IIf(theID_UTILIZA > 0, IIf(onlyNaoClassificadas, " AND ", "") & " WF_ACTIVITIES.ID_UTILIZA=" & theID_UTILIZA, "")
            dbDataReader = ClsSQL.JExecuteSQL(sSQL)
            If ClsSQL.ErrorNumber = 0 Then
                Do While dbDataReader.Read
                    totWF_Activities = totWF_Activities + 1
                    ReDim Preserve lstWF_Activities(totWF_Activities)
                    With lstWF_Activities(totWF_Activities)
                        .theID_GLOBAL_ACTIVITY = dbDataReader.Item("ID_GLOBAL_ACTIVITY")
                        .theID_ACTIVITY = dbDataReader.Item("ID_ACTIVITY")
                        .theID_WF_STATUS = dbDataReader.Item("ID_WF_STATUS")
                        .theACTIVITY_COUNTER = dbDataReader.Item("ACTIVITY_COUNTER")
                        .theIS_DOC = CBool(IIf(dbDataReader.Item("IS_DOC") = 1, True, False))
                        .theFULLPATH = Trim(dbDataReader.Item("FULLPATH"))
                        .theID_VISUAL = dbDataReader.Item("ID_VISUAL")
                        .theDES = Trim(dbDataReader.Item("DES"))
                        .theDATAHORA = DataHora2DateTimeStr(CDbl(dbDataReader.Item("DATAHORA")))
                        .theID_UTILIZA = dbDataReader.Item("ID_UTILIZA")
                        If Trim(dbDataReader.Item("NOME")) = "" Then
                            .theNOME = "-----"
                        Else
                            .theNOME = Trim(Cifrar(dbDataReader.Item("NOME")))
                        End If
                        .theTABELA = dbDataReader.Item("TABELA")
                        .theCAMPO = dbDataReader.Item("CAMPO")
                        .theID_CAMPO = dbDataReader.Item("ID_CAMPO")
                        .theID_T_CAMPO = dbDataReader.Item("ID_T_CAMPO")
                        .theCLASSIFICADO = CBool(IIf(dbDataReader.Item("CLASSIFICADO") = 1, True, False))
                        Dim rowData(dbDataReader.FieldCount) As Object
                        rowData(0) = .theID_GLOBAL_ACTIVITY
                        rowData(1) = .theID_WF_STATUS
                        rowData(2) = .theACTIVITY_COUNTER
                        rowData(3) = .theID_ACTIVITY
                        rowData(4) = .theDATAHORA
                        rowData(5) = .theID_UTILIZA
                        rowData(6) = .theNOME
                        rowData(7) = .theIS_DOC
                        rowData(8) = .theFULLPATH
                        rowData(9) = .theID_VISUAL
                        rowData(10) = .theDES
                        rowData(11) = .theTABELA
                        rowData(12) = .theCAMPO
                        rowData(13) = .theID_CAMPO
                        rowData(14) = .theID_T_CAMPO
                        rowData(15) = .theCLASSIFICADO
                    End With
                Loop
            End If
            ClsSQL.SqlCloseConnection()
        Catch ex As Exception
            If Not hideMessages Then ProcessError("LoadActivities", 0, ex.Message, ex.ToString, "Selnefen.MileVex.JGWFLib.M_DatabaseIO")
        Finally
            ClsSQL = Nothing
            dbDataReader = Nothing
        End Try

        LoadActivities = totWF_Activities
    End Function
    ''' <summary>
    ''' Hands selected activities to another user. Each original row is marked classified with the
    ''' current time and the rule. A copy is then inserted as a new unclassified activity assigned
    ''' to theID_UTILIZA. lstWF_Activities must already be loaded, because theSelectedList holds
    ''' indices into it.
    ''' </summary>
    Public Sub Delegar(ByVal theID_UTILIZA As Long, ByVal theNOME As String, Optional ByVal theSelectedList() As Long = Nothing, Optional ByVal theID_REGRA As Long = 0, Optional ByVal hideMessages As Boolean = False)
        Dim sSQL As String
        Dim theI, theL, theM As Long
        Dim theNewID As Long
        Dim theNewID_ACTIVITY_COUNTER As Long

        ClsSQL = New cSQL
        Try

            ' With UBound equal to theM, positions 0 to theM - 1 are processed, so n selections
            ' are passed in an array dimensioned to n. Example: ReDim sel(2) with sel(0)=4 and
            ' sel(1)=7 delegates lstWF_Activities(4) and lstWF_Activities(7). A Nothing array
            ' makes UBound throw, and the Catch reports it.
            theM = UBound(theSelectedList)
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)
            For theI = 1 To theM

                ' Str pads positive numbers with a leading space, which Trim removes.
                sSQL = "UPDATE WF_ACTIVITIES SET " & _
                       "CLASSIFICADO=1, " & _
                       "DATAHORA=" & DateParts2DataHora(Now.Year, Now.Month, Now.Day, Now.Hour, Now.Minute, Now.Second) & ", " & _
                       "ID_REGRA=" & Trim(Str(theID_REGRA)) & "  " & _
                       "WHERE ID_GLOBAL_ACTIVITY=" & lstWF_Activities(theSelectedList(theI - 1)).theID_GLOBAL_ACTIVITY


                theL = ClsSQL.JExecuteSQL(sSQL, True)
                ' The copy is made only when the update touched exactly one row. An update that
                ' matched nothing without an error is passed over silently.
                If theL = 1 Then
                    'Obtem maximo id para nova acvtividade
                    sSQL = "SELECT COALESCE(MAX(ID_GLOBAL_ACTIVITY),0) AS TOTAL FROM WF_ACTIVITIES"
                    dbDataReader = ClsSQL.JExecuteSQL(sSQL)
                    If ClsSQL.ErrorNumber = 0 Then
                        dbDataReader.Read()

                        If dbDataReader.HasRows Then
                            theNewID = dbDataReader.Item("TOTAL")
                        End If
                    End If
                    ' The new global id is MAX + 1 over the whole table. When the table is empty,
                    ' COALESCE gives 0 and the id becomes 1. Example: MAX 120 gives 121.
                    theNewID = theNewID + 1
                    'Obtem maximo id_ACTIVITY_COUNTER para nova acvtividade
                    sSQL = "SELECT COALESCE(MAX(ACTIVITY_COUNTER),0) AS TOTAL FROM WF_ACTIVITIES WHERE ID_ACTIVITY=" & lstWF_Activities(theSelectedList(theI - 1)).theID_ACTIVITY
                    dbDataReader = ClsSQL.JExecuteSQL(sSQL)
                    If ClsSQL.ErrorNumber = 0 Then
                        dbDataReader.Read()
                        If dbDataReader.HasRows Then
                            theNewID_ACTIVITY_COUNTER = dbDataReader.Item("TOTAL")
                        End If
                    End If
                    ' The counter continues the sequence for the same ID_ACTIVITY. Example:
                    ' existing counters 1 to 3 give 4.
                    theNewID_ACTIVITY_COUNTER = theNewID_ACTIVITY_COUNTER + 1
                    ' The copy keeps the activity, status, path, visual id and description. It
                    ' sets IS_DOC to 1, clears the table, field and link ids, leaves CLASSIFICADO
                    ' at 0 and records the same rule id, so it shows up again among unclassified
                    ' work for the new user.
                    sSQL = "INSERT INTO WF_ACTIVITIES(ID_GLOBAL_ACTIVITY,ID_ACTIVITY,ID_WF_STATUS,ACTIVITY_COUNTER,IS_DOC,FULLPATH,ID_VISUAL,DES,DATAHORA,ID_UTILIZA,TABELA,CAMPO,ID_CAMPO,ID_T_CAMPO,CLASSIFICADO,ID_REGRA) " & _
                           "VALUES (" & theNewID & "," & lstWF_Activities(theSelectedList(theI - 1)).theID_ACTIVITY & "," & lstWF_Activities(theSelectedList(theI - 1)).theID_WF_STATUS & "," & theNewID_ACTIVITY_COUNTER & ",1,'" & Replace(lstWF_Activities(theSelectedList(theI - 1)).theFULLPATH, "'", "''") & "'," & _
                           lstWF_Activities(theSelectedList(theI - 1)).theID_VISUAL & ",'" & Replace(lstWF_Activities(theSelectedList(theI - 1)).theDES, "'", "''") & "'," & _
                           DateParts2DataHora(Now.Year, Now.Month, Now.Day, Now.Hour, Now.Minute, Now.Second) & "," & theID_UTILIZA & ",'','',0,0,0," & Trim(Str(theID_REGRA)) & ")"
                    theL = ClsSQL.JExecuteSQL(sSQL, True)
                ElseIf ClsSQL.ErrorNumber <> 0 Then
                    ProcessError("Delegar", ClsSQL.ErrorNumber, ClsSQL.ErrorDescription, sSQL, "JalvoRa")
                End If
            Next
            ' The message reports theM, and it appears only when the last statement run in the
            ' loop returned 1. It does not count individual successes.
            If theL = 1 Then
                If Not hideMessages Then MsgBox(theM & " actividade(s) delegada(s) com sucesso para o utilizador <" & theNOME & ">.")
            End If
            ClsSQL.SqlCloseConnection()
        Catch ex As Exception
            If Not hideMessages Then ProcessError("Delegar", 0, ex.Message, ex.ToString, "Selnefen.MileVex.JGWFLib.M_DatabaseIO")
        Finally
            ClsSQL = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Lists top-level, non-contentious clients (CONTENCIOSO=0, ID_PARENT=0) that have no HISTORIC
    ''' row; the LEFT JOIN with IS NULL keeps only clients missing from HISTORIC. orderByNumero only
    ''' decides whether the text reads 'NUMERO - NOME' or 'NOME - NUMERO'. The query has no ORDER
    ''' BY.
    ''' </summary>
    Public Sub LoadClientes(ByRef theCombo As ComboBox, Optional ByVal selectedID As Long = 0, Optional ByVal orderByNumero As Boolean = True)
        Dim selectedIndex As Long
        ClsSQL = New cSQL
        isLoadingClientes = True
        totClientes = 0
        lstClientes = Nothing
        arrayClientes.Clear()
        ' Unbinding first lets arrayClientes be cleared and refilled. If no rows come back, the
        ' combo stays unbound.
        theCombo.DataSource = Nothing
        Try
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)
            sSQL = "SELECT CLIENTES.ID_CLIENTE, CLIENTES.NUMERO, PESSOAS.NOME " & _
                    "FROM CLIENTES INNER JOIN PESSOAS ON CLIENTES.ID_PESSOA=PESSOAS.ID_PESSOA " & _
                    "LEFT OUTER JOIN HISTORIC ON CLIENTES.ID_CLIENTE=HISTORIC.ID_CLIENTE " & _
                    "WHERE CLIENTES.CONTENCIOSO=0 AND CLIENTES.ID_PARENT=0 AND HISTORIC.ID_CLIENTE IS NULL"
            dbDataReader = ClsSQL.JExecuteSQL(sSQL)
            If ClsSQL.ErrorNumber = 0 Then
                Do While dbDataReader.Read
                    If totClientes = 0 Then
                        arrayClientes.Add(New ValueDescriptionPair(0, ""))
                        If selectedID = 0 Then selectedIndex = 0
                    End If
                    totClientes = totClientes + 1
                    ReDim Preserve lstClientes(totClientes)
                    lstClientes(totClientes).theID = dbDataReader.Item("ID_CLIENTE")
                    If orderByNumero Then
                        lstClientes(totClientes).theDES = Trim(dbDataReader.Item("NUMERO")) & " - " & Trim(Cifrar(dbDataReader.Item("NOME")))
                    Else
                        lstClientes(totClientes).theDES = Trim(Cifrar(dbDataReader.Item("NOME"))) & " - " & Trim(dbDataReader.Item("NUMERO"))
                    End If
                    arrayClientes.Add(New ValueDescriptionPair(lstClientes(totClientes).theID, lstClientes(totClientes).theDES))
                    ' selectedIndex ends as the wanted ID when that client is listed, and as 0
                    ' otherwise.
                    If selectedID = lstClientes(totClientes).theID Then selectedIndex = selectedID
                Loop
            End If
            If totClientes > 0 Then
                With theCombo
                    .DisplayMember = "Description"
                    .ValueMember = "Value"
                    .DataSource = arrayClientes
                End With
            End If
            ClsSQL.SqlCloseConnection()
        Catch ex As Exception
            ProcessError("LoadClientes", 0, ex.Message, ex.ToString, "Selnefen.MileVex.JGWFLib.M_DatabaseIO")
        Finally
            ClsSQL = Nothing
            dbDataReader = Nothing
        End Try

        ' Selection matches Values: selectedIndex 42 picks the item whose Value is 42, and 0 picks
        ' the blank entry. There are totClientes + 1 items, which the loop covers exactly.
        If theCombo.Items.Count > 0 Then
            For theI As Long = 1 To totClientes + 1
                If selectedIndex = DirectCast(theCombo.Items(theI - 1), MileVex.JGWFLib.ValueDescriptionPair).Value Then
                    theCombo.SelectedIndex = theI - 1
                    Exit For
                End If
            Next
        End If
        isLoadingClientes = False
    End Sub
    ''' <summary>
    ''' Same client list as LoadClientes, bound to arrayFindClientes. The blank entry is added
    ''' before the query, so the combo is bound even when no client is returned. It shares
    ''' totClientes and lstClientes with LoadClientes, so those describe whichever routine ran last.
    ''' </summary>
    Public Sub LoadFindClientes(ByRef theCombo As ComboBox, Optional ByVal selectedID As Long = 0, Optional ByVal orderByNumero As Boolean = True)
        Dim selectedIndex As Long
        ClsSQL = New cSQL
        isLoadingClientes = True
        totClientes = 0
        lstClientes = Nothing
        arrayFindClientes.Clear()
        theCombo.DataSource = Nothing
        arrayFindClientes.Add(New ValueDescriptionPair(0, ""))
        Try
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)
            sSQL = "SELECT CLIENTES.ID_CLIENTE, CLIENTES.NUMERO, PESSOAS.NOME " & _
                    "FROM CLIENTES INNER JOIN PESSOAS ON CLIENTES.ID_PESSOA=PESSOAS.ID_PESSOA " & _
                    "LEFT OUTER JOIN HISTORIC ON CLIENTES.ID_CLIENTE=HISTORIC.ID_CLIENTE " & _
                    "WHERE CLIENTES.CONTENCIOSO=0 AND CLIENTES.ID_PARENT=0 AND HISTORIC.ID_CLIENTE IS NULL"
            dbDataReader = ClsSQL.JExecuteSQL(sSQL)
            If ClsSQL.ErrorNumber = 0 Then
                Do While dbDataReader.Read
                    If totClientes = 0 Then
                        If selectedID = 0 Then selectedIndex = 0
                    End If
                    totClientes = totClientes + 1
                    ReDim Preserve lstClientes(totClientes)
                    lstClientes(totClientes).theID = dbDataReader.Item("ID_CLIENTE")
                    If orderByNumero Then
                        lstClientes(totClientes).theDES = Trim(dbDataReader.Item("NUMERO")) & " - " & Trim(Cifrar(dbDataReader.Item("NOME")))
                    Else
                        lstClientes(totClientes).theDES = Trim(Cifrar(dbDataReader.Item("NOME"))) & " - " & Trim(dbDataReader.Item("NUMERO"))
                    End If
                    arrayFindClientes.Add(New ValueDescriptionPair(lstClientes(totClientes).theID, lstClientes(totClientes).theDES))
                    If selectedID = lstClientes(totClientes).theID Then selectedIndex = selectedID
                Loop
            End If
            With theCombo
                .DisplayMember = "Description"
                .ValueMember = "Value"
                .DataSource = arrayFindClientes
            End With
            ClsSQL.SqlCloseConnection()
        Catch ex As Exception
            ProcessError("LoadClientes", 0, ex.Message, ex.ToString, "Selnefen.MileVex.JGWFLib.M_DatabaseIO")
        Finally
            ClsSQL = Nothing
            dbDataReader = Nothing
        End Try

        If theCombo.Items.Count > 0 Then
            For theI As Long = 1 To totClientes + 1
                If selectedIndex = DirectCast(theCombo.Items(theI - 1), MileVex.JGWFLib.ValueDescriptionPair).Value Then
                    theCombo.SelectedIndex = theI - 1
                    Exit For
                End If
            Next
        End If
        isLoadingClientes = False
    End Sub
    ''' <summary>
    ''' Lists contentious sub-clients (CONTENCIOSO=1) of one parent client, excluding any in
    ''' HISTORIC. The parent is theID_CLIENTE when positive, and selectedID_CLIENTE otherwise; with
    ''' both 0 the query asks for ID_PARENT=0. Example: theID_CLIENTE 0 and selectedID_CLIENTE 12
    ''' give ID_PARENT=12.
    ''' </summary>
    Public Sub LoadPCs(ByRef theCombo As ComboBox, Optional ByVal selectedID As Long = 0, Optional ByVal orderByNumero As Boolean = True, Optional ByVal selectedID_CLIENTE As Long = 0, Optional ByVal theID_CLIENTE As Long = 0)
        Dim selectedIndex As Long

        ClsSQL = New cSQL
        isLoadingPCs = True
        totPCs = 0
        lstPCs = Nothing
        arrayPCs.Clear()
        theCombo.DataSource = Nothing
        Try
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)
            sSQL = "SELECT CLIENTES.ID_CLIENTE, CLIENTES.NUMERO, PESSOAS.NOME " & _
                    "FROM CLIENTES INNER JOIN PESSOAS ON CLIENTES.ID_PESSOA=PESSOAS.ID_PESSOA " & _
                    "LEFT OUTER JOIN HISTORIC ON CLIENTES.ID_CLIENTE=HISTORIC.ID_CLIENTE " & _
                    "WHERE CLIENTES.CONTENCIOSO=1 " & _
                    "AND CLIENTES.ID_PARENT=" & IIf(theID_CLIENTE > 0, theID_CLIENTE, selectedID_CLIENTE) & " " & _
                    "AND HISTORIC.ID_CLIENTE IS NULL"
            dbDataReader = ClsSQL.JExecuteSQL(sSQL)
            If ClsSQL.ErrorNumber = 0 Then
                Do While dbDataReader.Read
                    If totPCs = 0 Then
                        arrayPCs.Add(New ValueDescriptionPair(0, ""))
                        If selectedID = 0 Then selectedIndex = 0
                    End If
                    totPCs = totPCs + 1
                    ReDim Preserve lstPCs(totPCs)
                    lstPCs(totPCs).theID = dbDataReader.Item("ID_CLIENTE")
                    If orderByNumero Then
                        lstPCs(totPCs).theDES = Trim(dbDataReader.Item("NUMERO")) & " - " & Trim(Cifrar(dbDataReader.Item("NOME")))
                    Else
                        lstPCs(totPCs).theDES = Trim(Cifrar(dbDataReader.Item("NOME"))) & " - " & Trim(dbDataReader.Item("NUMERO"))
                    End If
                    arrayPCs.Add(New ValueDescriptionPair(lstPCs(totPCs).theID, lstPCs(totPCs).theDES))
                    If selectedID = lstPCs(totPCs).theID Then selectedIndex = selectedID
                Loop
            End If
            If totPCs > 0 Then
                With theCombo
                    .DisplayMember = "Description"
                    .ValueMember = "Value"
                    .DataSource = arrayPCs
                End With
            End If
            ClsSQL.SqlCloseConnection()
        Catch ex As Exception
            ProcessError("LoadPCs", 0, ex.Message, ex.ToString, "Selnefen.MileVex.JGWFLib.M_DatabaseIO")
        Finally
            ClsSQL = Nothing
            dbDataReader = Nothing
        End Try

        ' Same Value-based selection as LoadClientes, covering the blank entry plus totPCs rows.
        If theCombo.Items.Count > 0 Then
            For theI As Long = 1 To totPCs + 1
                If selectedIndex = DirectCast(theCombo.Items(theI - 1), MileVex.JGWFLib.ValueDescriptionPair).Value Then
                    theCombo.SelectedIndex = theI - 1
                    Exit For
                End If
            Next
        End If
        isLoadingPCs = False
    End Sub
    ''' <summary>
    ''' Same query as LoadPCs, bound to arrayFindPCs. The blank entry is added up front, so the
    ''' combo is always bound. totPCs and lstPCs are shared with LoadPCs.
    ''' </summary>
    Public Sub LoadFindPCs(ByRef theCombo As ComboBox, Optional ByVal selectedID As Long = 0, Optional ByVal orderByNumero As Boolean = True, Optional ByVal selectedID_CLIENTE As Long = 0, Optional ByVal theID_CLIENTE As Long = 0)
        Dim selectedIndex As Long

        ClsSQL = New cSQL
        isLoadingPCs = True
        totPCs = 0
        lstPCs = Nothing
        arrayFindPCs.Clear()
        theCombo.DataSource = Nothing
        arrayFindPCs.Add(New ValueDescriptionPair(0, ""))
        Try
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)
            sSQL = "SELECT CLIENTES.ID_CLIENTE, CLIENTES.NUMERO, PESSOAS.NOME " & _
                    "FROM CLIENTES INNER JOIN PESSOAS ON CLIENTES.ID_PESSOA=PESSOAS.ID_PESSOA " & _
                    "LEFT OUTER JOIN HISTORIC ON CLIENTES.ID_CLIENTE=HISTORIC.ID_CLIENTE " & _
                    "WHERE CLIENTES.CONTENCIOSO=1 " & _
                    "AND CLIENTES.ID_PARENT=" & IIf(theID_CLIENTE > 0, theID_CLIENTE, selectedID_CLIENTE) & " " & _
                    "AND HISTORIC.ID_CLIENTE IS NULL"
            dbDataReader = ClsSQL.JExecuteSQL(sSQL)
            If ClsSQL.ErrorNumber = 0 Then
                Do While dbDataReader.Read
                    If totPCs = 0 Then
                        If selectedID = 0 Then selectedIndex = 0
                    End If
                    totPCs = totPCs + 1
                    ReDim Preserve lstPCs(totPCs)
                    lstPCs(totPCs).theID = dbDataReader.Item("ID_CLIENTE")
                    If orderByNumero Then
                        lstPCs(totPCs).theDES = Trim(dbDataReader.Item("NUMERO")) & " - " & Trim(Cifrar(dbDataReader.Item("NOME")))
                    Else
                        lstPCs(totPCs).theDES = Trim(Cifrar(dbDataReader.Item("NOME"))) & " - " & Trim(dbDataReader.Item("NUMERO"))
                    End If
                    arrayFindPCs.Add(New ValueDescriptionPair(lstPCs(totPCs).theID, lstPCs(totPCs).theDES))
                    If selectedID = lstPCs(totPCs).theID Then selectedIndex = selectedID
                Loop
            End If
            With theCombo
                .DisplayMember = "Description"
                .ValueMember = "Value"
                .DataSource = arrayFindPCs
            End With
            ClsSQL.SqlCloseConnection()
        Catch ex As Exception
            ProcessError("LoadPCs", 0, ex.Message, ex.ToString, "Selnefen.MileVex.JGWFLib.M_DatabaseIO")
        Finally
            ClsSQL = Nothing
            dbDataReader = Nothing
        End Try

        If theCombo.Items.Count > 0 Then
            For theI As Long = 1 To totPCs + 1
                If selectedIndex = DirectCast(theCombo.Items(theI - 1), MileVex.JGWFLib.ValueDescriptionPair).Value Then
                    theCombo.SelectedIndex = theI - 1
                    Exit For
                End If
            Next
        End If
        isLoadingPCs = False
    End Sub
    ''' <summary>
    ''' Lists a client's folders that have no HISTORIC row, sorted by NUMERO or DES to match the
    ''' text layout. The client is theID_CLIENTE when positive, and selectedID_CLIENTE otherwise.
    ''' </summary>
    Public Sub LoadPastas(ByRef theCombo As ComboBox, Optional ByVal selectedID As Long = 0, Optional ByVal orderByNumero As Boolean = True, Optional ByVal selectedID_CLIENTE As Long = 0, Optional ByVal isPC As Boolean = False, Optional ByVal theID_CLIENTE As Long = 0)
        Dim selectedIndex As Long
        ClsSQL = New cSQL
        isLoadingPastas = True
        totPastas = 0
        lstPastas = Nothing
        arrayPastas.Clear()
        theCombo.DataSource = Nothing
        Try
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)
            ' Both branches build the same statement, so isPC does not change which folders are
            ' read.
            If Not isPC Then
                sSQL = "SELECT PASTAS.ID_PASTA, PASTAS.NUMERO, PASTAS.DES " & _
                        "FROM PASTAS LEFT OUTER JOIN HISTORIC ON PASTAS.ID_PASTA=HISTORIC.ID_PASTA " & _
                        "WHERE PASTAS.ID_CLIENTE=" & IIf(theID_CLIENTE > 0, theID_CLIENTE, selectedID_CLIENTE) & " " & _
                        "AND HISTORIC.ID_PASTA IS NULL " & _
                        "ORDER BY " & IIf(orderByNumero, "NUMERO", "DES")
            Else
                sSQL = "SELECT PASTAS.ID_PASTA, PASTAS.NUMERO, PASTAS.DES " & _
                        "FROM PASTAS LEFT OUTER JOIN HISTORIC ON PASTAS.ID_PASTA=HISTORIC.ID_PASTA " & _
                        "WHERE PASTAS.ID_CLIENTE=" & IIf(theID_CLIENTE > 0, theID_CLIENTE, selectedID_CLIENTE) & " " & _
                        "AND HISTORIC.ID_PASTA IS NULL " & _
                        "ORDER BY " & IIf(orderByNumero, "NUMERO", "DES")
            End If
            dbDataReader = ClsSQL.JExecuteSQL(sSQL)
            If ClsSQL.ErrorNumber = 0 Then
                Do While dbDataReader.Read
                    If totPastas = 0 Then
                        arrayPastas.Add(New ValueDescriptionPair(0, ""))
                        If selectedID = 0 Then selectedIndex = 0
                    End If
                    totPastas = totPastas + 1
                    ReDim Preserve lstPastas(totPastas)
                    lstPastas(totPastas).theID = dbDataReader.Item("ID_PASTA")
                    If orderByNumero Then
                        lstPastas(totPastas).theDES = Trim(dbDataReader.Item("NUMERO")) & " - " & Trim(dbDataReader.Item("DES"))
                    Else
                        lstPastas(totPastas).theDES = Trim(dbDataReader.Item("DES")) & " - " & Trim(dbDataReader.Item("NUMERO"))
                    End If
                    theCombo.Items.Add(lstPastas(totPastas).theDES)
                    arrayPastas.Add(New ValueDescriptionPair(lstPastas(totPastas).theID, lstPastas(totPastas).theDES))
                    If selectedID = lstPastas(totPastas).theID Then selectedIndex = selectedID

                Loop
            End If
            If totPastas > 0 Then
                With theCombo
                    .DisplayMember = "Description"
                    .ValueMember = "Value"
                    .DataSource = arrayPastas
                End With
            End If
            ClsSQL.SqlCloseConnection()
        Catch ex As Exception
            ProcessError("LoadPastas", 0, ex.Message, ex.ToString, "Selnefen.MileVex.JGWFLib.M_DatabaseIO")
        Finally
            ClsSQL = Nothing
            dbDataReader = Nothing
        End Try

        If theCombo.Items.Count > 0 Then
            For theI As Long = 1 To totPastas + 1
                If selectedIndex = DirectCast(theCombo.Items(theI - 1), MileVex.JGWFLib.ValueDescriptionPair).Value Then
                    theCombo.SelectedIndex = theI - 1
                    Exit For
                End If
            Next
        End If
        isLoadingPastas = False
    End Sub
    ''' <summary>
    ''' Lists a folder's processes that have no HISTORIC row, sorted to match the text. The folder
    ''' is theID_PASTA when positive, and selectedID_PASTA otherwise.
    ''' </summary>
    Public Sub LoadProcessos(ByRef theCombo As ComboBox, Optional ByVal selectedID As Long = 0, Optional ByVal orderByNumero As Boolean = True, Optional ByVal selectedID_PASTA As Long = 0, Optional ByVal theID_PASTA As Long = 0)
        Dim selectedIndex As Long
        ClsSQL = New cSQL
        isLoadingProcessos = True
        totProcessos = 0
        lstProcessos = Nothing
        arrayProcessos.Clear()
        theCombo.DataSource = Nothing
        Try
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)
            sSQL = "SELECT [PROC].ID_PROC, [PROC].NUMERO, [PROC].DES " & _
                    "FROM [PROC] LEFT OUTER JOIN HISTORIC ON [PROC].ID_PROC=HISTORIC.ID_PROC " & _
                    "WHERE [PROC].ID_PASTA=" & IIf(theID_PASTA > 0, theID_PASTA, selectedID_PASTA) & " " & _
                    "AND HISTORIC.ID_PROC IS NULL " & _
                    "ORDER BY " & IIf(orderByNumero, "NUMERO", "DES")
            dbDataReader = ClsSQL.JExecuteSQL(sSQL)
            If ClsSQL.ErrorNumber = 0 Then
                Do While dbDataReader.Read
                    If totProcessos = 0 Then
                        arrayProcessos.Add(New ValueDescriptionPair(0, ""))
                        If selectedID = 0 Then selectedIndex = 0
                    End If
                    totProcessos = totProcessos + 1
                    ReDim Preserve lstProcessos(totProcessos)
                    lstProcessos(totProcessos).theID = dbDataReader.Item("ID_PROC")
                    If orderByNumero Then
                        lstProcessos(totProcessos).theDES = Trim(dbDataReader.Item("NUMERO")) & " - " & Trim(dbDataReader.Item("DES"))
                    Else
                        lstProcessos(totProcessos).theDES = Trim(dbDataReader.Item("DES")) & " - " & Trim(dbDataReader.Item("NUMERO"))
                    End If
                    arrayProcessos.Add(New ValueDescriptionPair(lstProcessos(totProcessos).theID, lstProcessos(totProcessos).theDES))
                    If selectedID = lstProcessos(totProcessos).theID Then selectedIndex = selectedID
                Loop
            End If
            If totProcessos > 0 Then
                With theCombo
                    .DisplayMember = "Description"
                    .ValueMember = "Value"
                    .DataSource = arrayProcessos
                End With
            End If
            ClsSQL.SqlCloseConnection()
        Catch ex As Exception
            ProcessError("LoadProcessos", 0, ex.Message, ex.ToString, "Selnefen.MileVex.JGWFLib.M_DatabaseIO")
        Finally
            ClsSQL = Nothing
            dbDataReader = Nothing
        End Try

        If theCombo.Items.Count > 0 Then
            For theI As Long = 1 To totProcessos + 1
                If selectedIndex = DirectCast(theCombo.Items(theI - 1), MileVex.JGWFLib.ValueDescriptionPair).Value Then
                    theCombo.SelectedIndex = theI - 1
                    Exit For
                End If
            Next
        End If
        isLoadingProcessos = False
    End Sub
    ''' <summary>
    ''' Lists a folder's tasks that have a DET row, with each description passed through Cifrar.
    ''' There is no ORDER BY. The folder id follows the same precedence as in LoadProcessos.
    ''' </summary>
    Public Sub LoadTarefas(ByRef theCombo As ComboBox, Optional ByVal selectedID As Long = 0, Optional ByVal selectedID_PASTA As Long = 0, Optional ByVal theID_PASTA As Long = 0)
        Dim selectedIndex As Long

        ClsSQL = New cSQL
        isLoadingTarefas = True
        totTarefas = 0
        lstTarefas = Nothing
        arrayTarefas.Clear()
        theCombo.DataSource = Nothing
        Try
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)
            sSQL = "SELECT ID_TAREFA, DES FROM TAREFAS " & _
                    "INNER JOIN DET ON TAREFAS.ID_DET=DET.ID_DET " & _
                    "WHERE TAREFAS.ID_PASTA=" & IIf(theID_PASTA > 0, theID_PASTA, selectedID_PASTA)
            dbDataReader = ClsSQL.JExecuteSQL(sSQL)
            If ClsSQL.ErrorNumber = 0 Then
                Do While dbDataReader.Read
                    If totTarefas = 0 Then
                        arrayTarefas.Add(New ValueDescriptionPair(0, ""))
                        If selectedID = 0 Then selectedIndex = 0
                    End If
                    totTarefas = totTarefas + 1
                    ReDim Preserve lstTarefas(totTarefas)
                    lstTarefas(totTarefas).theID = dbDataReader.Item("ID_TAREFA")
                    lstTarefas(totTarefas).theDES = Trim(Cifrar(dbDataReader.Item("DES")))
                    arrayTarefas.Add(New ValueDescriptionPair(lstTarefas(totTarefas).theID, lstTarefas(totTarefas).theDES))
                    If selectedID = lstTarefas(totTarefas).theID Then selectedIndex = selectedID
                Loop
            End If
            If totTarefas > 0 Then
                With theCombo
                    .DisplayMember = "Description"
                    .ValueMember = "Value"
                    .DataSource = arrayTarefas
                End With
            End If
            ClsSQL.SqlCloseConnection()
        Catch ex As Exception
            ProcessError("LoadTarefas", 0, ex.Message, ex.ToString, "Selnefen.MileVex.JGWFLib.M_DatabaseIO")
        Finally
            ClsSQL = Nothing
            dbDataReader = Nothing
        End Try

        If theCombo.Items.Count > 0 Then
            For theI As Long = 1 To totTarefas + 1
                If selectedIndex = DirectCast(theCombo.Items(theI - 1), MileVex.JGWFLib.ValueDescriptionPair).Value Then
                    theCombo.SelectedIndex = theI - 1
                    Exit For
                End If
            Next
        End If
        isLoadingTarefas = False
    End Sub
    ''' <summary>
    ''' Lists a process's acts that have a DET row, with each description passed through Cifrar. The
    ''' process is theID_PROC when positive, and selectedID_PROC otherwise.
    ''' </summary>
    Public Sub LoadActos(ByRef theCombo As ComboBox, Optional ByVal selectedID As Long = 0, Optional ByVal selectedID_PROC As Long = 0, Optional ByVal theID_PROC As Long = 0)
        ClsSQL = New cSQL
        isLoadingActos = True
        totActos = 0
        lstActos = Nothing
        arrayActos.Clear()
        theCombo.DataSource = Nothing
        Try
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)
            sSQL = "SELECT ID_ACTO, DES FROM ACTOS " & _
                    "INNER JOIN DET ON ACTOS.ID_DET=DET.ID_DET " & _
                    "WHERE ACTOS.ID_PROC=" & IIf(theID_PROC > 0, theID_PROC, selectedID_PROC)
            dbDataReader = ClsSQL.JExecuteSQL(sSQL)
            If ClsSQL.ErrorNumber = 0 Then
                Do While dbDataReader.Read
                    If totActos = 0 Then
                        arrayActos.Add(New ValueDescriptionPair(0, ""))
                    End If
                    totActos = totActos + 1
                    ReDim Preserve lstActos(totActos)
                    lstActos(totActos).theID = dbDataReader.Item("ID_ACTO")
                    lstActos(totActos).theDES = Trim(Cifrar(dbDataReader.Item("DES")))
                    arrayActos.Add(New ValueDescriptionPair(lstActos(totActos).theID, lstActos(totActos).theDES))
                Loop
            End If
            If totActos > 0 Then
                With theCombo
                    .DisplayMember = "Description"
                    .ValueMember = "Value"
                    .DataSource = arrayActos
                End With
            End If
            ClsSQL.SqlCloseConnection()
        Catch ex As Exception
            ProcessError("LoadActos", 0, ex.Message, ex.ToString, "Selnefen.MileVex.JGWFLib.M_DatabaseIO")
        Finally
            ClsSQL = Nothing
            dbDataReader = Nothing
        End Try

        ' There is no target variable here: selectedID is matched against Values directly. An id
        ' not in the list leaves the selection as binding set it, and 0 selects the blank entry.
        If theCombo.Items.Count > 0 Then
            For theI As Long = 1 To totActos + 1
                If selectedID = DirectCast(theCombo.Items(theI - 1), MileVex.JGWFLib.ValueDescriptionPair).Value Then
                    theCombo.SelectedIndex = theI - 1
                    Exit For
                End If
            Next
        End If
        isLoadingActos = False
    End Sub
    ''' <summary>
    ''' Returns the DET id of a task, or of an act when theID_TAREFA is not positive, and 0 when no
    ''' row is found. The local ClsSQL hides the module field, so this call neither replaces nor
    ''' clears the shared instance. It still writes the shared sSQL and dbDataReader.
    ''' </summary>
    Public Function GetID_DET_From_TarefaActo(ByVal theID_TAREFA As Long, ByVal theID_ACTO As Long) As Long
        Dim ClsSQL As cSQL

        ClsSQL = New cSQL
        GetID_DET_From_TarefaActo = 0
        Try
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)
            If theID_TAREFA > 0 Then
                sSQL = "SELECT ID_DET FROM TAREFAS WHERE ID_TAREFA=" & theID_TAREFA
            Else
                sSQL = "SELECT ID_DET FROM ACTOS WHERE ID_ACTO=" & theID_ACTO
            End If
            dbDataReader = ClsSQL.JExecuteSQL(sSQL)
            If ClsSQL.ErrorNumber = 0 Then
                If dbDataReader.HasRows Then
                    dbDataReader.Read()
                    GetID_DET_From_TarefaActo = dbDataReader.Item("ID_DET")
                End If
            End If
            ClsSQL.SqlCloseConnection()
        Catch ex As Exception
            ProcessError("GetID_DET_From_TarefaActo", 0, ex.Message, ex.ToString, "Selnefen.MileVex.JGWFLib.M_DatabaseIO")
        End Try
    End Function
    ''' <summary>
    ''' Saves a rule and returns its id. When theID_REGRA is positive and exactly one row changes,
    ''' it is an update; otherwise it is an insert with MAX(ID_REGRA) + 1. The return value starts
    ''' as theID_REGRA, so a failed insert returns the id passed in, which is 0 for a new rule.
    ''' </summary>
    Public Function GravarRegra(ByVal theID_REGRA As Long, ByVal theDES As String, ByVal theKEYWORD As String, ByVal theTIPO As Long, ByVal theID_UTILIZA As Long, ByVal theID_CLIENTE As Long, ByVal theID_PC As Long, ByVal theID_PASTA As Long, ByVal theID_TAREFA As Long, ByVal theID_PROC As Long, ByVal theID_ACTO As Long, ByVal theID_DET As Long, ByVal theCriarDET As Boolean, ByVal theACTIVA As Boolean, ByVal SearchField As Integer, EXECUTARDILIGENCIA As Integer, ByVal TRATARNOMEAGRAVAR As Integer, ByVal REPLACECHAR As String, ByVal SPLITCHAR As String, ByVal TASKNAME As String, ByVal ID_CLIENTE_FIND As Long, ByVal ID_PCT_FIND As Long) As Long
        Dim ClsSQL As cSQL

        ClsSQL = New cSQL
        GravarRegra = theID_REGRA
        Dim theIDRegra_NEW As Long = 0
        Try
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)
            ' A rule tied to a task or act but with no DET gets its DET looked up first. The task
            ' wins when both ids are set.
            If theID_DET = 0 And (theID_TAREFA + theID_ACTO) > 0 Then
                theID_DET = GetID_DET_From_TarefaActo(theID_TAREFA, theID_ACTO)
            End If
            If theID_REGRA > 0 Then
                sSQL = "UPDATE WF_REGRAS SET " & _
                       "DES='" & Replace(theDES, "'", "''") & "', KEYWORD='" & Replace(theKEYWORD, "'", "''") & "', TIPO=" & theTIPO & ", ID_UTILIZA=" & theID_UTILIZA & ", ID_CLIENTE=" & theID_CLIENTE & ", ID_PC=" & theID_PC & ", ID_PASTA=" & theID_PASTA & ", ID_PROC=" & theID_PROC & ", ID_TAREFA=" & theID_TAREFA & ", ID_ACTO=" & theID_ACTO & ", ID_DET=" & theID_DET & ", CRIARDET=" & IIf(theCriarDET, "1", "0") & ", " & _
                        "ACTIVA=" & IIf(theACTIVA, "1", "0") & ", " & _
                        "SEARCHFIELD=" & SearchField & ", " & _
                        "EXECUTARDILIGENCIA=" & EXECUTARDILIGENCIA & ", " & _
                        "TRATARNOMEAGRAVAR=" & TRATARNOMEAGRAVAR & ", " & _
                        "REPLACECHAR='" & Replace(REPLACECHAR, "'", "''") & "', " & _
                        "SPLITCHAR='" & Replace(SPLITCHAR, "'", "''") & "', " & _
                        "TASKNAME='" & Replace(TASKNAME, "'", "''") & "', " & _
                        "ID_CLIENTE_FIND=" & ID_CLIENTE_FIND & ", " & _
                        "ID_PCT_FIND=" & ID_PCT_FIND & " " & _
                       "WHERE ID_REGRA=" & theID_REGRA

                ' An update that does not hit exactly one row, such as an id no longer in the
                ' table, falls through to the insert, and the rule is saved under a new id.
                If ClsSQL.JExecuteSQL(sSQL, True) = 1 Then
                    ClsSQL.SqlCloseConnection()
                    Exit Function
                End If
            End If
            sSQL = "SELECT COALESCE(MAX(ID_REGRA),0) AS TOTAL FROM WF_REGRAS"
            dbDataReader = ClsSQL.JExecuteSQL(sSQL)
            If ClsSQL.ErrorNumber = 0 Then
                dbDataReader.Read()
                If dbDataReader.HasRows Then
                    theIDRegra_NEW = dbDataReader.Item("TOTAL")
                End If
            End If
            ' Example: MAX 7 gives new rule id 8, which is returned only if the insert reports no
            ' error.
            theIDRegra_NEW = theIDRegra_NEW + 1
            ' Booleans are written as 1 or 0, and text fields have single quotes doubled. The
            ' column list and the VALUES list must stay in the same order.
            sSQL = "INSERT INTO WF_REGRAS (ID_REGRA, DES, KEYWORD, TIPO, ID_UTILIZA, ID_CLIENTE, ID_PC, ID_PASTA, ID_PROC, ID_TAREFA, ID_ACTO, ID_DET, CRIARDET, ACTIVA,SEARCHFIELD,EXECUTARDILIGENCIA,TRATARNOMEAGRAVAR,REPLACECHAR,SPLITCHAR, TASKNAME, ID_CLIENTE_FIND, ID_PCT_FIND) " & _
                   "VALUES (" & Trim(Str(theIDRegra_NEW)) & ", '" & Replace(theDES, "'", "''") & "', '" & Replace(theKEYWORD, "'", "''") & "', " & theTIPO & ", " & theID_UTILIZA & ", " & theID_CLIENTE & ", " & theID_PC & ", " & theID_PASTA & ", " & theID_PROC & ", " & theID_TAREFA & ", " & theID_ACTO & ", " & theID_DET & ", " & IIf(theCriarDET, "1", "0") & ", " & IIf(theACTIVA, "1", "0") & "" & _
                   ", " & SearchField & "" & _
                   ", " & EXECUTARDILIGENCIA & "" & _
                   ", " & TRATARNOMEAGRAVAR & "" & _
                   ", " & "'" & Replace(REPLACECHAR, "'", "''") & "'" & _
                   ", " & "'" & Replace(SPLITCHAR, "'", "''") & "'" & _
                   ", " & "'" & Replace(TASKNAME, "'", "''") & "'" & _
                   ", " & "" & ID_CLIENTE_FIND & "" & _
                   ", " & "" & ID_PCT_FIND & " " & _
                   ")"

            ClsSQL.JExecuteSQL(sSQL, True)
            If ClsSQL.ErrorNumber = 0 Then
                GravarRegra = theIDRegra_NEW
            End If
            ClsSQL.SqlCloseConnection()
        Catch ex As Exception
            ProcessError("GravarRegra", 0, ex.Message, ex.ToString, "Selnefen.MileVex.JGWFLib.M_DatabaseIO")
        End Try

    End Function
    ''' <summary>
    ''' Registers a workflow class once. If a row's trimmed WF_CLASSNAME matches theWF_ClassName
    ''' ignoring case, its ID_WF is returned. Otherwise a new row is inserted with MAX(ID_WF) + 1
    ''' and that id is returned. The result is 0 when the insert reports an error or an exception
    ''' occurs.
    ''' </summary>
    Public Function AddWF2DB(ByVal theWF_Name As String, ByVal theWF_ClassName As String, ByVal theWF_Max As Long, ByVal theWF_IsReporting As Boolean) As Long
        Dim ClsSQL As cSQL

        ClsSQL = New cSQL
        AddWF2DB = 0
        Dim theID_WF_NEW As Long = 0
        Try
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)
            sSQL = "SELECT ID_WF FROM WF_WORKFLOWS WHERE UPPER(RTRIM(WF_CLASSNAME))='" & Replace(UCase(theWF_ClassName), "'", "''") & "'"
            dbDataReader = ClsSQL.JExecuteSQL(sSQL)
            If ClsSQL.ErrorNumber = 0 Then
                If dbDataReader.HasRows Then
                    dbDataReader.Read()
                    AddWF2DB = dbDataReader.Item("ID_WF")
                    ClsSQL.SqlCloseConnection()
                    ' Exit Try leaves the block without reaching the insert, and the Catch is not
                    ' run.
                    Exit Try
                End If
            End If

            sSQL = "SELECT COALESCE(MAX(ID_WF),0) AS TOTAL FROM WF_WORKFLOWS"
            dbDataReader = ClsSQL.JExecuteSQL(sSQL)
            If ClsSQL.ErrorNumber = 0 Then
                dbDataReader.Read()
                If dbDataReader.HasRows Then
                    theID_WF_NEW = dbDataReader.Item("TOTAL")
                End If
            End If
            theID_WF_NEW = theID_WF_NEW + 1

            sSQL = "INSERT INTO WF_WORKFLOWS (ID_WF, WF_DES, WF_CLASSNAME, WF_MAX, IS_REPORTING) " & _
                   "VALUES (" & Trim(Str(theID_WF_NEW)) & ", '" & Replace(theWF_Name, "'", "''") & "', '" & Replace(theWF_ClassName, "'", "''") & "', " & Trim(Str(theWF_Max)) & ", " & IIf(theWF_IsReporting, "1", "0") & ")"

            ClsSQL.JExecuteSQL(sSQL, True)
            If ClsSQL.ErrorNumber = 0 Then
                AddWF2DB = theID_WF_NEW
            End If
            ClsSQL.SqlCloseConnection()
        Catch ex As Exception
            ProcessError("AddWF2DB", 0, ex.Message, ex.ToString, "Selnefen.MileVex.JGWFLib.M_DatabaseIO")
        End Try

    End Function
    ''' <summary>
    ''' Deletes every WF_ACTIVITIES row with this global id, then the file of that name in the
    ''' pre-classified folder. The file is removed whether or not a row was deleted. File errors are
    ''' swallowed by the inner Try, so they never reach ProcessError.
    ''' </summary>
    Public Sub ApagarActividade(ByVal theID_GLOBAL_ACTIVITY As Long, ByVal theFileName As String)
        Dim ClsSQL As cSQL

        ClsSQL = New cSQL
        Try
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)
            sSQL = "DELETE FROM WF_ACTIVITIES WHERE ID_GLOBAL_ACTIVITY=" & theID_GLOBAL_ACTIVITY
            ClsSQL.JExecuteSQL(sSQL, True)
            ClsSQL.SqlCloseConnection()
            Try
                Dim FName As String = PP.Paths.DocPreClassificados & theFileName
                ' Dir returns an empty string when the file is absent, so Kill is called only on
                ' an existing file.
                If Dir(FName) <> "" Then
                    Kill(FName)
                End If
            Catch ex As Exception
            End Try
        Catch ex As Exception
            ProcessError("ApagarActividade", 0, ex.Message, ex.ToString, "Selnefen.MileVex.JGWFLib.M_DatabaseIO")
        End Try

    End Sub
    ''' <summary>
    ''' Deletes one rule by id. The success message depends only on ErrorNumber being 0, so it also
    ''' appears when no row matched.
    ''' </summary>
    Public Sub ApagarRegra(ByVal theID_REGRA As Long)
        Dim ClsSQL As cSQL

        ClsSQL = New cSQL
        Try
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)
            sSQL = "DELETE FROM WF_REGRAS WHERE ID_REGRA=" & theID_REGRA
            ClsSQL.JExecuteSQL(sSQL, True)
            If ClsSQL.ErrorNumber = 0 Then
                MsgBox("Regra apagada com sucesso.", MsgBoxStyle.Information)
            End If
            ClsSQL.SqlCloseConnection()
        Catch ex As Exception
            ProcessError("ApagarRegra", 0, ex.Message, ex.ToString, "Selnefen.MileVex.JGWFLib.M_DatabaseIO")
        End Try

    End Sub
    ''' <summary>
    ''' Loads rules into a combo. Only one rule is loaded when theID_REGRA, or failing that
    ''' selectedID_REGRA, is positive; otherwise all rules are loaded. The text is the id with at
    ''' least two digits, then the description, then ' (inactiva)' when ACTIVA is not 1. Example: id
    ''' 7, 'Faturas' and ACTIVA 0 give '07 - Faturas (inactiva)'.
    ''' </summary>
    Public Sub LoadRegras(ByRef theCombo As ComboBox, Optional ByVal selectedID As Long = 0, Optional ByVal selectedID_REGRA As Long = 0, Optional ByVal theID_REGRA As Long = 0)
        Dim selectedIndex As Long
        ClsSQL = New cSQL
        isLoadingRegras = True
        totRegras = 0
        lstRegras = Nothing
        arrayRegras.Clear()
        theCombo.DataSource = Nothing
        Try
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)
            sSQL = "SELECT ID_REGRA, DES, ACTIVA FROM WF_REGRAS " & IIf(theID_REGRA > 0, "WHERE ID_REGRA=" & theID_REGRA, IIf(selectedID_REGRA > 0, "WHERE ID_REGRA=" & selectedID_REGRA, ""))
            dbDataReader = ClsSQL.JExecuteSQL(sSQL)
            If ClsSQL.ErrorNumber = 0 Then
                Do While dbDataReader.Read
                    If totRegras = 0 Then
                        arrayRegras.Add(New ValueDescriptionPair(0, ""))
                        If selectedID = 0 Then selectedIndex = 0
                    End If
                    totRegras = totRegras + 1
                    ReDim Preserve lstRegras(totRegras)
                    lstRegras(totRegras).theID = dbDataReader.Item("ID_REGRA")
                    lstRegras(totRegras).theDES = Format(lstRegras(totRegras).theID, "00") & " - " & Trim(dbDataReader.Item("DES")) & IIf(dbDataReader.Item("ACTIVA") <> "1", " (inactiva)", "")
                    arrayRegras.Add(New ValueDescriptionPair(lstRegras(totRegras).theID, lstRegras(totRegras).theDES))
                    If selectedID = lstRegras(totRegras).theID Then
                        totRegras = totRegras
                    End If
                Loop
            End If
            If totRegras > 0 Then
                With theCombo
                    .DisplayMember = "Description"
                    .ValueMember = "Value"
                    .DataSource = arrayRegras
                End With
            End If
            ClsSQL.SqlCloseConnection()
        Catch ex As Exception
            ProcessError("LoadRegras", 0, ex.Message, ex.ToString, "Selnefen.MileVex.JGWFLib.M_DatabaseIO")
        Finally
            ClsSQL = Nothing
            dbDataReader = Nothing
        End Try

        ' Selection here is by position. selectedIndex is 0, so the blank entry is selected
        ' whenever the combo has items.
        If theCombo.Items.Count > 0 And selectedIndex <= theCombo.Items.Count Then
            theCombo.SelectedIndex = selectedIndex
        End If
        isLoadingRegras = False
    End Sub

    ''' <summary>
    ''' Reads every WF_REGRAS column into theRegras from index 1, without touching any combo.
    ''' lstRegras and arrayRegras are emptied, and totRegras ends as the rule count.
    ''' </summary>
    Public Sub LoadRegrasList()
        ClsSQL = New cSQL
        isLoadingRegras = True
        totRegras = 0
        lstRegras = Nothing
        arrayRegras.Clear()
        Try
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)
            sSQL = "SELECT * FROM WF_REGRAS "
            dbDataReader = ClsSQL.JExecuteSQL(sSQL)
            If ClsSQL.ErrorNumber = 0 Then
                Do While dbDataReader.Read
                    totRegras = totRegras + 1
                    ReDim Preserve theRegras(totRegras)
                    With theRegras(totRegras)
                        .theID_REGRA = dbDataReader.Item("ID_REGRA")
                        .theDES = Trim(dbDataReader.Item("DES"))
                        .theKEYWORD = Trim(dbDataReader.Item("KEYWORD"))
                        .theTIPO = dbDataReader.Item("TIPO")
                        .theID_UTILIZA = dbDataReader.Item("ID_UTILIZA")
                        .theID_CLIENTE = dbDataReader.Item("ID_CLIENTE")
                        .theID_PC = dbDataReader.Item("ID_PC")
                        .theID_PASTA = dbDataReader.Item("ID_PASTA")
                        .theID_PROC = dbDataReader.Item("ID_PROC")
                        .theID_TAREFA = dbDataReader.Item("ID_TAREFA")
                        .theID_ACTO = dbDataReader.Item("ID_ACTO")
                        .theID_DET = dbDataReader.Item("ID_DET")
                        ' CRIARDET and ACTIVA are True only when stored as 1.
                        .theCRIARDET = dbDataReader.Item("CRIARDET") = 1
                        .theACTIVA = dbDataReader.Item("ACTIVA") = 1
                        .theSearchField = 0
                        ' Columns that may be NULL default to 0 or an empty string. The two _FIND
                        ' ids are trimmed as text and then converted to Long.
                        If Not IsDBNull(dbDataReader.Item("SEARCHFIELD")) Then .theSearchField = dbDataReader.Item("SEARCHFIELD")
                        .theEXECUTARDILIGENCIA = 0
                        If Not IsDBNull(dbDataReader.Item("EXECUTARDILIGENCIA")) Then .theEXECUTARDILIGENCIA = dbDataReader.Item("EXECUTARDILIGENCIA")
                        .theTRATARNOMEAGRAVAR = 0
                        If Not IsDBNull(dbDataReader.Item("TRATARNOMEAGRAVAR")) Then .theTRATARNOMEAGRAVAR = dbDataReader.Item("TRATARNOMEAGRAVAR")
                        .theREPLACECHAR = ""
                        If Not IsDBNull(dbDataReader.Item("REPLACECHAR")) Then .theREPLACECHAR = Trim(dbDataReader.Item("REPLACECHAR"))
                        .theSPLITCHAR = ""
                        If Not IsDBNull(dbDataReader.Item("SPLITCHAR")) Then .theSPLITCHAR = Trim(dbDataReader.Item("SPLITCHAR"))
                        .TaskName = ""
                        If Not IsDBNull(dbDataReader.Item("TASKNAME")) Then .TaskName = Trim(dbDataReader.Item("TASKNAME"))
                        .TheID_ClIENTE_FIND = 0
                        If Not IsDBNull(dbDataReader.Item("ID_ClIENTE_FIND")) Then .TheID_ClIENTE_FIND = Trim(dbDataReader.Item("ID_ClIENTE_FIND"))
                        .TheID_PCT_FIND = 0
                        If Not IsDBNull(dbDataReader.Item("ID_PCT_FIND")) Then .TheID_PCT_FIND = Trim(dbDataReader.Item("ID_PCT_FIND"))
                    End With
                Loop
            End If
            ClsSQL.SqlCloseConnection()
        Catch ex As Exception
            ProcessError("LoadRegrasList", 0, ex.Message, ex.ToString, "Selnefen.MileVex.JGWFLib.M_DatabaseIO")
        Finally
            ClsSQL = Nothing
            dbDataReader = Nothing
        End Try

        isLoadingRegras = False
    End Sub

    ''' <summary>
    ''' Files each selected pre-classified activity as a document and links it to a task or act. For
    ''' each item it reserves a DOC id with a blank row and copies the file to
    ''' Doc\&lt;year&gt;\&lt;month&gt;\&lt;id&gt;.&lt;EXT&gt;. It then fills that DOC row, points
    ''' the activity at the new path and deletes the source. Finally it finds or creates the task or
    ''' act, sets DOC.ID_DET and marks the activity classified with its link and rule.
    ''' theSelectedList follows the Delegar convention.
    ''' </summary>
    Public Sub Classificar(ByVal theSelectedList() As Long, ByVal selectedID_CLIENTE As Long, ByVal selectedClienteNOME As String, ByVal selectedID_PC As Long, ByVal selectedID_PASTA As Long, ByVal selectedID_TAREFA As Long, ByVal selectedID_PROC As Long, ByVal selectedID_ACTO As Long, Optional ByVal criarTarefaActo As Boolean = False, Optional ByVal theID_REGRA As Long = 0, Optional ByVal hideMessages As Boolean = False, Optional EXECUTARDILIGENCIA As Integer = 0, Optional DESC_DOC As String = "", Optional ByVal selectedID_utiliza As Long = 0, Optional ByVal DESC_TASK As String = "")
        Dim theID_DOC As Long
        Dim theDOC_DES As String
        Dim theID_DET As Long
        Dim theFULLPATH_New As String
        Dim theEXTENSAO As String
        Dim theID_VISUAL As Long

        Dim theI, theJ, theM As Long
        Dim closeAll As Boolean
        Dim wasMoved As Boolean
        Dim theSQLSTR As String = ""
        ClsSQL = New cSQL
        Try
            theM = UBound(theSelectedList)
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)
            For theI = 1 To theM
                closeAll = False
                theID_DET = 0
                theJ = 0
' Retry point for reserving a DOC id: MAX(ID_DOC) + 1 is taken and a blank DOC row is inserted
' under it. Example: MAX 500 reserves 501. An insert that fails with an error jumps back here for
' a fresh MAX. theJ counts every failed read or insert, up to five.
TryAJAIPD:
                theID_DOC = 0
                Do While theJ < 5 And theID_DOC = 0
                    theSQLSTR = "SELECT COALESCE(MAX(ID_DOC),0) AS TOTAL FROM DOC"
                    dbDataReader = ClsSQL.JExecuteSQL(theSQLSTR, True, False)
                    If ClsSQL.ErrorNumber = 0 Then
                        dbDataReader.Read()
                        If dbDataReader.HasRows Then
                            theID_DOC = dbDataReader.Item("TOTAL")
                            theID_DOC = theID_DOC + 1
                            theSQLSTR = "INSERT INTO DOC(ID_DOC, ID_DET, FULLPATH, ID_VISUAL, DES, DATA, PADRAO, TRACKING, ID_DOC_FINAL, AUTO_TAGS, AUTO_OPENXML) " & _
                                        "VALUES (" & theID_DOC & "," & 0 & ",'" & "" & "'," & 0 & ",'" & "" & "', '" & "" & "',0,0,0,0,0)"
                            ' Success ends the loop. So does an insert that returns something
                            ' other than 1 without an error, in which case the id is kept.
                            If ClsSQL.JExecuteSQL(theSQLSTR, True) <> 1 Then
                                If ClsSQL.ErrorNumber <> 0 Then
                                    ProcessError("Classificar", ClsSQL.ErrorNumber, ClsSQL.ErrorDescription, theSQLSTR, "JalvoRa")
                                    theJ = theJ + 1
                                    If theJ >= 5 Then
                                        Exit Do
                                    Else
                                        GoTo TryAJAIPD
                                    End If
                                End If
                            End If
                        End If
                    Else
                        ProcessError("Classificar", ClsSQL.ErrorNumber, ClsSQL.ErrorDescription, theSQLSTR, "JalvoRa")
                        theJ = theJ + 1
                    End If
                Loop

                ' The upper-cased extension and the id padded to eight digits name the new file.
                ' Example: id 501 and a source whose extension is pdf give 00000501.PDF, stored as
                ' <year>\<two-digit month>\00000501.PDF relative to PP.Paths.Doc.
                theEXTENSAO = UCase$(GetExtensionFromFilename(lstWF_Activities(theSelectedList(theI - 1)).theFULLPATH))
                theFULLPATH_New = ""
                theDOC_DES = Format$(theID_DOC, "00000000") & "." & theEXTENSAO
                theFULLPATH_New = CStr(Now.Year) & "\" & Format$(Now.Month, "00") & "\" & theDOC_DES
                theID_VISUAL = lstWF_Activities(theSelectedList(theI - 1)).theID_VISUAL
                ' When the activity has no visual id, one is looked up in VISUAL by extension.
                If theID_VISUAL = 0 Then
                    theID_VISUAL = ClsSQL.GetValueFromStr("VISUAL", "EXTENSAO", theEXTENSAO, "ID_VISUAL")
                    If ClsSQL.ErrorNumber <> 0 Then
                        ProcessError("Classificar", ClsSQL.ErrorNumber, ClsSQL.ErrorDescription, theSQLSTR, "JalvoRa")
                    End If
                End If
                wasMoved = False

                ' Any older file at the target path is deleted, and the year and month folders are
                ' created when missing. The file is then copied, not moved; the source is deleted
                ' only after the DOC row is filled. If any step throws, wasMoved stays False and
                ' the item is left unclassified, with its blank DOC row still in place.
                Try
                    If Dir(PP.Paths.Doc & theFULLPATH_New) <> "" Then
                        Kill(PP.Paths.Doc & theFULLPATH_New)
                    End If
                    If Dir(PP.Paths.Doc & Format$(Now.Year, "0000"), FileAttribute.Directory) = "" Then
                        MkDir(PP.Paths.Doc & Format$(Now.Year, "0000"))
                    End If
                    If Dir(PP.Paths.Doc & Format$(Now.Year, "0000") & "\" & Format$(Now.Month, "00"), FileAttribute.Directory) = "" Then
                        MkDir(PP.Paths.Doc & Format$(Now.Year, "0000") & "\" & Format$(Now.Month, "00"))
                    End If

                    FileIO.FileSystem.CopyFile(PP.Paths.DocPreClassificados & lstWF_Activities(theSelectedList(theI - 1)).theFULLPATH, PP.Paths.Doc & theFULLPATH_New)
                    wasMoved = True
                Catch ex As Exception
                    ProcessError("Classificar", Err.Number, Err.Description, ex.ToString, "JalvoRa")
                End Try

                If wasMoved Then
                    theJ = 0
                    ' Fills the reserved DOC row. ID_DET stays 0 for now and is set once the task
                    ' or act is known. The row also gets the new path, the visual id, DESC_DOC as
                    ' the description for every selected item, and the current date as yyyy-MM-dd
                    ' text. Up to five failures with an error are retried; a non-1 result without
                    ' an error ends the attempt without linking.
                    Do
                        theSQLSTR = "UPDATE DOC SET " & _
                                    "ID_DET = " & theID_DET & ", " & _
                                    "FULLPATH = '" & Replace(theFULLPATH_New, "'", "''") & "', " & _
                                    "ID_VISUAL = " & theID_VISUAL & ", " & _
                                    "DES = '" & Replace(DESC_DOC, "'", "''") & "', " & _
                                    "DATA = '" & Format$(Now.Year, "0000") & "-" & Format$(Now.Month, "00") & "-" & Format$(Now.Day, "00") & "', " & _
                                    "PADRAO = " & 0 & ", " & _
                                    "TRACKING = " & 0 & ", " & _
                                    "ID_DOC_FINAL = " & 0 & ", " & _
                                    "AUTO_TAGS = " & 0 & ", " & _
                                    "AUTO_OPENXML = " & 0 & " " & _
                                    "WHERE ID_DOC =  " & theID_DOC

                        If ClsSQL.JExecuteSQL(theSQLSTR, True) = 1 Then
                            theSQLSTR = "UPDATE WF_ACTIVITIES SET " & _
                                        "FULLPATH='" & Replace(theFULLPATH_New, "'", "''") & "'" & _
                                        " WHERE ID_GLOBAL_ACTIVITY=" & lstWF_Activities(theSelectedList(theI - 1)).theID_GLOBAL_ACTIVITY
                            If ClsSQL.JExecuteSQL(theSQLSTR, True) <> 1 Then
                                If ClsSQL.ErrorNumber <> 0 Then
                                    ProcessError("Classificar", ClsSQL.ErrorNumber, ClsSQL.ErrorDescription, theSQLSTR, "JalvoRa")
                                End If
                            End If
                            ' Kill throws when the source is gone. That exception reaches the
                            ' outer Catch and stops the remaining items.
                            Kill(PP.Paths.DocPreClassificados & lstWF_Activities(theSelectedList(theI - 1)).theFULLPATH)
                            closeAll = True
                            Exit Do
                        Else
                            If ClsSQL.ErrorNumber = 0 Then Exit Do
                            ProcessError("Classificar", ClsSQL.ErrorNumber, ClsSQL.ErrorDescription, theSQLSTR, "JalvoRa")
                            theJ = theJ + 1
                        End If
                    Loop While theJ < 5

                End If
                If closeAll Then
                    ' When creating a link: with no process, a new task is created under
                    ' selectedID_PASTA; otherwise a new act is created under selectedID_PROC.
                    ' theID_DET is passed ByRef and comes back as the new DET id, which is used
                    ' for DOC.ID_DET below.
                    If criarTarefaActo Then
                        ' CriarTAREFA and CriarACTO put their own connection in ClsSQL.
                        ClsSQL.SqlCloseConnection()
                        If selectedID_PROC = 0 Then
                            lstWF_Activities(theSelectedList(theI - 1)).theTABELA = "TAREFAS"
                            lstWF_Activities(theSelectedList(theI - 1)).theCAMPO = "ID_TAREFA"
                            ' The user override must be written before CriarTAREFA runs, because
                            ' CriarTAREFA reads this activity's theID_UTILIZA to choose the DET
                            ' person.
                            If selectedID_utiliza <> 0 Then lstWF_Activities(theSelectedList(theI - 1)).theID_UTILIZA = selectedID_utiliza
                            lstWF_Activities(theSelectedList(theI - 1)).theID_CAMPO = CriarTAREFA(lstWF_Activities(theSelectedList(theI - 1)).theID_GLOBAL_ACTIVITY, theSelectedList(theI - 1), selectedID_PASTA, theID_DET, EXECUTARDILIGENCIA, DESC_TASK)
                            lstWF_Activities(theSelectedList(theI - 1)).theID_T_CAMPO = 1

                        Else
                            lstWF_Activities(theSelectedList(theI - 1)).theTABELA = "ACTOS"
                            lstWF_Activities(theSelectedList(theI - 1)).theCAMPO = "ID_ACTO"
                            If selectedID_utiliza <> 0 Then lstWF_Activities(theSelectedList(theI - 1)).theID_UTILIZA = selectedID_utiliza
                            lstWF_Activities(theSelectedList(theI - 1)).theID_CAMPO = CriarACTO(lstWF_Activities(theSelectedList(theI - 1)).theID_GLOBAL_ACTIVITY, theSelectedList(theI - 1), selectedID_PROC, theID_DET, EXECUTARDILIGENCIA, DESC_TASK)
                            lstWF_Activities(theSelectedList(theI - 1)).theID_T_CAMPO = 2
                        End If

                        ' A new connection is needed because CriarTAREFA and CriarACTO leave
                        ' ClsSQL as Nothing.
                        ClsSQL = New cSQL
                        ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)
                    Else
                        ' When linking to existing items, a task wins over an act, and the DET id
                        ' is read from the chosen row. With neither set, theID_CAMPO keeps the
                        ' value that was loaded from the database.
                        If selectedID_TAREFA > 0 Then
                            lstWF_Activities(theSelectedList(theI - 1)).theTABELA = "TAREFAS"
                            lstWF_Activities(theSelectedList(theI - 1)).theCAMPO = "ID_TAREFA"
                            lstWF_Activities(theSelectedList(theI - 1)).theID_CAMPO = selectedID_TAREFA
                            lstWF_Activities(theSelectedList(theI - 1)).theID_T_CAMPO = 1
                            theID_DET = ClsSQL.GetValueFromID("TAREFAS", "ID_TAREFA", selectedID_TAREFA, "ID_DET")
                            If ClsSQL.ErrorNumber <> 0 Then
                                ProcessError("Classificar", ClsSQL.ErrorNumber, ClsSQL.ErrorDescription, "new id_tarefa", "JalvoRa")
                            End If
                        ElseIf selectedID_ACTO > 0 Then
                            lstWF_Activities(theSelectedList(theI - 1)).theTABELA = "ACTOS"
                            lstWF_Activities(theSelectedList(theI - 1)).theCAMPO = "ID_ACTO"
                            lstWF_Activities(theSelectedList(theI - 1)).theID_CAMPO = selectedID_ACTO
                            lstWF_Activities(theSelectedList(theI - 1)).theID_T_CAMPO = 2
                            theID_DET = ClsSQL.GetValueFromID("ACTOS", "ID_ACTO", selectedID_ACTO, "ID_DET")
                            If ClsSQL.ErrorNumber <> 0 Then
                                ProcessError("Classificar", ClsSQL.ErrorNumber, ClsSQL.ErrorDescription, "new id_acto", "JalvoRa")
                            End If
                        End If
                    End If
                    ' Without a positive link id, the error is logged and the activity stays
                    ' unclassified, even though its file has already been filed.
                    If lstWF_Activities(theSelectedList(theI - 1)).theID_CAMPO > 0 Then
                        ' The document is linked to the DET first. The activity is marked
                        ' classified only when that update touched exactly one row.
                        theSQLSTR = "UPDATE DOC SET ID_DET = " & theID_DET & " WHERE ID_DOC = " & theID_DOC
                        If ClsSQL.JExecuteSQL(theSQLSTR, True) = 1 Then
                            theSQLSTR = "UPDATE WF_ACTIVITIES SET " & _
                                        "CLASSIFICADO=1, " & _
                                        "DATAHORA=" & DateParts2DataHora(Now.Year, Now.Month, Now.Day, Now.Hour, Now.Minute, Now.Second) & ", " & _
                                        "TABELA='" & lstWF_Activities(theSelectedList(theI - 1)).theTABELA & "', " & _
                                        "CAMPO='" & lstWF_Activities(theSelectedList(theI - 1)).theCAMPO & "', " & _
                                        "ID_CAMPO=" & lstWF_Activities(theSelectedList(theI - 1)).theID_CAMPO & ", " & _
                                        "ID_T_CAMPO=" & lstWF_Activities(theSelectedList(theI - 1)).theID_T_CAMPO & ", " & _
                                        "ID_REGRA=" & theID_REGRA & " " & _
                                        "WHERE ID_GLOBAL_ACTIVITY=" & lstWF_Activities(theSelectedList(theI - 1)).theID_GLOBAL_ACTIVITY
                            If ClsSQL.JExecuteSQL(theSQLSTR, True) <> 1 Then
                                If ClsSQL.ErrorNumber <> 0 Then
                                    ProcessError("Classificar", ClsSQL.ErrorNumber, ClsSQL.ErrorDescription, theSQLSTR, "JalvoRa")
                                End If
                            End If
                        Else
                            If ClsSQL.ErrorNumber <> 0 Then
                                ProcessError("Classificar", ClsSQL.ErrorNumber, ClsSQL.ErrorDescription, theSQLSTR, "JalvoRa")
                            End If
                        End If
                    Else
                        ProcessError("Classificar", -1, "ID_CAMPO (ID_ACT;ID_TRAEFA) não atribuido", "", "JalvoRa")
                    End If
                End If
            Next

            ' The message reports theM and the client name, whatever happened to the individual
            ' items.
            If Not hideMessages Then MsgBox(theM & " actividade(s) classificada(s) com sucesso para o cliente <" & selectedClienteNOME & ">.")
            ClsSQL.SqlCloseConnection()
        Catch ex As Exception
            If Not hideMessages Then ProcessError("Classificar", 0, ex.Message, ex.ToString, "Selnefen.MileVex.JGWFLib.M_DatabaseIO")
        Finally
            ClsSQL = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Chooses the ID_PESSOA for a new DET from the activity's user code. -1 looks up the
    ''' sub-responsible lawyer (ADV_SUB) of the client behind the folder, or behind the process's
    ''' folder when no folder is given, using COALESCE(id_parent, id_cliente). 0 runs no query and
    ''' returns 0. Any other value is read as an ID_UTILIZA. Only the first row is used, and 0 is
    ''' returned when there is none.
    ''' </summary>
    Public Function Get_IDPessoaFrom(ByVal Tipo As Long, ByVal IDpasta As Long, ByVal IDproc As Long) As Long
        Try
            Get_IDPessoaFrom = 0
            ' Uses the module ClsSQL as it stands, so the callers (CriarTAREFA and CriarACTO) must
            ' have created it first.
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)
            Dim SQLmsg As String = ""
            Dim theSQLDataReader2 As SqlDataReader
            Select Case Tipo
                Case -1 'SUB-RESPONSÁVEL
                    ' The folder id takes precedence over the process id. When both are 0, no
                    ' query is run and the result is 0.
                    If IDpasta > 0 Then
                        SQLmsg = "SELECT UTILIZA.ID_PESSOA FROM UTILIZA INNER JOIN ADV ON UTILIZA.ID_PESSOA = ADV.ID_PESSOA " & _
                                    "INNER JOIN ADV_SUB ON ADV.ID_ADV = ADV_SUB.ID_ADV " & _
                                    "WHERE ADV_SUB.ID_CLIENTE IN (select coalesce(clientes.id_parent,clientes.id_cliente) from clientes " & _
                                    "inner join PASTAS on clientes.ID_CLIENTE = pastas.ID_CLIENTE where PASTAS.ID_PASTA = " & IDpasta & ") "
                    ElseIf IDproc > 0 Then
                        SQLmsg = "SELECT UTILIZA.ID_PESSOA FROM UTILIZA INNER JOIN ADV ON UTILIZA.ID_PESSOA = ADV.ID_PESSOA " & _
                                                            "INNER JOIN ADV_SUB ON ADV.ID_ADV = ADV_SUB.ID_ADV " & _
                                                            "WHERE ADV_SUB.ID_CLIENTE IN (select coalesce(clientes.id_parent,clientes.id_cliente) from clientes " & _
                                                            "inner join PASTAS on clientes.ID_CLIENTE = pastas.ID_CLIENTE " & _
                                                            "inner join [PROC] on PASTAS.ID_PASTA = [PROC].ID_PASTA " & _
                                                            "where [proc].ID_PROC = " & IDproc & ") "
                    End If
                Case 0 'MINHAS ACTIVIDADES
                    SQLmsg = ""
                Case Else
                    SQLmsg = "SELECT ID_PESSOA FROM UTILIZA WHERE ID_UTILIZA=" & Tipo
            End Select
            If SQLmsg <> "" Then
                theSQLDataReader2 = ClsSQL.JExecuteSQL(SQLmsg)
                If ClsSQL.ErrorNumber = 0 Then
                    theSQLDataReader2.Read()
                    If theSQLDataReader2.HasRows Then
                        Get_IDPessoaFrom = theSQLDataReader2.Item("ID_PESSOA")
                    End If
                    theSQLDataReader2.Close()
                Else
                    ProcessError("Get_IDPessoaFrom", ClsSQL.ErrorNumber, ClsSQL.ErrorDescription, SQLmsg, "JalvoRa")
                End If
                ClsSQL.JEndExecuteSQL(theSQLDataReader2)
            End If
        Catch ex As Exception
            ProcessError("Get_IDPessoaFrom", Err.Number, Err.Description, ex.ToString, "JalvoRa")
        End Try
    End Function
    ''' <summary>
    ''' Creates a DET of TIPO 1 and a TAREFAS row in folder selectedID_PASTA, returning the new task
    ''' id or 0. theID_DET is ByRef: when it is 0 on entry it receives the new DET id, which
    ''' Classificar then writes into DOC. The DET person comes from Get_IDPessoaFrom, using the
    ''' activity's user code.
    ''' </summary>
    Public Function CriarTAREFA(ByVal theID_GLOBAL_ACTIVITY As Long, ByVal theSelectedActivity As Long, ByVal selectedID_PASTA As Long, ByRef theID_DET As Long, ByVal EXECUTARDILIGENCIA As Integer, ByVal DESC As String) As Long
        Dim sSQL As String
        Dim theID_TAREFA_NEW As Long
        ClsSQL = New cSQL
        Dim theI, theJ, theID_UTILIZA_FOR_DET As Long
        CriarTAREFA = 0

        Try
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)
            theID_UTILIZA_FOR_DET = 0
            ' lstWF_Activities(theSelectedActivity).theID_UTILIZA is read here, so Classificar's
            ' user override must already be applied.
            theID_UTILIZA_FOR_DET = Get_IDPessoaFrom(lstWF_Activities(theSelectedActivity).theID_UTILIZA, selectedID_PASTA, 0)

            theJ = 0
            Do
                theI = 0
                ' Up to five attempts to read MAX(ID_DET) + 1. The loop is skipped when the caller
                ' passed a non-zero DET id, which is then used as it stands.
                Do While theI < 5 And theID_DET = 0
                    sSQL = "SELECT COALESCE(MAX(ID_DET),0) AS TOTAL FROM DET"
                    dbDataReader = ClsSQL.JExecuteSQL(sSQL, True, False)
                    If ClsSQL.ErrorNumber = 0 Then
                        dbDataReader.Read()
                        If dbDataReader.HasRows Then
                            theID_DET = dbDataReader.Item("TOTAL")
                            theID_DET = theID_DET + 1
                        End If
                        ClsSQL.JEndExecuteSQL(dbDataReader)
                    Else
                        ProcessError("CriarTarefa", ClsSQL.ErrorNumber, ClsSQL.ErrorDescription, sSQL, "JalvoRa")
                    End If
                    theI = theI + 1
                Loop
                If theID_DET <= 0 Then
                    ProcessError("CriarTarefa", -1, "ID_DET não atribuido", "", "JalvoRa")
                    Exit Do
                End If
                ' T1 to T3 get the current time. T4 gets it only when EXECUTARDILIGENCIA is
                ' non-zero, and 0 otherwise. DATAHORA stays 0 and DES starts empty.
                sSQL = "INSERT INTO DET(ID_DET, ID_T_DET, ID_PESSOA, ID_DET_T_T, ID_OBS, TIPO, DES, ID_TEMPO, DURACAOTOTAL, VALORTOTAL, T1DATAHORA, T2DATAHORA, T3DATAHORA, T4DATAHORA, DATAHORA) " & _
                        "VALUES (" & _
                        theID_DET & ",0," & theID_UTILIZA_FOR_DET & ",0,0,1,'',0,0,0.0," & DateParts2DataHora(Now.Year, Now.Month, Now.Day, Now.Hour, Now.Minute, Now.Second) & "," & DateParts2DataHora(Now.Year, Now.Month, Now.Day, Now.Hour, Now.Minute, Now.Second) & "," & DateParts2DataHora(Now.Year, Now.Month, Now.Day, Now.Hour, Now.Minute, Now.Second) & "," & IIf(EXECUTARDILIGENCIA <> 0, DateParts2DataHora(Now.Year, Now.Month, Now.Day, Now.Hour, Now.Minute, Now.Second), 0) & ",0)"
                If ClsSQL.JExecuteSQL(sSQL, True) = 1 Then

                    sSQL = "SELECT ID_DET, DES FROM DET WHERE ID_DET=" & theID_DET
                    ' The description is written afterwards through the JExecuteSQL overload that
                    ' takes table, column and value, with DESC passed through Cifrar. A failure
                    ' here is reported but does not stop task creation.
                    If ClsSQL.JExecuteSQL(sSQL, "DET", "DES", Cifrar(DESC)) <> 1 Then
                        If ClsSQL.ErrorNumber <> 0 Then
                            ProcessError("CriarTarefa", ClsSQL.ErrorNumber, ClsSQL.ErrorDescription, sSQL, "JalvoRa")
                        End If
                    End If

                    theJ = 0
                    Do
                        theI = 0
                        theID_TAREFA_NEW = 0
                        ' The task id is MAX(ID_TAREFA) + 1, with the same five-read limit. An
                        ' insert that fails with an error is retried up to five times, while a
                        ' non-1 result without an error gives up and returns 0.
                        Do While theI < 5 And theID_TAREFA_NEW = 0
                            sSQL = "SELECT COALESCE(MAX(ID_TAREFA),0) AS TOTAL FROM TAREFAS"
                            dbDataReader = ClsSQL.JExecuteSQL(sSQL, True, False)
                            If ClsSQL.ErrorNumber = 0 Then
                                dbDataReader.Read()
                                If dbDataReader.HasRows Then
                                    theID_TAREFA_NEW = dbDataReader.Item("TOTAL")
                                    theID_TAREFA_NEW = theID_TAREFA_NEW + 1
                                End If
                                ClsSQL.JEndExecuteSQL(dbDataReader)
                            Else
                                ProcessError("CriarTarefa", ClsSQL.ErrorNumber, ClsSQL.ErrorDescription, "(" & theI & ") " & sSQL, "JalvoRa")
                            End If
                            theI = theI + 1
                        Loop
                        If theID_TAREFA_NEW <= 0 Then
                            ProcessError("CriarTarefa", -1, "ID_TAREFA não atribuida", "", "JalvoRa")
                            Exit Do
                        End If
                        sSQL = "INSERT INTO TAREFAS(ID_TAREFA, ID_PASTA, ID_DET) " & _
                                    "VALUES (" & theID_TAREFA_NEW & "," & selectedID_PASTA & "," & theID_DET & ")"
                        If ClsSQL.JExecuteSQL(sSQL, True) = 1 Then
                            CriarTAREFA = theID_TAREFA_NEW
                            Exit Do
                        Else
                            If ClsSQL.ErrorNumber = 0 Then Exit Do
                            ProcessError("CriarTarefa", ClsSQL.ErrorNumber, ClsSQL.ErrorDescription, sSQL, "JalvoRa")
                            theJ = theJ + 1
                        End If
                    Loop While theJ < 5
                    ' Once the DET insert has succeeded, the outer loop ends, whatever happened to
                    ' the task insert.
                    Exit Do
                Else
                    If ClsSQL.ErrorNumber = 0 Then Exit Do
                    ProcessError("CriarTarefa", ClsSQL.ErrorNumber, ClsSQL.ErrorDescription, sSQL, "JalvoRa")
                    theJ = theJ + 1
                End If
            Loop While theJ < 5

            ClsSQL.SqlCloseConnection()
        Catch ex As Exception
            ProcessError("CriarTarefa", -1, ex.Message, ex.ToString, "JalvoRa")
        Finally
            ClsSQL = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Same sequence as CriarTAREFA, but for an act: a DET of TIPO 2 and an ACTOS row under
    ''' selectedID_PROC, returning the new act id or 0. The DET id is worked out in theID_DET_NEW
    ''' and copied to the ByRef theID_DET only after the DET insert succeeds.
    ''' </summary>
    Public Function CriarACTO(ByVal theID_GLOBAL_ACTIVITY As Long, ByVal theSelectedActivity As Long, ByVal selectedID_PROC As Long, ByRef theID_DET As Long, ByVal EXECUTARDILIGENCIA As Integer, ByVal DESC As String) As Long
        Dim sSQL As String
        Dim theID_ACTO_NEW As Long
        Dim theID_DET_NEW As Long
        ClsSQL = New cSQL
        Dim theI, theJ, theID_UTILIZA_FOR_DET As Long
        CriarACTO = 0

        Try
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)
            theID_UTILIZA_FOR_DET = 0
            ' The person lookup takes the process path of Get_IDPessoaFrom, since the folder id
            ' passed is 0.
            theID_UTILIZA_FOR_DET = Get_IDPessoaFrom(lstWF_Activities(theSelectedActivity).theID_UTILIZA, 0, selectedID_PROC)

            theJ = 0
            Do
                theI = 0
                ' A non-zero theID_DET from the caller is reused as the DET id instead of reading
                ' MAX.
                theID_DET_NEW = theID_DET
                Do While theI < 5 And theID_DET_NEW = 0
                    sSQL = "SELECT COALESCE(MAX(ID_DET),0) AS TOTAL FROM DET"
                    dbDataReader = ClsSQL.JExecuteSQL(sSQL, True, False)
                    If ClsSQL.ErrorNumber = 0 Then
                        dbDataReader.Read()
                        If dbDataReader.HasRows Then
                            theID_DET_NEW = dbDataReader.Item("TOTAL")
                            theID_DET_NEW = theID_DET_NEW + 1
                        End If
                        ClsSQL.JEndExecuteSQL(dbDataReader)
                    Else
                        ProcessError("CriarActo", ClsSQL.ErrorNumber, ClsSQL.ErrorDescription, sSQL, "JalvoRa")
                    End If
                    theI = theI + 1
                Loop
                If theID_DET_NEW <= 0 Then
                    ProcessError("CriarActo", -1, "ID_DET não atribuido", "", "JalvoRa")
                    Exit Do
                End If
                sSQL = "INSERT INTO DET(ID_DET, ID_T_DET, ID_PESSOA, ID_DET_T_T, ID_OBS, TIPO, DES, ID_TEMPO, DURACAOTOTAL, VALORTOTAL, T1DATAHORA, T2DATAHORA, T3DATAHORA, T4DATAHORA, DATAHORA) " & _
                        "VALUES (" & _
                        theID_DET_NEW & ",0," & theID_UTILIZA_FOR_DET & ",0,0,2,'',0,0,0.0," & DateParts2DataHora(Now.Year, Now.Month, Now.Day, Now.Hour, Now.Minute, Now.Second) & "," & DateParts2DataHora(Now.Year, Now.Month, Now.Day, Now.Hour, Now.Minute, Now.Second) & "," & DateParts2DataHora(Now.Year, Now.Month, Now.Day, Now.Hour, Now.Minute, Now.Second) & "," & IIf(EXECUTARDILIGENCIA <> 0, DateParts2DataHora(Now.Year, Now.Month, Now.Day, Now.Hour, Now.Minute, Now.Second), 0) & ",0)"
                If ClsSQL.JExecuteSQL(sSQL, True) = 1 Then
                    theID_DET = theID_DET_NEW

                    sSQL = "SELECT ID_DET, DES FROM DET WHERE ID_DET=" & theID_DET
                    If ClsSQL.JExecuteSQL(sSQL, "DET", "DES", Cifrar(DESC)) <> 1 Then
                        If ClsSQL.ErrorNumber <> 0 Then
                            ProcessError("CriarActo", ClsSQL.ErrorNumber, ClsSQL.ErrorDescription, sSQL, "JalvoRa")
                        End If
                    End If

                    theJ = 0
                    Do
                        theI = 0
                        theID_ACTO_NEW = 0
                        Do While theI < 5 And theID_ACTO_NEW = 0
                            sSQL = "SELECT COALESCE(MAX(ID_ACTO),0) AS TOTAL FROM ACTOS"
                            dbDataReader = ClsSQL.JExecuteSQL(sSQL, True, False)
                            If ClsSQL.ErrorNumber = 0 Then
                                dbDataReader.Read()
                                If dbDataReader.HasRows Then
                                    theID_ACTO_NEW = dbDataReader.Item("TOTAL")
                                    theID_ACTO_NEW = theID_ACTO_NEW + 1
                                End If
                                ClsSQL.JEndExecuteSQL(dbDataReader)
                            Else
                                ProcessError("CriarActo", ClsSQL.ErrorNumber, ClsSQL.ErrorDescription, sSQL, "JalvoRa")
                            End If
                            theI = theI + 1
                        Loop
                        If theID_ACTO_NEW <= 0 Then
                            ProcessError("CriarActo", -1, "ID_ACTO não atribuido", "", "JalvoRa")
                            Exit Do
                        End If
                        sSQL = "INSERT INTO ACTOS(ID_ACTO, ID_PROC, ID_DET) " & _
                                    "VALUES (" & theID_ACTO_NEW & "," & selectedID_PROC & "," & theID_DET & ")"
                        If ClsSQL.JExecuteSQL(sSQL, True) = 1 Then
                            CriarACTO = theID_ACTO_NEW
                            Exit Do
                        Else
                            If ClsSQL.ErrorNumber = 0 Then Exit Do
                            ProcessError("CriarActo", ClsSQL.ErrorNumber, ClsSQL.ErrorDescription, sSQL, "JalvoRa")
                            theJ = theJ + 1
                        End If
                    Loop While theJ < 5
                    Exit Do
                Else
                    If ClsSQL.ErrorNumber = 0 Then Exit Do
                    ProcessError("CriarActo", ClsSQL.ErrorNumber, ClsSQL.ErrorDescription, sSQL, "JalvoRa")
                    theJ = theJ + 1
                End If
            Loop While theJ < 5

            ClsSQL.SqlCloseConnection()
        Catch ex As Exception
            ProcessError("CriarActo", -1, ex.Message, ex.ToString, "JalvoRa")
        Finally
            ClsSQL = Nothing
        End Try
    End Function
#End Region 'Actividades

#Region "Classificação"

#End Region 'Classificação

#Region "Tratamento de dados"

    ''' <summary>
    ''' Generic loader for the module's list sets. The caller passes one matching set ByRef, for
    ''' example totTribunais, lstTribunais, arrayTribunais and isLoadingTribunais. The query's
    ''' column 0 is the id and column 1 the text, which is optionally passed through Cifrar. The
    ''' blank entry comes first, and the combo is bound only when rows arrive.
    ''' </summary>
    Public Sub LoadTable2Combo(ByRef theCombo As ComboBox, ByRef theArrayList As ArrayList, ByVal theSQL As String, ByRef totArray As Long, ByRef lstArray() As structCombo, ByRef isLoading As Boolean, Optional ByVal withCifra As Boolean = False, Optional ByVal selectedID As Long = 0)
        Dim selectedIndex As Long
        ClsSQL = New cSQL
        isLoading = True
        totArray = 0
        lstArray = Nothing
        theArrayList.Clear()
        Try
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)
            dbDataReader = ClsSQL.JExecuteSQL(theSQL)
            If ClsSQL.ErrorNumber = 0 Then
                Do While dbDataReader.Read
                    If totArray = 0 Then
                        theArrayList.Add(New ValueDescriptionPair(0, ""))
                        If selectedID = 0 Then selectedIndex = 0
                    End If
                    totArray = totArray + 1
                    ReDim Preserve lstArray(totArray)
                    lstArray(totArray).theID = dbDataReader.Item(0)
                    lstArray(totArray).theDES = Trim(IIf(withCifra, Cifrar(dbDataReader.Item(1)), dbDataReader.Item(1)))
                    theArrayList.Add(New ValueDescriptionPair(lstArray(totArray).theID, lstArray(totArray).theDES))
                    If selectedID = lstArray(totArray).theID Then
                        totArray = totArray
                    End If
                Loop
            End If
            If totArray > 0 Then
                With theCombo
                    .DisplayMember = "Description"
                    .ValueMember = "Value"
                    .DataSource = theArrayList
                End With
            End If
            ClsSQL.SqlCloseConnection()
        Catch ex As Exception
            ProcessError("LoadTable2Combo", 0, ex.Message, ex.ToString, "Selnefen.MileVex.JGWFLib.M_DatabaseIO")
        Finally
            ClsSQL = Nothing
            dbDataReader = Nothing
        End Try

        ' Selects by position. selectedIndex stays 0, so the blank entry is selected whenever the
        ' combo has items.
        If theCombo.Items.Count > 0 And selectedIndex <= theCombo.Items.Count Then
            theCombo.SelectedIndex = selectedIndex
        End If
        isLoading = False
    End Sub
    ''' <summary>
    ''' Looks up by ID a filter entry loaded by LoadFilterEntities. The scan starts at index 1, so
    ''' 'Especifico' is never returned. There is no Exit For, so with duplicate IDs the last match
    ''' wins. With no match, or with lstFilterEntities still Nothing (the exception is reported),
    ''' the result is an empty structure with ID 0.
    ''' </summary>
    Public Function Get_SearchFieldValues(ByVal ID As Long) As structFilterdEntities
        Get_SearchFieldValues = Nothing
        Try
            For theI As Integer = 1 To lstFilterEntities.Length - 1
                If lstFilterEntities(theI).ID = ID Then
                    Get_SearchFieldValues = lstFilterEntities(theI)
                End If
            Next
        Catch ex As Exception
            ProcessError("Get_SearchFieldValues", 0, ex.Message, ex.ToString, "Selnefen.MileVex.JGWFLib.M_DatabaseIO")
        End Try
    End Function
#End Region 'Tratamento de dados

End Module
