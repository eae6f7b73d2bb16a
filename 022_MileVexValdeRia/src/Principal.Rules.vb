' Loads one per-user Outlook rule from REGRAS_MILEVEXEMAILS into fields shared across the
' Principal module, writes a handled message to the EMAILS table, and resolves a sender's SMTP
' address either through the Outlook object model or through Redemption. SearchCriteriaFor first
' resets every shared rule field and then fills it from the row, so any code reading those fields
' sees only the last rule loaded. GravaEmailRule also writes shared state: it stores the new row's
' ID in myIdEmailRule and reads the shared Caminho value. Both sender lookups return an empty
' string when the address cannot be resolved.
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports Microsoft.Office
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Outlook
Imports Microsoft.Office.Interop.Outlook.MAPIFolder
Imports System.Runtime.InteropServices
Imports MileVex.ValdeRiaLog
Imports MileVex.JPM


Partial Public Module Principal


    ''' <summary>
    ''' Fills the shared rule fields from the single row that matches both myIdRegra and the current
    ''' user; the method returns nothing, and its results live only in those fields.
    ''' </summary>
    Public Sub SearchCriteriaFor(ByVal myIdRegra As Long)
        Dim mySqlData As cSQL = New cSQL()
        Dim myDataReader As SqlDataReader
        ' Everything is reset first, so when no row matches or the query fails, the fields hold
        ' defaults instead of the previous rule's values.
        myTagAssuntoRule = ""
        myTagNProc = ""
        myTagProcTrib = ""
        myTagProcNContrato = ""
        myTagNPasta = ""
        myTagPasNInterno = ""
        myTagPasNContrato = ""
        myTagEmailDe = ""
        myTagEmailDeDomain = ""
        myTagEmailDeUser = ""

        myTagIdPasta = 0
        myTagIdProc = 0
        Dim myTagMsg As String = ""

        mySQL = ""
        ENTRY_IDSTORE = ""
        EntryID = ""
        myTagCriaDiligencia = 0
        myTagAssociaDiligencia = 0
        myTagQualDiligencia = ""
        myTagItemSentDuration = 0
        myTagItemType = 0
        myTagItemSent = 0
        ' The default of 1 means received mail in the classification branch below; only a stored 2
        ' means sent mail.
        myTagClassifica = 1
        Dim myClassifica As String = ""

        myTagPIRPNCont = ""
        myTagPIRPasNCont = ""
        myTagPIRPasNInt = ""

        myDestFolder = ""

        myDataReader = Nothing
        mySqlData.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
        Try
            mySQL = "SELECT * FROM REGRAS_MILEVEXEMAILS WHERE (ID_REGRAOUTLOOK=" & myIdRegra & ") AND (ID_UTILIZADOR=" & ID_UTILIZADOR_CORRENTE & ")"
            ' The full query text is passed to ProcessError ahead of execution, as are most of the
            ' values read below.
            ProcessError("Application_ItemSend", 0, "SearchCriteriaFor " & mySQL, "", True, "")
            myDataReader = mySqlData.JExecuteSQL(mySQL, True, False)
            ' JExecuteSQL reports failure through ErrorDescription rather than by throwing, so a
            ' non-empty value skips all reading and leaves the defaults.
            If mySqlData.ErrorDescription <> "" Then
                ProcessError("SearchCriteriaFor Module:Principal", 0, mySqlData.ErrorDescription, mySQL, True, "")
            Else
                If Not IsNothing(myDataReader) Then
                    If myDataReader.HasRows Then
                        ' Only the first row is read; any further matching rows are ignored.
                        myDataReader.Read()
                        ' These first columns are converted without a DBNull check, so a NULL in
                        ' any of them throws into the Catch, and every field after it keeps its
                        ' reset value.
                        Entry_FolderName = Trim(myDataReader("FOLDER_Name"))
                        EntryID = Trim(myDataReader("FOLDER_ID"))
                        If EntryID <> "" Then
                            ProcessError("SearchCriteriaFor", 0, "FOLDER_ID " & EntryID, "", True, "")
                        End If
                        ENTRY_IDSTORE = Trim(myDataReader("FOLDER_STOREID"))
                        If ENTRY_IDSTORE <> "" Then
                            ProcessError("SearchCriteriaFor", 0, "FOLDER_IDSTORE " & ENTRY_IDSTORE, "", True, "")
                        End If
                        myTagAssuntoRule = Trim(myDataReader("TAG_ASSUNTO"))
                        If myTagAssuntoRule <> "" Then
                            ProcessError("SearchCriteriaFor", 0, "TAG_ASSUNTO " & myTagAssuntoRule, "", True, "")
                        End If
                        myTagNProc = Trim(myDataReader("TAG_NPROC"))
                        If myTagNProc <> "" Then
                            ProcessError("SearchCriteriaFor", 0, "TAG_NPROC " & myTagNProc, "", True, "")
                        End If
                        myTagProcTrib = Trim(myDataReader("TAG_PROCTRIB"))
                        If myTagProcTrib <> "" Then
                            ProcessError("SearchCriteriaFor", 0, "TAG_PROCTRIB " & myTagProcTrib, "", True, "")
                        End If

                        myTagProcNContrato = Trim(myDataReader("TAG_PROCNCONTRATO"))
                        ' Flag-like columns are compared with the string "0": any other value
                        ' counts as active, and only then is the companion TAG_PIR_ column read,
                        ' so myTagPIRPNCont stays empty when the flag is "0" or the companion is
                        ' NULL.
                        If myTagProcNContrato <> "0" Then
                            ProcessError("SearchCriteriaFor", 0, "TAG_PROCNCONTRATO " & myTagProcNContrato, "", True, "")
                            If Not IsDBNull(myDataReader("TAG_PIR_ProcContrato")) Then
                                myTagPIRPNCont = Trim(myDataReader("TAG_PIR_ProcContrato"))
                            End If
                        End If

                        myTagNPasta = Trim(myDataReader("TAG_NPASTA"))
                        ' Unlike the other flags, TAG_NPASTA has no companion TAG_PIR_ column.
                        If myTagNPasta <> "0" Then
                            ProcessError("SearchCriteriaFor", 0, "TAG_NPASTA " & myTagNPasta, "", True, "")
                        End If

                        myTagPasNInterno = Trim(myDataReader("TAG_PASTANINTERNO"))
                        If myTagPasNInterno <> "0" Then
                            ProcessError("SearchCriteriaFor", 0, "TAG_PASTANINTERNO " & myTagPasNInterno, "", True, "")
                            If Not IsDBNull(myDataReader("TAG_PIR_PasNINTERNO")) Then
                                myTagPIRPasNInt = Trim(myDataReader("TAG_PIR_PasNINTERNO"))
                            End If
                        End If

                        myTagPasNContrato = Trim(myDataReader("TAG_PASTANCONTRATO"))
                        If myTagPasNContrato <> "0" Then
                            ProcessError("SearchCriteriaFor", 0, "TAG_PASTANCONTRATO " & myTagPasNContrato, "", True, "")
                            If Not IsDBNull(myDataReader("TAG_PIR_PasContrato")) Then
                                myTagPIRPasNCont = Trim(myDataReader("TAG_PIR_PasContrato"))
                            End If
                        End If

                        ' The destination folder name is stored without being logged; it stays
                        ' empty when the column is NULL.
                        If Not IsDBNull(myDataReader("TAG_POSFOLDERNAME")) Then
                            myDestFolder = Trim(myDataReader("TAG_POSFOLDERNAME"))
                        End If

                        If Not IsDBNull(myDataReader("TAG_EMAILDE")) Then
                            myTagEmailDe = Trim(myDataReader("TAG_EMAILDE"))
                            ProcessError("SearchCriteriaFor", 0, "TAG_EMAILDE " & myTagEmailDe, "", True, "")
                        End If

                        If Not IsDBNull(myDataReader("TAG_EMAILDEDOMAIN")) Then
                            myTagEmailDeDomain = Trim(myDataReader("TAG_EMAILDEDOMAIN"))
                            ProcessError("SearchCriteriaFor", 0, "TAG_EMAILDEDOMAIN " & myTagEmailDeDomain, "", True, "")
                        End If
                        If Not IsDBNull(myDataReader("TAG_EMAILDEUSER")) Then
                            myTagEmailDeUser = Trim(myDataReader("TAG_EMAILDEUSER"))
                            ProcessError("SearchCriteriaFor", 0, "TAG_EMAILDEUSER " & myTagEmailDeUser, "", True, "")
                        End If

                        If Not IsDBNull(myDataReader("TAG_IDPASTA")) Then
                            ' Numeric columns are assigned without Trim, relying on late-bound
                            ' conversion to the field's type.
                            myTagIdPasta = myDataReader("TAG_IDPASTA")
                            ProcessError("SearchCriteriaFor", 0, "TAG_IDPASTA" & myTagIdPasta, "", True, "")
                        End If

                        If Not IsDBNull(myDataReader("TAG_IDPROCESSO")) Then
                            myTagIdProc = myDataReader("TAG_IDPROCESSO")
                            ProcessError("SearchCriteriaFor", 0, "TAG_IDPROCESSO " & myTagIdProc, "", True, "")
                        End If

                        ' myTagMsg is local, so this value is only logged and is lost when the
                        ' method returns.
                        If Not IsDBNull(myDataReader("TAG_MSG")) Then
                            myTagMsg = Trim(myDataReader("TAG_MSG"))
                            ProcessError("SearchCriteriaFor", 0, "TAG_MSG " & myTagMsg, "", True, "")
                        End If

                        If Not IsDBNull(myDataReader("TAG_CRIADILIGENCIA")) Then
                            myTagCriaDiligencia = myDataReader("TAG_CRIADILIGENCIA")
                            ProcessError("SearchCriteriaFor", 0, "TAG_CRIADILIGENCIA " & myTagCriaDiligencia, "", True, "")
                        End If
                        If Not IsDBNull(myDataReader("TAG_ASSOCIADILIGENCIA")) Then
                            myTagAssociaDiligencia = myDataReader("TAG_ASSOCIADILIGENCIA")
                            ProcessError("SearchCriteriaFor", 0, "TAG_ASSOCIADILIGENCIA " & myTagAssociaDiligencia, "", True, "")
                        End If
                        If Not IsDBNull(myDataReader("TAG_QUALDILIGENCIA")) Then
                            myTagQualDiligencia = Trim(myDataReader("TAG_QUALDILIGENCIA"))
                            ProcessError("SearchCriteriaFor", 0, "TAG_QUALDILIGENCIA " & myTagQualDiligencia, "", True, "")
                        End If

                        If Not IsDBNull(myDataReader("TAG_ItemSentDuration")) Then
                            myTagItemSentDuration = myDataReader("TAG_ItemSentDuration")
                            ProcessError("SearchCriteriaFor", 0, "TAG_ItemSentDuration " & myTagItemSentDuration, "", True, "")
                        End If

                        If Not IsDBNull(myDataReader("TAG_ItemSent")) Then
                            myTagItemSent = myDataReader("TAG_ItemSent")
                            ProcessError("SearchCriteriaFor", 0, "TAG_ItemSent " & myTagItemSent, "", True, "")
                        End If

                        If Not IsDBNull(myDataReader("TAG_ItemType")) Then
                            myTagItemType = myDataReader("TAG_ItemType")
                            ProcessError("SearchCriteriaFor", 0, "TAG_ItemType " & myTagItemType, "", True, "")
                        End If

                        ' A stored 2 logs "Classificado como Correio Enviado"; any other value,
                        ' for example 1 or 3, logs the received label, while myTagClassifica keeps
                        ' the raw number.
                        If Not IsDBNull(myDataReader("TAG_Classifica")) Then
                            myTagClassifica = myDataReader("TAG_Classifica")
                            If myTagClassifica = 2 Then
                                myClassifica = "Classificado como Correio Enviado"
                            Else
                                myClassifica = "Classificado como Correio Recebido"
                            End If
                            ProcessError("SearchCriteriaFor", 0, "TAG_Classifica " & myClassifica, "", True, "")
                        End If

                    End If
                End If
            End If
            ' The reader is ended only on the normal path; the connection is closed in Finally in
            ' both cases.
            mySqlData.JEndExecuteSQL(myDataReader)
        Catch ex As Exception
            ProcessError("SearchCriteriaFor", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
            mySqlData.SqlCloseConnection()

        Finally
            mySqlData.SqlCloseConnection()
        End Try

    End Sub

    ''' <summary>
    ''' Inserts one EMAILS row for a message handled by a rule: myTagEmailSent goes to ENVIADO,
    ''' Caminho to FULLPATH_MSG, and the current time to TDATACLASSIFICA; PARA, CC, BCC and MENSAGEM
    ''' are empty, and LIDO, TEMCERTIFICADO, MDDE and REPLY are 0.
    ''' </summary>
    Public Sub GravaEmailRule(ByVal myIdDet As Long, ByVal myDataEmail As String, ByVal myFromName As String, ByVal mySubject As String, ByVal myFromAdress As String, ByVal myTagEmailSent As Byte)
        Dim mySqlData As cSQL = New cSQL()
        myIdEmailRule = 0
        ' The ID is fetched before the insert and kept in the shared myIdEmailRule, so it still
        ' holds this value even when the insert then fails.
        myIdEmailRule = JGetNextValue("EMAILS", "ID_EMAIL")
        Dim myDataActual As String = ""
        ' yyyyMMddHHmmss produces a 14-digit string whose text order matches time order.
        myDataActual = Date.Now.ToString("yyyyMMddHHmmss")
        Try
            mySqlData.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

            mySQL = ""
            ' myDataEmail and Caminho have single quotes doubled (it's becomes it''s) to stay
            ' inside their SQL literals; the name, subject and address go through PreparaSQLString
            ' and Trim instead.
            mySQL = "INSERT INTO EMAILS(ID_EMAIL,ID_DET,ID_UTILIZA,TDATA,DE,PARA,CC,BCC,ASSUNTO,MENSAGEM,LIDO,ENVIADO, TEMCERTIFICADO,MDDE,DE_ENDERECO,REPLY,FULLPATH_MSG, TDATACLASSIFICA)" _
            & " VALUES (" & myIdEmailRule & "," & myIdDet & "," _
            & ID_UTILIZADOR_CORRENTE & ",'" & Replace(myDataEmail, "'", "''") & "','" & Trim(PreparaSQLString(myFromName)) & "','', '', '','" _
            & Trim(PreparaSQLString(mySubject)) _
            & "','',0 ," & myTagEmailSent & ",0,0,'" & Trim(PreparaSQLString(myFromAdress)) & "',0,'" & Replace(Caminho, "'", "''") & "','" & myDataActual & "')"
            ' The returned value is ignored; success or failure is judged only by
            ' ErrorDescription.
            mySqlData.JExecuteSQL(mySQL, True, False)
            If mySqlData.ErrorDescription <> "" Then
                ProcessError("GravaEmailRule Module:Principal", 0, mySqlData.ErrorDescription, mySQL, True, Trim(GetLoginUtilizador))
            End If
            mySqlData.SqlCloseConnection()
        Catch ex As Exception

            ProcessError("GravaEmailRule", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))

            mySqlData.SqlCloseConnection()

        End Try
    End Sub

    ''' <summary>
    ''' Resolves an address only when SenderEmailType is "EX"; for any other type, such as plain
    ''' SMTP mail, it returns an empty string. objMsg is late-bound, so a non-mail object fails
    ''' inside the Try.
    ''' </summary>
    Public Function GetSenderSMTPAddress(objMsg) As String
        Const PR_EMAIL As String = "http://schemas.microsoft.com/mapi/proptag/0x39FE001E"
        Dim retAddress As String = ""

        'Returns SMTP email address for a MailItem
        Try
            If objMsg.SenderEmailType = "EX" Then
                Dim objUser As Outlook.AddressEntry = objMsg.Sender
                ' Local and remote Exchange users are resolved through ExchangeUser; any other
                ' entry type falls through to a raw MAPI property read.
                If objUser.AddressEntryUserType = OlAddressEntryUserType.olExchangeUserAddressEntry _
                Or objUser.AddressEntryUserType = OlAddressEntryUserType.olExchangeRemoteUserAddressEntry Then
                    'Use the ExchangeUser object PrimarySMTPAddress
                    Dim objEU As Outlook.ExchangeUser = objUser.GetExchangeUser()
                    ' GetExchangeUser can return Nothing, in which case the result stays empty.
                    If objEU Is Nothing Then
                        retAddress = ""
                    Else
                        retAddress = objEU.PrimarySmtpAddress
                    End If
                Else
                    ' If the property is missing, GetProperty throws; the empty Catch swallows it,
                    ' so the caller gets an empty string with no logging.
                    retAddress = objUser.PropertyAccessor.GetProperty(PR_EMAIL).ToString()
                End If
            End If
        Catch ex As Exception
        End Try
        ' retAddress is returned whether or not an exception occurred, so callers must treat an
        ' empty string as unresolved.
        Return retAddress
    End Function

    ''' <summary>
    ''' Reads the sender through a Redemption SafeMailItem wrapper and chooses the source by
    ''' PR_SENDER_ADDRTYPE: "SMTP" uses Sender.Address, "EX" reads the field named PR_EMAIL, and any
    ''' other type or a missing sender returns an empty string.
    ''' </summary>
    Private Function R_GetSenderAddress(ByVal objMsg) As String
        Dim retEmailSender As String = ""
        Dim senderType, objSender, secretItem

        'usar componente redemption

        'The Type property for the Sender is in MIME or SMTP format if the message is from
        'the Internet; otherwise it is something else, often EX for ExchangeServer.


        Try
            ' CreateObject depends on the Redemption COM component being registered; if it is not,
            ' the exception is logged and an empty string is returned.
            secretItem = CreateObject("Redemption.SafeMailItem")
            ' Assigning Item binds the wrapper to the Outlook message, and every read below goes
            ' through that wrapper.
            secretItem.Item = objMsg

            senderType = secretItem.Fields(PR_SENDER_ADDRTYPE)

            objSender = secretItem.Sender
            If objSender IsNot Nothing Then
                Select Case senderType

                    Case "SMTP"
                        retEmailSender = objSender.Address

                    Case "EX"
                        ' PR_EMAIL here is a name outside this function, not the constant declared
                        ' inside GetSenderSMTPAddress.
                        retEmailSender = objSender.Fields(PR_EMAIL)
                End Select
            End If

        Catch ex As Exception
            ProcessError("R_GetSenderAddress WinForm_ClassificarEmail", 0, ex.Message, ex.ToString, True, "")
        End Try
        ' Both COM references are cleared on every path, including after an exception.
        objSender = Nothing
        secretItem = Nothing
        Return retEmailSender


    End Function


End Module
