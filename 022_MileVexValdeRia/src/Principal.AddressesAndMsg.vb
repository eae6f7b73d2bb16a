' Records which contacts an email was addressed to, and files Outlook messages and their
' attachments into the document store. Every database step goes through cSQL. GravaToCcBcc takes
' one kind of recipient address from module arrays, or the sender. It matches each address against
' PESSOAS, then ENT, then J_ENT, creates an ENT row when none matches, and writes one R_CEMAIL
' link per address. The two save routines write a selected Outlook item as a .msg file under
' PP.DocPath in a year\month folder, add a DOC row, link it to the email through R_DEMAIL and set
' EMAILS.FULLPATH_MSG. The array variant also stores non-image attachments as DOC rows of their
' own, and database errors reported by cSQL are logged through M_Log.ProcessError while processing
' carries on.
Imports Microsoft.Office.Interop
Imports MileVex.ValdeRiaLog

Partial Public Module Principal

    ''' <summary>
    ''' myTipo picks where the addresses come from and is also written as ID_TIPO: 1 reads
    ''' myArrayTo, 2 myArrayCc, 3 myArrayBcc and 4 uses myEmailSender. Any other value leaves the
    ''' list empty, so nothing is written. myIdEmailAux is the ID_EMAIL that every R_CEMAIL row
    ''' gets.
    ''' </summary>
    Public Sub GravaToCcBcc(myIdEmailAux As Long, myTipo As Long, Optional myEmailSender As String = "")
        Dim myLNIpessoas As New cSQL
        Dim mySQL As String

        Dim myIdPapel As Long
        Dim myIdEntidade As Long

        ' myContactos is filled from index 1 so its indexes line up with the source arrays; slot 0
        ' stays empty and is never processed.
        Dim myContactos() As TContactos
        ReDim myContactos(0)

        Dim xCount As Long
        Dim i As Long

        If myTipo = 1 Then
            ' Index 0 of the source array is skipped. For example, with UBound(myArrayTo) = 2,
            ' myContactos grows to indexes 0..2 and holds myArrayTo(1) and myArrayTo(2).
            xCount = UBound(myArrayTo)
            i = 1
            Do While i <= (xCount)
                ReDim Preserve myContactos(i)
                myContactos(i).Email = myArrayTo(i)
                i = i + 1
            Loop
        ElseIf myTipo = 2 Then
            xCount = UBound(myArrayCc)
            i = 1
            Do While i <= (xCount)
                ReDim Preserve myContactos(i)
                myContactos(i).Email = myArrayCc(i)
                i = i + 1
            Loop
        ElseIf myTipo = 3 Then
            xCount = UBound(myArrayBcc)
            i = 1
            Do While i <= (xCount)
                ReDim Preserve myContactos(i)
                myContactos(i).Email = myArrayBcc(i)
                i = i + 1
            Loop
        ElseIf myTipo = 4 Then
            ' The sender path always gives exactly one address at index 1, even when myEmailSender
            ' is left empty.
            i = 1
            ReDim Preserve myContactos(i)
            myContactos(i).Email = myEmailSender
        End If


        ' xCount is 0 when no addresses were copied, so the loop body does not run.
        xCount = UBound(myContactos)
        i = 1
        ' Each address is looked up in PESSOAS, then ENT, then J_ENT, and myOK stops the later
        ' lookups once one matches. A new ENT is created only when all three miss. Every lookup
        ' reads the whole table and compares in code, so one address can cost up to three full
        ' scans.
        Do While i <= (xCount)

            'Verificar na Pessoas
            Dim myOK As Boolean
            ' The reset is needed because a Dim inside a loop without an initializer keeps its
            ' value from the previous pass, so a match for one address would otherwise skip the
            ' lookups for the next.
            myOK = False
            With myLNIpessoas
                .SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                ' The filter only drops blank emails; the actual matching happens row by row
                ' below.
                mySQL = "SELECT * FROM PESSOAS WHERE EMAIL <> ''"
                Dim mydrPessoas As SqlClient.SqlDataReader = .JExecuteSQL(mySQL, True, False)

                If Not myLNIpessoas.ErrorDescription = "" Then
                    M_Log.ProcessError("GravaToCcBCC Module:Principal", 0, myLNIpessoas.ErrorDescription, mySQL, True, Trim(GetLoginUtilizador))
                Else
                    If Not IsNothing(mydrPessoas) Then
                        While mydrPessoas.Read()
                            If mydrPessoas.HasRows Then
                                If UCase(Trim(M_Cifrar.Cifrar(mydrPessoas("EMAIL"), False))) = UCase(Trim(myContactos(i).Email)) Then
                                    myOK = True
                                    myIdPapel = mydrPessoas("ID_PESSOA")

                                    ' A PESSOAS match is recorded with 0 in ID_TENT, while ENT and
                                    ' J_ENT matches use 1, so the R_CEMAIL.ID_PESSOA column holds
                                    ' either kind of id and ID_TENT tells them apart.
                                    mySQL = "INSERT INTO R_CEMAIL (ID_EMAIL,ID_PESSOA,ID_TENT,ID_TIPO) VALUES(" & myIdEmailAux & "," & mydrPessoas("ID_PESSOA") & ",0," & myTipo & ")"
                                    myLNIpessoas.JExecuteSQL(mySQL, True, False)

                                    If myLNIpessoas.ErrorDescription = "" Then
                                    Else
                                        M_Log.ProcessError("GravaToCcBcc Principal", 0, myLNIpessoas.ErrorDescription, mySQL, True, Trim(GetLoginUtilizador))
                                    End If
                                    ' Only the first matching row is used; later rows with the
                                    ' same address are ignored.
                                    Exit While
                                End If

                            End If
                        End While
                        .SqlCloseConnection()
                    End If
                End If
            End With

            'Else procurar entidade'
            If myOK = False Then
                With myLNIpessoas
                    .SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                    ' An ENT row matches on either EMAIL or EMAIL2.
                    mySQL = "SELECT * FROM ENT WHERE EMAIL <> '' OR EMAIL2 <> ''"
                    Dim mydrPessoas As SqlClient.SqlDataReader = .JExecuteSQL(mySQL, True, False)

                    If Not myLNIpessoas.ErrorDescription = "" Then
                        M_Log.ProcessError("GravaToCcBcc Module:Principal", 0, myLNIpessoas.ErrorDescription, mySQL, True, Trim(GetLoginUtilizador))
                    Else
                        If Not IsNothing(mydrPessoas) Then
                            While mydrPessoas.Read()
                                If mydrPessoas.HasRows Then
                                    If UCase(Trim(mydrPessoas("EMAIL"))) = UCase(Trim(myContactos(i).Email)) Or UCase(Trim(mydrPessoas("EMAIL2"))) = UCase(Trim(myContactos(i).Email)) Then
                                        myOK = True
                                        myIdEntidade = mydrPessoas("ID_ENT")

                                        mySQL = "insert into R_CEMAIL (ID_EMAIL,ID_PESSOA,ID_TENT,ID_TIPO) values(" &
                                            myIdEmailAux & "," & mydrPessoas("ID_ENT") & ",1," & myTipo & ")"
                                        myLNIpessoas.JExecuteSQL(mySQL, True, False)

                                        If myLNIpessoas.ErrorDescription = "" Then
                                        Else
                                            M_Log.ProcessError("GravaToCcBcc Principal", 0, myLNIpessoas.ErrorDescription, mySQL, True, Trim(GetLoginUtilizador))
                                        End If

                                        Exit While
                                    End If

                                End If
                            End While
                            .SqlCloseConnection()
                        End If
                    End If
                End With

            End If

            'Else procurar J_ENT'
            If myOK = False Then
                With myLNIpessoas
                    .SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                    ' J_ENT is searched the same way as ENT, and its ID_ENT is recorded with
                    ' ID_TENT 1 as well.
                    mySQL = "SELECT * FROM J_ENT WHERE EMAIL <> '' OR EMAIL2 <> ''"
                    Dim mydrPessoas As SqlClient.SqlDataReader = .JExecuteSQL(mySQL, True, False)

                    If Not IsNothing(mydrPessoas) Then
                        While mydrPessoas.Read()
                            If mydrPessoas.HasRows Then
                                If UCase(Trim(mydrPessoas("EMAIL"))) = UCase(Trim(myContactos(i).Email)) Or UCase(Trim(mydrPessoas("EMAIL2"))) = UCase(Trim(myContactos(i).Email)) Then
                                    myOK = True
                                    myIdEntidade = mydrPessoas("ID_ENT")

                                    mySQL = "insert into R_CEMAIL (ID_EMAIL,ID_PESSOA,ID_TENT,ID_TIPO) values(" &
                                        myIdEmailAux & "," & mydrPessoas("ID_ENT") & ",1," & myTipo & ")"
                                    myLNIpessoas.JExecuteSQL(mySQL, True, False)

                                    If myLNIpessoas.ErrorDescription = "" Then
                                    Else
                                        M_Log.ProcessError("GravaToCcBcc Principal", 0, myLNIpessoas.ErrorDescription, mySQL, True, Trim(GetLoginUtilizador))
                                    End If
                                    Exit While
                                End If

                            End If
                        End While
                        .JEndExecuteSQL(mydrPessoas)
                        .SqlCloseConnection()
                    End If
                End With
            End If


            'Inserir nas entidades'
            If myOK = False Then
                ' JGetNextValue supplies the new ENT id. A value of 0 or less skips both the
                ' insert and the R_CEMAIL link, so the address is left unrecorded.
                myIdEntidade = JGetNextValue("ENT", "ID_ENT")
                If myIdEntidade > 0 Then
                    ' hoje holds the yyyy-MM-dd text, so the date written into the SQL does not
                    ' depend on the current culture's date format.
                    Dim hoje As String = Date.Today.ToString("yyyy-MM-dd")
                    ' The address serves as both NOME and EMAIL, with single quotes doubled for
                    ' the SQL literal. ID_T_ENT is fixed at 5 and EXTINTO at 0, and both the
                    ' insertion date and the change date are today.
                    mySQL = "insert into ENT(ID_ENT,NOME,MORADA,LOCALIDADE,CPOSTAL,TELEFONE1,TELEFONE2,FAX,CONTACTO,ID_T_ENT,EMAIL,EXTINTO,OBSERVA,EMAIL2,LOCALMORADA,DATAINSERCAO,DATAALTERACAO,WEBPAGE) values(" & myIdEntidade & _
                        ",'" & Replace(myContactos(i).Email, "'", "''") & "', '', '', '', '', '', '', '', 5, '" & Replace(myContactos(i).Email, "'", "''") & "', 0, '', '', ''," & _
                        "'" & hoje & "','" & hoje & "', '')"

                    With myLNIpessoas
                        .JExecuteSQL(mySQL, True, False)
                        If Not myLNIpessoas.ErrorDescription = "" Then
                            M_Log.ProcessError("GravaToCcBcc Principal", 0, myLNIpessoas.ErrorDescription, mySQL, True, Trim(GetLoginUtilizador))
                        End If
                        ' The R_CEMAIL link is written only when the ENT insert left ErrorNumber
                        ' at 0.
                        If .ErrorNumber = 0 Then
                            mySQL = "insert into R_CEMAIL (ID_EMAIL,ID_PESSOA,ID_TENT,ID_TIPO) values(" & myIdEmailAux & "," & myIdEntidade & ",1," & myTipo & ")"
                            myLNIpessoas.JExecuteSQL(mySQL, True, False)
                            If Not myLNIpessoas.ErrorDescription = "" Then
                                M_Log.ProcessError("GravaToCcBcc Principal", 0, myLNIpessoas.ErrorDescription, mySQL, True, Trim(GetLoginUtilizador))
                            End If
                        End If
                    End With
                End If
            End If

            i = i + 1
        Loop

    End Sub

    ''' <summary>
    ''' Saves every item in the active explorer's selection, not just one, and links each to
    ''' xIDEmail. xData gives both the year\month folder and the DOC.DATA value, and xIDDET is
    ''' stored as ID_DET on each DOC row.
    ''' </summary>
    Public Sub SaveMessageAsMsg(xIDEmail As Long, xIDDET As Long, xData As Date)
        Dim myStrPath As String
        Dim myLNIdoc As New cSQL
        Dim myIdDoc As Long
        Dim myMI As Outlook.MailItem
        Dim xAno As Long = 0
        Dim xMes As Integer = 0
        Dim xDia As Integer = 0

        ' Any failure, including a selected item that is not a MailItem at the cast, ends the
        ' remaining items and is written to the log.
        Try
            ' The date is split once so that the folder path and the SQL date use the same year,
            ' month and day.
            xAno = xData.Year
            xMes = xData.Month
            xDia = xData.Day

            For Each CurrentItem As Object In myApp.ActiveExplorer.Selection
                myIdDoc = 0
                ' Each saved file gets a fresh DOC id, which also becomes its file name.
                myIdDoc = JGetNextValue("DOC", "ID_DOC")
                myStrPath = ""
                ' The relative folder is a four-digit year and a two-digit month, so month 3
                ' becomes 03. The folder under PP.DocPath is created when Dir$ finds nothing
                ' there.
                myStrPath = Format(xAno, "0000") & "\" & Format(xMes, "00") & "\"
                If Dir$(PP.DocPath & myStrPath, vbDirectory) = "" Then
                    MkDir(PP.DocPath & myStrPath)
                End If
                ' Ids are zero-padded to eight digits, so 42 becomes 00000042.msg. Only this
                ' relative part goes into the database; PP.DocPath is prefixed just to write the
                ' file.
                myStrPath = myStrPath & Format(myIdDoc, "00000000") & ".msg"

                ' myStr and mySQL are module-level, so their values carry over between steps and
                ' calls.
                myStr = ""

                myStr = PP.DocPath & myStrPath
                myMI = CurrentItem
                myMI.SaveAs(myStr, Outlook.OlSaveAsType.olMSG)
                'Inserir DOC'
                With myLNIdoc
                    .SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                    mySQL = ""
                    ' For the message itself ID_VISUAL is 0, and DES is the subject passed through
                    ' PreparaSQLString. DATA is xData written as yyyy-MM-dd.
                    mySQL = "insert into DOC(ID_DOC,ID_DET,FULLPath,ID_VISUAL,DES,DATA,PADRAO,TRACKING,ID_DOC_FINAL,AUTO_TAGS,AUTO_OPENXML,KEYWORDS,ID_T_DOC) values(" & _
                        myIdDoc & "," & xIDDET & ",'" & _
                        myStrPath & "'," & 0 & ",'" & PreparaSQLString(myMI.Subject) & "','" & _
                        Format(xAno, "0000") & "-" & Format(xMes, "00") & "-" & Format(xDia, "00") & "'" & ",0,0,0,0,0,'',0)"

                    .JExecuteSQL(mySQL, True, False)
                    If Not myLNIdoc.ErrorDescription = "" Then
                        M_Log.ProcessError("SaveMessageAsMsg Principal", 0, myLNIdoc.ErrorDescription, mySQL, True, Trim(GetLoginUtilizador))
                    End If
                    .SqlCloseConnection()
                End With
                'Inserir ID_DOC em R_DEMAIL
                With myLNIdoc
                    .SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                    mySQL = ""
                    ' R_DEMAIL ties the new document to the email.
                    mySQL = "insert into R_DEMAIL(ID_EMAIL,ID_DOC) values(" & xIDEmail & "," & myIdDoc & ")"
                    .JExecuteSQL(mySQL, True, False)
                    If Not myLNIdoc.ErrorDescription = "" Then
                        M_Log.ProcessError("SaveMessageAsMsg Principal", 0, myLNIdoc.ErrorDescription, mySQL, True, Trim(GetLoginUtilizador))
                    End If
                    .SqlCloseConnection()
                End With

                With myLNIdoc
                    .SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                    mySQL = ""
                    ' FULLPATH_MSG is rewritten for each selected item, so with several items
                    ' selected it ends up holding the path of the last one.
                    mySQL = "UPDATE EMAILS SET FULLPATH_MSG ='" & myStrPath & "' WHERE ID_EMAIL=" & xIDEmail
                    .JExecuteSQL(mySQL, True, False)
                    If Not myLNIdoc.ErrorDescription = "" Then
                        M_Log.ProcessError("SaveMessageAsMsg Principal", 0, myLNIdoc.ErrorDescription, mySQL, True, Trim(GetLoginUtilizador))
                    End If
                    .SqlCloseConnection()
                End With
            Next

        Catch ex As Exception
            ' mySQL holds whatever statement was built last, possibly by an earlier step or call,
            ' and is logged with the exception text.
            M_Log.ProcessError("SaveMessageAsMsg Principal", 0, ex.Message, mySQL, True, Trim(GetLoginUtilizador))
        End Try

    End Sub

    ''' <summary>
    ''' Files only the first selected item whose subject and SentOn text equal xSubject and xSentOn,
    ''' then that item's attachments, and returns. If no item matches, nothing is written.
    ''' </summary>
    Public Sub SaveMessageAsMsg_Array(xIDEmail As Long, xIDDET As Long, xSubject As String, xSentOn As String, Optional XDataEmail As Date = Nothing)
        Dim myStrPath As String
        Dim myLNIdoc As New cSQL
        Dim myIdDoc As Long
        Dim myMI As Outlook.MailItem
        Dim xAno As Long
        Dim xMes As Integer
        Dim xDia As Integer

        Try
            ' An omitted XDataEmail is the default Date, which compares equal to Nothing, so
            ' today's date is used for the folder and DOC.DATA instead.
            If XDataEmail <> Nothing Then
                xAno = XDataEmail.Year
                xMes = XDataEmail.Month
                xDia = XDataEmail.Day
            Else
                xAno = Now.Year
                xMes = Now.Month
                xDia = Now.Day
            End If

            For Each CurrentItem As Object In myApp.ActiveExplorer.Selection
                ' Subject and SentOn are read late-bound and compared as strings, so xSentOn must
                ' match SentOn.ToString exactly, in the format that call produces.
                If CurrentItem.subject.ToString = xSubject And CurrentItem.SentOn.ToString = xSentOn Then
                    myIdDoc = 0
                    myIdDoc = JGetNextValue("DOC", "ID_DOC")
                    myStrPath = ""
                    myStrPath = Format(xAno, "0000") & "\" & Format(xMes, "00") & "\"
                    If Dir$(PP.DocPath & myStrPath, vbDirectory) = "" Then
                        MkDir(PP.DocPath & myStrPath)
                    End If
                    myStrPath = myStrPath & Format(myIdDoc, "00000000") & ".msg"

                    myStr = ""

                    myStr = PP.DocPath & myStrPath
                    myMI = CurrentItem
                    myMI.SaveAs(myStr, Outlook.OlSaveAsType.olMSG)
                    'Inserir DOC'
                    With myLNIdoc
                        .SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                        Dim myDataAux As String
                        myDataAux = ""
                        ' myDataAux is the yyyy-MM-dd form that SaveMessageAsMsg writes into
                        ' DOC.DATA.
                        myDataAux = Format(xAno, "0000") & "-" & Format(xMes, "00") & "-" & Format(xDia, "00")
                        mySQL = ""
                        mySQL = "insert into DOC(ID_DOC,ID_DET,FULLPath,ID_VISUAL,DES,DATA,PADRAO,TRACKING,ID_DOC_FINAL,AUTO_TAGS,AUTO_OPENXML,KEYWORDS,ID_T_DOC) values(" & _
                            myIdDoc & "," & xIDDET & ",'" & _
                            myStrPath & "'," & 0 & ",'" & PreparaSQLString(myMI.Subject) & "','" & _
                            myDataAux & "',0,0,0,0,0,'',0)"

                        .JExecuteSQL(mySQL, True, False)
                        If Not myLNIdoc.ErrorDescription = "" Then
                            M_Log.ProcessError("SaveMessageAsMsg_Array Principal", 0, myLNIdoc.ErrorDescription, mySQL, True, Trim(GetLoginUtilizador))
                        End If
                        .SqlCloseConnection()
                    End With
                    'Inserir ID_DOC em R_DEMAIL
                    With myLNIdoc
                        .SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                        mySQL = ""
                        mySQL = "insert into R_DEMAIL(ID_EMAIL,ID_DOC) values(" & xIDEmail & "," & myIdDoc & ")"
                        .JExecuteSQL(mySQL, True, False)
                        If Not myLNIdoc.ErrorDescription = "" Then
                            M_Log.ProcessError("SaveMessageAsMsg_Array Principal", 0, myLNIdoc.ErrorDescription, mySQL, True, Trim(GetLoginUtilizador))
                        End If
                        .SqlCloseConnection()
                    End With

                    With myLNIdoc
                        .SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                        mySQL = ""
                        mySQL = "UPDATE EMAILS SET FULLPATH_MSG ='" & myStrPath & "' WHERE ID_EMAIL=" & xIDEmail
                        .JExecuteSQL(mySQL, True, False)
                        If Not myLNIdoc.ErrorDescription = "" Then
                            M_Log.ProcessError("SaveMessageAsMsg_Array Principal", 0, myLNIdoc.ErrorDescription, mySQL, True, Trim(GetLoginUtilizador))
                        End If
                        .SqlCloseConnection()
                    End With


                    ' Each non-image attachment becomes its own DOC row and R_DEMAIL link for the
                    ' same email. Outlook's Attachments collection is indexed from 1.
                    If myMI.Attachments.Count > 0 Then
                        Dim xx As Long
                        For xx = 1 To myMI.Attachments.Count
                            'CONVERGE KEY VISUAL EXTENSOES'
                            idVisual = 0
                            Dim drLE As SqlClient.SqlDataReader = Nothing
                            ext = ""
                            mySQL = ""
                            ' ext comes from Get_FileExtension and is also used as the stored
                            ' file's extension.
                            ext = Get_FileExtension(myMI.Attachments.Item(xx).FileName.ToString)

                            ' Attachments whose ext is exactly jpg, png or gif jump to the label
                            ' at the end of the loop body, so they take no DOC id and get no rows.
                            If ext = "jpg" Or ext = "png" Or ext = "gif" Then 'Exclusão de imagens'
                                GoTo SaltoRecebidoAsImagemArray
                            End If

                            With myLNIdoc
                                .SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                                ' ID_VISUAL is taken from the first VISUAL row for the extension.
                                ' When there is no row, idVisual stays 0 from the reset above.
                                mySQL = "select * from VISUAL where extensao='" & Replace(ext, "'", "''") & "'"
                                drLE = .JExecuteSQL(mySQL, True, False)

                                If Not IsNothing(drLE) Then
                                    drLE.Read()
                                    If drLE.HasRows Then
                                        idVisual = drLE.Item("ID_VISUAL")
                                    End If
                                End If
                                .JEndExecuteSQL(drLE)
                                .SqlCloseConnection()
                            End With
                            'Inserir
                            myIdDoc = 0
                            myIdDoc = JGetNextValue("DOC", "ID_DOC")
                            Caminho = ""
                            ' Unlike myStrPath, Caminho has no trailing backslash, so the
                            ' separator is added both when saving and when building the stored
                            ' path. For example, id 43 with ext pdf gives the folder followed by
                            ' \00000043.pdf.
                            Caminho = Format(xAno, "0000") & "\" & Format(xMes, "00")
                            If Dir$(PP.DocPath & Caminho, vbDirectory) = "" Then
                                MkDir(PP.DocPath & Caminho)
                            End If
                            myStr = ""
                            myStr = PP.DocPath & Caminho
                            myMI.Attachments.Item(xx).SaveAsFile(myStr & "\" & Format(myIdDoc, "00000000") & "." & ext)

                            Caminho = Caminho & "\" & Format(myIdDoc, "00000000") & "." & ext

                            With myLNIdoc
                                .SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                                mySQL = ""
                                ' The attachment's DOC row carries the looked-up idVisual and the
                                ' trimmed file name as DES, with the same date as the message row.
                                mySQL = "INSERT INTO DOC(ID_DOC,ID_DET,fullPath,ID_VISUAL,DES,DATA,PADRAO,TRACKING,ID_DOC_FINAL,AUTO_TAGS,AUTO_OPENXML, KEYWORDS, ID_T_DOC) values(" & _
                                    myIdDoc & "," & xIDDET & ",'" & _
                                    Replace(Caminho, "'", "''") & "'," & idVisual & ",'" & PreparaSQLString(Trim(myMI.Attachments.Item(xx).FileName.ToString)) & "','" & _
                                    Format(xAno, "0000") & "-" & Format(xMes, "00") & "-" & Format(xDia, "00") & "',0,0,0,0,0,'',0)"
                                .JExecuteSQL(mySQL, True, False)
                                If Not myLNIdoc.ErrorDescription = "" Then
                                    M_Log.ProcessError("SaveMessageAsMsg_Array Principal", 0, myLNIdoc.ErrorDescription, mySQL, True, Trim(GetLoginUtilizador))
                                End If
                                .SqlCloseConnection()
                            End With

                            'Inserir nos R_DEMAIL'
                            With myLNIdoc
                                .SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                                mySQL = ""
                                mySQL = "INSERT INTO R_DEMAIL(ID_EMAIL,ID_DOC) values(" & xIDEmail & "," & myIdDoc & ")"
                                .JExecuteSQL(mySQL, True, False)
                                If Not myLNIdoc.ErrorDescription = "" Then
                                    M_Log.ProcessError("SaveMessageAsMsg_Array Principal", 0, myLNIdoc.ErrorDescription, mySQL, True, Trim(GetLoginUtilizador))
                                End If
                                .SqlCloseConnection()
                            End With
SaltoRecebidoAsImagemArray:
                        Next
                    End If

                    ' Returning here makes the first matching item the only one processed.
                    Exit Sub
                End If
            Next

        Catch ex As Exception
            ' As in SaveMessageAsMsg, the exception ends the remaining work, and the last built
            ' mySQL is logged with its message.
            M_Log.ProcessError("SaveMessageAsMsg_Array Principal", 0, ex.Message, mySQL, True, Trim(GetLoginUtilizador))
        End Try

    End Sub

End Module
