' Gathers, for one detail id, the values that fill the tags of a document: it works out the
' related process, folder, client and opposing party ids, runs SQL read from an XML model file,
' and turns each result column into a tag name with its value. Get_DBInfo drives the flow. It
' loads the collection settings into ColectDefinition, calls Fill_StructureAllIds to fill the
' shared AllIds, then asks GetSQLFromXML_RefEntidade for each entity's query, and that function
' reads AllIds for its WHERE clause. Each section appends to the shared ListaTags2Replce array,
' whose slot 0 stays empty, so the loops over it start at index 1. Participant, dynamic-field and
' custom-field rows add a suffix, taken from their type or field name, to each column tag. In the
' FCO1 modes, types with no row also get empty tags, and finishing steps then pad empty values,
' filter the list against the DB user tag file, and append user tags.
Imports Util.WordTags.ClsWordTags
Imports Milevex.WordTagsReplacerDBCollectorGeneric.ClsMain
Imports Util.o.Log.clsMain
Imports System.Data.SqlClient
Imports MileVex.JPM.cSQL
Imports Util.o.GenericLib.GenericLib
Imports Util.o.GenericLib.M_Cifrar
Imports System.Xml

Module M_GetDBInfo

    'Structure que guarda os Ids individuais do IdDet de entrada
    Public Structure tAllIds
        ''' <summary>
        ''' The detail id passed to Fill_StructureAllIds, stored as given; every lookup there starts
        ''' from it.
        ''' </summary>
        Dim IdDet As Long
        ''' <summary>
        ''' Folder id. It comes straight from TAREFAS when the detail has no act process, otherwise
        ''' from the process row in [PROC]. It is 0 when neither path yields a row.
        ''' </summary>
        Dim IdPasta As Long
        ''' <summary>
        ''' Process id from ACTOS for the detail. A 0 here is what sends the lookup down the TAREFAS
        ''' path.
        ''' </summary>
        Dim IdProcesso As Long

        ''' <summary>
        ''' Client id after the CLIENTES check: the parent row when ID_PARENT is above 0, otherwise
        ''' the folder's own client row.
        ''' </summary>
        Dim IdCliente As Long
        ''' <summary>
        ''' Id of the CLIENTES row that acts as opposing party. It is the folder's client when that
        ''' row has a parent or CONTENCIOSO above 0, and 0 otherwise.
        ''' </summary>
        Dim IdParteContraria As Long
    End Structure

    ''' <summary>
    ''' Shared ids that GetSQLFromXML_RefEntidade splices into its WHERE clauses, so
    ''' Fill_StructureAllIds must run before any query is built. Each Fill_StructureAllIds call
    ''' resets all four ids to 0 first.
    ''' </summary>
    Public AllIds As tAllIds

    ''' <summary>
    ''' Selects which WORDTAGS/SQL section of the XML model GetSQLFromXML_RefEntidade reads, and
    ''' which AllIds field filters it.
    ''' </summary>
    Public Enum eEntReturnType
        ''' <summary>
        ''' The only entry whose query gets no WHERE clause, so the model's own SELECT/FROM text
        ''' decides the rows; Get_DBInfo reads only the first one.
        ''' </summary>
        eert_ESCRITORIO
        eert_CLIENTE
        ''' <summary>
        ''' Also filters the CLIENTES table, but with IdParteContraria in place of IdCliente.
        ''' </summary>
        eert_PARTECONTRARIA '(Contencioso = 1)
        eert_PASTA
        eert_PROCESSO
        ''' <summary>
        ''' Participant sections. Their rows carry REF_TIPOINTERV and REF_IDTIPO control columns,
        ''' which Get_DBInfo uses to build tag suffixes and type lists rather than tags.
        ''' </summary>
        eert_INTERVENIENTES_PASTAS
        eert_INTERVENIENTES_PROCESSOS
        ''' <summary>
        ''' Custom field sections. Their rows carry the REF_IDTIPO, REF_TIPOCAMPO, REF_NOMECAMPO and
        ''' REF_ISLISTA control columns.
        ''' </summary>
        eert_CAMPOSPERSONALIZADOS_PASTAS
        eert_CAMPOSPERSONALIZADOS_PROCESSOS
        ''' <summary>
        ''' Dynamic field sections. Their rows carry the REF_NOMECAMPO and REF_IDTIPO control
        ''' columns.
        ''' </summary>
        eert_CAMPOSDINAMICOS_PASTAS
        eert_CAMPOSDINAMICOS_PROCESSOS
    End Enum

    ''' <summary>
    ''' Tag/value pairs built by Get_DBInfo. The initial ReDim leaves slot 0 blank, so the loops
    ''' over this array start at 1. Entries are appended with ReDim Preserve, one per column or
    ''' generated tag.
    ''' </summary>
    Public ListaTags2Replce() As tListaTags2Replace
    ''' <summary>
    ''' Passed as the last argument of every SetSQLServer call in this module.
    ''' </summary>
    Public INTEGRATEDSECURITY As Boolean

    'Setup file
    Public ColectDefinition As sUserConfig

    ''' <summary>
    ''' Turns a database value into tag text. DBNull gives "". A value whose right-trimmed text ends
    ''' in "@@" is passed to Cifrar with False and the result trimmed; any other value is just
    ''' trimmed. Example: "  Lisboa " gives "Lisboa". Get_DBInfo passes most column values and type
    ''' or field names through here.
    ''' </summary>
    Public Function Get_StringCifra(Str) As String
        Try
            ' Start from "" so that a DBNull input returns empty text.
            Get_StringCifra = ""
            If Not IsDBNull(Str) Then
                ' The raw value is held first, so if the next line throws, the caller gets the
                ' untrimmed input rather than empty text.
                Get_StringCifra = Str
                Get_StringCifra = IIf(Right(RTrim(Str), 2) = "@@", Trim(Cifrar(Str, False)), Trim(Str))
            End If

        Catch ex As Exception
            ' Errors are only logged. The function still returns, carrying the last value
            ' assigned.
            WriteLog("", ex.ToString, eLogtype.lt_Error, True)

        End Try
    End Function

    ''' <summary>
    ''' Pads every tag whose value is empty with Char4Replace repeated to the tag's own length, so
    ''' the tag keeps its width in the document. Example: tag "MORADA" with "*" gives "******".
    ''' Get_DBInfo calls this in every mode except rt_FCO1_EntityAndDefaultValue, where
    ''' Go_UserTagsOptimization does the same padding.
    ''' </summary>
    Public Function Go_ReplaceEmptyTags4(ByVal Char4Replace As String) As Boolean
        Try
            Dim IntA As Long

            ' Starts at 1 because slot 0 of ListaTags2Replce holds no tag.
            For IntA = 1 To UBound(ListaTags2Replce)
                ' Len(Trim(...)) = 0 treats Nothing, "" and all-space values alike as empty.
                ' Values that already hold text are never touched.
                If Len(Trim(ListaTags2Replce(IntA).Info2Replace)) = 0 Then 'Estamos no Campo !
                    'Totalmente Vazio
                    ListaTags2Replce(IntA).Info2Replace = New String(Char4Replace, Len(ListaTags2Replce(IntA).Tag2Replace))
                End If
            Next
            Exit Function

        Catch ex As Exception
            WriteLog("", ex.ToString, eLogtype.lt_Error, True)

        End Try
    End Function

    ''' <summary>
    ''' Builds the SQL for one entity. It reads the XML model file at PP.XMLPath &amp; PP.XMLModelo
    ''' on every call, joins the SELECT and FROM texts of that entity's node under WORDTAGS/SQL with
    ''' a space, and adds a WHERE clause with the matching id from AllIds. Example: eert_PASTA with
    ''' IdPasta 42 gives "&lt;SELECT&gt; &lt;FROM&gt; WHERE PASTAS.ID_PASTA = 42". Returns "" when
    ''' the file is not found. A missing node throws inside the Try, is logged, and leaves whatever
    ''' text was built so far.
    ''' </summary>
    Private Function GetSQLFromXML_RefEntidade(ByVal EntReturnType As eEntReturnType) As String
        Dim myXmlDocument As New XmlDocument

        GetSQLFromXML_RefEntidade = ""
        Try

            ' Dir returns "" when no file matches. The attribute mask lets read-only or
            ' archive-flagged files match as well as normal ones.
            If Dir(PP.XMLPath & PP.XMLModelo, FileAttribute.ReadOnly Or FileAttribute.Archive) <> "" Then

                'Carregar ficheiro XML
                myXmlDocument.Load(PP.XMLPath & PP.XMLModelo)

                Select Case EntReturnType

                    Case eEntReturnType.eert_ESCRITORIO
                        ' The node paths are fixed, so the model file must contain a SELECT and a
                        ' FROM child for each section asked for.
                        GetSQLFromXML_RefEntidade = myXmlDocument.SelectSingleNode("WORDTAGS/SQL/ESCRITORIO/SELECT").InnerText
                        GetSQLFromXML_RefEntidade = GetSQLFromXML_RefEntidade & " " & myXmlDocument.SelectSingleNode("WORDTAGS/SQL/ESCRITORIO/FROM").InnerText

                    Case eEntReturnType.eert_CLIENTE
                        GetSQLFromXML_RefEntidade = myXmlDocument.SelectSingleNode("WORDTAGS/SQL/CLIENTES/SELECT").InnerText
                        GetSQLFromXML_RefEntidade = GetSQLFromXML_RefEntidade & " " & myXmlDocument.SelectSingleNode("WORDTAGS/SQL/CLIENTES/FROM").InnerText
                        ' The ids are Long values, so they are appended as plain numbers. An id of
                        ' 0 still yields a query, and Get_DBInfo's no-row branch then emits the
                        ' column names with empty values.
                        GetSQLFromXML_RefEntidade = GetSQLFromXML_RefEntidade & " WHERE CLIENTES.ID_CLIENTE = " & AllIds.IdCliente

                    Case eEntReturnType.eert_PARTECONTRARIA
                        GetSQLFromXML_RefEntidade = myXmlDocument.SelectSingleNode("WORDTAGS/SQL/PARTES_CONTRARIAS/SELECT").InnerText
                        GetSQLFromXML_RefEntidade = GetSQLFromXML_RefEntidade & " " & myXmlDocument.SelectSingleNode("WORDTAGS/SQL/PARTES_CONTRARIAS/FROM").InnerText
                        ' The opposing party is also a CLIENTES row, so this clause filters on
                        ' CLIENTES.ID_CLIENTE; the section's FROM text must expose CLIENTES under
                        ' that name.
                        GetSQLFromXML_RefEntidade = GetSQLFromXML_RefEntidade & " WHERE CLIENTES.ID_CLIENTE = " & AllIds.IdParteContraria

                    Case eEntReturnType.eert_PASTA
                        GetSQLFromXML_RefEntidade = myXmlDocument.SelectSingleNode("WORDTAGS/SQL/PASTAS/SELECT").InnerText
                        GetSQLFromXML_RefEntidade = GetSQLFromXML_RefEntidade & " " & myXmlDocument.SelectSingleNode("WORDTAGS/SQL/PASTAS/FROM").InnerText
                        GetSQLFromXML_RefEntidade = GetSQLFromXML_RefEntidade & " WHERE PASTAS.ID_PASTA = " & AllIds.IdPasta

                    Case eEntReturnType.eert_PROCESSO
                        GetSQLFromXML_RefEntidade = myXmlDocument.SelectSingleNode("WORDTAGS/SQL/PROCESSOS/SELECT").InnerText
                        GetSQLFromXML_RefEntidade = GetSQLFromXML_RefEntidade & " " & myXmlDocument.SelectSingleNode("WORDTAGS/SQL/PROCESSOS/FROM").InnerText
                        ' Process sections filter on [PROC].ID_PROC, so their FROM text must
                        ' include [PROC] under that name; folder sections likewise need PASTAS.
                        GetSQLFromXML_RefEntidade = GetSQLFromXML_RefEntidade & " WHERE [PROC].ID_PROC = " & AllIds.IdProcesso

                    Case eEntReturnType.eert_INTERVENIENTES_PASTAS
                        GetSQLFromXML_RefEntidade = myXmlDocument.SelectSingleNode("WORDTAGS/SQL/INTERVENIENTES_PASTAS/SELECT").InnerText
                        GetSQLFromXML_RefEntidade = GetSQLFromXML_RefEntidade & " " & myXmlDocument.SelectSingleNode("WORDTAGS/SQL/INTERVENIENTES_PASTAS/FROM").InnerText
                        ' The folder-side participant, dynamic and custom field queries all filter
                        ' by IdPasta, and the process-side ones by IdProcesso.
                        GetSQLFromXML_RefEntidade = GetSQLFromXML_RefEntidade & " WHERE PASTAS.ID_PASTA = " & AllIds.IdPasta

                    Case eEntReturnType.eert_INTERVENIENTES_PROCESSOS
                        GetSQLFromXML_RefEntidade = myXmlDocument.SelectSingleNode("WORDTAGS/SQL/INTERVENIENTES_PROCESSOS/SELECT").InnerText
                        GetSQLFromXML_RefEntidade = GetSQLFromXML_RefEntidade & " " & myXmlDocument.SelectSingleNode("WORDTAGS/SQL/INTERVENIENTES_PROCESSOS/FROM").InnerText
                        GetSQLFromXML_RefEntidade = GetSQLFromXML_RefEntidade & " WHERE [PROC].ID_PROC = " & AllIds.IdProcesso

                    Case eEntReturnType.eert_CAMPOSPERSONALIZADOS_PASTAS
                        GetSQLFromXML_RefEntidade = myXmlDocument.SelectSingleNode("WORDTAGS/SQL/CAMPOSPERSONALIZADOS_PASTAS/SELECT").InnerText
                        GetSQLFromXML_RefEntidade = GetSQLFromXML_RefEntidade & " " & myXmlDocument.SelectSingleNode("WORDTAGS/SQL/CAMPOSPERSONALIZADOS_PASTAS/FROM").InnerText
                        GetSQLFromXML_RefEntidade = GetSQLFromXML_RefEntidade & " WHERE PASTAS.ID_PASTA = " & AllIds.IdPasta

                    Case eEntReturnType.eert_CAMPOSPERSONALIZADOS_PROCESSOS
                        GetSQLFromXML_RefEntidade = myXmlDocument.SelectSingleNode("WORDTAGS/SQL/CAMPOSPERSONALIZADOS_PROCESSOS/SELECT").InnerText
                        GetSQLFromXML_RefEntidade = GetSQLFromXML_RefEntidade & " " & myXmlDocument.SelectSingleNode("WORDTAGS/SQL/CAMPOSPERSONALIZADOS_PROCESSOS/FROM").InnerText
                        GetSQLFromXML_RefEntidade = GetSQLFromXML_RefEntidade & " WHERE [PROC].ID_PROC = " & AllIds.IdProcesso

                    Case eEntReturnType.eert_CAMPOSDINAMICOS_PASTAS
                        GetSQLFromXML_RefEntidade = myXmlDocument.SelectSingleNode("WORDTAGS/SQL/CAMPOSDINAMICOS_PASTAS/SELECT").InnerText
                        GetSQLFromXML_RefEntidade = GetSQLFromXML_RefEntidade & " " & myXmlDocument.SelectSingleNode("WORDTAGS/SQL/CAMPOSDINAMICOS_PASTAS/FROM").InnerText
                        GetSQLFromXML_RefEntidade = GetSQLFromXML_RefEntidade & " WHERE PASTAS.ID_PASTA = " & AllIds.IdPasta

                    Case eEntReturnType.eert_CAMPOSDINAMICOS_PROCESSOS
                        GetSQLFromXML_RefEntidade = myXmlDocument.SelectSingleNode("WORDTAGS/SQL/CAMPOSDINAMICOS_PROCESSOS/SELECT").InnerText
                        GetSQLFromXML_RefEntidade = GetSQLFromXML_RefEntidade & " " & myXmlDocument.SelectSingleNode("WORDTAGS/SQL/CAMPOSDINAMICOS_PROCESSOS/FROM").InnerText
                        GetSQLFromXML_RefEntidade = GetSQLFromXML_RefEntidade & " WHERE [PROC].ID_PROC = " & AllIds.IdProcesso

                End Select

            End If

        Catch ex As Exception
            WriteLog("", ex.ToString, eLogtype.lt_Error, True)

        Finally
            If Not myXmlDocument Is Nothing Then
                myXmlDocument = Nothing
            End If

        End Try
    End Function

    'Recolha dos Ids Seleccionados
    '-----------------------------
    '1- Processo associado ao ACTO
    '2- Pasta associada ao Processo
    '3- Se não existir Processo, associar Pasta associada à TAREFA
    '4- Do ID_PASTA associado ao Processo, retirar o ID_CLIENTE associado à PASTA
    '5- Procurar o Cliente:
    '   Se na resposta [Parent] vier >0, usar retorno como Cliente
    '   e o valor de Cliente como PC
    Private Function Fill_StructureAllIds(ByVal IdDet As Long) As Boolean
        ' Each lookup below opens its own connection with SetSQLServer and closes it with
        ' SqlCloseConnection, so the steps are separate round trips that share this one cSQL
        ' object.
        Dim mySQL As New cSQL
        Dim SQLStrg As String
        Dim ResOriginal As SqlDataReader

        ' The result becomes True only when every step ran without an exception. Finding no rows
        ' still counts as success and just leaves zeros.
        Fill_StructureAllIds = False
        Try

            ' All ids are reset first, so nothing from a previous detail leaks into the queries
            ' built from AllIds.
            AllIds.IdDet = IdDet
            AllIds.IdProcesso = 0
            AllIds.IdPasta = 0
            AllIds.IdCliente = 0
            AllIds.IdParteContraria = 0

            mySQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)
            'PROCESSO
            SQLStrg = "SELECT ID_PROC FROM ACTOS WHERE ID_DET = " & IdDet
            ResOriginal = mySQL.JExecuteSQL(SQLStrg, True, False)
            If mySQL.ErrorNumber = 0 Then
                ' Read advances to the first row. HasRows reports whether the result has any row
                ' at all, so a detail with no act leaves IdProcesso at 0.
                ResOriginal.Read()
                If ResOriginal.HasRows Then
                    AllIds.IdProcesso = ResOriginal("ID_PROC")
                End If
            End If
            mySQL.SqlCloseConnection()

            'Get PASTA From DET if Processo not exists:
            If AllIds.IdProcesso = 0 Then
                ' Only a detail with no act process falls back to TAREFAS, which gives the folder
                ' directly.
                mySQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)
                'PASTA
                SQLStrg = "SELECT ID_PASTA FROM TAREFAS WHERE ID_DET = " & IdDet
                ResOriginal = mySQL.JExecuteSQL(SQLStrg, True, False)
                If mySQL.ErrorNumber = 0 Then
                    ResOriginal.Read()
                    If ResOriginal.HasRows Then
                        AllIds.IdPasta = ResOriginal("ID_PASTA")
                    End If
                End If
                mySQL.SqlCloseConnection()
            End If

            'PASTA
            If AllIds.IdPasta = 0 And AllIds.IdProcesso > 0 Then
                ' Reached only when a process was found: its folder comes from [PROC]. When
                ' TAREFAS already gave a folder, IdProcesso is 0 and this step is skipped.
                mySQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)
                SQLStrg = "SELECT ID_PASTA FROM [PROC] WHERE ID_PROC = " & AllIds.IdProcesso
                ResOriginal = mySQL.JExecuteSQL(SQLStrg, True, False)
                If mySQL.ErrorNumber = 0 Then
                    ResOriginal.Read()
                    If ResOriginal.HasRows Then
                        AllIds.IdPasta = ResOriginal("ID_PASTA")
                    End If
                End If
                mySQL.SqlCloseConnection()
            End If

            'ID_CLIENTE
            If AllIds.IdPasta > 0 Then
                ' The folder's client. No folder means no client and no opposing party.
                mySQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)
                SQLStrg = "SELECT ID_CLIENTE FROM PASTAS WHERE ID_PASTA = " & AllIds.IdPasta
                ResOriginal = mySQL.JExecuteSQL(SQLStrg, True, False)
                If mySQL.ErrorNumber = 0 Then
                    ResOriginal.Read()
                    If ResOriginal.HasRows Then
                        AllIds.IdCliente = ResOriginal("ID_CLIENTE")
                    End If
                End If
                mySQL.SqlCloseConnection()
            End If

            'Get Final Ids for (Contencioso/Avulso)
            If AllIds.IdCliente > 0 Then
                ' Final split between client and opposing party. Example: folder client 17 with
                ' ID_PARENT 5 gives IdCliente 5 and IdParteContraria 17. Client 17 with ID_PARENT
                ' 0 and CONTENCIOSO 1 gives 17 for both ids. With both fields 0, only IdCliente is
                ' set, to 17.
                mySQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)
                SQLStrg = "SELECT ID_CLIENTE, ID_PARENT, CONTENCIOSO FROM CLIENTES WHERE ID_CLIENTE = " & AllIds.IdCliente
                ResOriginal = mySQL.JExecuteSQL(SQLStrg, True, False)
                If mySQL.ErrorNumber = 0 Then
                    ResOriginal.Read()
                    If ResOriginal.HasRows Then
                        AllIds.IdCliente = ResOriginal("ID_CLIENTE")
                        ' A row that has a parent is treated as the opposing party of that parent
                        ' client.
                        If ResOriginal("ID_PARENT") > 0 Then
                            AllIds.IdCliente = ResOriginal("ID_PARENT")
                            AllIds.IdParteContraria = ResOriginal("ID_CLIENTE")
                        Else
                            ' IdCliente keeps the value set above, so in this branch the same row
                            ' fills both ids.
                            If ResOriginal("CONTENCIOSO") > 0 Then
                                AllIds.IdParteContraria = ResOriginal("ID_CLIENTE")
                            Else
                                AllIds.IdCliente = ResOriginal("ID_CLIENTE")
                            End If
                        End If
                    End If
                End If
                mySQL.SqlCloseConnection()
            End If

            Fill_StructureAllIds = True

        Catch ex As Exception
            WriteLog("", ex.ToString, eLogtype.lt_Error, True)

        Finally
            mySQL = Nothing
            ResOriginal = Nothing

        End Try
    End Function

    'Esta função retorna o Id da pasta associada ao processo
    Private Function GetIdPastaFromProcesso(ByVal IdProc As Long) As Long
        ' Gives the folder for a process from [PROC], or 0 when the process has no row or the
        ' query fails. Here HasRows is tested before Read, and the outcome is the same as in the
        ' other lookups.
        Dim mySQL As New cSQL
        Dim SQLStrg As String
        Dim ResOriginal As SqlDataReader

        GetIdPastaFromProcesso = 0
        Try
            mySQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)
            'PASTA
            SQLStrg = "SELECT ID_PASTA FROM [PROC] WHERE ID_PROC = " & IdProc
            ResOriginal = mySQL.JExecuteSQL(SQLStrg, True, False)
            If mySQL.ErrorNumber = 0 AndAlso ResOriginal.HasRows Then
                ResOriginal.Read()
                GetIdPastaFromProcesso = ResOriginal("ID_PASTA")
            End If
            mySQL.SqlCloseConnection()

        Catch ex As Exception
            WriteLog("", ex.ToString, eLogtype.lt_Error, True)

        Finally
            ResOriginal = Nothing
            mySQL = Nothing

        End Try
    End Function

    'Esta função retorna o Id da pasta/processo associada ao IdDet
    Public Function GetIdPASPROFromDet(ByVal IdDet As Long) As String
        ' Returns the detail's owner as a prefixed id. It is "PRO" plus ID_PROC when ACTOS has a
        ' row, else "PAS" plus ID_PASTA from TAREFAS, else "". Example: act process 123 gives
        ' "PRO123". Get_DBInfo reads only the first three characters of such a string, to choose
        ' which side it queries first.
        Dim mySQL As New cSQL
        Dim SQLStrg As String
        Dim ResOriginal As SqlDataReader

        GetIdPASPROFromDet = ""
        Try
            'PROCESSO
            mySQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)
            SQLStrg = "SELECT ID_PROC FROM ACTOS WHERE ID_DET = " & IdDet
            ResOriginal = mySQL.JExecuteSQL(SQLStrg, True, False)
            If mySQL.ErrorNumber = 0 Then
                ResOriginal.Read()
                If ResOriginal.HasRows Then
                    GetIdPASPROFromDet = "PRO" & ResOriginal("ID_PROC")
                End If
            Else
                ' Unlike the other lookups, a query error here is written to the log before going
                ' on.
                WriteLog("", mySQL.ErrorDescription, eLogtype.lt_Error, True)

            End If
            mySQL.SqlCloseConnection()

            ' The folder lookup runs only when no process prefix was produced, and that includes
            ' the case where the first query failed.
            If GetIdPASPROFromDet = "" Then
                mySQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)
                'PASTA
                SQLStrg = "SELECT ID_PASTA FROM TAREFAS WHERE ID_DET = " & IdDet
                ResOriginal = mySQL.JExecuteSQL(SQLStrg, True, False)
                If mySQL.ErrorNumber = 0 Then
                    ResOriginal.Read()
                    If ResOriginal.HasRows Then
                        GetIdPASPROFromDet = "PAS" & ResOriginal("ID_PASTA")
                    End If
                Else
                    WriteLog("", mySQL.ErrorDescription, eLogtype.lt_Error, True)

                End If
                mySQL.SqlCloseConnection()
            End If

        Catch ex As Exception
            WriteLog("", ex.ToString, eLogtype.lt_Error, True)

        Finally
            mySQL = Nothing
            ResOriginal = Nothing

        End Try
    End Function

    'Esta função retorna o caminho do ficheiro associado ao documento
    Public Function GetFilePathFromDB(ByVal IdDoc As Long) As String
        ' Returns the trimmed FULLPATH of the DOC row for IdDoc. It returns "" when there is no
        ' row, the query fails, or an exception is logged.
        Dim mySQL As New cSQL
        Dim SQLStrg As String
        Dim ResOriginal As SqlDataReader

        GetFilePathFromDB = ""
        Try
            mySQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)
            SQLStrg = "SELECT FULLPATH FROM DOC WHERE ID_DOC = " & IdDoc
            ResOriginal = mySQL.JExecuteSQL(SQLStrg, True, False)

            If mySQL.ErrorNumber = 0 Then
                ResOriginal.Read()
                If ResOriginal.HasRows Then
                    GetFilePathFromDB = Trim(ResOriginal("FULLPATH"))
                End If
            End If
            mySQL.SqlCloseConnection()

        Catch ex As Exception
            WriteLog("", ex.ToString, eLogtype.lt_Error, True)

        Finally
            mySQL = Nothing
            ResOriginal = Nothing

        End Try
    End Function


    'Esta função retorna a informação associada à Lista dos Campos Personalizados
    '----------------------------------------------------------------------------
    'PARAMETROS    : Id --> Lista
    'ENTADA        : ID_CAMPOTIPO_VALOR (Lista)
    'SAIDA         : DES (Lista) ou "" se não Houver Informação
    '----------------------------------------------------------------------------
    Private Function Get_InfoCampoPersonalizadoLista(ByVal Id As String) As String
        ' Turns a stored list value id into its description from CAMPOTIPO_VALORES. Get_DBInfo
        ' calls it for custom fields whose REF_ISLISTA is true.
        Dim mySQL As New cSQL
        Dim SQLStrg As String
        Dim ResOriginal As SqlDataReader
        Dim IdNum As Long

        Get_InfoCampoPersonalizadoLista = ""
        Try
            ' Non-numeric text, including "", returns "" without touching the database, and only
            ' the parsed Long goes into the SQL text. Example: " 12 " parses to 12 and selects
            ' ID_CAMPOTIPO_VALOR = 12.
            If Not Long.TryParse(Trim(Id), IdNum) Then Exit Function

            mySQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)
            SQLStrg = "SELECT DES FROM CAMPOTIPO_VALORES WHERE ID_CAMPOTIPO_VALOR = " & IdNum
            ResOriginal = mySQL.JExecuteSQL(SQLStrg, True, False)

            If mySQL.ErrorNumber = 0 Then
                ResOriginal.Read()
                If ResOriginal.HasRows Then
                    Get_InfoCampoPersonalizadoLista = Trim(ResOriginal("DES"))
                End If
            End If
            mySQL.SqlCloseConnection()

        Catch ex As Exception
            WriteLog("", ex.ToString, eLogtype.lt_Error, True)

        Finally
            mySQL = Nothing
            ResOriginal = Nothing

        End Try
    End Function

    ''' <summary>
    ''' Replaces accented Latin letters with plain ones. Each character is judged by its Asc code in
    ''' the system's ANSI code page. Every character of the input is checked once, and a mapped one
    ''' is replaced throughout the result. Example: "Ação" gives "Acao". Control characters and
    ''' unlisted codes above 126 are left as they are.
    ''' </summary>
    Private Function Replace_CaracteresAcentuados(ByVal Str As String) As String

        Replace_CaracteresAcentuados = Str

        Try
            Dim IntA As Long
            Dim CodeNum As Integer
            Dim NewChar As String
            Dim CharA4Replace As Boolean

            ' The loop walks Str, not the result, so positions stay valid while the result string
            ' is rewritten.
            For IntA = 1 To Len(Str)
                NewChar = ""
                CodeNum = Asc(Mid(Str, IntA, 1))

                ' Printable ASCII (32 to 126) is never changed, so most characters skip the
                ' Select.
                If (CodeNum < 32) Or (CodeNum > 126) Then
                    CharA4Replace = True
                    Select Case CodeNum
                        ' Ligatures such as Æ map to a single letter, so the result can be shorter
                        ' than a strict letter-by-letter transliteration.
                        Case 192 To 198 : NewChar = "A"     '    À,Á,Â,Ã,Ä,Å,Æ --> A
                        Case 199 : NewChar = "C"            '    Ç --> C
                        Case 200 To 203 : NewChar = "E"     '    È,É,Ê,Ë --> E
                        Case 204 To 207 : NewChar = "I"     '    Ì,Í,Î,Ï --> I
                        Case 209 : NewChar = "N"            '    Ñ --> N
                        Case 210 To 214 : NewChar = "O"     '    Ò,Ó,Ô,Õ,Ö --> O
                        Case 217 To 220 : NewChar = "U"     '    Ù,Ú,Û,Ü --> U
                        Case 221 : NewChar = "Y"            '    Ý --> Y
                        Case 224 To 230 : NewChar = "a"     '    à,á,â,ã,ä,å,æ --> a
                        Case 231 : NewChar = "c"            '    ç --> c
                        Case 232 To 235 : NewChar = "e"     '    è,é,ê,ë --> e
                        Case 236 To 239 : NewChar = "i"     '    ì,í,î,ï --> i
                        Case 241 : NewChar = "n"            '    ñ --> n
                        Case 242 To 246 : NewChar = "o"     '    ò,ó,ô,õ,ö --> o
                        Case 249 To 252 : NewChar = "u"     '    ù,ú,û,ü --> u
                        Case 253, 255 : NewChar = "y"       '    ý, ÿ --> y
                        Case Else : CharA4Replace = False

                    End Select

                    If CharA4Replace Then
                        ' Replace swaps every occurrence at once, so a letter that repeats later
                        ' is replaced again with no effect. Chr turns the code back into the same
                        ' character that Asc read.
                        Replace_CaracteresAcentuados = Replace(Replace_CaracteresAcentuados, Chr(CodeNum), NewChar)
                    End If
                End If
            Next

        Catch ex As Exception
            WriteLog("", ex.ToString, eLogtype.lt_Error, True)

        End Try
    End Function

    'Esta função devolve uma String só com Letras e número contidos em OrigString
    '----------------------------------------------------------------------------
    'PARAMETROS    : OrigString --> Nome origem
    'SAIDA         : Nome apenas com caracteres alfanuméricos, sem espaços, com letras maiúsculas
    '----------------------------------------------------------------------------
    Private Function Get_BasicStringFrom(ByVal OrigString As String) As String
        ' Builds tag suffixes. After accent removal it keeps only letters and digits, uppercased,
        ' and drops spaces and everything else. Example: "Mandatário Judicial" gives
        ' "MANDATARIOJUDICIAL". An empty or all-symbol input gives "", so the tag then gets no
        ' suffix.
        Get_BasicStringFrom = ""

        Try
            ' Accents must be stripped first. Otherwise accented letters fall outside the ASCII
            ' ranges below and are lost instead of kept as plain letters.
            OrigString = Replace_CaracteresAcentuados(OrigString)

            Dim IntA As Long

            For IntA = 1 To OrigString.Length
                ' Codes 65-90, 97-122 and 48-57 are the ASCII upper-case letters, lower-case
                ' letters and digits.
                If (Asc(Mid(OrigString, IntA, 1)) >= 65 And Asc(Mid(OrigString, IntA, 1)) <= 90) Or _
                    (Asc(Mid(OrigString, IntA, 1)) >= 97 And Asc(Mid(OrigString, IntA, 1)) <= 122) Or _
                    (Asc(Mid(OrigString, IntA, 1)) >= 48 And Asc(Mid(OrigString, IntA, 1)) <= 57) Then

                    Get_BasicStringFrom = Get_BasicStringFrom & UCase(Mid(OrigString, IntA, 1))

                End If
            Next

        Catch ex As Exception
            WriteLog("", ex.ToString, eLogtype.lt_Error, True)

        End Try
    End Function

    'Mantém na estrutura de replacer apenas as Tags que estão nas User Defined Tags (DB)
    'sem as repetir
    Private Function Go_UserTagsOptimization() As Boolean
        ' Rebuilds ListaTags2Replce in the order of the DB user tag file. For each file tag found
        ' in the current list it keeps one entry, taken from the first match; list tags absent
        ' from the file are dropped. Empty values are padded here with Char2Replace to the tag
        ' length, which is why Get_DBInfo skips Go_ReplaceEmptyTags4 in this mode. Example: file
        ' tags A, C against list A, B, C gives A, C.
        Try
            Go_UserTagsOptimization = False

            '------------------
            '2- User Defined Tag (DB)
            Dim CountA As Long
            Dim UserDefinedTagsDB() As sUserDefinedTagDB
            Dim IntA As Long
            Dim CountC As Long
            Dim Lista_USER() As tListaTags2Replace
            Dim Char4Replace As String

            CountC = 0
            Lista_USER = Nothing

            ' The new list starts with an empty slot 0, matching the layout the loops over
            ' ListaTags2Replce assume.
            ReDim Lista_USER(CountC)

            Set_FilesInfo_Old2New(PP.XMLPath, "USERDEFINEDTAGS.txt", PP.FileName_UserDefinedTags_DB)
            UserDefinedTagsDB = Nothing
            ' A Nothing result leaves ListaTags2Replce as it was, with empty values unpadded.
            UserDefinedTagsDB = Get_UserDefinedTagDBArray(PP.XMLPath & PP.FileName_UserDefinedTags_DB)

            If Not UserDefinedTagsDB Is Nothing Then
                '---- USER DEFINED TAGS DB ----

                Char4Replace = ColectDefinition.Char2Replace

                ' The outer loop follows the file, so the output order is the file's order, not
                ' the order in which the database sections produced the tags.
                For CountA = 0 To UBound(UserDefinedTagsDB)

                    For IntA = 1 To UBound(ListaTags2Replce)
                        If ListaTags2Replce(IntA).Tag2Replace = UserDefinedTagsDB(CountA).Tag Then
                            CountC = CountC + 1
                            ReDim Preserve Lista_USER(CountC)
                            Lista_USER(CountC).Tag2Replace = UserDefinedTagsDB(CountA).Tag

                            If Len(Trim(ListaTags2Replce(IntA).Info2Replace)) = 0 Then 'Estamos no Campo !
                                'Totalmente Vazio
                                Lista_USER(CountC).Info2Replace = New String(Char4Replace, _
                                Len(ListaTags2Replce(IntA).Tag2Replace))
                            Else
                                Lista_USER(CountC).Info2Replace = ListaTags2Replce(IntA).Info2Replace
                            End If
                            ' Stop at the first match, so duplicate tags in the list contribute
                            ' only their first value.
                            Exit For
                        End If
                    Next
                Next

                ListaTags2Replce = Nothing
                ' The filtered array replaces the shared one only after the whole pass, so an
                ' exception mid-way leaves the original list in place.
                ListaTags2Replce = Lista_USER
            End If

            Go_UserTagsOptimization = True

        Catch ex As Exception
            WriteLog("", ex.ToString, eLogtype.lt_Error, True)

        End Try
    End Function

    'Preenchendo as Variáveis em Memória acerca das USER TAGS (User) a serem processadas
    Private Function Get_UserDefinedTags_User() As Boolean
        ' Appends the tags from the user tag file after everything already in ListaTags2Replce,
        ' with no filtering. A tag whose Info is exactly "" gets Char2Replace repeated to the
        ' tag's length; any other Info is copied as is. Get_DBInfo calls this after the filtering
        ' step, so these tags survive it.
        Try
            Get_UserDefinedTags_User = False

            Dim CountA As Long
            Dim UserDefinedTagsUser() As sUserDefinedTagUser
            Dim IntB As Long
            Dim Char4Replace As String

            UserDefinedTagsUser = Get_UserDefinedTagUserArray(PP.XMLPath & PP.FileName_UserDefinedTags_User)
            If Not UserDefinedTagsUser Is Nothing Then
                '---- USER DEFINED TAGS User ----

                Char4Replace = ColectDefinition.Char2Replace

                For CountA = 0 To UBound(UserDefinedTagsUser)

                    ' Each entry grows the array by one slot past the current upper bound.
                    IntB = UBound(ListaTags2Replce)
                    IntB = IntB + 1
                    ReDim Preserve ListaTags2Replce(IntB)
                    ListaTags2Replce(IntB).Tag2Replace = UserDefinedTagsUser(CountA).Tag

                    ' Unlike the padding elsewhere, this test is not trimmed, so an Info of spaces
                    ' is kept as spaces.
                    If UserDefinedTagsUser(CountA).Info = "" Then 'Estamos no Campo !
                        'Totalmente Vazio
                        ListaTags2Replce(IntB).Info2Replace = New String(Char4Replace, _
                            Len(ListaTags2Replce(IntB).Tag2Replace))
                    Else
                        ListaTags2Replce(IntB).Info2Replace = UserDefinedTagsUser(CountA).Info
                    End If

                Next
            End If
            '------------------

            Get_UserDefinedTags_User = True

        Catch ex As Exception
            WriteLog("", ex.ToString, eLogtype.lt_Error, True)

        End Try
    End Function


    ''' <summary>
    ''' Main entry point. It fills ListaTags2Replce for DBInfo.IdDet and returns 0 when complete, -2
    ''' when AbortReplacer is seen, and -1 when an exception is logged. IdPasPro supplies only its
    ''' first three characters, "PAS" or "PRO", which pick the side queried first in the
    ''' participant, dynamic-field and custom-field sections; the ids themselves come from AllIds. A
    ''' failed section query shows a message box and the run goes on with the next section.
    ''' </summary>
    Public Function Get_DBInfo(ByVal IdPasPro As String) As Integer
        Dim mySQL As New cSQL
        Dim SQLStrg As String
        Dim ResOriginal As SqlDataReader

        Try
            ' -1 stays the result if an exception reaches the Catch, because only the final step
            ' sets 0.
            Get_DBInfo = -1

            'Get User Config (Colecção + Tipo de Replace)
            Set_FilesInfo_Old2New(PP.XMLPath, "ColectDefinition.txt", PP.FileName_UserConfig)
            ' ColectDefinition must be loaded before any section, since ReplaceType decides which
            ' optional queries run and Char2Replace drives the padding.
            Set_FilesInfo_Old2New(PP.XMLPath, "USERDEFINEDTAGS.txt", PP.FileName_UserDefinedTags_DB)

            'Get UserConfig Structure
            'Contém informações para transformação dos Dados em string a substituir nas Etiquetas
            ColectDefinition = Get_UserConfigInfo(PP.XMLPath & PP.FileName_UserConfig)

            '----- [Load Complete Structure for All the tags] -----

            Dim CountA As Long
            CountA = 0
            ' Reset the list to a single empty slot 0. Each tag is then appended at CountA, so
            ' CountA always equals the upper bound.
            ReDim ListaTags2Replce(CountA)

            ' The connection settings are set once, and the same cSQL object runs every query
            ' below. Fill_StructureAllIds, called next, must run before any
            ' GetSQLFromXML_RefEntidade call because the WHERE clauses read AllIds; its Boolean
            ' result is not checked.
            mySQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)

            'Precisamos descobrir os IDs relacionados com a Instância de Cada ID_DET
            Fill_StructureAllIds(DBInfo.IdDet)

            '1A- Efectua-se a Pesquisa para "Escritório" :
            'Não Necessita de Parâmetros de Entrada

            '1- Efectuar a Pesquisa em Base de Dados:
            '------------------------------------------------------------------
            SQLStrg = GetSQLFromXML_RefEntidade(eEntReturnType.eert_ESCRITORIO)

            ResOriginal = mySQL.JExecuteSQL(SQLStrg, True, False)

            Dim IntA, IntB, IntC As Integer
            Dim ProxCifra As String
            Dim TagVerify As String

            If mySQL.ErrorNumber = 0 Then

                'Populate for each Campo do Query ID_CAMPO
                '-----------------------------------------

                ResOriginal.Read()
                ' Only the first row of the office result is read, so a query returning several
                ' rows contributes one set of tags.
                If ResOriginal.HasRows Then

                    For IntA = 0 To ResOriginal.FieldCount - 1
                        CountA = CountA + 1
                        ReDim Preserve ListaTags2Replce(CountA)

                        ' Each tag is named exactly as its column, so the SELECT aliases in the
                        ' model file are the tag names expected in the document.
                        ListaTags2Replce(CountA).Tag2Replace = ResOriginal.GetName(IntA)

                        If IsDBNull(ResOriginal.Item(IntA)) = False Then
                            ListaTags2Replce(CountA).Info2Replace = Get_StringCifra(ResOriginal.Item(IntA))
                        Else
                            ListaTags2Replce(CountA).Info2Replace = ""
                        End If

                        ' AbortReplacer is polled after each tag. GoTo Ultimo jumps to the end of
                        ' the Try, and the Finally then closes the reader and connection because
                        ' the result is not 0.
                        If AbortReplacer Then
                            Get_DBInfo = -2
                            GoTo Ultimo
                        End If

                    Next
                Else

                    'Podemos carregar os Campos mas sem Informação...
                    For IntA = 0 To ResOriginal.FieldCount - 1
                        ' With no row, the columns still become tags with empty values, so later
                        ' padding or filtering treats them as missing data instead of leaving them
                        ' unreplaced in the document.
                        CountA = CountA + 1
                        ReDim Preserve ListaTags2Replce(CountA)
                        ListaTags2Replce(CountA).Tag2Replace = ResOriginal.GetName(IntA)
                        ListaTags2Replce(CountA).Info2Replace = ""

                        If AbortReplacer Then
                            Get_DBInfo = -2
                            GoTo Ultimo
                        End If

                    Next
                End If

                mySQL.JEndExecuteSQL(ResOriginal)
            Else
                ' A failed query only shows a modal message. The run continues, and this section
                ' adds no tags.
                MsgBox("Erro (Acesso a Escritório) : " & mySQL.ErrorNumber & " - " & mySQL.ErrorDescription, vbOKOnly, "Atenção")

            End If
            '------------------------------------------------------------------

            '2A- Efectua-se a Pesquisa para "Cliente Relacionado" :
            'Parâmetros ---> AllIds.IdCliente
            If AllIds.IdCliente > 0 Or ColectDefinition.ReplaceType = eReplaceType.rt_FCO1_EntityAndEmpty Or _
                ColectDefinition.ReplaceType = eReplaceType.rt_FCO1_EntityAndDefaultValue Then

                ' Runs when there is a client, or in either FCO1 mode. With IdCliente 0, the "= 0"
                ' query leads to the no-row branch, so the client tags still exist with empty
                ' values.
                SQLStrg = GetSQLFromXML_RefEntidade(eEntReturnType.eert_CLIENTE)

                ResOriginal = mySQL.JExecuteSQL(SQLStrg, True, False)
                If mySQL.ErrorNumber = 0 Then

                    'Populate for each Campo do Query ID_CAMPO
                    '-----------------------------------------

                    ResOriginal.Read()
                    If ResOriginal.HasRows Then

                        For IntA = 0 To ResOriginal.FieldCount - 1
                            CountA = CountA + 1
                            ReDim Preserve ListaTags2Replce(CountA)

                            ListaTags2Replce(CountA).Tag2Replace = ResOriginal.GetName(IntA)

                            If IsDBNull(ResOriginal.Item(IntA)) = False Then
                                ListaTags2Replce(CountA).Info2Replace = Get_StringCifra(ResOriginal.Item(IntA))
                            Else
                                ListaTags2Replce(CountA).Info2Replace = ""
                            End If

                            If AbortReplacer Then
                                Get_DBInfo = -2
                                GoTo Ultimo
                            End If
                        Next
                    Else
                        'Podemos carregar os Campos mas sem Informação...
                        For IntA = 0 To ResOriginal.FieldCount - 1
                            CountA = CountA + 1
                            ReDim Preserve ListaTags2Replce(CountA)
                            ListaTags2Replce(CountA).Tag2Replace = ResOriginal.GetName(IntA)
                            ListaTags2Replce(CountA).Info2Replace = ""

                            If AbortReplacer Then
                                Get_DBInfo = -2
                                GoTo Ultimo
                            End If
                        Next
                    End If

                    mySQL.JEndExecuteSQL(ResOriginal)

                Else
                    MsgBox("Erro (Acesso a Clientes) : " & mySQL.ErrorNumber & " - " & mySQL.ErrorDescription, vbOKOnly, "Atenção")

                End If
            End If

            '2B- Efectua-se a Pesquisa para "Parte Contrária" :
            'Parâmetros ---> AllIds.IdParteContraria
            If AllIds.IdParteContraria > 0 Or ColectDefinition.ReplaceType = eReplaceType.rt_FCO1_EntityAndEmpty Or _
            ColectDefinition.ReplaceType = eReplaceType.rt_FCO1_EntityAndDefaultValue Then

                ' Same rule for the opposing party: in the FCO1 modes its tags are emitted even
                ' when IdParteContraria is 0.
                SQLStrg = GetSQLFromXML_RefEntidade(eEntReturnType.eert_PARTECONTRARIA)

                ResOriginal = mySQL.JExecuteSQL(SQLStrg, True, False)
                If mySQL.ErrorNumber = 0 Then

                    'Populate for each Campo do Query ID_CAMPO
                    '-----------------------------------------

                    ResOriginal.Read()
                    If ResOriginal.HasRows Then

                        For IntA = 0 To ResOriginal.FieldCount - 1
                            CountA = CountA + 1
                            ReDim Preserve ListaTags2Replce(CountA)
                            ListaTags2Replce(CountA).Tag2Replace = ResOriginal.GetName(IntA)

                            If IsDBNull(ResOriginal.Item(IntA)) = False Then
                                ListaTags2Replce(CountA).Info2Replace = Get_StringCifra(ResOriginal.Item(IntA))
                            Else
                                ListaTags2Replce(CountA).Info2Replace = ""
                            End If

                            If AbortReplacer Then
                                Get_DBInfo = -2
                                GoTo Ultimo
                            End If

                        Next
                    Else
                        'Podemos carregar os Campos mas sem Informação...
                        For IntA = 0 To ResOriginal.FieldCount - 1
                            CountA = CountA + 1
                            ReDim Preserve ListaTags2Replce(CountA)
                            ListaTags2Replce(CountA).Tag2Replace = ResOriginal.GetName(IntA)
                            ListaTags2Replce(CountA).Info2Replace = ""

                            If AbortReplacer Then
                                Get_DBInfo = -2
                                GoTo Ultimo
                            End If
                        Next
                    End If

                    mySQL.JEndExecuteSQL(ResOriginal)

                Else
                    MsgBox("Erro (Acesso a Partes Contrárias) : " & mySQL.ErrorNumber & " - " & mySQL.ErrorDescription, vbOKOnly, "Atenção")

                End If
            End If

            '4A- Efectua-se a Pesquisa para "Pasta" :
            'Parâmetros ---> AllIds.IdPasta

            '1- Efectuar a Pesquisa em Base de Dados:
            '------------------------------------------------------------------
            SQLStrg = GetSQLFromXML_RefEntidade(eEntReturnType.eert_PASTA)

            ' The folder section has no guard, so it runs in every mode, even when IdPasta is 0.
            ResOriginal = mySQL.JExecuteSQL(SQLStrg, True, False)
            If mySQL.ErrorNumber = 0 Then

                'Populate for each Campo do Query ID_CAMPO
                '-----------------------------------------

                ResOriginal.Read()
                If ResOriginal.HasRows Then

                    For IntA = 0 To ResOriginal.FieldCount - 1
                        CountA = CountA + 1
                        ReDim Preserve ListaTags2Replce(CountA)
                        ListaTags2Replce(CountA).Tag2Replace = ResOriginal.GetName(IntA)

                        If IsDBNull(ResOriginal.Item(IntA)) = False Then
                            ListaTags2Replce(CountA).Info2Replace = Get_StringCifra(ResOriginal.Item(IntA))
                        Else
                            ListaTags2Replce(CountA).Info2Replace = ""
                        End If

                        If AbortReplacer Then
                            Get_DBInfo = -2
                            GoTo Ultimo
                        End If
                    Next
                Else
                    'Podemos carregar os Campos mas sem Informação...
                    For IntA = 0 To ResOriginal.FieldCount - 1

                        CountA = CountA + 1
                        ReDim Preserve ListaTags2Replce(CountA)
                        ListaTags2Replce(CountA).Tag2Replace = ResOriginal.GetName(IntA)
                        ListaTags2Replce(CountA).Info2Replace = ""

                        If AbortReplacer Then
                            Get_DBInfo = -2
                            GoTo Ultimo
                        End If
                    Next
                End If

                mySQL.JEndExecuteSQL(ResOriginal)

            Else
                MsgBox("Erro (Acesso a Pastas) : " & mySQL.ErrorNumber & " - " & mySQL.ErrorDescription, vbOKOnly, "Atenção")

            End If
            '------------------------------------------------------------------

            '4B- Efectua-se a Pesquisa para o "Processo" :
            'Parâmetros ---> AllIds.IdProcesso
            If AllIds.IdProcesso > 0 Or ColectDefinition.ReplaceType = eReplaceType.rt_FCO1_EntityAndEmpty Or _
                ColectDefinition.ReplaceType = eReplaceType.rt_FCO1_EntityAndDefaultValue Then

                ' Process tags follow the same guard as the client and opposing party tags.
                SQLStrg = GetSQLFromXML_RefEntidade(eEntReturnType.eert_PROCESSO)

                ResOriginal = mySQL.JExecuteSQL(SQLStrg, True, False)
                If mySQL.ErrorNumber = 0 Then

                    'Populate for each Campo do Query ID_CAMPO
                    '-----------------------------------------

                    ResOriginal.Read()
                    If ResOriginal.HasRows Then

                        For IntA = 0 To ResOriginal.FieldCount - 1
                            CountA = CountA + 1
                            ReDim Preserve ListaTags2Replce(CountA)
                            ListaTags2Replce(CountA).Tag2Replace = ResOriginal.GetName(IntA)

                            If IsDBNull(ResOriginal.Item(IntA)) = False Then
                                ListaTags2Replce(CountA).Info2Replace = Get_StringCifra(ResOriginal.Item(IntA))
                            Else
                                ListaTags2Replce(CountA).Info2Replace = ""
                            End If

                            If AbortReplacer Then
                                Get_DBInfo = -2
                                GoTo Ultimo
                            End If
                        Next
                    Else
                        'Podemos carregar os Campos mas sem Informação...
                        For IntA = 0 To ResOriginal.FieldCount - 1
                            CountA = CountA + 1
                            ReDim Preserve ListaTags2Replce(CountA)
                            ListaTags2Replce(CountA).Tag2Replace = ResOriginal.GetName(IntA)
                            ListaTags2Replce(CountA).Info2Replace = ""

                            If AbortReplacer Then
                                Get_DBInfo = -2
                                GoTo Ultimo
                            End If
                        Next
                    End If

                    mySQL.JEndExecuteSQL(ResOriginal)

                Else
                    MsgBox("Erro (Acesso a Processos) : " & mySQL.ErrorNumber & " - " & mySQL.ErrorDescription, vbOKOnly, "Atenção")

                End If
            End If

            '5- Intervenientes, Campos Dinâmicos e Campos Personalizados
            '   na perspectiva da Pasta e do Processo
            Dim Dones() As String
            ' Dones holds the value column names of the current section. They are later combined
            ' with each missing type's suffix to make empty tags.
            Dim CountD As Long

            Dim Is4Pasta As Boolean
            ' CountNumIds counts the type ids seen in REF_IDTIPO, and ArrayListIds holds them from
            ' index 1 for the NOT IN lists below.
            Dim CountNumIds As Long
            Dim ArrayListIds() As Long

            ' Pass 1 handles the kind named by the IdPasPro prefix, and pass 2 handles the other
            ' kind. With any other prefix, pass 1 exits at once. Is4Pasta is False only on a
            ' process pass that follows a folder. So pass 1 queries whenever it runs, and that
            ' process pass runs only in the FCO1 modes.
            For IntA = 1 To 2
                ' Only the prefix of IdPasPro is used here; the folder or process id comes from
                ' AllIds through the SQL builder.
                ProxCifra = Mid(IdPasPro, 1, 3)
                If ProxCifra <> "PAS" AndAlso ProxCifra <> "PRO" Then Exit For
                Is4Pasta = True
                If IntA = 1 Then
                    'PRO or PAS Existing
                    ProxCifra = ProxCifra
                Else
                    If ProxCifra = "PRO" Then
                        ProxCifra = "PAS"
                    ElseIf ProxCifra = "PAS" Then
                        ProxCifra = "PRO"
                        Is4Pasta = False
                    Else
                        Exit For
                    End If
                End If

                ' Both lists are cleared on each pass, so the missing-type step of the second side
                ' never sees the first side's ids or columns.
                CountNumIds = 0
                ArrayListIds = Nothing
                ReDim ArrayListIds(0)

                CountD = 0
                Dones = Nothing
                ReDim Dones(CountD)

                If Is4Pasta Or ColectDefinition.ReplaceType = eReplaceType.rt_FCO1_EntityAndEmpty Or _
                    ColectDefinition.ReplaceType = eReplaceType.rt_FCO1_EntityAndDefaultValue Then

                    If ProxCifra = "PAS" Then
                        SQLStrg = GetSQLFromXML_RefEntidade(eEntReturnType.eert_INTERVENIENTES_PASTAS)
                    ElseIf ProxCifra = "PRO" Then
                        SQLStrg = GetSQLFromXML_RefEntidade(eEntReturnType.eert_INTERVENIENTES_PROCESSOS)
                    End If

                    ResOriginal = mySQL.JExecuteSQL(SQLStrg, True, False)
                    ' The suffix is empty while Dones is built, so Dones gets bare column names.
                    TagVerify = ""

                    If mySQL.ErrorNumber = 0 Then

                        ' The column list is walked before any row is read, to record which
                        ' columns carry values; the two control columns are skipped.
                        For IntC = 0 To ResOriginal.FieldCount - 1

                            'Must Remove:
                            '[Ref_TipoInterv] 
                            '[Ref_IdTipo]
                            If ResOriginal.GetName(IntC) <> "REF_TIPOINTERV" AndAlso _
                                ResOriginal.GetName(IntC) <> "REF_IDTIPO" Then

                                ReDim Preserve Dones(CountD)
                                Dones(CountD) = ResOriginal.GetName(IntC) & TagVerify
                                CountD = CountD + 1
                            End If

                            If AbortReplacer Then
                                Get_DBInfo = -2
                                GoTo Ultimo
                            End If
                        Next


                        'Populate for each Campo do Query ID_CAMPO
                        '-----------------------------------------

                        If ResOriginal.HasRows Then

                            ' Each participant row adds its value columns again, with that row's
                            ' type as suffix. Example: a row of type "Advogado" with column NOME
                            ' gives tag "NOMEADVOGADO". The suffix is set when REF_TIPOINTERV is
                            ' reached, so that column must come before the value columns in the
                            ' model's SELECT; otherwise they take the previous row's suffix.
                            While ResOriginal.Read()

                                For IntC = 0 To ResOriginal.FieldCount - 1

                                    If ResOriginal.GetName(IntC) = "REF_TIPOINTERV" Then
                                        'se conteúdo é Nullo, vamos colocar ""
                                        If IsDBNull(ResOriginal.Item(IntC)) = False Then
                                            ' The type's description, cleaned by
                                            ' Get_BasicStringFrom, becomes the suffix for the rest
                                            ' of this row's columns.
                                            TagVerify = Get_BasicStringFrom(Get_StringCifra(ResOriginal.Item(IntC)))
                                        Else
                                            TagVerify = ""
                                        End If

                                        'Do not Output this field to ListaTags2Replce !!!
                                    ElseIf ResOriginal.GetName(IntC) = "REF_IDTIPO" Then

                                        'Guardar num array denominado: CountNumIds
                                        '1- incrementar CountNumIds
                                        '2- Redimensionar Array
                                        '3- Guardar o Valor no Array.
                                        CountNumIds = CountNumIds + 1
                                        ' A participant with no contact gives 0 here, and that 0
                                        ' still goes into the NOT IN list below.
                                        ReDim Preserve ArrayListIds(CountNumIds)

                                        If IsDBNull(ResOriginal.Item(IntC)) = False Then
                                            ArrayListIds(CountNumIds) = ResOriginal.Item(IntC)
                                        Else
                                            'Interveniente Sem Contacto - Sem Id_Interv !
                                            ArrayListIds(CountNumIds) = 0
                                        End If
                                    Else
                                        CountA = CountA + 1
                                        ReDim Preserve ListaTags2Replce(CountA)
                                        ' The tag is the column name plus the suffix, so two
                                        ' participants of the same type produce the same tag
                                        ' twice, each with its own value.
                                        ListaTags2Replce(CountA).Tag2Replace = ResOriginal.GetName(IntC) & TagVerify

                                        If IsDBNull(ResOriginal.Item(IntC)) = False Then
                                            ListaTags2Replce(CountA).Info2Replace = Get_StringCifra(ResOriginal.Item(IntC))
                                        Else
                                            ListaTags2Replce(CountA).Info2Replace = ""
                                        End If
                                    End If

                                    If AbortReplacer Then
                                        Get_DBInfo = -2
                                        GoTo Ultimo
                                    End If
                                Next

                                If AbortReplacer Then
                                    Get_DBInfo = -2
                                    GoTo Ultimo
                                End If

                            End While

                        End If
                        mySQL.SqlCloseConnection()


                    Else
                        MsgBox("Erro (Acesso a Intervenientes) : " & mySQL.ErrorNumber & " - " & mySQL.ErrorDescription, vbOKOnly, "Atenção")

                    End If
                End If
                '------------------------------

                'Tipos de Intervenientes não presentes: Tags sem Informação
                If ColectDefinition.ReplaceType = eReplaceType.rt_FCO1_EntityAndEmpty Or _
                ColectDefinition.ReplaceType = eReplaceType.rt_FCO1_EntityAndDefaultValue Then

                    'Replace Fields not present:
                    '--------------------------
                    'Passar Todos os Ids caso CountNumIds = 0 !!!
                    If CountNumIds > 0 Then
                        ' In the FCO1 modes, each participant type in T_INTER that is not seen in
                        ' the rows above gets empty tags, one per Dones column, so the document's
                        ' tags for absent types are still replaced. Example: seen ids 2 and 5 give
                        ' "... NOT IN (2,5)"; when no id is seen, every type is selected.
                        SQLStrg = "SELECT T_INTER.DES FROM T_INTER WHERE T_INTER.ID_T_INTER NOT IN "
                        SQLStrg = SQLStrg & "("

                        For IntB = 1 To CountNumIds
                            If IntB <> 1 Then SQLStrg = SQLStrg & ","
                            SQLStrg = SQLStrg & ArrayListIds(IntB)
                            If AbortReplacer Then
                                Get_DBInfo = -2
                                GoTo Ultimo
                            End If
                        Next
                        SQLStrg = SQLStrg & ")"
                    Else
                        SQLStrg = "SELECT T_INTER.DES FROM T_INTER "
                    End If

                    ResOriginal = mySQL.JExecuteSQL(SQLStrg, True, False)

                    If mySQL.ErrorNumber = 0 Then
                        If ResOriginal.HasRows Then
                            While ResOriginal.Read()

                                TagVerify = ""
                                TagVerify = Get_BasicStringFrom(Get_StringCifra(ResOriginal("DES")))

                                ' Each missing type yields UBound(Dones)+1 tags. If the section
                                ' had no value columns, Dones(0) stays "" and the tag is only the
                                ' suffix.
                                For IntC = 0 To UBound(Dones)
                                    CountA = CountA + 1
                                    ReDim Preserve ListaTags2Replce(CountA)
                                    ListaTags2Replce(CountA).Tag2Replace = Dones(IntC) & TagVerify
                                    ListaTags2Replce(CountA).Info2Replace = ""

                                    If AbortReplacer Then
                                        Get_DBInfo = -2
                                        GoTo Ultimo
                                    End If
                                Next

                                If AbortReplacer Then
                                    Get_DBInfo = -2
                                    GoTo Ultimo
                                End If

                            End While
                        End If
                    Else
                        MsgBox("Erro (Acesso a Tipos de Intervenientes) : " & _
                            mySQL.ErrorNumber & " - " & mySQL.ErrorDescription, vbOKOnly, "Atenção")
                    End If

                End If

                If AbortReplacer Then
                    Get_DBInfo = -2
                    GoTo Ultimo
                End If
            Next


            ' Dynamic field section. It uses the same two-pass order and guard as above, with
            ' REF_NOMECAMPO giving the suffix.
            TagVerify = ""
            'Campos Dinâmicos
            For IntA = 1 To 2

                ProxCifra = Mid(IdPasPro, 1, 3)
                If ProxCifra <> "PAS" AndAlso ProxCifra <> "PRO" Then Exit For
                Is4Pasta = True
                If IntA = 1 Then
                    'PRO or PAS Existing
                    ProxCifra = ProxCifra
                Else
                    If ProxCifra = "PRO" Then
                        ProxCifra = "PAS"
                    ElseIf ProxCifra = "PAS" Then
                        ProxCifra = "PRO"
                        Is4Pasta = False
                    Else
                        Exit For
                    End If
                End If

                CountNumIds = 0
                ArrayListIds = Nothing
                ReDim ArrayListIds(0)

                CountD = 0
                Dones = Nothing
                ReDim Dones(CountD)

                If Is4Pasta Or ColectDefinition.ReplaceType = eReplaceType.rt_FCO1_EntityAndEmpty Or _
                    ColectDefinition.ReplaceType = eReplaceType.rt_FCO1_EntityAndDefaultValue Then

                    If ProxCifra = "PAS" Then
                        SQLStrg = GetSQLFromXML_RefEntidade(eEntReturnType.eert_CAMPOSDINAMICOS_PASTAS)
                    ElseIf ProxCifra = "PRO" Then
                        SQLStrg = GetSQLFromXML_RefEntidade(eEntReturnType.eert_CAMPOSDINAMICOS_PROCESSOS)
                    End If

                    ResOriginal = mySQL.JExecuteSQL(SQLStrg, True, False)

                    TagVerify = ""
                    If mySQL.ErrorNumber = 0 Then

                        For IntC = 0 To ResOriginal.FieldCount - 1
                            'Must Remove:
                            '[REF_NOMECAMPO]
                            '[REF_IDTIPO]
                            If ResOriginal.GetName(IntC) <> "REF_NOMECAMPO" AndAlso _
                                ResOriginal.GetName(IntC) <> "REF_IDTIPO" Then

                                ReDim Preserve Dones(CountD)
                                ' Names are stored bare here too; TagVerify is empty at this point
                                ' and is not appended in this section.
                                Dones(CountD) = ResOriginal.GetName(IntC)
                                CountD = CountD + 1
                            End If

                            If AbortReplacer Then
                                Get_DBInfo = -2
                                GoTo Ultimo
                            End If
                        Next

                        'If contained Tags
                        If ResOriginal.HasRows Then
                            While ResOriginal.Read()

                                For IntC = 0 To ResOriginal.FieldCount - 1

                                    If ResOriginal.GetName(IntC) = "REF_NOMECAMPO" Then
                                        ' Get_StringCifra turns a null field name into "", so such
                                        ' rows give tags with no suffix.
                                        TagVerify = Get_BasicStringFrom(Get_StringCifra(ResOriginal.Item(IntC)))
                                    ElseIf ResOriginal.GetName(IntC) = "REF_IDTIPO" Then

                                        '1- incrementar CountNumIds
                                        '2- Redimensionar Array
                                        '3- Guardar o Valor no Array.
                                        CountNumIds = CountNumIds + 1
                                        ReDim Preserve ArrayListIds(CountNumIds)
                                        ' Unlike REF_IDTIPO in the participant section, this value
                                        ' is stored without a DBNull check.
                                        ArrayListIds(CountNumIds) = ResOriginal.Item(IntC)
                                    Else

                                        CountA = CountA + 1
                                        ReDim Preserve ListaTags2Replce(CountA)
                                        ListaTags2Replce(CountA).Tag2Replace = ResOriginal.GetName(IntC) & TagVerify

                                        If IsDBNull(ResOriginal.Item(IntC)) = False Then
                                            ListaTags2Replce(CountA).Info2Replace = Get_StringCifra(ResOriginal.Item(IntC))
                                        Else
                                            ListaTags2Replce(CountA).Info2Replace = ""
                                        End If
                                    End If

                                    If AbortReplacer Then
                                        Get_DBInfo = -2
                                        GoTo Ultimo
                                    End If
                                Next

                                If AbortReplacer Then
                                    Get_DBInfo = -2
                                    GoTo Ultimo
                                End If
                            End While
                        End If
                    Else
                        MsgBox("Erro (Acesso a Campos Dinâmicos) : " & _
                            mySQL.ErrorNumber & " - " & mySQL.ErrorDescription, vbOKOnly, "Atenção")
                    End If

                    ' This missing-type step sits inside the guard but outside any FCO1 check. So
                    ' on each pass that queries, it adds empty tags for the dynamic field types
                    ' not present, read from the table named TIPOS_ plus the current prefix.
                    ' Example: prefix "PRO" with ids 3 and 8 gives "SELECT DES FROM TIPOS_PRO
                    ' WHERE ID_TIPO NOT IN (3,8)".
                    If CountNumIds > 0 Then
                        SQLStrg = "SELECT DES FROM TIPOS_" & ProxCifra & " WHERE ID_TIPO NOT IN "
                        SQLStrg = SQLStrg & "("

                        For IntB = 1 To CountNumIds
                            If IntB <> 1 Then SQLStrg = SQLStrg & ","
                            SQLStrg = SQLStrg & ArrayListIds(IntB)
                        Next
                        SQLStrg = SQLStrg & ")"
                    Else
                        SQLStrg = "SELECT DES FROM TIPOS_" & ProxCifra
                    End If

                    ResOriginal = mySQL.JExecuteSQL(SQLStrg, True, False)
                    If mySQL.ErrorNumber = 0 Then
                        If ResOriginal.HasRows Then
                            While ResOriginal.Read()
                                TagVerify = ""
                                TagVerify = Get_BasicStringFrom(Get_StringCifra(ResOriginal("DES")))

                                ' Each absent type repeats every Dones column with the type's
                                ' cleaned description as suffix, all with empty values for the
                                ' later padding step.
                                For IntC = 0 To UBound(Dones)
                                    CountA = CountA + 1
                                    ReDim Preserve ListaTags2Replce(CountA)
                                    ListaTags2Replce(CountA).Tag2Replace = Dones(IntC) & TagVerify
                                    ListaTags2Replce(CountA).Info2Replace = ""

                                    If AbortReplacer Then
                                        Get_DBInfo = -2
                                        GoTo Ultimo
                                    End If
                                Next

                                If AbortReplacer Then
                                    Get_DBInfo = -2
                                    GoTo Ultimo
                                End If
                            End While
                        End If
                    Else
                        MsgBox("Erro (Acesso a Tipos de Campos Dinâmicos) : " & mySQL.ErrorNumber & " - " & _
                            mySQL.ErrorDescription, vbOKOnly, "Atenção")
                    End If
                End If
            Next

            'Campos Personalizados
            Dim RefIsList As Boolean
            ' RefIsList and RefValueType are set per row from the control columns and decide how
            ' that row's value columns are converted.
            Dim RefValueType As Boolean

            TagVerify = ""
            ' Custom field section. It uses the same two-pass order and guard, with four control
            ' columns.
            For IntA = 1 To 2
                ProxCifra = Mid(IdPasPro, 1, 3)
                If ProxCifra <> "PAS" AndAlso ProxCifra <> "PRO" Then Exit For
                Is4Pasta = True
                If IntA = 1 Then
                    'PRO or PAS Existing
                    ProxCifra = ProxCifra
                Else
                    If ProxCifra = "PRO" Then
                        ProxCifra = "PAS"
                    ElseIf ProxCifra = "PAS" Then
                        ProxCifra = "PRO"
                        Is4Pasta = False
                    Else
                        Exit For
                    End If
                End If

                CountNumIds = 0
                ArrayListIds = Nothing
                ReDim ArrayListIds(0)

                CountD = 0
                Dones = Nothing
                ReDim Dones(CountD)

                If Is4Pasta Or ColectDefinition.ReplaceType = eReplaceType.rt_FCO1_EntityAndEmpty Or _
                    ColectDefinition.ReplaceType = eReplaceType.rt_FCO1_EntityAndDefaultValue Then

                    If ProxCifra = "PAS" Then
                        SQLStrg = GetSQLFromXML_RefEntidade(eEntReturnType.eert_CAMPOSPERSONALIZADOS_PASTAS)
                    ElseIf ProxCifra = "PRO" Then
                        SQLStrg = GetSQLFromXML_RefEntidade(eEntReturnType.eert_CAMPOSPERSONALIZADOS_PROCESSOS)
                    End If

                    ResOriginal = mySQL.JExecuteSQL(SQLStrg, True, False)
                    TagVerify = ""

                    If mySQL.ErrorNumber = 0 Then

                        ' All four control columns are kept out of Dones, so the empty tags for
                        ' absent types use only the value column names.
                        For IntC = 0 To ResOriginal.FieldCount - 1

                            'Must Remove:
                            '[REF_IDTIPO]
                            '[REF_TIPOCAMPO]
                            '[REF_NOMECAMPO]
                            '[REF_ISLISTA]
                            If ResOriginal.GetName(IntC) <> "REF_IDTIPO" AndAlso _
                                ResOriginal.GetName(IntC) <> "REF_TIPOCAMPO" AndAlso _
                                ResOriginal.GetName(IntC) <> "REF_NOMECAMPO" AndAlso _
                                ResOriginal.GetName(IntC) <> "REF_ISLISTA" Then

                                ReDim Preserve Dones(CountD)
                                Dones(CountD) = ResOriginal.GetName(IntC)
                                CountD = CountD + 1
                            End If

                            If AbortReplacer Then
                                Get_DBInfo = -2
                                GoTo Ultimo
                            End If
                        Next

                        'CAMPO_TYPE = 6 for SIMNAO

                        'Populate for each Campo do Query ID_CAMPO
                        '-----------------------------------------

                        If ResOriginal.HasRows Then

                            While ResOriginal.Read()
                                ' The flags are reset at the start of each row, so one row's list
                                ' or yes/no setting never carries over to the next.
                                RefIsList = False
                                RefValueType = False

                                For IntC = 0 To ResOriginal.FieldCount - 1

                                    If ResOriginal.GetName(IntC) = "REF_IDTIPO" Then
                                        '1- incrementar CountNumIds
                                        '2- Redimensionar Array
                                        '3- Guardar o Valor no Array.
                                        CountNumIds = CountNumIds + 1
                                        ReDim Preserve ArrayListIds(CountNumIds)
                                        ArrayListIds(CountNumIds) = ResOriginal.Item(IntC)

                                    ElseIf ResOriginal.GetName(IntC) = "REF_TIPOCAMPO" Then
                                        ' Field type 6 marks a yes/no field, as the comment above
                                        ' says; its value is then rendered as "Verdadeiro" or
                                        ' "Falso".
                                        If ResOriginal.Item(IntC) = 6 Then
                                            RefValueType = True
                                        End If
                                    ElseIf ResOriginal.GetName(IntC) = "REF_NOMECAMPO" Then
                                        TagVerify = Get_BasicStringFrom(Get_StringCifra(ResOriginal.Item(IntC)))
                                    ElseIf ResOriginal.GetName(IntC) = "REF_ISLISTA" Then
                                        ' The value is assigned straight to a Boolean, so it
                                        ' follows VB's conversion of the database value.
                                        RefIsList = ResOriginal.Item(IntC)
                                    Else
                                        CountA = CountA + 1
                                        ReDim Preserve ListaTags2Replce(CountA)
                                        ListaTags2Replce(CountA).Tag2Replace = ResOriginal.GetName(IntC) & TagVerify

                                        If IsDBNull(ResOriginal.Item(IntC)) = False Then
                                            ' The control columns must come before the value
                                            ' columns in the SELECT, because the flags are read as
                                            ' the loop reaches them. A list value is looked up in
                                            ' CAMPOTIPO_VALORES, and an id that is not a number
                                            ' gives "".
                                            If RefIsList Then
                                                ListaTags2Replce(CountA).Info2Replace = _
                                                    Get_InfoCampoPersonalizadoLista(Get_StringCifra(ResOriginal.Item(IntC)))
                                            ElseIf RefValueType Then
                                                ListaTags2Replce(CountA).Info2Replace = "Falso"

                                                ' Only the text "0", FALSE or FALSO keeps Falso. Any
                                                ' other non-null value, empty text included, gives
                                                ' Verdadeiro.
                                                If Array.IndexOf({"0", "FALSE", "FALSO"}, UCase(Get_StringCifra(ResOriginal.Item(IntC)))) < 0 Then

                                                    ListaTags2Replce(CountA).Info2Replace = "Verdadeiro"
                                                End If

                                            Else
                                                ListaTags2Replce(CountA).Info2Replace = Get_StringCifra(ResOriginal.Item(IntC))
                                            End If
                                        Else
                                            ListaTags2Replce(CountA).Info2Replace = ""
                                        End If
                                    End If

                                    If AbortReplacer Then
                                        Get_DBInfo = -2
                                        GoTo Ultimo
                                    End If
                                Next

                                If AbortReplacer Then
                                    Get_DBInfo = -2
                                    GoTo Ultimo
                                End If

                            End While

                        End If
                    Else
                        MsgBox("Erro (Acesso a Campos Pesonalizados) : " & mySQL.ErrorNumber & " - " & _
                            mySQL.ErrorDescription, vbOKOnly, "Atenção")

                    End If

                    'Tipos de Campos Personalizados não presentes
                    'ID_CAMPOTIPO, NOME, ISPASTA, TIPO_CAMPO, ISLISTA
                    If CountNumIds > 0 Then
                        ' Empty tags for custom field types with no row, limited by ISPASTA to the
                        ' side of the current pass: 1 for folder, 0 for process. Example: prefix
                        ' "PAS" with ids 4 and 9 gives "... NOT IN (4,9) AND ISPASTA = 1".
                        SQLStrg = "SELECT NOME FROM CAMPOSTIPO WHERE ID_CAMPOTIPO NOT IN "
                        SQLStrg = SQLStrg & "("

                        For IntB = 1 To CountNumIds
                            If IntB <> 1 Then SQLStrg = SQLStrg & ","
                            SQLStrg = SQLStrg & ArrayListIds(IntB)
                        Next
                        SQLStrg = SQLStrg & ")"
                        If ProxCifra = "PAS" Then
                            SQLStrg = SQLStrg & " AND ISPASTA = 1 "
                        ElseIf ProxCifra = "PRO" Then
                            SQLStrg = SQLStrg & " AND ISPASTA = 0 "
                        End If
                    Else
                        SQLStrg = "SELECT NOME FROM CAMPOSTIPO"
                        If ProxCifra = "PAS" Then
                            SQLStrg = SQLStrg & " WHERE ISPASTA = 1 "
                        ElseIf ProxCifra = "PRO" Then
                            SQLStrg = SQLStrg & " WHERE ISPASTA = 0 "
                        End If
                    End If

                    ResOriginal = mySQL.JExecuteSQL(SQLStrg, True, False)
                    If mySQL.ErrorNumber = 0 Then
                        If ResOriginal.HasRows Then
                            While ResOriginal.Read()
                                TagVerify = ""
                                TagVerify = Get_BasicStringFrom(Get_StringCifra(ResOriginal("NOME")))

                                ' As in the other sections, each absent field name is joined to
                                ' every Dones column to form empty tags.
                                For IntC = 0 To UBound(Dones)
                                    CountA = CountA + 1
                                    ReDim Preserve ListaTags2Replce(CountA)
                                    ListaTags2Replce(CountA).Tag2Replace = Dones(IntC) & TagVerify
                                    ListaTags2Replce(CountA).Info2Replace = ""

                                    If AbortReplacer Then
                                        Get_DBInfo = -2
                                        GoTo Ultimo
                                    End If
                                Next

                                If AbortReplacer Then
                                    Get_DBInfo = -2
                                    GoTo Ultimo
                                End If
                            End While
                        End If
                    Else
                        MsgBox("Erro (Acesso a Tipos de Campos Dinâmicos) : " & mySQL.ErrorNumber & " - " & _
                            mySQL.ErrorDescription, vbOKOnly, "Atenção")
                    End If
                End If
            Next

            ' All sections are done. The connection is closed before post-processing, which works
            ' only on the in-memory list.
            mySQL.SqlCloseConnection()

            ' The DefaultValue mode keeps only the tags listed in the DB user tag file, padding
            ' their empty values. Every other mode keeps all tags and pads the empty ones.
            If ColectDefinition.ReplaceType = eReplaceType.rt_FCO1_EntityAndDefaultValue Then
                Go_UserTagsOptimization()
            Else
                Go_ReplaceEmptyTags4(ColectDefinition.Char2Replace)
            End If

            ' User tags are appended last, after any filtering, whenever the setting is not 0.
            If ColectDefinition.UserDefinedTags_User <> 0 Then
                Get_UserDefinedTags_User()
            End If

            ' Only here does the result become 0; an abort jumps past this line with -2.
            Get_DBInfo = 0
' Every GoTo on abort lands here, and the Finally below then closes whatever is still open.
Ultimo:
        Catch ex As Exception
            WriteLog("", ex.ToString, eLogtype.lt_Error, True)

        Finally
            ' After success, the connection was already closed at the end. This cleanup therefore
            ' runs only on abort (-2) or exception (-1), closing any reader still open and the
            ' connection.
            If Get_DBInfo <> 0 Then
                If Not ResOriginal Is Nothing AndAlso Not ResOriginal.IsClosed Then ResOriginal.Close()
                mySQL.SqlCloseConnection()
            End If
            mySQL = Nothing
            ResOriginal = Nothing

        End Try
    End Function

End Module
