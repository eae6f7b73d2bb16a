' Reads rule and setting data for the current user's mail rules from SQL Server, alongside two
' small string helpers. SearchCriteriaForEdit copies one row of REGRAS_MILEVEXEMAILS into
' module-level 2Edit fields, the myTagPIR fields and myDestFolder. CheckRulesOnEntrance and
' IncluiHistoric each read one VALOR_REGRAJEMAILS value from DEF_MILEVEXEMAILS, keyed by
' NR_REGRAJEMAILS 1 and 5, and return True only when it equals 1. CheckRulesOnExit collects the
' ids of the user's rules with tag_itemsent=1 into myArrayIdRegra. Each query builds a cSQL from
' the PP connection settings, runs JExecuteSQL, and checks ErrorDescription before touching the
' reader.
Imports System
Imports System.Data.SqlClient
Imports MileVex.ValdeRiaLog

Partial Module Principal


    ''' <summary>
    ''' Swaps each of the nine characters / \ : ? * " &lt; &gt; | for sChr, one Replace per
    ''' character. For example, "A/B:C" with "_" becomes "A_B_C". sRet is only set after all
    ''' replacements succeed, so if any step throws, the caught exception leaves the function
    ''' returning "".
    ''' </summary>
    Private Function ReplaceCharsForFileName(ByVal sName As String, sChr As String) As String

        Dim sRet As String = ""
        Try
            '   change invalid chars
            sName = Replace(sName, "/", sChr)
            sName = Replace(sName, "\", sChr)
            sName = Replace(sName, ":", sChr)
            sName = Replace(sName, "?", sChr)
            sName = Replace(sName, "*", sChr)
            sName = Replace(sName, """", sChr)
            sName = Replace(sName, "<", sChr)
            sName = Replace(sName, ">", sChr)
            sName = Replace(sName, "|", sChr)

            sRet = sName

        Catch ex As Exception
        Finally

        End Try

        Return sRet

    End Function

    ''' <summary>
    ''' Doubles every single quote so the text can sit inside a quoted SQL literal, e.g. it's
    ''' becomes it''s.
    ''' </summary>
    Public Function PreparaSQLString(theStr As String) As String

        PreparaSQLString = Replace(theStr, "'", "''")

    End Function


    ''' <summary>
    ''' Loads the rule myIdRegraForEdit belonging to ID_UTILIZADOR_CORRENTE into module-level fields
    ''' for editing. Only the first row returned is read. The function reports nothing back, so
    ''' callers see the result only through those fields.
    ''' </summary>
    Public Sub SearchCriteriaForEdit(myIdRegraForEdit As Long)
        '*******************************
        '** Reads SQL Table (ALL TABLE)
        '*******************************

        '** Declare / Define SQL Classes
        Dim ClsSQL As New cSQL

        Dim SDR As SqlDataReader = Nothing

        ' Every output field is reset first. A missing row, a SQL error or a NULL column then
        ' leaves empty strings and zeros rather than values left over from a previously edited
        ' rule.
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

        ' The cSQL instance here is local, unlike the other methods below, which assign the
        ' module-level ClsSQL.
        ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

        '**************************************************************
        '** Reads SQL Table Called: REGRAS_MILEVEXEMAILS
        '**************************************************************
        Try

            ' The filter uses both the rule id and the current user, so a rule id owned by another
            ' user matches no row and the fields keep their reset values.
            mySQL = "SELECT * FROM REGRAS_MILEVEXEMAILS WHERE (" & _
            "ID_REGRAOUTLOOK=" & myIdRegraForEdit & ")" & _
            " AND (ID_UTILIZADOR=" & ID_UTILIZADOR_CORRENTE & ")"
            ' Records the query text through ProcessError before it is executed.
            ProcessError("Application_ItemSend", 0, "SearchCriteriaFor " & mySQL, "", True, Trim(GetLoginUtilizador))
            SDR = ClsSQL.JExecuteSQL(mySQL, True, False)
            ' A non-empty ErrorDescription marks a failed execution; it is logged with the query,
            ' and the fields stay at their reset values.
            If ClsSQL.ErrorDescription <> "" Then
                ProcessError("SearchCriteriaFor Module:Principal", 0, ClsSQL.ErrorDescription, mySQL, True, Trim(GetLoginUtilizador))
            Else
                If Not IsNothing(SDR) Then
                    If SDR.HasRows Then
                        SDR.Read()
                        ' These nine columns are passed straight to Trim. The columns after them
                        ' are checked with IsDBNull first and keep their reset values when NULL.
                        myTagNomeRegra2Edit = Trim(SDR.Item("REGRA_NOME"))
                        myTagFolderName2Edit = Trim(SDR.Item("FOLDER_NAME"))
                        myTagAssuntoRule2Edit = Trim(SDR.Item("TAG_ASSUNTO"))
                        myTagNProc2Edit = Trim(SDR.Item("TAG_NPROC"))
                        myTagProcTrib2Edit = Trim(SDR.Item("TAG_PROCTRIB"))
                        myTagProcNContrato2Edit = Trim(SDR.Item("TAG_PROCNCONTRATO"))
                        myTagNPasta2Edit = Trim(SDR.Item("TAG_NPASTA"))
                        myTagPasNInterno2Edit = Trim(SDR.Item("TAG_PASTANINTERNO"))
                        myTagPasNContrato2Edit = Trim(SDR.Item("TAG_PASTANCONTRATO"))

                        If Not IsDBNull(SDR.Item("TAG_PIR_ProcCONTRATO")) Then
                            myTagPIRPNCont = Trim(SDR.Item("TAG_PIR_ProcCONTRATO"))
                        End If
                        If Not IsDBNull(SDR.Item("TAG_PIR_PasNInterno")) Then
                            myTagPIRPasNInt = Trim(SDR.Item("TAG_PIR_PasNInterno"))
                        End If
                        If Not IsDBNull(SDR.Item("TAG_PIR_PasCONTRATO")) Then
                            myTagPIRPasNCont = Trim(SDR.Item("TAG_PIR_PasCONTRATO"))
                        End If

                        If Not IsDBNull(SDR.Item("TAG_PosFolderName")) Then
                            myDestFolder = Trim(SDR.Item("TAG_PosFolderName"))
                        End If

                        If Not IsDBNull(SDR.Item("TAG_EMAILDE")) Then
                            myTagEmailDe2Edit = Trim(SDR.Item("TAG_EMAILDE"))
                        End If

                        If Not IsDBNull(SDR.Item("TAG_EMAILDEDOMAIN")) Then
                            myTagEmailDeDomain2Edit = Trim(SDR.Item("TAG_EMAILDEDOMAIN"))
                        End If

                        If Not IsDBNull(SDR.Item("TAG_EMAILDEUSER")) Then
                            myTagEmailDeUser2Edit = Trim(SDR.Item("TAG_EMAILDEUSER"))
                        End If

                        If Not IsDBNull(SDR.Item("TAG_IDCLIENTE")) Then
                            ' Numeric columns are converted to match the field types. CByte
                            ' accepts only 0 to 255, so a larger stored value throws an overflow,
                            ' which the Catch below logs.
                            myTagIdCliente2Edit = CLng(SDR.Item("TAG_IDCLIENTE"))
                        End If

                        If Not IsDBNull(SDR.Item("TAG_IDPASTA")) Then
                            myTagIdPasta2Edit = CLng(SDR.Item("TAG_IDPASTA"))
                        End If

                        If Not IsDBNull(SDR.Item("TAG_IDPROCESSO")) Then
                            myTagIdProc2Edit = CLng(SDR.Item("TAG_IDPROCESSO"))
                        End If

                        If Not IsDBNull(SDR.Item("TAG_CRIADILIGENCIA")) Then
                            myTagCriaDiligencia2Edit = CByte(SDR.Item("TAG_CRIADILIGENCIA"))
                        End If

                        If Not IsDBNull(SDR.Item("TAG_ASSOCIADILIGENCIA")) Then
                            myTagAssociaDiligencia2Edit = CByte(SDR.Item("TAG_ASSOCIADILIGENCIA"))
                        End If

                        If Not IsDBNull(SDR.Item("TAG_QUALDILIGENCIA")) Then
                            myTagQualDiligencia2Edit = Trim(SDR.Item("TAG_QUALDILIGENCIA"))
                        End If

                        If Not IsDBNull(SDR.Item("TAG_ItemSentDuration")) Then
                            myTagItemSentDuration2Edit = CByte(SDR.Item("TAG_ItemSentDuration"))
                        End If

                        If Not IsDBNull(SDR.Item("TAG_ItemSent")) Then
                            myTagItemSent2Edit = CInt(SDR.Item("TAG_ItemSent"))
                        End If

                        If Not IsDBNull(SDR.Item("TAG_ItemType")) Then
                            myTagItemType2Edit = CInt(SDR.Item("TAG_ItemType"))
                        End If

                        If Not IsDBNull(SDR.Item("TAG_Classifica")) Then
                            myTagClassifica2Edit = CInt(SDR.Item("TAG_Classifica"))
                        End If

                    End If
                End If
            End If

            ' Releases the reader on the normal path; the Finally below closes the connection in
            ' every case.
            ClsSQL.JEndExecuteSQL(SDR)

        Catch ex As Exception
            ' Logs both the message and the full exception text. Exit Sub still runs the Finally
            ' block.
            ProcessError("SearchCriteriaFor", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
            ClsSQL.SqlCloseConnection()
            Exit Sub
        Finally
            ClsSQL.SqlCloseConnection()

        End Try

    End Sub

    ''' <summary>
    ''' Returns True only when setting 1 for the given user exists, is not NULL and equals 1. A
    ''' missing row, NULL, any other value, a SQL error or an exception all leave it False.
    ''' </summary>
    Public Function CheckRulesOnEntrance(myIDUserCorrente As Long) As Boolean

        CheckRulesOnEntrance = False

        Dim sSQL As String
        Dim SDR As SqlDataReader = Nothing

        '****************************************************************************
        '* Procedure Develloped by Regras_MileVexEmails_ItemSend
        '* Esta Função será executada para verificar qual o estado da REGRA
        '* Possiveis Estados: Activa, Desactiva, Em Manutenção.
        '****************************************************************************
        Try
            sSQL = "select VALOR_REGRAJEMAILS from DEF_MILEVEXEMAILS where " & _
                "NR_REGRAJEMAILS=1 AND (ID_UTILIZADOR=" & myIDUserCorrente & ")"

            ' Replaces the module-level ClsSQL with a fresh instance pointed at the PP connection
            ' settings.
            ClsSQL = New cSQL
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            SDR = ClsSQL.JExecuteSQL(sSQL, True, False)

            If ClsSQL.ErrorDescription <> "" Then
                ProcessError("MileVexEmails - CheckRulesOnEntrance", 0, ClsSQL.ErrorDescription, sSQL, True, Trim(GetLoginUtilizador))
            Else
                If Not IsNothing(SDR) Then
                    If SDR.HasRows Then
                        SDR.Read()
                        If Not IsDBNull(SDR.Item("VALOR_REGRAJEMAILS")) Then
                            ' A stored 0 or 2, for example, leaves the result False. Exit Function
                            ' still runs the Finally block, which ends the reader.
                            If SDR.Item("VALOR_REGRAJEMAILS") = 1 Then
                                CheckRulesOnEntrance = True
                            End If
                            Exit Function
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            CheckRulesOnEntrance = False
        Finally
            ' The reader is ended only if the query produced one.
            If Not IsNothing(SDR) Then ClsSQL.JEndExecuteSQL(SDR)

        End Try

    End Function

    ''' <summary>
    ''' Returns True when at least one of the user's rules has tag_itemsent=1, and records every
    ''' such rule id in myArrayIdRegra.
    ''' </summary>
    Public Function CheckRulesOnExit(myIDUserCorrente As Long) As Boolean

        CheckRulesOnExit = False

        Dim SDR As SqlDataReader = Nothing

        '****************************************************************************
        '* Procedure Develloped by Regras_MileVexEmails_ItemSend
        '* Esta Função será executada para verificar as regras que tiveram sucesso
        '* Mas que não podem ser executadas porque tinham que concretizar se antes
        '* a mensagem estivesse enviada.
        '* Possiveis Estados: Activa, Desactiva, Em Manutenção.
        '****************************************************************************
        Try

            ' The array restarts with a single slot. Index 0 is never filled by the loop, so ids
            ' start at index 1 and UBound equals the number of rules found. For example, rules 7
            ' and 9 give (0, 7, 9) with UBound 2.
            ReDim myArrayIdRegra(0)

            Dim myIndex As Long = 0

            Dim myIdRegra As Long

            ClsSQL = New cSQL
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

            mySQL = "SELECT ID_REGRAOUTLOOK FROM REGRAS_MILEVEXEMAILS " & _
                               " WHERE (ID_UTILIZADOR=" & myIDUserCorrente & ") AND tag_itemsent=1"

            SDR = ClsSQL.JExecuteSQL(mySQL, True, False)

            If ClsSQL.ErrorDescription <> "" Then
                ProcessError("MileVexEmails - CheckRulesOnExit", 0, ClsSQL.ErrorDescription, mySQL, True, Trim(GetLoginUtilizador))
            Else
                If Not IsNothing(SDR) Then
                    ' Each successful Read marks the result True and appends that row's id.
                    While SDR.Read()
                        If SDR.HasRows Then
                            CheckRulesOnExit = True
                            myIdRegra = 0
                            ' The field value is converted to Long on assignment.
                            myIdRegra = SDR.Item("ID_REGRAOUTLOOK")
                            myIndex = myIndex + 1
                            ' ReDim Preserve grows the array by one slot per row while keeping the
                            ' ids already stored.
                            ReDim Preserve myArrayIdRegra(myIndex)
                            myArrayIdRegra(myIndex) = myIdRegra
                        End If
                    End While
                End If
            End If
        Catch ex As Exception
            ' On an exception the function returns False, although myArrayIdRegra may already hold
            ' ids read before the failure.
            ProcessError("MileVexEmails - CheckRulesOnExit", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
            CheckRulesOnExit = False
        Finally
            If Not IsNothing(SDR) Then ClsSQL.JEndExecuteSQL(SDR)
            ' Ends the reader and closes the connection whether the loop completed or failed.
            If Not IsNothing(ClsSQL) Then ClsSQL.SqlCloseConnection()

        End Try

    End Function

    ''' <summary>
    ''' Same pattern as CheckRulesOnEntrance but for setting 5. It returns True only when that
    ''' setting's value is 1; a missing row, NULL, SQL error or exception all give False.
    ''' </summary>
    Public Function IncluiHistoric(myIDUserCorrente As Long) As Boolean

        Dim SDR As SqlDataReader = Nothing

        '****************************************************************************
        '* Procedure Develloped by Regras_MileVexEmails_ItemSend
        '* Esta Função será executada para verificar se se pode adiconar o histórico dos grupos
        '* Possiveis Estados: Activa, Desactiva, Em Manutenção.
        '****************************************************************************
        Try
            IncluiHistoric = False

            '******************************************************************************
            'Estabelece Ligação com SQL
            '******************************************************************************
            ClsSQL = New cSQL
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

            ' The user id is appended to the query as text.
            mySQL = "select VALOR_REGRAJEMAILS from DEF_MILEVEXEMAILS where NR_REGRAJEMAILS=5 and id_utilizador=" & myIDUserCorrente


            SDR = ClsSQL.JExecuteSQL(mySQL, True, False)

            If ClsSQL.ErrorDescription <> "" Then
                ProcessError("MileVexEmails - IncluiHistoric", 0, ClsSQL.ErrorDescription, mySQL, True, Trim(GetLoginUtilizador))
            Else
                'Initial Check for rows
                If SDR.HasRows Then
                    SDR.Read()
                    If Not IsDBNull(SDR.Item("VALOR_REGRAJEMAILS")) Then
                        If SDR.Item("VALOR_REGRAJEMAILS") = 1 Then
                            IncluiHistoric = True
                        Else
                            IncluiHistoric = False
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            IncluiHistoric = False
        Finally
            ' The Finally block ends the reader only if one was returned, then closes the
            ' connection.
            If Not IsNothing(SDR) Then ClsSQL.JEndExecuteSQL(SDR)
            If Not IsNothing(ClsSQL) Then ClsSQL.SqlCloseConnection()

        End Try

    End Function

End Module
