' Loads the settings of one mail classification rule and stores an email row. SearchCriteriaFor
' first resets a set of module-level rule variables (the myTag* values, EntryID, ENTRY_IDSTORE,
' myDestFolder, mySQL). It then reads the REGRAS_MILEVEXEMAILS row for a given rule id and the
' current user, and copies its columns into those variables for other code in the module to read.
' GravaEmailRule takes the next ID_EMAIL and inserts a row into EMAILS, leaving that id in
' myIdEmailRule. The two private functions resolve a message sender's SMTP address, one through
' the Outlook object model and one through a Redemption SafeMailItem.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports System.Security.Permissions
Imports Selnefen.MileVex.ValdeRiaLog

Partial Public Module Principal

#Region " Declarações Globais "

#End Region

#Region " Classificação automática à entrada do email Regras"

    '''''''''''''''''''''''''''''''''''''''''''''''
    'Procurar o critério do assunto para uma dada 
    'regra
    Sub SearchCriteriaFor(ByVal myIdRegra As Long)

        Dim GenericSearchCriteria As cSQL = New cSQL
        Dim rsCriteria As SqlClient.SqlDataReader

        ' Every shared rule variable is reset before the query, so values from an earlier rule
        ' never survive when no row matches or the query fails.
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
        Dim TextoMySG As String = ""

        mySQL = ""
        ENTRY_IDSTORE = ""
        EntryID = ""
        myTagCriaDiligencia = 0
        myTagAssociaDiligencia = 0
        myTagQualDiligencia = ""
        myTagItemSentDuration = 0
        myTagItemType = 0
        myTagItemSent = 0
        ' Keeps the value 1 unless the row has a non-null TAG_Classifica.
        myTagClassifica = 1 'Enviado por defeito
        Dim myClassificaEDe As String = ""

        myTagPIRPNCont = ""   'Pasta Trib
        myTagPIRPasNCont = ""   'Pasta Contrato
        myTagPIRPasNInt = ""   'Pasta Interno

        myDestFolder = ""
        ' Starts as Nothing so that JEndExecuteSQL below gets Nothing when the query returns no
        ' reader.
        rsCriteria = Nothing

        GenericSearchCriteria.SetSQLServer(PP.DataSource, _
          PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

        Try

            'Se o suporte for à base de dados
            'Constituição do SQL
            mySQL = "SELECT * FROM REGRAS_MILEVEXEMAILS WHERE (ID_REGRAOUTLOOK=" + CStr(myIdRegra) + ")" + _
            " AND (ID_UTILIZADOR=" + CStr(ID_UTILIZADOR_CORRENTE) + ")"

            M_Log.ProcessError("Application_ItemSend", 0, "SearchCriteriaFor " + mySQL, "", True)

            ' The rule id and current user id are joined into the SQL as numbers converted with
            ' CStr.
            rsCriteria = GenericSearchCriteria.JExecuteSQL(mySQL, True, False)

            ' A non-empty ErrorDescription means the reader is not used at all, and the variables
            ' keep the defaults set above.
            If GenericSearchCriteria.ErrorDescription <> "" Then
                M_Log.ProcessError("SearchCriteriaFor Module:Principal", 0, GenericSearchCriteria.ErrorDescription, mySQL, True)
            ElseIf IsNothing(rsCriteria) = False Then
                If rsCriteria.HasRows = True Then
                    ' Only the first matching row is read, so any further rows for the same rule
                    ' and user are ignored.
                    rsCriteria.Read()

                    ' The columns up to TAG_PASTANCONTRATO are trimmed directly. The columns after
                    ' them are read only when IsDBNull reports a value.
                    Entry_FolderName = Trim(rsCriteria.Item("FOLDER_Name"))
                    EntryID = Trim(rsCriteria.Item("FOLDER_ID"))
                    If EntryID <> "" Then M_Log.ProcessError("SearchCriteriaFor", 0, "FOLDER_ID " + EntryID, "", True)
                    ENTRY_IDSTORE = Trim(rsCriteria.Item("FOLDER_STOREID"))
                    If ENTRY_IDSTORE <> "" Then M_Log.ProcessError("SearchCriteriaFor", 0, "FOLDER_IDSTORE " + ENTRY_IDSTORE, "", True)

                    myTagAssuntoRule = Trim(rsCriteria.Item("TAG_ASSUNTO"))
                    If myTagAssuntoRule <> "" Then M_Log.ProcessError("SearchCriteriaFor", 0, "TAG_ASSUNTO " + myTagAssuntoRule, "", True)

                    myTagNProc = Trim(rsCriteria.Item("TAG_NPROC"))
                    If myTagNProc <> "" Then M_Log.ProcessError("SearchCriteriaFor", 0, "TAG_NPROC " + myTagNProc, "", True)

                    myTagProcTrib = Trim(rsCriteria.Item("TAG_PROCTRIB"))
                    If myTagProcTrib <> "" Then M_Log.ProcessError("SearchCriteriaFor", 0, "TAG_PROCTRIB " + myTagProcTrib, "", True)

                    myTagProcNContrato = Trim(rsCriteria.Item("TAG_PROCNCONTRATO"))
                    ' For these number-style tags, the text "0" means unused. For example, when
                    ' TAG_PROCNCONTRATO is "0", myTagPIRPNCont stays "". An empty string is not
                    ' "0", so it still logs and reads TAG_PIR_ProcContrato.
                    If myTagProcNContrato <> "0" Then
                        M_Log.ProcessError("SearchCriteriaFor", 0, "TAG_PROCNCONTRATO " + myTagProcNContrato, "", True)
                        If IsDBNull(rsCriteria.Item("TAG_PIR_ProcContrato")) = False Then
                            myTagPIRPNCont = Trim(rsCriteria.Item("TAG_PIR_ProcContrato"))
                        End If
                    End If

                    myTagNPasta = Trim(rsCriteria.Item("TAG_NPASTA"))
                    If myTagNPasta <> "0" Then M_Log.ProcessError("SearchCriteriaFor", 0, "TAG_NPASTA " + myTagNPasta, "", True)

                    myTagPasNInterno = Trim(rsCriteria.Item("TAG_PASTANINTERNO"))
                    If myTagPasNInterno <> "0" Then
                        M_Log.ProcessError("SearchCriteriaFor", 0, "TAG_PASTANINTERNO " + myTagPasNInterno, "", True)
                        If IsDBNull(rsCriteria.Item("TAG_PIR_PasNINTERNO")) = False Then
                            myTagPIRPasNInt = Trim(rsCriteria.Item("TAG_PIR_PasNINTERNO"))
                        End If
                    End If

                    myTagPasNContrato = Trim(rsCriteria.Item("TAG_PASTANCONTRATO"))
                    If myTagPasNContrato <> "0" Then
                        M_Log.ProcessError("SearchCriteriaFor", 0, "TAG_PASTANCONTRATO " + myTagPasNContrato, "", True)
                        If IsDBNull(rsCriteria.Item("TAG_PIR_Pas_Contrato")) = False Then
                            myTagPIRPasNCont = Trim(rsCriteria.Item("TAG_PIR_Pas_Contrato"))
                        End If
                    End If

                    If IsDBNull(rsCriteria.Item("TAG_POSFOLDERNAME")) = False Then
                        myDestFolder = Trim(rsCriteria.Item("TAG_POSFOLDERNAME"))
                    End If

                    If IsDBNull(rsCriteria.Item("TAG_EMAILDE")) = False Then
                        myTagEmailDe = Trim(rsCriteria.Item("TAG_EMAILDE"))
                        M_Log.ProcessError("SearchCriteriaFor", 0, "TAG_EMAILDE " + myTagEmailDe, "", True)
                    End If

                    If IsDBNull(rsCriteria.Item("TAG_EMAILDEDOMAIN")) = False Then
                        myTagEmailDeDomain = Trim(rsCriteria.Item("TAG_EMAILDEDOMAIN"))
                        M_Log.ProcessError("SearchCriteriaFor", 0, "TAG_EMAILDEDOMAIN " + myTagEmailDeDomain, "", True)
                    End If

                    If IsDBNull(rsCriteria.Item("TAG_EMAILDEUSER")) = False Then
                        myTagEmailDeUser = Trim(rsCriteria.Item("TAG_EMAILDEUSER"))
                        M_Log.ProcessError("SearchCriteriaFor", 0, "TAG_EMAILDEUSER " + myTagEmailDeUser, "", True)
                    End If


                    If IsDBNull(rsCriteria.Item("TAG_IDPASTA")) = False Then
                        ' CLng, and CByte or CInt below, throw on values they cannot convert or
                        ' that are out of range (CByte accepts only 0 to 255). Such an exception
                        ' goes to the Catch block, which leaves any fields not yet read at their
                        ' reset defaults.
                        myTagIdPasta = CLng(rsCriteria.Item("TAG_IDPASTA"))
                        M_Log.ProcessError("SearchCriteriaFor", 0, "TAG_IDPASTA" + CStr(myTagIdPasta), "", True)
                    End If

                    If IsDBNull(rsCriteria.Item("TAG_IDPROCESSO")) = False Then
                        myTagIdProc = CLng(rsCriteria.Item("TAG_IDPROCESSO"))
                        M_Log.ProcessError("SearchCriteriaFor", 0, "TAG_IDPROCESSO " + CStr(myTagIdProc), "", True)
                    End If


                    If IsDBNull(rsCriteria.Item("TAG_MSG")) = False Then
                        ' TextoMySG is local, so TAG_MSG is only written to the log and is not
                        ' kept after the call.
                        TextoMySG = Trim(rsCriteria.Item("TAG_MSG"))
                        M_Log.ProcessError("SearchCriteriaFor", 0, "TAG_MSG " + TextoMySG, "", True)
                    End If


                    If IsDBNull(rsCriteria.Item("TAG_CRIADILIGENCIA")) = False Then
                        myTagCriaDiligencia = CByte(rsCriteria.Item("TAG_CRIADILIGENCIA"))
                        M_Log.ProcessError("SearchCriteriaFor", 0, "TAG_CRIADILIGENCIA " + CStr(myTagCriaDiligencia), "", True)
                    End If

                    If IsDBNull(rsCriteria.Item("TAG_ASSOCIADILIGENCIA")) = False Then
                        myTagAssociaDiligencia = CByte(rsCriteria.Item("TAG_ASSOCIADILIGENCIA"))
                        M_Log.ProcessError("SearchCriteriaFor", 0, "TAG_ASSOCIADILIGENCIA " + CStr(myTagAssociaDiligencia), "", True)
                    End If

                    If IsDBNull(rsCriteria.Item("TAG_QUALDILIGENCIA")) = False Then
                        myTagQualDiligencia = Trim(rsCriteria.Item("TAG_QUALDILIGENCIA"))
                        M_Log.ProcessError("SearchCriteriaFor", 0, "TAG_QUALDILIGENCIA " + myTagQualDiligencia, "", True)
                    End If

                    If IsDBNull(rsCriteria.Item("TAG_ItemSentDuration")) = False Then
                        myTagItemSentDuration = CByte(rsCriteria.Item("TAG_ItemSentDuration"))
                        M_Log.ProcessError("SearchCriteriaFor", 0, "TAG_ItemSentDuration " + CStr(myTagItemSentDuration), "", True)
                    End If

                    If IsDBNull(rsCriteria.Item("TAG_ItemSent")) = False Then
                        myTagItemSent = CInt(rsCriteria.Item("TAG_ItemSent"))
                        M_Log.ProcessError("SearchCriteriaFor", 0, "TAG_ItemSent " + CStr(myTagItemSent), "", True)
                    End If

                    If IsDBNull(rsCriteria.Item("TAG_ItemType")) = False Then
                        myTagItemType = CInt(rsCriteria.Item("TAG_ItemType"))
                        M_Log.ProcessError("SearchCriteriaFor", 0, "TAG_ItemType " + CStr(myTagItemType), "", True)
                    End If

                    If IsDBNull(rsCriteria.Item("TAG_Classifica")) = False Then
                        myTagClassifica = CInt(rsCriteria.Item("TAG_Classifica"))
                        ' Only the value 2 logs the sent wording. Any other value, the default 1
                        ' included, logs the received wording, and the stored value itself is not
                        ' changed.
                        If myTagClassifica = 2 Then
                            myClassificaEDe = "Classificado como Correio Enviado"
                        Else
                            myClassificaEDe = "Classificado como Correio Recebido"
                        End If
                        M_Log.ProcessError("SearchCriteriaFor", 0, "TAG_Classifica " + myClassificaEDe, "", True)
                    End If
                End If
            End If

            ' Reached only when no exception occurs. The Finally block closes the connection on
            ' every path, even after the Exit Sub in Catch.
            GenericSearchCriteria.JEndExecuteSQL(rsCriteria)

        Catch ex As Exception

            M_Log.ProcessError("SearchCriteriaFor", 0, ex.Message, ex.ToString, True)

            GenericSearchCriteria.SqlCloseConnection()

            Exit Sub

        Finally

            GenericSearchCriteria.SqlCloseConnection()

        End Try

    End Sub

#End Region

    '''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Gravação de um email que cumpre os critérios de uma regra
    'Programa de alterar este sql quando houver mais campos
    '----------------------------------------------------------------------------------------------------
    Sub GravaEmailRule(ByVal myIdDet As Long, ByVal myDataEmail As String, ByVal myFromName As String, _
        ByVal mySubject As String, ByVal myFromAdress As String, ByVal myTagEmailSent As Byte)

        Dim eSQLSave As cSQL = New cSQL

        myIdEmailRule = 0

        ' The id is taken before the Try, so a failure here is not caught or logged by this
        ' method. The value stays in myIdEmailRule for code that runs after this call.
        myIdEmailRule = JGetNextValue("EMAILS", "ID_EMAIL")
        Dim myDataClassifica As String = ""
        ' Fourteen digits with a 24-hour clock, so a time of 14:05:09 ends the string with 140509.
        ' Sorting these strings as text gives chronological order.
        myDataClassifica = DateTime.Now.ToString("yyyyMMddHHmmss")


        Try

            eSQLSave.SetSQLServer(PP.DataSource, _
              PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

            mySQL = ""

            'Se o suporte for à base de dados
            'Constituição do SQL
            mySQL = "INSERT INTO EMAILS(ID_EMAIL,ID_DET,ID_UTILIZA,TDATA,DE,PARA,CC,BCC,ASSUNTO," + _
                                       "MENSAGEM,LIDO,ENVIADO, TEMCERTIFICADO,MDDE,DE_ENDERECO,REPLY,FULLPATH_MSG, TDATACLASSIFICA) VALUES (" + CStr(myIdEmailRule) + "," + CStr(myIdDet) + "," + _
                                                                     CStr(ID_UTILIZADOR_CORRENTE) + _
                                                                      ",'" + Replace(myDataEmail, "'", "''") + "','" + _
                                                                      Trim(PreparaSQLString(myFromName)) + "','', '', '','" + _
                                                                      Trim(PreparaSQLString(mySubject)) + "','',0 ," + CStr(myTagEmailSent) + ",0,0,'" + _
                                                                      Trim(PreparaSQLString(myFromAdress)) + "',0,'" & Replace(Caminho, "'", "''") & "','" & myDataClassifica & "')"

            ' The returned value is ignored. Success is judged only from ErrorDescription below.
            eSQLSave.JExecuteSQL(mySQL, True, False)

            If eSQLSave.ErrorDescription <> "" Then
                M_Log.ProcessError("GravaEmailRule Module:Principal", 0, eSQLSave.ErrorDescription, mySQL, True)
            End If

            ' There is no Finally block here, so the connection is closed both on the normal path
            ' and in Catch.
            eSQLSave.SqlCloseConnection()

        Catch ex As Exception

            M_Log.ProcessError("GravaEmailRule", 0, ex.Message, ex.ToString, True)

            eSQLSave.SqlCloseConnection()

            Exit Sub

        End Try

    End Sub

    ''' <summary>
    ''' Every member access goes through the Object parameter, so it is resolved at run time. A
    ''' message without these members raises an error that the empty Catch swallows.
    ''' </summary>
    Private Function GetSenderSMTPAddress(ByVal objMsg As Object) As String
        Dim strEmail As String = ""
        Dim objAe As Outlook.AddressEntry
        Dim objExUser As Outlook.ExchangeUser

        Try

            ' Only Exchange-type senders are resolved. For an SMTP sender or any other type the
            ' function returns "".
            If objMsg.SenderEmailType = "EX" Then
                objAe = objMsg.Sender

                ' Both regular and remote Exchange users are read through GetExchangeUser. Because
                ' Or evaluates both sides, AddressEntryUserType is read twice.
                If objAe.AddressEntryUserType = Outlook.OlAddressEntryUserType.olExchangeUserAddressEntry _
                Or objAe.AddressEntryUserType = Outlook.OlAddressEntryUserType.olExchangeRemoteUserAddressEntry Then
                    objExUser = objAe.GetExchangeUser
                    ' GetExchangeUser can return Nothing, and in that case the result stays "".
                    If objExUser Is Nothing Then
                        strEmail = ""
                    Else
                        strEmail = objExUser.PrimarySmtpAddress
                    End If
                Else
                    ' Address entries that are not Exchange users get their address through
                    ' PropertyAccessor instead.
                    strEmail = objAe.PropertyAccessor.GetProperty _
                    ("http://schemas.microsoft.com/mapi/proptag/0x39FE001E").ToString  'PR_EMAIL
                End If
            End If

        Catch ex As Exception

        End Try

        ' Any exception raised before strEmail is set makes the function return "".
        GetSenderSMTPAddress = strEmail
    End Function

    Private Function R_GetSenderAddress(ByVal objMsg As Object) As String

        'this function retrieves the smtp email address of the message's sender

        Dim strEmail As String = ""
        ' These are declared without a type, so they are Object and every call on them is late
        ' bound.
        Dim lType
        Dim objSender
        Dim objSafeMail

        Try

            ' The SafeMailItem wraps the Outlook message passed in. Its Fields and Sender are read
            ' instead of the Outlook properties.
            objSafeMail = CreateObject("Redemption.SafeMailItem")
            objSafeMail.Item = objMsg

            lType = objSafeMail.Fields(PR_SENDER_ADDRTYPE)
            objSender = objSafeMail.Sender

            If objSender IsNot Nothing Then
                ' The result depends on the sender address type. Only SMTP and EX give an address,
                ' and any other type, or a missing sender, returns "".
                If lType = "SMTP" Then
                    'return the contents of the sender object if the address type is smtp
                    strEmail = objSender.Address
                ElseIf lType = "EX" Then
                    'in case of a message sender, contents of the PR_EMAIL property
                    'needs to be returned. Since this property can only be retrieved from
                    'the sender's AddressEntry object, we need to get a reference to the
                    'sender property of the AddressEntry
                    strEmail = objSender.Fields(PR_EMAIL)
                End If
            End If

        Catch ex As Exception
            ' Errors are logged under a WinForm_ClassificarEmail label, and the function then
            ' returns whatever strEmail holds at that point.
            M_Log.ProcessError("R_GetSenderAddress WinForm_ClassificarEmail", 0, ex.Message, ex.ToString, True)
        End Try

        ' Both COM references are cleared before returning, whether or not an error occurred.
        objSender = Nothing
        objSafeMail = Nothing

        R_GetSenderAddress = strEmail
    End Function

End Module
