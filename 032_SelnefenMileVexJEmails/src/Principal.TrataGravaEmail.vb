' Files an Outlook message against a process or folder detail record and stores its data and
' files. TrataGravaEmail first gets a detail id, either by creating a classified record or by
' reusing an existing one, as the module-level tags decide. It then writes the EMAILS row through
' GravaEmailRule and reads the shared myIdEmailRule for every later insert. Sender and To/CC/BCC
' addresses become contact links. Non-image attachments and the message itself are saved under
' PP.DocPath in year\month folders and named by the next ID_DOC, and each file gets a DOC row and
' an R_DEMAIL link. Each SQL statement opens its own cSQL connection, and errors are logged
' through ProcessError instead of being raised.
Imports Microsoft.VisualBasic

Imports Microsoft.Office
Imports Microsoft.Office.Interop.Outlook
Imports Selnefen.MileVex.ValdeRiaLog
Imports System.Windows.Forms


Partial Public Module Principal

#Region "--- Variaveis Públicas ---"

#End Region


#Region "--- Funções de Tratamento de Emails já lidos ---"

    ''' <summary>
    ''' Returns True once a detail id was created or associated, and keeps True even if later file
    ''' or SQL steps fail. Returns False when no detail id is obtained, and then nothing is written.
    ''' </summary>
    Function TrataGravaEmail(ByVal myIDPROC As Long, ByVal myIDPASTA As Long, ByVal myAuxSubject As String, ByRef oMsg As Object, ByVal myEnviado As Integer, ByVal mySenderEmail As String, ByVal myDataEmail As String) As Boolean
        TrataGravaEmail = False
        Dim DetalheID As Long

        Try
            Dim myMsgErro As String

            ' Both blocks can run for one message. When both ids are positive, the folder block
            ' runs second and its DetalheID, when it finds or creates one, is the one used from here on.
            If myIDPROC > 0 Then
                '' --- TAG - Cria Diligência ---
                If FoundEmail(myDataEmail, myAuxSubject, "") = False Then
                    ' Runs only when FoundEmail reports the message as not yet recorded; the reset
                    ' leaves 0 when neither tag applies.
                    DetalheID = 0
                    ' Creating takes precedence over associating: when both tags are 1, only
                    ' Grava_EmailClassificado runs.
                    If myTagCriaDiligencia = 1 Then
                        DetalheID = Grava_EmailClassificado(myIDPROC, myAuxSubject, myDataEmail, False, 0, 0, 0)
                        If DetalheID > 0 Then
                            TrataGravaEmail = True
                            ' eEmailClassificado is a shared flag, set together with the return
                            ' value whenever a detail id is found.
                            eEmailClassificado = True
                            myMsgErro = ""
                            myMsgErro = "cria - id_acto=" & DetalheID
                            ' ProcessError is also used to log a successful creation, with the new
                            ' id in the message text.
                            ProcessError("NewTrata_ReceberEmail_Folder", 0, myMsgErro, " ", True)
                        End If

                        '' --- TAG - Associa Diligência ---
                    ElseIf myTagAssociaDiligencia = 1 Then
                        ' Looks up an existing detail by process id alone, passing 0 as the folder
                        ' id.
                        DetalheID = GetIdDet_DiligenciaExistente(0, myIDPROC)
                        If DetalheID > 0 Then
                            TrataGravaEmail = True
                            eEmailClassificado = True
                            myMsgErro = ""
                            myMsgErro = "associa - id_acto=" & DetalheID
                            ProcessError("NewTrata_ReceberEmail_Folder", 0, myMsgErro, " ", True)
                        End If
                    End If

                End If

            End If
            If myIDPASTA > 0 Then
                '' --- TAG - Cria Diligência ---
                If FoundEmail(myDataEmail, myAuxSubject, "") = False Then
                    ' Saves the id from the process block so that a failed folder lookup cannot
                    ' wipe it out.
                    Dim DetalheProc As Long = DetalheID
                    If myTagCriaDiligencia = 1 Then
                        ' The True argument marks this record as belonging to a folder, where the
                        ' process block passes False.
                        DetalheID = Grava_EmailClassificado(myIDPASTA, myAuxSubject, myDataEmail, True, 0, 0, 0)
                        If DetalheID > 0 Then
                            TrataGravaEmail = True
                            eEmailClassificado = True
                            myMsgErro = ""
                            myMsgErro = "cria - id_tarefa=" & DetalheID
                            ProcessError("NewTrata_ReceberEmail_Folder", 0, myMsgErro, " ", True)
                        End If

                        '' --- TAG - Associa Diligência ---
                    ElseIf myTagAssociaDiligencia = 1 Then
                        ' Looks up an existing detail by folder id alone, passing 0 as the process
                        ' id.
                        DetalheID = GetIdDet_DiligenciaExistente(myIDPASTA, 0)
                        If DetalheID > 0 Then
                            TrataGravaEmail = True
                            eEmailClassificado = True
                            myMsgErro = ""
                            myMsgErro = "associa - id_tarefa=" & DetalheID
                            ProcessError("NewTrata_ReceberEmail_Folder", 0, myMsgErro, " ", True)
                        End If
                    End If
                    ' Example: the process block gave 15 and the folder block returned 0, so 15 is
                    ' restored and used for every insert below.
                    If DetalheID <= 0 Then DetalheID = DetalheProc
                End If

            End If

            '' --- GRAVA REGISTRO NA TABELA PRÓPRIA (EMAILS)  ---
            If DetalheID > 0 Then
                ' The caller's myEnviado is replaced: it becomes 1 when myTagItemSent is 1 or
                ' myTagClassifica is 2, and 0 otherwise.
                If myTagItemSent = 1 Or myTagClassifica = 2 Then
                    myEnviado = 1
                Else
                    myEnviado = 0
                End If
                GravaEmailRule(DetalheID, myDataEmail, Trim(oMsg.SenderName), Trim(oMsg.Subject), mySenderEmail, myEnviado)
                CounterEClassificados = CounterEClassificados + 1
            Else
                ' Without a detail id no EMAILS row exists, so the function leaves here returning
                ' False.
                Exit Function
            End If

            '' --- GRAVA OS DESTINATÁRIOS DE/PARA/CC/BCC (R_CONTACTOSEMAILS) ---
            GravaDeParaCcBcc(mySenderEmail, 4, myIdEmailRule)      '' --- OriginalSenderEmail
            ' Recipients are 1-based. Outlook types 1, 2 and 3 (To, CC, BCC) are passed on as the
            ' same codes, and 4 above marks the original sender. Blank addresses and other types
            ' are skipped.
            Dim II, I As Long
            Dim myDataBase, myDOC, myFicheiro, myDiretoria As String
            For II = 1 To oMsg.Recipients.Count
                If Trim(oMsg.Recipients.Item(II).Address) <> "" Then
                    If oMsg.Recipients.Item(II).Type = 1 Then
                        GravaDeParaCcBcc(oMsg.Recipients.Item(II).Address, 1, myIdEmailRule)
                    Else
                        If oMsg.Recipients.Item(II).Type = 2 Then
                            GravaDeParaCcBcc(oMsg.Recipients.Item(II).Address, 2, myIdEmailRule)
                        Else
                            If oMsg.Recipients.Item(II).Type = 3 Then
                                GravaDeParaCcBcc(oMsg.Recipients.Item(II).Address, 3, myIdEmailRule)
                            End If
                        End If
                    End If
                End If
            Next

            '' --- GRAVA OS ANEXOS (DOC)  ---
            If oMsg.Attachments.Count >= 1 Then

                ' verifica se existe o direcotrio do ano e mês corrente
                If Not System.IO.Directory.Exists(PP.DocPath & Format(Year(Now), "0000") & "\" & Format(Month(Now), "00")) Then
                    ' The folder is DocPath plus the current year and month as yyyy\MM, created
                    ' once per message before any attachment is saved.
                    System.IO.Directory.CreateDirectory(PP.DocPath & Format(Year(Now), "0000") & "\" & Format(Month(Now), "00"))
                End If

                ' Uses Item(I + 1) because Attachments is 1-based while the loop counts from 0. An
                ' ID_DOC is taken for every attachment, including images that are then skipped.
                For I = 0 To oMsg.Attachments.Count - 1
                    '' --- OBTEM O PROXIMO ID P/ O DOCUMENTO ---
                    idoc = 0
                    idoc = JGetNextValue("DOC", "ID_DOC")
                    '' --- GRAVA O ANEXO NO DOCUMENTO RESPECTIVO
                    myDOC = Format(Year(Now), "0000") & "\" & Format(Month(Now), "00") & "\" & _
                            oMsg.Attachments.Item(I + 1).FileName
                    ext = ""
                    ext = Get_FileExtension(myDOC)
                    ' jpg, png and gif attachments are skipped entirely: no file, no DOC row and
                    ' no link.
                    If Not (ext = "jpg" Or ext = "png" Or ext = "gif") Then
                        myDiretoria = ""
                        myDataBase = Format(Year(Now), "0000") & "\" & Format(Month(Now), "00") & "\"

                        ' The stored name is the zero-padded id plus the extension, so idoc 42
                        ' with ext pdf gives yyyy\MM\00000042.pdf. The original file name goes
                        ' only to the DES column.
                        myDataBase = myDataBase & Format(idoc, "00000000") & "." & ext
                        myDiretoria = myDataBase
                        oMsg.Attachments.Item(I + 1).SaveAsFile(PP.DocPath & myDiretoria)

                        '' --- GRAVA REGISTO NA TABELA DOC ---
                        idVisual = 0

                        ' A new cSQL is created for each statement and closed right after it, so
                        ' each insert runs on its own connection.
                        ClsSQL = New cSQL
                        ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

                        myDOC = ""
                        ' myDOC is reused to hold the current date as yyyy-MM-dd text for the DATA
                        ' column.
                        myDOC = Format(Year(Now), "0000") & "-" & Format(Month(Now), "00") & "-" & Format(Now.Day, "00")

                        mySQL = ""
                        mySQL = "insert into DOC(ID_DOC,ID_DET,FULLPath,ID_VISUAL,DES,DATA,PADRAO,TRACKING,ID_DOC_FINAL,AUTO_TAGS,AUTO_OPENXML,KEYWORDS,ID_T_DOC) values(" & idoc & "," &
                         DetalheID & ",'" & Replace(myDataBase, "'", "''") & "'," & idVisual & ",'" & PreparaSQLString(oMsg.Attachments.Item(I + 1).FileName) & "','" & myDOC & "',0,0,0,0,0,'',0)"

                        ' Failures show up through ErrorDescription rather than as exceptions, so
                        ' they are logged and the link insert still runs.
                        ClsSQL.JExecuteSQL(mySQL, True, False)

                        If ClsSQL.ErrorDescription <> "" Then
                            ProcessError("NewTrata_ReceberEmail_Folder Module:Principal", 0, ClsSQL.ErrorDescription, mySQL, True)
                        End If
                        ClsSQL.SqlCloseConnection()
                        ClsSQL = New cSQL
                        ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                        '' --- GRAVA REGISTO NA TABELA "R_DEMAIL" ---
                        mySQL = ""
                        ' Links the attachment's DOC row to the EMAILS row through the shared
                        ' myIdEmailRule.
                        mySQL = "insert into R_DEMAIL(ID_EMAIL,ID_DOC) values(" & myIdEmailRule & "," & idoc & ")"
                        ClsSQL.JExecuteSQL(mySQL, True, False)
                        If ClsSQL.ErrorDescription <> "" Then
                            ProcessError("NewTrata_ReceberEmail_Folder Module:Principal", 0, ClsSQL.ErrorDescription, mySQL, True)
                        End If
                        ClsSQL.SqlCloseConnection()

                    End If
                Next
            End If

            ' The inner Try logs a failure while saving the .msg under its own name. Either catch
            ' exits and keeps the return value already set.
            Try
                myDOC = ""
                myDOC = Format(Year(Now), "0000") & "-" & Format(Month(Now), "00") & "-" & Format(Now.Day, "00")
                idoc = 0
                idoc = JGetNextValue("DOC", "ID_DOC")
                ' The message is saved only with a positive id. Otherwise the else branch removes
                ' the EMAILS row and its contact rows for myIdEmailRule.
                If idoc > 0 Then
                    myDiretoria = ""
                    myFicheiro = ""
                    myFicheiro = Format(Year(Now), "0000") & "\" & Format(Month(Now), "00") & "\"

                    '' --- GRAVA O MAIL (DOC) --- 
                    '' --- VERIFICA SE EXISTE OU NAO A DIRETORIA A GRAVAR / REGISTO DE DOC ---
                    myDiretoria = PP.DocPath & myFicheiro
                    If Not System.IO.Directory.Exists(myDiretoria) Then  '' --- se nao existir a diretoria ... entao a mesma será criada---
                        System.IO.Directory.CreateDirectory(myDiretoria)
                    End If

                    '' --- Grava o email --- 
                    myFicheiro = myFicheiro & Format(idoc, "00000000") & ".msg"

                    myStr = ""
                    myStr = PP.DocPath & myFicheiro

                    ' olMSG writes the whole Outlook item in .msg format to DocPath plus the
                    ' relative path built above.
                    oMsg.SaveAs(myStr, OlSaveAsType.olMSG)

                    '' --- GRAVA O REGISTO NA TABELA PROPRIA (DOC) ---
                    ClsSQL = New cSQL
                    ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

                    mySQL = ""
                    ' FULLPath holds the path relative to PP.DocPath, and DES is the trimmed
                    ' subject.
                    mySQL = "insert into DOC(ID_DOC,ID_DET,FULLPath,ID_VISUAL,DES,DATA,PADRAO,TRACKING,ID_DOC_FINAL,AUTO_TAGS,AUTO_OPENXML,KEYWORDS,ID_T_DOC) values(" & idoc & "," &
                        DetalheID & ",'" & myFicheiro & "'," & 0 & ",'" & Trim(PreparaSQLString(oMsg.Subject)) & "','" & myDOC & "',0,0,0,0,0,'',0)"

                    ClsSQL.JExecuteSQL(mySQL, True, False)
                    If ClsSQL.ErrorDescription <> "" Then
                        ProcessError("NewTrata_ReceberEmail_Folder Module:Principal", 0, ClsSQL.ErrorDescription, mySQL, True)
                    End If
                    ClsSQL.SqlCloseConnection()

                    ClsSQL = New cSQL
                    ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                    '' --- GRAVA REGISTO NA TABELA "R_DEMAIL" ---
                    mySQL = ""
                    mySQL = "insert into R_DEMAIL(ID_EMAIL,ID_DOC) values(" & myIdEmailRule & "," & idoc & ")"
                    ClsSQL.JExecuteSQL(mySQL, True, False)
                    If ClsSQL.ErrorDescription <> "" Then
                        ProcessError("NewTrata_ReceberEmail_Folder Module:Principal", 0, ClsSQL.ErrorDescription, mySQL, True)
                    End If
                    ClsSQL.SqlCloseConnection()

                    ClsSQL = New cSQL
                    ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

                    mySQL = ""
                    ' Records the same relative .msg path on the EMAILS row itself, in addition to
                    ' the DOC row and its R_DEMAIL link.
                    mySQL = "UPDATE EMAILS SET FULLPATH_MSG ='" & myFicheiro & "' WHERE ID_EMAIL=" & myIdEmailRule

                    ClsSQL.JExecuteSQL(mySQL, True, False)

                    If ClsSQL.ErrorDescription <> "" Then
                        ProcessError("NewTrata_ReceberEmail_Folder Module:Principal", 0, ClsSQL.ErrorDescription, mySQL, True)
                    End If
                    ClsSQL.SqlCloseConnection()

                Else

                    ClsSQL = New cSQL
                    ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

                    ' Deletes the EMAILS row written by GravaEmailRule, then its contact links,
                    ' each on a fresh connection.
                    ClsSQL.JExecuteSQL("delete from emails where id_email=" & myIdEmailRule, True, False)
                    ClsSQL.SqlCloseConnection()

                    ClsSQL = New cSQL
                    ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

                    ClsSQL.JExecuteSQL("delete from r_contactosemails where id_email=" & myIdEmailRule, True, False)
                    ClsSQL.SqlCloseConnection()

                End If

            Catch ex As Exception
                ProcessError("NewTrata_ReceberEmail_Folder", 0, ex.Message, ex.ToString, True)
                Exit Function
            End Try

        Catch ex As Exception
            ' The outer catch covers classification, recipients and attachments. The function
            ' exits with whatever return value was set before the error.
            ProcessError("TrataGravaEmail", 0, ex.Message, ex.ToString, True)
            Exit Function
        End Try
    End Function

#End Region


End Module
