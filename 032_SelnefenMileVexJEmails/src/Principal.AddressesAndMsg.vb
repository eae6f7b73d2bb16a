' Records the addresses of an email and archives selected Outlook messages and their attachments
' into the SQL Server database and document folder. GravaToCcBcc resolves each address against
' PESSOAS, ENT and J_ENT in turn, creates an ENT row when none matches, and writes an R_CEMAIL
' link. SaveMessageAsMsg and SaveMessageAsMsg_Array save items from the active Explorer selection
' as .msg files under PP.DocPath in year\month folders. Each file is registered in DOC with an id
' from JGetNextValue, linked through R_DEMAIL, and its path is stored on EMAILS. Statements open a
' connection with SetSQLServer from the PP settings, and the save procedures share module-level
' mySQL, tmpRS, myStr, ext, idVisual and Caminho with the rest of Principal.
Imports Selnefen.MileVex.ValdeRiaLog
Imports Outlook = Microsoft.Office.Interop.Outlook

Partial Public Module Principal

    ''' <summary>
    ''' Links every address of one kind to email myIdEmailAux in R_CEMAIL, with myTipo stored as
    ''' ID_TIPO. A myTipo of 1 reads myArrayTo, 2 reads myArrayCc, 3 reads myArrayBcc and 4 uses the
    ''' single myEmailSender. Any other value leaves myContactos with only slot 0, so the main loop
    ''' does nothing. Failures are logged through M_Log and the loop moves on to the next address.
    ''' </summary>
    Public Sub GravaToCcBcc(myIdEmailAux As Long, myTipo As Long, Optional ByVal myEmailSender As String = "")

        Dim VBFound As Boolean
        Dim ContC As Long
        Dim mySQL As String
        Dim myIDAux As Long
        Dim myLoopTo As Long
        Dim myLoopCc As Long
        Dim myLoopBcc As Long
        Dim cSQL1 As New cSQL
        Dim myNext As Int64
        Dim xData As String

        ' Slot 0 stays empty and the copy loops start at 1, so index 0 of the source arrays is
        ' never read. Each ReDim Preserve grows the array by one and keeps the earlier entries, so
        ' myArrayTo with UBound 3 yields myContactos(1) to myContactos(3).
        Dim myContactos(0) As TContactos

        If myTipo = 1 Then
            myLoopTo = UBound(myArrayTo)
            For ContC = 1 To myLoopTo
                ReDim Preserve myContactos(ContC)
                myContactos(ContC).Email = myArrayTo(ContC)
            Next
        ElseIf myTipo = 2 Then
            myLoopCc = UBound(myArrayCc)
            For ContC = 1 To myLoopCc
                ReDim Preserve myContactos(ContC)
                myContactos(ContC).Email = myArrayCc(ContC)
            Next
        ElseIf myTipo = 3 Then
            myLoopBcc = UBound(myArrayBcc)
            For ContC = 1 To myLoopBcc
                ReDim Preserve myContactos(ContC)
                myContactos(ContC).Email = myArrayBcc(ContC)
            Next
        ElseIf myTipo = 4 Then
            ContC = 1
            ReDim Preserve myContactos(ContC)
            myContactos(ContC).Email = myEmailSender
        End If


        ' For each address the lookup goes to PESSOAS, then ENT, then J_ENT, and finally creates a
        ' new ENT row. Once a step matches, VBFound skips the later steps, so an address gets at
        ' most one R_CEMAIL row per call.
        myLoopTo = UBound(myContactos)
        For ContC = 1 To myLoopTo

            ' contactos
            VBFound = False

            'PESSOAS
            cSQL1.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            ' Every PESSOAS row with a non-empty EMAIL is read again for each address and compared
            ' in code. The stored value is passed through Cifrar(..., False) before the trimmed,
            ' upper-cased comparison, so the match happens in code rather than in SQL.
            mySQL = "SELECT * FROM PESSOAS WHERE EMAIL <> ''"
            tmpRS = cSQL1.JExecuteSQL(mySQL, True, False)
            If cSQL1.ErrorDescription <> "" Then
                M_Log.ProcessError("GravaToCcBCC Module:Principal", 0, cSQL1.ErrorDescription, mySQL, True)
            Else
                If Not IsNothing(tmpRS) Then
                    While tmpRS.Read
                        If tmpRS.HasRows Then
                            If UCase(Trim(Cifrar(tmpRS.Item("EMAIL"), False))) = UCase(Trim(myContactos(ContC).Email)) Then
                                VBFound = True
                                myIDAux = tmpRS.Item("ID_PESSOA")
                                ' A PESSOAS match is written with ID_TENT 0 and the person id in
                                ' ID_PESSOA, while the ENT and J_ENT steps write ID_TENT 1 and put
                                ' the entity id in the same column. The first matching row wins,
                                ' because Exit While runs whether or not the insert succeeded.
                                mySQL = "INSERT INTO R_CEMAIL (ID_EMAIL,ID_PESSOA,ID_TENT,ID_TIPO) VALUES(" & myIdEmailAux & "," & tmpRS.Item("ID_PESSOA") & ",0," & myTipo & ")"
                                cSQL1.JExecuteSQL(mySQL, True, False)
                                If cSQL1.ErrorDescription = "" Then
                                    Exit While
                                Else
                                    M_Log.ProcessError("GravaToCcBcc Principal", 0, cSQL1.ErrorDescription, mySQL, True)
                                    Exit While
                                End If
                            End If

                        End If

                    End While
                    cSQL1.SqlCloseConnection()
                End If
            End If

            ' ENT
            If VBFound = False Then
                cSQL1.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                mySQL = "SELECT * FROM ENT WHERE EMAIL <> '' OR EMAIL2 <> ''"
                tmpRS = cSQL1.JExecuteSQL(mySQL, True, False)
                If cSQL1.ErrorDescription <> "" Then
                    M_Log.ProcessError("GravaToCcBcc Module:Principal", 0, cSQL1.ErrorDescription, mySQL, True)
                Else
                    If Not IsNothing(tmpRS) Then
                        While tmpRS.Read
                            If tmpRS.HasRows Then
                                If UCase(Trim(tmpRS.Item("EMAIL"))) = UCase(Trim(myContactos(ContC).Email)) Or UCase(Trim(tmpRS.Item("EMAIL2"))) = UCase(Trim(myContactos(ContC).Email)) Then
                                    VBFound = True
                                    myIDAux = tmpRS.Item("ID_ENT")
                                    mySQL = "insert into R_CEMAIL (ID_EMAIL,ID_PESSOA,ID_TENT,ID_TIPO) values(" & myIdEmailAux & "," & tmpRS.Item("ID_ENT") & ",1," & myTipo & ")"
                                    cSQL1.JExecuteSQL(mySQL, True, False)
                                    If cSQL1.ErrorDescription = "" Then
                                        Exit While
                                    Else
                                        M_Log.ProcessError("GravaToCcBcc Principal", 0, cSQL1.ErrorDescription, mySQL, True)
                                        Exit While
                                    End If
                                End If
                            End If
                        End While
                        cSQL1.SqlCloseConnection()
                    End If
                End If
            End If

            ' J_ENT
            If VBFound = False Then

                cSQL1.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                ' J_ENT is scanned like ENT, and a match is recorded with its ID_ENT value and
                ' ID_TENT 1.
                mySQL = "SELECT * FROM J_ENT WHERE EMAIL <> '' OR EMAIL2 <> ''"
                tmpRS = cSQL1.JExecuteSQL(mySQL, True, False)
                If Not IsNothing(tmpRS) Then
                    While tmpRS.Read
                        If tmpRS.HasRows Then
                            If UCase(Trim(tmpRS.Item("EMAIL"))) = UCase(Trim(myContactos(ContC).Email)) Or UCase(Trim(tmpRS.Item("EMAIL2"))) = UCase(Trim(myContactos(ContC).Email)) Then
                                VBFound = True
                                myIDAux = tmpRS.Item("ID_ENT")
                                mySQL = "insert into R_CEMAIL (ID_EMAIL,ID_PESSOA,ID_TENT,ID_TIPO) values(" & myIdEmailAux & "," & tmpRS.Item("ID_ENT") & ",1," & myTipo & ")"
                                cSQL1.JExecuteSQL(mySQL, True, False)
                                If cSQL1.ErrorDescription = "" Then
                                    Exit While
                                Else
                                    M_Log.ProcessError("GravaToCcBcc Principal", 0, cSQL1.ErrorDescription, mySQL, True)
                                    Exit While
                                End If
                            End If
                        End If
                    End While
                    cSQL1.SqlCloseConnection()
                End If
            End If

            ' J_ENT - Contacto não foi encontrado nas tabelas existentes.
            If VBFound = False Then

                ' When no table holds the address, a new ENT row is created with the next ID_ENT.
                ' If JGetNextValue returns 0 or less, both the creation and the link are skipped
                ' and the address is not recorded.
                myNext = JGetNextValue("ENT", "ID_ENT")
                If myNext > 0 Then
                    xData = System.DateTime.Today.ToString("yyyy-MM-dd")

                    cSQL1.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                    'insere o novo contacto
                    mySQL = "insert into ENT(ID_ENT,NOME,MORADA,LOCALIDADE,CPOSTAL,TELEFONE1,TELEFONE2,FAX,CONTACTO,ID_T_ENT,EMAIL,EXTINTO,OBSERVA,EMAIL2,LOCALMORADA,DATAINSERCAO,DATAALTERACAO,WEBPAGE) values(" & myNext & ",'" & Replace(myContactos(ContC).Email, "'", "''") & "', '', '', '', '', '', '', '', 5, '" & Replace(myContactos(ContC).Email, "'", "''") & "', 0, '', '', '','" & xData & "','" & xData & "', '')"
                    cSQL1.JExecuteSQL(mySQL, True, False)
                    If cSQL1.ErrorDescription <> "" Then
                        M_Log.ProcessError("GravaToCcBcc Principal", 0, cSQL1.ErrorDescription, mySQL, True)
                    End If
                    ' The R_CEMAIL link uses myNext directly and is written only when the ENT
                    ' insert left ErrorNumber at 0.
                    If cSQL1.ErrorNumber = 0 Then
                        mySQL = "insert into R_CEMAIL (ID_EMAIL,ID_PESSOA,ID_TENT,ID_TIPO) values(" & myIdEmailAux & "," & myNext & ",1," & myTipo & ")"
                        cSQL1.JExecuteSQL(mySQL, True, False)
                        If cSQL1.ErrorDescription <> "" Then
                            M_Log.ProcessError("GravaToCcBcc Principal", 0, cSQL1.ErrorDescription, mySQL, True)
                        End If
                    End If
                    cSQL1.SqlCloseConnection()

                End If
            End If


        Next


    End Sub

    ''' <summary>
    ''' Every selected item shares the same xIDEmail and xIDDET. Each one gets its own DOC id, file
    ''' and R_DEMAIL row. One failure, such as a non-mail item at the cast below, is logged and
    ''' ends the loop, and earlier items keep their files and rows.
    ''' </summary>
    Public Sub SaveMessageAsMsg(xIDEmail As System.Int64, xIDDET As System.Int64, xData As Date)

        Dim MyfileName As String
        Dim cSQL1 As New cSQL
        Dim VBCriarRotina As Boolean
        Dim DocNext As Int64
        Dim myObj As Object
        Dim myItem As Outlook.MailItem
        Dim NAno As Int64
        Dim NMes As Int32
        Dim NDia As Int32

        Try

            NAno = 0
            NMes = 0
            NDia = 0

            ' The year, month and day of xData drive both the storage folder and the DATA column,
            ' rather than any date taken from the message itself.
            NAno = xData.Year
            NMes = xData.Month
            NDia = xData.Day

            For Each myObj In myApp.ActiveExplorer.Selection

                DocNext = 0
                ' A fresh ID_DOC is taken for each selected item before anything is saved. The
                ' same id names the file and keys the DOC and R_DEMAIL rows, which keeps the three
                ' in step.
                DocNext = JGetNextValue("DOC", "ID_DOC")

                'gravar como documento
                MyfileName = ""
                MyfileName = Format(NAno, "0000") & "\" & Format(NMes, "00") & "\" 'signifca que não se trata de um caminho
                ' Dir returns an empty string when PP.DocPath plus the year\month part is not an
                ' existing folder, and only then is the folder created, so later saves in the same
                ' month reuse it.
                VBCriarRotina = ((Dir(PP.DocPath & MyfileName, vbDirectory) = ""))
                If VBCriarRotina = True Then
                    MkDir(PP.DocPath & MyfileName)
                End If
                ' The id is zero-padded to eight digits, so DocNext 42 in month 3 gives the
                ' relative name yyyy\03\00000042.msg. Only this relative form goes to the
                ' database, and the PP.DocPath prefix is added just for SaveAs.
                MyfileName = MyfileName & Format(DocNext, "00000000") & ".msg"

                myStr = ""
                myStr = PP.DocPath & MyfileName
                myItem = myObj
                myItem.SaveAs(myStr, Outlook.OlSaveAsType.olMSG)


                ' Log Arquivo
                cSQL1.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                mySQL = ""
                ' The DOC row stores the relative path, ID_VISUAL 0, the subject through
                ' PreparaSQLString as DES, and the date as yyyy-MM-dd. The flag columns are 0 and
                ' KEYWORDS is empty, and an insert error is logged while the following statements
                ' still run.
                mySQL = "insert into DOC(ID_DOC,ID_DET,FULLPath,ID_VISUAL,DES,DATA,PADRAO,TRACKING,ID_DOC_FINAL,AUTO_TAGS,AUTO_OPENXML,KEYWORDS,ID_T_DOC) values(" & DocNext & "," & xIDDET & ",'" & MyfileName & "'," & 0 & ",'" & PreparaSQLString(myItem.Subject) & "','" & Format(NAno, "0000") & "-" & Format(NMes, "00") & "-" & Format(NDia, "00") & "',0,0,0,0,0,'',0)"
                cSQL1.JExecuteSQL(mySQL, True, False)
                If cSQL1.ErrorDescription <> "" Then
                    M_Log.ProcessError("SaveMessageAsMsg Principal", 0, cSQL1.ErrorDescription, mySQL, True)
                End If
                cSQL1.SqlCloseConnection()

                ' LIGAR DOCUMENTO CRIADO AO PROCESSO EXISTENTE
                cSQL1.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                mySQL = ""
                mySQL = "insert into R_DEMAIL(ID_EMAIL,ID_DOC) values(" & xIDEmail & "," & DocNext & ")"
                cSQL1.JExecuteSQL(mySQL, True, False)
                If cSQL1.ErrorDescription <> "" Then
                    M_Log.ProcessError("SaveMessageAsMsg Principal", 0, cSQL1.ErrorDescription, mySQL, True)
                End If
                cSQL1.SqlCloseConnection()

                ' update com o caminho do email
                cSQL1.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                mySQL = ""
                ' Every selected item updates the same EMAILS row, so after several items
                ' FULLPATH_MSG holds the path of the last one saved.
                mySQL = "UPDATE EMAILS SET FULLPATH_MSG ='" & MyfileName & "' WHERE ID_EMAIL=" & xIDEmail
                cSQL1.JExecuteSQL(mySQL, True, False)
                If cSQL1.ErrorDescription <> "" Then
                    M_Log.ProcessError("SaveMessageAsMsg Principal", 0, cSQL1.ErrorDescription, mySQL, True)
                End If
                cSQL1.SqlCloseConnection()

            Next
        Catch ex As Exception
            ' The log entry carries only ex.Message, with an empty string in place of the SQL
            ' text.
            M_Log.ProcessError("SaveMessageAsMsg Principal", 0, ex.Message, "", True)
        End Try
    End Sub

    ''' <summary>
    ''' Archives only the selected item whose subject and send time match xSubject and xSentOn. It
    ''' then saves each of that item's non-image attachments as its own DOC row, and links all of
    ''' them to xIDEmail through R_DEMAIL.
    ''' </summary>
    Public Sub SaveMessageAsMsg_Array(xIDEmail As Int64, xIDDET As Int64, xSubject As String, xSentOn As String, Optional ByVal XDataEmail As Date = #12:00:00 AM#)

        Dim cSQL1 As New cSQL
        Dim myItem As Object
        Dim myMSG As Outlook.MailItem
        Dim VBCriarRotina As Boolean
        Dim DocToEmail As Int64
        Dim MyfileName As String
        Dim ContAttachments As Int64
        Dim Myx As Int64
        Dim NAno As Int64
        Dim NMes As Int32
        Dim NDia As Int32

        Try

            ' When XDataEmail is left at its default value, the folder and DATA column use today's
            ' date from Now instead.
            If XDataEmail <> #12:00:00 AM# Then
                NAno = XDataEmail.Year
                NMes = XDataEmail.Month
                NDia = XDataEmail.Day
            Else
                NAno = Now.Year
                NMes = Now.Month
                NDia = Now.Day
            End If

            For Each myItem In myApp.ActiveExplorer.Selection

                ' Both tests are exact, case-sensitive string comparisons made through late
                ' binding on Object. This means xSentOn must be in the same text form that
                ' SentOn.ToString produces.
                If myItem.subject.ToString = xSubject = True And myItem.SentOn.ToString = xSentOn = True Then

                    ' guardo o MSG
                    DocToEmail = 0
                    DocToEmail = JGetNextValue("DOC", "ID_DOC")

                    'gravar como documento
                    MyfileName = ""
                    MyfileName = Format(NAno, "0000") & "\" & Format(NMes, "00") & "\" 'signifca que não se trata de um caminho
                    VBCriarRotina = ((Dir(PP.DocPath & MyfileName, vbDirectory) = ""))
                    If VBCriarRotina = True Then
                        MkDir(PP.DocPath & MyfileName)
                    End If
                    ' The name is built as in SaveMessageAsMsg: the relative yyyy\MM\ folder, then
                    ' the eight-digit ID_DOC and .msg.
                    MyfileName = MyfileName & Format(DocToEmail, "00000000") & ".msg"

                    myStr = ""
                    myStr = PP.DocPath & MyfileName
                    ' myMSG keeps the item as a typed MailItem, which the attachment steps below
                    ' use.
                    myMSG = myItem
                    myMSG.SaveAs(myStr, Outlook.OlSaveAsType.olMSG)

                    ' Log arquivo
                    cSQL1.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                    Dim xDataS As String = ""
                    ' The message and its attachments all share this date in their DATA column.
                    xDataS = Format(NAno, "0000") & "-" & Format(NMes, "00") & "-" & Format(NDia, "00")
                    mySQL = ""
                    mySQL = "insert into DOC(ID_DOC,ID_DET,FULLPath,ID_VISUAL,DES,DATA,PADRAO,TRACKING,ID_DOC_FINAL,AUTO_TAGS,AUTO_OPENXML,KEYWORDS,ID_T_DOC) values(" & DocToEmail & "," & xIDDET & ",'" & MyfileName & "'," & 0 & ",'" & PreparaSQLString(myMSG.Subject) & "','" & xDataS & "',0,0,0,0,0,'',0)"
                    cSQL1.JExecuteSQL(mySQL, True, False)
                    If cSQL1.ErrorDescription <> "" Then
                        M_Log.ProcessError("SaveMessageAsMsg_Array Principal", 0, cSQL1.ErrorDescription, mySQL, True)
                    End If
                    cSQL1.SqlCloseConnection()

                    ' Criar relação do email para o documento(msg)
                    cSQL1.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                    mySQL = ""
                    mySQL = "insert into R_DEMAIL(ID_EMAIL,ID_DOC) values(" & xIDEmail & "," & DocToEmail & ")"
                    cSQL1.JExecuteSQL(mySQL, True, False)
                    If cSQL1.ErrorDescription <> "" Then
                        M_Log.ProcessError("SaveMessageAsMsg_Array Principal", 0, cSQL1.ErrorDescription, mySQL, True)
                    End If
                    cSQL1.SqlCloseConnection()

                    ' update com o caminho do email
                    cSQL1.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                    mySQL = ""
                    mySQL = "UPDATE EMAILS SET FULLPATH_MSG ='" & MyfileName & "' WHERE ID_EMAIL=" & xIDEmail
                    cSQL1.JExecuteSQL(mySQL, True, False)
                    If cSQL1.ErrorDescription <> "" Then
                        M_Log.ProcessError("SaveMessageAsMsg_Array Principal", 0, cSQL1.ErrorDescription, mySQL, True)
                    End If
                    cSQL1.SqlCloseConnection()

                    ' Existe anexos
                    ContAttachments = myMSG.Attachments.Count
                    If ContAttachments > 0 Then
                        For Myx = 1 To ContAttachments

                            'gravar como documento
                            idVisual = 0
                            ' tmpRS, ext and idVisual are module-level and are reset on each pass,
                            ' so values from the previous attachment don't carry over.
                            tmpRS = Nothing
                            ext = ""
                            mySQL = ""
                            ext = Get_FileExtension(myMSG.Attachments(Myx).FileName.ToString)
                            ' Attachments whose extension from Get_FileExtension is exactly jpg,
                            ' png or gif are skipped entirely: no file is written and no ID_DOC is
                            ' consumed.
                            If ext = "jpg" Or ext = "png" Or ext = "gif" Then
                                Continue For ' Se for imagem não cria registo
                            Else
                                cSQL1.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                                ' The first VISUAL row with a matching extensao supplies
                                ' ID_VISUAL. With no such row, idVisual stays at the 0 set above.
                                mySQL = "select * from VISUAL where extensao='" & Replace(ext, "'", "''") & "'"
                                tmpRS = cSQL1.JExecuteSQL(mySQL, True, False)
                                If Not IsNothing(tmpRS) Then
                                    tmpRS.Read()
                                    If tmpRS.HasRows Then
                                        idVisual = tmpRS.Item("ID_VISUAL")
                                    End If
                                End If
                                cSQL1.JEndExecuteSQL(tmpRS)
                                cSQL1.SqlCloseConnection()
                            End If

                            DocToEmail = 0
                            DocToEmail = JGetNextValue("DOC", "ID_DOC")

                            'gravar como documento
                            Caminho = ""
                            ' Unlike MyfileName, Caminho has no trailing backslash here, so the
                            ' separator is added both when saving and when building the stored
                            ' relative path. For example, ID 57 with ext pdf gives
                            ' yyyy\MM\00000057.pdf.
                            Caminho = Format(NAno, "0000") & "\" & Format(NMes, "00")
                            VBCriarRotina = ((Dir(PP.DocPath & Caminho, vbDirectory) = ""))
                            If VBCriarRotina = True Then
                                MkDir(PP.DocPath & Caminho)
                            End If

                            myStr = ""
                            myStr = PP.DocPath & Caminho
                            myMSG.Attachments(Myx).SaveAsFile(myStr & "\" & Format(DocToEmail, "00000000") & "." & ext)
                            Caminho = Caminho & "\" & Format(DocToEmail, "00000000") & "." & ext

                            cSQL1.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                            mySQL = ""
                            ' DES gets the trimmed attachment file name and ID_VISUAL the
                            ' looked-up value. Each attachment is linked to xIDEmail below, while
                            ' FULLPATH_MSG keeps pointing at the .msg.
                            mySQL = "INSERT INTO DOC(ID_DOC,ID_DET,fullPath,ID_VISUAL,DES,DATA,PADRAO,TRACKING,ID_DOC_FINAL,AUTO_TAGS,AUTO_OPENXML, KEYWORDS, ID_T_DOC) values(" & DocToEmail & "," & xIDDET & ",'" & Replace(Caminho, "'", "''") & "'," & idVisual & ",'" & PreparaSQLString(Trim(myMSG.Attachments(Myx).FileName.ToString)) & "','" & Format(NAno, "0000") & "-" & Format(NMes, "00") & "-" & Format(NDia, "00") & "',0,0,0,0,0,'',0)"
                            cSQL1.JExecuteSQL(mySQL, True, False)
                            If cSQL1.ErrorDescription <> "" Then
                                M_Log.ProcessError("SaveMessageAsMsg_Array Principal", 0, cSQL1.ErrorDescription, mySQL, True)
                            End If
                            cSQL1.SqlCloseConnection()

                            ' Criar relação do email para o documento
                            cSQL1.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                            mySQL = ""
                            mySQL = "INSERT INTO R_DEMAIL(ID_EMAIL,ID_DOC) values(" & xIDEmail & "," & DocToEmail & ")"
                            cSQL1.JExecuteSQL(mySQL, True, False)
                            If cSQL1.ErrorDescription <> "" Then
                                M_Log.ProcessError("SaveMessageAsMsg_Array Principal", 0, cSQL1.ErrorDescription, mySQL, True)
                            End If
                            cSQL1.SqlCloseConnection()

                        Next
                    End If

                    ' Processing stops after the first matching item, so other selected items with
                    ' the same subject and send time are not archived.
                    Exit For
                End If

            Next

        Catch ex As Exception
            ' Any exception from the casts, SaveAs, MkDir or SaveAsFile ends the whole procedure.
            ' Rows and files written before it remain.
            M_Log.ProcessError("SaveMessageAsMsg_Array Principal", 0, ex.Message, "", True)
        End Try

    End Sub

    ''' <summary>
    ''' Returns sName with each of / \ : ? " &lt; &gt; | replaced by sChr, so "a/b:c" with "_"
    ''' becomes "a_b_c". If a Replace throws, an empty string is returned, because sTmp is set only
    ''' after all replacements.
    ''' </summary>
    Private Function ReplaceCharsForFileName(ByVal sName As String, sChr As String) As String
        Dim sTmp As String

        sTmp = ""
        Try

            sName = Replace(sName, "/", sChr)
            sName = Replace(sName, "\", sChr)
            sName = Replace(sName, ":", sChr)
            sName = Replace(sName, "?", sChr)
            sName = Replace(sName, """", sChr)
            sName = Replace(sName, "<", sChr)
            sName = Replace(sName, ">", sChr)
            sName = Replace(sName, "|", sChr)

            sTmp = sName
        Catch ex As Exception

        End Try

        Return sTmp
    End Function

End Module
