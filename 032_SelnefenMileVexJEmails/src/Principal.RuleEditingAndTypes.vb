' Loads and checks per-user email filing rules stored in SQL Server, and declares the record
' structures used to carry messages, contacts, folders and settings. SearchCriteriaForEdit first
' clears the module-level "2Edit" fields and then fills them from one REGRAS_MILEVEXEMAILS row.
' CheckRulesOnEntrance reads a single per-user setting from DEF_MILEVEXEMAILS, and
' CheckRulesOnExit gathers the ids of sent-item rules into myArrayIdRegra. Every query takes its
' connection details from PP. CheckRulesOnEntrance and CheckRulesOnExit overwrite the module-level
' ClsSQL, and CheckRulesOnExit also overwrites tmpRS, so a later call replaces what an earlier one
' left there.
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices

Imports Microsoft.Win32

Imports System.Security.Cryptography

Imports Selnefen.JLib.Geral

Imports Selnefen.MileVex.ValdeRiaLog


Partial Module Principal


    '----FILTERS--

    '***************************

    Public Function PreparaSQLString(ByVal theStr As String) As String

        Dim tmpStr As String

        ' Each single quote is doubled so the text can sit inside a T-SQL string literal; for
        ' example it's becomes it''s.
        tmpStr = Replace(theStr, "'", "''")

        PreparaSQLString = tmpStr

    End Function

    ''' <summary>
    ''' Loads one rule, chosen by rule id and current user, into the module-level edit fields. Every
    ''' field is reset first, so if no row is found, the query fails or a column is DBNull, the
    ''' field holds "" or 0 instead of a value left from the rule edited before.
    ''' </summary>
    Public Sub SearchCriteriaForEdit(ByVal myIdRegraForEdit As Long)
        Dim theRS As SqlDataReader
        Dim tmpSQL As New cSQL

        myTagFolderName2Edit = ""
        myTagAssuntoRule2Edit = ""
        myTagEmailDe2Edit = ""
        myTagEmailDeDomain2Edit = ""
        myTagEmailDeUser2Edit = ""

        myTagIdPasta2Edit = 0
        myTagIdProc2Edit = 0
        myTagNProc2Edit = ""
        myTagProcTrib2Edit = ""
        myTagProcNContrato2Edit = ""
        myTagNPasta2Edit = ""
        myTagPasNInterno2Edit = ""
        myTagPasNContrato2Edit = ""
        myTagCriaDiligencia2Edit = 0
        myTagAssociaDiligencia2Edit = 0
        myTagQualDiligencia2Edit = ""
        myTagItemSentDuration2Edit = 0
        myTagItemType2Edit = 0
        myTagItemSent2Edit = 0
        myTagClassifica2Edit = 0

        myTagNomeRegra2Edit = ""
        myTagIdCliente2Edit = 0

        myTagPIRPNCont = ""
        myTagPIRPasNCont = ""
        myTagPIRPasNInt = ""
        myDestFolder = ""

        theRS = Nothing

        tmpSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
        Try
            ' Both ids are numeric values joined straight into the text, so no quoting or
            ' PreparaSQLString step is involved.
            mySQL = "SELECT * FROM REGRAS_MILEVEXEMAILS WHERE (ID_REGRAOUTLOOK=" & myIdRegraForEdit & ")" & " AND (ID_UTILIZADOR=" & ID_UTILIZADOR_CORRENTE & ")"
            ' The full SQL text is passed to ProcessError before execution, under the label
            ' Application_ItemSend.
            ProcessError("Application_ItemSend", 0, "SearchCriteriaFor " & mySQL, "", True)

            theRS = tmpSQL.JExecuteSQL(mySQL, True, False)
            ' A failed query is detected through ErrorDescription rather than an exception; in
            ' that case the fields keep the defaults set above.
            If tmpSQL.ErrorDescription <> "" Then
                ProcessError("SearchCriteriaFor Module:Principal", 0, tmpSQL.ErrorDescription, mySQL, True)
            Else
                If Not IsNothing(theRS) Then
                    If theRS.HasRows Then
                        ' Only the first row is read; any further rows from the reader are
                        ' ignored.
                        theRS.Read()


                        myTagNomeRegra2Edit = Trim(theRS("REGRA_NOME"))


                        myTagFolderName2Edit = Trim(theRS("FOLDER_NAME"))
                        myTagAssuntoRule2Edit = Trim(theRS("TAG_ASSUNTO"))

                        myTagNProc2Edit = Trim(theRS("TAG_NPROC"))
                        myTagProcTrib2Edit = Trim(theRS("TAG_PROCTRIB"))
                        myTagProcNContrato2Edit = Trim(theRS("TAG_PROCNCONTRATO"))
                        myTagNPasta2Edit = Trim(theRS("TAG_NPASTA"))
                        myTagPasNInterno2Edit = Trim(theRS("TAG_PASTANINTERNO"))
                        myTagPasNContrato2Edit = Trim(theRS("TAG_PASTANCONTRATO"))


                        ' From here on, each column is copied only when it is not DBNull;
                        ' otherwise its field keeps the default assigned at the start of the
                        ' method.
                        If Not IsDBNull(theRS("TAG_PIR_ProcCONTRATO")) Then
                            myTagPIRPNCont = Trim(theRS("TAG_PIR_ProcCONTRATO"))
                        End If

                        If Not IsDBNull(theRS("TAG_PIR_PasNInterno")) Then
                            myTagPIRPasNInt = Trim(theRS("TAG_PIR_PasNInterno"))
                        End If

                        If Not IsDBNull(theRS("TAG_PIR_PasCONTRATO")) Then
                            myTagPIRPasNCont = Trim(theRS("TAG_PIR_PasCONTRATO"))
                        End If

                        If Not IsDBNull(theRS("TAG_PosFolderName")) Then
                            myDestFolder = Trim(theRS("TAG_PosFolderName"))
                        End If

                        If Not IsDBNull(theRS("TAG_EMAILDE")) Then
                            myTagEmailDe2Edit = Trim(theRS("TAG_EMAILDE"))
                        End If

                        If Not IsDBNull(theRS("TAG_EMAILDEDOMAIN")) Then
                            myTagEmailDeDomain2Edit = Trim(theRS("TAG_EMAILDEDOMAIN"))
                        End If

                        If Not IsDBNull(theRS("TAG_EMAILDEUSER")) Then
                            myTagEmailDeUser2Edit = Trim(theRS("TAG_EMAILDEUSER"))
                        End If

                        ' Numeric columns are assigned without Trim, so a DBNull value leaves the
                        ' 0 default in place.
                        If Not IsDBNull(theRS("TAG_IDCLIENTE")) Then
                            myTagIdCliente2Edit = theRS("TAG_IDCLIENTE")
                        End If

                        If Not IsDBNull(theRS("TAG_IDPASTA")) Then
                            myTagIdPasta2Edit = theRS("TAG_IDPASTA")
                        End If

                        If Not IsDBNull(theRS("TAG_IDPROCESSO")) Then
                            myTagIdProc2Edit = theRS("TAG_IDPROCESSO")
                        End If

                        If Not IsDBNull(theRS("TAG_CRIADILIGENCIA")) Then
                            myTagCriaDiligencia2Edit = theRS("TAG_CRIADILIGENCIA")
                        End If

                        If Not IsDBNull(theRS("TAG_ASSOCIADILIGENCIA")) Then
                            myTagAssociaDiligencia2Edit = theRS("TAG_ASSOCIADILIGENCIA")
                        End If

                        If Not IsDBNull(theRS("TAG_QUALDILIGENCIA")) Then
                            myTagQualDiligencia2Edit = Trim(theRS("TAG_QUALDILIGENCIA"))
                        End If

                        If Not IsDBNull(theRS("TAG_ItemSentDuration")) Then
                            myTagItemSentDuration2Edit = theRS("TAG_ItemSentDuration")
                        End If

                        If Not IsDBNull(theRS("TAG_ItemSent")) Then
                            myTagItemSent2Edit = theRS("TAG_ItemSent")
                        End If

                        If Not IsDBNull(theRS("TAG_ItemType")) Then
                            myTagItemType2Edit = theRS("TAG_ItemType")
                        End If

                        If Not IsDBNull(theRS("TAG_Classifica")) Then
                            myTagClassifica2Edit = theRS("TAG_Classifica")
                        End If

                    End If
                End If

            End If

            ' The reader is ended only when the try block completes. The Finally block closes the
            ' connection on every path, including after the Catch block.
            tmpSQL.JEndExecuteSQL(theRS)

        Catch ex As Exception
            ProcessError("SearchCriteriaFor", 0, ex.Message, ex.ToString, True)
            tmpSQL.SqlCloseConnection()
        Finally
            tmpSQL.SqlCloseConnection()
        End Try

    End Sub


    ''' <summary>
    ''' Returns True only when the user's DEF_MILEVEXEMAILS row with NR_REGRAJEMAILS=1 holds the
    ''' value 1. A missing row, DBNull, any other value (for example 0), a SQL error or an exception
    ''' all give False.
    ''' </summary>
    Public Function CheckRulesOnEntrance(ByVal myIDUserCorrente As Int64) As Boolean

        CheckRulesOnEntrance = False

        Dim tmpStringItem As String
        Dim myResultRS As SqlDataReader = Nothing

        Try
            tmpStringItem = "select VALOR_REGRAJEMAILS from DEF_MILEVEXEMAILS where NR_REGRAJEMAILS=1" & _
                                        " AND (ID_UTILIZADOR=" & myIDUserCorrente & ")"

            ' A new cSQL object replaces the module-level ClsSQL, so any object a caller held
            ' there is no longer referenced by the module.
            ClsSQL = New cSQL
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            myResultRS = ClsSQL.JExecuteSQL(tmpStringItem, True, False)
            If ClsSQL.ErrorDescription <> "" Then
                ProcessError("PribeTec - CheckRulesOnEntrance", 0, ClsSQL.ErrorDescription, tmpStringItem, True)
                ' Exit Function leaves the result False, and the Finally block still runs.
                Exit Function
            Else
                If Not IsNothing(myResultRS) Then
                    If myResultRS.HasRows Then

                        myResultRS.Read()
                        If Not IsDBNull(myResultRS("VALOR_REGRAJEMAILS")) Then
                            ' The column value is compared as an Object with 1, relying on
                            ' implicit conversion.
                            If myResultRS("VALOR_REGRAJEMAILS") = 1 Then
                                CheckRulesOnEntrance = True

                            End If
                        End If


                    End If
                End If
            End If

        Catch ex As Exception
            CheckRulesOnEntrance = False
        Finally
            ' The reader is ended only when the query returned one; on an error path myResultRS
            ' stays Nothing.
            If Not IsNothing(myResultRS) Then
                ClsSQL.JEndExecuteSQL(myResultRS)
            End If
        End Try


    End Function

    ''' <summary>
    ''' Collects the ids of this user's rules with tag_itemsent=1 into myArrayIdRegra and returns
    ''' True when at least one row is read. On a SQL error or exception the result is False, and the
    ''' array holds whatever entries were stored before the failure.
    ''' </summary>
    Public Function CheckRulesOnExit(ByVal myIDUserCorrente As Int64) As Boolean

        CheckRulesOnExit = False

        Try
            ' Slot 0 is reset here and never written, so the ids occupy slots 1 to UBound. For
            ' example, rules 7 and 9 give the array (0, 7, 9) with UBound 2.
            ReDim myArrayIdRegra(0)

            Dim tmpQtosReg As Long = 0

            ' Replaces the shared connection object on every call.
            ClsSQL = New cSQL
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            mySQL = "SELECT ID_REGRAOUTLOOK FROM REGRAS_MILEVEXEMAILS " & _
                        " WHERE (ID_UTILIZADOR=" & myIDUserCorrente & ") AND tag_itemsent=1"

            ' The reader is stored in the module-level tmpRS, which the Finally block below uses
            ' to end it.
            tmpRS = ClsSQL.JExecuteSQL(mySQL, True, False)

            If ClsSQL.ErrorDescription <> "" Then
                ProcessError("PribeTec - CheckRulesOnExit", 0, ClsSQL.ErrorDescription, mySQL, True)
                Exit Function
            Else
                If Not IsNothing(tmpRS) Then
                    Do While tmpRS.Read
                        ' Read has just returned True, so HasRows is true on every pass; the first
                        ' row read switches the result to True.
                        If tmpRS.HasRows Then
                            CheckRulesOnExit = True

                            Dim myResultID As Long = 0
                            myResultID = tmpRS.Item("ID_REGRAOUTLOOK")

                            tmpQtosReg = tmpQtosReg + 1
                            ' The array grows by one slot for each row, keeping earlier ids
                            ' through Preserve.
                            ReDim Preserve myArrayIdRegra(tmpQtosReg)
                            myArrayIdRegra(tmpQtosReg) = myResultID

                        End If
                    Loop
                End If
            End If

        Catch ex As Exception
            CheckRulesOnExit = False
        Finally
            ' Runs after success, error, exception or Exit Function alike: the reader is ended if
            ' one exists, and the connection is then closed.
            If Not IsNothing(ClsSQL) Then
                If Not IsNothing(tmpRS) Then
                    ClsSQL.JEndExecuteSQL(tmpRS)
                End If
                ClsSQL.SqlCloseConnection()
            End If
        End Try


    End Function

    ''' <summary>
    ''' Holds one message for a list. Each recipient or attachment array (para, cc, bcc, Attach)
    ''' sits beside an Int64 field named lng plus the same name.
    ''' </summary>
    Structure tLista
        Dim id As Int64
        Dim Icon_Attach As Int64 '- 13/02/2009 -Icon_Attach
        Dim Icon_Mensagem As Int64 '- 13/02/2009 -icone_mensagem.ToBmp
        Dim de As String '- 13/02/2009 - de
        Dim DeEndereco As String 'yes
        Dim assunto As String '- 13/02/2009 - assunto
        Dim Data As String '- 13/02/2009 -dataordena & Data
        Dim mensagem As String '-13/02/09 - mensagem.Body
        Dim FileType As String 'no
        Dim para() As tPara '- 13/02/2009 -mensagem.To
        Dim lngPara As Int64
        Dim cc() As tCC '- 13/02/2009 - Cc = mensagem.CC
        Dim lngCC As Int64
        Dim bcc() As tBCC 'mensagem.BCc='no
        Dim lngBCC As Int64
        Dim Attach() As tAttach
        Dim lngAttach As Int64
        Dim TemCertificado As Int64
        Dim temMDDE As Int64
    End Structure

    Structure TContactos
        Dim id As Int64
        Dim Nome As String
        Dim Email As String
        Dim Existe As Boolean
    End Structure


    ''' <summary>
    ''' The structures tPara, tCC and tBCC each wrap one string and serve as element types for the
    ''' recipient arrays in tLista.
    ''' </summary>
    Structure tPara
        Dim ParaRecipientes As String
    End Structure

    Structure tCC
        Dim CcRecipientes As String
    End Structure

    Structure tBCC
        Dim BccRecipientes As String
    End Structure

    Structure tAttach
        Dim Filename As String
        Dim PathName As String
    End Structure

    ''' <summary>
    ''' Holds one email's data. Recipients are kept both as arrays with Count_To, Count_CC and
    ''' Count_BCC fields and as the single strings myTo, myCC and myBCC.
    ''' </summary>
    Structure t_ArrayEmail
        Dim myFrom As String
        Dim mySubject As String
        Dim myDataEmail As String
        Dim Count_To As Integer
        Dim Count_CC As Integer
        Dim Count_BCC As Integer

        Dim myArrayTo() As String
        Dim myArrayCc() As String
        Dim myArrayBcc() As String

        Dim myFromName As String
        Dim myTo As String
        Dim myCC As String
        Dim myBCC As String
        Dim SenderEmailAddress As String
        Dim mySenderName As String
        Dim myGetEmail2Classificar As Boolean
        Dim myAttach_FileName() As String
        Dim myBody As String
        Dim mySentOn As String
        Dim myAttachCount As String
        Dim ReceivedTime As Date

    End Structure

    ''' <summary>
    ''' Pairs a display text with an Int64 id.
    ''' </summary>
    Structure myFillCombo
        Dim myStr As String
        Dim myID As Int64
    End Structure

    ''' <summary>
    ''' Holds an Outlook folder's name together with its entry id and the entry id of its store.
    ''' </summary>
    Structure myFoldersOutlook
        Dim folder_name As String
        Dim folder_entryID As String
        Dim folder_entryIDStore As String
        Dim n_entrada As Integer
        Dim id As Integer
    End Structure


    '--Contact
    Structure myContactos
        Dim myFileAs As String
        Dim myFirstName As String
        Dim myLastName As String
        Dim myMorada As String
        Dim myLocalidade As String
        Dim myCPostal As String
        Dim myTelefone1 As String
        Dim myTelefone2 As String
        Dim myFax As String
        Dim myEmail As String
        Dim myEmail2 As String
        Dim myCheck As Boolean
    End Structure


    '********* Classificar Emails 
    Structure myClassificaEmails
        Dim ID As Integer
        Dim des As String
        Dim des_original As String
        Dim data_ent_ As String
        Dim data_ent_proc As String
        Dim myHora1 As String
        Dim myMin1 As String
        Dim LOGIN As String
        Dim Classifica As Boolean
    End Structure

    Structure myAttachments
        Dim myFileName As String
        Dim myPathName As String
        Dim myCheck As Boolean
        Dim myIdDoc As Long
    End Structure

    Structure myFeriados
        Dim myData As String
        Dim myTipo As String
        Dim myDes As String
    End Structure

    ''' <summary>
    ''' Holds program settings. DataSource, Database, UserName, Password and IntegratedSecurity
    ''' match the fields read from PP when each method above calls SetSQLServer.
    ''' </summary>
    Structure ProgramProperties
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

        Dim ID_UTILIZA_JG As Long
        Dim UserName_JG As String
        Dim DefGeraisServer_46 As Boolean '2014
        Dim DefGeraisServer_49 As Boolean '2014
        Dim DefGeraisServer_74 As Boolean '2014
    End Structure


End Module
