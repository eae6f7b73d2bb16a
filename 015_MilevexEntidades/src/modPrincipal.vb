' Holds the process-wide settings (connection string, host data, version, log folder, user) and
' the database lookups that use them. Each query follows the same steps: a new clsSQL gets
' _ConnectionString, JExecuteSQL returns a reader, ErrorNumber is checked before reading, and
' errors go to Writelog or a message box. Fill_TreeTEnt builds the type tree lazily, using a
' placeholder child that it removes when the node is expanded. Fill_TreeEnt expands one type into
' all descendant ids through Get_FullIdTEnts and lists the matching entities.
Imports System.Data.SqlClient
Imports System.Windows.Forms

Module modPrincipal
    Public IsStarting As Boolean
    Public Const MILEVEXUSER As Long = 999999

    ''' <summary>
    ''' Overrides the log folder in Writelog; the file name is appended directly, so the value must
    ''' end with a path separator.
    ''' </summary>
    Public pv_LogFilePath As String
    Public pv_IdUser As Long
    Public pv_UserName As String
    ''' <summary>
    ''' _AppVersion, _IpAddress and _ComputerName are written into every log line; _ConnectionString
    ''' is given to each query here.
    ''' </summary>
    Public _ConnectionString, _IpAddress, _ComputerName, _AppVersion, _PAIS, _RemotePath As String
    ''' <summary>What the picker returns ("id|name"), and the user it works for.</summary>
    Public fResult As String
    Public IdUtilizador As Long

    ''' <summary>
    ''' Returns "" when the user id has no row or the query fails; the stored name passes through
    ''' Cifrar with False before being trimmed.
    ''' </summary>
    Public Function Get_NomeUtiliza(ByVal IdUtiliza As Long) As String
        Dim SQL As New clsSQL
        Dim SQLStr As String = ""
        Dim Reader As SqlDataReader
        Get_NomeUtiliza = ""
        Try
            SQLStr = _
            "SELECT " & _
            "NOME " & _
            "FROM UTILIZA INNER JOIN PESSOAS ON UTILIZA.ID_PESSOA = PESSOAS.ID_PESSOA" & _
            " where ID_UTILIZA = " & IdUtiliza

            SQL.jdbConnectionString = _ConnectionString
            Reader = SQL.JExecuteSQL(SQLStr, True, False)
            If SQL.ErrorNumber = 0 Then
                If Reader.HasRows Then
                    Reader.Read()
                    Get_NomeUtiliza = Trim(Cifrar(Reader.Item("NOME"), False))
                End If
            End If
            SQL.JEndExecuteSQL(Reader)
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "Atenção")
        Finally
            SQL.SqlCloseConnection()
        End Try
    End Function

    ''' <summary>
    ''' Returns 1 if any T_ENT row has this id as its parent, else 0, including after an error,
    ''' since 0 is set first.
    ''' </summary>
    Private Function Get_haveSubNodes(ByVal IdTent As Integer) As Integer
        Dim SQL As New clsSQL
        Dim SQLStr As String = ""
        Dim Reader As SqlDataReader
        Try
            Get_haveSubNodes = 0
            SQLStr = _
            "SELECT " & _
            "ID_t_ent " & _
            "FROM T_ENT" & _
            " where id_parent = " & IdTent

            SQL.jdbConnectionString = _ConnectionString
            Reader = SQL.JExecuteSQL(SQLStr, True, False)
            If SQL.ErrorNumber = 0 Then
                If Reader.HasRows Then
                    Get_haveSubNodes = 1
                End If
            Else
                Writelog(SQL.ErrorNumber & " - " & SQL.ErrorDescription, eLogType.ErrorSQL)
            End If
            SQL.JEndExecuteSQL(Reader)
        Catch ex As Exception
            Writelog(ex.ToString, eLogType.ErrorApp)
        End Try
    End Function

    ''' <summary>
    ''' With NodeRef Nothing, root types go straight into oTree; otherwise NodeRef is being expanded
    ''' and receives its children. Returns False only when an exception is caught.
    ''' </summary>
    Public Function Fill_TreeTEnt(ByVal oTree As Object, ByVal ParentRef As Integer, ByRef NodeRef As TreeNode) As Boolean
        Dim SQL As New clsSQL
        Dim SQLStr As String = ""
        Dim Reader As SqlDataReader
        Fill_TreeTEnt = False
        Try
            Dim tree As Object
            If NodeRef Is Nothing Then
                tree = oTree
            Else
                ' Drops the "..." placeholder added on the earlier pass; NodeRef must have a child
                ' here, or Nodes(0) throws and the call returns False.
                NodeRef.Nodes(0).Remove()
                tree = NodeRef
            End If

            SQLStr = _
            "SELECT " & _
            "* " & _
            "FROM T_ENT" & _
            " where id_parent = " & ParentRef & " order by sequencia "

            SQL.jdbConnectionString = _ConnectionString
            Reader = SQL.JExecuteSQL(SQLStr, True, False)
            If SQL.ErrorNumber = 0 Then
                While Reader.Read
                    Dim newnode As TreeNode = tree.Nodes.Add(Trim(Reader.Item("DES")))

                    newnode.Tag = Reader.Item("ID_T_ENT")
                    newnode.ToolTipText = Trim(Reader.Item("TOOLTIP"))

                    ' Only level-0 nodes get a "..." child, so they show an expand glyph and load
                    ' lazily; And does not short-circuit, so every row runs a query.
                    If (newnode.Level < 1) And Get_haveSubNodes(Reader.Item("ID_T_ENT")) Then
                        newnode.Nodes.Add("...")
                    End If

                    ' Extra children get string tags such as "EXT12" and "DIV12" for id 12, which
                    ' sets them apart from the numeric ids.
                    If Reader.Item("ALLOWEXTINTO") Then newnode.Nodes.Add("Extinto").Tag = "EXT" & Reader.Item("ID_T_ENT")
                    If Reader.Item("ALLOWDIVERSOS") Then newnode.Nodes.Add("Diversos").Tag = "DIV" & Reader.Item("ID_T_ENT")
                End While
                SQL.JEndExecuteSQL(Reader)
            Else
                Writelog(SQL.ErrorNumber & " - " & SQL.ErrorDescription, eLogType.ErrorSQL)
            End If

            Fill_TreeTEnt = True
        Catch ex As Exception
            Writelog(ex.ToString, eLogType.ErrorApp)
        Finally
            If Reader IsNot Nothing Then Reader.Close()
            SQL.SqlCloseConnection()
            SQL = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Collects the id and all its descendants in pre-order, each followed by a comma: for 3 with
    ''' children 5 and 7, and 9 under 5, the result is "3,5,9,7,".
    ''' </summary>
    Private Function Get_FullIdTEnts(ByVal IdTent As Integer, ByVal AuxStr As String) As String
        Dim SQL As New clsSQL
        Dim SQLStr As String = ""
        Dim Reader As SqlDataReader
        Get_FullIdTEnts = AuxStr & Trim(Str(IdTent)) & ","
        Try
            SQLStr = _
            "SELECT " & _
            "ID_t_ent " & _
            "FROM T_ENT" & _
            " where id_parent = " & IdTent

            SQL.jdbConnectionString = _ConnectionString
            Reader = SQL.JExecuteSQL(SQLStr, True, False)
            If SQL.ErrorNumber = 0 Then
                If Reader.HasRows Then
                    While Reader.Read
                        Get_FullIdTEnts = Get_FullIdTEnts(Reader.Item("id_t_ent"), Get_FullIdTEnts)
                    End While
                End If
            Else
                Writelog(SQL.ErrorNumber & " - " & SQL.ErrorDescription, eLogType.ErrorSQL)
            End If
            SQL.JEndExecuteSQL(Reader)
        Catch ex As Exception
            Writelog(ex.ToString, eLogType.ErrorApp)
        End Try
    End Function

    Public Function Fill_TreeEnt(ByRef oTree As Object, ByVal TagId As Integer, ByVal ExtintoDiversos As Integer, ByVal txtFilter As String) As Long
        Dim SQL As New clsSQL
        Dim SQLStr As String = ""
        Dim Reader As SqlDataReader
        Fill_TreeEnt = 0
        Try
            oTree.Nodes.Clear
            Dim tree As Object = oTree
            Dim ParamStr As String = Get_FullIdTEnts(TagId, "")
            ' Drops the trailing comma and wraps the list for IN: "3,5,9,7," becomes "(3,5,9,7)".
            ParamStr = Left(ParamStr, Len(ParamStr) - 1)
            ParamStr = "(" & ParamStr & ")"
            ' Doubling quotes keeps the filter text inside the literal: "D'Ana" becomes "D''Ana".
            Dim SafeFilter As String = Replace(txtFilter, "'", "''")

            ' Merges J_ENT and ENT rows and sorts them by name, ignoring case and accents; the
            ' name filter applies only when txtFilter is not empty.
            SQLStr = _
            "SELECT " & _
            "ID_ENT, CAST(nome AS VARCHAR(200)) COLLATE Latin1_General_CI_AI as NOME " & _
            "FROM J_ENT" & _
            " where id_t_ent in " & ParamStr & " and extinto = " & ExtintoDiversos & IIf(txtFilter <> "", " and nome like '%" & SafeFilter & "%'", "") & _
            " union all " & _
            "SELECT " & _
            "ID_ENT, CAST(nome AS VARCHAR(100)) COLLATE Latin1_General_CI_AI as NOME " & _
            "FROM ENT" & _
            " where id_t_ent in " & ParamStr & " and extinto = " & ExtintoDiversos & IIf(txtFilter <> "", " and nome like '%" & SafeFilter & "%'", "") & _
            " order by nome"

            SQL.jdbConnectionString = _ConnectionString
            Reader = SQL.JExecuteSQL(SQLStr, True, False)
            If SQL.ErrorNumber = 0 Then
                While Reader.Read
                    Dim newnode As TreeNode = tree.Nodes.Add(Trim(Trim(Reader.Item("NOME"))))
                    newnode.Tag = Reader.Item("ID_ENT")
                End While
                SQL.JEndExecuteSQL(Reader)
            Else
                Writelog(SQL.ErrorNumber & " - " & SQL.ErrorDescription, eLogType.ErrorSQL)
            End If
            ' Counted before the extra entry, so 4 matches return 4 while the tree holds 5 nodes;
            ' after an SQL error the count is 0.
            Fill_TreeEnt = oTree.nodes.count
            ' Added last and without a Tag, so it follows the sorted names; it is skipped if an
            ' exception occurred earlier.
            tree.Nodes.Add("-- Criar Nova Entidade --")
        Catch ex As Exception
            MsgBox("Erro (Fill_TreeEnt) : " & ex.ToString)
            Writelog(ex.ToString, eLogType.ErrorApp)
        Finally
            If Reader IsNot Nothing Then Reader.Close()
            SQL.SqlCloseConnection()
            SQL = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Starts from "PORTUGAL", then takes the 32-bit redirected registry key or else the native
    ''' key, then the database row; it can end as "" when both keys are empty and there is no row.
    ''' </summary>
    Public Function Get_Pais() As String
        Dim SQL As New clsSQL
        Dim SQLStr As String = ""
        Dim Reader As SqlDataReader
        Dim reg As New clsRegistry
        Get_Pais = "PORTUGAL"
        Try
            Dim regStr As String = reg.Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\Wow6432Node\SELNEFEN\MILEVEX", "PAIS")
            If Trim(regStr) <> "" Then
                Get_Pais = Trim(regStr)
            Else
                regStr = reg.Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\SELNEFEN\MILEVEX", "PAIS")
                Get_Pais = Trim(regStr)
            End If

            ' COALESCE turns a null DES into "PORTUGAL"; if there is no PAIS row at all, the
            ' registry value stays.
            SQLStr = "SELECT COALESCE(DES,'PORTUGAL') as DES FROM ESCRITOR WHERE NOME = 'PAIS'"
            SQL.jdbConnectionString = _ConnectionString
            Reader = SQL.JExecuteSQL(SQLStr, True, False)
            If SQL.ErrorNumber = 0 Then
                If Reader.HasRows Then
                    Reader.Read()
                    Get_Pais = Trim(Reader.Item("DES"))
                End If
            Else
                Writelog(SQL.ErrorNumber & " - " & SQL.ErrorDescription, eLogType.ErrorSQL)
            End If
            SQL.JEndExecuteSQL(Reader)
        Catch ex As Exception
            Writelog(ex.ToString, eLogType.ErrorApp)
        Finally
            Reader = Nothing
            SQL = Nothing
            reg = Nothing
        End Try
    End Function

End Module
