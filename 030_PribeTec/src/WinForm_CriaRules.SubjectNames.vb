' Checks whether an email subject names a contact, and links the emails of one conversation to a
' client and folder in the emailsimport table. LeNomeAssunto and LeFirstLastNomeAssunto split the
' match text and the subject into space-separated words. Each first looks for the first match word
' in the subject, then counts later subject words that match other words, and returns True only
' when the count reaches two. OnlyOneName compares every subject word with a single word and runs
' the update on the first exact match. The refresh button empties the rule combo boxes and refills
' two of them for the user chosen in CMBADV.
Imports MileVex
Imports MileVex.ValdeRia

Partial Public Class WinForm_CriaRules
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the client id, folder id and conversation id that OnlyOneName takes as separate
    ''' parameters, plus a name.
    ''' </summary>
    Public Structure EDadosRotina
        Public myIdCliente As Long
        Public myIdPasta As Long
        Public myNome As String
        Public myConversationId As String
    End Structure

    ''' <summary>
    ''' Returns True only if the subject holds the first word of myWordsToMatch and, in a later
    ''' subject word, at least one more match word. For example, "Ana Silva" against "Processo Ana
    ''' Silva" gives True: "Ana" sets the count to 1 and "Silva" raises it to 2. Against "Processo
    ''' Ana" the count stays at 1, so the result is False.
    ''' </summary>
    Private Function LeNomeAssunto(ByVal myWordsToMatch As String, ByVal myAuxAssunto As String) As Boolean
        Dim myIndex As Long, myIndex2 As Long
        Dim mySpace As Long
        LeNomeAssunto = False

        'Ler apenas um nome e procurar se existe (Função para Pesquisar via Contacto, por Cliente ou Por Processos)

        Dim myArr() As String = myWordsToMatch.Split(" ")
        Dim myArrAssunto() As String = myAuxAssunto.Split(" ")
        Dim myFirstNameFind As String
        Dim myInspecionaLetras As String
        Dim myNumNomesIguais As Integer = 0
        Dim bExit As Boolean = False

        Try
            For myIndex = 0 To UBound(myArrAssunto)
                ' Only subject words of three or more characters that start with an upper-case
                ' letter are compared, and "Dra." is excluded. The slash stripping below runs
                ' after this test, so a word that starts with "/" is never compared.
                If Len(myArrAssunto(myIndex)) >= 3 And myArrAssunto(myIndex) <> "Dra." Then
                    If Char.IsUpper(Mid$(myArrAssunto(myIndex), 1, 1)) Then
                        For myIndex2 = 0 To UBound(myArr)
                            ' Slashes are removed in place inside the array, so the cleaned word
                            ' is what the later subject passes see.
                            If InStr(myArrAssunto(myIndex), "/", CompareMethod.Text) > 0 Then
                                myArrAssunto(myIndex) = Trim(Replace(myArrAssunto(myIndex), "/", ""))
                            End If
                            If InStr(myArrAssunto(myIndex), "//", CompareMethod.Text) > 0 Then
                                myArrAssunto(myIndex) = Trim(Replace(myArrAssunto(myIndex), "//", ""))
                            End If

                            ' Until the first match word has been found, this is the only
                            ' comparison made. Once bExit is True it stays True, so the first-name
                            ' test never runs again. Every later subject word then goes straight
                            ' to the Select Case comparison. Exit For leaves only the inner loop.
                            If UCase(myArrAssunto(myIndex)) = UCase(myArr(0)) And bExit = False Then
                                LeNomeAssunto = True
                                bExit = True
                                myNumNomesIguais = myNumNomesIguais + 1
                                Exit For
                            Else
                                ' A subject word that is not the first name, and is not the last
                                ' word, moves the scan to the next subject word. On the last
                                ' subject word, the GoTo returns False and skips the count check
                                ' below.
                                If myIndex < UBound(myArrAssunto) And bExit = False Then Exit For
                                If bExit = False Then GoTo eSair_LeAssunto
                            End If
                            'Comparar
                            Select Case myArr(myIndex2)
                                ' Connective words and company suffixes in the match text are
                                ' never counted.
                                Case "das", "dos", "Ldª.", "Ldª", "S.A."
                                    'Nada
                                Case Else
                                    If Len(myArr(myIndex2)) >= 3 Then
                                        mySpace = 0
                                        Dim myFirstNameFind2 As String
                                        Dim bFirst As Boolean
                                        ' Every match word except the first gets a leading space.
                                        ' Every subject word after index 0 gets one too. So those
                                        ' match words are found only at the start of a subject
                                        ' word. Because of the prefix match, " Silva" also matches
                                        ' " Silvano".
                                        If myIndex2 = 0 Then
                                            myFirstNameFind = myArr(myIndex2)
                                            bFirst = False
                                        Else
                                            myFirstNameFind = " " & myArr(myIndex2)
                                            bFirst = True
                                        End If
                                        If myIndex > 0 Then
                                            myFirstNameFind2 = ""
                                            myFirstNameFind2 = " " & myArrAssunto(myIndex)
                                        Else
                                            myFirstNameFind2 = myArrAssunto(myIndex)
                                        End If

                                        ' InStr with CompareMethod.Text ignores case. The
                                        ' upper-case test on the found character keeps only
                                        ' matches that begin a word. For example, the first match
                                        ' word "Ana" is found in " Mariana" at position 6, but "a"
                                        ' is lower case, so it is not counted.
                                        mySpace = InStr(myFirstNameFind2, myFirstNameFind, CompareMethod.Text)
                                        If mySpace > 0 Then
                                            myInspecionaLetras = ""
                                            If bFirst Then
                                                myInspecionaLetras = Mid$(myFirstNameFind2, mySpace + 1)
                                            Else
                                                myInspecionaLetras = Mid$(myFirstNameFind2, mySpace)
                                            End If
                                            myInspecionaLetras = Mid$(myInspecionaLetras, 1, 1)
                                            If Char.IsUpper(myInspecionaLetras) Then
                                                LeNomeAssunto = True
                                                myNumNomesIguais = myNumNomesIguais + 1
                                                Exit For
                                            Else
                                                LeNomeAssunto = False
                                                If myIndex2 = UBound(myArr) Then Exit For
                                            End If
                                        End If
                                    End If
                            End Select
                        Next
                    End If
                End If
                ' On the last subject word the result is reset from the count. This overrides any
                ' True or False set earlier, so a single match is never enough.
                If myIndex = UBound(myArrAssunto) Then
                    If myNumNomesIguais > 1 Then
                        LeNomeAssunto = True
                    Else
                        LeNomeAssunto = False
                    End If
                End If
            Next
        Catch ex As Exception
            ' Any exception is logged, and the function returns whatever value it held at that
            ' point.
            Call ValdeRiaLog.M_Log.ProcessError("VerificaTagAssunto", 0, ex.Message, ex.ToString, True, Trim(ValdeRia.Principal.GetLoginUtilizador))
        End Try

eSair_LeAssunto:
    End Function
    ''' <summary>
    ''' Works like LeNomeAssunto, but only the first and the last words of myWordsToMatch are
    ''' compared. A one-word match text returns False at once. For example, "Ana Maria Silva"
    ''' against the subject "Ana Silva" gives True, but against "Ana Maria" it gives False, because
    ''' "Maria" is a middle word and is never checked.
    ''' </summary>
    Private Function LeFirstLastNomeAssunto(ByVal myWordsToMatch As String, ByVal myAuxAssunto As String) As Boolean
        Dim myIndex As Long, myIndex2 As Long
        Dim mySpace As Long

        Dim myArr() As String = myWordsToMatch.Split(" ")
        Dim myArrAssunto() As String = myAuxAssunto.Split(" ")
        Dim myFirstNameFind As String
        Dim myInspecionaLetras As String
        Dim myNumNomesIguais As Integer
        Dim bExit As Boolean

        Try
            LeFirstLastNomeAssunto = False
            myNumNomesIguais = 0
            bExit = False

            If myArr.Length = 1 Then GoTo eSair_LeAssunto

            Dim nNumElementos As Integer = myArr.Count
            Dim myFirstName As String = myArr(0)
            Dim myLastName As String = myArr(nNumElementos - 1)

            For myIndex = 0 To UBound(myArrAssunto)
                ' Here slashes are removed before the length and capital-letter test, so "/Ana"
                ' becomes "Ana" and still qualifies.
                If InStr(myArrAssunto(myIndex), "/", CompareMethod.Text) > 0 Then
                    myArrAssunto(myIndex) = Trim(Replace(myArrAssunto(myIndex), "/", ""))
                End If
                If InStr(myArrAssunto(myIndex), "//", CompareMethod.Text) > 0 Then
                    myArrAssunto(myIndex) = Trim(Replace(myArrAssunto(myIndex), "//", ""))
                End If

                If Len(myArrAssunto(myIndex)) >= 3 And myArrAssunto(myIndex) <> "Dra." Then

                    If Char.IsUpper(Mid$(myArrAssunto(myIndex), 1, 1)) Then
                        'Verificar o PrimeiroNome e o ÚltimoNome em Assunto
                        'Comparar o primeiro nome
                        For myIndex2 = 0 To UBound(myArr)
                            ' Middle match words skip the whole body. The connective filter below
                            ' still applies to the last word, so a last word such as "S.A." never
                            ' adds to the count.
                            If myIndex2 = 0 Or myIndex2 = nNumElementos - 1 Then
                                'Verificar se tem um Apelido - Pode ser X ou X X X (nome próprio, Apelidos) em Assunto
                                If UCase(myArrAssunto(myIndex)) = UCase(myArr(0)) And bExit = False Then
                                    LeFirstLastNomeAssunto = True
                                    bExit = True
                                    myNumNomesIguais = myNumNomesIguais + 1
                                    Exit For
                                Else
                                    If myIndex < UBound(myArrAssunto) And bExit = False Then Exit For
                                    If bExit = False Then GoTo eSair_LeAssunto
                                End If
                                'Comparar
                                Select Case myArr(myIndex2)
                                    Case "das", "dos", "Ldª.", "Ldª", "S.A."
                                        'Nada
                                    Case Else
                                        If Len(myArr(myIndex2)) >= 3 Then
                                            mySpace = 0
                                            Dim myFirstNameFind2 As String
                                            Dim bFirst As Boolean
                                            If myIndex2 = 0 Then
                                                myFirstNameFind = myArr(myIndex2)
                                                bFirst = False
                                            Else
                                                myFirstNameFind = " " & myArr(myIndex2)
                                                bFirst = True
                                            End If
                                            If myIndex > 0 Then
                                                myFirstNameFind2 = ""
                                                myFirstNameFind2 = " " & myArrAssunto(myIndex)
                                            Else
                                                myFirstNameFind2 = myArrAssunto(myIndex)
                                            End If

                                            mySpace = InStr(myFirstNameFind2, myFirstNameFind, CompareMethod.Text)
                                            If mySpace > 0 Then
                                                myInspecionaLetras = ""
                                                If bFirst Then
                                                    myInspecionaLetras = Mid$(myFirstNameFind2, mySpace + 1)
                                                Else
                                                    myInspecionaLetras = Mid$(myFirstNameFind2, mySpace)
                                                End If
                                                myInspecionaLetras = Mid$(myInspecionaLetras, 1, 1)
                                                If Char.IsUpper(myInspecionaLetras) Then
                                                    LeFirstLastNomeAssunto = True
                                                    myNumNomesIguais = myNumNomesIguais + 1
                                                    Exit For
                                                Else
                                                    LeFirstLastNomeAssunto = False
                                                    If myIndex2 = UBound(myArr) Then Exit For
                                                End If
                                            End If
                                        End If
                                End Select
                            End If
                        Next
                    End If
                End If
                If myIndex = UBound(myArrAssunto) Then
                    If myNumNomesIguais > 1 Then
                        LeFirstLastNomeAssunto = True
                    Else
                        LeFirstLastNomeAssunto = False
                    End If
                End If
            Next
        Catch ex As Exception
            Call ValdeRiaLog.M_Log.ProcessError("VerificaTagAssunto", 0, ex.Message, ex.ToString, True, Trim(ValdeRia.Principal.GetLoginUtilizador))
        End Try

eSair_LeAssunto:
    End Function
    ''' <summary>
    ''' Sets id_cliente and id_pasta on every emailsimport row of the conversation when any subject
    ''' word of three or more characters equals myWordsToMatch, ignoring case. Subject words contain
    ''' no spaces, so a match text with a space never matches.
    ''' </summary>
    Private Sub OnlyOneName(ByVal myWordsToMatch As String, ByVal myAuxAssunto As String, ByVal myIdCliente As Long, ByVal myIdPasta As Long, ByVal myConversationId As String)
        Dim cSQL As New ValdeRia.cSQL
        Dim mySQL As String

        'Ler apenas um nome e procurar se existe (Função para Pesquisar via Contacto, por Cliente ou Por Processos)
        Dim myArrAssunto() As String = myAuxAssunto.Split(" ")
        Try
            For myIndex As Integer = 0 To UBound(myArrAssunto)
                If InStr(myArrAssunto(myIndex), "/", CompareMethod.Text) > 0 Then
                    myArrAssunto(myIndex) = Trim(Replace(myArrAssunto(myIndex), "/", ""))
                End If
                If InStr(myArrAssunto(myIndex), "//", CompareMethod.Text) > 0 Then
                    myArrAssunto(myIndex) = Trim(Replace(myArrAssunto(myIndex), "//", ""))
                End If

                If Len(myArrAssunto(myIndex)) >= 3 Then
                    If UCase(myArrAssunto(myIndex)) = UCase(myWordsToMatch) Then
                        cSQL.SetSQLServer(Principal.PP.DataSource, Principal.PP.Database, Principal.PP.UserName, Principal.PP.Password, Principal.PP.IntegratedSecurity)
                        ' The ids are Long values and are concatenated as numbers. The
                        ' conversation id is trimmed, and its single quotes are doubled so it
                        ' stays inside the SQL string literal.
                        mySQL = "update emailsimport set id_cliente=" & myIdCliente & ", id_pasta=" & myIdPasta & " where conversationid='" & Replace(Trim(myConversationId), "'", "''") & "'"
                        cSQL.JExecuteSQL(mySQL, True, False)
                        ' If the update reports an error, the loop keeps going, and the next
                        ' matching word retries the same update. Exceptions are logged.
                        If cSQL.ErrorDescription = "" Then
                            cSQL.SqlCloseConnection()
                            Exit Sub
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            Call ValdeRiaLog.M_Log.ProcessError("WinForm_CriaRules_OnlyOneName", 0, ex.Message, ex.ToString, True, Trim(ValdeRia.Principal.GetLoginUtilizador))
        End Try
    End Sub
    ''' <summary>
    ''' Empties the four rule combo boxes but refills only the client and PC lists. Both use the
    ''' user in CMBADV and the sort index in CMBQuem. cmdPesquisar is only ever enabled here.
    ''' </summary>
    Private Sub BTNAtualizar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTNAtualizar.Click
        Try
            cmbClientesRule.Items.Clear()
            cmbClientesRule.SelectedIndex = -1
            cmbClientesRule.Text = String.Empty
            cmbClientesRule.Refresh()
            cmbPCsRule.Items.Clear()
            cmbPCsRule.SelectedIndex = -1
            cmbPCsRule.Text = String.Empty
            cmbPCsRule.Refresh()
            cmbPastasRule.Items.Clear()
            cmbPastasRule.SelectedIndex = -1
            cmbPastasRule.Text = String.Empty
            cmbPastasRule.Refresh()
            cmbProcessosRule.Items.Clear()
            cmbProcessosRule.Refresh()
            cmbProcessosRule.Text = String.Empty
            cmbProcessosRule.Refresh()

            ' If nothing is selected in CMBADV, Items(-1) throws. The exception is caught below,
            ' and the combos are left empty.
            Dim myIdUtilizador As Long = CMBADV.Items(CMBADV.SelectedIndex).value
            Dim myOrderBy As Integer = CMBQuem.SelectedIndex

            If Principal.Fill_cmbClientes(cmbClientesRule, 0, 0, 1, eIncluiHistoricRule, myIdUtilizador, myOrderBy) Then
                If cmbClientesRule.Items.Count >= 1 Then
                    cmbClientesRule.Enabled = True
                    cmbOrderCliRule.Enabled = True
                    ' Each order combo is set to its second entry whenever its list has at least
                    ' one item.
                    cmbOrderCliRule.SelectedIndex = 1
                    cmdPesquisar.Enabled = True
                Else
                    cmbClientesRule.Enabled = False
                    cmbOrderCliRule.Enabled = False
                End If
            End If
            If Principal.Fill_cmbClientes(cmbPCsRule, 0, 1, 1, eIncluiHistoricRule, myIdUtilizador, myOrderBy) Then
                If cmbPCsRule.Items.Count >= 1 Then
                    cmbPCsRule.Enabled = True
                    cmbOrderPCsRule.Enabled = True
                    cmbOrderPCsRule.SelectedIndex = 1
                    cmdPesquisar.Enabled = True
                Else
                    cmbPCsRule.Enabled = False
                    cmbOrderPCsRule.Enabled = False
                End If
            End If
        Catch ex As Exception
            Call ValdeRiaLog.M_Log.ProcessError("WinForm_CriaRules_BTNAtualizar_Click ", 0, ex.Message, ex.ToString, True, Trim(ValdeRia.Principal.GetLoginUtilizador))
        End Try
    End Sub

End Class
