' Resolves an email's subject words to a case (ID_PROC) or folder (ID_PASTA), reads per-user rule
' flags, finds an existing task or act detail whose description matches myTagQualDiligencia, and
' checks whether an email is already stored. The methods share module state: the PP connection
' settings, mySQL, the myTag flags and the result fields myIDPROC and myIDPASTA. Each lookup
' builds SQL text, runs it through cSQL.JExecuteSQL, reads the returned SqlDataReader, and closes
' the reader and connection. TestaCriterioRegra returns nothing and leaves its results in myIDPROC
' and myIDPASTA. The other methods return their results directly.
Imports System
Imports System.Security.Principal
Imports System.Runtime.InteropServices
Imports System.Net.Mail ' send email
Imports System.data
Imports System.Data.SqlClient
Imports Util.o.GenericLib
Imports System.Reflection
Imports MileVex.JPM.JPModule
Imports MileVex.ValdeRiaLog

Partial Public Module Principal

    ''' <summary>
    ''' Each space-separated subject word longer than three characters is tried as a key for
    ''' SP_PASTASPROCESSOS_OUTLOOK. Results are written to the module fields myIDPROC and myIDPASTA.
    ''' </summary>
    Private Sub TestaCriterioRegra(ByVal myAuxSubject As String)
        Dim ClsSQL As New cSQL
        Dim myreader As SqlDataReader = Nothing
        Try
            mySQL = ""
            Dim myAux As String
            ' Splitting on a single space turns runs of spaces into empty entries, and the length
            ' check drops them. For example, "Re: P1234 urgent" gives "Re:", "P1234" and "urgent",
            ' and "Re:" is skipped because its length is 3.
            Dim myAuxSplit() As String = myAuxSubject.Split(" ")
            Dim myAuxSplit_Val As String

            For Each myAuxSplit_Val In myAuxSplit
                myAux = ""
                myAux = myAuxSplit_Val

                If Len(myAux) > 3 Then

                    ' Only the first non-empty prefix tag applies, and the word must start with
                    ' that character. If myTagPIRPNCont is "P", then "P1234" is tried and "urgent"
                    ' is skipped. When all three tags are empty, every word longer than three
                    ' characters is tried.
                    If Not myTagPIRPNCont = "" Then
                        If Not myLeft(myAux, 1) = myTagPIRPNCont Then
                            Continue For
                        End If
                    ElseIf Not myTagPIRPasNInt = "" Then
                        If Not myLeft(myAux, 1) = myTagPIRPasNInt Then
                            Continue For
                        End If
                    ElseIf Not myTagPIRPasNCont = "" Then
                        If Not myLeft(myAux, 1) = myTagPIRPasNCont Then
                            Continue For
                        End If
                    End If

                    Dim mydebug As String = ""
                    ' Doubling single quotes keeps the word inside its quoted literal in the
                    ' procedure call.
                    Dim myAuxSQL As String = Replace(myAux, "'", "''")

                    ' Connection settings are applied again for each word, because an earlier
                    ' word's lookup has already called SqlCloseConnection.
                    ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                    ' The procedure takes six positional parameters, and the word goes in the slot
                    ' that matches the active tag. If several flags are "1", the last matching If
                    ' overwrites mySQL, so myTagPasNContrato takes precedence.
                    If myTagNProc = "1" Then
                        mySQL = "SP_PASTASPROCESSOS_OUTLOOK '" & myAuxSQL & "','','','','',''"
                        mydebug = "myTagNProc ->" & mySQL
                    End If
                    If myTagProcTrib = "1" Then
                        mySQL = "SP_PASTASPROCESSOS_OUTLOOK '','" & myAuxSQL & "','','','',''"
                        mydebug = "myTagNProcTrib ->" & mySQL
                    End If
                    If myTagProcNContrato = "1" Then
                        mySQL = "SP_PASTASPROCESSOS_OUTLOOK '','','" & myAuxSQL & "','','',''"
                        mydebug = "myTagNContrato ->" & mySQL
                    End If
                    If myTagNPasta = "1" Then
                        mySQL = "SP_PASTASPROCESSOS_OUTLOOK '','','','" & myAuxSQL & "','',''"
                        mydebug = "myTagNPasta ->" & mySQL
                    End If
                    If myTagPasNInterno = "1" Then
                        mySQL = "SP_PASTASPROCESSOS_OUTLOOK '','','','','" & myAuxSQL & "',''"
                        mydebug = "myTagNInterno ->" & mySQL
                    End If
                    If myTagPasNContrato = "1" Then
                        mySQL = "SP_PASTASPROCESSOS_OUTLOOK '','','','','','" & myAuxSQL & "'"
                        mydebug = "myTagNContrato ->" & mySQL
                    End If
                    ' mySQL stays empty only when no tag flag is "1". In that case no query runs
                    ' for any word.
                    If mySQL <> "" Then
                        ' ProcessError is called here with 0 to log the query text about to run.
                        ProcessError("NewTrata_ReceberEmail_Folder", 0, mydebug, " ")
                        ' Only the first row of the result is read.
                        myreader = ClsSQL.JExecuteSQL(mySQL)
                        If Not IsNothing(myreader) Then
                            If myreader.HasRows Then
                                myreader.Read()
                                ' The reader is closed early only when no folder flag is also set.
                                ' Otherwise the folder block below still needs ID_PASTA from the
                                ' same row.
                                If myTagNProc = "1" Or myTagProcTrib = "1" Or myTagProcNContrato = "1" Then
                                    myIDPROC = myreader("ID_PROC")
                                    If myIDPROC > 0 Then
                                        mydebug = ""
                                        mydebug = "IDPROC=" & myIDPROC
                                        ProcessError("NewTrata_ReceberEmail_Folder", 0, mydebug, " ")
                                        If Not (myTagNPasta = "1" Or myTagPasNInterno = "1" Or myTagPasNContrato = "1") Then
                                            ClsSQL.JEndExecuteSQL(myreader)
                                            ClsSQL.SqlCloseConnection()
                                        End If
                                    End If
                                End If
                                ' ID_PASTA comes from the same first row that supplied ID_PROC.
                                If myTagNPasta = "1" Or myTagPasNInterno = "1" Or myTagPasNContrato = "1" Then
                                    myIDPASTA = myreader("ID_PASTA")
                                    If myIDPASTA > 0 Then
                                        mydebug = ""
                                        mydebug = "IDPASTA=" & myIDPASTA
                                        ProcessError("NewTrata_ReceberEmail_Folder", 0, mydebug, " ")
                                        ClsSQL.JEndExecuteSQL(myreader)
                                        ClsSQL.SqlCloseConnection()
                                    End If
                                End If
                                ' This closes the reader and connection for this word, whichever
                                ' branch above ran.
                                ClsSQL.JEndExecuteSQL(myreader)
                                ClsSQL.SqlCloseConnection()
                                ' The first word that finds a case or folder decides; later words
                                ' do not replace it.
                                If myIDPROC > 0 Or myIDPASTA > 0 Then Exit For
                            End If
                        Else

                            ' When no reader is returned, only the connection is closed and the
                            ' loop moves on to the next word.
                            ClsSQL.SqlCloseConnection()
                        End If
                    End If

                End If
            Next
        Catch ex As Exception
            ' Any exception ends the whole word loop, and it is logged with the current login.
            ProcessError("Principal - TestaCriterioRegra", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        Finally
            ' The connection is closed on every exit, including an early Exit For.
            ClsSQL.SqlCloseConnection()
            myreader = Nothing
        End Try

    End Sub

    ' check a rule ... default = false 
    Private Function CheckRule3_Data() As Boolean
        Dim myResults As Boolean = False
        Dim myreader As SqlDataReader = Nothing
        Dim tSQL As String = ""
        Try
            ClsSQL = New cSQL
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            tSQL = "select VALOR_REGRAJEMAILS from DEF_MILEVEXEMAILS where NR_REGRAJEMAILS=3 AND (ID_UTILIZADOR=" & ID_UTILIZADOR_CORRENTE & ")"
            myreader = ClsSQL.JExecuteSQL(tSQL)
            If Not ClsSQL.ErrorDescription = "" Then
                ProcessError("Principal - CheckRule3_Data", 0, ClsSQL.ErrorDescription, tSQL)
            ElseIf Not IsNothing(myreader) Then
                If myreader.HasRows() Then
                    myreader.Read()
                    If Not IsDBNull(myreader("VALOR_REGRAJEMAILS")) Then
                        If myreader("VALOR_REGRAJEMAILS") = 1 Then
                            myResults = True
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ProcessError("Principal - CheckRule3_Data", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        Finally
            ClsSQL.SqlCloseConnection()
            myreader = Nothing
        End Try
        Return myResults
    End Function

    ''' <summary>
    ''' Same logic as CheckRule3_Data, but for NR_REGRAJEMAILS = 4. A value of 1 gives True, and
    ''' anything else, including no row, gives False.
    ''' </summary>
    Private Function CheckRule4_Data() As Boolean
        Dim myResults As Boolean = False
        Dim myreader As SqlDataReader = Nothing
        Dim tSQL As String = ""
        Try
            ClsSQL = New cSQL
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            tSQL = "select VALOR_REGRAJEMAILS from DEF_MILEVEXEMAILS where NR_REGRAJEMAILS=4 AND (ID_UTILIZADOR=" & ID_UTILIZADOR_CORRENTE & ")"
            myreader = ClsSQL.JExecuteSQL(tSQL)
            If Not ClsSQL.ErrorDescription = "" Then
                ProcessError("Principal - CheckRule4_Data", 0, ClsSQL.ErrorDescription, tSQL)
            ElseIf Not IsNothing(myreader) Then
                If myreader.HasRows() Then
                    myreader.Read()
                    If Not IsDBNull(myreader("VALOR_REGRAJEMAILS")) Then
                        If myreader("VALOR_REGRAJEMAILS") = 1 Then
                            myResults = True
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ProcessError("Principal - CheckRule4_Data", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        Finally
            ClsSQL.SqlCloseConnection()
            myreader = Nothing
        End Try
        Return myResults
    End Function
    ''' <summary>
    ''' Returns the ID_DET of the first detail whose description matches myTagQualDiligencia, or 0
    ''' when none matches. A folder ID greater than zero takes precedence: its tasks are joined
    ''' through TAREFAS. Otherwise the case's acts are joined through ACTOS. When both IDs are zero
    ''' or less, mySQL stays empty.
    ''' </summary>
    Public Function GetIdDet_DiligenciaExistente(ByVal myIDPASTA As Long, ByVal myIDPROC As Long) As Long
        Dim ClsSQL As New cSQL
        Dim myreader As SqlDataReader
        Try
            mySQL = ""
            myreader = Nothing
            ' The result starts at 0, so a failed query or no matching row returns 0.
            GetIdDet_DiligenciaExistente = 0
            Dim mySumario As String = ""
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            If myIDPASTA > 0 Then
                mySQL = "SELECT DET.ID_DET AS DET_IDDET, DET.DES as DET_DES " & _
                "FROM DET  INNER JOIN TAREFAS ON DET.ID_DET=TAREFAS.ID_DET INNER JOIN " & _
                "PASTAS ON TAREFAS.ID_PASTA=PASTAS.ID_PASTA WHERE (PASTAS.ID_PASTA=" & myIDPASTA & ")"
            ElseIf myIDPROC > 0 Then
                mySQL = "SELECT DET.ID_DET AS DET_IDDET, DET.DES as DET_DES  FROM DET INNER JOIN " & _
                "ACTOS ON DET.ID_DET=ACTOS.ID_DET INNER JOIN " & _
                "[PROC] ON ACTOS.ID_PROC=[PROC].ID_PROC WHERE([PROC].ID_PROC=" & myIDPROC & ")"
            End If
            myreader = ClsSQL.JExecuteSQL(mySQL)
            If Not ClsSQL.ErrorDescription = "" Then
                ProcessError("GetIdDet_DiligenciaExistente Module:Principal", 0, ClsSQL.ErrorDescription, mySQL)
            ElseIf Not IsNothing(myreader) Then
                If (myreader.HasRows = True) Then
                    While myreader.Read()
                        mySumario = ""
                        ' Each DET_DES is passed through Cifrar with False before the comparison.
                        ' The match ignores case and surrounding spaces, and the first matching
                        ' row wins.
                        mySumario = Cifrar(myreader("DET_DES"), False)
                        If Trim(UCase(myTagQualDiligencia)) = Trim(UCase(mySumario)) Then
                            GetIdDet_DiligenciaExistente = myreader("DET_IDDET")
                            Exit While
                        End If
                    End While
                End If
            End If
            ' The connection itself is closed only in the Catch branch.
            ClsSQL.JEndExecuteSQL(myreader)
        Catch ex As Exception
            ProcessError("GetIdDet_DiligenciaExistente", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
            ClsSQL.SqlCloseConnection()
        End Try
    End Function

    ''' <summary>
    ''' Returns True when EMAILS holds a row with exactly this TDATA text and a subject matching
    ''' mySubject. The SQL filter narrows the rows, and the code then compares again after trimming
    ''' and upper-casing.
    ''' </summary>
    Public Function FoundEmail(ByVal myDate As String, ByVal mySubject As String, ByVal myEmailAddress2Check As String) As Boolean
        Dim ClsSQL As New cSQL
        Dim myreader As SqlDataReader
        Try
            mySQL = ""
            myreader = Nothing
            FoundEmail = False

            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            ' The date has its quotes doubled inline, while the subject goes through
            ' PreparaSQLString.
            mySQL = " SELECT *  FROM EMAILS WHERE EMAILS.TDATA='" & Replace(myDate, "'", "''") & "' AND (ASSUNTO='" & PreparaSQLString(mySubject) & "')"
            myreader = ClsSQL.JExecuteSQL(mySQL)
            If Not ClsSQL.ErrorDescription = "" Then
                ProcessError("FoundEmail Module:Principal", 0, ClsSQL.ErrorDescription, mySQL)
            ElseIf Not IsNothing(myreader) Then
                ' Read runs before HasRows. HasRows reports whether the result has any rows
                ' regardless of read position, so the first row is current when it is checked.
                myreader.Read()
                If myreader.HasRows Then
                    ' When myTagItemSent is 1, only the first row's subject is compared and the
                    ' sender is ignored.
                    If myTagItemSent = 1 Then
                        If UCase(Trim(myreader("ASSUNTO"))) = UCase(Trim(mySubject)) Then
                            FoundEmail = True
                        End If
                    Else

                        ' HasRows stays True while rows are read, so this loop ends only on a
                        ' match or when Read returns False.
                        While myreader.HasRows
                            ' With an address given, both DE_ENDERECO and ASSUNTO must match. With
                            ' an empty address, the subject alone decides.
                            If Not myEmailAddress2Check = "" Then
                                If UCase(Trim(myreader("DE_ENDERECO"))) = UCase(Trim(myEmailAddress2Check)) And UCase(Trim(myreader("ASSUNTO"))) = UCase(Trim(mySubject)) Then
                                    FoundEmail = True
                                    Exit While
                                End If
                            Else

                                If UCase(Trim(myreader("ASSUNTO"))) = UCase(Trim(mySubject)) Then
                                    FoundEmail = True
                                    Exit While
                                End If
                            End If

                            If Not myreader.Read() Then Exit While
                        End While
                    End If
                End If
            End If
            ClsSQL.JEndExecuteSQL(myreader)
        Catch ex As Exception
            ProcessError("FoundEmail", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
            ClsSQL.SqlCloseConnection()
        Finally
            ' The connection is closed here whether or not the Catch branch already closed it.
            ClsSQL.SqlCloseConnection()
        End Try
    End Function

End Module
