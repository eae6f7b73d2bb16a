' Saves injunction-export data through cSQL. Each function builds SQL text from its arguments,
' runs it against _ConnectionString and returns an ID, with 0 meaning nothing was saved.
' GravarINJUNCAOEXPORTACAO creates or updates the export header and returns its key. The other
' functions take that key to link processes, state rows and persons to the export. Each call uses
' its own cSQL instance, checks ErrorNumber after each statement, and reports problems through
' ProcessError or a message box.
Imports System.Data.SqlClient

Public Class clsMilevexDBStore

    ''' <summary>
    ''' Saves an export header. A positive ID_INJUNCAOEXPORTACAO updates that row, while 0 or a
    ''' negative value inserts a new row whose key comes from JGetNextValue. It returns the key
    ''' used, so passing 0 might return a new value such as 17. On a cSQL error or an exception,
    ''' ProcessError is called and the result stays at the Int64 default of 0.
    ''' </summary>
    Public Function GravarINJUNCAOEXPORTACAO(ByVal theID_Ficheiro As Int64, ByVal ID_INJUNCAOEXPORTACAO As Int64, ByVal Data As String, ByVal FilePath As String, ByVal FileName As String, ByVal Confirmado As Integer, _
    ByVal theID_Cliente As Int64, ByVal theID_ADV As Int64) As Int64

        Dim aSQL As New cSQL
        Dim aSQLString As String
        Dim iID_INJUNCAOEXPORTACAO As Int64

        Try
            aSQL.jdbConnectionString = _ConnectionString
            If ID_INJUNCAOEXPORTACAO > 0 Then
                iID_INJUNCAOEXPORTACAO = ID_INJUNCAOEXPORTACAO
                ' Single quotes in each text field are doubled, so a FileName of a'b.xml is
                ' written as 'a''b.xml' and does not end the SQL literal early.
                aSQLString = "UPDATE INJUNCAOEXPORTACAO " _
                & "SET DATA = '" & Replace(Data, "'", "''") & "', " _
                & "FILEPATH = '" & Replace(FilePath, "'", "''") & "', " _
                & "FILENAME = '" & Replace(FileName, "'", "''") & "', " _
                & "CONFIRMADO = " & Confirmado & ", " _
                & "ID_CLIENTE = " & theID_Cliente & ", " _
                & "ID_ADV = " & theID_ADV & ", " _
                & "ID_FICHEIRO = " & theID_Ficheiro _
                & " WHERE ID_INJUNCAOEXPORTACAO = " & iID_INJUNCAOEXPORTACAO
                aSQL.JExecuteSQL(aSQLString, True)
            Else
                ' The key is fetched before the INSERT, so the new ID is already known and can be
                ' returned without reading it back.
                iID_INJUNCAOEXPORTACAO = aSQL.JGetNextValue("INJUNCAOEXPORTACAO", "ID_INJUNCAOEXPORTACAO")
                aSQLString = "INSERT INTO INJUNCAOEXPORTACAO (ID_FICHEIRO, ID_INJUNCAOEXPORTACAO,DATA,FILEPATH,FILENAME,CONFIRMADO,ID_CLIENTE,ID_ADV) " _
                & "VALUES (" _
                & theID_Ficheiro & "," _
                & iID_INJUNCAOEXPORTACAO & ",'" _
                & Replace(Data, "'", "''") & "','" _
                & Replace(FilePath, "'", "''") & "','" _
                & Replace(FileName, "'", "''") & "'," _
                & Confirmado & ", " _
                & theID_Cliente & ", " _
                & theID_ADV & ")"
                aSQL.JExecuteSQL(aSQLString, True)
            End If
            ' ErrorNumber reflects the single UPDATE or INSERT just run in whichever branch was
            ' taken.
            If aSQL.ErrorNumber = 0 Then
                GravarINJUNCAOEXPORTACAO = iID_INJUNCAOEXPORTACAO
            Else
                Call ProcessError("GravarINJUNCAOEXPORTACAO", aSQL.ErrorDescription)
            End If
            aSQL.SqlCloseConnection()
        Catch ex As Exception
            Call ProcessError("GravarINJUNCAOEXPORTACAO", ex.ToString)
        Finally
            aSQL = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Links a process to an export without creating duplicates: it counts existing pairs and
    ''' inserts only when the count is 0. It returns id_Proc when the link already existed or was
    ''' inserted. It returns 0 when either ID is not positive or a statement fails. A failed count
    ''' query is shown in a message box rather than passed to ProcessError.
    ''' </summary>
    Public Function GravarR_PROC_INJUNCAOEXPORTACAO(ByVal id_Proc As Int64, ByVal ID_INJUNCAOEXPORTACAO As Long) As Int64

        Dim aSQL As New cSQL
        Dim aSQLstring As String
        Dim aSqlDataReader As SqlDataReader
        Dim iID_PROC As Int64
        iID_PROC = 0

        Try

            If id_Proc > 0 And ID_INJUNCAOEXPORTACAO > 0 Then
                aSQL.jdbConnectionString = _ConnectionString
                aSQLstring = "SELECT COUNT(*) AS CTR FROM R_PROC_INJUNCAOEXPORTACAO WHERE ID_PROC = " & id_Proc & " AND ID_INJUNCAOEXPORTACAO = " & ID_INJUNCAOEXPORTACAO
                aSqlDataReader = aSQL.JExecuteSQL(aSQLstring, True, False)

                If aSQL.ErrorNumber = 0 Then
                    ' COUNT(*) without GROUP BY yields exactly one row, so Read positions on it
                    ' and CTR holds the number of matching links.
                    aSqlDataReader.Read()

                    If aSqlDataReader.HasRows Then
                        If aSqlDataReader.Item("CTR") = 0 Then
                            aSQLstring = "INSERT INTO R_PROC_INJUNCAOEXPORTACAO (ID_PROC,ID_INJUNCAOEXPORTACAO) VALUES (" & id_Proc & "," & ID_INJUNCAOEXPORTACAO & ")"
                            aSQL.JExecuteSQL(aSQLstring, True)
                            If aSQL.ErrorNumber = 0 Then
                                iID_PROC = id_Proc
                            End If
                        Else
                            iID_PROC = id_Proc
                        End If
                    End If
                    aSQL.JEndExecuteSQL(aSqlDataReader)
                Else
                    MsgBox("Erro no acesso aos dados " & vbCrLf & aSQL.ErrorNumber & " - " & aSQL.ErrorDescription, MsgBoxStyle.Critical, "Atenção")
                End If
            End If

            aSQL.SqlCloseConnection()
        Catch ex As Exception
            Call ProcessError("GravarR_PROC_INJUNCAOEXPORTACAO", ex.ToString)
        Finally
            aSQL = Nothing
        End Try

        Return iID_PROC

    End Function

    ''' <summary>
    ''' Inserts or updates one row of R_PROC_TINJUNCAOESTADO, matched on process, export and
    ''' theID_R_PROC_TINJUNCAOESTADO. If no row matches, a new key from JGetNextValue is inserted
    ''' with the given state and Data. If one exists, only DATA and ID_T_INJUNCAOESTADO change. With
    ''' the default key of 0 the lookup matches only a row keyed 0, so a call without a key normally
    ''' inserts. The result is id_Proc on success and 0 otherwise, so the generated key is not
    ''' passed back.
    ''' </summary>
    Public Function GravarR_PROC_TINJUNCAOESTADO(ByVal id_Proc As Int64, ByVal ID_INJUNCAOEXPORTACAO As Int64, ByVal ID_T_INJUNCAOESTADO As Int64, ByVal Data As String, Optional ByVal theID_R_PROC_TINJUNCAOESTADO As Int64 = 0) As Int64

        Dim aSQL As New cSQL
        Dim aSQLstring As String
        Dim aSqlDataReader As SqlDataReader

        Try
            ' Starting at 0 makes every early exit, failed statement or exception report failure.
            GravarR_PROC_TINJUNCAOESTADO = 0
            If id_Proc > 0 Then
                aSQL.jdbConnectionString = _ConnectionString
                Dim iID_R_PROC_TINJUNCAOESTADO As Int64 = theID_R_PROC_TINJUNCAOESTADO
                aSQLstring = "SELECT COUNT(*) AS CTR FROM R_PROC_TINJUNCAOESTADO WHERE ID_PROC = " & id_Proc & " AND ID_INJUNCAOEXPORTACAO=" & ID_INJUNCAOEXPORTACAO & " AND ID_R_PROC_TINJUNCAOESTADO=" & iID_R_PROC_TINJUNCAOESTADO
                aSqlDataReader = aSQL.JExecuteSQL(aSQLstring, True, False)

                If aSQL.ErrorNumber = 0 Then
                    aSqlDataReader.Read()

                    If aSqlDataReader.HasRows Then
                        ' Both branches only build aSQLstring; one shared JExecuteSQL and
                        ' ErrorNumber check below run whichever statement was chosen.
                        If aSqlDataReader.Item("CTR") = 0 Then
                            iID_R_PROC_TINJUNCAOESTADO = aSQL.JGetNextValue("R_PROC_TINJUNCAOESTADO", "ID_R_PROC_TINJUNCAOESTADO")
                            aSQLstring = "INSERT INTO R_PROC_TINJUNCAOESTADO(ID_R_PROC_TINJUNCAOESTADO,ID_PROC,ID_INJUNCAOEXPORTACAO,ID_T_INJUNCAOESTADO,DATA) " _
                            & "VALUES (" _
                            & iID_R_PROC_TINJUNCAOESTADO & "," _
                            & id_Proc & "," _
                            & ID_INJUNCAOEXPORTACAO & "," _
                            & ID_T_INJUNCAOESTADO & ",'" _
                            & Replace(Data, "'", "''") & "')"

                        Else
                            aSQLstring = "UPDATE R_PROC_TINJUNCAOESTADO " _
                            & "SET DATA = '" & Replace(Data, "'", "''") & "', " _
                            & "ID_T_INJUNCAOESTADO = " & ID_T_INJUNCAOESTADO & " " _
                            & "WHERE ID_PROC = " & id_Proc & " " _
                            & "AND ID_INJUNCAOEXPORTACAO=" & ID_INJUNCAOEXPORTACAO & " " _
                            & "AND ID_R_PROC_TINJUNCAOESTADO=" & iID_R_PROC_TINJUNCAOESTADO
                        End If
                        aSQL.JExecuteSQL(aSQLstring, True)
                        If aSQL.ErrorNumber = 0 Then
                            GravarR_PROC_TINJUNCAOESTADO = id_Proc
                        End If
                        aSQL.JEndExecuteSQL(aSqlDataReader)
                    End If
                Else
                    MsgBox("Erro no acesso aos dados " & vbCrLf & aSQL.ErrorNumber & " - " & aSQL.ErrorDescription, MsgBoxStyle.Critical, "Atenção")
                End If
                aSQL.SqlCloseConnection()
            End If
        Catch ex As Exception
            Call ProcessError("GravarR_PROC_INJUNCAOEXPORTACAO", ex.ToString)
        Finally
            aSQL = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Replaces the link between a person and an export for one process. The DELETE clears any
    ''' existing row for the same three IDs and the INSERT writes the current flags, so repeated
    ''' calls leave one row with the latest values. All three IDs must be positive, or nothing runs
    ''' and 0 is returned. The flags are stored as 1 or 0, so IsInter True and isInterPasta False
    ''' give 1, 0.
    ''' </summary>
    Public Function GravarR_INJUNCAOEXPORTACAO_REQUERIDOS(ByVal ID_INJUNCAOEXPORTACAO As Int64, ByVal ID_PESSOA As Int64, ByVal IsInter As Boolean, ByVal isInterPasta As Boolean, ByVal ID_PROC As Int64) As Int64
        Dim aSQL As New cSQL
        Dim aSQLstring As String
        Try

            GravarR_INJUNCAOEXPORTACAO_REQUERIDOS = 0
            If ID_INJUNCAOEXPORTACAO > 0 And ID_PESSOA > 0 And ID_PROC > 0 Then
                aSQL.jdbConnectionString = _ConnectionString

                'APAGA REGISTO ANTERIOR
                aSQLstring = "DELETE FROM R_INJUNCAOEXPORTACAO_REQUERIDOS WHERE ID_INJUNCAOEXPORTACAO=" & ID_INJUNCAOEXPORTACAO & " AND ID_PESSOA=" & ID_PESSOA & " AND ID_PROC = " & ID_PROC
                aSQL.JExecuteSQL(aSQLstring, True)

                'INSERE REGISTO ACTUAL
                aSQLstring = "INSERT INTO R_INJUNCAOEXPORTACAO_REQUERIDOS(ID_INJUNCAOEXPORTACAO,ID_PESSOA,ISINTER,ISINTER_PASTA,ID_PROC) " _
                & "VALUES (" _
                & ID_INJUNCAOEXPORTACAO & "," _
                & ID_PESSOA & "," _
                & IIf(IsInter, "1", "0") & ", " _
                & IIf(isInterPasta, "1", "0") & ", " _
                & ID_PROC & ")"

                aSQL.JExecuteSQL(aSQLstring, True)
                ' Only the INSERT's ErrorNumber decides the result; a DELETE that matched nothing
                ' is the normal case on a first call.
                If aSQL.ErrorNumber = 0 Then
                    GravarR_INJUNCAOEXPORTACAO_REQUERIDOS = ID_INJUNCAOEXPORTACAO
                End If

                aSQL.SqlCloseConnection()
            End If
        Catch ex As Exception
            Call ProcessError("GravarR_INJUNCAOEXPORTACAO_REQUERIDOS", ex.ToString)
        Finally
            aSQL = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Creates or updates a person in PESSOAS_INJUNCOES in two phases. First, a COUNT chooses
    ''' between updating three numeric settings (TIPOENTIDADE is written only on insert) and
    ''' inserting a row with every text column empty. Then each text field is written column by
    ''' column through the cSQL overload that takes the SELECT, table, column and value. Most values
    ''' pass through Cifrar with False, while CP4, CP3 and CPLOCALIDADE are only trimmed. It returns
    ''' ID_PESSOA only if both phases fully succeed, otherwise 0.
    ''' </summary>
    Public Function GravarPESSOAS_INJUNCOES(ByVal ID_PESSOA As Int64, ByVal NIF As String, ByVal BI As String, ByVal NOME As String, _
    ByVal MORADA As String, ByVal MORADACOMPLEMENTO As String, _
    ByVal CP4 As String, ByVal CP3 As String, ByVal CPLOCALIDADE As String, _
    ByVal TELEFONE As String, ByVal FAX As String, ByVal EMAIL As String, _
    ByVal CEDULA As String, ByVal DOMICILIOCONVENCIONADO As Int16, _
    ByVal TIPONOTIFICACAO As Int16, ByVal ID_SOLMAND As Int64, ByVal TIPOENTIDADE As Int16) As Int64

        Dim aSQL As New cSQL
        Dim aSQLString As String
        Dim aSqlDataReader As System.Data.SqlClient.SqlDataReader

        ' Set before Try so a non-positive ID_PESSOA, a failed count or an exception all leave the
        ' result at 0.
        GravarPESSOAS_INJUNCOES = 0
        Try

            aSQL.jdbConnectionString = _ConnectionString
            If ID_PESSOA > 0 Then
                aSQLString = "SELECT COUNT(ID_PESSOA) AS CTR FROM PESSOAS_INJUNCOES WHERE ID_PESSOA = " & ID_PESSOA
                aSqlDataReader = aSQL.JExecuteSQL(aSQLString, True, False)
                If aSQL.ErrorNumber = 0 Then
                    If aSqlDataReader.HasRows Then
                        aSqlDataReader.Read()
                        Dim bOK As Boolean = False
                        ' CTR above 0 means the person row exists, so only the numeric settings
                        ' change here; the text columns are rewritten in the second phase either
                        ' way.
                        If aSqlDataReader.Item("CTR") > 0 Then
                            aSQLString = "UPDATE PESSOAS_INJUNCOES SET " _
                            & "DOMICILIOCONVENCIONADO = " & CStr(DOMICILIOCONVENCIONADO) & ", " _
                            & "TIPONOTIFICACAO = " & CStr(TIPONOTIFICACAO) & ", " _
                            & "ID_SOLMAND = " & ID_SOLMAND _
                            & " WHERE ID_PESSOA = " & ID_PESSOA
                            aSQL.JExecuteSQL(aSQLString, True)
                            If aSQL.ErrorNumber = 0 Then
                                bOK = True
                            Else
                                MsgBox("Erro na actualização do registo!", MsgBoxStyle.Critical, "Atenção")
                            End If
                        Else
                            ' Text columns start as empty strings so the row exists before the
                            ' per-column writes below fill them.
                            aSQLString = "INSERT INTO PESSOAS_INJUNCOES (ID_PESSOA,NIF,BI,NOME,MORADA,MORADACOMPLEMENTO,CP4,CP3,CPLOCALIDADE,TELEFONE,FAX,EMAIL,CEDULA ," _
                            & "DOMICILIOCONVENCIONADO ,TIPONOTIFICACAO ,ID_SOLMAND ,TIPOENTIDADE ) " _
                            & "VALUES (" & ID_PESSOA & ",'','','','','','','','','','','',''," & DOMICILIOCONVENCIONADO & "," & TIPONOTIFICACAO & "," & ID_SOLMAND & "," & TIPOENTIDADE & ")"
                            aSQL.JExecuteSQL(aSQLString, True)
                            If aSQL.ErrorNumber = 0 Then
                                bOK = True
                            Else
                                MsgBox("Erro na criação do registo!", MsgBoxStyle.Critical, "Atenção")
                            End If
                        End If
                        If bOK = True Then
                            ' Str puts a leading space before a positive number, so Str(42) gives
                            ' " 42" and Trim leaves 42 for the WHERE clause.
                            aSQLString = "SELECT * FROM PESSOAS_INJUNCOES WHERE ID_PESSOA = " & Trim(Str(ID_PESSOA))
                            aSQL.JExecuteSQL(aSQLString, "PESSOAS_INJUNCOES", "NIF", Cifrar(Trim(NIF), False))
                            ' bOK is ANDed after every write, so a single failure makes the result
                            ' 0, yet the remaining columns are still written.
                            bOK = bOK And (aSQL.ErrorNumber = 0)
                            aSQL.JExecuteSQL(aSQLString, "PESSOAS_INJUNCOES", "BI", Cifrar(Trim(BI), False))
                            bOK = bOK And (aSQL.ErrorNumber = 0)
                            aSQL.JExecuteSQL(aSQLString, "PESSOAS_INJUNCOES", "NOME", Cifrar(Trim(NOME), False))
                            bOK = bOK And (aSQL.ErrorNumber = 0)
                            aSQL.JExecuteSQL(aSQLString, "PESSOAS_INJUNCOES", "MORADA", Cifrar(Trim(MORADA), False))
                            bOK = bOK And (aSQL.ErrorNumber = 0)
                            aSQL.JExecuteSQL(aSQLString, "PESSOAS_INJUNCOES", "MORADACOMPLEMENTO", Cifrar(Trim(MORADACOMPLEMENTO), False))
                            bOK = bOK And (aSQL.ErrorNumber = 0)
                            aSQL.JExecuteSQL(aSQLString, "PESSOAS_INJUNCOES", "CP4", Trim(CP4))
                            bOK = bOK And (aSQL.ErrorNumber = 0)
                            aSQL.JExecuteSQL(aSQLString, "PESSOAS_INJUNCOES", "CP3", Trim(CP3))
                            bOK = bOK And (aSQL.ErrorNumber = 0)
                            aSQL.JExecuteSQL(aSQLString, "PESSOAS_INJUNCOES", "CPLOCALIDADE", Trim(CPLOCALIDADE))
                            bOK = bOK And (aSQL.ErrorNumber = 0)
                            aSQL.JExecuteSQL(aSQLString, "PESSOAS_INJUNCOES", "TELEFONE", Cifrar(Trim(TELEFONE), False))
                            bOK = bOK And (aSQL.ErrorNumber = 0)
                            aSQL.JExecuteSQL(aSQLString, "PESSOAS_INJUNCOES", "FAX", Cifrar(Trim(FAX), False))
                            bOK = bOK And (aSQL.ErrorNumber = 0)
                            aSQL.JExecuteSQL(aSQLString, "PESSOAS_INJUNCOES", "EMAIL", Cifrar(Trim(EMAIL), False))
                            bOK = bOK And (aSQL.ErrorNumber = 0)
                            aSQL.JExecuteSQL(aSQLString, "PESSOAS_INJUNCOES", "CEDULA", Cifrar(Trim(CEDULA), False))
                            bOK = bOK And (aSQL.ErrorNumber = 0)
                            If bOK Then GravarPESSOAS_INJUNCOES = ID_PESSOA
                        End If
                    End If
                    ' The count reader is released after both phases; closing the connection is
                    ' left to Finally, which also runs after an exception.
                    aSQL.JEndExecuteSQL(aSqlDataReader)
                Else
                    MsgBox("Erro no acesso aos dados!", MsgBoxStyle.Critical, "Atenção")
                End If
            End If
        Catch ex As Exception
            Call ProcessError("GravarPESSOAS_INJUNCOES", ex.ToString)
        Finally
            aSQL.SqlCloseConnection()
            aSQL = Nothing
        End Try

    End Function

End Class
