' Records an Outlook message that has been matched to a case (myIDPROC) or a folder (myIDPASTA).
' It finds or creates the detail record the email attaches to, writes the email row, and links the
' sender and each recipient. It then stores non-image attachments and the whole message as
' numbered files under a year\month folder of PP.DocPath, registering each file in DOC and
' R_DEMAIL. Control runs in that order and stops early when no detail id is obtained. The steps
' share module state: the myTag* switches choose create versus associate, myIdEmailRule ties every
' later row to the email, and idoc, ClsSQL and mySQL are reused scratch values, while errors are
' logged through ProcessError rather than raised.
Imports System.IO
Imports System.Data.SqlClient
Imports MileVex.JPM.Util.o.GenericLib
Imports MileVex.ValdeRiaLog.M_Log

Imports Microsoft.Office.Interop.Outlook

Partial Public Module Principal

    ''' <summary>
    ''' Returns True once a detail id is created or found for the case or folder, and that value
    ''' stands even if later saving steps fail, since their errors are caught and logged. It returns
    ''' False when neither id is positive, when FoundEmail returns True, or when no detail id comes
    ''' back.
    ''' </summary>
    Public Function TrataGravaEmail(ByVal myIDPROC As Long, ByVal myIDPASTA As Long, ByVal myAuxSubject As String, ByRef oMsg As Object, ByVal myEnviado As Integer, ByVal mySenderEmail As String, ByVal myDataEmail As String) As Boolean

        Dim myId_Det As Long
        TrataGravaEmail = False
        Try

            If myIDPROC > 0 Then
                'regista processo email(id_proc)
                If FoundEmail(myDataEmail, myAuxSubject, "") = False Then

                    ' Starts at 0 so that, if neither tag is 1 or the lookup finds nothing, the
                    ' email is not saved.
                    myId_Det = 0

                    'cria Diligencia
                    If myTagCriaDiligencia = 1 Then

                        ' The False argument marks a case entry; the folder branch passes True to
                        ' create a task instead.
                        myId_Det = Grava_EmailClassificado(myIDPROC, myAuxSubject, myDataEmail, False, 0, 0, 0)
                        If myId_Det > 0 Then
                            TrataGravaEmail = True
                            eEmailClassificado = True
                            Dim _tag As String = ""
                            _tag = "cria - id_acto=" & myId_Det
                            ' ProcessError serves here as an activity log, recording which id was
                            ' created.
                            Call ProcessError("NewTrata_ReceberEmail_Folder", 0, _tag, " ", True, Trim(GetLoginUtilizador))
                        End If
                    ElseIf myTagAssociaDiligencia = 1 Then
                        'associa à última Diligencia,Assunto
                        myId_Det = GetIdDet_DiligenciaExistente(0, myIDPROC)
                        ' GetIdDet_DiligenciaExistente gets the case id in its second argument
                        ' here and the folder id in its first in the folder branch; a result of 0
                        ' or less leaves the email unclassified for this id.
                        If myId_Det > 0 Then
                            TrataGravaEmail = True
                            eEmailClassificado = True
                            Dim _tag As String = ""
                            _tag = "associa - id_acto=" & myId_Det
                            Call ProcessError("NewTrata_ReceberEmail_Folder", 0, _tag, " ", True, Trim(GetLoginUtilizador))
                        End If
                    End If

                End If
            End If

            ' Both blocks may run; when both ids are set, the folder's id, when it finds or creates
            ' one, replaces the case's in myId_Det for every later step.
            If myIDPASTA > 0 Then
                'regista processo email(id_PASTA)
                If FoundEmail(myDataEmail, myAuxSubject, "") = False Then
                    ' Keeps the case's id so that, if the folder branch yields nothing, the email
                    ' still goes to the case.
                    Dim myId_DetProc As Long = myId_Det

                    If myTagCriaDiligencia = 1 Then
                        'cria tarefa
                        myId_Det = Grava_EmailClassificado(myIDPASTA, myAuxSubject, myDataEmail, True, 0, 0, 0)
                        If myId_Det > 0 Then
                            TrataGravaEmail = True
                            eEmailClassificado = True
                            Dim _tag As String = ""
                            _tag = "cria - id_tarefa=" & myId_Det
                            Call ProcessError("NewTrata_ReceberEmail_Folder", 0, _tag, " ", True, Trim(GetLoginUtilizador))
                        End If
                    ElseIf myTagAssociaDiligencia = 1 Then
                        myId_Det = GetIdDet_DiligenciaExistente(myIDPASTA, 0)
                        If myId_Det > 0 Then
                            TrataGravaEmail = True
                            eEmailClassificado = True
                            Dim _tag As String = ""
                            _tag = "associa - id_tarefa=" & myId_Det
                            Call ProcessError("NewTrata_ReceberEmail_Folder", 0, _tag, " ", True, Trim(GetLoginUtilizador))
                        End If
                    End If
                    ' Example: the case gives 812 and the folder lookup gives 0, so myId_Det
                    ' returns to 812; if the folder gives 905, 905 is kept.
                    If myId_Det <= 0 Then myId_Det = myId_DetProc
                End If
            End If

            If myId_Det > 0 Then
                'GRAVA EMAIL NA TABELA DE EMAILS
                If (myTagItemSent = 1 Or myTagClassifica = 2) Then
                    ' The caller's myEnviado is overwritten: the email is stored as sent (1) when
                    ' myTagItemSent is 1 or myTagClassifica is 2, otherwise as 0.
                    myEnviado = 1
                Else
                    myEnviado = 0
                End If
                'mySenderEmail grava ficha cliente
                GravaEmailRule(myId_Det, myDataEmail, Trim(oMsg.SenderName), Trim(oMsg.Subject), mySenderEmail, CByte(myEnviado))
                ' Counted once per call that reaches this point with a detail id.
                CounterEClassificados = CounterEClassificados + 1
            Else
                Exit Function
            End If

            ' The sender is linked with type 4, and recipients below use 1, 2 and 3, Outlook's
            ' olTo, olCC and olBCC recipient types, so each address is stored under its role.
            ' Every link uses myIdEmailRule, so it must name the email row GravaEmailRule just
            ' wrote.
            GravaDeParaCcBcc(mySenderEmail, 4, myIdEmailRule)

            'nos Recipients coloca-los em outros tipos de tabela devidos((copia) e oculto)
            Dim i As Long
            ' Outlook's Recipients collection is 1-based; recipients with a blank address are
            ' skipped.
            For i = 1 To oMsg.Recipients.Count
                If Trim(oMsg.Recipients.Item(i).Address) <> "" Then
                    If oMsg.Recipients.Item(i).Type = 1 Then
                        'cria ficha de contacto se não existir
                        GravaDeParaCcBcc(oMsg.Recipients.Item(i).Address, 1, myIdEmailRule)
                    ElseIf oMsg.Recipients.Item(i).Type = 2 Then
                        GravaDeParaCcBcc(oMsg.Recipients.Item(i).Address, 2, myIdEmailRule)
                    ElseIf oMsg.Recipients.Item(i).Type = 3 Then
                        GravaDeParaCcBcc(oMsg.Recipients.Item(i).Address, 3, myIdEmailRule)
                    End If
                End If
            Next

            'grava attachments
            If oMsg.Attachments.Count >= 1 Then
                'grava fisicamente attachment
                If Not (Directory.Exists(PP.DocPath & Format(Year(Now), "0000") & "\" & Format(Month(Now), "00"))) Then
                    ' PP.DocPath is joined directly to the folder name, so it must end with a path
                    ' separator.
                    Directory.CreateDirectory(PP.DocPath & Format(Year(Now), "0000") & "\" & Format(Month(Now), "00"))
                End If
                ' Counts from 0 but reads Item(i + 1) because Attachments is 1-based.
                For i = 0 To oMsg.Attachments.Count - 1
                    idoc = 0
                    ' The next ID_DOC value is both the DOC key and the stored file's name.
                    idoc = JGetNextValue("DOC", "ID_DOC")

                    ' Built only to read the extension from the original file name; the saved file
                    ' is named by idoc.
                    Dim str As String = Format(Year(Now), "0000") & "\" & Format(Month(Now), "00") & "\" & oMsg.Attachments.Item(i + 1).FileName
                    'trata attachments
                    ext = ""
                    ext = Get_FileExtension(str)
                    ' jpg, png and gif attachments are neither saved nor registered.
                    If ext <> "jpg" And ext <> "png" And ext <> "gif" Then
                        Dim myStr As String = ""

                        myStr = Format(Year(Now), "0000") & "\" & Format(Month(Now), "00") & "\"
                        ' Example: idoc 4521 with extension pdf gives year\month\00004521.pdf,
                        ' relative to PP.DocPath; that relative form is what DOC.FULLPath keeps.
                        myStr = myStr & Format(idoc, "00000000") & "." & ext
                        Dim FullPath As String = myStr
                        oMsg.Attachments.Item(i + 1).SaveAsFile(PP.DocPath & myStr)
                        idVisual = 0
                        'grava attachment como doc diligencia
                        ClsSQL = New cSQL
                        ' A new cSQL connection is opened for each statement and closed right
                        ' after it.
                        ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                        Dim myDataDoc As String = ""
                        ' DATA is stored as text in yyyy-MM-dd form.
                        myDataDoc = Format(Year(Now), "0000") & "-" & Format(Month(Now), "00") & "-" & Format(DateAndTime.Day(Now), "00")
                        mySQL = ""
                        ' The attachment's original name goes into DES; both text values pass
                        ' through PreparaSQLString before being quoted.
                        mySQL = "insert into DOC(ID_DOC,ID_DET,FULLPath,ID_VISUAL,DES,DATA,PADRAO,TRACKING,ID_DOC_FINAL,AUTO_TAGS,AUTO_OPENXML,KEYWORDS,ID_T_DOC) values(" & idoc & "," & myId_Det & ",'" & PreparaSQLString(FullPath) & "'," & idVisual & ",'" & PreparaSQLString(oMsg.Attachments.Item(i + 1).FileName) & "','" & myDataDoc & "',0,0,0,0,0,'',0)"
                        ClsSQL.JExecuteSQL(mySQL, True, False)
                        ' A failed insert is logged and the loop goes on with the next attachment.
                        If ClsSQL.ErrorDescription <> "" Then
                            Call ProcessError("NewTrata_ReceberEmail_Folder" & " Module:Principal", 0, ClsSQL.ErrorDescription, mySQL, True, Trim(GetLoginUtilizador))
                        End If
                        ClsSQL.SqlCloseConnection()
                        ClsSQL = New cSQL
                        ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                        mySQL = ""
                        ' Links the stored document to the email row.
                        mySQL = "insert into R_DEMAIL(ID_EMAIL,ID_DOC) values(" & myIdEmailRule & "," & idoc & ")"
                        ClsSQL.JExecuteSQL(mySQL, True, False)
                        If ClsSQL.ErrorDescription <> "" Then
                            Call ProcessError("NewTrata_ReceberEmail_Folder" & " Module:Principal", 0, ClsSQL.ErrorDescription, mySQL, True, Trim(GetLoginUtilizador))
                        End If
                        ClsSQL.SqlCloseConnection()
                    End If
                Next
            End If
            'Grava EMAIL Documento
            Try
                ' This nested block has its own handler, so a failure while saving the message
                ' copy is logged under the receiving routine's name and does not reach the outer
                ' handler.
                Dim myDataDoc As String = ""
                myDataDoc = Format(Year(Now), "0000") & "-" & Format(Month(Now), "00") & "-" & Format(DateAndTime.Day(Now), "00")
                idoc = 0
                idoc = JGetNextValue("DOC", "ID_DOC")
                ' JGetNextValue giving 0 or less means there is no id for the message file.
                If idoc > 0 Then

                    Dim myStrFilePath As String = "", FullPath As String = ""

                    FullPath = Format(Year(Now), "0000") & "\" & Format(Month(Now), "00") & "\"
                    myStrFilePath = PP.DocPath & FullPath

                    If Not (Directory.Exists(myStrFilePath)) Then
                        Directory.CreateDirectory(myStrFilePath)
                    End If
                    ' The message copy is named like the attachments but with .msg, e.g.
                    ' 00004522.msg.
                    FullPath = FullPath & Format(idoc, "00000000") & ".msg"

                    myStr = ""
                    myStr = PP.DocPath & FullPath
                    ' olMSG writes the whole item, attachments included, as an Outlook message
                    ' file.
                    oMsg.SaveAs(myStr, OlSaveAsType.olMSG)

                    ClsSQL = New cSQL
                    ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

                    mySQL = ""

                    ' DES holds the trimmed subject and ID_VISUAL is written as 0.
                    mySQL = "insert into DOC(ID_DOC,ID_DET,FULLPath,ID_VISUAL,DES,DATA,PADRAO,TRACKING,ID_DOC_FINAL,AUTO_TAGS,AUTO_OPENXML,KEYWORDS,ID_T_DOC) values(" & idoc & "," & myId_Det & ",'" & FullPath & "'," & 0 & ",'" & Trim(PreparaSQLString(oMsg.Subject)) & "','" & myDataDoc & "',0,0,0,0,0,'',0)"

                    ClsSQL.JExecuteSQL(mySQL, True, False)
                    If ClsSQL.ErrorDescription <> "" Then
                        Call ProcessError("NewTrata_ReceberEmail_Folder" & " Module:Principal", 0, ClsSQL.ErrorDescription, mySQL, True, Trim(GetLoginUtilizador))
                    End If
                    ClsSQL.SqlCloseConnection()

                    ClsSQL = New cSQL
                    ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                    mySQL = ""
                    mySQL = "insert into R_DEMAIL(ID_EMAIL,ID_DOC) values(" & myIdEmailRule & "," & idoc & ")"
                    ClsSQL.JExecuteSQL(mySQL, True, False)
                    If ClsSQL.ErrorDescription <> "" Then
                        Call ProcessError("NewTrata_ReceberEmail_Folder" & " Module:Principal", 0, ClsSQL.ErrorDescription, mySQL, True, Trim(GetLoginUtilizador))
                    End If
                    ClsSQL.SqlCloseConnection()

                    ClsSQL = New cSQL
                    ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                    mySQL = ""
                    ' EMAILS.FULLPATH_MSG gets the same relative path as the DOC row, so the email
                    ' row points at its saved copy.
                    mySQL = "UPDATE EMAILS SET FULLPATH_MSG ='" & FullPath & "' WHERE ID_EMAIL=" & myIdEmailRule
                    ClsSQL.JExecuteSQL(mySQL, True, False)
                    If ClsSQL.ErrorDescription <> "" Then
                        Call ProcessError("NewTrata_ReceberEmail_Folder" & " Module:Principal", 0, ClsSQL.ErrorDescription, mySQL, True, Trim(GetLoginUtilizador))
                    End If
                    ClsSQL.SqlCloseConnection()
                Else
                    ' Without a document id, rows with this email id are deleted from emails and
                    ' r_contactosemails.
                    ClsSQL = New cSQL
                    ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                    ClsSQL.JExecuteSQL("delete from emails where id_email=" & myIdEmailRule, True, False)
                    ClsSQL.SqlCloseConnection()

                    ClsSQL = New cSQL
                    ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                    ClsSQL.JExecuteSQL("delete from r_contactosemails where id_email=" & myIdEmailRule, True, False)
                    ClsSQL.SqlCloseConnection()

                End If

            Catch ex As System.Exception
                Call ProcessError("NewTrata_ReceberEmail_Folder", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
            End Try

        Catch ex As System.Exception
            ' Any other exception ends the method with whatever return value it had reached.
            Call ProcessError("TrataGravaEmail", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        End Try

    End Function

End Module
