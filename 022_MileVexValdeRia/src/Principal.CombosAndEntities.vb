' Fills Windows Forms combo boxes with folders, tasks, processes and acts read from SQL Server,
' and writes email-address rows and entity rows. Each routine builds its SQL text in the shared
' mySQL variable and runs it through a new cSQL object set up from the same PP connection
' settings. Failures are logged through ValdeRiaLog.ProcessError, from ErrorDescription or from a
' caught exception, and are not raised to the caller. The reader or connection is released in
' Finally. Combo entries are ValueDescriptionPair items whose value is the row identifier, and the
' loaders put a leading prompt or create entry with value 0. GravarENT_JENT calls JGetNextValue to
' choose the id of a new row, inserts it with empty fields, and then writes the fields one column
' at a time.
Imports MileVex.ValdeRia.Funcoes
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports MileVex.JPM.Objects

Partial Public Module Principal

    ''' <summary>
    ''' Carrega todas as pastas existentes no Juridico
    ''' </summary>
    ''' <param name="myCmb">Combo Box a preencher</param>
    ''' <param name="myIdCliente">Identificador do Cliente</param>
    Function CarregaPastas(ByRef myCmb As System.Windows.Forms.ComboBox, ByVal myIdCliente As Integer, Optional OrdenaNome As Boolean = False, _
                           Optional OrdenaNumero As Boolean = False, Optional eHistoric As Boolean = False) As Boolean

        ' Each loader creates its own cSQL, so no connection state carries over between calls. The
        ' object is set to Nothing in Finally.
        Dim ClsSQL As cSQL = New cSQL
        Dim Dr As SqlClient.SqlDataReader = Nothing
        Dim TotalRegistos As Integer

        ' The result stays False unless at least one row is read. An empty folder list and a
        ' failed query both return False and leave the combo empty.
        CarregaPastas = False

        'limpa combo box
        myCmb.Items.Clear()

        ' TotalRegistos counts the rows read so that the prompt entry goes in only before the
        ' first row. No prompt appears when the client has no folders.
        TotalRegistos = 0

        Try
            Dim defGerais106 As Boolean
            ' The server setting picks one of two queries. When DefGerais_Server_106 is True, the
            ' client filter sits in the join condition and no block check is made. Otherwise the
            ' client filter is in WHERE, and a folder is kept only if ID_BLOQUE is 0 or matches a
            ' BLOQUEIO row whose TIPO is R, RW or RWD.
            defGerais106 = DefGerais_Server_106()

            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

            If defGerais106 Then
                mySQL = "Select PASTAS.NUMERO As PASTAS_NUMERO, DES, PASTAS.ID_PASTA  As PASTAS_IDPASTA " &
                                    "FROM PASTAS With (NOLOCK) " &
                                    " INNER JOIN CLIENTES On PASTAS.ID_CLIENTE=CLIENTES.ID_CLIENTE " &
                                    " And (PASTAS.ID_CLIENTE = " & myIdCliente & ")"
                ' With eHistoric False, folders whose ID_PASTA appears in HISTORIC are left out.
                ' The ID_PASTA>0 filter also drops NULLs from the subquery, and that matters
                ' because NOT IN against a list holding a NULL matches no rows at all.
                If eHistoric = False Then
                    mySQL &= " And PASTAS.ID_PASTA Not In (Select ID_PASTA FROM HISTORIC WHERE ID_PASTA>0)"
                End If

            Else
                mySQL = "SELECT PASTAS.NUMERO as PASTAS_NUMERO, DES, PASTAS.ID_PASTA  AS PASTAS_IDPASTA " &
                                    "FROM PASTAS WITH (NOLOCK) " &
                                    " INNER JOIN CLIENTES ON PASTAS.ID_CLIENTE=CLIENTES.ID_CLIENTE " &
                                    " WHERE (PASTAS.ID_CLIENTE = " & myIdCliente & ")" &
                                    " AND (PASTAS.ID_BLOQUE=0 OR PASTAS.ID_BLOQUE in (select bloqueio.id_bloque from bloqueio where BLOQUEIO.TIPO IN ('R','RW','RWD') )  ) " &
                                    " "
                If eHistoric = False Then
                    mySQL &= " AND PASTAS.ID_PASTA NOT IN (SELECT ID_PASTA FROM HISTORIC WHERE ID_PASTA>0)"
                End If
            End If

            Dr = ClsSQL.JExecuteSQL(mySQL, True, False)

            ' A non-empty ErrorDescription marks a failed query. The SQL text is logged, the combo
            ' stays cleared and the function returns False.
            If ClsSQL.ErrorDescription <> "" Then
                'se aconteceu erro...
                ValdeRiaLog.ProcessError("CarregaPastas Module:Principal", 0, ClsSQL.ErrorDescription, mySQL, True, Trim(GetLoginUtilizador))
            Else
                If Not IsNothing(Dr) Then
                    While Dr.Read()
                        If Dr.HasRows Then
                            TotalRegistos += 1
                            ' The prompt is added just before the first data row, so it sits at
                            ' index 0 ahead of every folder.
                            If TotalRegistos = 1 Then
                                myStr = "< Seleccionar Pasta >"
                                myCmb.Items.Add(New ValueDescriptionPair(0, myStr))
                            End If
                            CarregaPastas = True
                            myStr = ""
                            ' OrdenaNome changes only the label text and not the row order. For
                            ' DES "Contrato" and NUMERO "0123" the label is "Contrato - 0123" when
                            ' it is True and "0123 - Contrato" otherwise.
                            If OrdenaNome = True Then
                                myStr = Trim(Dr.Item("DES")) & " - " & Trim(Dr.Item("PASTAS_NUMERO"))
                            Else
                                myStr = Trim(Dr.Item("PASTAS_NUMERO")) & " - " & Trim(Dr.Item("DES"))
                            End If
                            ' The folder id is stored as the pair's value, so callers read the
                            ' selected folder from the item and not from the label.
                            myCmb.Items.Add(New ValueDescriptionPair(Dr.Item("PASTAS_IDPASTA"), myStr))
                        End If
                    End While
                End If
            End If

        Catch ex As Exception
            ValdeRiaLog.ProcessError("CarregaPastas Principal", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        Finally
            ' This runs in Finally, so the reader is handed back after success, a failed query or
            ' an exception alike.
            ClsSQL.JEndExecuteSQL(Dr)
            ClsSQL = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Carrega todas as tarefas existentes no Juridico
    ''' </summary>
    ''' <param name="myCmb">Combo Box a preencher</param>
    ''' <param name="myIdPasta">Identificador da Pasta</param>
    Function CarregaTarefas(ByRef myCmb As System.Windows.Forms.ComboBox, ByVal myIdPasta As Integer, OrderBy As Integer) As Boolean

        Dim ClsSQL As cSQL = New cSQL
        ' TempFiTarefa starts True. A folder with no tasks therefore still returns True, with only
        ' the create entry in the combo.
        Dim TempFiTarefa As Boolean = True

        'limpa combo box
        myCmb.Items.Clear()
        Dim Dr As SqlClient.SqlDataReader = Nothing

        Try

            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            ' DISTINCT collapses a DET row that is linked to the same folder through several
            ' TAREFAS rows into one entry. Entries are sorted by DET.DES.
            mySQL = "SELECT DISTINCT DET.DES AS DET_DES, DET.ID_DET AS DET_IDDET, DET.T1DATAHORA,DET.T2DATAHORA,DET.T3DATAHORA,DET.T4DATAHORA " &
                            " FROM DET " &
                            " INNER JOIN TAREFAS ON DET.ID_DET =TAREFAS.ID_DET " &
                            " INNER JOIN PASTAS ON TAREFAS.ID_PASTA=PASTAS.ID_PASTA " &
                            " WHERE (PASTAS.ID_PASTA=" & myIdPasta & ") ORDER BY DET.DES"

            Dr = ClsSQL.JExecuteSQL(mySQL, True, False)

            If ClsSQL.ErrorDescription <> "" Then
                'se aconteceu erro...
                ValdeRiaLog.ProcessError("CarregaTarefas Module:Principal", 0, ClsSQL.ErrorDescription, mySQL, True, Trim(GetLoginUtilizador))
                ' A failed query adds no entries at all, not even the create entry.
                TempFiTarefa = False
            Else

                If Not IsNothing(Dr) Then
                    ' The create entry is added before any row is read, so it is present even when
                    ' the folder has no tasks. Its value is the string "0", while the folder
                    ' prompt uses the integer 0.
                    myCmb.Items.Add(New ValueDescriptionPair("0", "---- Criar Tarefa ----"))
                    Dim Aa As String
                    Dim Mm As String
                    Dim Dd As String
                    TempFiTarefa = True
                    While Dr.Read()
                        If Dr.HasRows Then
                            ' The wait cursor is set inside the loop. It is reset after the loop
                            ' and again in Finally, so an exception in the middle of the loop does
                            ' not leave it showing.
                            Windows.Forms.Cursor.Current = Cursors.WaitCursor
                            myStr = ""
                            ' Each T?DATAHORA value is split with Mid into characters 1–4, 5–6 and
                            ' 7–8 joined by hyphens, so "abcdefgh…" becomes "abcd-ef-gh". A
                            ' shorter value gives shorter pieces, and an empty value gives "--".
                            Aa = Mid(Dr.Item("T4DATAHORA"), 1, 4) + "-" + Mid(Dr.Item("T4DATAHORA"), 5, 2) + "-" + Mid(Dr.Item("T4DATAHORA"), 7, 2)
                            Mm = Mid(Dr.Item("T3DATAHORA"), 1, 4) + "-" + Mid(Dr.Item("T3DATAHORA"), 5, 2) + "-" + Mid(Dr.Item("T3DATAHORA"), 7, 2)
                            Dd = Mid(Dr.Item("T2DATAHORA"), 1, 4) + "-" + Mid(Dr.Item("T2DATAHORA"), 5, 2) + "-" + Mid(Dr.Item("T2DATAHORA"), 7, 2)
                            Dim myDEt As String = Mid(Dr.Item("T1DATAHORA"), 1, 4) + "-" + Mid(Dr.Item("T1DATAHORA"), 5, 2) + "-" + Mid(Dr.Item("T1DATAHORA"), 7, 2)

                            ' The label is the Cifrar result of DES followed by the four values in
                            ' the order T1, T2, T3, T4. Aa holds T4, Mm holds T3 and Dd holds T2.
                            myStr = M_Cifrar.Cifrar(Dr.Item("DET_DES"), False) & "     (" & myDEt & "; " & Dd & "; " & Mm & "; " & Aa & ")"

                            ' The DET id is the item value, so selecting an entry yields the
                            ' ID_DET of that DET row.
                            myCmb.Items.Add(New ValueDescriptionPair(Dr.Item("DET_IDDET"), myStr))
                        End If
                    End While
                    Windows.Forms.Cursor.Current = Cursors.Default
                End If
            End If
        Catch ex As Exception
            ValdeRiaLog.ProcessError("CarregaTarefas Principal", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
            ' An exception after some rows were added leaves those entries in the combo but still
            ' returns False.
            TempFiTarefa = False
        Finally
            ClsSQL.JEndExecuteSQL(Dr)
            ClsSQL = Nothing
            Windows.Forms.Cursor.Current = Cursors.Default
        End Try

        ' TempFiTarefa is set to False on query errors and exceptions, so this returns False when
        ' loading fails.
        Return TempFiTarefa

    End Function

    ''' <summary>
    ''' Loads the processes of one folder into the combo in the same way as CarregaPastas. A prompt
    ''' comes first, each value is PROC_IDPROC, OrdenaNome swaps the parts of the label, and the
    ''' result is False unless a row is read.
    ''' </summary>
    Function CarregaProcessos(ByRef myCmb As System.Windows.Forms.ComboBox, ByVal myIdPasta As Integer, _
                              Optional OrdenaNome As Boolean = False, Optional OrdenaNumero As Boolean = False, Optional eHistoric As Boolean = False) As Boolean

        Dim ClsSQL As cSQL = New cSQL
        Dim Dr As SqlClient.SqlDataReader = Nothing
        Dim TotalRegistos As Integer

        CarregaProcessos = False

        'limpa combo box
        myCmb.Items.Clear()
        TotalRegistos = 0
        Try

            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            ' PROC is bracketed because it is a reserved word in SQL Server. Processes are
            ' filtered only by folder, with no join and no block check.
            mySQL = "SELECT DISTINCT [PROC].ID_PROC AS PROC_IDPROC, NUMERO, DES FROM [PROC] WITH (NOLOCK)" &
                    " WHERE ([PROC].ID_PASTA=" & myIdPasta & ")"
            ' With eHistoric False, processes listed in HISTORIC are left out. As with folders,
            ' ID_PROC>0 also keeps NULLs out of the NOT IN list.
            If eHistoric = False Then
                mySQL &= " AND [PROC].ID_PROC NOT IN (SELECT ID_PROC FROM HISTORIC WHERE ID_PROC>0)"
            End If

            Dr = ClsSQL.JExecuteSQL(mySQL, True, False)

            If ClsSQL.ErrorDescription <> "" Then
                'se aconteceu erro...
                ValdeRiaLog.ProcessError("CarregaProcessos Module:Principal", 0, ClsSQL.ErrorDescription, mySQL, True, Trim(GetLoginUtilizador))
            Else

                If Not IsNothing(Dr) Then
                    While Dr.Read()
                        If Dr.HasRows Then
                            TotalRegistos += 1
                            If TotalRegistos = 1 Then
                                myStr = "< Seleccionar Processo >"
                                myCmb.Items.Add(New ValueDescriptionPair(0, myStr))
                            End If
                            myStr = ""

                            ' Setting the result inside the loop means it turns True only once a
                            ' process row has actually been read.
                            CarregaProcessos = True
                            If OrdenaNome = True Then
                                myStr = Trim(Dr.Item("DES")) & " - " & Trim(Dr.Item("NUMERO"))
                            Else
                                myStr = Trim(Dr.Item("NUMERO")) & " - " & Trim(Dr.Item("DES"))
                            End If
                            myCmb.Items.Add(New ValueDescriptionPair(Dr.Item("PROC_IDPROC"), myStr))
                        End If
                    End While
                End If

            End If

        Catch ex As Exception
            ValdeRiaLog.ProcessError("CarregaProcessos Principal", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        Finally
            ' The reader is released here whatever path the function took.
            ClsSQL.JEndExecuteSQL(Dr)
            ClsSQL = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Carrega todos os Actos existentes no Juridico
    ''' </summary>
    ''' <param name="myCmb">Combo Box a preencher</param>
    Function CarregaActos(ByRef myCmb As System.Windows.Forms.ComboBox, ByVal myIdProc As Integer, OrderBy As Integer) As Boolean

        ' Acts are loaded like tasks, through DET rows joined to ACTOS and [PROC] for one process
        ' id, with the same date formatting for the label.
        Dim ClsSQL As cSQL = New cSQL
        Dim Dr As SqlClient.SqlDataReader = Nothing

        ' The result stays False only if the query fails or no reader comes back.
        CarregaActos = False
        'limpa combo box
        myCmb.Items.Clear()

        Try
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            mySQL = "SELECT DISTINCT DET.DES AS DET_DES, DET.ID_DET AS DET_IDDET, DET.T1DATAHORA,DET.T2DATAHORA,DET.T3DATAHORA,DET.T4DATAHORA  " &
                " FROM DET " &
                " INNER JOIN ACTOS ON DET.ID_DET=ACTOS.ID_DET " &
                " INNER JOIN [PROC] ON ACTOS.ID_PROC=[PROC].ID_PROC " &
                " WHERE ([PROC].ID_PROC=" & myIdProc & ") ORDER BY DET.DES"

            Dr = ClsSQL.JExecuteSQL(mySQL, True, False)

            If ClsSQL.ErrorDescription <> "" Then
                'se aconteceu erro...
                ValdeRiaLog.ProcessError("CarregaActos Module:Principal", 0, ClsSQL.ErrorDescription, mySQL, True, Trim(GetLoginUtilizador))
            Else

                If Not IsNothing(Dr) Then
                    ' The create entry goes in first with string value "0", even when the process
                    ' has no acts.
                    myCmb.Items.Add(New ValueDescriptionPair("0", "---- Criar Acto Processual ----"))

                    ' The result is set True before any row is read, so a process with no acts
                    ' still returns True.
                    CarregaActos = True
                    Dim Aa As String
                    Dim Mm As String
                    Dim Dd As String

                    While Dr.Read()
                        If Dr.HasRows Then
                            Windows.Forms.Cursor.Current = Cursors.WaitCursor
                            myStr = ""
                            Aa = Mid(Dr.Item("T4DATAHORA"), 1, 4) + "-" + Mid(Dr.Item("T4DATAHORA"), 5, 2) + "-" + Mid(Dr.Item("T4DATAHORA"), 7, 2)
                            Mm = Mid(Dr.Item("T3DATAHORA"), 1, 4) + "-" + Mid(Dr.Item("T3DATAHORA"), 5, 2) + "-" + Mid(Dr.Item("T3DATAHORA"), 7, 2)
                            Dd = Mid(Dr.Item("T2DATAHORA"), 1, 4) + "-" + Mid(Dr.Item("T2DATAHORA"), 5, 2) + "-" + Mid(Dr.Item("T2DATAHORA"), 7, 2)
                            Dim myDEt As String = Mid(Dr.Item("T1DATAHORA"), 1, 4) + "-" + Mid(Dr.Item("T1DATAHORA"), 5, 2) + "-" + Mid(Dr.Item("T1DATAHORA"), 7, 2)


                            ' The label has the same layout as in CarregaTarefas: the Cifrar
                            ' result of DES, then T1, T2, T3 and T4 in brackets.
                            myStr = M_Cifrar.Cifrar(Dr.Item("DET_DES"), False) & "     (" & myDEt & "; " & Dd & "; " & Mm & "; " & Aa & ")"
                            myCmb.Items.Add(New ValueDescriptionPair(Dr.Item("DET_IDDET"), myStr))
                        End If
                    End While
                    Windows.Forms.Cursor.Current = Cursors.Default
                End If
            End If

        Catch ex As Exception
            ValdeRiaLog.ProcessError("CarregaActos Principal", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        Finally
            ClsSQL.JEndExecuteSQL(Dr)
            ClsSQL = Nothing
            ' The default cursor is restored in Finally as well, so an exception while the rows
            ' are read does not leave the wait cursor showing.
            Windows.Forms.Cursor.Current = Cursors.Default
        End Try

    End Function


    ''' <summary>
    ''' Ordena Combox Pasta por Nome, Numero , etc..
    ''' </summary>
    ''' <param name="myCmb">Combo Box a preencher</param>
    Public Sub OrdenaCombos(ByRef myCmb As System.Windows.Forms.ComboBox)
        'limpa combo box
        myCmb.Items.Clear()

        ' The values are the strings "0" and "1", in the order by name, then by number.
        myCmb.Items.Add(New ValueDescriptionPair("0", "Por Nome"))
        myCmb.Items.Add(New ValueDescriptionPair("1", "Por Número"))
        ' Index 1 makes "Por Número" the default choice each time the combo is refilled.
        myCmb.SelectedIndex = 1
    End Sub


    ''' <summary>
    ''' Obtem o maior ID de uma Tabela  para inserir de novo registo na mesma
    ''' </summary>
    ''' <param name="TabName">Nome da Tabela de Base de Dados</param>
    ''' <param name="TabField">Nome do Campo da Tabela </param>
    Public Function JGetNextValue(ByVal TabName As String, ByVal TabField As String) As Long
        'inicializa funcao
        Dim Dr As SqlClient.SqlDataReader = Nothing

        ' This assigns a ClsSQL that is not declared in this function. The other routines use a
        ' local Dim, and this one does not.
        ClsSQL = New cSQL

        mySQL = ""
        ' The result is 0 whenever the lookup fails or throws, so 0 means that no id was obtained.
        JGetNextValue = 0

        'abre ligacao á base de dados
        ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

        Try
            ' COALESCE turns the MAX over an empty table into 0, so the first id is 1. If the
            ' highest value is 41, the function returns 42. TabName and TabField go into the SQL
            ' text as written.
            mySQL = "SELECT COALESCE(MAX(" & TabField & "),0) as TOTAL FROM " & TabName
            Dr = ClsSQL.JExecuteSQL(mySQL, True, False)

            If ClsSQL.ErrorDescription <> "" Then
                'se aconteceu erro...
                ValdeRiaLog.ProcessError("JGetNextValue Module:Principal", 0, ClsSQL.ErrorDescription, mySQL, True, Trim(GetLoginUtilizador))
            Else
                ' Both ErrorDescription and ErrorNumber are checked. A non-zero number with an
                ' empty description is logged with the number appended to the SQL text.
                If ClsSQL.ErrorNumber = 0 Then

                    If Not IsNothing(Dr) Then
                        ' An aggregate without GROUP BY returns exactly one row, so a single Read
                        ' reaches the MAX value.
                        Dr.Read()
                        If Dr.HasRows Then
                            JGetNextValue = Dr.Item("TOTAL") + 1
                        Else
                            'Se aconteceu erro no Select
                            Call ValdeRiaLog.ProcessError("JGetNextValue", 0, mySQL, ClsSQL.ErrorDescription, True, Trim(GetLoginUtilizador))
                        End If
                    End If
                Else
                    'Se aconteceu erro no Select
                    Call ValdeRiaLog.ProcessError("JGetNextValue", 0, mySQL & " -" & ClsSQL.ErrorNumber, ClsSQL.ErrorDescription, True, Trim(GetLoginUtilizador))
                End If
            End If

        Catch ex As Exception
            ' Exceptions here are logged with an empty user name, unlike the other routines, which
            ' pass GetLoginUtilizador.
            ValdeRiaLog.ProcessError("JGetNextValue", 0, ex.Message, ex.ToString(), True, "")
        Finally
            ClsSQL.JEndExecuteSQL(Dr)
            ClsSQL = Nothing
        End Try
    End Function


    ''' <summary>
    ''' Grava Endereços de Email Partilhados por Log de outlok do advogado
    ''' </summary>
    ''' <param name="myIndicaEndereco">Endereço de Email a Gravar</param>
    ''' <param name="myTipo">Tipo de Endereço(1 De; 2 Para, 3 CC; 4 BCC)</param>
    ''' <param name="myIdEmail">Identificador do Email</param>
    Public Sub GravaDeParaCcBcc(myIndicaEndereco As String, myTipo As Long, myIdEmail As Long)
        Dim ClsSQL As New cSQL
        Dim dr As SqlDataReader
        Try
            'para ENDEREÇO
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            mySQL = ""
            ' Apostrophes are doubled so that an address such as o'neil stays inside the SQL
            ' string literal. The lookup matches the email id, the trimmed address and the type
            ' together.
            mySQL = "select * from r_contactosemails where id_email=" & myIdEmail & " and email='" & Replace(Trim(myIndicaEndereco), "'", "''") & "' and id_tipo=" & myTipo
            dr = ClsSQL.JExecuteSQL(mySQL, True, False)

            If Not IsNothing(dr) Then
                ' If a row already matches, nothing is written. The same address can be stored
                ' once for each email and type, so it may appear as both To and CC.
                If dr.HasRows Then
                    dr.Read()
                    ClsSQL.SqlCloseConnection()
                Else
                    'insere 
                    ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                    mySQL = ""
                    ' An empty address skips the insert but still reaches the connection close
                    ' below.
                    If myIndicaEndereco <> "" Then
                        ' The insert uses the same trimmed address with doubled quotes as the
                        ' lookup, so the next lookup with the same arguments finds this row.
                        mySQL = "INSERT INTO R_CONTACTOSEMAILS(ID_EMAIL,EMAIL,ID_TIPO) values(" & myIdEmail & ",'" & Replace(Trim(myIndicaEndereco), "'", "''") & "'," & myTipo & ")"
                        ClsSQL.JExecuteSQL(mySQL, True, False)
                        If ClsSQL.ErrorDescription <> "" Then
                            'se aconteceu erro...
                            ValdeRiaLog.ProcessError("GravaDeParaCcBcc Principal", 0, ClsSQL.ErrorDescription, mySQL, True, Trim(GetLoginUtilizador))
                        End If
                    End If
                    ClsSQL.SqlCloseConnection()
                End If
            End If
        Catch ex As Exception
            ' Exceptions are logged and not rethrown, so the caller gets no sign that the write
            ' failed.
            ValdeRiaLog.ProcessError("GravaDeParaCcBcc Principal", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        Finally
            ClsSQL = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Função que insere/actualiza a função de Ent_Ent Frontoffice para Jurimail
    ''' </summary>
    ''' <param name="Id_Ent">é 0 quando é para inserir registo</param>
    Function GravarENT_JENT(ByVal Id_Ent As Long, ByVal Nome As String, ByVal Morada As String, _
           ByVal Localidade As String, ByVal cpostal As String, ByVal Telefone1 As String, ByVal Telefone2 As String, _
           ByVal Fax As String, ByVal Contacto As String, ByVal ID_T_ENT As Long, ByVal Email As String, ByVal Extinto As Integer, ByVal observa As String, ByVal Email2 As String, ByVal LocalMorada As String, Optional NomeTabela As String = "ENT") As Long

        Dim ClsSQL As cSQL = New cSQL
        Dim dr As SqlClient.SqlDataReader
        Dim myId As Long
        Dim ExisteId As Boolean
        Dim existe As Boolean
        Dim NomeTab As String
        Try
            ' The result starts at 0 and is replaced only when the table name is ENT or J_ENT.
            GravarENT_JENT = 0

            'GRAVA EXTERNO
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            existe = False
            ' The name is upper-cased, so "ent" and "j_ent" are accepted. Any other name skips all
            ' work and returns 0.
            NomeTab = UCase(NomeTabela)
            If (NomeTab = "ENT" Or NomeTab = "J_ENT") Then
                myId = Id_Ent
                If myId > 0 Then 'se obter IdEnt existente tem que confirmar que é actualização
                    ' J_ENT ids are 10000 and above, and ENT ids are below 10000. A positive id
                    ' outside its table's range leaves ExisteId False, so nothing is written. For
                    ' example, Id_Ent 12 with J_ENT returns 12 without touching the database.
                    If myId >= 10000 And NomeTab = "J_ENT" Then
                        ExisteId = True
                    ElseIf myId < 10000 And NomeTab = "ENT" Then
                        ExisteId = True
                    End If

                    If ExisteId = True Then
                        ' ExisteId is reset here, so only a count of exactly 1 confirms the
                        ' update. A missing row or a failed count leaves it False.
                        ExisteId = False
                        'verificar se o IdEnt existe
                        mySQL = ""
                        dr = Nothing
                        mySQL = "SELECT COUNT(*) as CTR FROM " & NomeTab & " WHERE ID_ENT = " & myId
                        dr = ClsSQL.JExecuteSQL(mySQL, True, False)

                        If ClsSQL.ErrorDescription <> "" Then
                            'se aconteceu erro...
                            ValdeRiaLog.ProcessError("GravaENT_JENT Module:Principal", 0, ClsSQL.ErrorDescription, mySQL, True, Trim(GetLoginUtilizador))
                        Else
                            If Not IsNothing(dr) Then
                                dr.Read()
                                If dr.HasRows Then
                                    If dr.Item("CTR") = 1 Then
                                        '...é actualização
                                        ExisteId = True
                                    End If
                                End If
                            End If
                        End If
                        ' The count reader is handed back before the update path opens the
                        ' connection again.
                        ClsSQL.JEndExecuteSQL(dr)

                    End If
                Else
                    ' JGetNextValue works through its own ClsSQL, not this function's local one.
                    ' This connection is therefore closed and reopened before the insert.
                    myId = JGetNextValue(NomeTab, "ID_ENT")
                    ClsSQL.SqlCloseConnection()
                    ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

                    ' The new row is inserted with empty text fields and only ID_T_ENT and EXTINTO
                    ' set. The real values, including both date columns, are written by the
                    ' per-column calls below.
                    mySQL = "INSERT INTO " & NomeTab & _
                        " (ID_ENT,NOME,MORADA,LOCALIDADE,CPOSTAL,TELEFONE1,TELEFONE2,FAX,CONTACTO,ID_T_ENT,EMAIL,EXTINTO,OBSERVA,EMAIL2,LOCALMORADA,DATAINSERCAO,DATAALTERACAO)" & _
                        " VALUES (" & myId & ",'','','','','','','',''," & ID_T_ENT & ",'',"  & Extinto & ",'','','','','')"

                    ClsSQL.JExecuteSQL(mySQL, True, False)
                    If ClsSQL.ErrorDescription <> "" Then
                        'se aconteceu erro...
                        ValdeRiaLog.ProcessError("GravarENT_JENT Principal", 0, ClsSQL.ErrorDescription, mySQL, True, Trim(GetLoginUtilizador))
                        ' On a failed insert myId becomes 0. That skips the column writes and
                        ' makes the function return 0.
                        myId = 0
                    End If
                    ClsSQL.SqlCloseConnection()
                    ' The fresh row is marked as existing, so the update block below fills its
                    ' fields.
                    ExisteId = True
                End If

                ' Both insert and update reach this point. A row is written only when it was
                ' confirmed or freshly inserted and has a positive id.
                If ExisteId And myId > 0 Then
                    mySQL = ""
                    ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

                    mySQL = "SELECT * FROM " & NomeTab & " WHERE ID_ENT = " & myId
                    ' Each field is sent in its own call, together with the query that selects
                    ' this row, the table name and the column name. Text values are trimmed, and
                    ' the numeric values are converted with CStr.
                    ClsSQL.JExecuteSQL(mySQL, NomeTab, "NOME", Trim(Nome))
                    ClsSQL.JExecuteSQL(mySQL, NomeTab, "MORADA", Trim(Morada))
                    ClsSQL.JExecuteSQL(mySQL, NomeTab, "LOCALIDADE", Trim(Localidade))
                    ClsSQL.JExecuteSQL(mySQL, NomeTab, "CPOSTAL", Trim(cpostal))
                    ClsSQL.JExecuteSQL(mySQL, NomeTab, "TELEFONE1", Trim(Telefone1))
                    ClsSQL.JExecuteSQL(mySQL, NomeTab, "TELEFONE2", Trim(Telefone2))
                    ClsSQL.JExecuteSQL(mySQL, NomeTab, "FAX", Trim(Fax))
                    ClsSQL.JExecuteSQL(mySQL, NomeTab, "CONTACTO", Trim(Contacto))
                    ClsSQL.JExecuteSQL(mySQL, NomeTab, "EMAIL", Trim(Email))
                    ClsSQL.JExecuteSQL(mySQL, NomeTab, "OBSERVA", Trim(observa))
                    ClsSQL.JExecuteSQL(mySQL, NomeTab, "EMAIL2", Trim(Email2))
                    ClsSQL.JExecuteSQL(mySQL, NomeTab, "LOCALMORADA", Trim(LocalMorada))
                    ClsSQL.JExecuteSQL(mySQL, NomeTab, "ID_T_ENT", CStr(ID_T_ENT))
                    ClsSQL.JExecuteSQL(mySQL, NomeTab, "EXTINTO", CStr(Extinto))
                    ' DATAINSERCAO is written only when the call came in with Id_Ent 0, that is,
                    ' for a new row. An update keeps the stored insertion date.
                    If Id_Ent = 0 Then
                        ClsSQL.JExecuteSQL(mySQL, NomeTab, "DATAINSERCAO", Trim(Format(Now, "yyyy-MM-dd")))
                    End If
                    ' DATAALTERACAO is written on every insert and update, formatted yyyy-MM-dd
                    ' like DATAINSERCAO.
                    ClsSQL.JExecuteSQL(mySQL, NomeTab, "DATAALTERACAO", Trim(Format(Now, "yyyy-MM-dd")))

                    ClsSQL.SqlCloseConnection()
                End If
                ' The result is myId whenever the table name is accepted, whether or not anything
                ' was written. It is 0 for another table name, a failed insert or an exception.
                GravarENT_JENT = myId
            End If

        Catch ex As Exception
            ValdeRiaLog.ProcessError("GravarENT_JENT Principal", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        Finally
            ' Closing in Finally means a failure during the column writes still closes the
            ' connection. The result keeps whatever value it had before the exception.
            ClsSQL.SqlCloseConnection()
            dr = Nothing
            ClsSQL = Nothing
        End Try
    End Function


End Module
