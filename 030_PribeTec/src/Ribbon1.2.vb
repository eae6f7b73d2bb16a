Imports Selnefen.MileVex
Imports System.Data.SqlClient
Imports Outlook = Microsoft.Office.Interop.Outlook

Public Class Ribbon1

    Private Sub Ribbon1_Load(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonUIEventArgs)

        ' Both start at their not-logged-in values, so if the user lookup or the privilege query
        ' throws, this method never sets Login_OK.
        Dim user As Integer = 0
        Dim tem_privilegio As Boolean = False
        Try
            'Se já existe utilizador de login
            user = JEmails.Principal.ID_UTILIZADOR_CORRENTE
            ' Privilege 13 is only queried for a positive id. A negative id skips the query and
            ' keeps tem_privilegio False, so it is later logged with the no-access message; for
            ' example, user = -1 gives "... user (-1)".
            If user > 0 Then


                'Verificar se o utilizador tem privilégio de Acesso ao módulo, 
                ' - Privilégio 13 
                tem_privilegio = JEmails.Principal.TemPrivilegio(user, 13)

                'Se o utilizador tem privilégio
                If tem_privilegio Then
                    ' This method only ever sets Login_OK to True and never clears it, so a flag
                    ' that is already True stays True when the check fails.
                    JEmails.Principal.Login_OK = True
                End If
            End If

            'Se não existe utilizador de login ou não tem privilégio de acesso
            If user = 0 Or tem_privilegio = False Then
                'erro
                If user = 0 Then
                    ' ProcessError is called with the method name, 0, a message and a detail
                    ' string. Every handler below uses the same form, passing ex.ToString as the
                    ' detail for exceptions.
                    ValdeRiaLog.M_Log.ProcessError("Ribbon1_Load", 0, "Utilizador MileVex não identificado", "", True)
                ElseIf tem_privilegio = False Then
                    ValdeRiaLog.M_Log.ProcessError("Ribbon1_Load", 0, "Utilizador MileVex sem acesso a emails. Privilégio não atribuido (Priv13). user (" & user & ")", "", True)
                End If
            End If

        Catch ex As Exception
            ' Any exception from the user lookup or the privilege query is logged here instead of
            ' propagating out of the ribbon load.
            ValdeRiaLog.M_Log.ProcessError("Ribbon1_Load", 0, ex.Message, ex.ToString, True)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the other buttons, this opens the login form without checking ID_UTILIZADOR_CORRENTE.
    ''' Show is non-modal, so the handler returns while the form stays open, and each click creates
    ''' another instance.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles btnLogin.Click

        Dim fLogin As WinForm_Login

        Try
            fLogin = New WinForm_Login
            fLogin.Show()
            fLogin.Refresh()

        Catch ex As Exception
            ValdeRiaLog.M_Log.ProcessError("_Login_Click", 0, ex.Message, ex.ToString, True)
        End Try
    End Sub

    ''' <summary>
    ''' This is the same guard as the other form buttons: only an id of exactly 0 is rejected, so
    ''' any non-zero id, including a negative one, reaches the form.
    ''' </summary>
    Private Sub btnClassificarEmail_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles btnClassificarEmail.Click
        Dim user As Long


        user = JEmails.Principal.ID_UTILIZADOR_CORRENTE
        If user = 0 Then
            MsgBox("Por favor, efectue o Login ", MsgBoxStyle.Information)
            Exit Sub
        End If

        Try
            Dim fClassificarEmail As New WinForm_ClassificarEmail
            fClassificarEmail.Show()

            ' The id is read again after Show, and Refresh runs only if it is still positive. This
            ' is the only handler that makes Refresh conditional.
            user = JEmails.Principal.ID_UTILIZADOR_CORRENTE
            If user > 0 Then
                fClassificarEmail.Refresh()
            End If
        Catch ex As Exception
            ValdeRiaLog.M_Log.ProcessError("_ClassificaEmail_Click", 0, ex.Message, ex.ToString, True)
        End Try
    End Sub

    Private Sub btnClassificarEmailFiltro_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles btnClassificarEmailFiltro.Click
        Dim user As Long

        user = JEmails.Principal.ID_UTILIZADOR_CORRENTE
        If user = 0 Then
            MsgBox("Por favor, efectue o Login ", MsgBoxStyle.Information)
            Exit Sub
        End If

        Try
            Dim fClassificarEmail_filtro As New WinForm_ClassificaEmailFiltro
            fClassificarEmail_filtro.Show()
            fClassificarEmail_filtro.Refresh()

        Catch ex As Exception
            ValdeRiaLog.M_Log.ProcessError("_ClassificaEmailFiltro_Click", 0, ex.Message, ex.ToString, True)
        End Try
    End Sub

    ''' <summary>
    ''' As with the other form buttons, a new instance is created and shown non-modally on every
    ''' click.
    ''' </summary>
    Private Sub btnRegras_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles btnRegras.Click
        Dim user As Long

        user = JEmails.Principal.ID_UTILIZADOR_CORRENTE
        If user = 0 Then
            MsgBox("Por favor, efectue o Login ", MsgBoxStyle.Information)
            Exit Sub
        End If


        Try
            Dim fRegrasEmail As New WinForm_Rule
            fRegrasEmail.Show()
            fRegrasEmail.Refresh()

        Catch ex As Exception
            ValdeRiaLog.M_Log.ProcessError("_RegrasEmail_Click", 0, ex.Message, ex.ToString, True)
        End Try
    End Sub

    Private Sub btnNovaTarefa_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles btnNovaTarefa.Click
        Dim user As Long

        user = JEmails.Principal.ID_UTILIZADOR_CORRENTE
        If user = 0 Then
            MsgBox("Por favor, efectue o Login ", MsgBoxStyle.Information)
            Exit Sub
        End If

        Try
            Dim fTarefasCalendarioEmail As New WinForm_Task
            fTarefasCalendarioEmail.Show()
            fTarefasCalendarioEmail.Refresh()

        Catch ex As Exception
            ValdeRiaLog.M_Log.ProcessError("_TarefasCalendarioEmail_Click", 0, ex.Message, ex.ToString, True)
        End Try
    End Sub

    Private Sub btnCalendarioPartilhado_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs)

        Dim user As Long

        user = JEmails.Principal.ID_UTILIZADOR_CORRENTE
        If user = 0 Then
            MsgBox("Por favor, efectue o Login ", MsgBoxStyle.Information)
            Exit Sub
        End If

        Try
            Dim fCalendarioPartilhado As New WinForm_SharedCalendar
            fCalendarioPartilhado.Show()
            fCalendarioPartilhado.Refresh()

        Catch ex As Exception
            ValdeRiaLog.M_Log.ProcessError("_SharedCalendar_Click", 0, ex.Message, ex.ToString, True)
        End Try
    End Sub

    Private Sub btnEmailsClassificados_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles btnEmailsClassificados.Click
        Dim user As Long

        user = JEmails.Principal.ID_UTILIZADOR_CORRENTE
        If user = 0 Then
            MsgBox("Por favor, efectue o Login ", MsgBoxStyle.Information)
            Exit Sub
        End If

        Try
            Dim fEmailsClassificados As New WinForm_Movimentos
            fEmailsClassificados.Show()
            fEmailsClassificados.Refresh()

        Catch ex As Exception
            ValdeRiaLog.M_Log.ProcessError("_EmailsClassificados_Click", 0, ex.Message, ex.ToString, True)
        End Try

    End Sub

    ''' <summary>
    ''' Runs each stored rule of the current user through NewTrata_ReceberEmail_Folder, passing
    ''' today's date as both bounds, then reports CounterEClassificados.
    ''' </summary>
    Private Sub btnRegrasGo_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles btnRegrasGo.Click
        Dim oSQL As New JEmails.cSQL
        Dim tmpRS As SqlDataReader
        Dim mySQL As String


        If JEmails.Principal.ID_UTILIZADOR_CORRENTE = 0 Then
            MsgBox("Por favor, efectue o Login ", MsgBoxStyle.Information)
            Exit Sub
        End If


        ' regras is used from index 1; slot 0 stays 0 and is never passed on.
        Dim regras(0) As Long
        Dim nr_regras As Long

        ' This call sits before the Try, so an exception raised here skips this handler's Catch
        ' and Finally.
        oSQL.SetSQLServer(JEmails.Principal.PP.DataSource, JEmails.Principal.PP.Database, JEmails.Principal.PP.UserName, JEmails.Principal.PP.Password, JEmails.Principal.PP.IntegratedSecurity)
        Try

            'Obter lista de regras do utilizador
            mySQL = ""
            ' The numeric user id is concatenated into the SQL text, and each returned row
            ' contributes one ID_REGRAOUTLOOK.
            mySQL = "select ID_REGRAOUTLOOK from REGRAS_MILEVEXEMAILS " _
                  & "where id_utilizador=" & JEmails.Principal.ID_UTILIZADOR_CORRENTE

            tmpRS = oSQL.JExecuteSQL(mySQL, True, False)
            nr_regras = 0
            Do While tmpRS.Read()
                nr_regras = nr_regras + 1
                ' The array grows by one per row, so after three rows it is regras(0 To 3) and
                ' UBound equals nr_regras.
                ReDim Preserve regras(nr_regras)
                regras(nr_regras) = tmpRS("ID_REGRAOUTLOOK")
            Loop

            Dim data_inf As String
            Dim data_sup As String

            data_inf = ""
            data_sup = ""

            ' Both bounds receive the same yyyy-MM-dd string taken from Now.
            data_inf = Format(Now, "yyyy-MM-dd")
            data_sup = Format(Now, "yyyy-MM-dd")


            ' With no rules, nothing is run, no message box appears and the wait cursor is never
            ' set.
            If nr_regras > 0 Then
                Cursor.Current = Cursors.WaitCursor

                Dim cnt As Long
                For cnt = 1 To UBound(regras)
                    Dim id_email_reply As Long
                    ' The reset is needed because a VB local declared inside a loop without an
                    ' initializer keeps its value from the previous iteration. Setting it here
                    ' gives every rule a starting value of 0.
                    id_email_reply = 0

                    JEmails.Principal.NewTrata_ReceberEmail_Folder(regras(cnt), id_email_reply, Nothing, False, "", data_inf, data_sup)
                Next
                ' The total shown is whatever CounterEClassificados holds after the loop; this
                ' method does not reset it before running the rules.
                If JEmails.Principal.CounterEClassificados > 0 Then
                    Cursor.Current = Cursors.Default
                    MsgBox(JEmails.Principal.CounterEClassificados & " emails classificados.", MsgBoxStyle.Information)
                Else
                    Cursor.Current = Cursors.Default
                    MsgBox("Não existem emails a classificar, de acordo com as regras existentes.", MsgBoxStyle.Information)
                End If
            End If

        Catch ex As Exception
            ValdeRiaLog.M_Log.ProcessError("Ribbon1 btnRegrasGo_Click", 0, ex.Message, ex.ToString, True)
        Finally
            ' This runs on both success and error: it closes the SQL connection and clears the
            ' shared Principal.mySQL and Principal.tmpRS fields.
            oSQL.SqlCloseConnection()
            oSQL = Nothing
            JEmails.Principal.mySQL = ""
            JEmails.Principal.tmpRS = Nothing
        End Try
    End Sub
End Class
