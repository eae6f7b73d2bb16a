' Fills Windows Forms combo boxes from the SQL Server database, writes e-mail address and entity
' rows, and sorts string arrays. Each database method creates a cSQL object, points it at the
' connection settings in PP, runs SQL built as text, and logs failures through M_Log.ProcessError
' instead of throwing. The methods share tmpRS, mySQL and myStr, and JGetNextValue uses ClsSQL. A
' method that calls another one, as GravarENT_JENT does with JGetNextValue, has those values
' overwritten and must rebuild them afterwards. Combo items are ValueDescriptionPair objects whose
' value is the row ID, with 0 kept for a leading create or select entry.
Imports Selnefen.MileVex.ValdeRiaLog

Partial Module Principal


    '-----------------------------------
    '* Novo Acto/Tarefa: Carrega combos
    '-----------------------------------
    Public Function CarregaTarefas(ByRef myCmb As ComboBox, ByVal myIdPasta As Integer, ByVal OrderBy As Integer) As Boolean
        ' Fills myCmb with the DET rows linked through TAREFAS to folder myIdPasta, sorted by
        ' OrderBy: 0 sorts by description, and 1 to 4 sort newest first on T1DATAHORA to
        ' T4DATAHORA. Returns True as soon as the query yields a reader, even one with no rows;
        ' the combo then holds only the create entry.
        Dim cdb As New cSQL
        CarregaTarefas = False
        ' Clearing first means a failed query leaves the combo empty instead of showing the
        ' previous folder's tasks.
        myCmb.Items.Clear()
        tmpRS = Nothing
        Try
            cdb.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            mySQL = "SELECT DISTINCT DET.DES AS DET_DES, DET.ID_DET AS DET_IDDET, DET.T1DATAHORA,DET.T2DATAHORA,DET.T3DATAHORA,DET.T4DATAHORA " &
                    " FROM DET " &
                    " INNER JOIN TAREFAS ON DET.ID_DET =TAREFAS.ID_DET " &
                    " INNER JOIN PASTAS ON TAREFAS.ID_PASTA=PASTAS.ID_PASTA " &
                    " WHERE (PASTAS.ID_PASTA=" & myIdPasta & ") ORDER BY "
            ' Any OrderBy outside 0 to 4 appends nothing, so the statement ends in ORDER BY with
            ' no column.
            Select Case OrderBy
                Case 0 : mySQL &= " DET.DES"
                Case 1 : mySQL &= " DET.T1DATAHORA DESC"
                Case 2 : mySQL &= " DET.T2DATAHORA DESC"
                Case 3 : mySQL &= " DET.T3DATAHORA DESC"
                Case 4 : mySQL &= " DET.T4DATAHORA DESC"
            End Select


            tmpRS = cdb.JExecuteSQL(mySQL, True, False)
            ' cSQL reports failures through ErrorDescription; a non-empty description is logged
            ' with the statement, and the method returns False with the combo empty.
            If cdb.ErrorDescription <> "" Then
                M_Log.ProcessError("CarregaTarefas Module:Principal", 0, cdb.ErrorDescription, mySQL, True)
            ElseIf Not (IsNothing(tmpRS)) Then

                ' Value "0" marks the create-new entry, so callers can tell it apart from a real
                ' ID_DET.
                myCmb.Items.Add(New ValueDescriptionPair("0", "---- Criar Tarefa ----"))
                CarregaTarefas = True

                Do While tmpRS.Read()
                    If tmpRS.HasRows Then
                        myStr = ""
                        ' Mid takes characters 1-4, 5-6 and 7-8 of the stored text and joins them
                        ' with dashes, so "12345678" shows as "1234-56-78"; anything after the
                        ' eighth character is dropped.
                        Dim tt4 = Mid(tmpRS("T4DATAHORA"), 1, 4) & "-" & Mid(tmpRS("T4DATAHORA"), 5, 2) & "-" & Mid(tmpRS("T4DATAHORA"), 7, 2)
                        Dim tt3 = Mid(tmpRS("T3DATAHORA"), 1, 4) & "-" & Mid(tmpRS("T3DATAHORA"), 5, 2) & "-" & Mid(tmpRS("T3DATAHORA"), 7, 2)
                        Dim tt2 = Mid(tmpRS("T2DATAHORA"), 1, 4) & "-" & Mid(tmpRS("T2DATAHORA"), 5, 2) & "-" & Mid(tmpRS("T2DATAHORA"), 7, 2)
                        Dim tt1 = Mid(tmpRS("T1DATAHORA"), 1, 4) & "-" & Mid(tmpRS("T1DATAHORA"), 5, 2) & "-" & Mid(tmpRS("T1DATAHORA"), 7, 2)
                        ' The sort column's date is repeated in front of the description so that
                        ' the visible prefix follows the sort order. All four dates then follow in
                        ' parentheses, e.g. case 2 gives "tt2 - description     (tt1; tt2; tt3;
                        ' tt4)".
                        Select Case OrderBy
                            Case 0
                                ' The description passes through M_Cifrar.Cifrar with False before
                                ' it is shown.
                                myStr = M_Cifrar.Cifrar(tmpRS("DET_DES"), False) & "     (" & tt1 & "; " & tt2 & "; " & tt3 & "; " & tt4 & ")"
                            Case 1
                                myStr = tt1 & " - " & M_Cifrar.Cifrar(tmpRS("DET_DES"), False) & "     (" & tt1 & "; " & tt2 & "; " & tt3 & "; " & tt4 & ")"
                            Case 2
                                myStr = tt2 & " - " & M_Cifrar.Cifrar(tmpRS("DET_DES"), False) & "     (" & tt1 & "; " & tt2 & "; " & tt3 & "; " & tt4 & ")"
                            Case 3
                                myStr = tt3 & " - " & M_Cifrar.Cifrar(tmpRS("DET_DES"), False) & "     (" & tt1 & "; " & tt2 & "; " & tt3 & "; " & tt4 & ")"
                            Case 4
                                myStr = tt4 & " - " & M_Cifrar.Cifrar(tmpRS("DET_DES"), False) & "     (" & tt1 & "; " & tt2 & "; " & tt3 & "; " & tt4 & ")"
                        End Select
                        ' The item value is the row's ID_DET, which callers read back from the
                        ' selected pair.
                        myCmb.Items.Add(New ValueDescriptionPair(tmpRS("DET_IDDET"), myStr))
                    End If
                Loop
            End If
        Catch myException As Exception
            M_Log.ProcessError("CarregaTarefas Principal", 0, myException.Message, myException.ToString, True)
        Finally
            ' Runs on success, on a logged error and on an exception, so the reader from
            ' JExecuteSQL is handed back to cSQL on every path through the Try.
            cdb.JEndExecuteSQL(tmpRS)
            cdb = Nothing
        End Try
    End Function
    '---------------------------------------------------
    '* Pesquisar Processo: Carrega Processos na combo
    '---------------------------------------------------
    Public Function CarregaProcessos(ByRef myCmb As ComboBox, ByVal myIdPasta As Integer, Optional OrdenaNome As Boolean = False, Optional OrdenaNumero As Boolean = False) As Boolean
        ' Lists the processes in folder myIdPasta whose ID_PROC does not appear in HISTORIC; any
        ' positive ID there hides the process. Returns True only when at least one row was added.
        Dim cdb As New cSQL
        CarregaProcessos = False
        myCmb.Items.Clear()
        tmpRS = Nothing
        Dim tot As Integer = 0
        Try
            cdb.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            ' NOLOCK reads without waiting on other transactions' locks, so rows that other
            ' sessions are still writing can appear.
            mySQL = "SELECT DISTINCT [PROC].ID_PROC AS PROC_IDPROC, NUMERO, DES" &
                    " FROM [PROC] WITH (NOLOCK)" &
                    " WHERE ([PROC].ID_PASTA=" & myIdPasta & ")" &
                    " AND [PROC].ID_PROC NOT IN (SELECT ID_PROC FROM HISTORIC WHERE ID_PROC>0)"
            tmpRS = cdb.JExecuteSQL(mySQL, True, False)
            If cdb.ErrorDescription <> "" Then
                M_Log.ProcessError("CarregaProcessos Module:Principal", 0, cdb.ErrorDescription, mySQL, True)
            ElseIf Not (IsNothing(tmpRS)) Then

                Do While tmpRS.Read()
                    If tmpRS.HasRows Then
                        tot = tot + 1
                        ' The placeholder with value 0 is added only before the first real row, so
                        ' an empty result leaves the combo with no items at all.
                        If tot = 1 Then
                            myStr = "< Seleccionar Processo >"
                            myCmb.Items.Add(New ValueDescriptionPair(0, myStr))
                        End If
                        myStr = ""
                        CarregaProcessos = True
                        ' OrdenaNome only swaps which part comes first in the text: True gives
                        ' "DES - NUMERO" and False gives "NUMERO - DES", both trimmed. The query
                        ' itself has no ORDER BY clause.
                        If OrdenaNome Then
                            myStr = Trim(tmpRS("DES")) & " - " & Trim(tmpRS("NUMERO"))
                        Else
                            myStr = Trim(tmpRS("NUMERO")) & " - " & Trim(tmpRS("DES"))
                        End If
                        myCmb.Items.Add(New ValueDescriptionPair(tmpRS("PROC_IDPROC"), myStr))
                    End If
                Loop

            End If
        Catch myException As Exception
            M_Log.ProcessError("CarregaProcessos Principal", 0, myException.Message, myException.ToString, True)
        Finally
            cdb.JEndExecuteSQL(tmpRS)
            cdb = Nothing
        End Try
    End Function
    '-----------------------------------
    '* Novo Acto/Processo: Carrega combos
    '-----------------------------------
    Public Function CarregaActos(ByRef myCmb As ComboBox, ByVal myIdProc As Integer, ByVal OrderBy As Integer) As Boolean
        ' Follows the same flow as CarregaTarefas, but the details come through ACTOS for the
        ' single process myIdProc, and the leading entry offers to create a procedural act.
        ' OrderBy has the same meaning: 0 sorts by description, and 1 to 4 sort on the matching
        ' date column, newest first.
        Dim cdb As New cSQL
        CarregaActos = False
        myCmb.Items.Clear()
        tmpRS = Nothing
        Try
            cdb.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            mySQL = "SELECT DISTINCT DET.DES AS DET_DES, DET.ID_DET AS DET_IDDET, DET.T1DATAHORA,DET.T2DATAHORA,DET.T3DATAHORA,DET.T4DATAHORA  " &
                    " FROM DET " &
                    " INNER JOIN ACTOS ON DET.ID_DET=ACTOS.ID_DET " &
                    " INNER JOIN [PROC] ON ACTOS.ID_PROC=[PROC].ID_PROC " &
                    " WHERE ([PROC].ID_PROC=" & myIdProc & ") ORDER BY "
            Select Case OrderBy
                Case 0 : mySQL &= " DET.DES"
                Case 1 : mySQL &= " DET.T1DATAHORA DESC"
                Case 2 : mySQL &= " DET.T2DATAHORA DESC"
                Case 3 : mySQL &= " DET.T3DATAHORA DESC"
                Case 4 : mySQL &= " DET.T4DATAHORA DESC"
            End Select


            tmpRS = cdb.JExecuteSQL(mySQL, True, False)
            If cdb.ErrorDescription <> "" Then
                M_Log.ProcessError("CarregaActos Module:Principal", 0, cdb.ErrorDescription, mySQL, True)
            ElseIf Not (IsNothing(tmpRS)) Then

                ' As in CarregaTarefas, the entry with value "0" is added and True is returned as
                ' soon as a reader exists, before any row is read.
                myCmb.Items.Add(New ValueDescriptionPair("0", "---- Criar Acto Processual ----"))
                CarregaActos = True

                Do While tmpRS.Read()
                    If tmpRS.HasRows Then
                        myStr = ""
                        ' Each date text is cut into its first four, next two and next two
                        ' characters, e.g. "12345678" becomes "1234-56-78".
                        Dim tt4 = Mid(tmpRS("T4DATAHORA"), 1, 4) & "-" & Mid(tmpRS("T4DATAHORA"), 5, 2) & "-" & Mid(tmpRS("T4DATAHORA"), 7, 2)
                        Dim tt3 = Mid(tmpRS("T3DATAHORA"), 1, 4) & "-" & Mid(tmpRS("T3DATAHORA"), 5, 2) & "-" & Mid(tmpRS("T3DATAHORA"), 7, 2)
                        Dim tt2 = Mid(tmpRS("T2DATAHORA"), 1, 4) & "-" & Mid(tmpRS("T2DATAHORA"), 5, 2) & "-" & Mid(tmpRS("T2DATAHORA"), 7, 2)
                        Dim tt1 = Mid(tmpRS("T1DATAHORA"), 1, 4) & "-" & Mid(tmpRS("T1DATAHORA"), 5, 2) & "-" & Mid(tmpRS("T1DATAHORA"), 7, 2)
                        Select Case OrderBy
                            Case 0
                                myStr = M_Cifrar.Cifrar(tmpRS("DET_DES"), False) & "     (" & tt1 & "; " & tt2 & "; " & tt3 & "; " & tt4 & ")"
                            Case 1
                                myStr = tt1 & " - " & M_Cifrar.Cifrar(tmpRS("DET_DES"), False) & "     (" & tt1 & "; " & tt2 & "; " & tt3 & "; " & tt4 & ")"
                            Case 2
                                myStr = tt2 & " - " & M_Cifrar.Cifrar(tmpRS("DET_DES"), False) & "     (" & tt1 & "; " & tt2 & "; " & tt3 & "; " & tt4 & ")"
                            Case 3
                                myStr = tt3 & " - " & M_Cifrar.Cifrar(tmpRS("DET_DES"), False) & "     (" & tt1 & "; " & tt2 & "; " & tt3 & "; " & tt4 & ")"
                            Case 4
                                myStr = tt4 & " - " & M_Cifrar.Cifrar(tmpRS("DET_DES"), False) & "     (" & tt1 & "; " & tt2 & "; " & tt3 & "; " & tt4 & ")"
                        End Select
                        myCmb.Items.Add(New ValueDescriptionPair(tmpRS("DET_IDDET"), myStr))
                    End If
                Loop
            End If
        Catch myException As Exception
            M_Log.ProcessError("CarregaActos Principal", 0, myException.Message, myException.ToString, True)
        Finally
            ' Releases the reader on every exit path, including after a logged error or an
            ' exception.
            cdb.JEndExecuteSQL(tmpRS)
            cdb = Nothing

        End Try

    End Function

    Public Sub OrdenaCombos(ByRef myCmb As ComboBox)
        ' Fills a sort-choice combo with two options: value "0" for by name and "1" for by number.
        myCmb.Items.Clear()
        myCmb.Items.Add(New ValueDescriptionPair("0", "Por Nome"))
        myCmb.Items.Add(New ValueDescriptionPair("1", "Por Número"))
        ' Preselects "Por Número". Setting SelectedIndex raises the combo's selection-change
        ' event, so any attached handlers run here.
        myCmb.SelectedIndex = 1
    End Sub

    '-------------------------------
    '* Devolver Próximo ID
    '-------------------------------
    Public Function JGetNextValue(ByVal TabName As String, ByVal TabField As String) As Long
        ' Returns one more than the current maximum of TabField in TabName: a maximum of 41 gives
        ' 42, and an empty table gives 1 because COALESCE turns the NULL maximum into 0. Returns 0
        ' when the query fails or yields no reader. It uses the shared ClsSQL and mySQL, so
        ' callers lose any values they held there.
        ClsSQL = New cSQL
        Dim rsDespesas As SqlClient.SqlDataReader = Nothing
        mySQL = ""
        JGetNextValue = 0
        ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
        Try
            ' TabName and TabField go straight into the statement, so they must name an existing
            ' table and a numeric column.
            mySQL = "SELECT COALESCE(MAX(" & TabField & "),0) as TOTAL FROM " & TabName
            rsDespesas = ClsSQL.JExecuteSQL(mySQL, True, False)
            If ClsSQL.ErrorDescription <> "" Then
                M_Log.ProcessError("JGetNextValue Module:Principal", 0, ClsSQL.ErrorDescription, mySQL, True)
            Else
                If ClsSQL.ErrorNumber = 0 Then
                    If Not (IsNothing(rsDespesas)) Then
                        ' A MAX aggregate without GROUP BY returns one row, so a single Read is
                        ' enough; HasRows covers an empty reader.
                        rsDespesas.Read()
                        If rsDespesas.HasRows Then
                            JGetNextValue = rsDespesas("TOTAL") + 1
                        Else
                            M_Log.ProcessError("JGetNextValue", 0, mySQL, ClsSQL.ErrorDescription, True)
                        End If
                    End If
                Else
                    ' Reached when cSQL reports a nonzero error number but no description.
                    M_Log.ProcessError("JGetNextValue", 0, mySQL & " -" & ClsSQL.ErrorNumber, ClsSQL.ErrorDescription, True)
                End If
            End If
        Catch myException As Exception
            M_Log.ProcessError("JGetNextValue", 0, myException.Message, myException.ToString, True)
        Finally
            ' Frees the reader and drops ClsSQL, so the next call starts with a new cSQL object.
            ClsSQL.JEndExecuteSQL(rsDespesas)
            ClsSQL = Nothing
        End Try
    End Function
    '-------------------------------------
    '* Grava Endereços dos Outros Campos
    '-------------------------------------
    Public Sub GravaDeParaCcBcc(ByVal myIndicaEndereco As String, ByVal myTipo As Long, ByVal myIdEmail As Long)
        ' Records one address of type myTipo against e-mail myIdEmail in R_CONTACTOSEMAILS, unless
        ' that exact trimmed address and type are already stored, so repeated calls add no
        ' duplicate. A blank address is looked up but never inserted.
        Dim cdb As cSQL = New cSQL
        Try
            cdb.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            Dim tmpr As SqlClient.SqlDataReader
            mySQL = ""
            ' Single quotes are doubled in both the lookup and the insert, so an address
            ' containing an apostrophe compares equal to what is stored.
            mySQL = "select * from r_contactosemails where id_email=" & myIdEmail & " and email='" & Replace(Trim(myIndicaEndereco), "'", "''") & "' and id_tipo=" & myTipo
            tmpr = cdb.JExecuteSQL(mySQL, True, False)
            If Not (IsNothing(tmpr)) Then
                If tmpr.HasRows Then
                    tmpr.Read()
                    ' The matching row is read only to confirm it exists; nothing is written.
                    cdb.SqlCloseConnection()
                Else
                    cdb.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                    mySQL = ""
                    ' Trim makes an address made only of spaces count as blank, so it is skipped.
                    If Trim(myIndicaEndereco) <> "" Then
                        mySQL = "INSERT INTO R_CONTACTOSEMAILS(ID_EMAIL,EMAIL,ID_TIPO) values(" & myIdEmail & ",'" & Replace(Trim(myIndicaEndereco), "'", "''") & "'," & myTipo & ")"
                        cdb.JExecuteSQL(mySQL, True, False)
                        If cdb.ErrorDescription <> "" Then
                            M_Log.ProcessError("GravaDeParaCcBcc Principal", 0, cdb.ErrorDescription, mySQL, True)
                        End If
                    End If
                    cdb.SqlCloseConnection()
                End If
            End If


        Catch myException As Exception
            M_Log.ProcessError("GravaDeParaCcBcc Principal", 0, myException.Message, myException.ToString, True)
        Finally
            cdb = Nothing
        End Try
    End Sub

    '-------------------------------------------------
    '* Grava Tabelas Entidades JENT OU ENT
    '-------------------------------------------------
    Public Function GravarENT_JENT(ByVal Id_Ent As Long, ByVal Nome As String, ByVal Morada As String, ByVal Localidade As String, ByVal cpostal As String, ByVal Telefone1 As String, ByVal Telefone2 As String, ByVal Fax As String, ByVal Contacto As String, ByVal ID_T_ENT As Long, ByVal Email As String, ByVal Extinto As Integer, ByVal observa As String, ByVal Email2 As String, ByVal LocalMorada As String, Optional ByVal NomeTabela As String = "ENT") As Long
        ' Creates or updates an entity row in ENT or J_ENT (NomeTabela in any case) and returns
        ' its ID_ENT; any other table name does nothing and returns 0. IDs below 10000 belong to
        ' ENT and IDs of 10000 or more to J_ENT. An ID in the wrong range, or one not found
        ' exactly once, leaves the row untouched but is still returned. An Id_Ent of 0 or less
        ' creates a new row with the next ID from JGetNextValue and then fills it.
        Dim ctrID_ENT As Long = 0
        Dim Existe_ID As Long
        Dim tabela As String
        Dim cdb As cSQL = New cSQL
        Try
            ctrID_ENT = 0
            cdb.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            Dim buscou As Boolean = False
            tabela = UCase(NomeTabela)
            If tabela = "ENT" Or tabela = "J_ENT" Then
                Existe_ID = Id_Ent
                If Existe_ID > 0 Then
                    ' Range check: for example, Id_Ent 12 with "J_ENT" fails both tests, so no
                    ' lookup or update takes place and 12 is returned.
                    If Existe_ID >= 10000 And tabela = "J_ENT" Then buscou = True
                    If Existe_ID < 10000 And tabela = "ENT" Then buscou = True
                    If buscou Then
                        buscou = False
                        mySQL = ""
                        tmpRS = Nothing
                        mySQL = "SELECT COUNT(*) as CTR FROM " & tabela & " WHERE ID_ENT = " & Existe_ID
                        tmpRS = cdb.JExecuteSQL(mySQL, True, False)
                        If cdb.ErrorDescription <> "" Then
                            M_Log.ProcessError("GravaENT_JENT Module:Principal", 0, cdb.ErrorDescription, mySQL, True)
                        ElseIf Not (IsNothing(tmpRS)) Then
                            tmpRS.Read()
                            If tmpRS.HasRows Then
                                ' Only a count of exactly 1 allows the update; a missing row (0)
                                ' or several matches leave buscou False.
                                If tmpRS("CTR") = 1 Then
                                    buscou = True
                                End If
                            End If
                        End If
                        cdb.JEndExecuteSQL(tmpRS)
                    End If
                Else
                    ' JGetNextValue overwrites the shared mySQL, so the insert statement is built
                    ' afresh after it returns.
                    Existe_ID = JGetNextValue(tabela, "ID_ENT")
                    cdb.SqlCloseConnection()
                    cdb.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                    ' The new row gets blank text columns plus its type and Extinto flag, so the
                    ' update block below has a row to fill. DATAINSERCAO and DATAALTERACAO start
                    ' as empty strings.
                    mySQL = "INSERT INTO " & tabela & " " &
                            "(ID_ENT,NOME,MORADA,LOCALIDADE,CPOSTAL,TELEFONE1,TELEFONE2,FAX,CONTACTO,ID_T_ENT,EMAIL,EXTINTO,OBSERVA,EMAIL2,LOCALMORADA,DATAINSERCAO,DATAALTERACAO) " &
                            "VALUES " &
                            "(" & Existe_ID & ",'','','','','','','',''," & ID_T_ENT & ",''," & Extinto & ",'','','','','')"

                    cdb.JExecuteSQL(mySQL, True, False)
                    If cdb.ErrorDescription <> "" Then
                        M_Log.ProcessError("GravarENT_JENT Principal", 0, cdb.ErrorDescription, mySQL, True)
                    End If
                    cdb.SqlCloseConnection()
                    ' Set whether or not the insert logged an error, so the update block runs for
                    ' the new ID.
                    buscou = True
                End If
                If buscou And Existe_ID > 0 Then
                    'SE FOR UMA ENTIDADE NOVA GRAVA TUDO
                    mySQL = ""
                    cdb.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                    mySQL = "SELECT * FROM " & tabela & " WHERE ID_ENT = " & Existe_ID
                    ' Each call passes the same row query with one column name and its trimmed
                    ' value, so the fields are written one at a time; numbers are passed as text
                    ' through CStr.
                    cdb.JExecuteSQL(mySQL, tabela, "NOME", Trim(Nome))
                    cdb.JExecuteSQL(mySQL, tabela, "MORADA", Trim(Morada))
                    cdb.JExecuteSQL(mySQL, tabela, "LOCALIDADE", Trim(Localidade))
                    cdb.JExecuteSQL(mySQL, tabela, "CPOSTAL", Trim(cpostal))
                    cdb.JExecuteSQL(mySQL, tabela, "TELEFONE1", Trim(Telefone1))
                    cdb.JExecuteSQL(mySQL, tabela, "TELEFONE2", Trim(Telefone2))
                    cdb.JExecuteSQL(mySQL, tabela, "FAX", Trim(Fax))
                    cdb.JExecuteSQL(mySQL, tabela, "CONTACTO", Trim(Contacto))
                    cdb.JExecuteSQL(mySQL, tabela, "EMAIL", Trim(Email))
                    cdb.JExecuteSQL(mySQL, tabela, "OBSERVA", Trim(observa))
                    cdb.JExecuteSQL(mySQL, tabela, "EMAIL2", Trim(Email2))
                    cdb.JExecuteSQL(mySQL, tabela, "LOCALMORADA", Trim(LocalMorada))
                    cdb.JExecuteSQL(mySQL, tabela, "ID_T_ENT", CStr(ID_T_ENT))
                    cdb.JExecuteSQL(mySQL, tabela, "EXTINTO", CStr(Extinto))
                    ' The insertion date is written only when Id_Ent is exactly 0, in yyyy-MM-dd
                    ' form. The change date below is written on every save.
                    If Id_Ent = 0 Then
                        cdb.JExecuteSQL(mySQL, tabela, "DATAINSERCAO", Trim(Format(Now, "yyyy-MM-dd")))
                    End If
                    cdb.JExecuteSQL(mySQL, tabela, "DATAALTERACAO", Trim(Format(Now, "yyyy-MM-dd")))

                    cdb.SqlCloseConnection()
                End If
                ' Set whenever the table name is valid, even when no update took place, so callers
                ' get the looked-up or new ID back.
                ctrID_ENT = Existe_ID
            End If

        Catch myException As Exception
            M_Log.ProcessError("GravarENT_JENT Principal", 0, myException.Message, myException.ToString, True)

        Finally
            ' Closes the connection on every exit path and clears the shared tmpRS.
            cdb.SqlCloseConnection()
            tmpRS = Nothing
            cdb = Nothing
        End Try
        Return ctrID_ENT
    End Function

    ''' <summary>
    ''' Sorts ListArray in place between lLowerPoint and lUpperPoint inclusive; lCompareType is
    ''' passed on to StrComp as its compare mode. Ranges spanning more than 60 positions are
    ''' partitioned, and smaller ones go straight to InsertSortStrings.
    ''' </summary>
    Public Sub QuickSortStrings(ListArray() As String, ByVal lLowerPoint As Long, ByVal lUpperPoint As Long, ByVal lOrder As Long, ByVal lCompareType As Long)
        'QuickSortStrings (InsertSort)
        'purpose: Sorts a String Array
        'inputs: ListArray()            Array to be sorted
        '        lLowerPoint            sort from point (0 for start)
        '        lUpperPoint            to point (Ubound(ListArray) for end)
        '        lOrder                 1=ascending or -1=descending

        '=== Local Variables.
        Dim lPartitionPoint As Long

        '--check if it's worth using QuickSort...
        If (lUpperPoint - lLowerPoint) > 60 Then
            ' Each pass partitions the range, recurses only into the smaller side, then narrows
            ' the range to the larger side and loops; this keeps the recursion depth near log2 of
            ' the length. The threshold is checked only on entry, so this loop keeps partitioning
            ' the larger side down to single elements.
            Do While lLowerPoint < lUpperPoint
                '======================================================
                '=== Partion and Sort using QuickSort.
                '======================================================
                lPartitionPoint = QuickSortStringsPartition(ListArray, lLowerPoint, lUpperPoint _
                                                            , lOrder, lCompareType)
                '--recursion...
                If (lPartitionPoint - lLowerPoint) <= (lUpperPoint - lPartitionPoint) Then
                    '--sort lower half first...
                    Call QuickSortStrings(ListArray, lLowerPoint, lPartitionPoint - 1 _
                                          , lOrder, lCompareType)
                    ' The partition point is left out of both sides, so the position returned by
                    ' QuickSortStringsPartition is treated as final.
                    lLowerPoint = lPartitionPoint + 1
                Else
                    '--sort upper half first...
                    Call QuickSortStrings(ListArray, lPartitionPoint + 1, lUpperPoint _
                                          , lOrder, lCompareType)
                    lUpperPoint = lPartitionPoint - 1
                End If
            Loop
        Else
            '======================================================
            '=== Use InsertSort for smaller arrays.
            '======================================================

            Call InsertSortStrings(ListArray, lLowerPoint, lUpperPoint _
                                   , lOrder, lCompareType)

        End If

    End Sub

    ''' <summary>
    ''' Insertion sort over lMin to lMax inclusive; lOrder 1 gives ascending order and -1 gives
    ''' descending order.
    ''' </summary>
    Public Sub InsertSortStrings(ListArray() As String, ByVal lMin As Long, ByVal lMax As Long, ByVal lOrder As Long, ByVal lCompareType As Long)
        '--sorts an array using the InsertSort algorithm.
        '--used by QuickSortStrings when partial arrays are less than 60
        Dim less As Long
        Dim more As Long
        Dim tempValue As String
        Dim j As Long


        ' Each element from lMin + 1 onward is lifted into tempValue and slid left over the
        ' already sorted prefix.
        For more = lMin + 1 To lMax
            tempValue = ListArray(more)
            less = more - 1
            For j = less To lMin Step -1
                ' Shifts only while StrComp equals lOrder: for ascending order while the left
                ' neighbour is greater, for descending while it is smaller. Equal strings give 0
                ' and stop the scan, so equal items keep their order. Example, ascending
                ' ["b","c","a"]: "a" moves past "c", then past "b", giving ["a","b","c"].
                If lOrder <> StrComp(ListArray(j), tempValue, lCompareType) Then Exit For
                ListArray(j + 1) = ListArray(j)  'MOVE UP
            Next j
            ' When the scan finishes without Exit For, j ends at lMin - 1, so the value lands at
            ' lMin.
            ListArray(j + 1) = tempValue
        Next more

    End Sub

End Module
