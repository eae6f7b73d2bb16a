' Reads program settings from the Windows registry and holds them, along with a SQL helper and the
' current query reader, as module-wide state shared by the routines below. Fill_ProgramProperties
' runs first to build PP, whose connection pieces the callers then pass to each query routine.
' Every query routine creates a fresh cSQL, runs its text through JExecuteSQL, reads tmpRS and
' closes the connection before returning. GetDataDoc, GetEmailContact and Get_Document2Base64 fill
' the record and base64 fields of a document. TrataGravaDocFactApi stores an outbound id per
' document, type and file type, and GetOutboundIDFromTable reads it back. Most failures are caught
' and turned into a False or empty result or a message box.
Imports System.Data.SqlClient
Imports Microsoft
Imports System.Text
Imports System.Net
Imports System.IO

Public Module Principal

    ''' <summary>
    ''' Each query routine replaces this with a new instance, so it only ever tracks the connection
    ''' of the most recent query. Nested calls must therefore finish with one connection before the
    ''' next routine starts.
    ''' </summary>
    Public ClsSQL As cSQL
    Public PP As ProgramProperties
    Public m_dbCommand As SqlCommand
    Public m_dbConnection As SqlConnection
    Public AuxConnStr As String
    ''' <summary>
    ''' Points at the reader of the most recent query. Any routine that runs a query leaves this on
    ''' its own result.
    ''' </summary>
    Public tmpRS As SqlDataReader

    Public PDFbase64String As String
    Public KeepToken As String

    ''' <summary>
    ''' GetData stores rows from index 1 upward. Slot 0 comes from the initial ReDim and keeps
    ''' default values, so UBound equals the row count.
    ''' </summary>
    Public myAux() As myDocFt
    Public myAuxUploadDoc As myDocFt

    ''' <summary>
    ''' Returns True only when every step completes without an exception. On any exception it
    ''' returns False and leaves PP partly filled. Each setting is read first from the native
    ''' registry key and then from the Wow6432Node mirror, the 32-bit view on 64-bit Windows, when
    ''' the first value is empty.
    ''' </summary>
    Public Function Fill_ProgramProperties() As Boolean

        Dim R As Registry

        Dim AuxPos As Long
        Dim AuxStr As String

        R = New Registry
        Try
            Fill_ProgramProperties = False
            'Registry
            PP.AppPath = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) & "\"

            AuxStr = R.Get_RegistryValue(Win32.RegistryHive.LocalMachine, "SOFTWARE\SELNEFEN\MILEVEX", "SQLLoginEnabled")
            If AuxStr = "" Then
                AuxStr = R.Get_RegistryValue(Win32.RegistryHive.LocalMachine, "SOFTWARE\Wow6432Node\SELNEFEN\MILEVEX", "SQLLoginEnabled")
            End If
            ' An empty value in both keys means False. Otherwise CBool accepts text such as "True"
            ' or "1". Text like "abc" throws, and the Catch turns that into a False result for the
            ' whole function.
            If AuxStr = "" Then
                PP.SQLLoginEnabled = False
            Else
                PP.SQLLoginEnabled = CBool(AuxStr)
            End If

            'path dos ficheiros comuns
            PP.RemotePath = R.Get_RegistryValue(Win32.RegistryHive.LocalMachine, "SOFTWARE\SELNEFEN\MILEVEX", "RemotePath")
            ' When neither key holds a remote path, the program folder is used. AppPath already
            ' ends in a backslash.
            If PP.RemotePath = "" Then
                PP.RemotePath = R.Get_RegistryValue(Win32.RegistryHive.LocalMachine, "SOFTWARE\Wow6432Node\SELNEFEN\MILEVEX", "RemotePath")
                If PP.RemotePath = "" Then
                    'se não ha path remoto, a local
                    PP.RemotePath = PP.AppPath
                End If
            End If
            PP.DocPath = PP.RemotePath & "DOC\"
            ' Get_DocumentsFolder adds a missing trailing backslash and "DOC\" itself. It may then
            ' redirect to a shortcut or config target, and its result is the value DocPath keeps.
            PP.DocPath = Get_DocumentsFolder(PP.RemotePath)

            'connection string
            AuxConnStr = R.Get_RegistryValue(Win32.RegistryHive.LocalMachine, "SOFTWARE\SELNEFEN\MILEVEX", "ConnectionString")
            ' The connection string is split into its parts by key. Database and DataSource are
            ' always taken. User ID and Password are set to empty when their key is absent.
            If AuxConnStr <> "" Then
                If Right(AuxConnStr, 1) <> ";" Then AuxConnStr = AuxConnStr & ";"

                'Initial Catalog (Database)
                AuxStr = "INITIAL CATALOG="
                ' Each key is matched case-insensitively, but the value keeps its original case.
                ' Example: in "Data Source=SRV1;Initial Catalog=JG;..." the key starts at position
                ' 18, the value at 34, and the next ";" is 3 characters on, so Database = "JG".
                ' A ";" is appended above when the string lacks a final one, so the last value is
                ' read too.
                AuxPos = InStr(UCase(AuxConnStr), AuxStr)
                PP.Database = Mid(AuxConnStr,
                            AuxPos + Len(AuxStr),
                            InStr(Mid(AuxConnStr, AuxPos + Len(AuxStr)), ";") - 1)

                'DATA SOURCE 
                AuxStr = "DATA SOURCE="
                AuxPos = InStr(UCase(AuxConnStr), AuxStr)
                PP.DataSource = Mid(AuxConnStr,
                            AuxPos + Len(AuxStr),
                            InStr(Mid(AuxConnStr, AuxPos + Len(AuxStr)), ";") - 1)

                'USER ID 
                AuxStr = "USER ID="
                AuxPos = InStr(UCase(AuxConnStr), AuxStr)
                PP.UserName = ""
                If AuxPos > 0 Then PP.UserName = Mid(AuxConnStr,
                            AuxPos + Len(AuxStr),
                            InStr(Mid(AuxConnStr, AuxPos + Len(AuxStr)), ";") - 1)

                'PASSWORD 
                AuxStr = "PASSWORD="
                AuxPos = InStr(UCase(AuxConnStr), AuxStr)
                PP.Password = ""
                If AuxPos > 0 Then PP.Password = Mid(AuxConnStr,
                            AuxPos + Len(AuxStr),
                            InStr(Mid(AuxConnStr, AuxPos + Len(AuxStr)), ";") - 1)

            Else
                ' Reached only when the native key has no connection string. The Wow6432Node value
                ' is parsed exactly like the branch above, and when it is empty too the connection
                ' fields keep whatever PP already held.
                AuxConnStr = R.Get_RegistryValue(Win32.RegistryHive.LocalMachine, "SOFTWARE\WOW6432Node\SELNEFEN\MILEVEX", "ConnectionString")
                If AuxConnStr <> "" Then
                    If Right(AuxConnStr, 1) <> ";" Then AuxConnStr = AuxConnStr & ";"

                    'Initial Catalog (Database)
                    AuxStr = "INITIAL CATALOG="
                    AuxPos = InStr(UCase(AuxConnStr), AuxStr)
                    PP.Database = Mid(AuxConnStr,
                                AuxPos + Len(AuxStr),
                                InStr(Mid(AuxConnStr, AuxPos + Len(AuxStr)), ";") - 1)

                    'DATA SOURCE 
                    AuxStr = "DATA SOURCE="
                    AuxPos = InStr(UCase(AuxConnStr), AuxStr)
                    PP.DataSource = Mid(AuxConnStr,
                                AuxPos + Len(AuxStr),
                                InStr(Mid(AuxConnStr, AuxPos + Len(AuxStr)), ";") - 1)

                    'USER ID 
                    AuxStr = "USER ID="
                    AuxPos = InStr(UCase(AuxConnStr), AuxStr)
                    PP.UserName = ""
                    If AuxPos > 0 Then PP.UserName = Mid(AuxConnStr,
                                AuxPos + Len(AuxStr),
                                InStr(Mid(AuxConnStr, AuxPos + Len(AuxStr)), ";") - 1)

                    'PASSWORD 
                    AuxStr = "PASSWORD="
                    AuxPos = InStr(UCase(AuxConnStr), AuxStr)
                    PP.Password = ""
                    If AuxPos > 0 Then PP.Password = Mid(AuxConnStr,
                                AuxPos + Len(AuxStr),
                                InStr(Mid(AuxConnStr, AuxPos + Len(AuxStr)), ";") - 1)

                End If
            End If
            'log.path 
            PP.LogPath = R.Get_RegistryValue(Win32.RegistryHive.LocalMachine, "SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\Milevex.exe", "Path")
            ' The App Paths "Path" value is tried first. Failing that, the key's default value is
            ' stripped of its quotes, and only its folder is kept.
            If PP.LogPath = "" Then
                AuxStr = Replace(R.Get_RegistryValue(Win32.RegistryHive.LocalMachine, "SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\Milevex.exe", ""), """", "")
                ' The default value is the executable's full path, so only its folder is kept.
                If AuxStr <> "" Then PP.LogPath = System.IO.Path.GetDirectoryName(AuxStr)
            End If
            ' "\LOG\" is added only when some folder was found, otherwise LogPath stays empty.
            ' Example: a default value of "C:\Apps\X.exe" gives "C:\Apps", then "C:\Apps\LOG\".
            If PP.LogPath <> "" Then PP.LogPath &= "\LOG\"

            ' The Windows user, domain and host name are captured once, at the moment this
            ' function runs.
            PP.WinUserName = Environment.UserName
            PP.WinUserDomain = Environment.UserDomainName
            PP.ComputerName = Dns.GetHostName

            Fill_ProgramProperties = True

        Catch ex As Exception
            Fill_ProgramProperties = False
        Finally
            If R IsNot Nothing Then R = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Starts from RemotePATH plus "DOC\", for example "C:\Data" becomes "C:\Data\DOC\". A DOC.lnk
    ''' shortcut in that folder may override this, and otherwise a DOCPATH line in FRedirect.fcfg
    ''' may. Each override is used only when its target folder exists. Any error keeps the result
    ''' reached so far.
    ''' </summary>
    Public Function Get_DocumentsFolder(RemotePATH As String) As String

        If Right(RemotePATH, 1) <> "\" Then RemotePATH = RemotePATH & "\"
        Get_DocumentsFolder = RemotePATH & "DOC\"

        Try
            '####################
            '## Verifica ficheiro correspondente do documents persolnalizado
            Dim theShell As Object
            Dim newShortCut As Object
            Dim AuxStr As Object
            Dim FicheiroProcessado As Boolean
            Dim myPath As String
            FicheiroProcessado = False
            ' The flag is still False here, so the shortcut check always runs first.
            If Not FicheiroProcessado Then
                If System.IO.File.Exists(RemotePATH & "DOC.lnk") Then
                    AuxStr = RemotePATH & "DOC.lnk"
                    ' The shell is created by late binding. CreateShortcut on an existing .lnk
                    ' loads it, so its targetPath can be read.
                    theShell = Go_CreateObject_WSCRIPTSHELL("WScript.Shell")
                    If Not IsNothing(theShell) Then
                        ' This inner Try means a shortcut that cannot be read leaves the flag
                        ' False, so the config-file step still runs.
                        Try
                            newShortCut = theShell.CreateShortcut(AuxStr)
                            If Not IsNothing(newShortCut) Then
                                myPath = CStr(newShortCut.targetPath)
                                myPath = myPath & IIf(Right(myPath, 1) <> "\", "\", "")
                                ' A target folder that does not exist is ignored, and the config
                                ' file then gets its turn.
                                If System.IO.Directory.Exists(myPath) Then
                                    Get_DocumentsFolder = myPath
                                    FicheiroProcessado = True
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                End If
            End If

            If Not FicheiroProcessado Then
                If System.IO.File.Exists(RemotePATH & "FRedirect.fcfg") Then
                    Dim myLinha() As String
                    Dim myNovoLinha() As String
                    ' The file is read as ISO-8859-1 so that accented Latin characters in paths
                    ' decode as single-byte text.
                    myLinha = System.IO.File.ReadAllLines(RemotePATH & "FRedirect.fcfg", System.Text.Encoding.GetEncoding("iso-8859-1"))
                    If Get_UBound(myLinha) >= 0 Then
                        For i As Integer = 0 To UBound(myLinha)
                            myNovoLinha = Split(myLinha(i), "=")
                            ' Only lines that split into exactly two parts count, so a path that
                            ' itself contains "=" is skipped. The key is matched
                            ' case-insensitively.
                            If Get_UBound(myNovoLinha) = 1 Then
                                If UCase(myNovoLinha(0)) = "DOCPATH" Then
                                    myPath = myNovoLinha(1)
                                    myPath = myPath & IIf(Right(myPath, 1) <> "\", "\", "")
                                    ' The loop does not stop at a match, so the last valid DOCPATH
                                    ' line whose folder exists wins. Example: "DocPath=D:\Docs"
                                    ' gives "D:\Docs\".
                                    If System.IO.Directory.Exists(myPath) Then
                                        Get_DocumentsFolder = myPath
                                        FicheiroProcessado = True
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' Returns the upper bound, or -1 when UBound raises, for example on a Nothing array. The error
    ''' is passed to Err_sigilo.TrataEventoErro.
    ''' </summary>
    Private Function Get_UBound(ByRef a() As String) As Integer

        On Error GoTo trata_erro
        Get_UBound = -1
        Get_UBound = UBound(a)

trata_sair:
        ' Error handling is switched off before leaving, so the exit path cannot jump back into
        ' the handler.
        On Error Resume Next
        Exit Function

trata_erro:
        Err_sigilo.TrataEventoErro("Get_UBound " & Err.Description, Err.Number)
        Resume trata_sair

    End Function

    ''' <summary>
    ''' Returns Nothing when the WScript.Shell COM object cannot be created, after the error has
    ''' been reported through Err_sigilo.TrataEventoErro.
    ''' </summary>
    Private Function Go_CreateObject_WSCRIPTSHELL(ByVal Obj As String) As Object

        On Error GoTo trata_erro
        Go_CreateObject_WSCRIPTSHELL = Nothing
        Go_CreateObject_WSCRIPTSHELL = CreateObject("WScript.Shell")

trata_sair:
        On Error Resume Next
        Exit Function

trata_erro:
        Err_sigilo.TrataEventoErro("Go_CreateObject_WSCRIPTSHELL " & Err.Description, Err.Number)
        Resume trata_sair

    End Function

    ''' <summary>
    ''' Each string value spliced into the SQL text built below goes through here, while Long values
    ''' are concatenated directly. Example: d'Ouro becomes d''Ouro, which SQL reads back as one
    ''' quote.
    ''' </summary>
    Private Function SqlTexto(ByVal Valor As String) As String
        'duplica as plicas para uso seguro dentro de texto SQL
        Return Replace(Valor, "'", "''")
    End Function

    ''' <summary>
    ''' Runs the caller's SQL. The result must contain the column named by myID plus serie and
    ''' nrdoc. Returns True only when rows come back with no error. With no rows, myAux keeps the
    ''' contents of the previous call.
    ''' </summary>
    Public Function GetData(mySQL As String, myID As String, myDataSource As String, myDataBase As String, myUserName As String, myPassword As String, myIntegratedSecurity As Boolean) As Boolean
        GetData = False

        'retorna os documentos recebidos na API ainda por fazer pull
        ClsSQL = New cSQL

        Try
            ClsSQL.SetSQLServer(myDataSource, myDataBase, myUserName, myPassword, myIntegratedSecurity)
            tmpRS = ClsSQL.JExecuteSQL(mySQL, True, False)
            If ClsSQL.ErrorDescription = "" Then
                If Not IsNothing(tmpRS) Then
                    If tmpRS.HasRows Then
                        GetData = True
                        ReDim myAux(0)
                        Dim myCounter As Long = 0
                        ' myAux is enlarged by ReDim Preserve for each row. Example: three rows
                        ' leave myAux sized 0..3, with the data in 1, 2 and 3.
                        Do While tmpRS.Read
                            myCounter = myCounter + 1
                            ReDim Preserve myAux(myCounter)
                            myAux(myCounter).myID = tmpRS(myID)
                            myAux(myCounter).mySerie = Trim(tmpRS("serie"))
                            myAux(myCounter).myNrDoc = tmpRS("nrdoc")
                        Loop
                    End If
                End If
            End If
            ClsSQL.SqlCloseConnection()
        Catch ex As Exception
            ' An exception part way through the reading also lands here. That resets the True set
            ' earlier, although myAux may already hold some rows.
            GetData = False
            ClsSQL.SqlCloseConnection()
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Loads one FACTURACAO row, chosen by id and type, into myAuxUploadDoc and then looks up the
    ''' client's email. A SQL error is shown in a message box and the function returns False, but
    ''' the close and the email lookup still run.
    ''' </summary>
    Public Function GetDataDoc(myTipo As String, myID As Long, myDataSource As String, myDataBase As String, myUserName As String, myPassword As String, myIntegratedSecurity As Boolean) As Boolean
        Try

            'le passo a passo
            GetDataDoc = False
            ClsSQL = New cSQL
            ClsSQL.SetSQLServer(myDataSource, myDataBase, myUserName, myPassword, myIntegratedSecurity)
            Dim theSQL As String = "select escritor_ncontribuinte, data, nrdoc,serie, nome, empresa, ncontribuinte,TOTALCOMIVAIRS, id_cliente from FACTURACAO where " &
                    "ID_DOCFACTURACAO=" & myID & " And tipo='" & SqlTexto(myTipo) & "'"
            tmpRS = ClsSQL.JExecuteSQL(theSQL, True, False)
            If ClsSQL.ErrorDescription <> "" Then
                MsgBox("erro GetDataDoc:" & ClsSQL.ErrorDescription)
            Else
                If Not IsNothing(tmpRS) Then
                    If tmpRS.HasRows Then
                        tmpRS.Read()
                        GetDataDoc = True
                        ' Both tax numbers get a "PT" prefix. The client name is taken from nome
                        ' when that is not empty, otherwise from empresa, and either one goes
                        ' through Cifrar with False.
                        myAuxUploadDoc.myNIFFornecedor = "PT" + tmpRS("escritor_ncontribuinte")

                        myAuxUploadDoc.myTipoDocumento = Trim(myTipo)
                        myAuxUploadDoc.myDataDocumento = tmpRS("data")
                        myAuxUploadDoc.myNrDoc = Trim(tmpRS("nrdoc"))
                        myAuxUploadDoc.mySerie = Trim(tmpRS("serie"))
                        myAuxUploadDoc.myID_DOCFACTURACAO = myID

                        myAuxUploadDoc.myNIFCliente = "PT" + tmpRS("ncontribuinte")
                        myAuxUploadDoc.myIdCli = tmpRS("id_cliente")
                        If tmpRS("nome") <> "" Then
                            myAuxUploadDoc.myNomeCliente = Trim(Cifrar(tmpRS("nome"), False))
                        ElseIf tmpRS("empresa") <> "" Then
                            myAuxUploadDoc.myNomeCliente = Trim(Cifrar(tmpRS("empresa"), False))
                        End If
                        ' The total is turned into text with a dot as decimal separator, so
                        ' "123,45" becomes "123.45".
                        myAuxUploadDoc.myTotalDocumento = Replace(tmpRS("TOTALCOMIVAIRS"), ",", ".")

                    End If
                End If
            End If
            ' The connection is closed before GetEmailContact, because that routine replaces
            ' ClsSQL and tmpRS with its own.
            ClsSQL.SqlCloseConnection()

            'verifica se o cliente tem email de contacto
            myAuxUploadDoc.myClienteEmail = GetEmailContact(myTipo, myAuxUploadDoc.myIdCli, myDataSource, myDataBase, myUserName, myPassword, myIntegratedSecurity)
            If myAuxUploadDoc.myClienteEmail = "" Then
                MsgBox("Verifique se definiu um email de contato!")
            End If
        Catch ex As Exception
            MessageBox.Show("Erro - GetDataDoc: " & ex.Message)
            ClsSQL.SqlCloseConnection()
            GetDataDoc = False
        End Try
    End Function

    ''' <summary>
    ''' Walks the client's contacts and returns the first email whose DOCSFACTURACAO flag string has
    ''' "1" at the position for this type. An empty result means no contact matched or an error
    ''' occurred.
    ''' </summary>
    Public Function GetEmailContact(myTipo As String, myIDCliente As Long, myDataSource As String, myDataBase As String, myUserName As String, myPassword As String, myIntegratedSecurity As Boolean) As String
        Try
            GetEmailContact = ""
            Dim theSQL As String = ""
            ClsSQL = New cSQL
            theSQL = "select EMAIL, DOCSFACTURACAO from contactos  INNER JOIN R_CONTACTOS_CLIENTES On CONTACTOS.IDCONTACTO=R_CONTACTOS_CLIENTES.IDCONTACTO " &
                " WHERE R_CONTACTOS_CLIENTES.ID_CLIENTE=" & myIDCliente
            ClsSQL.SetSQLServer(myDataSource, myDataBase, myUserName, myPassword, myIntegratedSecurity)
            tmpRS = ClsSQL.JExecuteSQL(theSQL, True, False)
            If ClsSQL.ErrorDescription = "" Then
                If Not IsNothing(tmpRS) Then
                    If tmpRS.HasRows Then
                        Do While tmpRS.Read
                            'vai à string e vê se o 1 não esta a true
                            Dim myAux As String = Trim(tmpRS("DOCSFACTURACAO"))
                            If myTipo = "F" Then
                                If Val(myAux(0)) = 1 Then
                                    GetEmailContact = Trim(tmpRS("email"))
                                    Exit Do
                                End If
                            ElseIf myTipo = "C" Then
                                If Val(myAux(2)) = 1 Then
                                    GetEmailContact = Trim(tmpRS("email"))
                                    Exit Do
                                End If
                            Else
                                If Val(myAux(3)) = 1 Then
                                    GetEmailContact = Trim(tmpRS("email"))
                                    Exit Do
                                End If
                            End If
                        Loop
                    End If
                End If
            End If
            ClsSQL.SqlCloseConnection()
        Catch ex As Exception
            MessageBox.Show("Erro - GetEmailContact: " & ex.Message)
            ClsSQL.SqlCloseConnection()
            GetEmailContact = ""
        End Try
    End Function

    ''' <summary>
    ''' Reads the whole file and stores its Base64 text in PDFbase64String. The length is passed
    ''' through CInt, so a file over 2 GB overflows. Any failure is caught silently, and then
    ''' PDFbase64String keeps its previous value.
    ''' </summary>
    Public Sub Get_Document2Base64(inputFile As String)
        Try
            ' Read file
            Dim inputData As [Byte]() = Nothing

            Dim reader As New FileStream(inputFile, FileMode.Open, FileAccess.Read)
            Dim binaryReader As New BinaryReader(reader)
            Dim numBytes As Long = New FileInfo(inputFile).Length
            inputData = binaryReader.ReadBytes(CInt(numBytes))
            ' Encode data
            PDFbase64String = ""
            PDFbase64String = Convert.ToBase64String(inputData, 0, inputData.Length)
            reader.Close()

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Insert-or-update keyed on document id, type and file type. An existing row only gets its
    ''' OutboundID changed, while a new row also stores serie and nrdoc. Errors on the write are
    ''' shown with the SQL text, and a failed lookup just closes the connection.
    ''' </summary>
    Public Sub TrataGravaDocFactApi(theId As Long, theTipo As String, theSerie As String, theNrDoc As String, TheOutboundID As String, TheTipoFicheiro As String,
                                    myDataSource As String, myDataBase As String, myUserName As String, myPassword As String, myIntegratedSecurity As Boolean)

        Dim theSQL As String
        Try

            'Grava ft na tabela DOCFACTAPI
            ClsSQL = New cSQL
            ClsSQL.SetSQLServer(myDataSource, myDataBase, myUserName, myPassword, myIntegratedSecurity)
            'verifica se já foi exportado
            theSQL = "select OutboundId from DocFactApi where (id_docfacturacao=" & theId & ")" &
                     " and (tipo='" & SqlTexto(theTipo) & "') and (Tipoficheiro='" & SqlTexto(TheTipoFicheiro) & "')"
            tmpRS = ClsSQL.JExecuteSQL(theSQL, True, False)
            If (ClsSQL.ErrorDescription = "") Then
                If Not IsNothing(tmpRS) Then
                    If tmpRS.HasRows Then
                        ' The lookup connection, with its reader still open, is closed, and a
                        ' fresh cSQL is used for the write.
                        ClsSQL.SqlCloseConnection()
                        ClsSQL = New cSQL
                        ClsSQL.SetSQLServer(myDataSource, myDataBase, myUserName, myPassword, myIntegratedSecurity)
                        theSQL = "update DOCFACTAPI set OutboundID='" & SqlTexto(TheOutboundID) & "' where " &
                                    "(id_docfacturacao=" & theId & ")" &
                                    " and (tipo='" & SqlTexto(theTipo) & "') and (Tipoficheiro='" & SqlTexto(TheTipoFicheiro) & "')"
                        ClsSQL.JExecuteSQL(theSQL, True, False)
                        If (ClsSQL.ErrorDescription <> "") Then
                            MessageBox.Show("erro Update: Tabela DOCFACTAPI: " & theSQL & "->" & ClsSQL.ErrorDescription)
                        End If
                        ClsSQL.SqlCloseConnection()
                    Else
                        ClsSQL.SqlCloseConnection()
                        ClsSQL = New cSQL
                        ClsSQL.SetSQLServer(myDataSource, myDataBase, myUserName, myPassword, myIntegratedSecurity)
                        theSQL = "INSERT INTO DOCFACTAPI (TIPO,ID_DOCFACTURACAO, SERIE, NRDOC, OUTBOUNDID, TIPOFICHEIRO) " &
                                    "VALUES('" & SqlTexto(theTipo) & "'," & theId & ",'" & SqlTexto(theSerie) & "','" & SqlTexto(theNrDoc) & "','" & SqlTexto(TheOutboundID) & "','" & SqlTexto(TheTipoFicheiro) & "')"
                        ClsSQL.JExecuteSQL(theSQL, True, False)
                        If (ClsSQL.ErrorDescription <> "") Then
                            MessageBox.Show("erro Insert: Tabela DOCFACTAPI: " & theSQL & "->" & ClsSQL.ErrorDescription)
                        End If
                        ClsSQL.SqlCloseConnection()
                    End If

                Else
                    ClsSQL.SqlCloseConnection()
                End If
            Else
                ClsSQL.SqlCloseConnection()
            End If

        Catch ex As Exception
            ClsSQL.SqlCloseConnection()
        End Try
    End Sub

    ''' <summary>
    ''' Reads back the outbound id that TrataGravaDocFactApi stored under the same id, type and
    ''' file-type key. It returns the trimmed value of the first row, or "" with a message when no
    ''' row exists, or "" on an error.
    ''' </summary>
    Public Function GetOutboundIDFromTable(the_ID As Long, the_Tipo As String, theFicheiro As String,
                                            myDataSource As String, myDataBase As String, myUserName As String, myPassword As String, myIntegratedSecurity As Boolean) As String

        Try
            GetOutboundIDFromTable = ""
            ClsSQL = New cSQL
            ClsSQL.SetSQLServer(myDataSource, myDataBase, myUserName, myPassword, myIntegratedSecurity)
            Dim theSQL As String = "select OUTBOUNDId from DocFactApi where (id_docfacturacao=" & the_ID & ") and (tipo='" & SqlTexto(the_Tipo) & "') and (TipoFicheiro='" & SqlTexto(theFicheiro) & "')"
            tmpRS = ClsSQL.JExecuteSQL(theSQL, True, False)
            If ClsSQL.ErrorDescription = "" Then
                If Not IsNothing(tmpRS) Then
                    If tmpRS.HasRows Then
                        tmpRS.Read()
                        GetOutboundIDFromTable = Trim(tmpRS("OUTBOUNDId"))
                    Else
                        MessageBox.Show("Este documento ainda não foi submetido")
                    End If
                End If
            End If
            ClsSQL.SqlCloseConnection()
        Catch ex As Exception
            GetOutboundIDFromTable = ""
            ClsSQL.SqlCloseConnection()
        End Try

    End Function

    ''' <summary>
    ''' Settings record for the program, filled by Fill_ProgramProperties and kept in PP.
    ''' </summary>
    Public Structure ProgramProperties
        Dim AppPath As String
        Dim RemotePath As String
        Dim LogPath As String
        Dim DocPath As String
        Dim Database As String
        Dim DataSource As String
        Dim UserName As String
        Dim Password As String
        Dim WinUserName As String
        Dim WinUserDomain As String
        Dim ComputerName As String
        Dim IntegratedSecurity As Boolean
        Dim ConnectionOK As Boolean
        Dim SQLLoginEnabled As Boolean
        Dim FolderPath As String

    End Structure

    ''' <summary>
    ''' One record type serves two uses. GetData fills only myID, mySerie and myNrDoc for list rows,
    ''' and GetDataDoc and GetEmailContact fill the upload document in myAuxUploadDoc.
    ''' </summary>
    Public Structure myDocFt
        Dim myID As Long
        Dim mySerie As String
        Dim myNrDoc As String
        Dim myIdCli As Long
        Dim myID_DOCFACTURACAO As Long
        Dim myCorrelationID As String
        Dim myNIFFornecedor As String
        Dim myTipoDocumento As String
        Dim myDataDocumento As String
        Dim myNIFCliente As String
        Dim myNomeCliente As String
        Dim myTotalDocumento As String
        Dim myClienteEmail As String
    End Structure

End Module
