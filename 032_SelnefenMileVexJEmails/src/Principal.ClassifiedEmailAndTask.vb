' Records a classified email in the database as either a task or a procedural act, and builds a
' matching item through myApp, with its attachments filed on disk. Grava_EmailClassificado takes
' its start, end and duration from the module's sent-item tags, from myData or from the clock. It
' writes a DET row through GravarDET and links that row in TAREFAS or ACTOS. GravaTask copies
' checked attachments into a year\month folder under PP.DocPath with DOC rows, fills and assigns
' the item, then writes OBS, DET and TAREFA or ACTO rows and points the DOC rows at the new DET.
' Both routines open a cSQL connection from PP settings and share module variables such as mySQL
' and tmpRS.
Imports System.Data.SqlClient
Imports Selnefen.MileVex.ValdeRiaLog

Partial Public Module Principal

    '========================================
    ' ESTA PARTE ABRANGE AS CONFIGURAÇÕES
    '========================================

    '=====================
    ' APP GLOBALS
    '=====================

    'colocação de Tarefas

    'Ficheiros

    '=================================================================================================
    Public Function Grava_EmailClassificado(ByVal myID As Long, ByVal myDes As String, ByVal myData As String, ByVal ETAREFA As Boolean, Optional ByVal myHora1 As Long = 0, Optional ByVal myMin1 As Long = 0, Optional ByVal mySeg1 As Long = 0) As Long
        Dim myIDProcessData As Long = 0
        Dim myIDDB As Long = 0
        Dim myIDACTTASK As Long = 0
        Dim myEstado As Long = 0

        Dim CurrRDS2 As New cSQL

        Dim tmpdatai As DateTime = DateTime.Now

        Dim ano1 As Integer = 0
        Dim mes1 As Integer = 0
        Dim dia1 As Integer = 0

        Dim DATAAV1 As Double = 0

        Dim DATAINI1 As Double = 0
        Dim DATAINI2 As Double = 0
        Dim DATAFIM1 As Double = 0

        Dim DURACAO1 As Long = 0

        ' Both sent-item tags must be set for the explicit start and end path. Finally clears
        ' them, so each pair is used by one call only, and later calls fall back to myData or the
        ' clock.
        If myTagItemSent_DataTimei <> "" And myTagItemSent_DataTimef <> "" Then
            'data/hora inicial
            myTagItemSent_DataTimei = Replace(myTagItemSent_DataTimei, " ", "")
            myTagItemSent_DataTimei = Replace(myTagItemSent_DataTimei, ":", "")

            ' After spaces and colons are stripped, the tag is read by position: characters 1-4
            ' are the year, 5-6 the month, 7-8 the day, 9-10 the hour and 11-12 the minute. Val
            ' turns a missing or non-numeric piece into 0. Seconds always come from the moment the
            ' function started, not from the tag.
            ano1 = CInt(Val(myLeft(myTagItemSent_DataTimei, 4)))
            mes1 = CInt(Val(Mid(myTagItemSent_DataTimei, 5, 2)))
            dia1 = CInt(Val(Mid(myTagItemSent_DataTimei, 7, 2)))
            myHora1 = CLng(Val(Mid(myTagItemSent_DataTimei, 9, 2)))
            myMin1 = CLng(Val(Mid(myTagItemSent_DataTimei, 11, 2)))
            mySeg1 = tmpdatai.Second

            ' Counts minutes from a rough origin with 365-day years and 31-day months; only the
            ' difference is used. Example: 09:30 to 11:00 on one day gives 660 - 570 = 90. Across
            ' a month end the 31-day rule adds days, so day 30 of a 30-day month to day 1 of the
            ' next gives 2880 minutes, not 1440.
            Dim myMinutos1 As Long = ano1 * 365 * 24 * 60 + mes1 * 31 * 24 * 60 + dia1 * 24 * 60 + myHora1 * 60 + myMin1

            ' On this path the warning value and both start values are identical; only the end
            ' value differs.
            DATAAV1 = DateParts2DataHora(ano1, mes1, dia1, myHora1, myMin1, mySeg1)
            DATAINI1 = DateParts2DataHora(ano1, mes1, dia1, myHora1, myMin1, mySeg1)
            DATAINI2 = DateParts2DataHora(ano1, mes1, dia1, myHora1, myMin1, mySeg1)

            ano1 = 0
            mes1 = 0
            dia1 = 0
            myHora1 = 0
            myMin1 = 0

            'data/hora final
            myTagItemSent_DataTimef = Replace(myTagItemSent_DataTimef, " ", "")
            myTagItemSent_DataTimef = Replace(myTagItemSent_DataTimef, ":", "")

            ano1 = CInt(Val(myLeft(myTagItemSent_DataTimef, 4)))
            mes1 = CInt(Val(Mid(myTagItemSent_DataTimef, 5, 2)))
            dia1 = CInt(Val(Mid(myTagItemSent_DataTimef, 7, 2)))
            myHora1 = CLng(Val(Mid(myTagItemSent_DataTimef, 9, 2)))
            myMin1 = CLng(Val(Mid(myTagItemSent_DataTimef, 11, 2)))
            mySeg1 = tmpdatai.Second

            Dim myMinutos2 As Long = ano1 * 365 * 24 * 60 + mes1 * 31 * 24 * 60 + dia1 * 24 * 60 + myHora1 * 60 + myMin1

            DATAFIM1 = DateParts2DataHora(ano1, mes1, dia1, myHora1, myMin1, mySeg1)

            ' An end earlier than the start would give a negative span, so it is clamped to 0. On
            ' the other branch DURACAO1 stays 0.
            DURACAO1 = myMinutos2 - myMinutos1
            If DURACAO1 < 0 Then DURACAO1 = 0
        Else
            ' Without the tags, myData is read with the same positional layout but without
            ' stripping. It is used only when myTagCriaDiligencia is 1 and CheckRule3_Data agrees;
            ' otherwise every part comes from the clock captured on entry.
            If myTagCriaDiligencia = 1 And CheckRule3_Data() Then
                ano1 = CInt(Val(myLeft(myData, 4)))
                mes1 = CInt(Val(Mid(myData, 5, 2)))
                dia1 = CInt(Val(Mid(myData, 7, 2)))
                myHora1 = CLng(Val(Mid(myData, 9, 2)))
                myMin1 = CLng(Val(Mid(myData, 11, 2)))
                mySeg1 = tmpdatai.Second
            Else
                ano1 = tmpdatai.Year
                mes1 = tmpdatai.Month
                dia1 = tmpdatai.Day
                myHora1 = tmpdatai.Hour
                myMin1 = tmpdatai.Minute
                mySeg1 = tmpdatai.Second
            End If

            DATAAV1 = DateParts2DataHora(ano1, mes1, dia1, myHora1, myMin1, mySeg1)
            DATAINI1 = DateParts2DataHora(ano1, mes1, dia1, myHora1, myMin1, mySeg1)
            DATAINI2 = DateParts2DataHora(ano1, mes1, dia1, myHora1, myMin1, mySeg1)

            ' When CheckRule4_Data holds, the end value is built from all-zero parts instead of
            ' copying the start.
            If CheckRule4_Data() Then
                DATAFIM1 = DateParts2DataHora(0, 0, 0, 0, 0, 0)
            Else
                DATAFIM1 = DateParts2DataHora(ano1, mes1, dia1, myHora1, myMin1, mySeg1)
            End If
        End If

        Try
            ' The connection is closed in Finally whether or not the inserts succeed.
            CurrRDS2.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

            ' Only the first 250 characters of the description are stored.
            If Len(myDes) > 250 Then myDes = Mid(myDes, 1, 250)

            If ETAREFA = True Then
                'CRIA A TAREFA
                myIDDB = GravarDET(0, 0, ID_PESSOA_IDUSERCORRENTE, 0, myDes, 0, 1, 0, DURACAO1, 0, DATAAV1, DATAINI1, DATAINI2, DATAFIM1, 0)
                If myIDDB > 0 Then
                    ' Gets the next free ID_TAREFA through cSQL. myID is stored as ID_PASTA for a
                    ' task and as ID_PROC for an act.
                    myIDACTTASK = CurrRDS2.JGetNextValue("TAREFAS", "ID_TAREFA")

                    mySQL = ""
                    mySQL = "INSERT INTO TAREFAS(ID_TAREFA,ID_PASTA,ID_DET) VALUES (" & myIDACTTASK & "," & myID & "," & myIDDB & ")"
                    CurrRDS2.JExecuteSQL(mySQL, True, False)
                    ' Failures are read from ErrorDescription after the insert. On a failure it is
                    ' logged, Exit Try jumps to Finally, and the DET id is still returned.
                    If CurrRDS2.ErrorDescription <> "" Then
                        M_Log.ProcessError("Grava_EmailClassificado Principal", 0, CurrRDS2.ErrorDescription, mySQL, True)
                        Exit Try
                    End If
                End If

            Else
                'CRIA O ACTO
                myIDDB = GravarDET(0, 0, ID_PESSOA_IDUSERCORRENTE, 0, myDes, 0, 2, 0, DURACAO1, 0, DATAAV1, DATAINI1, DATAINI2, DATAFIM1, 0)
                If myIDDB > 0 Then
                    ' Mirrors the task branch: a new ID_ACTO links myID, as ID_PROC, to the DET
                    ' row.
                    myIDACTTASK = CurrRDS2.JGetNextValue("ACTOS", "ID_ACTO")

                    mySQL = ""
                    mySQL = "INSERT INTO ACTOS(ID_ACTO,ID_PROC,ID_DET) VALUES (" & myIDACTTASK & "," & myID & "," & myIDDB & ")"
                    CurrRDS2.JExecuteSQL(mySQL, True, False)
                    If CurrRDS2.ErrorDescription <> "" Then
                        M_Log.ProcessError("Grava_EmailClassificado Principal", 0, CurrRDS2.ErrorDescription, mySQL, True)
                        Exit Try
                    End If
                End If

            End If

        Catch ex As Exception
            M_Log.ProcessError("Grava_EmailClassificado", 0, ex.Message, ex.ToString(), True)
        Finally
            ' The tags are cleared here even after an error, so one call's start and end times
            ' never carry into the next call.
            myTagItemSent_DataTimei = ""
            myTagItemSent_DataTimef = ""

            ' The result is whatever GravarDET returned: 0 if no DET was created or an exception
            ' came before it.
            myEstado = myIDDB
            CurrRDS2.SqlCloseConnection()
            CurrRDS2 = Nothing
        End Try

        Return myEstado

    End Function



    '============================================
    '=====================================================
    ' ESTA PARTE ABRANGE TODAS AS FUNÇÕES EXTERNAS A VB
    '=====================================================

    '===================================================================================================================================================================
    Public Function Get_FileExtension(ByVal Str2Process As String) As String
        ' Any runtime error jumps to Err_Trap, which resumes at Exit_Here and leaves without
        ' setting a result. The caller then gets Nothing instead of an exception.
        On Error GoTo Err_Trap

        Dim InPosic As Long
        Dim i1 As Long
        Dim ExtStr As String = ""

        InPosic = 0
        ' Scans backwards from the last character. The first "." found marks the extension, while
        ' a "\" found first means the last path segment has no dot. Examples: "x\a.tar.gz" gives
        ' "gz"; "x\v1.2\readme" gives ""; "name." gives "" because Mid past the end is empty.
        For i1 = Len(Str2Process) To 1 Step -1

            If Mid(Str2Process, i1, 1) = "." Then
                InPosic = i1
                Exit For
            End If

            If Mid(Str2Process, i1, 1) = "\" Then
                Exit For
            End If

        Next

        If InPosic > 0 Then
            ExtStr = Mid(Str2Process, InPosic + 1)
        End If

        Return (ExtStr)

Exit_Here:
        Exit Function

Err_Trap:
        Resume Exit_Here

    End Function

    ''' <summary>
    ''' Files the attachments, fills and assigns the item, then classifies it in the database. The
    ''' attachment pass must run first, because the final DOC update reads the myIdDoc values it
    ''' stores. myId is handed on to GravarTAREFA or GravarACTOS.
    ''' </summary>
    Public Sub GravaTask(ByVal myIdCliente As Long, ByVal eTarefa As Boolean, ByVal myId As Long, ByVal mySubject As String, ByVal myBody As String, ByVal dtInicio1 As String, ByVal dtInicio2 As String, ByVal dtAvisar1 As String, ByVal dtAvisar2 As String, ByVal dtExecutar1 As String, ByVal dtExecutar2 As String, Optional ByVal strAttendees As String = "", Optional ByVal myExecutante As Long = 0)
        Dim ttInicio As String = ""
        Dim teInicio As String = ""
        Dim tAvisar As String = ""

        Dim Cntr As Integer

        Dim iDET As Long = 0
        Dim iOBS As Long = 0
        Dim iACTO As Long = 0
        Dim iTAREFA As Long = 0
        Dim ID_EXECUTANTE As Long = 0

        Dim tmpStr As String
        Dim i As Long
        Dim i1 As Integer
        Dim Info2Show As String

        Dim CurrRDS2 As New cSQL

        ttInicio = ""
        teInicio = ""
        tAvisar = ""

        ' Joins each date and time pair into one compact string, dropping dashes from the date and
        ' colons from the time, so a time of "09:30" adds "0930". These strings, not the trimmed
        ' originals, go to GravarDET.
        ttInicio = Trim(Replace(dtInicio1, "-", "")) & Trim(Replace(dtInicio2, ":", ""))
        tAvisar = Trim(Replace(dtAvisar1, "-", "")) & Trim(Replace(dtAvisar2, ":", ""))
        teInicio = Trim(Replace(dtExecutar1, "-", "")) & Trim(Replace(dtExecutar2, ":", ""))


        Dim myItem

        ' The item gets its attachments, subject, dates, reminder and assignment below, and is
        ' closed before any database classification.
        myItem = myApp.CreateItem(3)

        '===========================================================================
        'Ficheiros (att)

        If UBound(myTmpAttachments) > 0 Then

            Cntr = 0
            ' Index 0 is never read; only entries with myCheck set are copied and registered.
            For i = 1 To UBound(myTmpAttachments)
                'Objecto que adiciona o ficheiro respectivo do Email à DATABASE

                If myTmpAttachments(i).myCheck Then
                    ' A connection is opened for each checked attachment and closed at the end of
                    ' that iteration.
                    CurrRDS2.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

                    Cntr = Cntr + 1

                    ' idVisual, tmpRS, ext, mySQL, idoc, Caminho and myStr are not declared in
                    ' this Sub. They are shared module state and are reset before each use.
                    idVisual = 0
                    tmpRS = Nothing
                    ext = ""
                    mySQL = ""

                    ext = Get_FileExtension(myTmpAttachments(i).myPathName)

                    ' Single quotes in the extension are doubled. idVisual stays 0 when VISUAL has
                    ' no row for the extension.
                    mySQL = "select * from VISUAL where extensao='" & Replace(ext, "'", "''") & "'"
                    tmpRS = CurrRDS2.JExecuteSQL(mySQL, True, False)
                    If Not IsNothing(tmpRS) Then
                        tmpRS.Read()

                        If tmpRS.HasRows Then
                            idVisual = tmpRS("ID_VISUAL")
                        End If
                    End If
                    CurrRDS2.JEndExecuteSQL(tmpRS)

                    idoc = 0
                    ' The id is kept on the attachment so that, after classification, the UPDATE
                    ' can point this DOC row at the new DET.
                    idoc = JGetNextValue("DOC", "ID_DOC")

                    myTmpAttachments(i).myIdDoc = idoc

                    Caminho = ""
                    ' The relative folder is year\month from the current clock, with the month
                    ' padded to two digits. It is created under PP.DocPath when Dir finds nothing
                    ' there.
                    Caminho = Format(Year(Now()), "0000") & "\" & Format(Month(Now()), "00")

                    'cria o ficheiro como nome e caminho indicado na BD
                    If Dir(PP.DocPath & Caminho, vbDirectory) = "" Then MkDir(PP.DocPath & Caminho)

                    myStr = ""
                    Dim myDestino As String = ""

                    myStr = PP.DocPath & Caminho
                    ' The stored file name is the DOC id padded to eight digits plus the
                    ' extension, so id 42 with "pdf" becomes "00000042.pdf". The visible name goes
                    ' into DES instead.
                    myDestino = myStr & "\" & Format(idoc, "00000000") & "." & ext

                    myItem.Attachments.Add(myTmpAttachments(i).myPathName, , , myTmpAttachments(i).myFileName)

                    ' The source file stays where it is; both the item attachment and this copy
                    ' read from it.
                    FileCopy(myTmpAttachments(i).myPathName, myDestino)

                    ' fullPath is stored relative to PP.DocPath.
                    Caminho = Caminho & "\" & Format(idoc, "00000000") & "." & ext

                    CurrRDS2.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

                    tmpStr = ""
                    tmpStr = Format(Year(Now()), "0000") & "-" & Format(Month(Now()), "00") & "-" & Format(DateAndTime.Day(Now()), "00")

                    mySQL = ""
                    ' ID_DET is 0 because the DET row does not exist yet; it is filled in after
                    ' classification. DATA is today's date as yyyy-MM-dd.
                    mySQL = "INSERT INTO DOC(ID_DOC,ID_DET,fullPath,ID_VISUAL,DES,DATA,PADRAO,TRACKING,ID_DOC_FINAL,AUTO_TAGS,AUTO_OPENXML,KEYWORDS,ID_T_DOC) " & _
                            "values(" & idoc & ",0,'" & Replace(Caminho, "'", "''") & "'," & idVisual & ",'" & Replace(myTmpAttachments(i).myFileName, "'", "''") & "','" & tmpStr & "',0,0,0,0,0,'',0)"
                    CurrRDS2.JExecuteSQL(mySQL, True, False)
                    If CurrRDS2.ErrorDescription <> "" Then
                        M_Log.ProcessError("GravaTask Principal", 0, CurrRDS2.ErrorDescription, mySQL, True)
                    End If

                    CurrRDS2.SqlCloseConnection()

                End If

            Next

        End If


        '============================================================================

        myItem.Subject = mySubject
        ' Only the date halves go to the item; the time halves reach only the database strings.
        myItem.StartDate = Trim(dtInicio1)
        myItem.DueDate = Trim(dtExecutar1)
        myItem.Body = myBody

        myItem.ReminderSet = True
        myItem.ReminderTime = Trim(dtAvisar1)

        myItem.Sensitivity = 0 'NORMAL
        myItem.Importance = 2 'ALTA
        myItem.Status = 1 'EM CURSO
        myItem.UnRead = True



        'ENVIAR NOTIFICAÇÕES PARA PARTICIPANTES (EMAILS INTERNOS & RECIPIENTS-ONLY CLIENTES COM EMAIL VÁLIDOS)
        '-------------------------------------------------------------------------------------------------
        If strAttendees <> "" Then 'internos selnefen

            i1 = 0
            myStr = ""
            ' The full list is saved because the loop consumes strAttendees. It is restored
            ' afterwards for the note added to the stored body.
            Dim strTodosAttendees As String = strAttendees

            ' Each address before a ";" is added and resolved, and the assignment is sent once
            ' with the last one; the rest of the string is kept for the next pass.
            For i = 1 To Len(strAttendees)

                i1 = 0
                i1 = InStr(1, strAttendees, ";", CompareMethod.Text)

                If i1 > 0 Then
                    myStr = ""
                    myStr = myLeft(strAttendees, i1 - 1)


                    myItem.Assign.Recipients.Add(myStr)
                    myItem.Assign.Recipients.ResolveAll()
                Else
                    myStr = strAttendees
                    myItem.Assign.Recipients.Add(myStr)
                    myItem.Assign.Recipients.ResolveAll()

                    myItem.Assign.Save()
                    myItem.Assign.Send()
                    Exit For
                End If

                strAttendees = Mid(strAttendees, i1 + 1)
                Info2Show = Len(strAttendees)
                ' Resetting i keeps the loop running however many passes the list needs, because
                ' its bound was fixed from the original length. For example, "A;B;C" takes three
                ' passes.
                i = 1
            Next

            strAttendees = strTodosAttendees


        End If

        ' The item is closed after the assignment, if any, was sent.
        myItem.Close(0)
        '-------------------------------------------------------------------------------------------------


        '============================================================================
        'CLASSIFICAR O EMAIL JURIDICAMENTE NO PROGRAMA


        iDET = 0
        iOBS = 0
        iACTO = 0
        iTAREFA = 0
        ID_EXECUTANTE = 0


        CurrRDS2.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

        'Retira o N* Utilizador do Actual Utilizador via Recolha BD
        If myExecutante = 0 Then
            ' With no executor given, the current user's ID_PESSOA is read from UTILIZA. If the
            ' query reports an error or finds no row, ID_EXECUTANTE stays 0.
            mySQL = "SELECT ID_PESSOA FROM UTILIZA WHERE ID_UTILIZA=" & ID_UTILIZADOR_CORRENTE

            tmpRS = CurrRDS2.JExecuteSQL(mySQL, True, False)
            If CurrRDS2.ErrorNumber = 0 Then
                tmpRS.Read()
                If tmpRS.HasRows Then
                    ID_EXECUTANTE = tmpRS("ID_PESSOA")
                End If
            End If
        Else
            ID_EXECUTANTE = myExecutante
        End If
        CurrRDS2.JEndExecuteSQL(tmpRS)

        ' Adds a task or act heading and the attendee list to the body. The item body was set
        ' earlier, so this note reaches only OBS.
        If strAttendees <> "" Then

            Dim tmpCabeche As String
            If eTarefa = True Then
                tmpCabeche = "Tarefa - notificado(s) a participar: "
            Else
                tmpCabeche = "Acto Processual - notificado(s) a participar: "
            End If

            If myBody <> "" Then
                myBody = myBody & vbCrLf & tmpCabeche & strAttendees
            Else
                myBody = tmpCabeche & strAttendees
            End If

        End If

        ' When there is no body, iOBS stays 0 and 0 is passed to GravarDET as the observation id.
        If myBody <> "" Then iOBS = GravarOBS(iOBS, myBody)
        '----------------------------------------------------------------------------

        Try
            If eTarefa Then
                ' Passes the compact strings teInicio, tAvisar and ttInicio, in that order, where
                ' Grava_EmailClassificado passes computed date values.
                iDET = GravarDET(iDET, 0, ID_EXECUTANTE, 0, mySubject, iOBS, 1, 0, 0, 0, teInicio, tAvisar, ttInicio, 0, 0)
                If iDET > 0 Then iTAREFA = GravarTAREFA(iTAREFA, myId, iDET)
            Else
                iDET = GravarDET(iDET, 0, ID_EXECUTANTE, 0, mySubject, iOBS, 2, 0, 0, 0, teInicio, tAvisar, ttInicio, 0, 0)
                If iDET > 0 Then iACTO = GravarACTOS(iACTO, myId, iDET)
            End If

            ' The DOC rows are relinked only when the TAREFA or ACTO row was created; otherwise
            ' they keep ID_DET 0.
            If iTAREFA > 0 Or iACTO > 0 Then
                If UBound(myTmpAttachments) > 0 Then

                    CurrRDS2.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

                    For i = 1 To UBound(myTmpAttachments)

                        ' Each slot from 1 up is updated using the myIdDoc set in the first
                        ' attachment loop.
                        mySQL = "UPDATE DOC SET ID_DET = " & iDET & " WHERE ID_DOC=" & myTmpAttachments(i).myIdDoc
                        CurrRDS2.JExecuteSQL(mySQL, True)
                    Next

                    CurrRDS2.SqlCloseConnection()

                End If
            End If

        Catch ex As Exception
            M_Log.ProcessError("GravaTask Principal", 0, ex.Message, ex.ToString(), True)
        Finally
            CurrRDS2 = Nothing
            myItem = Nothing
        End Try

    End Sub

End Module
