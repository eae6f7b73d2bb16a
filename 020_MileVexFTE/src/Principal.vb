' Loads the program's settings at startup and then reads and writes rows of the R_FTE table using
' them. Fill_ProgramProperties reads registry values, first from the normal key and then from the
' Wow6432Node view. It fills the shared PP structure, resolves the documents folder through
' Get_DocumentsFolder, parses the database connection string, and finally copies the connection
' values into the Ref_my* fields. GetMaxValue and RECORD_CRUD_FTE each build a fresh cSQL from
' those Ref_my* fields, so Fill_ProgramProperties must succeed first. Both database methods share
' the module-level ClsSQL and tmpRS and report errors through ProcessError instead of throwing.
Imports System.Data.SqlClient
Imports System.IO

Public Module Principal

    ''' <summary>
    ''' Shared by every database method here; each operation assigns a new instance and sets its
    ''' server before querying, so no connection state carries over between calls.
    ''' </summary>
    Public ClsSQL As cSQL

    '****************************************************************
    '* Main program settings
    '****************************************************************
    Public PP As ProgramProperties
    ''' <summary>
    ''' Filled by Fill_ProgramProperties. Folder paths are kept with a trailing backslash so file
    ''' names can be appended directly.
    ''' </summary>
    Public Structure ProgramProperties
        Public AppPath As String
        Public RemotePath As String
        Public LogPath As String
        Public DocPath As String
        Public Database As String
        Public DataSource As String
        Public UserName As String
        Public Password As String
        Public WinUserName As String
        Public WinUserDomain As String
        Public ComputerName As String
        Public IntegratedSecurity As Boolean
        Public ConnectionOK As Boolean
        Public SQLLoginEnabled As Boolean
    End Structure

    '****************************************************************
    '* Global variables
    '****************************************************************
    Public m_dbCommand As SqlClient.SqlCommand
    Public m_dbConnection As SqlClient.SqlConnection

    '****************************************************************
    '* Aux variables
    '****************************************************************
    Public AuxConnStr As String
    ''' <summary>
    ''' Holds the reader from the latest SELECT; GetMaxValue and RECORD_CRUD_FTE both overwrite it.
    ''' </summary>
    Public tmpRS As SqlClient.SqlDataReader

    '****************************************************************
    '* Auxiliary variables
    '****************************************************************
    Public CampoExtra_DataVencimento As String
    Public CampoExtra_NrContrato As String
    Public CampoExtra_NrCompromisso As String
    Public CampoExtra_CodigoComprador As String
    Public CampoExtra_EmailCliente As String
    Public CampoExtra_GLN As String
    Public CampoExtra_EmailFornecedor As String
    '****************************************************************
    '* END OF Auxiliary variables
    '****************************************************************

    Public Ref_myDataSource As String
    Public Ref_myDataBase As String
    Public Ref_myUserName As String
    Public Ref_myPassword As String
    ''' <summary>
    ''' Declared as String, so the Boolean assignment stores the text "True" or "False".
    ''' </summary>
    Public Ref_myIntegratedSecurity As String

    ''' <summary>
    ''' Holds an ID_CAMPO value for R_FTE rows, of the kind GetMaxValue produces.
    ''' </summary>
    Public IDCampo_R_FTE As Long

    '****************************************************************
    '* Fill program properties
    '****************************************************************
    Public Function Fill_ProgramProperties() As Boolean
        Dim AuxPos As Long
        Dim AuxSTR As String
        Dim EnableProxyLogin_Str As String
        Dim RegistryClass As Registry

        RegistryClass = New Registry

        Try

            Fill_ProgramProperties = False

            '****************************************************************
            '* Getting the program directory
            '****************************************************************
            PP.AppPath = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\"


            '****************************************************************
            '* Getting Enable Proxy login flag
            '****************************************************************
            EnableProxyLogin_Str = RegistryClass.Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\SELNEFEN\MILEVEX", "SQLLoginEnabled")
            ' An empty result means the value was not found under the normal key, so the same key
            ' is tried under the Wow6432Node view used by 32-bit installs.
            If EnableProxyLogin_Str = "" Then
                EnableProxyLogin_Str = RegistryClass.Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\Wow6432Node\SELNEFEN\MILEVEX", "SQLLoginEnabled")
            End If

            If EnableProxyLogin_Str = "" Then
                PP.SQLLoginEnabled = False
            Else
                ' CBool accepts "True"/"False" in any case and numeric strings ("0" is False,
                ' other numbers True). Any other text throws, and the Catch then returns False.
                PP.SQLLoginEnabled = CBool(EnableProxyLogin_Str)
            End If

            '****************************************************************
            '* Getting the remote directory (for multi user capabilities)
            '* - Exemplo do conteúdo da directoria DOC\ quando existe
            '*   uma subdirectoria para apontar para outra diferente de "DOC"
            '*         F:\Users\...\Clientes\CLIENTE\DOC.lnk
            '*         F:\Users\...\Clientes\CLIENTE\FRedirect.fcfg
            '****************************************************************
            PP.RemotePath = RegistryClass.Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\SELNEFEN\MILEVEX", "RemotePath")
            ' Lookup order: normal key, then Wow6432Node, then the program folder itself.
            If PP.RemotePath = "" Then
                PP.RemotePath = RegistryClass.Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\Wow6432Node\SELNEFEN\MILEVEX", "RemotePath")
                If PP.RemotePath = "" Then
                    PP.RemotePath = PP.AppPath
                End If
            End If

            PP.DocPath = PP.RemotePath & "DOC\"
            ' Resolves a redirected documents folder if a DOC.lnk shortcut or FRedirect.fcfg file
            ' points elsewhere; otherwise RemotePath plus "DOC\".
            PP.DocPath = Get_DocumentsFolder(PP.RemotePath)

            '****************************************************************
            '* Getting conection string values for SQL Azure
            '****************************************************************
            AuxConnStr = RegistryClass.Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\SELNEFEN\MILEVEX", "ConnectionString")
            ' The connection string is read from the normal key first; the Wow6432Node copy is
            ' only read when this one is empty.
            If AuxConnStr <> "" Then

                '****************************************************************
                '* Getting Database name
                '****************************************************************
                AuxSTR = "INITIAL CATALOG="
                ' The key is searched in an upper-cased copy, so matching ignores case. UCase
                ' keeps the length, so the position is valid for cutting the value from the
                ' original string with its case kept.
                AuxPos = InStr(UCase(AuxConnStr), AuxSTR, CompareMethod.Binary)
                ' Takes everything after the key up to the next semicolon. Example: "Data
                ' Source=srv1;Initial Catalog=db1;" gives the remainder "db1;", the semicolon is
                ' at 4, so 3 characters "db1" are taken. The value must be followed by a
                ' semicolon, or the length becomes -1 and Mid$ throws.
                PP.Database = Mid$(AuxConnStr, AuxPos + Len(AuxSTR), InStr(Mid$(AuxConnStr, AuxPos + Len(AuxSTR)), ";") - 1)

                '****************************************************************
                '* Getting DataSource values
                '****************************************************************
                AuxSTR = "DATA SOURCE="
                AuxPos = InStr(UCase(AuxConnStr), AuxSTR, CompareMethod.Binary)
                PP.DataSource = Mid$(AuxConnStr, AuxPos + Len(AuxSTR), InStr(Mid$(AuxConnStr, AuxPos + Len(AuxSTR)), ";") - 1)

                '****************************************************************
                '* Getting Username values
                '****************************************************************
                AuxSTR = "USER ID="
                AuxPos = InStr(UCase(AuxConnStr), AuxSTR, CompareMethod.Binary)
                PP.UserName = ""
                ' User ID is optional here. It is cleared first, so a string without it leaves
                ' UserName empty, for example under integrated security.
                If AuxPos > 0 Then PP.UserName = Mid$(AuxConnStr, AuxPos + Len(AuxSTR), InStr(Mid$(AuxConnStr, AuxPos + Len(AuxSTR)), ";") - 1)

                '****************************************************************
                '* Getting Password values
                '****************************************************************
                AuxSTR = "PASSWORD="
                AuxPos = InStr(UCase(AuxConnStr), AuxSTR, CompareMethod.Binary)
                ' Password is also optional; when absent, PP.Password keeps whatever it held
                ' before.
                If AuxPos > 0 Then PP.Password = Mid$(AuxConnStr, AuxPos + Len(AuxSTR), InStr(Mid$(AuxConnStr, AuxPos + Len(AuxSTR)), ";") - 1)
            Else
                ' Same parsing as above, applied to the connection string found under the
                ' Wow6432Node view.
                AuxConnStr = RegistryClass.Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\WOW6432Node\SELNEFEN\MILEVEX", "ConnectionString")
                If AuxConnStr <> "" Then

                    '****************************************************************
                    '* Getting Database name
                    '****************************************************************
                    AuxSTR = "INITIAL CATALOG="
                    AuxPos = InStr(UCase(AuxConnStr), AuxSTR, CompareMethod.Binary)
                    PP.Database = Mid$(AuxConnStr, AuxPos + Len(AuxSTR), InStr(Mid$(AuxConnStr, AuxPos + Len(AuxSTR)), ";") - 1)

                    '****************************************************************
                    '* Getting DataSource values
                    '****************************************************************
                    AuxSTR = "DATA SOURCE="
                    AuxPos = InStr(UCase(AuxConnStr), AuxSTR, CompareMethod.Binary)
                    PP.DataSource = Mid$(AuxConnStr, AuxPos + Len(AuxSTR), InStr(Mid$(AuxConnStr, AuxPos + Len(AuxSTR)), ";") - 1)

                    '****************************************************************
                    '* Getting Username values
                    '****************************************************************
                    AuxSTR = "USER ID="
                    AuxPos = InStr(UCase(AuxConnStr), AuxSTR, CompareMethod.Binary)
                    ' In this branch UserName is not cleared first, so a missing User ID keeps its
                    ' earlier value.
                    If AuxPos > 0 Then PP.UserName = Mid$(AuxConnStr, AuxPos + Len(AuxSTR), InStr(Mid$(AuxConnStr, AuxPos + Len(AuxSTR)), ";") - 1)

                    '****************************************************************
                    '* Getting Password values
                    '****************************************************************
                    AuxSTR = "PASSWORD="
                    AuxPos = InStr(UCase(AuxConnStr), AuxSTR, CompareMethod.Binary)
                    If AuxPos > 0 Then PP.Password = Mid$(AuxConnStr, AuxPos + Len(AuxSTR), InStr(Mid$(AuxConnStr, AuxPos + Len(AuxSTR)), ";") - 1)
                End If
            End If


            '****************************************************************
            '* Getting LogPath
            '****************************************************************
            PP.LogPath = RegistryClass.Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\Milevex.exe", "Path")
            ' Falls back from the "Path" value to the key's default (empty-named) value.
            If PP.LogPath = "" Then
                PP.LogPath = RegistryClass.Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\Milevex.exe", "")
            End If

            ' LogPath stays empty when neither value exists, rather than pointing to a LOG folder
            ' under an empty path.
            If PP.LogPath <> "" Then
                PP.LogPath &= "\LOG\"
            End If

            '****************************************************************
            '* Getting server names
            '****************************************************************
            PP.WinUserName = Environment.UserName
            PP.WinUserDomain = Environment.UserDomainName
            ' Host name as reported by DNS, which may differ from the NetBIOS computer name.
            PP.ComputerName = System.Net.Dns.GetHostName()

            ' The database calls connect with the Ref_my* values.
            Ref_myDataSource = PP.DataSource : Ref_myDataBase = PP.Database : Ref_myUserName = PP.UserName : Ref_myPassword = PP.Password : Ref_myIntegratedSecurity = PP.IntegratedSecurity

            Fill_ProgramProperties = True

        Catch ex As Exception
            Fill_ProgramProperties = False
            ProcessError("Fill_ProgramProperties Principal: " & ex.ToString)
        Finally
            ' Drops the reference on both the success and error paths.
            If Not RegistryClass Is Nothing Then
                RegistryClass = Nothing
            End If
        End Try

    End Function


    '****************************************************************
    '* Obtains the correct documents folder path
    '****************************************************************
    Public Function Get_DocumentsFolder(ByVal RemotePATH As String) As String
        Dim AuxSTR As String
        Dim isFolderOK As Boolean

        ' Normalises the trailing backslash so "C:\Data" and "C:\Data\" both give
        ' "C:\Data\DOC.lnk" and "C:\Data\DOC\".
        If Right(RemotePATH, 1) <> "\" Then RemotePATH &= "\"

        Get_DocumentsFolder = RemotePATH & "DOC\"
        Try
            isFolderOK = False 'Default value

            '****************************************************************
            '* Método 1 - SHORTCUT Method
            '* - Exemplo do conteúdo da directoria DOC\ quando existe
            '*   uma subdirectoria para apontar para outra diferente de "DOC"
            '*         F:\Users\...\Clientes\CLIENTE\DOC.lnk
            '*         F:\Users\...\Clientes\CLIENTE\FRedirect.fcfg
            '****************************************************************
            If isFolderOK = False AndAlso File.Exists(RemotePATH & "DOC.lnk") Then
                Dim WshSHELL_RESULT As Object
                Dim WshSHELL_SHORTCUT As Object
                Dim WshCreateShortcut_FileName As Object

                WshCreateShortcut_FileName = RemotePATH & "DOC.lnk"

                ' Late-bound COM object; Nothing when it cannot be created, in which case the
                ' shortcut method is skipped.
                WshSHELL_RESULT = Go_CreateObject_WSCRIPTSHELL("WScript.Shell")
                If Not WshSHELL_RESULT Is Nothing Then
                    Try
                        ' CreateShortcut on an existing .lnk path opens it for reading, so
                        ' targetPath below is the folder the shortcut points to.
                        WshSHELL_SHORTCUT = WshSHELL_RESULT.CreateShortcut(WshCreateShortcut_FileName)
                        If Not WshSHELL_SHORTCUT Is Nothing Then

                            '****************************************************************
                            '* Um shortcut existe! Processar os dados do mesmo...
                            '* Para tal, confirmar se a directoria destino existe
                            '****************************************************************
                            AuxSTR = WshSHELL_SHORTCUT.targetPath

                            ' Adds a backslash only when missing, so the result matches the
                            ' trailing-backslash form used elsewhere.
                            AuxSTR &= IIf(Right$(AuxSTR, 1) <> "\", "\", "")
                            If Directory.Exists(AuxSTR) = True Then
                                '****************************************************************
                                '* PASSED - Final solution: AuxSTR
                                '****************************************************************
                                Get_DocumentsFolder = AuxSTR
                                isFolderOK = True
                            End If
                        End If
                    Catch
                    End Try
                End If
            End If

            '****************************************************************
            '* Método 2 - FCFG FILE Method
            '* - Exemplo do conteúdo da directoria DOC\ quando existe
            '*   uma subdirectoria para apontar para outra diferente de "DOC"
            '*         F:\Users\...\Clientes\CLIENTE\DOC.lnk
            '*         F:\Users\...\Clientes\CLIENTE\FRedirect.fcfg
            '****************************************************************
            If isFolderOK = False AndAlso File.Exists(RemotePATH & "FRedirect.fcfg") Then
                Dim READFILE_DATA As String()
                Dim Aux_Char As String()
                Dim iRow As Integer

                '****************************************************************
                '* Lê o ficheiro de configuração e executa o processamento da 
                '* directoria documental
                '****************************************************************
                READFILE_DATA = File.ReadAllLines(RemotePATH & "FRedirect.fcfg", System.Text.Encoding.GetEncoding("iso-8859-1"))
                If Get_UBound(READFILE_DATA) >= 0 Then
                    For iRow = 0 To UBound(READFILE_DATA)
                        Aux_Char = Split(READFILE_DATA(iRow), "=")
                        ' Only lines with exactly one "=" count; a path containing "=" or a line
                        ' with no "=" is skipped.
                        If Get_UBound(Aux_Char) = 1 Then
                            ' Key match ignores case. The loop does not stop on success, so when
                            ' several DOCPATH lines point to existing folders, the last one wins.
                            If UCase(Aux_Char(0)) = "DOCPATH" Then
                                AuxSTR = Aux_Char(1)
                                AuxSTR &= IIf(Right$(AuxSTR, 1) <> "\", "\", "")
                                If Directory.Exists(AuxSTR) = True Then
                                    '****************************************************************
                                    '* PASSED - Final solution: AuxSTR
                                    '****************************************************************
                                    Get_DocumentsFolder = AuxSTR
                                    isFolderOK = True
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        Catch
        End Try
    End Function
    ''' <summary>
    ''' Returns -1 instead of raising an error when the array is Nothing, so callers can test for
    ''' "no entries" with a single comparison.
    ''' </summary>
    Private Function Get_UBound(ByRef a() As String) As Integer
        On Error GoTo L1
        Get_UBound = -1

        Get_UBound = UBound(a)

L0:     Exit Function

L1:     'Array vazio
        Resume L0

    End Function
    ''' <summary>
    ''' Returns Nothing when the WScript.Shell COM object cannot be created, because the error
    ''' handler resumes at the exit with the return value still Nothing.
    ''' </summary>
    Private Function Go_CreateObject_WSCRIPTSHELL(ByVal Obj As String) As Object
        On Error GoTo L1
        Go_CreateObject_WSCRIPTSHELL = Nothing

        Return CreateObject("WScript.Shell")

L0:     Exit Function

L1:     'error
        Resume L0

    End Function

    '****************************************************************
    '* Function to get the maximum value for the FTE table
    '****************************************************************
    Public Function GetMaxValue() As Long
        Dim AuxID As Long

        Try

            '****************************************************************
            '* Initialize function's return value
            '****************************************************************
            AuxID = 0

            '****************************************************************
            '* Getting the information
            '****************************************************************
            ClsSQL = New cSQL
            ClsSQL.SetSQLServer(Ref_myDataSource, Ref_myDataBase, Ref_myUserName, Ref_myPassword, Ref_myIntegratedSecurity)

            the_SQL = ""
            the_SQL = "SELECT MAX(ID_CAMPO) as MAXVAL FROM R_FTE (NOLOCK) "
            ' The trailing True, False arguments are the same as in every other call in this
            ' module.
            tmpRS = ClsSQL.JExecuteSQL(the_SQL, True, False)

            If ClsSQL.ErrorDescription <> "" Then
                ProcessError(the_SQL & "->" & ClsSQL.ErrorDescription)
            Else
                If Not IsNothing(tmpRS) Then
                    If tmpRS.HasRows() Then
                        tmpRS.Read()
                        ' MAX over an empty table returns a single NULL row, which is why the
                        ' empty case gives 1 rather than leaving 0.
                        If IsDBNull(tmpRS("MAXVAL")) Then
                            AuxID = 1
                        Else
                            AuxID = CLng(tmpRS("MAXVAL") + 1)
                        End If
                    End If
                End If
            End If
            ' Closed on the success path here and again in the Catch, so the connection is not
            ' left open either way.
            ClsSQL.SqlCloseConnection()

        Catch ex As Exception
            AuxID = 0
            ClsSQL.SqlCloseConnection()
            ProcessError("GetMaxValue: " & ex.Message & " " & ex.ToString & " " & the_SQL)
        End Try


        '****************************************************************
        '* Function's return value
        '****************************************************************
        GetMaxValue = AuxID

    End Function
    ''' <summary>
    ''' Keeps one R_FTE row per (ID_CAMPO, NOME) pair in step with myVAlOR. With NewRecord True it
    ''' inserts directly without looking up. Otherwise an existing row is updated when the value is
    ''' non-empty and deleted when it is empty, and a missing row is inserted only when the value is
    ''' non-empty. It returns True whenever no exception occurs, even if a statement failed and was
    ''' only logged.
    ''' </summary>
    Public Function RECORD_CRUD_FTE(ByVal myIDCAMPO As Long, ByVal myNOME As String, ByVal myVAlOR As String, ByVal NewRecord As Boolean) As Boolean

        Try

            ' Skips the lookup entirely; the caller is expected to know the row does not exist
            ' yet.
            If NewRecord = True Then GoTo create_new


            '****************************************************************
            '* Function's return value
            '****************************************************************
            RECORD_CRUD_FTE = False


            '****************************************************************
            '* Getting the information
            '****************************************************************
            ClsSQL = New cSQL
            ClsSQL.SetSQLServer(Ref_myDataSource, Ref_myDataBase, Ref_myUserName, Ref_myPassword, Ref_myIntegratedSecurity)

            the_SQL = ""
            ' NOME is trimmed and single quotes are doubled so names containing apostrophes stay
            ' inside the SQL string literal.
            the_SQL = "SELECT VALOR FROM R_FTE WHERE NOME='" & Replace(Trim(myNOME), "'", "''") & "' AND ID_CAMPO=" & myIDCAMPO
            tmpRS = ClsSQL.JExecuteSQL(the_SQL, True, False)

            If ClsSQL.ErrorDescription <> "" Then
                ProcessError(the_SQL & "->" & ClsSQL.ErrorDescription)
                ' A failed lookup still returns True through exit_Update; the failure is only
                ' logged.
                GoTo exit_Update
            End If

            '****************************************************************
            '* Checking if the tmp file is OK
            '****************************************************************
            If IsNothing(tmpRS) Then GoTo exit_Update

            If tmpRS.HasRows() Then

                tmpRS.Read()
                ' The reader's connection is closed before the UPDATE or DELETE, which each open
                ' their own cSQL.
                ClsSQL.SqlCloseConnection()

                If myVAlOR <> "" Then

                    '****************************************************************
                    '* UPDATE
                    '****************************************************************
                    ClsSQL = New cSQL
                    ClsSQL.SetSQLServer(Ref_myDataSource, Ref_myDataBase, Ref_myUserName, Ref_myPassword, Ref_myIntegratedSecurity)
                    the_SQL = ""
                    ' The value is trimmed here. The INSERT below stores it as given, so leading
                    ' or trailing spaces survive only on first insert.
                    the_SQL = "UPDATE R_FTE SET VALOR='" & Replace(Trim(myVAlOR), "'", "''") & "' WHERE ID_CAMPO=" & myIDCAMPO & " AND NOME='" & Replace(Trim(myNOME), "'", "''") & "'"
                    ClsSQL.JExecuteSQL(the_SQL, True, False)
                    If ClsSQL.ErrorDescription <> "" Then ProcessError(the_SQL & "->" & ClsSQL.ErrorDescription)
                    ClsSQL.SqlCloseConnection()
                    GoTo exit_Update

                Else

                    If myVAlOR <> "" Then GoTo exit_Update

                    '****************************************************************
                    '* DELETE
                    '****************************************************************
                    ClsSQL = New cSQL
                    ClsSQL.SetSQLServer(Ref_myDataSource, Ref_myDataBase, Ref_myUserName, Ref_myPassword, Ref_myIntegratedSecurity)
                    the_SQL = ""
                    ' An empty value means "remove this field": the existing row is deleted rather
                    ' than stored with an empty VALOR.
                    the_SQL = "DELETE FROM R_FTE WHERE NOME='" & Replace(Trim(myNOME), "'", "''") & "' AND ID_CAMPO=" & myIDCAMPO
                    ClsSQL.JExecuteSQL(the_SQL, True, False)
                    If ClsSQL.ErrorDescription <> "" Then ProcessError(the_SQL & "->" & ClsSQL.ErrorDescription)
                    ClsSQL.SqlCloseConnection()
                    GoTo exit_Update

                End If

            End If
            ' Reached only when the lookup found no row; the connection is closed before falling
            ' through to the insert.
            ClsSQL.SqlCloseConnection()

            '****************************************************************
            '* Create new record...
            '****************************************************************
create_new: If myVAlOR <> "" Then

                ClsSQL = New cSQL
                ClsSQL.SetSQLServer(Ref_myDataSource, Ref_myDataBase, Ref_myUserName, Ref_myPassword, Ref_myIntegratedSecurity)
                the_SQL = ""
                the_SQL = "INSERT INTO R_FTE (ID_CAMPO,NOME,VALOR) VALUES (" & myIDCAMPO & ",'" & Replace(Trim(myNOME), "'", "''") & "','" & Replace(myVAlOR, "'", "''") & "')"
                ClsSQL.JExecuteSQL(the_SQL, True, False)
                If ClsSQL.ErrorDescription <> "" Then ProcessError(the_SQL & "->" & ClsSQL.ErrorDescription)
                ClsSQL.SqlCloseConnection()

            End If

' Every path that completes without an exception, including logged SQL errors, ends here and
' returns True.
exit_Update: RECORD_CRUD_FTE = True

        Catch ex As Exception
            RECORD_CRUD_FTE = False
            ' Closes whichever connection ClsSQL holds when the exception occurred.
            ClsSQL.SqlCloseConnection()
            ProcessError("RECORD_CRUD_FTE: " & ex.Message & " " & ex.ToString & " " & the_SQL)
        End Try

    End Function
End Module
