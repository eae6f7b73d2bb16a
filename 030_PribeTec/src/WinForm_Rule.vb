' Lists the current user's saved mail-filing rules, shows what the selected rule does, and lets
' the user apply, delete or edit it, or save five per-user options. On load the form fills the
' rule combo from REGRAS_MILEVEXEMAILS and ticks the option boxes from DEF_MILEVEXEMAILS.
' Selecting a rule runs ShowRegra, which reads that row again and builds a formatted description
' in rtbDetalhe. Applying hands the rule id and an optional date range to
' NewTrata_ReceberEmail_Folder. Editing sets Principal.myAuxIdRegraForEdit, calls
' SearchCriteriaForEdit and copies the shared myTag…2Edit values into a new WinForm_CriaRules.
' Each database step creates its own cSQL helper and closes it afterwards, and clears the shared
' mySQL string.
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports Microsoft.Office.Tools.Outlook
Imports Microsoft.Office.Tools
Imports Microsoft.Office.Core

Imports System
Imports System.Windows.Forms

Imports System.Data.Sql
Imports System.Data.SqlClient

Imports MileVex.ValdeRia
Imports MileVex.ValdeRia.Principal
Imports MileVex.ValdeRia.cSQL
Imports MileVex.ValdeRiaLog.M_Log

''' <summary>
''' Lists the current user's filing rules from REGRAS_MILEVEXEMAILS and describes the selected one.
''' The user can apply, delete or edit it from here. Options 01 to 05 on the second tab are stored
''' per user in DEF_MILEVEXEMAILS, as one row per option number with value 0 or 1.
''' </summary>
Public Class WinForm_Rule

    ''' <summary>
    ''' Runs once when the form opens. It loads the rule list before the option boxes. It then
    ''' resets the shared edit id to 0, so an id left over from an earlier edit cannot follow this
    ''' form into a new WinForm_CriaRules. Any exception here is logged through ProcessError and the
    ''' form stays open with whatever was loaded so far.
    ''' </summary>
    Private Sub WinForm_Rule_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' A current user id of 0 means nobody is logged in. The handler stops here, before any
        ' query, so the combo stays empty and the option boxes keep their designer state. Style 64
        ' is the information icon.
        If ID_UTILIZADOR_CORRENTE = 0 Then
            MsgBox("Por favor, efectue o Login ", 64)
            Return
        End If

        Try
            ' Builds the caption suffix from the running assembly's version: Major, Minor and
            ' Build joined by dots after " v". The fourth part, Revision, is dropped.
            myVersion = " v" & System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.Major & "." & System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.Minor() & "." & System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.Build
            lblWho.Text = "MileVex Emails" & myVersion & "- Login [" & Trim(principal.GetLoginUtilizador) & "]"
            ' Refresh repaints the label at once, before the two database reads below, which can
            ' take a moment.
            lblWho.Refresh()
            Call CarregaRegras()
            Call CarregaDefinicoesRegras_User()
            MileVex.ValdeRia.Principal.myAuxIdRegraForEdit = 0
        Catch ex As Exception
            ProcessError("WinForm_Rule_Load", 0, ex.Message, ex.ToString, True, Trim(principal.GetLoginUtilizador))
        End Try

    End Sub

    ''' <summary>
    ''' Fills cmbRegras with one ValueDescriptionPair per rule of the current user, ordered by rule
    ''' id. The pair's Value is the rule id, which ShowRegra, cmdGoRegraCheck, cmdApagarRegra and
    ''' cmdCheckRegra read back. The row count in i decides whether the apply and delete buttons are
    ''' shown. Load calls it, and cmdApagarRegra calls it again after a delete.
    ''' </summary>
    Sub CarregaRegras()

        Dim NewItem As MileVex.ValdeRia.ValueDescriptionPair
        Dim idRegra As Integer
        Dim Regra_Nome As String
        Dim xSQL As MileVex.ValdeRia.cSQL = New MileVex.ValdeRia.cSQL
        ' mySQL is shared by the whole form, so it is emptied before use and again in Finally.
        mySQL = ""
        Dim Reader As SqlDataReader = Nothing
        Dim i As Long

        ' The old items are cleared before the query runs. If the query fails, the combo is left
        ' empty instead of showing stale rules.
        cmbRegras.Items.Clear()
        i = 0

        Try

            ' The connection is configured before the login check. The early Exit Sub below still
            ' passes through Finally, which closes it.
            xSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

            If ID_UTILIZADOR_CORRENTE = 0 Then
                MsgBox("O MilevexEmails está com dificuldades em identificar o Utilizador Corrente, por favor faça Login", 64)
                Exit Sub
            End If

            'ler as regras do utilizador
            mySQL = "SELECT * from REGRAS_MILEVEXEMAILS WHERE " &
                  "(ID_UTILIZADOR=" & ID_UTILIZADOR_CORRENTE & ") " & _
                  "order by id_regraoutlook"
            Reader = xSQL.JExecuteSQL(mySQL, True, False)

            ' cSQL reports SQL failures through ErrorDescription instead of throwing. A non-empty
            ' description means no reader is used, and the failing SQL text is logged.
            If xSQL.ErrorDescription <> "" Then
                ProcessError("CarregaRegras WinForm_Rule", 0, xSQL.ErrorDescription, mySQL, True, Trim(principal.GetLoginUtilizador))
            Else

                If Not IsNothing(Reader) Then
                    Do While Reader.Read
                        ' Enabled is only set to True inside the loop. With no rows, the combo
                        ' keeps whatever Enabled state it already had.
                        cmbRegras.Enabled = True
                        idRegra = 0
                        Regra_Nome = ""
                        i = i + 1

                        ' Trim turns the name into a string. A NULL REGRA_NOME fails that
                        ' conversion and ends in the Catch, keeping the rules added before it.
                        idRegra = CInt(Reader("ID_REGRAOUTLOOK"))
                        Regra_Nome = Trim(Reader("REGRA_NOME"))

                        NewItem = New MileVex.ValdeRia.ValueDescriptionPair(idRegra, Regra_Nome)
                        cmbRegras.Items.Add(NewItem)
                        cmbRegras.Refresh()

                    Loop
                End If

            End If

            cmbRegras.Update()

            ' When nothing is listed, both buttons are hidden. Their handlers also return early
            ' when SelectedItem is Nothing.
            If i > 0 Then
                cmdGoRegraCheck.Visible = True
                cmdApagarRegra.Visible = True
            Else
                cmdGoRegraCheck.Visible = False
                cmdApagarRegra.Visible = False
            End If

            ' Return still runs the Finally block, so the connection is always closed.
            Return

        Catch ex As Exception
            ProcessError("CarregaRegras WinForm_Rule", 0, ex.Message, ex.ToString, True, Trim(principal.GetLoginUtilizador))
            Return
        Finally

            ' Close the connection when exit
            xSQL.SqlCloseConnection()
            mySQL = ""
            xSQL = Nothing
            Reader = Nothing

        End Try

    End Sub
    ''' <summary>
    ''' Describes the selected rule in rtbDetalhe. It runs a query filtered by rule id and current
    ''' user, and adds one paragraph per field that is set, separated by blank lines. Every value
    ''' worth highlighting is also stored in strArray. After the text is built, each stored value is
    ''' found in the box and made bold and dark blue. Both combo handlers call it, so clicking the
    ''' combo also redraws the current rule.
    ''' </summary>
    Private Sub ShowRegra()

        Dim Index As Integer
        Dim myTexto As String
        Dim myCharLen As Integer
        Dim myCounter As Integer
        Dim strArray() As String
        Dim xVals As String

        Dim xSQL As MileVex.ValdeRia.cSQL = New MileVex.ValdeRia.cSQL
        Dim Reader As SqlDataReader

        ' With no selection the method returns before connecting, so there is nothing to close.
        If cmbRegras.SelectedItem Is Nothing Then Exit Sub

        Try

            Index = 0
            ' The rule id comes from the ValueDescriptionPair added by CarregaRegras. An id of 0
            ' skips the whole body.
            Index = CInt(CType(cmbRegras.SelectedItem, ValueDescriptionPair).Value)

            xSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

            If Index > 0 Then
                '*************
                mySQL = ""
                Reader = Nothing
                rtbDetalhe.Text = ""
                myTexto = ""
                ' strArray starts with one empty slot at index 0, and myCounter starts at 0. Each
                ' value found grows the array by one with ReDim Preserve and is stored at the new
                ' index. Example: a rule with a folder and a subject word ends with three slots: 0
                ' empty, 1 the folder, 2 the word. Slot 0 is never filled.
                myCounter = 0

                'inicializar
                ReDim strArray(0)

                If ID_UTILIZADOR_CORRENTE = 0 Then
                    MsgBox("O MilevexEmails está com dificuldades em identificar o Utilizador Corrente, por favor faça Login", 64)
                    Exit Sub
                End If

                '**************
                'ver utilizadores
                mySQL = "SELECT *  " & _
                    "FROM REGRAS_MILEVEXEMAILS " & _
                    "WHERE (ID_REGRAOUTLOOK=" & Index & ") AND (ID_UTILIZADOR=" & ID_UTILIZADOR_CORRENTE & ")"
                Reader = xSQL.JExecuteSQL(mySQL, True, False)

                If xSQL.ErrorDescription <> "" Then
                    ProcessError("ShowRegra WinForm_Rule", 0, xSQL.ErrorDescription, mySQL, True, Trim(principal.GetLoginUtilizador))
                Else

                    If Not IsNothing(Reader) Then
                        ' Only the first row returned is described. HasRows is then tested, and it
                        ' is false when the rule does not belong to this user.
                        Reader.Read()
                        ' This test guards every field read below, including the diligence
                        ' checks.
                        If Reader.HasRows Then

                            ' The folder paragraph is written with "=" rather than appended,
                            ' because it is always the first paragraph.
                            If Trim(Reader("FOLDER_NAME")) <> "" Then
                                myCounter = myCounter + 1
                                ReDim Preserve strArray(myCounter)
                                strArray(myCounter) = Trim(Reader("FOLDER_NAME"))
                                myTexto = "Sobre a Pasta: " & strArray(myCounter)
                                rtbDetalhe.Text = myTexto
                                rtbDetalhe.Refresh()
                            End If

                            If Trim(Reader("TAG_ASSUNTO")) <> "" Then
                                myCounter = myCounter + 1
                                ReDim Preserve strArray(myCounter)
                                strArray(myCounter) = Trim(Reader("TAG_ASSUNTO"))

                                ' The wording depends on whether the subject tags contain a
                                ' semicolon. Example: "a;b" gets the plural phrase "palavras",
                                ' while "a" gets the singular "palavra".
                                If InStr(strArray(myCounter), ";", CompareMethod.Text) > 0 Then
                                    'contem ;
                                    myTexto = "Que contém as seguintes palavras no Assunto: " & strArray(myCounter)
                                Else
                                    myTexto = "Que contém a seguinte palavra no Assunto: " & strArray(myCounter)
                                End If

                                ' If the box is still empty, the paragraph gets a single leading
                                ' line break. Otherwise two line breaks separate it from the text
                                ' above.
                                If rtbDetalhe.Text = "" Then
                                    rtbDetalhe.Text = vbCrLf & myTexto
                                Else
                                    rtbDetalhe.Text = rtbDetalhe.Text & vbCrLf & vbCrLf & myTexto
                                End If
                                rtbDetalhe.Refresh()

                            End If

                            ' The TAG_ flags are compared with 1 through late binding on the
                            ' reader's object value. Any other value adds nothing.
                            If Reader("TAG_NPROC") = 1 Then
                                myCounter = myCounter + 1
                                ReDim Preserve strArray(myCounter)
                                ' Fixed labels such as "NºProcesso" also go into strArray, so the
                                ' highlighting loop makes the label bold too.
                                strArray(myCounter) = "NºProcesso"
                                If rtbDetalhe.Text = "" Then
                                    rtbDetalhe.Text = "Com a identificação no Assunto do " & strArray(myCounter)
                                Else
                                    rtbDetalhe.Text = rtbDetalhe.Text & vbCrLf & vbCrLf & "Com a identificação no Assunto do " & strArray(myCounter)
                                End If
                                rtbDetalhe.Refresh()
                            End If

                            If Reader("TAG_PROCTRIB") = 1 Then
                                myCounter = myCounter + 1
                                ReDim Preserve strArray(myCounter)
                                strArray(myCounter) = "NºProcesso em Tribunal"
                                If rtbDetalhe.Text = "" Then
                                    rtbDetalhe.Text = "Com a identificação no Assunto do " & strArray(myCounter)
                                Else
                                    rtbDetalhe.Text = rtbDetalhe.Text & vbCrLf & vbCrLf & "Com a identificação no Assunto do " & strArray(myCounter)
                                End If
                                rtbDetalhe.Refresh()
                            End If
                            ' The reserved-word column TAG_PIR_Proc_Contrato is read only when the
                            ' contract flag is 1. It is skipped when NULL.
                            If Reader("TAG_PROCNCONTRATO") = 1 Then
                                myCounter = myCounter + 1
                                ReDim Preserve strArray(myCounter)
                                strArray(myCounter) = "NºContrato do Processo"
                                If rtbDetalhe.Text = "" Then
                                    rtbDetalhe.Text = "Com a identificação no Assunto do " & strArray(myCounter)
                                Else
                                    rtbDetalhe.Text = rtbDetalhe.Text & vbCrLf & vbCrLf & "Com a identificação no Assunto do " & strArray(myCounter)
                                End If
                                rtbDetalhe.Refresh()

                                If Not IsDBNull(Reader("TAG_PIR_Proc_Contrato")) Then
                                    myCounter = myCounter + 1
                                    ReDim Preserve strArray(myCounter)
                                    strArray(myCounter) = Trim(Reader("TAG_PIR_Proc_Contrato"))
                                    If rtbDetalhe.Text = "" Then
                                        rtbDetalhe.Text = "Com a identificação Palavra Inicial Reservada : " & strArray(myCounter)
                                    Else
                                        rtbDetalhe.Text = rtbDetalhe.Text & vbCrLf & vbCrLf & "Com a identificação Palavra Inicial Reservada : " & strArray(myCounter)
                                    End If
                                    rtbDetalhe.Refresh()
                                End If

                            End If

                            If Reader("TAG_NPASTA") = 1 Then
                                myCounter = myCounter + 1
                                ReDim Preserve strArray(myCounter)
                                strArray(myCounter) = "NºPasta"
                                If rtbDetalhe.Text = "" Then
                                    rtbDetalhe.Text = "Com a identificação no Assunto do " & strArray(myCounter)
                                Else
                                    rtbDetalhe.Text = rtbDetalhe.Text & vbCrLf & vbCrLf & "Com a identificação no Assunto do " & strArray(myCounter)
                                End If
                                rtbDetalhe.Refresh()
                            End If
                            If Reader("TAG_PASTANINTERNO") = 1 Then
                                myCounter = myCounter + 1
                                ReDim Preserve strArray(myCounter)
                                strArray(myCounter) = "NºInterno da Pasta"
                                If rtbDetalhe.Text = "" Then
                                    rtbDetalhe.Text = "Com a identificação no Assunto do " & strArray(myCounter)
                                Else
                                    rtbDetalhe.Text = rtbDetalhe.Text & vbCrLf & vbCrLf & "Com a identificação no Assunto do " & strArray(myCounter)
                                End If
                                rtbDetalhe.Refresh()

                                ' The reserved word for the internal folder number follows the
                                ' same rule: it is read only under its own flag, and only when not
                                ' NULL.
                                If Not IsDBNull(Reader("TAG_PIR_PasNINTERNO")) Then
                                    myCounter = myCounter + 1
                                    ReDim Preserve strArray(myCounter)
                                    strArray(myCounter) = Trim(Reader("TAG_PIR_PasNINTERNO"))
                                    If rtbDetalhe.Text = "" Then
                                        rtbDetalhe.Text = "Com a identificação Palavra Inicial Reservada : " & strArray(myCounter)
                                    Else
                                        rtbDetalhe.Text = rtbDetalhe.Text & vbCrLf & vbCrLf & "Com a identificação Palavra Inicial Reservada : " & strArray(myCounter)
                                    End If
                                    rtbDetalhe.Refresh()
                                End If

                            End If
                            If Reader("TAG_PASTANCONTRATO") = 1 Then
                                myCounter = myCounter + 1
                                ReDim Preserve strArray(myCounter)
                                strArray(myCounter) = "NºContrato da Pasta"
                                If rtbDetalhe.Text = "" Then
                                    rtbDetalhe.Text = " Com a identificação no Assunto do " & strArray(myCounter)
                                Else
                                    rtbDetalhe.Text = rtbDetalhe.Text & vbCrLf & vbCrLf & "Com a identificação no Assunto do " & strArray(myCounter)
                                End If
                                rtbDetalhe.Refresh()

                                ' The same nesting applies to the reserved word for the folder
                                ' contract number.
                                If Not IsDBNull(Reader("TAG_PIR_PasContrato")) Then
                                    myCounter = myCounter + 1
                                    ReDim Preserve strArray(myCounter)
                                    strArray(myCounter) = Trim(Reader("TAG_PIR_PasContrato"))
                                    If rtbDetalhe.Text = "" Then
                                        rtbDetalhe.Text = "Com a identificação Palavra Inicial Reservada : " & strArray(myCounter)
                                    Else
                                        rtbDetalhe.Text = rtbDetalhe.Text & vbCrLf & vbCrLf & "Com a identificação Palavra Inicial Reservada : " & strArray(myCounter)
                                    End If
                                    rtbDetalhe.Refresh()
                                End If

                            End If

                            ' TAG_MSG is compared with the string "1", not the number 1. This
                            ' sentence is not added to strArray, so it stays unformatted.
                            If Reader("TAG_MSG") = "1" Then
                                If rtbDetalhe.Text = "" Then
                                    rtbDetalhe.Text = "Email gravado em formato *.msg"
                                Else
                                    rtbDetalhe.Text = rtbDetalhe.Text & vbCrLf & vbCrLf & "Email gravado em formato *.msg"
                                End If
                                rtbDetalhe.Refresh()
                            End If
                            ' The DBNull check comes first because comparing a NULL value with 1
                            ' would fail.
                            If Not IsDBNull(Reader("TAG_ITEMSENT")) Then
                                If Reader("TAG_ITEMSENT") = 1 Then
                                    If rtbDetalhe.Text = "" Then
                                        rtbDetalhe.Text = "Regra aplicada sobre Itens Enviados"
                                    Else
                                        rtbDetalhe.Text = rtbDetalhe.Text & vbCrLf & vbCrLf & "Regra aplicada sobre Itens Enviados"
                                    End If
                                    rtbDetalhe.Refresh()
                                End If
                            End If
                            ' The duration sentence depends only on TAG_ITEMSENTDURATION. It does
                            ' not check TAG_ITEMSENT.
                            If Not IsDBNull(Reader("TAG_ITEMSENTDURATION")) Then
                                If Reader("TAG_ITEMSENTDURATION") = 1 Then
                                    If rtbDetalhe.Text = "" Then
                                        rtbDetalhe.Text = "Utilizador(a) indicará o tempo dispendido no email"
                                    Else
                                        rtbDetalhe.Text = rtbDetalhe.Text & vbCrLf & vbCrLf & "Utilizador(a) indicará o tempo dispendido no email"
                                    End If
                                    rtbDetalhe.Refresh()
                                End If
                            End If
                            ' From here on, paragraphs are appended with two line breaks even when
                            ' the box is empty. A rule whose first set field is the sender e-mail
                            ' therefore starts with a blank line.
                            If Not IsDBNull(Reader("TAG_EMAILDE")) Then
                                If Trim(Reader("TAG_EMAILDE")) <> "" Then
                                    myCounter = myCounter + 1
                                    ReDim Preserve strArray(myCounter)
                                    strArray(myCounter) = Trim(Reader("TAG_EMAILDE"))
                                    rtbDetalhe.Text = rtbDetalhe.Text & vbCrLf & vbCrLf & "Email : " & strArray(myCounter)
                                End If

                            End If
                            If Not IsDBNull(Reader("TAG_EMAILDEDOMAIN")) Then
                                If Trim(Reader("TAG_EMAILDEDOMAIN")) <> "" Then
                                    myCounter = myCounter + 1
                                    ReDim Preserve strArray(myCounter)
                                    strArray(myCounter) = Trim(Reader("TAG_EMAILDEDOMAIN"))
                                    rtbDetalhe.Text = rtbDetalhe.Text & vbCrLf & vbCrLf & "Email de domínio : " & strArray(myCounter)
                                End If

                            End If

                            If Not IsDBNull(Reader("TAG_EMAILDEUSER")) Then
                                If Trim(Reader("TAG_EMAILDEUSER")) <> "" Then
                                    myCounter = myCounter + 1
                                    ReDim Preserve strArray(myCounter)
                                    strArray(myCounter) = Trim(Reader("TAG_EMAILDEUSER"))
                                    rtbDetalhe.Text = rtbDetalhe.Text & vbCrLf & vbCrLf & "Email do user : " & strArray(myCounter)
                                End If

                            End If

                            ' TAG_ITEMTYPE maps 1 to "De", 2 to "Para" and 3 to "Cc". Example: 2
                            ' gives "Recipiente : Para". Any other non-zero value still grows
                            ' strArray, but the new slot stays empty and nothing is written.
                            If Not IsDBNull(Reader("TAG_ITEMTYPE")) Then
                                If Reader("TAG_ITEMTYPE") <> 0 Then
                                    Dim xxType As Integer
                                    xxType = CInt(Reader("TAG_ITEMTYPE"))
                                    myCounter = myCounter + 1
                                    ReDim Preserve strArray(myCounter)
                                    Select Case xxType
                                        Case 1
                                            strArray(myCounter) = "De"
                                            rtbDetalhe.Text = rtbDetalhe.Text & vbCrLf & vbCrLf & "Recipiente : " & strArray(myCounter)
                                        Case 2
                                            strArray(myCounter) = "Para"
                                            rtbDetalhe.Text = rtbDetalhe.Text & vbCrLf & vbCrLf & "Recipiente : " & strArray(myCounter)
                                        Case 3
                                            strArray(myCounter) = "Cc"
                                            rtbDetalhe.Text = rtbDetalhe.Text & vbCrLf & vbCrLf & "Recipiente : " & strArray(myCounter)
                                    End Select
                                End If
                            End If

                            If Not IsDBNull(Reader("TAG_NOMECLIENTE")) Then
                                If Trim(Reader("TAG_NOMECLIENTE")) <> "" Then
                                    myCounter = myCounter + 1
                                    ReDim Preserve strArray(myCounter)
                                    strArray(myCounter) = Trim(Reader("TAG_NOMECLIENTE"))
                                    rtbDetalhe.Text = rtbDetalhe.Text & vbCrLf & vbCrLf & "Cliente/Parte Contrária :  " & strArray(myCounter)
                                End If

                            End If
                            If Not IsDBNull(Reader("TAG_NOMEPASTA")) Then
                                If Trim(Reader("TAG_NOMEPASTA")) <> "" Then
                                    myCounter = myCounter + 1
                                    ReDim Preserve strArray(myCounter)
                                    strArray(myCounter) = Trim(Reader("TAG_NOMEPASTA"))
                                    rtbDetalhe.Text = rtbDetalhe.Text & vbCrLf & vbCrLf & "Pasta : " & strArray(myCounter)
                                End If

                            End If

                            If Not IsDBNull(Reader("TAG_NOMEPROCESSO")) Then
                                If Trim(Reader("TAG_NOMEPROCESSO")) <> "" Then
                                    myCounter = myCounter + 1
                                    ReDim Preserve strArray(myCounter)
                                    strArray(myCounter) = Trim(Reader("TAG_NOMEPROCESSO"))
                                    If strArray(myCounter) <> "" Then
                                        rtbDetalhe.Text = rtbDetalhe.Text & vbCrLf & vbCrLf & "Processo :  " & strArray(myCounter)
                                        rtbDetalhe.Refresh()
                                    End If
                                End If

                            End If

                        'verificação de agendamento de diligência e pastas e dlv para enviadas
                        If Reader("TAG_CRIADILIGENCIA") = "1" Then
                            myCounter = myCounter + 1
                            ReDim Preserve strArray(myCounter)
                            strArray(myCounter) = "Cria diligência "
                            rtbDetalhe.Text = rtbDetalhe.Text & vbCrLf & vbCrLf & strArray(myCounter)
                        End If
                        ' When the rule is linked to a diligence, the text from TAG_QUALDILIGENCIA
                        ' is shown and highlighted.
                        If Reader("TAG_ASSOCIADILIGENCIA") = "1" Then
                            myCounter = myCounter + 1
                            ReDim Preserve strArray(myCounter)
                            strArray(myCounter) = Trim(Reader("TAG_QUALDILIGENCIA"))
                            If rtbDetalhe.Text = "" Then
                                rtbDetalhe.Text = "Associado a diligência : " & strArray(myCounter)
                            Else
                                rtbDetalhe.Text = rtbDetalhe.Text & vbCrLf & vbCrLf & "Associado a diligência : " & strArray(myCounter)
                            End If
                            rtbDetalhe.Refresh()
                        End If
                        ' Any non-NULL TAG_CLASSIFICA adds a sentence. The value 2 means sent
                        ' mail. Any other value, for example 1, is worded as received mail.
                        If Not IsDBNull(Reader("TAG_CLASSIFICA")) Then
                            myCounter = myCounter + 1
                            ReDim Preserve strArray(myCounter)
                            If Reader("TAG_CLASSIFICA") = 2 Then
                                strArray(myCounter) = "Mensagem registada como Correio Enviado"
                                rtbDetalhe.Text = rtbDetalhe.Text & vbCrLf & vbCrLf & strArray(myCounter)
                            Else
                                strArray(myCounter) = "Mensagem registada como Correio Recebido"
                                rtbDetalhe.Text = rtbDetalhe.Text & vbCrLf & vbCrLf & strArray(myCounter)
                            End If
                        End If

                        ' Both columns must be non-NULL and the folder name non-blank. The value
                        ' of TAG_PosCLASSIFICA is not used otherwise. The folder name goes on its
                        ' own line after the sentence.
                        If Not IsDBNull(Reader("TAG_PosCLASSIFICA")) And Not IsDBNull(Reader("TAG_PosFolderName")) Then
                            If Trim(Reader("TAG_PosFolderName")) <> "" Then
                                myCounter = myCounter + 1
                                ReDim Preserve strArray(myCounter)
                                strArray(myCounter) = Reader("TAG_PosFolderName")
                                rtbDetalhe.Text = rtbDetalhe.Text & vbCrLf & vbCrLf & "Após Classificação a mensagem é movida para a pasta : " & vbCrLf & strArray(myCounter)
                            End If
                        End If

                        End If

                        'colocar em negrito
                        myCharLen = 0
                        ' The total text length is taken once, after every paragraph is written,
                        ' and used as the end of each search range.
                        myCharLen = Len(rtbDetalhe.Text)

                        ' Each stored value is searched from the start of the text, with option 2
                        ' (whole word). Only the first match is selected and styled. Empty slots,
                        ' including slot 0, are skipped because Nothing equals "" in VB. When a
                        ' value is not found, Find leaves the previous selection in place, and
                        ' that selection is styled again.
                        For Each xVals In strArray
                            If xVals <> "" Then
                                rtbDetalhe.Find(xVals, 0, myCharLen, 2)
                                ' A new Font keeps the current family and size of the selection
                                ' and only adds bold.
                                rtbDetalhe.SelectionFont = New Font(rtbDetalhe.SelectionFont.FontFamily, rtbDetalhe.SelectionFont.Size, FontStyle.Bold)
                                rtbDetalhe.SelectionColor = Color.DarkBlue
                                rtbDetalhe.Refresh()
                            End If
                        Next

                    End If

                End If

            End If

        Catch ex As Exception
            ProcessError("ShowRegra WinForm_Rule", 0, ex.Message, ex.ToString, True, Trim(principal.GetLoginUtilizador))
            Exit Sub
        Finally
            xSQL.SqlCloseConnection()
            xSQL = Nothing
            mySQL = ""
            Reader = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Clicking the combo runs ShowRegra again, even when the selection has not changed.
    ''' </summary>
    Private Sub cmbRegras_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbRegras.MouseClick
        Call ShowRegra()
    End Sub

    ''' <summary>
    ''' This also fires when the selection is changed from code, so ShowRegra runs then as well.
    ''' </summary>
    Private Sub cmbRegras_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbRegras.SelectedIndexChanged
        Call ShowRegra()
    End Sub

    ''' <summary>
    ''' Only option 01 has this handler. Setting chkRegras_01.Checked to a new value in
    ''' CarregaDefinicoesRegras_User also raises it, so SetStateRegras runs during load too.
    ''' </summary>
    Private Sub chkRegras_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRegras_01.CheckedChanged
        SetStateRegras(chkRegras_01.Checked)
    End Sub

    ''' <summary>
    ''' Dispose closes the form and releases it, so it cannot be shown again.
    ''' </summary>
    Private Sub cmdCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Opens the rule editor without modal blocking, while this form stays open. The editor is not
    ''' pre-filled here.
    ''' </summary>
    Private Sub cmdCriaRule_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCriaRule.Click
        Dim myForm As New WinForm_CriaRules()
        myForm.Show()
    End Sub

    ''' <summary>
    ''' Applies the selected rule to mail. It resets the shared CounterEClassificados, calls
    ''' NewTrata_ReceberEmail_Folder with either no dates or a start and end date, and then reports
    ''' the count. The form is closed and disposed both after success and after a logged exception,
    ''' because Dispose is in Finally.
    ''' </summary>
    Private Sub cmdGoRegraCheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGoRegraCheck.Click

        Try

            Dim myIDRegra As Long
            Dim myDataInicio As String = ""
            Dim myDataFim As String = ""

            If cmbRegras.SelectedItem Is Nothing Then Exit Sub

            If ID_UTILIZADOR_CORRENTE = 0 Then
                MsgBox("O MilevexEmails está com dificuldades em identificar o Utilizador Corrente, por favor faça Login", 64)
                Exit Sub
            End If

            ' The button is disabled and the wait cursor set before the long call. DoEvents lets
            ' both changes show on screen before the UI thread gets busy.
            cmdGoRegraCheck.Enabled = False
            Cursor.Current = Cursors.WaitCursor
            System.Windows.Forms.Application.DoEvents()

            myIDRegra = 0
            myIDRegra = CLng(CType(cmbRegras.SelectedItem, ValueDescriptionPair).Value)

            CounterEClassificados = 0
            If myIDRegra > 0 Then

                ' The two CheckedChanged handlers at the end keep these boxes opposite, so after
                ' any change exactly one is checked. If neither were checked, nothing would run
                ' and a zero count would be reported.
                If chkDataTudo.Checked = True Then
                    ' Empty strings for both dates mean no date filter is given.
                    Call NewTrata_ReceberEmail_Folder(myIDRegra, 0, lblcontrol, False, "", "", "")
                ElseIf chkDataIntervalo.Checked = True Then

                    'validar datas
                    Dim myDia As Integer = 0
                    Dim myMes As Integer = 0
                    Dim myAno As Integer = 0
                    myDia = data1.Value.Day
                    myMes = data1.Value.Month
                    myAno = data1.Value.Year
                    ' Dates are passed as text: the year is padded to four digits and the month
                    ' and day to two, joined by hyphens. For example, month 3 becomes "03".
                    myDataInicio = Format(myAno, "0000") & "-" & Format(myMes, "00") & "-" & Format(myDia, "00")

                    myDia = 0
                    myMes = 0
                    myAno = 0
                    myDia = data2.Value.Day
                    myMes = data2.Value.Month
                    myAno = data2.Value.Year
                    myDataFim = Format(myAno, "0000") & "-" & Format(myMes, "00") & "-" & Format(myDia, "00")

                    ' The start comes from data1 and the end from data2. Only their date parts are
                    ' used.
                    Call NewTrata_ReceberEmail_Folder(myIDRegra, 0, lblcontrol, False, "", myDataInicio, myDataFim)
                End If
            End If

            cmdGoRegraCheck.Enabled = True

            Cursor.Current = Cursors.Default

            ' The count shown is this run's: CounterEClassificados is reset before it.
            If CounterEClassificados > 0 Then
                MsgBox("Processo de Aplicação de Regras, terminou, Foram Classificado(s) " & CounterEClassificados & " Emails", 64)
            Else
                MsgBox("Processo de Aplicação de Regras, terminou, Não existem Emails Classificados", 64)
            End If

            ' Close is followed by Dispose in Finally. Both run, and the form is gone afterwards
            ' either way.
            Me.Close()

        Catch ex As Exception
            ProcessError("cmdGoRegra_Click WinForm_Rule", 0, ex.Message, ex.ToString, True, Trim(principal.GetLoginUtilizador))
        Finally
            Me.Dispose()
        End Try

    End Sub

    Sub MoveItems()

    End Sub
    ''' <summary>
    ''' Deletes the selected rule, but only where it also belongs to the current user. The user id
    ''' in the WHERE clause means a rule id from another user deletes nothing. The combo is then
    ''' rebuilt and the description box cleared.
    ''' </summary>
    Private Sub cmdApagarRegra_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApagarRegra.Click
        Dim myIDRegra As Long
        Dim xSQL As MileVex.ValdeRia.cSQL = New MileVex.ValdeRia.cSQL

        'verificar se tem regra associada
        If cmbRegras.SelectedItem Is Nothing Then Exit Sub

        ' The id is read before the Try. A selected item that is not a ValueDescriptionPair would
        ' throw here, outside the handler's Catch.
        myIDRegra = CLng(CType(cmbRegras.SelectedItem, ValueDescriptionPair).Value)

        If myIDRegra = 0 Then
            Exit Sub
        End If

        '***************APAGA REGRA
        Try

            xSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

            ' Exit Sub inside the Try still runs Finally, which closes the connection.
            If ID_UTILIZADOR_CORRENTE = 0 Then
                MsgBox("O MilevexEmails está com dificuldades em identificar o Utilizador Corrente, por favor faça Login", 64)
                Exit Sub
            End If

            mySQL = "DELETE FROM REGRAS_MILEVEXEMAILS " & _
                "WHERE (ID_REGRAOUTLOOK=" & myIDRegra & ") AND (ID_UTILIZADOR=" & ID_UTILIZADOR_CORRENTE & ")"
            ' The delete's reader result is not used. Success is judged only by ErrorDescription.
            Call xSQL.JExecuteSQL(mySQL, True, False)
            If xSQL.ErrorDescription <> "" Then
                ProcessError("cmdApagar_Click WinForm_Rule", 0, xSQL.ErrorDescription, mySQL, True, Trim(principal.GetLoginUtilizador))
            End If
            ' The combo is rebuilt inside the Try, so the deleted rule disappears from the list as
            ' soon as the statement has run.
            CarregaRegras()

        Catch ex As Exception
            ProcessError("cmdApagar_Click WinForm_Rule", 0, ex.Message, ex.ToString, True, Trim(principal.GetLoginUtilizador))
        Finally
            xSQL.SqlCloseConnection()
            xSQL = Nothing
            mySQL = ""
        End Try

        'recarrega regras
        CarregaRegras()
        ' The description box is cleared because it would otherwise still describe the rule that
        ' was just deleted.
        rtbDetalhe.Text = ""

    End Sub

    ''' <summary>
    ''' Saves options 01 to 05 by deleting all of the user's rows in DEF_MILEVEXEMAILS, then
    ''' inserting five fresh ones. Each row holds 1 for checked and 0 for unchecked. The delete and
    ''' each insert run on separate connections, so a failure part-way leaves only the rows written
    ''' before it. The form closes whether or not saving succeeded.
    ''' </summary>
    Private Sub cmdRegraDef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRegraDef.Click

        Dim xSQL As MileVex.ValdeRia.cSQL = New MileVex.ValdeRia.cSQL
        Dim myRegra As Integer = 0
        Dim myValor As Integer = 0

        Try
            xSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

            'apagar regras anteriores
            Call xSQL.JExecuteSQL("delete from DEF_MILEVEXEMAILS WHERE (ID_UTILIZADOR=" & ID_UTILIZADOR_CORRENTE & ")", True, False)
            ' If the delete fails, the old rows stay in place. Nothing is inserted and the form
            ' closes. Exit Sub still passes through Finally, which closes this helper's
            ' connection.
            If xSQL.ErrorDescription <> "" Then
                ProcessError("cmdRegraDef_Click WinForm_Rule", 0, xSQL.ErrorDescription, "", True, Trim(principal.GetLoginUtilizador))
                Me.Close()
                Exit Sub
            End If

            'proceder à gravação
            If chkRegras_01.Checked Then
                ' The option number equals the checkbox suffix, and the value is 1 when checked.
                ' Example: with chkRegras_03 checked, the row written is (current user, 3, 1).
                myRegra = 1
                myValor = 1
                GravaDefinicoes_RegrasUser(myRegra, myValor)
            Else
                myRegra = 1
                myValor = 0
                GravaDefinicoes_RegrasUser(myRegra, myValor)
            End If
            If chkRegras_02.Checked Then
                myRegra = 2
                myValor = 1
                GravaDefinicoes_RegrasUser(myRegra, myValor)
            Else
                myRegra = 2
                myValor = 0
                GravaDefinicoes_RegrasUser(myRegra, myValor)
            End If
            If chkRegras_03.Checked Then
                myRegra = 3
                myValor = 1
                GravaDefinicoes_RegrasUser(myRegra, myValor)
            Else
                myRegra = 3
                myValor = 0
                GravaDefinicoes_RegrasUser(myRegra, myValor)
            End If
            If chkRegras_04.Checked Then
                myRegra = 4
                myValor = 1
                GravaDefinicoes_RegrasUser(myRegra, myValor)
            Else
                myRegra = 4
                myValor = 0
                GravaDefinicoes_RegrasUser(myRegra, myValor)
            End If
            If chkRegras_05.Checked Then
                myRegra = 5
                myValor = 1
                GravaDefinicoes_RegrasUser(myRegra, myValor)
            Else
                myRegra = 5
                myValor = 0
                GravaDefinicoes_RegrasUser(myRegra, myValor)
            End If

        Catch ex As Exception
            ProcessError("cmdRegraDef_Click WinForm_Rule", 0, ex.Message, ex.ToString, True, Trim(principal.GetLoginUtilizador))
        Finally
            xSQL.SqlCloseConnection()
            xSQL = Nothing
        End Try

        ' Close runs after Finally, so the form closes even when an exception was caught and
        ' logged above.
        Me.Close()


    End Sub
    ''' <summary>
    ''' Inserts one option row for the current user on its own connection. The function name holds
    ''' the result: it starts False and is set to True only when ErrorDescription is empty. An SQL
    ''' error also shows a message box. An exception is only logged, and the result stays False.
    ''' </summary>
    Private Function GravaDefinicoes_RegrasUser(ByVal myRegra As Integer, ByVal myValor As Integer) As Boolean

        Dim xSQL As MileVex.ValdeRia.cSQL = New MileVex.ValdeRia.cSQL
        GravaDefinicoes_RegrasUser = False

        Try
            xSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

            mySQL = ""
            'guardar
            mySQL = " INSERT INTO DEF_MILEVEXEMAILS(ID_UTILIZADOR,NR_REGRAJEMAILS,VALOR_REGRAJEMAILS) " & _
                " VALUES (" & ID_UTILIZADOR_CORRENTE & "," & myRegra & "," & myValor & ")"

            ' The statement is run only for its side effect. Success is judged only by
            ' ErrorDescription.
            xSQL.JExecuteSQL(mySQL, True, False)

            If xSQL.ErrorDescription <> "" Then
                ProcessError("GravaDefinicoes_RegrasUser WinForm_Rule", 0, xSQL.ErrorDescription, mySQL, True, "")
                MsgBox("Erro na gravação das definições gerais de regras", 64)
            Else
                GravaDefinicoes_RegrasUser = True
            End If

        Catch ex As Exception
            ProcessError("GravaDefinicoes_RegrasUser WinForm_Rule", 0, ex.Message, ex.ToString, True, Trim(principal.GetLoginUtilizador))
        Finally
            xSQL.SqlCloseConnection()
            xSQL = Nothing
            mySQL = ""
        End Try

    End Function

    ''' <summary>
    ''' Reads the current user's option rows and sets chkRegras_01 to _05 from them. Each row sets
    ''' only the box named by its option number, and only for values 0 or 1. Option numbers outside
    ''' 1–5 and other values are ignored. A missing option keeps the designer state. If an option
    ''' appears twice, the last row read wins.
    ''' </summary>
    Private Sub CarregaDefinicoesRegras_User()

        Dim xSQL As MileVex.ValdeRia.cSQL = New MileVex.ValdeRia.cSQL
        Dim Reader As SqlDataReader
        Dim myRegra As Integer = 0
        Dim myValor As Integer = 0

        Try

            mySQL = ""
            xSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

            'ler as definições do utilizador
            mySQL = "SELECT * from DEF_MILEVEXEMAILS WHERE (ID_UTILIZADOR=" & ID_UTILIZADOR_CORRENTE & ")"
            Reader = xSQL.JExecuteSQL(mySQL, True, False)

            If xSQL.ErrorDescription <> "" Then
                ProcessError("cmdRegraDef_Click WinForm_Rule", 0, xSQL.ErrorDescription, mySQL, True, "")
            Else

                If Not IsNothing(Reader) Then
                    Do While Reader.Read
                        ' Both columns go through CInt, so a NULL in either one fails the
                        ' conversion and ends the loop in the Catch.
                        myRegra = CInt(Reader("NR_REGRAJEMAILS"))
                        myValor = CInt(Reader("VALOR_REGRAJEMAILS"))

                        If myRegra = 1 And myValor = 1 Then
                            chkRegras_01.Checked = True
                        ElseIf myRegra = 1 And myValor = 0 Then
                            chkRegras_01.Checked = False
                        End If

                        If myRegra = 2 And myValor = 1 Then
                            chkRegras_02.Checked = True
                        ElseIf myRegra = 2 And myValor = 0 Then
                            chkRegras_02.Checked = False
                        End If

                        If myRegra = 3 And myValor = 1 Then
                            chkRegras_03.Checked = True
                        ElseIf myRegra = 3 And myValor = 0 Then
                            chkRegras_03.Checked = False
                        End If

                        If myRegra = 4 And myValor = 1 Then
                            chkRegras_04.Checked = True
                        ElseIf myRegra = 4 And myValor = 0 Then
                            chkRegras_04.Checked = False
                        End If

                        If myRegra = 5 And myValor = 1 Then
                            chkRegras_05.Checked = True
                        ElseIf myRegra = 5 And myValor = 0 Then
                            chkRegras_05.Checked = False
                        End If

                    Loop
                End If

            End If


            Return

        Catch ex As Exception
            ProcessError("CarregaDefinicoesRegras_User WinForm_Rule", 0, ex.Message, ex.ToString, True, Trim(principal.GetLoginUtilizador))
        Finally
            xSQL.SqlCloseConnection()
            xSQL = Nothing
            mySQL = ""
            Reader = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Opens the rule editor pre-filled with the selected rule. It stores the id in
    ''' Principal.myAuxIdRegraForEdit and calls SearchCriteriaForEdit before any myTag…2Edit value
    ''' is read. It then shows the editor and copies those values into its controls. Subject,
    ''' process or folder conditions end the method early. Otherwise it selects the sender,
    ''' recipient, client, folder and process entries on the second tab. Both ways dispose this
    ''' form.
    ''' </summary>
    Private Sub cmdCheckRegra_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCheckRegra.Click
        ' The editor instance is created before the selection check, so with nothing selected it
        ' is built but never shown.
        Dim myRegras As WinForm_CriaRules = New WinForm_CriaRules
        Dim myIDRegra As Long
        Dim ii As Integer

        Dim Reader As SqlDataReader
        Dim xSQL As MileVex.ValdeRia.cSQL = New MileVex.ValdeRia.cSQL
        Dim i As Long

        Dim FindFlag As Boolean
        Dim xIDCliente As Long

        Try

            If cmbRegras.SelectedItem Is Nothing Then Exit Sub

            ' This disables cmdGoRegraCheck, not cmdCheckRegra. It is re-enabled on both paths
            ' that finish filling the editor.
            cmdGoRegraCheck.Enabled = False
            Cursor.Current = Cursors.WaitCursor
            System.Windows.Forms.Application.DoEvents()

            Dim myFindtoTabPage2 As Boolean = False

            MileVex.ValdeRia.Principal.myAuxIdRegraForEdit = 0

            myIDRegra = 0
            myIDRegra = CLng(CType(cmbRegras.SelectedItem, ValueDescriptionPair).Value)

            If myIDRegra > 0 Then

                ' The id is stored before SearchCriteriaForEdit runs, and it stays set after this
                ' form is disposed.
                Principal.myAuxIdRegraForEdit = myIDRegra

                Call SearchCriteriaForEdit(myIDRegra)

                ' The editor is shown before its controls are filled. Its Load event fires on this
                ' first Show, so anything it sets up happens before the values below are written.
                myRegras.Show()

                'vai Pasta de Origem - Origem
                For ii = 1 To UBound(myFolders)
                    ' myFolders is scanned from index 1. The saved folder name is written into the
                    ' combo's edit text only when a folder with that exact name exists.
                    If myFolders(ii).folder_name = myTagFolderName2Edit Then
                        myRegras.cmbPastaOutlook.SelectedText = myTagFolderName2Edit
                        Exit For
                    End If
                Next

                'escolhe Classificação de Itens Enviados
                If myTagItemSent2Edit = 1 Then
                    ' The duration box is considered only when the sent-items flag is 1.
                    myRegras.chkExitRule.Checked = True
                    If myTagItemSentDuration2Edit = 1 Then
                        myRegras.chkExitDuracao.Checked = True
                    End If
                End If

                'Classificação
                If myTagClassifica2Edit = 1 Then
                    ' Classification 1 selects the first entry and 2 the second. Any other value
                    ' leaves the editor's default.
                    myRegras.cmbClassifica.SelectedIndex = 0
                ElseIf myTagClassifica2Edit = 2 Then
                    myRegras.cmbClassifica.SelectedIndex = 1
                End If
                myRegras.cmbClassifica.Refresh()

                'Associar à diligência
                If myTagCriaDiligencia2Edit = 1 Then
                    myRegras.chkCriarDiligencia.Checked = True
                End If
                If myTagAssociaDiligencia2Edit = 1 Then
                    myRegras.chkDiligenciaAssociar.Checked = True
                    myRegras.txtDiligencia.Text = myTagQualDiligencia2Edit
                End If

                'identificação - Assunto de Regras
                myRegras.txtNomeRegraAssunto.Text = myTagNomeRegra2Edit

                myRegras.cmdClassificar.Enabled = True

                'Criar Condições
                If myTagAssuntoRule2Edit <> "" Then
                    ' A subject condition sets myFindtoTabPage2, which later sends the method down
                    ' the early-return path.
                    myRegras.chkTagAssunto.Checked = True
                    myRegras.txtAddPalavra.Visible = True
                    myRegras.txtAddPalavra.Text = myTagAssuntoRule2Edit
                    myFindtoTabPage2 = True
                End If

                'vai a nProc
                If myTagNProc2Edit <> 0 Or myTagProcTrib2Edit <> 0 Or myTagProcNContrato2Edit <> 0 Then
                    ' The process group is ticked when any of its three flags is non-zero. Each
                    ' sub-box is ticked only when its own flag is exactly 1. Example: NProc 0 and
                    ' ProcTrib 1 tick the group and the court-number box only.
                    myRegras.chkTagProcesso.Checked = True
                    If myTagNProc2Edit = 1 Then
                        myRegras.chkNProcesso.Checked = True
                        myFindtoTabPage2 = True
                    End If
                    If myTagProcTrib2Edit = 1 Then
                        myRegras.chkProcTribunal.Checked = True
                        myFindtoTabPage2 = True
                    End If
                    If myTagProcNContrato2Edit = 1 Then
                        myRegras.chkProcNContrato.Checked = True
                        ' The reserved word is filled only when non-empty, so the text box
                        ' otherwise keeps its default.
                        If myTagPIRPNCont <> "" Then
                            myRegras.txtPIR_ProcContrato.Text = myTagPIRPNCont
                        End If
                        myFindtoTabPage2 = True
                    End If
                End If
                'vai a nPas
                If myTagNPasta2Edit <> 0 Or myTagPasNInterno2Edit <> 0 Or myTagPasNContrato2Edit <> 0 Then
                    ' The folder group follows the same rule as the process group: any non-zero
                    ' flag ticks it, and each sub-box needs exactly 1.
                    myRegras.chkTagPasta.Checked = True
                    If myTagNPasta2Edit = 1 Then
                        myRegras.chkNPasta.Checked = True
                        myFindtoTabPage2 = True
                    End If
                    If myTagPasNInterno2Edit = 1 Then
                        myRegras.chkNPastaInterno.Checked = True
                        If myTagPIRPasNInt <> "" Then
                            myRegras.txtPIR_PasNInterno.Text = myTagPIRPasNInt
                        End If
                        myFindtoTabPage2 = True
                    End If
                    If myTagPasNContrato2Edit = 1 Then
                        myRegras.chkPastaNContrato.Checked = True
                        If myTagPIRPasNCont <> "" Then
                            myRegras.txtPIR_PasContrato.Text = myTagPIRPasNCont
                        End If
                        myFindtoTabPage2 = True
                    End If
                End If

                ''Post Classificação
                If myDestFolder <> "" Then
                    ' A non-empty destination folder enables the move-after-classification combo.
                    ' The matching myFolders index and the folder name are then written into it.
                    myRegras.chkPosClass.Checked = True
                    myRegras.cmbPastaOutlookPos.Enabled = True
                    'Preenchimento de Pasta de Destino em MOVE
                    For ii = 1 To UBound(myFolders)
                        If myFolders(ii).folder_name = myDestFolder Then
                            myRegras.cmbPastaOutlookPos.SelectedItem = ii
                            myRegras.cmbPastaOutlookPos.SelectedText = myDestFolder
                            myRegras.cmbPastaOutlookPos.Refresh()
                            Exit For
                        End If
                    Next
                Else
                    ' With no destination folder, the move option is unticked and its combo
                    ' disabled.
                    myRegras.chkPosClass.Checked = False
                    myRegras.cmbPastaOutlookPos.Enabled = False
                End If

                'ver se Tab-2 (Condições de Regras) para posterior apresentação
                If myFindtoTabPage2 = True Then
                    ' This early return skips the e-mail and client conditions, and closes this
                    ' form as the full path below does.
                    myRegras.BringToFront()
                    ' The button is re-enabled before Dispose, so the same state is restored as at
                    ' the end of the full path.
                    cmdGoRegraCheck.Enabled = True
                    Cursor.Current = Cursors.Default
                    Me.Dispose()
                    Exit Sub
                End If

                ''Criar Condições-2
                If myTagEmailDe2Edit <> "" Or myTagEmailDeDomain2Edit <> "" Or myTagEmailDeUser2Edit <> "" Then
                    ' This branch runs only when no subject, process or folder condition was
                    ' found. It switches the editor to its second tab.
                    myRegras.Tab.SelectedIndex = 1
                    'Tab2 - ii)deve procurar: TAG_EMAILDE; TAG_EMAILDEDOMAIN
                    If myTagEmailDe2Edit <> "" Then
                        myRegras.chkEmail1.Checked = True
                        myRegras.txtEnderecoRule.Text = myTagEmailDe2Edit
                    End If
                    If myTagEmailDeDomain2Edit <> "" Then
                        myRegras.chkEmail2.Checked = True
                        ' Any "@" is removed before display. Example: "@dominio" becomes
                        ' "dominio".
                        myRegras.txtEnderecoDomain.Text = Replace(myTagEmailDeDomain2Edit, "@", "")
                    End If
                    If myTagEmailDeUser2Edit <> "" Then
                        myRegras.chkEmail3.Checked = True
                        myRegras.txtEnderecoUser.Text = myTagEmailDeUser2Edit
                    End If
                    'recipiente associado
                    If myTagItemType2Edit = 2 Then
                        ' Recipient type 2 selects index 1 and type 3 selects index 2. Every other
                        ' value, including 1, selects index 0.
                        myRegras.cmbRecipienteType.SelectedIndex = 1
                    ElseIf myTagItemType2Edit = 3 Then
                        myRegras.cmbRecipienteType.SelectedIndex = 2
                    Else
                        myRegras.cmbRecipienteType.SelectedIndex = 0
                    End If

                    '*************************************************************
                    'CARREGAR COMBOS COM VALOR A ENCONTRADO
                    '*************************************************************

                    '*************************************************************
                    'a)Procurar Cliente
                    mySQL = ""
                    FindFlag = False
                    xIDCliente = 0
                    ' The client lookup reuses the xSQL helper created at the start. This is its
                    ' only query in the method.
                    xSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                    'ver se cliente é uma empresa
                    mySQL = "select id_parent " & _
                        "from clientes " & _
                        "where id_cliente=" & myTagIdCliente2Edit
                    Reader = xSQL.JExecuteSQL(mySQL, True, False)

                    If xSQL.ErrorDescription = "" Then
                        If Not IsNothing(Reader) Then
                            ' When the client id has no row, nothing is read and FindFlag stays
                            ' False.
                            If Reader.Read() Then
                            ' An id_parent of 0 means the client is used directly. Any other value
                            ' is the parent's id, and FindFlag sends both ids to the combos below.
                            If Reader("id_parent") = 0 Then
                                FindFlag = False
                            Else
                                FindFlag = True
                                xIDCliente = CLng(Reader("id_parent"))
                            End If
                            End If
                        End If

                    End If
                    ' The connection is closed right after the lookup. xSQL is then set to
                    ' Nothing, so the Catch only closes it when the failure came earlier.
                    xSQL.SqlCloseConnection()
                    xSQL = Nothing
                    mySQL = ""
                    Reader = Nothing

                    '*************************************************************

                    If FindFlag Then
                        'Preencher Combo de Clientes-Alias;
                        For i = 0 To myRegras.cmbClientesRule.Items.Count - 1
                            ' Items are compared through their late-bound VALUE. The first match
                            ' is selected and the loop stops. Example: client 40 with parent 7
                            ' selects 7 here and 40 in cmbPCsRule, so Cli_ItemSelected ends as 40
                            ' when both are found.
                            If myRegras.cmbClientesRule.Items(i).VALUE = xIDCliente Then
                                myRegras.cmbClientesRule.SelectedIndex = i
                                myRegras.cmbClientesRule.Refresh()
                                Cli_ItemSelected = xIDCliente
                                Exit For
                            End If
                        Next

                        'Preencher Combo de PCs 
                        For i = 0 To myRegras.cmbPCsRule.Items.Count - 1
                            If myRegras.cmbPCsRule.Items(i).VALUE = myTagIdCliente2Edit Then
                                myRegras.cmbPCsRule.SelectedIndex = i
                                myRegras.cmbPCsRule.Refresh()
                                Cli_ItemSelected = myTagIdCliente2Edit
                                Exit For
                            End If
                        Next

                    Else
                        'Preencher Combo de Clientes-Alias;
                        For i = 0 To myRegras.cmbClientesRule.Items.Count - 1
                            ' Without a parent, only the clients combo is searched, for the
                            ' client's own id.
                            If myRegras.cmbClientesRule.Items(i).VALUE = myTagIdCliente2Edit Then
                                myRegras.cmbClientesRule.SelectedIndex = i
                                myRegras.cmbClientesRule.Refresh()
                                Cli_ItemSelected = myTagIdCliente2Edit
                                Exit For
                            End If
                        Next
                    End If


                    'TAB2-b)Preencher Combo de Pastas 
                    For i = 0 To myRegras.cmbPastasRule.Items.Count - 1
                        ' Pas_ItemSelected is set only when the folder id is found in the combo.
                        ' Otherwise it keeps its earlier value.
                        If myRegras.cmbPastasRule.Items(i).VALUE = myTagIdPasta2Edit Then
                            myRegras.cmbPastasRule.SelectedIndex = i
                            myRegras.cmbPastasRule.Refresh()
                            Pas_ItemSelected = myTagIdPasta2Edit
                            Exit For
                        End If
                    Next

                    ''TAB2-Preencher Combo de Processos 
                    If myTagIdProc2Edit > 0 Then
                        ' The process is looked up only for a positive id. No shared selection
                        ' variable is set for it.
                        For i = 0 To myRegras.cmbProcessosRule.Items.Count - 1
                            If myRegras.cmbProcessosRule.Items(i).VALUE = myTagIdProc2Edit Then
                                myRegras.cmbProcessosRule.SelectedIndex = i
                                myRegras.cmbProcessosRule.Refresh()
                                Exit For
                            End If
                        Next
                    End If

                End If

            End If


            '******************************

            myRegras.BringToFront()
            ' This runs for both ends of the rule check: after the second-tab fill, and when the
            ' selected id is 0 and the editor is never shown.
            cmdGoRegraCheck.Enabled = True
            Cursor.Current = Cursors.Default
            System.Windows.Forms.Application.DoEvents()
            ' DoEvents first lets the editor repaint in front. Then this form is released, while
            ' the editor, shown separately, stays open.
            Me.Dispose()


        Catch ex As Exception
            ProcessError("cmdCheckRegra_Click WinForm_Rule", 0, ex.Message, ex.ToString, True, Trim(principal.GetLoginUtilizador))
            ' On an exception this form is not disposed and cmdGoRegraCheck stays disabled. Only
            ' the connection, if still held, is closed.
            If Not IsNothing(xSQL) Then xSQL.SqlCloseConnection()
        End Try

    End Sub

    Private Sub chkDataIntervalo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDataIntervalo.CheckedChanged
        ' Checking one box unchecks the other, whose handler then sets this box to True again.
        ' Because it is already True, no further event fires and the pair settles with exactly one
        ' box checked.
        If chkDataIntervalo.Checked Then
            chkDataTudo.Checked = False
        Else
            chkDataTudo.Checked = True
        End If
    End Sub

    Private Sub chkDataTudo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDataTudo.CheckedChanged
        ' This mirrors chkDataIntervalo's handler. Unchecking "all dates" checks the date-range
        ' box, so the apply button always has one mode to use.
        If chkDataTudo.Checked Then
            chkDataIntervalo.Checked = False
        Else
            chkDataIntervalo.Checked = True
        End If
    End Sub
End Class
