' Files an email under a Pasta and either a Tarefa or a Processo with its Acto, using the ids
' chosen on the form. The click handler reads the four selected ids, asks the user to confirm, and
' resolves or creates the DET row the email will point to. It then inserts the email, its checked
' attachments and optionally calls SaveMessageAsMsg, writing a log line at each of three steps.
' When eGetEmail2ClassificarArray is True, the same DET resolution runs once per marked entry of
' myEmail2Classify in GoClassificaArray instead. Both paths share form-level state (the
' *_ItemSelected ids, the my*Choice descriptions, myItem) and clear it and close the form in their
' Finally blocks.
Imports MileVex.ValdeRia
Imports MileVex.ValdeRiaLog
Imports System.Data.SqlClient

Partial Public Class WinForm_ClassificarEmail
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Single-email path, also the entry point for the batch path. If a Tarefa id is set, only its
    ''' description is fetched. Otherwise the Processo description is fetched, plus the Acto
    ''' description when an Acto is set.
    ''' </summary>
    Private Sub cmdClassificar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClassificar.Click
        Dim mySql As cSQL
        mySql = New cSQL
        ' Both ids stay 0 until the DET is resolved and the email row is inserted, so the step 1
        ' log line always shows 0 for them.
        Dim eDET As Long 'Detalhe/Tarefa p/classificar o Email
        Dim eIdEmail As Long 'Email Novo
        ' Passed unchanged as the last argument of InsereEmail.
        Dim eTarefaCorreioEnviado As Long ' 1- Correio Enviado; 0-Email Recebido
        eTarefaCorreioEnviado = 0
        Dim eTescrita As String
        Dim eCriterio As String

        Dim nIdPasta As Long
        Dim nIdTarefa As Long
        Dim nIdProcesso As Long
        Dim nIdActo As Long
        ' The selections are copied once into locals, and every later branch tests these copies.
        ' The only exception is the CriarACTO call, which reads Proc_ItemSelected again.
        nIdPasta = Pas_ItemSelected
        nIdTarefa = Tar_ItemSelected
        nIdProcesso = Proc_ItemSelected
        nIdActo = Act_ItemSelected

        Dim eSQL As String
        Dim Str_Assunto As String = ""

        Str_Assunto = Trim(Me.txtAssunto.Text)
        ' Mid keeps at most the first 250 characters, so a 300-character subject becomes 250. This
        ' trimmed subject is what CriarTAREFA, CriarACTO and InsereEmail receive.
        Str_Assunto = Mid(Str_Assunto, 1, 250)


        ' JGetDescFromID is called with the table, the DES column, the key column and the selected
        ' id. The Pasta description is fetched whatever branch follows.
        myPastaChoice = JGetDescFromID("PASTAS", "DES", "ID_PASTA", nIdPasta)

        If (nIdTarefa > 0) Then
            eCriterio = ""
            eCriterio = JGetDescFromID("DET", "DES", "ID_DET", nIdTarefa)
            ' The Tarefa's DES text is passed through Cifrar with False and then trimmed, and the
            ' result is what the confirmation prompt shows.
            myTarefaChoice = Trim(Cifrar(eCriterio, False))

        ElseIf nIdProcesso > 0 Then
            myProcChoice = JGetDescFromID("[PROC]", "DES", "ID_PROC", nIdProcesso)


            ' An Acto description is only fetched inside the Processo branch, so an Acto id
            ' without a Processo id is never described.
            If (nIdActo > 0) Then
                eCriterio = ""
                eCriterio = JGetDescFromID("DET", "DES", "ID_DET", nIdActo)
                myActoChoice = Trim(Cifrar(eCriterio, False))
            End If

        End If

        ' The log layout follows nIdProcesso: zero gives the Tarefa fields, anything else gives
        ' the Proc/Acto fields. This line uses myItem.Subject, while step 2 uses the trimmed
        ' subject.
        If nIdProcesso = 0 Then
            eTescrita = "[ID_EMAIL]" & eIdEmail & "[EMAIL_DES]" & myItem.Subject & " [ID_PASTA]" & nIdPasta & " [PASTA_DES]" & myPastaChoice & " [ID_TAREFA]" & nIdTarefa & " [TAREFA_DES]" & myTarefaChoice & " [ID_DET]" & eDET
        Else
            eTescrita = "[ID_EMAIL]" & eIdEmail & "[EMAIL_DES]" & myItem.Subject & " [ID_PASTA]" & nIdPasta & " [PASTA_DES]" & myPastaChoice & " [ID_PROC]" & nIdProcesso & " [PROC_DES]" & myProcChoice & " [ID_ACTO]" & nIdActo & " [ACTO_DES]" & myActoChoice & " [ID_DET]" & eDET
        End If
        ' ProcessError is used here as a progress log, with error number 0 and the step label as
        ' its title.
        M_Log.ProcessError("Classificacao-Email (Passo 1/3):", 0, eTescrita, "", True, Trim(GetLoginUtilizador))


        'STATUS =0 ' EMAIL RECEBIDO COM COM REGISTO DE ENVIADO EM R_CEMAIL
        'STATUS =1' EMAIL ENVIADO /nr de CIENCIA =0 ' EMAIL RECEBIDO COM REGISTO DE ENVIADO EM R_CEMAIL
        'STATUS =1' EMAIL ENVIADO /nr de CIENCIA =1 ' EMAIL RECEBIDO VISTO DE ENVIADO EM R_CEMAIL
        '' STATUS =2' EMAIL ENVIADO para CORREIO ELECTRÓNICO
        If chkCorreioEnviado.Checked = True Then
            eTarefaCorreioEnviado = 1 ' Tarefa-Correio Enviado
        End If

        Try
            ' The wait cursor is set and DoEvents is run so the form repaints before the modal
            ' prompts and the database work.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            System.Windows.Forms.Application.DoEvents()


            If nIdProcesso = 0 Then
                If nIdTarefa = 0 Then
                    ' With no Tarefa selected, the subject is shown as the Tarefa name, because
                    ' CriarTAREFA below is given that same subject.
                    myTarefaChoice = Str_Assunto
                End If

                ' The singular and plural prompts differ only in wording. Any answer but Yes jumps
                ' to Trap_Cancelar_Classificacao, whose Exit Sub still runs the Finally block, so
                ' cancelling also clears the form and closes it.
                If eGetEmail2ClassificarArray = False Then
                    ' CONTROLAR O LEITOR DE MSG CASO SEJA DO OUTLOOK ou outros. 
                    Select Case MsgBox("Confirma a classificação da mensagem para: " & vbNewLine & myClienteChoice & vbNewLine & "Pasta: " & myPastaChoice & vbNewLine & "Tarefa: " & myTarefaChoice, MsgBoxStyle.YesNo)
                        Case MsgBoxResult.Yes
                        Case Else
                            GoTo Trap_Cancelar_Classificacao
                    End Select
                Else
                    ' CONTROLAR O LEITOR DE MSG CASO SEJA DO OUTLOOK ou outros. 
                    Select Case MsgBox("Confirma a classificação das mensagens para: " & vbNewLine & myClienteChoice & vbNewLine & "Pasta: " & myPastaChoice & vbNewLine & "Tarefa: " & myTarefaChoice, MsgBoxStyle.YesNo)
                        Case MsgBoxResult.Yes
                        Case Else
                            GoTo Trap_Cancelar_Classificacao
                    End Select
                End If

            Else
                If nIdActo = 0 Then
                    ' With no Acto selected, the subject is shown as the Acto name, because
                    ' CriarACTO below receives that same subject.
                    myActoChoice = Str_Assunto
                End If

                If eGetEmail2ClassificarArray = False Then
                    ' CONTROLAR O LEITOR DE MSG CASO SEJA DO OUTLOOK ou outros.
                    Select Case MsgBox("Confirma a classificação da mensagem para: " & vbNewLine & myClienteChoice & vbNewLine & "Pasta: " & myPastaChoice & vbNewLine & "Processo: " & myProcChoice & vbNewLine & "Acto Processual: " & myActoChoice, MsgBoxStyle.YesNo)
                        Case MsgBoxResult.Yes
                        Case Else
                            GoTo Trap_Cancelar_Classificacao
                    End Select
                Else
                    ' CONTROLAR O LEITOR DE MSG CASO SEJA DO OUTLOOK ou outros.
                    Select Case MsgBox("Confirma a classificação das mensagens para: " & vbNewLine & myClienteChoice & vbNewLine & "Pasta: " & myPastaChoice & vbNewLine & "Processo: " & myProcChoice & vbNewLine & "Acto Processual: " & myActoChoice, MsgBoxStyle.YesNo)
                        Case MsgBoxResult.Yes
                        Case Else
                            GoTo Trap_Cancelar_Classificacao
                    End Select
                End If
            End If
            Dim eDataTarefa As Date
            ' The batch path does all its own work. After it returns, the Exit Sub below runs this
            ' method's Finally as well, so the reset and Close happen a second time.
            If eGetEmail2ClassificarArray = True Then
                GoClassificaArray()
            Else
                ' The selection controls are disabled so the choices can't change while the rows
                ' are written.
                cmbClientes.Enabled = False
                cmbPastas.Enabled = False
                cmbTarefas.Enabled = False
                butFindTarefas.Enabled = False
                cmbProcessos.Enabled = False
                cmbActos.Enabled = False
                ButFindActos.Enabled = False
                CheckBox1.Enabled = False


                ' SelectedIndex 1 dates the new Tarefa/Acto with myItem's received time, going
                ' through ToString and back to Date. Any other index uses Now.
                If Me.cmbData.SelectedIndex = 1 Then
                    eDataTarefa = myItem.receivedTime.ToString
                Else
                    eDataTarefa = Now()
                End If

                ' Resolution of the DET id: no Tarefa and no Processo creates a Tarefa under the
                ' Pasta; a Tarefa without a Processo reuses it; any Processo goes to the Acto
                ' branch below. If CriarTAREFA returns 0 or less, the jump lands in the Acto
                ' branch with nIdProcesso = 0, so neither test holds and eDET stays 0.
                If nIdTarefa = 0 And nIdProcesso = 0 Then
                    ' QUANDO NÃO c/ TAREFA ASSOC A UMA PASTA
                    If CriarTAREFA(Str_Assunto, nIdPasta, eDataTarefa) > 0 Then
                        ' Det_NewTarefa is read only after CriarTAREFA has returned a positive
                        ' value.
                        eDET = Det_NewTarefa
                    Else
                        ' Após criar a tarefa sem tarefa TARFEA CRIADA Qd não c/ tarefa ASSOCCADAS a 1 PROCESSO
                        GoTo Trap_VerificarTres_eDET
                    End If
                ElseIf nIdTarefa > 0 And nIdProcesso = 0 Then
                    ' QUANDO JÁ EXISTE TAREFA ASSOCIADA À PASTA 


                    eDET = nIdTarefa

                Else
Trap_VerificarTres_eDET:
                    If nIdActo = 0 And nIdProcesso > 0 Then
                        ' QUANDO NÃO EXISTE ACTO ASSOCIADO A 1 PROCESSO 
                        If CriarACTO(Str_Assunto, CLng(Proc_ItemSelected), eDataTarefa) > 0 Then
                            eDET = Det_NewActo
                        End If
                    ElseIf nIdActo > 0 And nIdProcesso > 0 Then
                        ' QUANDO JÁ EXISTE ACTO ASSOCIADO AO PROCESSO 
                        eDET = nIdActo
                    End If
                End If

                ' No DET id means nothing is inserted. This Exit Sub is inside the Try, so Finally
                ' still clears and closes the form, and no message is shown.
                If eDET = 0 Then
                    Exit Sub
                End If


                Dim eSender As String = ""
                eSender = myItem.SenderEmailAddress

                ' A sender address containing /CN= is an X.500-style distinguished name rather
                ' than an SMTP address, so it is replaced by GetSenderSMTPAddress(myItem).
                If InStr(eSender, "/CN=", CompareMethod.Text) > 0 Then
                    eSender = GetSenderSMTPAddress(myItem)
                End If

                'GRAVAR O EMAIL NA TABELA [EMAILS]
                eIdEmail = 0
                ' InsereEmail returns the new email id, and 0 means the insert failed.
                eIdEmail = InsereEmail(myDataEmail, myItem.SenderName, Str_Assunto, eSender, myItem.Body, eDET, eTarefaCorreioEnviado)

                ' After this reset and Close, execution carries on. With eIdEmail at 0, the
                ' attachment, logging and verification blocks below are all skipped by their
                ' eIdEmail > 0 guards.
                If eIdEmail = 0 Then
                    MsgBox("Ocorreu um erro a mensagem não foi Classsificada.Por favor, tente novamente!", MsgBoxStyle.Information)

                    nIdPasta = 0
                    nIdTarefa = 0
                    nIdProcesso = 0
                    nIdActo = 0

                    txtDe.Text = ""
                    txtAssunto.Text = ""
                    myClienteChoice = ""
                    myPastaChoice = ""
                    myProcChoice = ""
                    myActoChoice = ""
                    myTarefaChoice = ""

                    cmbFicheiros.Items.Clear()
                    cmbClientes.Items.Clear()
                    cmbPastas.Items.Clear()
                    cmbTarefas.Items.Clear()
                    cmbProcessos.Items.Clear()
                    cmbActos.Items.Clear()

                    Me.Close()
                    Application.DoEvents()
                End If

                ' The date is rebuilt as a yyyy-MM-dd string and converted back to Date, which
                ' drops the time part. For example, a message received at 17:45 becomes midnight
                ' of that same day.
                Dim eDataEnvio As Date
                If Me.cmbData.SelectedIndex = 1 Then
                    eDataEnvio = myItem.ReceivedTime.ToString
                    Dim eAno As Long = 0
                    Dim eMes As Integer = 0
                    Dim eDia As Integer = 0
                    eAno = eDataEnvio.Year
                    eMes = eDataEnvio.Month
                    eDia = eDataEnvio.Day

                    eDataEnvio = Format(eAno, "0000") & "-" & Format(eMes, "00") & "-" & Format(eDia, "00")

                Else
                    eDataEnvio = Format(Now().Year, "0000") & "-" & Format(Now().Month, "00") & "-" & Format(Now().Day, "00")

                End If

                ' Attachments are written only when the email row exists, at least one file is
                ' checked, and myItem has attachments. Each checked entry's text is passed as the
                ' attachment name, with the send date as a string.
                If eIdEmail > 0 And Me.cmbFicheiros.CheckedItems.Count > 0 Then
                    If myItem.Attachments.Count > 0 Then
                        'GRAVAR OS ANEXOS NA TABELA [R_EMAILS_ANEXOS]
                        Dim i As Integer = 0
                        For i = 0 To Me.cmbFicheiros.Items.Count - 1
                            If Me.cmbFicheiros.GetItemChecked(i) = True Then
                                Call InsereEmail_Attachs(eIdEmail, eDET, myItem, eDataEnvio.ToString, Me.cmbFicheiros.Items(i).ToString)
                            Else
                                'NÃO GRAVA O ANEXO.
                            End If
                        Next
                    End If
                End If

                ' Step 2 logs the final ids and descriptions. The read-back that follows checks
                ' that the stored email points at eDET.
                If eIdEmail > 0 Then

                    eTescrita = ""
                    If nIdProcesso = 0 Then
                        eTescrita = "[ID_EMAIL]" & eIdEmail & "[EMAIL_DES]" & Str_Assunto & " [ID_PASTA]" & nIdPasta & " [PASTA_DES]" & myPastaChoice & " [ID_TAREFA]" & nIdTarefa & " [TAREFA_DES]" & myTarefaChoice & " [ID_DET]" & eDET
                    Else
                        eTescrita = "[ID_EMAIL]" & eIdEmail & "[EMAIL_DES]" & Str_Assunto & " [ID_PASTA]" & nIdPasta & " [PASTA_DES]" & myPastaChoice & " [ID_PROC]" & nIdProcesso & " [PROC_DES]" & myProcChoice & " [ID_ACTO]" & nIdActo & " [ACTO_DES]" & myActoChoice & " [ID_DET]" & eDET
                    End If

                    M_Log.ProcessError("Classificacao-Email (Passo 2/3):", 0, eTescrita, "", True, Trim(GetLoginUtilizador))


                    Dim dr As SqlDataReader
                    ' The connection is set up here, just before the read-back query.
                    Call mySql.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

                    ' Reads back the ID_DET stored for the new email so step 3 can log SUCESSO
                    ' when it equals eDET, or INCORRECTO otherwise.
                    eSQL = "SELECT ID_DET FROM EMAILS WHERE ID_EMAIL=" & eIdEmail
                    dr = mySql.JExecuteSQL(eSQL, True, False)

                    ' A non-empty ErrorDescription marks a failed query, which is logged together
                    ' with the SQL text, and step 3 is then skipped.
                    If mySql.ErrorDescription <> "" Then
                        M_Log.ProcessError("cmdClassificar_Click WinForm_ClassificaEmail", 0, mySql.ErrorDescription, eSQL, True, Trim(GetLoginUtilizador))
                    ElseIf IsNothing(dr) = False Then
                        ' eCriterio is a String and eDET is a Long, so the comparison below relies
                        ' on VB's implicit conversion between them.
                        dr.Read()
                        If dr.HasRows = True Then
                            eCriterio = ""
                            eTescrita = ""
                            eCriterio = dr("ID_DET")
                            If eCriterio = eDET Then
                                eTescrita = "SUCESSO [ID_EMAIL]" & eIdEmail & " [ID_DET]" & eDET
                            Else
                                eTescrita = "INCORRECTO [ID_EMAIL]" & eIdEmail & " [ID_DET]" & eDET
                            End If
                            mySql.SqlCloseConnection()

                            M_Log.ProcessError("Classificacao-Email (Passo 3/3):", 0, eTescrita, "", True, Trim(GetLoginUtilizador))

                        End If
                    End If

                    '' GRAVAR O EMAIL NA PASTA RAIZ PARA O CLIENTE.MSG
                    If eIdEmail > 0 Then
                        If Me.CheckBox1.Checked = True Then
                            ' Called only when CheckBox1 is checked, and it receives the email id,
                            ' the DET id and the date-only send date as text.
                            Call SaveMessageAsMsg(eIdEmail, eDET, eDataEnvio.ToString)
                        End If
                    End If

                    MsgBox("Mensagem Classificada com Sucesso", MsgBoxStyle.Information)

                    ' Releases the Outlook item's COM reference, but only on the success path (an item
                    ' that is no COM object, as the stand-in Outlook's, has none to release).
                    If System.Runtime.InteropServices.Marshal.IsComObject(myItem) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(myItem)
                End If
            End If

            ' On success the Finally block still runs, so the form is cleared and closed after the
            ' success message.
            Exit Sub

Trap_Cancelar_Classificacao:
            Exit Sub

        Catch ex As Exception
            ' The Catch removes any rows keyed by the current eIdEmail from r_demail, r_cemail,
            ' emails and DET, in that order. It then logs the exception and closes the form.
            Cursor.Current = Cursors.Default
            Application.DoEvents()

            MsgBox("Ocorreu um erro a mensagem não foi Classsificada.Por favor, tente novamente!", MsgBoxStyle.Information)

            mySql.JExecuteSQL("delete from r_demail where id_email=" & eIdEmail, True, False)
            mySql.JExecuteSQL("delete from r_cemail where id_email=" & eIdEmail, True, False)
            mySql.JExecuteSQL("delete from emails where id_email=" & eIdEmail, True, False)
            mySql.JExecuteSQL("delete from DET where id_email=" & eIdEmail, True, False)


            M_Log.ProcessError("cmdClassificar_Click WinForm_ClassificarEmail", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))

            nIdPasta = 0
            nIdTarefa = 0
            nIdProcesso = 0
            nIdActo = 0

            txtDe.Text = ""
            txtAssunto.Text = ""
            myClienteChoice = ""
            myPastaChoice = ""
            myProcChoice = ""
            myActoChoice = ""
            myTarefaChoice = ""

            cmbFicheiros.Items.Clear()
            cmbClientes.Items.Clear()
            cmbPastas.Items.Clear()
            cmbTarefas.Items.Clear()
            cmbProcessos.Items.Clear()
            cmbActos.Items.Clear()
            Me.Close()
            Application.DoEvents()

        Finally
            ' Runs on every way out: success, cancel, eDET = 0 and exception alike, so one click
            ' on Classificar always ends with the form closed.
            Cursor.Current = Cursors.Default
            Application.DoEvents()


            nIdPasta = 0
            nIdTarefa = 0
            nIdProcesso = 0
            nIdActo = 0

            txtDe.Text = ""
            txtAssunto.Text = ""
            myClienteChoice = ""
            myPastaChoice = ""
            myProcChoice = ""
            myActoChoice = ""
            myTarefaChoice = ""

            cmbFicheiros.Items.Clear()
            cmbClientes.Items.Clear()
            cmbPastas.Items.Clear()
            cmbTarefas.Items.Clear()
            cmbProcessos.Items.Clear()
            cmbActos.Items.Clear()
            Me.Close()
            Application.DoEvents()

        End Try
    End Sub


    ''' <summary>
    ''' Batch counterpart of the single path, reached only from cmdClassificar_Click after
    ''' confirmation. Each marked entry gets its own DET resolution, so with no Tarefa or Acto
    ''' selected every email creates its own from its own subject, while a selected one is shared by
    ''' all entries. No attachments, step logs or SMTP sender lookup happen here.
    ''' </summary>
    Private Sub GoClassificaArray()
        Dim mySql As cSQL
        mySql = New cSQL

        Dim eDET As Long 'Detalhe/Tarefa p/classificar o Email
        Dim eIdEmail As Long 'Email Novo
        Dim eTarefaCorreioEnviado As Long ' 1- Correio Enviado; 0-Email Recebido
        eTarefaCorreioEnviado = 0
        If chkCorreioEnviado.Checked = True Then eTarefaCorreioEnviado = 1

        Dim nIdPasta As Long
        Dim nIdTarefa As Long
        Dim nIdProcesso As Long
        Dim nIdActo As Long
        nIdPasta = Pas_ItemSelected
        nIdTarefa = Tar_ItemSelected
        nIdProcesso = Proc_ItemSelected
        nIdActo = Act_ItemSelected

        cmbClientes.Enabled = False
        cmbPastas.Enabled = False
        cmbTarefas.Enabled = False
        butFindTarefas.Enabled = False
        cmbProcessos.Enabled = False
        cmbActos.Enabled = False
        ButFindActos.Enabled = False
        CheckBox1.Enabled = False

        Try
            Dim myUBoundEmails As Integer
            ' The loop starts at index 1, so element 0 is never processed. With a UBound of 3,
            ' entries 1, 2 and 3 are visited.
            myUBoundEmails = UBound(myEmail2Classify)

            Dim eDataTarefa As Date
            Dim I As Integer = 1
            While I <= myUBoundEmails

                If myEmail2Classify(I).myGetEmail2Classificar = True Then
                    ' Resetting eDET per entry makes the eDET = 0 check below reflect only this
                    ' entry.
                    eDET = 0
                    eIdEmail = 0

                    ' Same date rule as the single path, but it uses this entry's ReceivedTime.
                    If Me.cmbData.SelectedIndex = 1 Then
                        eDataTarefa = myEmail2Classify(I).ReceivedTime
                    Else
                        eDataTarefa = Now()
                    End If

                    ' The DET resolution matches the single path's rules, including the jump to
                    ' the Acto branch when CriarTAREFA fails.
                    If nIdTarefa = 0 And nIdProcesso = 0 Then
                        ' QUANDO NÃO c/ TAREFA ASSOC A UMA PASTA
                        If CriarTAREFA(myEmail2Classify(I).mySubject, nIdPasta, eDataTarefa) > 0 Then
                            eDET = Det_NewTarefa
                        Else
                            ' Após criar a tarefa sem tarefa TARFEA CRIADA Qd não c/ tarefa ASSOCCADAS a 1 PROCESSO
                            GoTo Trap_VerificarTres_eDET
                        End If
                    ElseIf nIdTarefa > 0 And nIdProcesso = 0 Then
                        ' QUANDO JÁ EXISTE TAREFA ASSOCIADA À PASTA 
                        eDET = nIdTarefa
                    Else
Trap_VerificarTres_eDET:
                        If nIdActo = 0 And nIdProcesso > 0 Then
                            ' QUANDO NÃO EXISTE ACTO ASSOCIADO A 1 PROCESSO 
                            If CriarACTO(myEmail2Classify(I).mySubject, nIdProcesso, eDataTarefa) > 0 Then
                                eDET = Det_NewActo
                            End If
                        ElseIf nIdActo > 0 And nIdProcesso > 0 Then
                            ' QUANDO JÁ EXISTE ACTO ASSOCIADO AO PROCESSO 
                            eDET = nIdActo
                        End If
                    End If

                    ' Leaving here stops the loop. Entries already stored stay stored, later
                    ' entries are skipped, no message is shown, and Finally closes the form.
                    If eDET = 0 Then
                        Exit Sub
                    End If

                    eIdEmail = 0
                    ' The entry's sender address is stored as given, without the /CN= check done
                    ' in the single path.
                    eIdEmail = InsereEmail(myEmail2Classify(I).myDataEmail, myEmail2Classify(I).mySenderName, myEmail2Classify(I).mySubject, myEmail2Classify(I).SenderEmailAddress, myEmail2Classify(I).myBody, eDET, eTarefaCorreioEnviado)

                    ' The loop stops here, with no success message.
                    If eIdEmail = 0 Then
                        MsgBox("Ocorreu um erro, Por favor, tente novamente!", MsgBoxStyle.Information)

                        nIdPasta = 0
                        nIdTarefa = 0
                        nIdProcesso = 0
                        nIdActo = 0

                        txtDe.Text = ""
                        txtAssunto.Text = ""
                        myClienteChoice = ""
                        myPastaChoice = ""
                        myProcChoice = ""
                        myActoChoice = ""
                        myTarefaChoice = ""

                        cmbFicheiros.Items.Clear()
                        cmbClientes.Items.Clear()
                        cmbPastas.Items.Clear()
                        cmbTarefas.Items.Clear()
                        cmbProcessos.Items.Clear()
                        cmbActos.Items.Clear()

                        Me.Close()
                        Application.DoEvents()
                        Exit Sub
                    End If


                    '' GRAVAR O EMAIL NA PASTA RAIZ PARA O CLIENTE.MSG
                    If eIdEmail > 0 Then
                        If Me.CheckBox1.Checked = True Then
                            ' Receives the entry's subject, its mySentOn value and the Tarefa/Acto
                            ' date chosen above.
                            Call SaveMessageAsMsg_Array(eIdEmail, eDET, myEmail2Classify(I).mySubject, myEmail2Classify(I).mySentOn, eDataTarefa)
                        End If
                    End If


                End If


                I = I + 1
            End While

            ' This message appears whenever the loop finishes, even if no entry was marked.
            MsgBox("Mensagens Classificadas com Sucesso", MsgBoxStyle.Information)
            Me.Close()
            Exit Sub
        Catch ex As Exception
            Cursor.Current = Cursors.Default
            Application.DoEvents()

            MsgBox("Ocorreu um erro. Por favor, tente novamente!", MsgBoxStyle.Information)

            ' eIdEmail is reset for each entry, so only the rows of the entry being processed when
            ' the exception was raised are removed. Rows stored for earlier entries are kept.
            mySql.JExecuteSQL("delete from r_demail where id_email=" & eIdEmail, True, False)
            mySql.JExecuteSQL("delete from r_cemail where id_email=" & eIdEmail, True, False)
            mySql.JExecuteSQL("delete from emails where id_email=" & eIdEmail, True, False)
            mySql.JExecuteSQL("delete from DET where id_email=" & eIdEmail, True, False)

            M_Log.ProcessError("WinForm_ClassificarEmail_cmdClassificar_Click ", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))

            nIdPasta = 0
            nIdTarefa = 0
            nIdProcesso = 0
            nIdActo = 0

            txtDe.Text = ""
            txtAssunto.Text = ""
            myClienteChoice = ""
            myPastaChoice = ""
            myProcChoice = ""
            myActoChoice = ""
            myTarefaChoice = ""

            cmbFicheiros.Items.Clear()
            cmbClientes.Items.Clear()
            cmbPastas.Items.Clear()
            cmbTarefas.Items.Clear()
            cmbProcessos.Items.Clear()
            cmbActos.Items.Clear()
            Me.Close()
            Application.DoEvents()
        Finally
            ' As in the click handler, the Finally block clears the shared state and closes the
            ' form on every exit.
            Cursor.Current = Cursors.Default
            Application.DoEvents()


            nIdPasta = 0
            nIdTarefa = 0
            nIdProcesso = 0
            nIdActo = 0

            txtDe.Text = ""
            txtAssunto.Text = ""
            myClienteChoice = ""
            myPastaChoice = ""
            myProcChoice = ""
            myActoChoice = ""
            myTarefaChoice = ""

            cmbFicheiros.Items.Clear()
            cmbClientes.Items.Clear()
            cmbPastas.Items.Clear()
            cmbTarefas.Items.Clear()
            cmbProcessos.Items.Clear()
            cmbActos.Items.Clear()
            Me.Close()
            Application.DoEvents()
        End Try
    End Sub


    ''' <summary>
    ''' The search dialog returns a key whose text before the first "-" is trimmed and matched
    ''' against cmbTarefas' entries. For example, "123 - Texto" selects the entry found for "123".
    ''' </summary>
    Private Sub butFindTarefas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butFindTarefas.Click
        Dim ofrmFind As New frmFind
        Try
            Dim oKey As String = ofrmFind.Go_frmMELRAVEXFind("Tarefas «Desc  (Executada; Iniciada; Avisar; Executar)»", cmbTarefas, 0)
            ' An empty key leaves the current selection unchanged. A key without "-" makes the Mid
            ' length -1, which raises an exception that the Catch shows.
            If Trim(oKey) <> "" Then
                cmbTarefas.SelectedIndex = get_IdxFromCmbtxt(cmbTarefas, Trim(Mid$(oKey, 1, InStr(oKey, "-", CompareMethod.Text) - 1)))
            End If
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "Atenção")
        Finally
            ' The dialog reference is dropped whether or not a key was chosen.
            ofrmFind = Nothing
        End Try
    End Sub

End Class
