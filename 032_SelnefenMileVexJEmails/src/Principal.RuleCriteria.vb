Imports System.Data.SqlClient
Imports Selnefen.MileVex.ValdeRiaLog

Partial Public Module Principal

#Region "Variáveiis Do Programa"

#End Region

    ''' <summary>
    ''' Looks up process and folder records named in e-mail subject words, reads per-user rule
    ''' flags, finds an existing DET entry, and checks whether an e-mail is already stored in the
    ''' SQL Server database. Each method opens its own connection from the PP settings.
    ''' TestaCriterioRegra calls SP_PASTASPROCESSOS_OUTLOOK for each qualifying word and leaves the
    ''' first positive id in the shared myIDPROC or myIDPASTA. GetIdDet_DiligenciaExistente takes
    ''' such ids and matches DET descriptions against myTagQualDiligencia. The query text passes
    ''' through the shared mySQL variable, so each call overwrites the statement left by the
    ''' previous one.
    ''' </summary>
    Private Sub TestaCriterioRegra(ByVal myAuxSubject As String)
        'Verifica o Assunto Depois da Parte do Título 
        'no e-mail: -> "#22243/09 TESTE EXTERNO CLIENTE"

        Dim myCSQL As New cSQL

        Dim myReader1 As SqlDataReader = Nothing
        Dim myLog As String
        ' Set once a word yields a positive id, which ends the scan, so later words are never
        ' looked up.
        Dim myEncontrou As Boolean = False

        Try

            myReader1 = Nothing
            ' mySQL is module-level and is cleared only here, not for each word; if no search flag
            ' equals "1", it stays empty and no query runs.
            mySQL = ""

            ' Splits on single spaces, so "#22243/09 TESTE EXTERNO CLIENTE" gives four terms;
            ' repeated spaces produce empty terms, which the length test skips.
            Dim MyArrTermos() As String = myAuxSubject.Split(" ")

            For ix As Integer = 0 To MyArrTermos.Length - 1
                Dim AuxSubject As String

                'Inicializa
                AuxSubject = ""

                AuxSubject = MyArrTermos(ix)

                ' Terms of three characters or fewer, such as "ABC" or empty strings, are never
                ' looked up.
                If Len(AuxSubject) <= 3 Then Continue For

                ' Only the first non-empty prefix tag in this chain applies. With myTagPIRPNCont
                ' set to "#", only "#22243/09" from the example passes, and the other two tags are
                ' ignored. With all three tags empty, every long term is tried.
                If myTagPIRPNCont <> "" Then
                    If Not myLeft(AuxSubject, 1) = myTagPIRPNCont Then Continue For
                ElseIf myTagPIRPasNInt <> "" Then
                    If Not myLeft(AuxSubject, 1) = myTagPIRPasNInt Then Continue For
                ElseIf (myTagPIRPasNCont <> "") AndAlso (Not myLeft(AuxSubject, 1) = myTagPIRPasNCont) Then
                    Continue For
                End If

                ' Doubles single quotes so the term fits inside the quoted literal of the
                ' procedure call.
                AuxSubject = Replace(AuxSubject, "'", "''")

                'Limpa Variável de Log de Erro
                myLog = ""

                ' Connection settings are applied again for every term, because each lookup closes
                ' the connection.
                myCSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

                ' Each enabled flag rewrites mySQL and puts the term in its own one of the six
                ' parameters. If several flags are "1", the last one below wins, and myLog keeps
                ' only that statement.
                If myTagNProc = "1" Then
                    mySQL = "SP_PASTASPROCESSOS_OUTLOOK '" & AuxSubject & "','','','','',''"
                    myLog = "myTagNProc ->" & mySQL
                End If

                If myTagProcTrib = "1" Then
                    mySQL = "SP_PASTASPROCESSOS_OUTLOOK '','" & AuxSubject & "','','','',''"
                    myLog = "myTagNProcTrib ->" & mySQL
                End If

                If myTagProcNContrato = "1" Then
                    mySQL = "SP_PASTASPROCESSOS_OUTLOOK '','','" & AuxSubject & "','','',''"
                    myLog = "myTagNContrato ->" & mySQL
                End If

                If myTagNPasta = "1" Then
                    mySQL = "SP_PASTASPROCESSOS_OUTLOOK '','','','" & AuxSubject & "','',''"
                    myLog = "myTagNPasta ->" & mySQL
                End If

                If myTagPasNInterno = "1" Then
                    mySQL = "SP_PASTASPROCESSOS_OUTLOOK '','','','','" & AuxSubject & "',''"
                    myLog = "myTagNInterno ->" & mySQL
                End If

                If myTagPasNContrato = "1" Then
                    mySQL = "SP_PASTASPROCESSOS_OUTLOOK '','','','','','" & AuxSubject & "'"
                    myLog = "myTagNContrato ->" & mySQL
                End If


                If mySQL <> "" Then

                    ' The statement is logged through the error logger with code 0 before it runs.
                    M_Log.ProcessError("NewTrata_ReceberEmail_Folder", 0, myLog, " ", True)

                    myReader1 = myCSQL.JExecuteSQL(mySQL, True, False)

                    If Not IsNothing(myReader1) Then

                        If myReader1.HasRows Then

                            ' Only the first row returned by the procedure is inspected.
                            myReader1.Read()

                            ' Process flags read ID_PROC into the shared myIDPROC; a value of 0 or
                            ' less counts as no match, and the scan moves on to the next term.
                            If myTagNProc = "1" Or myTagProcTrib = "1" Or myTagProcNContrato = "1" Then

                                myIDPROC = myReader1.Item("ID_PROC")

                                If myIDPROC > 0 Then

                                    'Limpa Variável de Log de Erro
                                    myLog = ""
                                    myLog = "IDPROC=" & CStr(myIDPROC)
                                    myEncontrou = True
                                    M_Log.ProcessError("NewTrata_ReceberEmail_Folder", 0, myLog, " ", True)

                                    myCSQL.JEndExecuteSQL(myReader1)
                                    myCSQL.SqlCloseConnection()

                                End If

                            End If

                            ' Folder flags read ID_PASTA into myIDPASTA; when process and folder
                            ' flags are both on, both columns come from the same row.
                            If myTagNPasta = "1" Or myTagPasNInterno = "1" Or myTagPasNContrato = "1" Then

                                myIDPASTA = myReader1.Item("ID_PASTA")

                                If myIDPASTA > 0 Then

                                    'Limpa Variável de Log de Erro
                                    myLog = ""
                                    myLog = "IDPASTA=" & CStr(myIDPASTA)
                                    myEncontrou = True
                                    M_Log.ProcessError("NewTrata_ReceberEmail_Folder", 0, myLog, " ", True)

                                    myCSQL.JEndExecuteSQL(myReader1)
                                    myCSQL.SqlCloseConnection()

                                End If

                            End If

                            ' The reader and connection are released whether or not an id was
                            ' found, before deciding whether to stop.
                            myCSQL.JEndExecuteSQL(myReader1)
                            myCSQL.SqlCloseConnection()

                            If myEncontrou Then Exit For

                        End If

                    Else
                        'Não encontrou nada
                        myCSQL.SqlCloseConnection()

                    End If

                End If

            Next ix

        Catch ex As Exception
            M_Log.ProcessError("Principal - TestaCriterioRegra", 0, ex.Message, ex.ToString, True)
        Finally
            ' Runs after a normal exit and after a logged exception, so the connection is closed
            ' on every path.
            myCSQL.SqlCloseConnection()


            myReader1 = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the current user's rule-3 row holds a non-null VALOR_REGRAJEMAILS
    ''' equal to 1. A missing row, a null, any other value, a reported query error or an exception
    ''' all give False.
    ''' </summary>
    Private Function CheckRule3_Data() As Boolean
        CheckRule3_Data = False

        Dim mySqlReader As SqlDataReader = Nothing
        Dim mySSql As String = ""

        Try
            ' ClsSQL is shared at module level and replaced on each call, so the Finally block
            ' closes the connection opened here.
            ClsSQL = New cSQL
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

            mySSql = "select VALOR_REGRAJEMAILS from DEF_MILEVEXEMAILS where NR_REGRAJEMAILS=3 AND (ID_UTILIZADOR=" & CStr(ID_UTILIZADOR_CORRENTE) & ")"
            mySqlReader = ClsSQL.JExecuteSQL(mySSql, True, False)

            ' Query failures are reported through ErrorDescription rather than thrown, and are
            ' logged together with the statement text.
            If ClsSQL.ErrorDescription = "" Then

                If Not IsNothing(mySqlReader) AndAlso mySqlReader.HasRows Then

                    mySqlReader.Read()

                    If Not IsDBNull(mySqlReader.Item("VALOR_REGRAJEMAILS")) AndAlso mySqlReader.Item("VALOR_REGRAJEMAILS") = 1 Then
                        CheckRule3_Data = True
                    End If

                End If

            Else
                M_Log.ProcessError("Principal - CheckRule3_Data", 0, ClsSQL.ErrorDescription, mySSql, True)
            End If

        Catch ex As Exception
            M_Log.ProcessError("Principal - CheckRule3_Data", 0, ex.Message, ex.ToString, True)
        Finally
            ClsSQL.SqlCloseConnection()

            mySqlReader = Nothing
        End Try

    End Function
    ''' <summary>
    ''' Performs the same test as CheckRule3_Data for rule number 4: True only for a non-null value
    ''' equal to 1.
    ''' </summary>
    Private Function CheckRule4_Data() As Boolean
        CheckRule4_Data = False

        Dim mySqlReader As SqlDataReader = Nothing
        Dim mySSql As String = ""

        Try
            ClsSQL = New cSQL
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

            mySSql = "select VALOR_REGRAJEMAILS from DEF_MILEVEXEMAILS where NR_REGRAJEMAILS=4 AND (ID_UTILIZADOR=" & CStr(ID_UTILIZADOR_CORRENTE) & ")"
            mySqlReader = ClsSQL.JExecuteSQL(mySSql, True, False)

            If ClsSQL.ErrorDescription = "" Then

                If Not IsNothing(mySqlReader) AndAlso mySqlReader.HasRows Then

                    mySqlReader.Read()

                    If Not IsDBNull(mySqlReader.Item("VALOR_REGRAJEMAILS")) AndAlso mySqlReader.Item("VALOR_REGRAJEMAILS") = 1 Then
                        CheckRule4_Data = True
                    End If

                End If

            Else
                M_Log.ProcessError("Principal - CheckRule4_Data", 0, ClsSQL.ErrorDescription, mySSql, True)
            End If

        Catch ex As Exception
            M_Log.ProcessError("Principal - CheckRule4_Data", 0, ex.Message, ex.ToString, True)
        Finally
            ClsSQL.SqlCloseConnection()

            mySqlReader = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns the ID_DET of the first DET row linked to the folder or process whose decoded
    ''' description matches myTagQualDiligencia, or 0 when none matches or the lookup fails.
    ''' </summary>
    Public Function GetIdDet_DiligenciaExistente(myIDPASTA As Long, myIDPROC As Long) As Long

        Dim myCSQL As New cSQL

        Dim myReader1 As SqlDataReader = Nothing
        Dim myDiligencia As String

        Try
            mySQL = ""

            GetIdDet_DiligenciaExistente = 0

            myDiligencia = ""

            myCSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

            ' A positive folder id takes precedence; the process id is used only when myIDPASTA is
            ' 0 or less.
            If myIDPASTA > 0 Then
                mySQL = "SELECT DET.ID_DET AS DET_IDDET, DET.DES as DET_DES FROM DET " &
                        " INNER JOIN TAREFAS ON DET.ID_DET=TAREFAS.ID_DET INNER JOIN PASTAS ON TAREFAS.ID_PASTA=PASTAS.ID_PASTA" &
                        " WHERE (PASTAS.ID_PASTA=" & myIDPASTA & ")"
            ElseIf myIDPROC > 0 Then
                mySQL = "SELECT DET.ID_DET AS DET_IDDET, DET.DES as DET_DES " &
                        " FROM DET INNER JOIN ACTOS ON DET.ID_DET=ACTOS.ID_DET INNER JOIN [PROC] ON ACTOS.ID_PROC=[PROC].ID_PROC" &
                        " WHERE([PROC].ID_PROC=" & myIDPROC & ")"
            End If

            myReader1 = myCSQL.JExecuteSQL(mySQL, True, False)

            If myCSQL.ErrorDescription = "" Then
                If Not IsNothing(myReader1) AndAlso myReader1.HasRows Then

                    While myReader1.Read()

                        myDiligencia = ""
                        ' DES is passed through Cifrar with False before the comparison. Both
                        ' sides are trimmed and upper-cased, so "abc " matches "ABC".
                        myDiligencia = Cifrar(myReader1.Item("DET_DES"), False)

                        If Trim(UCase(myTagQualDiligencia)) = Trim(UCase(myDiligencia)) Then
                            GetIdDet_DiligenciaExistente = myReader1.Item("DET_IDDET")
                            ' The first matching row wins, and later rows with the same
                            ' description are ignored.
                            Exit While
                        End If

                    End While
                End If
            Else
                M_Log.ProcessError("GetIdDet_DiligenciaExistente Module:Principal", 0, myCSQL.ErrorDescription, mySQL, True)
            End If

            myCSQL.JEndExecuteSQL(myReader1)

        Catch ex As Exception
            M_Log.ProcessError("GetIdDet_DiligenciaExistente", 0, ex.Message, ex.ToString, True)
            myCSQL.SqlCloseConnection()
        End Try

    End Function

    ''' <summary>
    ''' Returns True when EMAILS already holds a row with the same TDATA text and subject. When
    ''' myTagItemSent is not 1 and an address is given, the sender must match too.
    ''' </summary>
    Public Function FoundEmail(myDate As String, mySubject As String, myEmailAddress2Check As String) As Boolean

        Dim myCSQL As New cSQL

        Dim myReader As SqlDataReader = Nothing


        Try
            mySQL = ""

            myReader = Nothing

            FoundEmail = False
            myCSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

            ' The date is compared as text with its quotes doubled, while the subject goes through
            ' PreparaSQLString.
            mySQL = " SELECT *  FROM EMAILS" &
                        " WHERE EMAILS.TDATA='" & Replace(myDate, "'", "''") & "' AND (ASSUNTO='" & PreparaSQLString(mySubject) & "')"

            myReader = myCSQL.JExecuteSQL(mySQL, True, False)

            If myCSQL.ErrorDescription = "" Then
                If Not IsNothing(myReader) Then


                    ' The first row is read before HasRows is tested, so both branches below start
                    ' on that row.
                    myReader.Read()


                    If myReader.HasRows Then

                        ' For sent items only the first returned row is compared, and the sender
                        ' is ignored.
                        If myTagItemSent = 1 Then

                            ' The subject is checked again in code after both sides are trimmed
                            ' and upper-cased.
                            If (UCase(Trim(myReader.Item("ASSUNTO"))) = UCase(Trim(mySubject))) Then
                                FoundEmail = True
                            End If

                        Else

                            ' HasRows stays True for the whole result, so the loop ends only on a
                            ' match or when Read returns False after the last row.
                            While myReader.HasRows

                                If Not myEmailAddress2Check = "" Then

                                    'O Assunto Tem de Existir No Outlook Com o Mesmo Remetente, Para Ser Assumido Como Repetido
                                    If UCase(Trim(myReader.Item("DE_ENDERECO"))) = UCase(Trim(myEmailAddress2Check)) And UCase(Trim(myReader.Item("ASSUNTO"))) = UCase(Trim(mySubject)) Then
                                        FoundEmail = True
                                        Exit While
                                    End If

                                Else ' Apenas Verifica Se Existe um Assunto Igual, Independentemente de Quem é o Remetente

                                    If UCase(Trim(myReader.Item("ASSUNTO"))) = UCase(Trim(mySubject)) Then
                                        FoundEmail = True
                                        Exit While
                                    End If

                                End If

                                ' Advancing at the end of the loop keeps the first row, already
                                ' read above, from being skipped.
                                If Not myReader.Read() Then Exit While

                            End While

                        End If

                    End If

                End If
            Else
                M_Log.ProcessError("FoundEmail Module:Principal", 0, myCSQL.ErrorDescription, mySQL, True)
            End If

            myCSQL.JEndExecuteSQL(myReader)

        Catch ex As Exception
            M_Log.ProcessError("FoundEmail", 0, ex.Message, ex.ToString, True)
            myCSQL.SqlCloseConnection()
        Finally
            ' Closes the connection on every path, including after the close in the handler above.
            myCSQL.SqlCloseConnection()
        End Try


    End Function

End Module
