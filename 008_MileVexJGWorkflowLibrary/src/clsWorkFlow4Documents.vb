' Moves files from the PP.Paths.DocPendentes folder into PP.Paths.DocPreClassificados, records
' each one as a WF_ACTIVITIES row under a new WF_STATUS row, then applies the active rules to the
' activity list. Go_NewDocuments collects up to 5000 file names into the shared pendingDocList and
' totList, then calls Go_ProcessDocuments. Go_ProcessDocuments holds the control file
' WorkFlowFileCtrl.wff while it calls AddWF_STATUS, AddDocumentsToDB and RunRulesAutomation in
' that order. AddDocumentsToDB reads the names that Go_NewDocuments stored, and both later steps
' depend on the status id from AddWF_STATUS.
Imports System.Windows.Forms
Imports MileVex.JGWFLib
Imports MileVex.ZaldaDex.M_Log

Public Class clsWorkFlow4Documents
    ''' <summary>
    ''' One-based list of bare file names: entries sit at 1..totList and index 0 is never filled.
    ''' </summary>
    Public pendingDocList() As String
    ''' <summary>
    ''' Holds both the number of listed files and the upper bound of pendingDocList, and
    ''' AddDocumentsToDB loops up to it.
    ''' </summary>
    Public totList As Long
    Public stopWorkflow1 As Boolean

    ''' <summary>
    ''' Rebuilds the file list from scratch on each call and starts processing only when at least
    ''' one file is found, including the control file itself.
    ''' </summary>
    Public Sub Go_NewDocuments()
        Dim strFile As String

        pendingDocList = Nothing
        totList = 0

        ' Dir with a pattern starts a new enumeration, and each later argument-free Dir() returns
        ' the next name, or "" when none are left.
        strFile = Dir(PP.Paths.DocPendentes & "*.*")
        Do Until strFile = ""
            totList = totList + 1
            ' The array grows by one slot for each file so that its upper bound always equals
            ' totList.
            ReDim Preserve pendingDocList(totList)
            pendingDocList(totList) = strFile
            ' After the 5000th name is stored the scan stops, and any remaining files wait for a
            ' later call.
            If totList >= 5000 Then Exit Do
            strFile = Dir()
        Loop

        If totList > 0 Then Go_ProcessDocuments()
    End Sub
    ''' <summary>
    ''' On Error Resume Next lets each failing statement be skipped, so a bad stamp or a failed file
    ''' operation does not end the method.
    ''' </summary>
    Private Sub Go_ProcessDocuments()
        On Error Resume Next
        Dim ID_WF_STATUS As Long
        Dim begfile As Boolean = False
        Dim theFileC As String

        ' The control file works as a run lock: a run proceeds only when it creates the file or
        ' replaces a stale one.
        If Not IO.File.Exists(PP.Paths.DocPendentes & "WorkFlowFileCtrl.wff") Then
            theFileC = Format(Now(), "yyyyMMddHHmmss") & vbCrLf & System.Environment.MachineName & vbCrLf & System.Environment.UserName & vbCrLf & System.Diagnostics.Process.GetCurrentProcess.Id
            ' Only the 14-digit stamp is written, and that is the exact layout that ParseExact
            ' expects on the next call.
            IO.File.WriteAllText(PP.Paths.DocPendentes & "WorkFlowFileCtrl.wff", Format(Now(), "yyyyMMddHHmmss"))
            begfile = True
        Else
            Dim _s As String = IO.File.ReadAllText(PP.Paths.DocPendentes & "WorkFlowFileCtrl.wff")
            ' The stamp is read back as a date and time. A control file older than five hours
            ' counts as stale.
            If Now() - DateTime.ParseExact(Trim(_s), "yyyyMMddHHmmss", System.Globalization.CultureInfo.InvariantCulture) > TimeSpan.FromHours(5) Then
                ' A stamp six hours old passes the five-hour test, so this run takes over the
                ' lock; a stamp two hours old leaves begfile False and the run does nothing.
                IO.File.WriteAllText(PP.Paths.DocPendentes & "WorkFlowFileCtrl.wff", Format(Now(), "yyyyMMddHHmmss"))
                begfile = True
            End If
        End If

        If begfile Then
            ' Status rows are always created for workflow id 1, and a return of 0 means the row
            ' could not be created.
            ID_WF_STATUS = AddWF_STATUS(1)
            If ID_WF_STATUS > 0 Then
                AddDocumentsToDB(ID_WF_STATUS)
                RunRulesAutomation(ID_WF_STATUS)
            End If
            ' The lock is released even if no status row was created, so the next call can try
            ' again at once.
            IO.File.Delete(PP.Paths.DocPendentes & "WorkFlowFileCtrl.wff")
        End If
    End Sub
    ''' <summary>
    ''' Works out the next id as MAX+1 and returns it, or 0 on failure. For example, a highest id of
    ''' 41 gives 42, and an empty table gives 1 because COALESCE turns the missing maximum into 0.
    ''' </summary>
    Private Function AddWF_STATUS(theID_WF As Long) As Long  'First Pass
        Dim RetValue As Long
        Dim lngMaxID As Long
        Dim strSQL As String
        Dim objRs As SqlClient.SqlDataReader
        Dim objSQL As New cSQL
        AddWF_STATUS = 0

        Try
            objSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)

            strSQL = "SELECT COALESCE(MAX(ID_WF_STATUS),0) AS TOTAL FROM WF_STATUS"

            objRs = objSQL.JExecuteSQL(strSQL, True, False)
            If objSQL.ErrorNumber = 0 Then
                objRs.Read()
                If objRs.HasRows() Then
                    lngMaxID = objRs("TOTAL")
                End If
            Else
                ' When the SELECT fails, lngMaxID stays 0 and the INSERT below is still tried with
                ' id 1.
                ProcessError("AddDocumentsToDB -> SQL", objSQL.ErrorNumber, objSQL.ErrorDescription, strSQL, "JalvoRa.Workflow4Documents")
            End If
            lngMaxID = lngMaxID + 1

            ' The new row has no user, a stop time of 0.0, ACTIVO 1 and no report, and its start
            ' time comes from DateParts2DataHora.
            strSQL = "INSERT INTO WF_STATUS(ID_WF_STATUS,ID_WF,ID_UTILIZA,START_DATAHORA,STOP_DATAHORA,ACTIVO,ID_REPORT) " & _
                     "VALUES (" & lngMaxID & "," & theID_WF & ",0," & DateParts2DataHora(Now.Year, Now.Month, Now.Day, Now.Hour, Now.Minute, Now.Second) & ",0.0,1,0)"
            RetValue = objSQL.JExecuteSQL(strSQL, True)
            If objSQL.ErrorNumber <> 0 Then
                ProcessError("AddWF_STATUS -> SQL", objSQL.ErrorNumber, objSQL.ErrorDescription, strSQL, "JalvoRa.Workflow4Documents")
                ' Resetting to 0 tells Go_ProcessDocuments to skip adding documents and running
                ' rules.
                lngMaxID = 0
            End If
            objSQL.SqlCloseConnection()
        Catch ex As Exception
            ProcessError("AddWF_STATUS", Err.Number, Err.Description, ex.ToString, "JalvoRa.Workflow4Documents")
            lngMaxID = 0
        Finally
            objSQL = Nothing
            objRs = Nothing
        End Try
        AddWF_STATUS = lngMaxID
    End Function
    ''' <summary>
    ''' For each listed file: skip it if a copy with the stripped name already exists or if it is
    ''' the control file, then copy it, check the copy, insert an activity row, and delete the
    ''' original only after the insert succeeds.
    ''' </summary>
    Private Sub AddDocumentsToDB(ByVal theID_WF_STATUS As Long)
        Dim strFullPath As String
        Dim i As Long
        Dim strSQL As String
        Dim lngMaxID As Long
        Dim lngMaxIDActivity As Long
        Dim objRs As SqlClient.SqlDataReader
        Dim objSQL As New cSQL

        Try
            objSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)

            ' Both maxima are read once, then advanced locally for every list entry.
            strSQL = "SELECT COALESCE(MAX(ID_GLOBAL_ACTIVITY),0) AS TOTAL, COALESCE(MAX(ID_ACTIVITY),0) AS TOTALACTIVITY FROM WF_ACTIVITIES"

            objRs = objSQL.JExecuteSQL(strSQL, True, False)
            If objSQL.ErrorNumber = 0 Then
                objRs.Read()
                If objRs.HasRows() Then
                    lngMaxID = objRs("TOTAL")
                    lngMaxIDActivity = objRs("TOTALACTIVITY")
                End If
            Else
                ProcessError("AddDocumentsToDB -> SQL", objSQL.ErrorNumber, objSQL.ErrorDescription, strSQL, "JalvoRa.Workflow4Documents")
            End If

            For i = 1 To totList
                ' Both ids advance before the skip test, so skipped entries leave gaps. For
                ' example, maxima of 100 and 7 give the first file ids 101 and 8, and a skipped
                ' second file uses up 102 and 9.
                lngMaxID = lngMaxID + 1
                lngMaxIDActivity = lngMaxIDActivity + 1
                ' The existence check and the copy both use the stripped name. The control file
                ' is listed by Dir too and is skipped here.
                If Dir(PP.Paths.DocPreClassificados & go_StripUnicodeCharactersFromString(pendingDocList(i))) = "" And pendingDocList(i) <> "WorkFlowFileCtrl.wff" Then
                    Try
                        Dim miscname As String = go_StripUnicodeCharactersFromString(pendingDocList(i))
                        Dim orgName As String = pendingDocList(i)
                        With New Util.o.GenericLib.FilesAndDirectories
                            Try
                                ' Copy errors are ignored here; the name and length checks below
                                ' decide whether the copy counts.
                                .Go_CopyFile(PP.Paths.DocPendentes & orgName, PP.Paths.DocPreClassificados & miscname, False, Nothing, Nothing)
                            Catch ex As Exception
                            End Try
                        End With
                        ' Dir on a full path returns only the file name, which is compared to the
                        ' stripped name without regard to case.
                        If UCase(Dir(PP.Paths.DocPreClassificados & miscname)) = UCase(miscname) Then
                            ' Equal sizes are the only content check; a mismatch is logged and the
                            ' original stays where it is.
                            If FileLen(PP.Paths.DocPreClassificados & miscname) = FileLen(PP.Paths.DocPendentes & orgName) Then
                                Dim strExtension As String = UCase(GetExtensionFromFilename(pendingDocList(i)))
                                ' The display type is looked up in VISUAL by the upper-cased
                                ' extension of the original name.
                                Dim lngID_VISUAL As Long = objSQL.GetValueFromStr("VISUAL", "EXTENSAO", strExtension, "ID_VISUAL")
                                ' FULLPATH stores only the stripped file name, and DES stores its
                                ' name part; single quotes are doubled. ACTIVITY_COUNTER and
                                ' IS_DOC are 1, and all classification fields start empty or 0.
                                strSQL = "INSERT INTO WF_ACTIVITIES(ID_GLOBAL_ACTIVITY,ID_ACTIVITY,ID_WF_STATUS,ACTIVITY_COUNTER,IS_DOC,FULLPATH,ID_VISUAL,DES,DATAHORA,ID_UTILIZA,TABELA,CAMPO,ID_CAMPO,ID_T_CAMPO,CLASSIFICADO,ID_REGRA) " & _
                                          "VALUES (" & lngMaxID & "," & lngMaxIDActivity & "," & theID_WF_STATUS & ",1,1,'" & Replace(miscname, "'", "''") & "'," & lngID_VISUAL & ",'" & Replace(GetNameFromFilename(miscname), "'", "''") & "'," & DateParts2DataHora(Now.Year, Now.Month, Now.Day, Now.Hour, Now.Minute, Now.Second) & ",0,'','',0,0,0,0)"
                                ' The original is deleted only when exactly one row is reported.
                                ' Otherwise both files remain, and a later run finds the copy
                                ' already present and only logs the name.
                                If objSQL.JExecuteSQL(strSQL, True) = 1 Then
                                    'OK  Increment list
                                    Try
                                        Kill(PP.Paths.DocPendentes & orgName)
                                    Catch ex As Exception
                                        ProcessError("AddDocumentsToDB -> DeleteFile -> Pendentes", Err.Number, Err.Description, ex.ToString, "JalvoRa.Workflow4Documents")
                                    End Try
                                ElseIf objSQL.ErrorNumber <> 0 Then
                                    ProcessError("AddDocumentsToDB -> SQL", objSQL.ErrorNumber, objSQL.ErrorDescription, strSQL, "JalvoRa.Workflow4Documents")
                                End If
                            Else
                                ProcessError("AddDocumentsToDB -> FileLen", 0, "", UCase(miscname) & " FileLen=0", "JalvoRa.Workflow4Documents")
                            End If
                        Else
                            ProcessError("AddDocumentsToDB -> Compare", 0, "", UCase(orgName), "JalvoRa.Workflow4Documents")
                        End If
                    Catch ex As Exception
                        ProcessError("AddDocumentsToDB -> FileCopy -> Pendente=>PreClassificados", Err.Number, Err.Description, ex.ToString, "JalvoRa.Workflow4Documents")
                    End Try
                Else
                    ' The control file is skipped without a log entry; any other name reaching
                    ' this branch already has a copy.
                    If pendingDocList(i) <> "WorkFlowFileCtrl.wff" Then
                        ProcessError("AddDocumentsToDB -> File Not Detected «PRECLASSIFICADOS»", 0, "", PP.Paths.DocPreClassificados & pendingDocList(i), "JalvoRa.Workflow4Documents")
                    End If
                End If
            Next i

            objSQL.SqlCloseConnection()
        Catch ex As Exception
            ProcessError("AddDocumentsToDB", Err.Number, Err.Description, ex.ToString, "JalvoRa.Workflow4Documents")
        Finally
            objSQL = Nothing
            objRs = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Opens its own connection for each call and returns the first column of the first row as a
    ''' Long, or 0 when there are no rows or an error occurs.
    ''' </summary>
    Private Function Go_QueryDBReturnFirstField(SSQL As String) As Long
        Dim objRs As SqlClient.SqlDataReader
        Dim objSQL As New cSQL

        Try
            Go_QueryDBReturnFirstField = 0
            objSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)

            objRs = objSQL.JExecuteSQL(SSQL, True, False)
            If objSQL.ErrorNumber = 0 Then
                objRs.Read()
                If objRs.HasRows() Then
                    Go_QueryDBReturnFirstField = objRs(0)
                End If
            Else
                ProcessError("Go_QueryDBReturnFirstField -> SQL", objSQL.ErrorNumber, objSQL.ErrorDescription, SSQL, "JalvoRa.Workflow4Documents")
            End If
        Catch ex As Exception
            ProcessError("Go_QueryDBReturnFirstField", Err.Number, Err.Description, ex.ToString, "JalvoRa.Workflow4Documents")
        Finally
            ' Closing happens in Finally, so every path releases the connection.
            objSQL.SqlCloseConnection()
            objSQL = Nothing
            objRs = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Keeps only characters with codes 0–127, so "Relatório.pdf" becomes "Relatrio.pdf". If
    ''' filtering throws, the input is returned unchanged.
    ''' </summary>
    Private Function go_StripUnicodeCharactersFromString(input As String) As String
        Dim MiscOutput As String = input
        Try
            MiscOutput = New String(input.Where(Function(c) Convert.ToInt32(c) <= 127).ToArray())
        Catch ex As Exception
            ProcessError("go_StripNonAlphabetCharacters", Err.Number, Err.Description, ex.ToString, "JalvoRa.Workflow4Documents")
        End Try
        Return MiscOutput
    End Function
    ''' <summary>
    ''' Each active rule is checked against every activity description, either by keyword or by
    ''' splitting the description and looking each piece up in the database. Each match is passed to
    ''' Delegar or Classificar one activity at a time.
    ''' </summary>
    Private Sub RunRulesAutomation(theID_WF_STATUS As Long)
        Dim strSubject As String
        Dim strSubjectCopy As String
        Try
            LoadRegrasList()
            Dim theAREA As ComboBox = Nothing
            LoadFilterEntities(theAREA, 0, False)

            For i = 1 To totRegras
                If theRegras(i).theACTIVA = True Then
                    ' The activity list is reloaded for each active rule before matching.
                    LoadActivities(True, 0, True) 'Load List
                    selectedActivitiesList = Nothing
                    totSelectedActivities = 0
                    For z = 1 To totWF_Activities
                        Dim w1 = lstWF_Activities(z)
                        strSubject = lstWF_Activities(z).theDES
                        ' Search field 0 means a keyword match, and any other value selects a
                        ' lookup definition from Get_SearchFieldValues.
                        Select Case theRegras(i).theSearchField
                            Case 0 'Keyword
                                ' This is a case-insensitive substring test, so keyword "invoice"
                                ' matches "MONTHLY INVOICE 12". An empty keyword matches every
                                ' activity, because InStr finds an empty string at position 1.
                                If InStr(Trim(UCase(strSubject)), Trim(UCase(theRegras(i).theKEYWORD)), CompareMethod.Text) > 0 Then
                                    totSelectedActivities = totSelectedActivities + 1
                                    ReDim Preserve selectedActivitiesList(totSelectedActivities)
                                    ' The activity index goes into slot 0, so each call receives a
                                    ' list with a single activity.
                                    selectedActivitiesList(totSelectedActivities - 1) = z
                                    If theRegras(i).theSearchField = 0 Then
                                        ' Rule type 1 hands the activity to the rule's user; other
                                        ' types classify it with the fixed targets stored in the
                                        ' rule.
                                        If theRegras(i).theTIPO = 1 Then
                                            Delegar(theRegras(i).theID_UTILIZA, "", selectedActivitiesList, theRegras(i).theID_REGRA, True)
                                        Else
                                            strSubjectCopy = strSubject
                                            Classificar(selectedActivitiesList, theRegras(i).theID_CLIENTE, "", theRegras(i).theID_PC, theRegras(i).theID_PASTA, theRegras(i).theID_TAREFA, theRegras(i).theID_PROC, theRegras(i).theID_ACTO, theRegras(i).theCRIARDET, theRegras(i).theID_REGRA, True, theRegras(i).theEXECUTARDILIGENCIA, strSubject, theRegras(i).theID_UTILIZA, strSubjectCopy)
                                        End If
                                    End If
                                    ' The selection is cleared after each match so that the next
                                    ' activity starts with an empty list.
                                    selectedActivitiesList = Nothing
                                    totSelectedActivities = 0
                                End If
                            Case Else
                                ' With the default empty pair, Replace leaves the pieces
                                ' unchanged. REPLACECHAR is read as "from;to". A value without ";"
                                ' gets an empty "to" part.
                                Dim swapC() As String = {"", ""}
                                If Trim(theRegras(i).theREPLACECHAR) <> "" Then
                                    swapC = Split(Trim(theRegras(i).theREPLACECHAR), ";")
                                    If swapC.Length < 2 Then ReDim Preserve swapC(1)
                                End If
                                ' FEF supplies a query template with an XVALUE placeholder, the
                                ' kind of id it returns, and the optional client and PCT filter
                                ' fragments.
                                Dim FEF As structFilterdEntities = Get_SearchFieldValues(theRegras(i).theSearchField)
                                ' Pieces are upper-cased before splitting. For example, "ABC-123
                                ' REPORT" split on "-" gives "ABC" and "123 REPORT".
                                Dim MiscSearch() As String = Split(Trim(UCase(strSubject)), theRegras(i).theSPLITCHAR)
                                If MiscSearch.Length >= 1 Then
                                    'Start Looping Thru the Divided String
                                    For a = 0 To MiscSearch.Length - 1
                                        Dim TheID_CLIENTE_FOUND As Long = 0
                                        Dim TheID_PROCESSO_FOUND As Long = 0
                                        If Trim(MiscSearch(a)) <> "" Then
                                            Dim strSQL As String
                                            If UCase(FEF.ReturnType) = "PASTA" Then
                                                ' The swap is applied to the piece before lookup, so
                                                ' REPLACECHAR "/;-" turns "12/2" into "12-2".
                                                MiscSearch(a) = Replace(MiscSearch(a), swapC(0), swapC(1))
                                                strSQL = Replace(FEF.Query, "XVALUE", Replace(Trim(MiscSearch(a)), "'", "''"))
                                                ' A PCT filter takes precedence over a client
                                                ' filter, and in both filters JGIDCLIJG is replaced
                                                ' by the rule's id.
                                                If theRegras(i).TheID_PCT_FIND > 0 Then
                                                    strSQL = strSQL & Replace(FEF.FILTER_PCT, "JGIDCLIJG", theRegras(i).TheID_PCT_FIND)
                                                ElseIf theRegras(i).TheID_ClIENTE_FIND > 0 Then
                                                    strSQL = strSQL & Replace(FEF.FILTER_CLI, "JGIDCLIJG", theRegras(i).TheID_ClIENTE_FIND)
                                                End If
                                                ' A PASTA result is stored as TheID_CLIENTE_FOUND
                                                ' and later passed in the ID_PASTA position of
                                                ' Classificar.
                                                TheID_CLIENTE_FOUND = Go_QueryDBReturnFirstField(strSQL)
                                            ElseIf UCase(FEF.ReturnType) = "PROCESSO" Then
                                                MiscSearch(a) = Replace(MiscSearch(a), swapC(0), swapC(1))
                                                strSQL = Replace(FEF.Query, "XVALUE", Replace(Trim(MiscSearch(a)), "'", "''"))
                                                If theRegras(i).TheID_PCT_FIND > 0 Then
                                                    strSQL = strSQL & Replace(FEF.FILTER_PCT, "JGIDCLIJG", theRegras(i).TheID_PCT_FIND)
                                                ElseIf theRegras(i).TheID_ClIENTE_FIND > 0 Then
                                                    strSQL = strSQL & Replace(FEF.FILTER_CLI, "JGIDCLIJG", theRegras(i).TheID_ClIENTE_FIND)
                                                End If
                                                TheID_PROCESSO_FOUND = Go_QueryDBReturnFirstField(strSQL)
                                            End If
                                        End If
                                        ' The first piece that resolves to an id wins, and Exit
                                        ' For stops the search for this activity.
                                        If TheID_CLIENTE_FOUND > 0 Or TheID_PROCESSO_FOUND > 0 Then
                                            totSelectedActivities = totSelectedActivities + 1
                                            ReDim Preserve selectedActivitiesList(totSelectedActivities)
                                            selectedActivitiesList(totSelectedActivities - 1) = z
                                            If theRegras(i).theTRATARNOMEAGRAVAR = 1 Then
                                                ' Reversing the swap recovers the piece as it
                                                ' appeared in the subject, so it can be removed
                                                ' before split characters become spaces. For
                                                ' example, "ABC-12/2" with piece "12-2" becomes "ABC
                                                ' ".
                                                strSubject = Replace(UCase(strSubject), Replace(UCase(MiscSearch(a)), swapC(1), swapC(0)), "")
                                                strSubject = Replace(UCase(strSubject), theRegras(i).theSPLITCHAR, " ")
                                            End If
                                            strSubjectCopy = strSubject
                                            ' Only the found folder or process id is passed, in
                                            ' the ID_PASTA and ID_PROC positions, with detail
                                            ' creation forced to True.
                                            Classificar(selectedActivitiesList, 0, "", 0, TheID_CLIENTE_FOUND, 0, TheID_PROCESSO_FOUND, 0, True, theRegras(i).theID_REGRA, True, theRegras(i).theEXECUTARDILIGENCIA, strSubject, theRegras(i).theID_UTILIZA, strSubjectCopy)
                                            selectedActivitiesList = Nothing
                                            totSelectedActivities = 0
                                            Exit For
                                        End If
                                    Next a
                                End If
                        End Select
                    Next z
                End If
            Next i
        Catch ex As Exception
            ' An exception ends the whole rule pass for this status and is logged.
            ProcessError("RunRulesAutomation", Err.Number, Err.Description, ex.ToString, "JalvoRa.Workflow4Documents")
        End Try
    End Sub

End Class
