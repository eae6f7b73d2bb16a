' Records a classified email or a task as database rows and mirrors tasks and appointments as
' Outlook items. Grava_EmailClassificado works out start, alert, due and execution moments from
' the module-level sent-item tags, from a supplied date string or from the clock. It saves them
' through GravarDET and then links the new DET row in TAREFAS or ACTOS. GravaTask follows the same
' DET-then-link order with a note, copies checked entries of the shared myTmpAttachments list into
' the document store and builds an Outlook task. CriaAppointment reuses that same attachment list,
' read from index 1, for an Outlook appointment.
Imports System.Runtime.InteropServices
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports MileVex.ValdeRiaLog
Partial Public Module Principal

    ''' <summary>
    ''' Returns the new DET id, or 0 when GravarDET gives no positive id or an exception is thrown
    ''' before it. When ETAREFA is true the DET row is linked to folder myID in TAREFAS; otherwise
    ''' it is linked to process myID in ACTOS.
    ''' </summary>
    Public Function Grava_EmailClassificado(ByVal myID As Long, ByVal myDes As String, ByVal myData As String, Optional ByVal ETAREFA As Boolean = False, Optional ByVal myHora1 As Long = 0, Optional ByVal myMin1 As Long = 0, Optional ByVal mySeg1 As Long = 0) As Long
        Dim SQLConnection As cSQL = New cSQL
        Dim DtHoje As DateTime = Date.Now
        Dim lid As Long = 0
        Dim lidcontacto As Long = 0
        Dim myidacto As Long = 0
        Dim myDurac As Long = 0
        Dim myAno1 As Integer = 0
        Dim myMes1 As Integer = 0
        Dim myDia1 As Integer = 0

        Dim DATA_INICIO As Double = 0
        Dim DATA_DILIGENCIA As Double = 0
        Dim DATA_ALERTA As Double = 0
        Dim DATA_EXECUCAO As Double = 0

        ' Both tags must be filled for the sent-item path. Each tag is read as year, month, day,
        ' hour and minute at fixed positions once spaces and colons are stripped. Empty or short
        ' parts give 0 through Val.
        If myTagItemSent_DataTimei <> "" And myTagItemSent_DataTimef <> "" Then

            'Data Aviso
            myTagItemSent_DataTimei = Replace(myTagItemSent_DataTimei, " ", "")
            myTagItemSent_DataTimei = Replace(myTagItemSent_DataTimei, ":", "")


            myAno1 = Val(myLeft(myTagItemSent_DataTimei, 4))
            myMes1 = Val(Mid(myTagItemSent_DataTimei, 5, 2))
            myDia1 = Val(Mid(myTagItemSent_DataTimei, 7, 2))
            myHora1 = Val(Mid(myTagItemSent_DataTimei, 9, 2))
            myMin1 = Val(Mid(myTagItemSent_DataTimei, 11, 2))
            ' Seconds always come from the current clock, never from the tag.
            mySeg1 = DtHoje.Second
            ' These are approximate minute counts that treat every year as 365 days and every
            ' month as 31 days. For a start on day 30 at 23:00 and an end on day 1 of the next
            ' month at 00:00, the difference is 44640 - 41760 - 1380 = 1500 minutes, even when the
            ' real gap is 60. On the same day, 10:15 to 11:45 gives 90.
            Dim myini As Long = ((myAno1 * 365 * 24 * 60) + (myMes1 * 31 * 24 * 60) + (myDia1 * 24 * 60) + (myHora1 * 60) + (myMin1))

            ' Diligence, alert and start all take the same moment; only the execution date
            ' differs.
            DATA_DILIGENCIA = DateParts2DataHora(myAno1, myMes1, myDia1, myHora1, myMin1, mySeg1)
            DATA_ALERTA = DateParts2DataHora(myAno1, myMes1, myDia1, myHora1, myMin1, mySeg1)
            DATA_INICIO = DateParts2DataHora(myAno1, myMes1, myDia1, myHora1, myMin1, mySeg1)

            myAno1 = 0
            myMes1 = 0
            myDia1 = 0
            myHora1 = 0
            myMin1 = 0

            'Data Execução
            myTagItemSent_DataTimef = Replace(myTagItemSent_DataTimef, " ", "")
            myTagItemSent_DataTimef = Replace(myTagItemSent_DataTimef, ":", "")

            myAno1 = Val(myLeft(myTagItemSent_DataTimef, 4))
            myMes1 = Val(Mid(myTagItemSent_DataTimef, 5, 2))
            myDia1 = Val(Mid(myTagItemSent_DataTimef, 7, 2))
            myHora1 = Val(Mid(myTagItemSent_DataTimef, 9, 2))
            myMin1 = Val(Mid(myTagItemSent_DataTimef, 11, 2))
            mySeg1 = DtHoje.Second

            Dim myfim As Long = ((myAno1 * 365 * 24 * 60) + (myMes1 * 31 * 24 * 60) + (myDia1 * 24 * 60) + (myHora1 * 60) + (myMin1))

            DATA_EXECUCAO = DateParts2DataHora(myAno1, myMes1, myDia1, myHora1, myMin1, mySeg1)

            myDurac = myfim - myini 'minutos

            ' An end before the start is stored as a zero duration rather than a negative one.
            If myDurac < 0 Then
                myDurac = 0
            End If

        Else


            ' The VB And operator does not short-circuit, so CheckRule3_Data is called even when
            ' the flag is not 1. myData must use the same year-month-day-hour-minute layout as the
            ' tags.
            If myTagCriaDiligencia = 1 And CheckRule3_Data() Then

                myAno1 = Val(myLeft(myData, 4))
                myMes1 = Val(Mid(myData, 5, 2))
                myDia1 = Val(Mid(myData, 7, 2))
                myHora1 = Val(Mid(myData, 9, 2))
                myMin1 = Val(Mid(myData, 11, 2))
                mySeg1 = DtHoje.Second

            Else
                myAno1 = DtHoje.Year
                myMes1 = DtHoje.Month
                myDia1 = DtHoje.Day
                myHora1 = DtHoje.Hour
                myMin1 = DtHoje.Minute
                mySeg1 = DtHoje.Second

            End If
            DATA_DILIGENCIA = DateParts2DataHora(myAno1, myMes1, myDia1, myHora1, myMin1, mySeg1)
            DATA_ALERTA = DateParts2DataHora(myAno1, myMes1, myDia1, myHora1, myMin1, mySeg1)
            DATA_INICIO = DateParts2DataHora(myAno1, myMes1, myDia1, myHora1, myMin1, mySeg1)

            ' When this rule holds, the execution date is built from all-zero parts instead of the
            ' start moment, so the record is not marked as executed at creation.
            If CheckRule4_Data() Then
                DATA_EXECUCAO = DateParts2DataHora(0, 0, 0, 0, 0, 0)
            Else
                DATA_EXECUCAO = DateParts2DataHora(myAno1, myMes1, myDia1, myHora1, myMin1, mySeg1)
            End If
        End If

        Try
            SQLConnection.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)


            ' The description is cut to its first 250 characters before it reaches GravarDET.
            If Len(myDes) > 250 Then
                myDes = Mid(myDes, 1, 250)
            End If
            If ETAREFA Then

                ' The type argument is 1 here and 2 in the other branch, which separates a task
                ' from a procedural act. The approximate duration in minutes goes in with the four
                ' dates.
                myidacto = GravarDET(0, 0, ID_PESSOA_IDUSERCORRENTE, 0, myDes, 0, 1, 0, myDurac, 0, DATA_DILIGENCIA, DATA_ALERTA, DATA_INICIO, DATA_EXECUCAO, 0)


                If myidacto > 0 Then
                    ' The id comes from JGetNextValue before the insert. SQL failures are reported
                    ' through ErrorDescription rather than thrown, so they are logged here and the
                    ' DET id is still returned.
                    lid = SQLConnection.JGetNextValue("TAREFAS", "ID_TAREFA")
                    mySQL = ""
                    mySQL = "INSERT INTO TAREFAS(ID_TAREFA,ID_PASTA,ID_DET) VALUES (" & lid & "," & myID & "," & myidacto & ")"
                    SQLConnection.JExecuteSQL(mySQL, True)
                    If SQLConnection.ErrorDescription <> "" Then M_Log.ProcessError("Grava_EmailClassificado Principal", 0, SQLConnection.ErrorDescription, mySQL, True, Trim(GetLoginUtilizador))
                End If
            Else

                myidacto = GravarDET(0, 0, ID_PESSOA_IDUSERCORRENTE, 0, myDes, 0, 2, 0, myDurac, 0, DATA_DILIGENCIA, DATA_ALERTA, DATA_INICIO, DATA_EXECUCAO, 0)


                If myidacto > 0 Then
                    lidcontacto = SQLConnection.JGetNextValue("ACTOS", "ID_ACTO")

                    mySQL = ""
                    mySQL = "INSERT INTO ACTOS(ID_ACTO,ID_PROC,ID_DET) VALUES (" & lidcontacto & "," & myID & "," & myidacto & ")"
                    SQLConnection.JExecuteSQL(mySQL, True)
                    If SQLConnection.ErrorDescription <> "" Then M_Log.ProcessError("Grava_EmailClassificado Principal", 0, SQLConnection.ErrorDescription, mySQL, True, Trim(GetLoginUtilizador))
                End If

            End If

        Catch ex As Exception
            M_Log.ProcessError("Grava_EmailClassificado", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        Finally
            ' The tags are cleared in Finally, so a later call never reuses stale sent-item dates,
            ' even after an error. The return value is also set here, so it reflects whatever DET
            ' id was reached.
            myTagItemSent_DataTimei = ""
            myTagItemSent_DataTimef = ""
            Grava_EmailClassificado = myidacto
            SQLConnection.SqlCloseConnection()
            SQLConnection = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Scans backwards and stops at the first "." or "\". For "report.final.pdf" it returns "pdf".
    ''' For "C:\a.b\file" it reaches "\" first and returns "". Any runtime error also yields "".
    ''' </summary>
    Public Function Get_FileExtension(ByVal Str2Process As String) As String
        On Error GoTo Cleanup
        Get_FileExtension = ""
        Dim ll As Long
        Dim tPos As Long
        Dim tST As String = ""

        tPos = 0
        For ll = Len(Str2Process) To 1 Step -1

            If Mid(Str2Process, ll, 1) = "." Then
                tPos = ll
                Exit For
            End If
            If Mid(Str2Process, ll, 1) = "\" Then Exit For
        Next

        If tPos > 0 Then
            tST = Mid(Str2Process, tPos + 1)
        End If

        Return tST
Sair:
        Exit Function
Cleanup:
        Resume Sair
    End Function

    ''' <summary>
    ''' The date and time strings are joined after dashes and colons are removed, giving compact
    ''' start, reminder and due values for GravarDET. The first string of each pair is also parsed
    ''' alone, later, for the Outlook task.
    ''' </summary>
    Public Sub GravaTask(ByVal myIdCliente As Long, ByVal eTarefa As Boolean, ByVal myId As Long, ByVal mySubject As String, ByVal myBody As String, ByVal dtInicio1 As String, ByVal dtInicio2 As String, ByVal dtAvisar1 As String, ByVal dtAvisar2 As String, ByVal dtExecutar1 As String, ByVal dtExecutar2 As String, Optional ByVal strAttendees As String = "", Optional ByVal myExecutante As Long = 0)


        Dim sdr As SqlClient.SqlDataReader = Nothing
        Dim SQLConnection As cSQL = New cSQL

        Dim DtStart_YYYYMMDD As String = ""
        Dim DtDue_YYYYMMDD As String = ""
        Dim DtReminder_YYYYMMDD As String = ""
        Dim idobs As Long = 0
        Dim iddet As Long = 0
        Dim iddiligencia As Long = 0
        Dim idacto As Long = 0
        Dim i As Integer
        Dim n As Long
        Dim myExecutanteId As Long = 0
        Dim strtp As String

        DtStart_YYYYMMDD = Trim(Replace(dtInicio1, "-", ""))
        DtStart_YYYYMMDD = DtStart_YYYYMMDD + Trim(Replace(dtInicio2, ":", ""))

        DtReminder_YYYYMMDD = Trim(Replace(dtAvisar1, "-", ""))
        DtReminder_YYYYMMDD = DtReminder_YYYYMMDD + Trim(Replace(dtAvisar2, ":", ""))

        DtDue_YYYYMMDD = Trim(Replace(dtExecutar1, "-", ""))
        DtDue_YYYYMMDD = DtDue_YYYYMMDD + Trim(Replace(dtExecutar2, ":", ""))

        idobs = 0
        iddet = 0
        iddiligencia = 0
        idacto = 0
        myExecutanteId = 0

        CriaTask = False

        SQLConnection.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

        ' With no explicit executor, the person linked to the current user in UTILIZA is used. If
        ' the query fails or finds no row, the id stays 0.
        If myExecutante = 0 Then
            mySQL = "SELECT ID_PESSOA FROM UTILIZA WHERE ID_UTILIZA=" & ID_UTILIZADOR_CORRENTE

            sdr = SQLConnection.JExecuteSQL(mySQL, True, False)

            If SQLConnection.ErrorNumber = 0 Then

                sdr.Read()
                If sdr.HasRows Then
                    myExecutanteId = sdr("ID_PESSOA")
                End If

            End If
        Else
            myExecutanteId = myExecutante
        End If

        ' This runs on both paths, so sdr may still be Nothing here when an executor was supplied.
        SQLConnection.JEndExecuteSQL(sdr)


        ' Attendees are appended to the body with a label that depends on task versus act. The
        ' saved note and the Outlook body therefore both record who was notified.
        If strAttendees <> "" Then
            If eTarefa Then
                strtp = "Tarefa - notificado(s) a participar: "
            Else
                strtp = "Acto Processual - notificado(s) a participar: "
            End If

            If myBody <> "" Then
                myBody = myBody & vbCrLf & strtp & strAttendees
            Else
                myBody = strtp & strAttendees
            End If

        End If

        If myBody <> "" Then
            ' A note row is created only for a non-empty body; otherwise 0 is passed to GravarDET
            ' as the note id.
            idobs = GravarOBS(idobs, myBody)
        End If

        Try

            If eTarefa Then
                iddet = GravarDET(iddet, 0, myExecutanteId, 0, mySubject, idobs, 1, 0, 0, 0, DtDue_YYYYMMDD, DtReminder_YYYYMMDD, DtStart_YYYYMMDD, 0, 0)

                If iddet > 0 Then
                    iddiligencia = GravarTAREFA(iddiligencia, myId, iddet)
                End If


            Else

                iddet = GravarDET(iddet, 0, myExecutanteId, 0, mySubject, idobs, 2, 0, 0, 0, DtDue_YYYYMMDD, DtReminder_YYYYMMDD, DtStart_YYYYMMDD, 0, 0)

                If iddet > 0 Then
                    idacto = GravarACTOS(idacto, myId, iddet)
                End If

            End If

            ' These updates run only after a TAREFA or ACTOS link exists. They point each
            ' attachment's existing DOC row, identified by its stored myIdDoc, at the new DET.
            If iddiligencia > 0 Or idacto > 0 Then
                'gravar attachments

                If UBound(myTmpAttachments) > 0 Then

                    SQLConnection.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

                    For n = 1 To UBound(myTmpAttachments)

                        mySQL = "UPDATE DOC SET ID_DET = " & iddet & " WHERE ID_DOC=" & myTmpAttachments(n).myIdDoc

                        SQLConnection.JExecuteSQL(mySQL, True)
                    Next

                    SQLConnection.SqlCloseConnection()

                End If


            End If

            Dim myTask As Outlook.TaskItem

            ' The Outlook task is created whether or not the database link succeeded. CriaTask
            ' turns true as soon as the item exists.
            myTask = myApp.CreateItem(Outlook.OlItemType.olTaskItem)

            CriaTask = True
            If UBound(myTmpAttachments) > 0 Then
                i = 0
                For n = 1 To UBound(myTmpAttachments)
                    ' Only checked attachments are stored. Each one gets a VISUAL id looked up by
                    ' extension (0 when none matches) and a fresh DOC id.
                    If myTmpAttachments(n).myCheck Then


                        SQLConnection.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                        i = i + 1
                        idVisual = 0

                        sdr = Nothing
                        ext = ""
                        mySQL = ""
                        ext = Get_FileExtension(myTmpAttachments(n).myPathName)

                        mySQL = "select * from VISUAL where extensao='" & Replace(ext, "'", "''") & "'"
                        sdr = SQLConnection.JExecuteSQL(mySQL, True, False)
                        If Not IsNothing(sdr) Then
                            sdr.Read()
                            If sdr.HasRows Then
                                idVisual = sdr("ID_VISUAL")
                            End If
                        End If

                        SQLConnection.JEndExecuteSQL(sdr)


                        'Gera um email ID documento
                        idoc = 0
                        idoc = JGetNextValue("DOC", "ID_DOC")
                        ' The new id is written back into the shared list entry, so later code
                        ' reading myIdDoc sees this document.
                        myTmpAttachments(n).myIdDoc = idoc  'armazena o ID do documento na criação
                        Dim SO As String = ""

                        Caminho = ""
                        Caminho = Format(Year(Now), "0000") & "\" & Format(Month(Now), "00")

                        ' Files go in a year\month folder under PP.DocPath, created on first use.
                        If Dir(PP.DocPath & Caminho, vbDirectory) = "" Then MkDir(PP.DocPath & Caminho)

                        myStr = ""
                        SO = ""

                        myStr = PP.DocPath & Caminho

                        ' The stored name is the DOC id padded to eight digits plus the extension.
                        ' For example, id 123 with "pdf" gives "00000123.pdf", and the DOC row
                        ' keeps the relative year\month\00000123.pdf path.
                        SO = myStr & "\" & Format(idoc, "00000000") & "." & ext

                        ' The original file, not the copy, is attached to the task, shown under
                        ' its display name.
                        myTask.Attachments.Add(myTmpAttachments(n).myPathName, , , myTmpAttachments(n).myFileName)

                        FileCopy(myTmpAttachments(n).myPathName, SO)

                        Caminho = Caminho & "\" & Format(idoc, "00000000") & "." & ext

                        'REGISTA DOCUMENTO NA BD
                        SQLConnection.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

                        Dim datepathstr1 As String = ""

                        datepathstr1 = Format(Year(Now), "0000") & "-" & Format(Month(Now), "00") & "-" & Format(Microsoft.VisualBasic.DateAndTime.Day(Now), "00")

                        mySQL = ""

                        ' Quotes in the path and file name are doubled before being placed in the
                        ' SQL text. The remaining flags are inserted as 0 with empty keywords.
                        mySQL = "INSERT INTO DOC(ID_DOC,ID_DET,fullPath,ID_VISUAL,DES,DATA,PADRAO,TRACKING,ID_DOC_FINAL,AUTO_TAGS,AUTO_OPENXML,KEYWORDS,ID_T_DOC) " & "values" & "(" & idoc & "," & iddet & ",'" & Replace(Caminho, "'", "''") & "'," & idVisual & ",'" & Replace(myTmpAttachments(n).myFileName, "'", "''") & "','" & datepathstr1 & "',0,0,0,0,0,'',0)"

                        SQLConnection.JExecuteSQL(mySQL, True)

                        If SQLConnection.ErrorDescription <> "" Then M_Log.ProcessError("GravaTask Principal", 0, SQLConnection.ErrorDescription, mySQL, True, Trim(GetLoginUtilizador))

                        SQLConnection.SqlCloseConnection()

                    End If
                Next
            End If

            myTask.Subject = mySubject
            ' Only the date half of each pair is parsed, using CDate under the current culture, so
            ' the task's start, due and reminder carry no time from the second strings.
            myTask.StartDate = CDate(Trim(dtInicio1))
            myTask.DueDate = CDate(Trim(dtExecutar1))
            myTask.Body = myBody
            myTask.ReminderSet = True
            myTask.ReminderTime = CDate(Trim(dtAvisar1))
            myTask.Sensitivity = Microsoft.Office.Interop.Outlook.OlSensitivity.olNormal 'Conf
            myTask.Importance = Microsoft.Office.Interop.Outlook.OlImportance.olImportanceHigh  'Prioridade
            myTask.Status = Outlook.OlTaskStatus.olTaskInProgress
            myTask.UnRead = True
            ' With attendees, Assign turns the item into a task request. Each ";"-separated name
            ' is trimmed and added as a recipient, then the item is saved and sent. Without
            ' attendees it is only saved on close.
            If strAttendees <> "" Then
                myTask.Assign()
                For Each item As String In strAttendees.Split(";")
                    myTask.Recipients.Add(item.Trim)
                Next



                myTask.Save()
                myTask.Send()
            End If

            myTask.Close(Outlook.OlInspectorClose.olSave)
        Catch ex As Exception
            M_Log.ProcessError("GravaTask Principal", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        Finally
            SQLConnection = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Builds and optionally sends an Outlook appointment through late binding on an Object. Every
    ''' entry of myTmpAttachments from index 1 is attached, with no check filter.
    ''' </summary>
    Public Sub CriaAppointment(ByVal mySubject As String, ByVal myBody As String, ByVal dtInicio1 As Date, ByVal dtExecutar1 As Date, Optional ByVal myPara As String = "")

        Dim appt As Object

        Try
            Dim i As Long = 0
            Dim myToList As String
            appt = myApp.CreateItem(Outlook.OlItemType.olAppointmentItem)

            'add anexos
            If UBound(myTmpAttachments) > 0 Then

                For i = 1 To UBound(myTmpAttachments)
                    appt.Attachments.Add(myTmpAttachments(i).myPathName, , , myTmpAttachments(i).myFileName)
                Next

            End If

            appt.Subject = mySubject
            appt.Start = Convert.ToDateTime(dtInicio1)
            appt.End = Convert.ToDateTime(dtExecutar1)
            appt.Body = myBody
            appt.ReminderSet = True
            ' The reminder fires 15 minutes before the start and without sound.
            appt.ReminderMinutesBeforeStart = 15
            appt.ReminderPlaySound = False
            appt.Sensitivity = Outlook.OlSensitivity.olNormal 'Conf
            appt.Importance = Outlook.OlImportance.olImportanceHigh 'Prioridade
            appt.BusyStatus = Outlook.OlBusyStatus.olBusy
            appt.UnRead = True

            myToList = myPara

            ' The appointment is sent only when recipients are given; otherwise it is just closed.
            If myToList <> "" Then
                For Each item As String In myToList.Split(";")
                    appt.Recipients.Add(item.Trim)
                Next

                appt.Save()
                appt.Send()
            End If
            ' 0 is the olSave value of OlInspectorClose, so the item is kept in the calendar.
            appt.Close(0)
        Catch ex As Exception
            M_Log.ProcessError("CriaAppointment Principal", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        Finally
            ' Dropping the reference in Finally lets the COM object be released after an error
            ' too.
            appt = Nothing
        End Try

    End Sub

End Module
