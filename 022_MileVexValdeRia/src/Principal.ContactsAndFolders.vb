' Gathers contacts into the shared array myTmpContactos, first from the default Outlook contacts
' folder and then from active database users, and also resolves program settings, connection mode,
' the documents folder and whether an email was already recorded. GetContactosOutlook resets the
' array, so it must run before GetContactosUtilizadores, which appends to it.
' _oldFill_ProgramProperties fills PP from the registry, and every later SetSQLServer call reads
' its server, database and credentials from PP. CheckEmail_BD reports through the shared tFound
' flag and myEmailDetail text rather than through a return value.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Text
Imports MileVex.ValdeRiaLog

Partial Public Module Principal


#Region "Variaveis Globais"




#End Region

#Region "Contactos"


    ''' <summary>
    ''' Copies each Outlook contact into myTmpContactos through late-bound calls on myApp, so myApp
    ''' must already hold a running Outlook application object before this is called.
    ''' </summary>
    Public Sub GetContactosOutlook()
        Dim i As Object = Nothing
        Dim myItems As Object = Nothing
        Dim myICount As Integer = 0
        ' Resets the shared list. Index 0 is never filled, so entries run from 1 to the upper
        ' bound.
        ReDim myTmpContactos(0)

        Try
            ' 10 is the Outlook value for the default Contacts folder of the current profile.
            myItems = myApp.GetNamespace("Mapi").GetDefaultFolder(10).Items
            myICount = myItems.Count
            ' With no items, the user is told and the method returns, leaving the array with only
            ' the unused index 0 (length 1).
            If myICount = 0 Then
                MsgBox("Não existem contactos de Outlook a exportar.", MsgBoxStyle.Information)
                myItems = Nothing
                Exit Sub
            End If

            ' Outlook collections are 1-based. Items that are not contacts (Class 40), such as
            ' distribution lists, are skipped, so the array holds the contacts only.
            Dim n As Integer = 0
            For ix As Integer = 1 To myICount
                i = myItems.Item(ix)
                If i.Class <> 40 Then Continue For

                ' n counts only the accepted contacts, so the array grows by one slot per contact
                ' and has no gaps when other item kinds are skipped.
                n += 1
                ReDim Preserve myTmpContactos(n)
                With myTmpContactos(n)
                    .myFileAs = i.FileAs
                    .myFirstName = i.FirstName
                    .myLastName = i.LastName
                    .myMorada = i.MailingAddressStreet
                    .myLocalidade = i.MailingAddressCity
                    .myCPostal = i.MailingAddressPostalCode
                    .myFax = i.BusinessFaxNumber
                    .myEmail = i.Email1Address
                    .myEmail2 = i.Email2Address
                    ' Every entry starts with myCheck set True, both here and for users appended
                    ' later.
                    .myCheck = True
                End With
            Next
        Catch ex As Exception
            ' A failure part way through is logged, and the contacts copied before it stay in the
            ' array.
            M_Log.ProcessError("GetContactosOutlook Principal", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        Finally
            i = Nothing
            myItems = Nothing
        End Try
    End Sub


    ''' <summary>
    ''' Appends one entry per active user with an email to myTmpContactos, taking the connection
    ''' settings from PP, so PP must be filled first.
    ''' </summary>
    Public Sub GetContactosUtilizadores()

        Dim cSQL_uti As New cSQL
        Dim myReader As SqlDataReader = Nothing
        Dim myCount As Long = 0

        cSQL_uti.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)


        ' Users are appended after whatever the array already holds. If Outlook gave 3 contacts,
        ' the array has length 4 (index 0 unused), so myCount starts at 3 and the first user lands
        ' at index 4. With no array, the first user lands at 1.
        If Not myTmpContactos Is Nothing AndAlso myTmpContactos.Length > 0 Then
            myCount = myTmpContactos.Length - 1
        End If

        Try
            ' Only active users (INACTIVO = 0) whose person record has a non-empty email are read.
            ' The query text is kept in the shared mySQL so it can be logged.
            mySQL = "select nome, email from pessoas " & _
                   " inner join utiliza On pessoas.id_pessoa=utiliza.id_pessoa where utiliza.INACTIVO=0 and pessoas.email<>''"

            myReader = cSQL_uti.JExecuteSQL(mySQL, True, False)
            ' A failed query is reported through ErrorDescription, not an exception. In that case
            ' the error is logged and nothing is appended.
            If Not String.IsNullOrEmpty(cSQL_uti.ErrorDescription) Then
                M_Log.ProcessError("GetContactosUtilizadores Module:Principal", 0, cSQL_uti.ErrorDescription, mySQL, True, "")
                Exit Sub
            End If

            If Not myReader Is Nothing Then
                While myReader.Read()
                    myCount = myCount + 1
                    ReDim Preserve myTmpContactos(myCount)
                    With myTmpContactos(myCount)
                        .myCheck = True
                        ' The stored name is passed through M_Cifrar.Cifrar with False and
                        ' trimmed. The result fills both the first name and the FileAs field, and
                        ' the last name, address and fax are left unset.
                        .myFirstName = Trim(M_Cifrar.Cifrar(myReader("nome").ToString, False))
                        .myFileAs = Trim(M_Cifrar.Cifrar(myReader("nome").ToString, False))

                        .myEmail = Trim(M_Cifrar.Cifrar(myReader("email").ToString, False))
                        .myCheck = True
                    End With
                End While
            End If


        Catch ex As Exception
            M_Log.ProcessError("GetContactosUtilizadores Module:Principal", 0, ex.Message, mySQL, True, Trim(GetLoginUtilizador))
        Finally
            ' This block also runs after the early Exit Sub, so a reader that was opened is always
            ' closed.
            If Not myReader Is Nothing Then
                If myReader.IsClosed = False Then
                    myReader.Close()
                End If
            End If
        End Try
    End Sub
#End Region


    ''' <summary>
    ''' Tries to open a connection with PP's settings and records in PP which security mode worked.
    ''' It returns True on success. On failure it returns False and leaves ConnectionOK and
    ''' IntegratedSecurity False.
    ''' </summary>
    Private Function [Go_ConnectionTest]() As Boolean
        Dim cSQL_Ob As New cSQL


        [Go_ConnectionTest] = False
        Try
            ' Both flags are cleared first, so a failed test never leaves an earlier success
            ' recorded. The first attempt in either branch therefore uses SQL login.
            PP.IntegratedSecurity = False
            PP.ConnectionOK = False
            cSQL_Ob.SqlCloseConnection()
            ' When SQL login is enabled, only SQL login is tried. Otherwise SQL login is tried
            ' first and integrated security is the fallback.
            If PP.SQLLoginEnabled = True Then
                cSQL_Ob.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                If cSQL_Ob.SQLOpenConnectionBefore() = True Then
                    PP.ConnectionOK = True
                    PP.IntegratedSecurity = False
                    [Go_ConnectionTest] = True
                End If
            Else

                cSQL_Ob.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                If cSQL_Ob.SQLOpenConnectionBefore() = True Then
                    PP.ConnectionOK = True
                    PP.IntegratedSecurity = False
                    [Go_ConnectionTest] = True
                Else
                    ' This is the second attempt with integrated security forced on. If it opens,
                    ' PP.IntegratedSecurity becomes True, and later SetSQLServer calls that pass
                    ' PP.IntegratedSecurity use Windows authentication.
                    cSQL_Ob.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, True)
                    If cSQL_Ob.SQLOpenConnectionBefore() = True Then
                        PP.ConnectionOK = True
                        PP.IntegratedSecurity = True
                        [Go_ConnectionTest] = True
                    End If
                End If

            End If
            ' The test connection is closed after both outcomes, so only the PP flags carry the
            ' result.
            cSQL_Ob.SqlCloseConnection()
        Catch ex As Exception
            M_Log.ProcessError("Get_IntegratedSecurity Principal", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        Finally
            cSQL_Ob = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the upper bound of a string array, or -1 when UBound raises, such as for an array
    ''' that was never assigned. The -1 is set before the call and the error handler jumps straight
    ''' to the exit. Example: Nothing gives -1, and a two-element array gives 1.
    ''' </summary>
    Private Function Get_UBound(ByRef a As String()) As Integer
        On Error GoTo Get_UBound_Err
        Get_UBound = -1
        Get_UBound = UBound(a)
Get_UBound_End:
        Exit Function
Get_UBound_Err:
        Resume Get_UBound_End
    End Function
    ''' <summary>
    ''' Returns a WScript.Shell COM object, or Nothing when creation fails, because the error
    ''' handler resumes at the exit while the result still holds Nothing.
    ''' </summary>
    Private Function [Go_CreateObject_WSCRIPTSHELL](ByVal Obj As String) As Object
        On Error GoTo Err_Go_CreateObject_WSCRIPTSHELL
        Dim myTmpObject As Object = Nothing
        [Go_CreateObject_WSCRIPTSHELL] = myTmpObject
        myTmpObject = CreateObject("WScript.Shell", "")
        [Go_CreateObject_WSCRIPTSHELL] = myTmpObject

Exit_Go_CreateObject_WSCRIPTSHELL:
        Exit Function
Err_Go_CreateObject_WSCRIPTSHELL:
        Resume Exit_Go_CreateObject_WSCRIPTSHELL

    End Function

    ''' <summary>
    ''' Returns the documents folder for a base path. It first checks a DOC.lnk shortcut there, then
    ''' a FRedirect.fcfg file, and falls back to base\DOC\. Every returned path ends with a
    ''' backslash.
    ''' </summary>
    Public Function Get_DocumentsFolder(ByVal RemotePATH As String) As String
        If Right(RemotePATH, 1) <> "\" Then RemotePATH = RemotePATH & "\"
        ' The default is set before any lookup, so it is what the caller gets when both lookups
        ' fail or throw. Example: "C:\App" gives "C:\App\DOC\".
        Get_DocumentsFolder = RemotePATH & "DOC" & "\"
        Try
            Dim Fail As Boolean = False
            Dim myPathDOC As String
            Dim myShortCut As Object
            Dim myWScriptShell As Object
            Dim myShortcutFileName As Object

            ' Fail becomes True once a folder has been found, so the redirect file is read only
            ' when the shortcut gave no existing folder.
            If Fail = False AndAlso System.IO.File.Exists(RemotePATH & "DOC.lnk") = True Then
                myShortcutFileName = RemotePATH & "DOC.lnk"
                myWScriptShell = [Go_CreateObject_WSCRIPTSHELL]("WScript.Shell")
                If myWScriptShell Is Nothing Then
                Else
                    Try
                        myShortCut = myWScriptShell.CreateShortcut(myShortcutFileName)
                        If Not myShortCut Is Nothing Then
                            ' The shortcut's target path is used only if that directory exists.
                            ' Otherwise the redirect file is tried next. Errors from reading the
                            ' shortcut are swallowed.
                            myPathDOC = myShortCut.targetPath : myPathDOC = myPathDOC & IIf(Right(myPathDOC, 1) <> "\", "\", "")
                            If System.IO.Directory.Exists(myPathDOC) = True Then
                                Get_DocumentsFolder = myPathDOC : Fail = True
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                End If
            End If

            ' The file is read as ISO-8859-1 lines of the form key=value. A key of DOCPATH, in any
            ' case, names a folder.
            If Fail = False AndAlso System.IO.File.Exists(RemotePATH & "FRedirect.fcfg") = True Then
                Dim strArr() As String, myIdx As Integer
                Dim mySplit() As String
                strArr = System.IO.File.ReadAllLines(RemotePATH & "FRedirect.fcfg", System.Text.Encoding.GetEncoding("iso-8859-1"))
                If Get_UBound(strArr) >= 0 Then
                    ' The loop does not stop at a match, so when several DOCPATH lines name
                    ' existing folders, the last one wins.
                    For myIdx = 0 To UBound(strArr)
                        mySplit = Split(strArr(myIdx), "=")
                        ' Only lines with exactly one "=" are considered. "DOCPATH=D:\Docs" yields
                        ' "D:\Docs\" if that folder exists, while "a=b=c" splits into three parts
                        ' and is ignored.
                        If Get_UBound(mySplit) = 1 Then
                            If UCase(mySplit(0)) = "DOCPATH" Then
                                myPathDOC = mySplit(1) : myPathDOC = myPathDOC & IIf(Right(myPathDOC, 1) <> "\", "\", "")
                                If System.IO.Directory.Exists(myPathDOC) = True Then
                                    Get_DocumentsFolder = myPathDOC : Fail = True
                                End If
                            End If
                        End If
                    Next
                End If
            End If

        Catch ex As System.Exception

        End Try
    End Function

    ''' <summary>
    ''' Loads PP from the HKLM MILEVEX registry key, falling back to its Wow6432Node copy, and
    ''' derives the log and documents paths and the connection fields. It returns True only when
    ''' every step ran without an exception, which is logged.
    ''' </summary>
    Function _oldFill_ProgramProperties() As Boolean
        Dim myRegistry As New Registry
        Dim myVal As String
        Dim aStart As Long
        Dim a1 As String
        Try
            _oldFill_ProgramProperties = False
            ' An empty result means the value is missing under the native key, so the 32-bit
            ' registry view is tried next.
            myVal = myRegistry.Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\SELNEFEN\MILEVEX", "SQLLoginEnabled")
            If myVal = "" Then
                myVal = myRegistry.Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\Wow6432Node\SELNEFEN\MILEVEX", "SQLLoginEnabled")
            End If
            If myVal = "" Then
                PP.SQLLoginEnabled = False
            Else
                ' The string is converted to Boolean implicitly. A value that cannot be converted
                ' throws, and the function then returns False.
                PP.SQLLoginEnabled = myVal
            End If

            ' RemotePath falls back to the Wow6432Node key and then to the application path, so it
            ' is never left empty when AppPath is set.
            PP.RemotePath = myRegistry.Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\SELNEFEN\MILEVEX", "RemotePath")
            If PP.RemotePath = "" Then
                PP.RemotePath = myRegistry.Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\Wow6432Node\SELNEFEN\MILEVEX", "RemotePath")
                If PP.RemotePath = "" Then PP.RemotePath = PP.AppPath
            End If

            PP.DocPath = PP.RemotePath & "DOC" & "\"
            ' This overwrites the default on the line above with the shortcut or redirect target
            ' when one exists. Get_DocumentsFolder also adds the missing backslash.
            PP.DocPath = Get_DocumentsFolder(PP.RemotePath)

            ' A backslash is added after RemotePath when it does not already end with one.
            PP.LogPath = PP.RemotePath & IIf(Right(PP.RemotePath, 1) <> "\", "\", "") & "LOG" & "\"
            ' The log module writes to RemotePath\LOG\ under the fixed name MilevexEmails.
            M_Log.LOGPATH = PP.LogPath
            M_Log.LOGFILENAME = "MilevexEmails"

            AuxConnStr = myRegistry.Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\SELNEFEN\MILEVEX", "ConnectionString")
            If AuxConnStr <> "" Then
                ' Keys are found case-insensitively, but values keep their original case. Each
                ' value runs up to the next ";". For example, "Data Source=S1;Initial Catalog=JG;"
                ' gives Database "JG". A ";" is appended when the string lacks a final one, so the
                ' last value is read too.
                If Right(AuxConnStr, 1) <> ";" Then AuxConnStr = AuxConnStr & ";"
                a1 = "INITIAL CATALOG="
                aStart = InStr(UCase(AuxConnStr), a1)
                PP.Database = Mid(AuxConnStr, (aStart + Len(a1)), InStr(Mid(AuxConnStr, (aStart + Len(a1))), ";") - 1)
                a1 = "DATA SOURCE="
                aStart = InStr(UCase(AuxConnStr), a1)
                PP.DataSource = Mid(AuxConnStr, (aStart + Len(a1)), InStr(Mid(AuxConnStr, (aStart + Len(a1))), ";") - 1)
                a1 = "USER ID="
                aStart = InStr(UCase(AuxConnStr), a1)
                ' User ID and Password are optional. When they are absent, PP.UserName and
                ' PP.Password keep whatever they held before.
                If aStart > 0 Then PP.UserName = Mid(AuxConnStr, (aStart + Len(a1)), InStr(Mid(AuxConnStr, (aStart + Len(a1))), ";") - 1)
                a1 = "PASSWORD="
                aStart = InStr(UCase(AuxConnStr), a1)
                If aStart > 0 Then PP.Password = Mid(AuxConnStr, (aStart + Len(a1)), InStr(Mid(AuxConnStr, (aStart + Len(a1))), ";") - 1)
            Else
                'Tenta ir buscar em WOW6432Node
                AuxConnStr = myRegistry.Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\WOW6432Node\SELNEFEN\MILEVEX", "ConnectionString")
                ' This repeats the same parsing for the 32-bit registry view, and only when the
                ' native key has no connection string.
                If AuxConnStr <> "" Then
                    If Right(AuxConnStr, 1) <> ";" Then AuxConnStr = AuxConnStr & ";"
                    a1 = "INITIAL CATALOG="
                    aStart = InStr(UCase(AuxConnStr), a1)
                    PP.Database = Mid(AuxConnStr, (aStart + Len(a1)), InStr(Mid(AuxConnStr, (aStart + Len(a1))), ";") - 1)
                    a1 = "DATA SOURCE="
                    aStart = InStr(UCase(AuxConnStr), a1)
                    PP.DataSource = Mid(AuxConnStr, (aStart + Len(a1)), InStr(Mid(AuxConnStr, (aStart + Len(a1))), ";") - 1)
                    a1 = "USER ID="
                    aStart = InStr(UCase(AuxConnStr), a1)
                    If aStart > 0 Then PP.UserName = Mid(AuxConnStr, (aStart + Len(a1)), InStr(Mid(AuxConnStr, (aStart + Len(a1))), ";") - 1)
                    a1 = "PASSWORD="
                    aStart = InStr(UCase(AuxConnStr), a1)
                    If aStart > 0 Then PP.Password = Mid(AuxConnStr, (aStart + Len(a1)), InStr(Mid(AuxConnStr, (aStart + Len(a1))), ";") - 1)
                End If
            End If

            ' The Windows user, domain and host name are recorded on each call, regardless of the
            ' registry contents.
            PP.WinUserName = Environment.UserName
            PP.WinUserDomain = Environment.UserDomainName
            PP.ComputerName = System.Net.Dns.GetHostName

            _oldFill_ProgramProperties = True
        Catch ex As Exception
            M_Log.ProcessError("Fill_ProgramProperties Principal", 0, ex.Message, ex.ToString, True, "")
        Finally
            If Not myRegistry Is Nothing Then
                myRegistry = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Sets tFound when an email already stored for the given date has the same subject and the
    ''' same sender, or an empty stored sender. For each such match it appends a block to
    ''' myEmailDetail describing the user, client, folder or process, and task.
    ''' </summary>
    Sub CheckEmail_BD(ByVal myDate As String, ByVal mySubject As String, ByVal SenderEmailAddress As String)
        Dim cSQL_local As New cSQL
        Dim cSQL_Det As New cSQL
        Dim myReader As SqlDataReader
        tFound = False
        Dim myMailSQL As String = ""
        myEmailDetail = ""
        Try
            cSQL_local.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

            ' The date is embedded with single quotes doubled, and the sender is passed through
            ' PreparaSQLString. Rows with an empty stored sender match every sender.
            Dim myMainSQL As String = "select  " & _
                    " EMAILS.DE_ENDERECO AS EMAILS_ENDERECO,EMAILS.ID_DET AS EMAILS_IDDET,EMAILS.ASSUNTO AS EMAILS_ASSUNTO," & _
                    "EMAILS.ID_UTILIZA, " & _
                    " utiliza.LOGIN, DET.TIPO, DET.DES as DET_DES" & _
                    " from   emails WITH (NOLOCK) " & _
                    " inner join utiliza" & _
                    " on Emails.id_utiliza = utiliza.id_utiliza " & _
                    " INNER JOIN DET" & _
                    " ON EMAILS.ID_DET=DET.ID_DET" & _
                    " where  EMAILS.TDATA='" & Replace(myDate, "'", "''") & "' AND " & _
                    " ((EMAILS.DE_ENDERECO = '" & Trim(PreparaSQLString(SenderEmailAddress)) & "') or (EMAILS.DE_ENDERECO = ''))"

            myReader = cSQL_local.JExecuteSQL(myMainSQL, True, False)

            If Not IsNothing(myReader) Then
                If myReader.HasRows = True Then
                    While myReader.Read()
                        ' Subjects are compared without regard to case or surrounding spaces,
                        ' after turning stored doubled quotes back into single ones. Example: "
                        ' Re: O'Brien " matches a stored "RE: O''Brien".
                        If UCase(Trim(mySubject)) = UCase(Trim(Replace(myReader("EMAILS_ASSUNTO"), "''", "'"))) Then
                            tFound = True
                            ' TIPO 1 rows are linked through tarefas to a folder. All other TIPO
                            ' values are linked through ACTOS and PROC to a process and its
                            ' folder.
                            If myReader("TIPO") = 1 Then
                                cSQL_Det.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                                myMailSQL = "SElect PASTAS.NUMERO AS PASTA_NUMERO, PASTAS.DES AS PASTA_DES, CLIENTES.NUMERO as CLI_NUMERO, PESSOAS.NOME AS CLI_NOME" & _
                                            " from DET WITH (NOLOCK) inner JOIN tarefas " & _
                                            " on det.id_det = tarefas.id_det INNER JOIN pastas " & _
                                            " on tarefas.id_pasta = pastas.id_pasta INNER JOIN clientes " & _
                                            " on pastas.id_cliente = clientes.id_cliente " & _
                                            " INNER JOIN PESSOAS " & _
                                            " ON CLIENTES.ID_PESSOA=PESSOAS.ID_PESSOA " & _
                                            " where (det.id_det =" & myReader("EMAILS_IDDET") & ")"
                                Dim myDetRead As SqlDataReader = cSQL_Det.JExecuteSQL(myMailSQL, True, False)
                                If Not IsNothing(myDetRead) Then
                                    If myDetRead.HasRows = True Then
                                        ' Only the first row of the detail query is used for each
                                        ' matching email.
                                        myDetRead.Read()
                                        myEmailDetail = myEmailDetail & vbCrLf & "************************************" & vbCrLf & "Utilizador : " & Trim(myReader("LOGIN").ToString) & vbCrLf & "Cliente:" & Trim(myDetRead("CLI_NUMERO").ToString) & "-" & Trim(M_Cifrar.Cifrar(myDetRead("CLI_NOME").ToString, False)) & vbCrLf & "Pasta:" & Trim(myDetRead("PASTA_NUMERO").ToString) & "-" & Trim(myDetRead("PASTA_DES").ToString) & vbCrLf & "Tarefa:" & Trim(M_Cifrar.Cifrar(myReader("DET_DES").ToString, False))
                                        cSQL_Det.JEndExecuteSQL(myDetRead)
                                    End If
                                End If
                            Else
                                cSQL_Det.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                                myMailSQL = "SELECT [PROC].NUMERO AS PROC_NUMERO, [PROC].DES AS PROC_DES, CLIENTES.NUMERO as CLI_NUMERO, PESSOAS.NOME AS CLI_NOME" & _
                                            " from DET WITH (NOLOCK) INNER JOIN ACTOS WITH (NOLOCK) " & _
                                            " on det.id_det = ACTOS.id_det INNER JOIN [PROC]" & _
                                            " ON ACTOS.ID_PROC=[PROC].ID_PROC" & _
                                            " INNER JOIN PASTAS ON [PROC].ID_PASTA=PASTAS.ID_PASTA" & _
                                            " INNER JOIN clientes " & _
                                            " on pastas.id_cliente = clientes.id_cliente" & _
                                            " INNER JOIN PESSOAS " & _
                                            " ON CLIENTES.ID_PESSOA=PESSOAS.ID_PESSOA " & _
                                            " where (det.id_det =" & myReader("EMAILS_IDDET") & ")"
                                Dim myDetRead As SqlDataReader = cSQL_Det.JExecuteSQL(myMailSQL, True, False)
                                ' Only this branch checks ErrorDescription. A failed query here is
                                ' logged and adds no detail text, although tFound is already True.
                                If cSQL_Det.ErrorDescription <> "" Then
                                    M_Log.ProcessError("CheckEmail_BD Module:Principal", 0, cSQL_Det.ErrorDescription, myMailSQL, True, Trim(GetLoginUtilizador))
                                Else
                                    If Not IsNothing(myDetRead) Then
                                        If myDetRead.HasRows = True Then
                                            myDetRead.Read()
                                            myEmailDetail = myEmailDetail & vbCrLf & "***********************************" & vbCrLf & "Utilizador : " & Trim(myReader("LOGIN").ToString) & vbCrLf & "Cliente:" & Trim(myDetRead("CLI_NUMERO").ToString) & "-" & Trim(M_Cifrar.Cifrar(myDetRead("CLI_NOME").ToString, False)) & vbCrLf & "Processo:" & Trim(myDetRead("PROC_NUMERO").ToString) & "-" & Trim(myDetRead("PROC_DES").ToString) & vbCrLf & "Acto Processual:" & Trim(M_Cifrar.Cifrar(myReader("DET_DES").ToString, False))
                                            cSQL_Det.JEndExecuteSQL(myDetRead)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End While
                End If
            End If
        Catch ex As Exception
            M_Log.ProcessError("CheckEmails_BD Principal", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        Finally
            ' Both connections are closed whether the lookup succeeded, found nothing or threw.
            cSQL_local.SqlCloseConnection()
            cSQL_Det.SqlCloseConnection()
        End Try
    End Sub


End Module
