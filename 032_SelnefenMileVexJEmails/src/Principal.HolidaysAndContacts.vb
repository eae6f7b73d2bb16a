' Automates Outlook from this module through the shared myApp object. CriaAppointment builds,
' sends and shows a single appointment. TrataFeriados reads holidays from the J_FERIADOS table and
' turns each one into a calendar item, using a registry flag so each pair of years is handled
' once. GetContactosOutlook copies the default contacts folder into myTmpContactos.
' Get_DocumentsFolder resolves the documents path from a shortcut or a redirect file. The shared
' arrays myTmpAttachments, myTmpFeriados and myTmpContactos are used from index 1, with slot 0
' left empty. TrataFeriados connects with PP.IntegratedSecurity, which Go_ConnectionTest sets.
Imports Selnefen.JLib.Geral
Imports Selnefen.MileVex.ValdeRiaLog

Partial Public Module Principal
    'Classes
    'PROGRAM: Sistema
    'APPLICATION

    Public Sub CriaAppointment(ByVal mySubject As String, ByVal myBody As String, ByVal dtInicio1 As Date, ByVal dtExecutar1 As Date, Optional ByVal myPara As String = "")
        ' Declared outside the Try without a type, so every member call below is late-bound and
        ' the Finally block can always release it.
        Dim Appointment1
        Try
            Dim i As Long
            Dim myMails As String
            Dim sTemp As String
            Dim myPos As Integer

            myMails = myPara
            Appointment1 = myApp.CreateItem(1)

            ' Attachments are taken from index 1 upward, so slot 0 is never attached and an array
            ' holding only slot 0 adds nothing.
            If UBound(myTmpAttachments) > 0 Then
                For i = 1 To UBound(myTmpAttachments)
                    Appointment1.Attachments.Add(myTmpAttachments(i).myPathName, , , myTmpAttachments(i).myFileName)
                Next
            End If

            Appointment1.Subject = mySubject
            Appointment1.Start = Convert.ToDateTime(dtInicio1)
            Appointment1.End = Convert.ToDateTime(dtExecutar1)
            Appointment1.Body = myBody
            Appointment1.ReminderSet = True
            Appointment1.ReminderMinutesBeforeStart = 15
            Appointment1.ReminderPlaySound = False
            Appointment1.Sensitivity = 0
            Appointment1.Importance = 2
            Appointment1.BusyStatus = 2
            Appointment1.UnRead = True

            'Recipients
            If myMails <> "" Then
                ' Splits the semicolon list one address at a time and resolves after each Add. For
                ' "a@x;b@y", the first pass finds ";" at 4, adds the first three characters
                ' through myLeft and keeps "b@y". The next pass finds no ";", adds "b@y" and
                ' exits.
                Dim myTotalLen As Long
                Dim myLen As Long
                myTotalLen = Len(myMails)
                For i = 1 To myTotalLen
                    myPos = 0
                    myPos = InStr(1, myMails, ";", CompareMethod.Text)

                    If myPos > 0 Then
                        sTemp = ""
                        sTemp = myLeft(myMails, myPos - 1)

                        Appointment1.Recipients.Add(sTemp)

                        Appointment1.Recipients.ResolveAll()

                    Else

                        sTemp = myMails

                        Appointment1.Recipients.Add(sTemp)

                        Appointment1.Recipients.ResolveAll()
                        Exit For

                    End If

                    ' Drops the consumed address and its semicolon, so the next InStr search
                    ' starts on the remaining text.
                    myMails = Mid(myMails, myPos + 1)
                    myLen = Len(myMails)
                    ' Resetting the counter keeps the For from running out before the list is used
                    ' up. The loop really ends through Exit For when no semicolon remains.
                    i = 1
                Next

            End If
            ' The item is saved before it is sent and then shown non-modally. Any failure here is
            ' only logged, because the Catch does not rethrow.
            Appointment1.Save()
            Appointment1.Send()
            Appointment1.Display(False)

        Catch ex As Exception
            M_Log.ProcessError("CriaAppointment Principal", 0, ex.Message, ex.ToString(), True)
        Finally
            Appointment1 = Nothing
        End Try
    End Sub
    Public Sub TrataFeriados()
        Dim myJGR As Selnefen.JLib.Registry
        myJGR = New Selnefen.JLib.Registry

        Dim i As Integer
        Dim k As Integer
        Dim sAno As String

        Dim myJSQL As cSQL
        myJSQL = New cSQL

        sAno = ""
        ReDim myTmpFeriados(0)
        i = 0
        tmpRS = Nothing
        myFolder = Nothing

        myFolder = myApp.GetNamespace("Mapi").GetDefaultFolder(9)
        ' For current year Y, the key suffix is "Y/Y+1". It is the same text written at the end as
        ' this pair's done-flag.
        sAno = Year(Now) & "/" & (Year(Now) + 1)

        ' The flag is read from HKLM before the Try, so the routine runs once per year pair on
        ' each machine. An error in this read is not logged here.
        If Val(myJGR.Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\Selnefen\Milevex\", "MilevexEmails_" & sAno)) = 1 Then
            MsgBox("Rotina já foi aplicada para os anos: " & sAno, MsgBoxStyle.Information)
            Exit Sub
        End If

        Try

            myJSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

            ' If the previous pair (Y-1/Y) is already flagged, year Y's holidays were created
            ' then, so only year Y+1 is fetched. Otherwise both years are fetched. DATA is matched
            ' by text that starts with the year.
            If Val(myJGR.Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\Selnefen\Milevex\", "MilevexEmails_" & (Year(Now) - 1) & "/" & Year(Now))) = 1 Then
                mySQL = "SELECT * FROM J_FERIADOS WHERE (DATA LIKE '" & Year(Now) + 1 & "%') ORDER BY DATA"
            Else
                mySQL = "SELECT * FROM J_FERIADOS WHERE (DATA LIKE '" & Year(Now) & "%') OR (DATA LIKE '" & Year(Now) + 1 & "%') ORDER BY DATA"
            End If

            tmpRS = myJSQL.JExecuteSQL(mySQL, True, False)
            If Not IsNothing(tmpRS) Then
                ' Each row goes to the next slot from 1 upward, and i ends as the row count. That
                ' count bounds the creation loop below.
                Do While tmpRS.Read()
                    If tmpRS.HasRows Then
                        i += 1
                        ReDim Preserve myTmpFeriados(i)
                        With myTmpFeriados(i)
                            .myData = tmpRS.Item("DATA")
                            .myDes = Trim(CStr(tmpRS.Item("DES")))
                            .myTipo = Trim(tmpRS.Item("TIPO"))
                            ' Only the codes "L" and "N" become labels. Any other code leaves the
                            ' type blank, which later makes the subject the bare description and
                            ' the item all-day.
                            If .myTipo = "L" Then
                                .myTipo = "Feriado Local"
                            ElseIf .myTipo = "N" Then
                                .myTipo = "Feriado Nacional"
                            Else
                                .myTipo = ""
                            End If
                        End With
                    End If
                Loop
            End If
            ' Ends the reader even when the query returned Nothing.
            Call myJSQL.JEndExecuteSQL(tmpRS)

            'Verifica Feriados que têm de ser criados
            Dim MyApi As Object
            ' Creates one calendar item per holiday from slot 1 to i. Once the loop ends, the
            ' pair's flag is written. An error before that point leaves the pair unflagged, so the
            ' routine runs again next time.
            For k = 1 To i
                MyApi = myApp.CreateItem(1)
                If Not myTmpFeriados(k).myTipo = "" Then
                    MyApi.Subject = myTmpFeriados(k).myTipo & " - " & myTmpFeriados(k).myDes
                Else
                    MyApi.Subject = myTmpFeriados(k).myDes
                End If

                MyApi.Body = ""
                MyApi.Start = myTmpFeriados(k).myData
                MyApi.IsOnlineMeeting = False
                MyApi.ResponseRequested = False
                MyApi.ReminderSet = False

                ' National and untyped holidays become all-day events. Local holidays keep a timed
                ' start from myData.
                If myTmpFeriados(k).myTipo = "Feriado Nacional" Or myTmpFeriados(k).myTipo = "Férias Judiciais" Or myTmpFeriados(k).myTipo = "" Then
                    MyApi.AllDayEvent = True
                Else
                    MyApi.AllDayEvent = False
                End If
                MyApi.Importance = 2
                MyApi.BusyStatus = 2
                MyApi.MeetingStatus = 0 'Non_meeting
                MyApi.Display(False)
                MyApi.Close(0)
                MyApi = Nothing
            Next

            'Indica que o utilizador já aplicou rotina Feriados para estes anos
            myJGR.Set_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\Selnefen\Milevex\", "MilevexEmails_" & sAno, 1)

            'visualizar calendário Outlook
            myApp.ActiveExplorer.SelectFolder(myFolder)
            ' After the items are created, the calendar folder picked at the start is brought into
            ' the active explorer window.
            myApp.ActiveExplorer.ShowPane(4, True)

        Catch ex As Exception
            M_Log.ProcessError("TrataFeriados", 0, ex.Message, ex.ToString(), True)
        Finally
            myFolder = Nothing
            myJSQL.SqlCloseConnection()
            myJSQL = Nothing
        End Try
    End Sub


    Public Sub GetContactosOutlook()
        Dim oContact As Object = Nothing
        Dim myContactos As Object = Nothing
        Dim j As Integer = 0
        Dim n As Integer = 0
        ' Resets the shared array so that only contacts from this call remain.
        ReDim myTmpContactos(0)

        Try
            myContactos = myApp.GetNamespace("Mapi").GetDefaultFolder(10).Items
            j = myContactos.Count

            If j = 0 Then
                MsgBox("Não existem contactos de Outlook a exportar.", MsgBoxStyle.Information)
                myContactos = Nothing
                Exit Sub
            End If

            ' Outlook item collections start at 1, so the loop runs from 1 to Count. An empty
            ' folder has already exited with a message, and the Finally still runs.
            For i As Integer = 1 To j

                oContact = myContactos.Item(i)

                ' Items whose Class is not 40 are skipped without leaving a gap. Because n
                ' advances only for kept items, 3 items with the second one skipped fill slots 1
                ' and 2.
                If oContact.Class <> 40 Then Continue For

                n += 1
                ReDim Preserve myTmpContactos(n)

                With myTmpContactos(n)
                    .myFileAs = (oContact.FileAs)
                    .myFirstName = (oContact.FirstName)
                    .myLastName = (oContact.LastName)
                    .myMorada = (oContact.MailingAddressStreet)
                    .myLocalidade = (oContact.MailingAddressCity)
                    .myCPostal = (oContact.MailingAddressPostalCode)
                    .myFax = (oContact.BusinessFaxNumber)
                    .myEmail = (oContact.Email1Address)
                    .myEmail2 = (oContact.Email2Address)
                    ' Every copied contact starts out checked.
                    .myCheck = True
                End With

            Next
        Catch ex As Exception
            M_Log.ProcessError("GetContactosOutlook Principal", 0, ex.Message, ex.ToString(), True)
        Finally

            oContact = Nothing
            myContactos = Nothing
        End Try

    End Sub


    Private Function Go_ConnectionTest() As Boolean
        'Test SQL Server Login Mode
        Dim myJSQLServer As cSQL

        myJSQLServer = New cSQL

        Go_ConnectionTest = False

        Try

            ' Both flags are cleared first, so any failure, including an exception, leaves
            ' ConnectionOK and IntegratedSecurity False and returns False.
            PP.IntegratedSecurity = False
            PP.ConnectionOK = False

            myJSQLServer.SqlCloseConnection()

            ' When SQL logins are enabled, only SQL authentication is tried.
            If PP.SQLLoginEnabled Then
                myJSQLServer.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                If myJSQLServer.SQLOpenConnectionBefore() Then
                    PP.ConnectionOK = True
                    PP.IntegratedSecurity = False
                    Go_ConnectionTest = True
                End If
            Else
                ' Here the first attempt also uses SQL authentication, because IntegratedSecurity
                ' was just set to False.
                myJSQLServer.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                If myJSQLServer.SQLOpenConnectionBefore() Then
                    PP.ConnectionOK = True
                    PP.IntegratedSecurity = False
                    Go_ConnectionTest = True
                Else
                    'test Windows Active Directory security
                    myJSQLServer.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, True)
                    ' Falls back to Windows authentication. Success records IntegratedSecurity
                    ' True, which later SetSQLServer calls such as the one in TrataFeriados pass
                    ' on.
                    If myJSQLServer.SQLOpenConnectionBefore Then
                        PP.ConnectionOK = True
                        PP.IntegratedSecurity = True
                        Go_ConnectionTest = True
                    End If
                End If
            End If
            ' The connection is only a probe, so it is closed whether or not it opened.
            myJSQLServer.SqlCloseConnection()

        Catch ex As Exception


            M_Log.ProcessError("Get_IntegratedSecurity Principal", 0, ex.Message, ex.ToString(), True)

        Finally

            myJSQLServer = Nothing

        End Try

    End Function

    Private Function Get_UBound(ByRef a As String()) As Integer
        'Precisei implementar isto porque se o UBound tiver a 0 passa para -1 e não -2, ou seja, no caso do UBound é válido porque traz o mesmo valor que a função abaixo. 
        'No caso do "Else" do IIF, na segunda expressão, o UBound retorna o mesmo valor que a função abaixo, por isso causava bug pois não é válido porque retorna o valor do ELSE.

        On Error GoTo ERROR_Renamed

        ' -1 is set before UBound, so when UBound raises, the handler resumes to the exit and -1
        ' is returned. An empty array also gives -1, so callers test >= 0 to mean "at least one
        ' element".
        Get_UBound = -1

        Get_UBound = UBound(a)

EXIT_Renamed:
        Exit Function
ERROR_Renamed:
        Resume EXIT_Renamed
    End Function

    Private Function Go_CreateObject_WSCRIPTSHELL(ByVal Obj As String) As Object
        On Error GoTo ERROR_Renamed

        Go_CreateObject_WSCRIPTSHELL = Nothing
        ' The Obj argument is ignored and the ProgID is fixed. Any creation error is swallowed and
        ' the function returns Nothing.
        Go_CreateObject_WSCRIPTSHELL = CreateObject("WScript.Shell", "")
EXIT_Renamed:
        Exit Function
ERROR_Renamed:
        Resume EXIT_Renamed
    End Function

    Public Function Get_DocumentsFolder(ByVal RemotePATH As String) As String
        Dim MyObjectLNK As Object
        Dim WshShell As Object
        Dim MyShortcut As Object
        Dim TargetPath As String
        Dim Ok As Boolean
        Dim j As Integer


        ' A trailing backslash is added so the file names can be appended directly. The default
        ' result is RemotePATH\DOC\, and it stands whenever neither override yields an existing
        ' folder.
        If Right(RemotePATH, 1) <> "\" Then RemotePATH = RemotePATH & "\"
        Get_DocumentsFolder = RemotePATH & "DOC\"

        Try

            Ok = False

            If Not Ok Then

                ' The shortcut is tried first. The redirect file is read only when the shortcut is
                ' missing, unreadable or points to a folder that does not exist.
                If System.IO.File.Exists(RemotePATH & "DOC.lnk") Then

                    MyObjectLNK = RemotePATH & "DOC.lnk"

                    WshShell = Go_CreateObject_WSCRIPTSHELL("WScript.Shell")

                    If WshShell IsNot Nothing Then
                        Try
                            'CREATES A SHORTCUT FOR read the "SHELL"

                            MyShortcut = WshShell.CreateShortcut(MyObjectLNK)

                            'IT SAVES THE P HTS TO THE "MyShortcut" ONLY IF "MyShortcut" HAS BEEN CREATED SUCCESSFULLY

                            If MyShortcut IsNot Nothing Then

                                'GETS "TargetPath" of the "DOC.lnk"
                                TargetPath = MyShortcut.targetPath

                                ' The target is normalised to end in a backslash, matching the
                                ' default result's form.
                                TargetPath = TargetPath & IIf(Right(TargetPath, 1) <> "\", "\", "")

                                If System.IO.Directory.Exists(TargetPath) Then
                                    Get_DocumentsFolder = TargetPath
                                    Ok = True

                                End If


                            End If
                        Catch ex As Exception

                        End Try


                    End If

                End If

            End If

            'Result File: "FRedirect.fcfg"

            If Not Ok Then

                ' The file is read as ISO-8859-1, one setting per line in the form key=value.
                If System.IO.File.Exists(RemotePATH & "FRedirect.fcfg") Then

                    Dim lines() As String = _
                                  System.IO.File.ReadAllLines(RemotePATH & "FRedirect.fcfg", _
                                                              System.Text.Encoding.GetEncoding("iso-8859-1"))

                    If Get_UBound(lines) >= 0 Then

                        Dim aCFG() As String

                        For j = 0 To UBound(lines)

                            'SET "Equal" as Delimiter
                            aCFG = Split(lines(j), "=")

                            'CHECKS "aCFG" HAS 2 INDICES
                            If Get_UBound(aCFG) = 1 Then

                                ' The key is compared in upper case, so "docpath" also matches.
                                ' Surrounding spaces are not trimmed, so "DOCPATH =" does not
                                ' match.
                                If UCase(aCFG(0)) = "DOCPATH" Then

                                    TargetPath = aCFG(1)

                                    TargetPath = TargetPath & IIf(Right(TargetPath, 1) <> "\", "\", "")


                                    ' The loop does not stop at a match, so the last DOCPATH line
                                    ' whose folder exists wins. The outer Catch swallows any error
                                    ' and returns the value set so far.
                                    If System.IO.Directory.Exists(TargetPath) Then
                                        Get_DocumentsFolder = TargetPath
                                        Ok = True


                                    End If

                                End If

                            End If

                        Next j

                    End If

                End If

            End If
        Catch

        End Try
    End Function
End Module
