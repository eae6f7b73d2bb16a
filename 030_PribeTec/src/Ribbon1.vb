' Runs the add-in's ribbon. On load it checks whether the current MileVex user holds privilege 13,
' and each button then opens a WinForms window or runs the user's classification rules. The
' handlers share their state through Global.MileVex.ValdeRia.Principal, chiefly
' ID_UTILIZADOR_CORRENTE, so that id must be set before the gated buttons do anything. Each
' handler catches its own exceptions and passes them to M_Log.ProcessError, so they are not
' propagated to Office. The rules button reads the user's rule ids from REGRAS_MILEVEXEMAILS,
' applies each one with today's date as both bounds, and reports how many emails were classified.
Imports Microsoft.Office.Tools.Ribbon
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices



''' <summary>
''' Ribbon tab handlers. Every screen except Login checks that a MileVex user is identified first;
''' only an id of exactly zero is turned away.
''' </summary>
Public Class Ribbon1


    Private Sub Ribbon1_Load(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonUIEventArgs) Handles MyBase.Load

        Dim IdUtilizadorCorrente As Integer = 0
        Dim CanEmails As Boolean = False
        Try
            IdUtilizadorCorrente = Global.MileVex.ValdeRia.Principal.ID_UTILIZADOR_CORRENTE
            ' Privilege 13 is queried only for a positive id; for zero or a negative id, CanEmails
            ' keeps its False default.
            If IdUtilizadorCorrente > 0 Then
                'VARIVEIS DE SESSAO PARA OS PRIVILÉGIOS
                CanEmails = Global.MileVex.ValdeRia.Principal.TemPrivilegio(IdUtilizadorCorrente, 13)
                If CanEmails Then

                    ' Login_OK is only ever set to True by this method, never cleared, so a user
                    ' without the privilege leaves it as it already was.
                    Global.MileVex.ValdeRia.Principal.Login_OK = True

                End If
            End If

            ' The inner If chooses the message: id 0 gets the "não identificado" text, and any
            ' other id reaching here lacks privilege 13. For example, id -1 never had the
            ' privilege checked and is logged as "user (-1)".
            If IdUtilizadorCorrente = 0 Or CanEmails = False Then

                If IdUtilizadorCorrente = 0 Then

                    Global.MileVex.ValdeRiaLog.M_Log.ProcessError("Ribbon1_Load", 0, "Utilizador MileVex não identificado", "", True, "")

                ElseIf CanEmails = False Then

                    Global.MileVex.ValdeRiaLog.M_Log.ProcessError("Ribbon1_Load", 0, "Utilizador MileVex sem acesso a emails. " & _
                                                                                "Privilégio não atribuido (Priv13). user (" & IdUtilizadorCorrente & ")", "", True, "")

                End If

            End If

        Catch ex As Exception
            ' Any exception, including one from TemPrivilegio, is logged and swallowed, so the
            ' ribbon still finishes loading.
            Global.MileVex.ValdeRiaLog.M_Log.ProcessError("Ribbon1_Load", 0, ex.Message, ex.ToString, True, "")
        End Try

    End Sub

    ''' <summary>
    ''' This is the one button handler without the user-id gate, so it can be used before any user
    ''' is identified.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles btnLogin.Click
        Try

            ' A new form instance is created on every click, and Show is non-modal, so repeated
            ' clicks open several windows.
            Dim _Login As New WinForm_Login

            _Login.Show()
            _Login.Refresh()

        Catch ex As Exception
            Global.MileVex.ValdeRiaLog.M_Log.ProcessError("_Login_Click", 0, ex.Message, ex.ToString, True, "")

        End Try

    End Sub

    Private Sub btnClassificarEmail_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles btnClassificarEmail.Click

        'Antes de abrir o FORM é preciso validar o UTILIZADOR MileVex
        If Global.MileVex.ValdeRia.Principal.ID_UTILIZADOR_CORRENTE = 0 Then

            MsgBox("Por favor, efectue o Login ", MsgBoxStyle.Information)
            Exit Sub

        End If

        Try

            Dim _ClassificarEmail As New WinForm_ClassificarEmail

            _ClassificarEmail.Show()

            ' This re-check matters only for a negative id, which passes the gate above because
            ' that gate rejects exactly 0, and then gets no Refresh.
            If Global.MileVex.ValdeRia.Principal.ID_UTILIZADOR_CORRENTE > 0 Then
                _ClassificarEmail.Refresh()
            End If

        Catch ex As Exception
            Global.MileVex.ValdeRiaLog.M_Log.ProcessError("_ClassificaEmail_Click", 0, ex.Message, ex.ToString, True, "")

        End Try


    End Sub

    Private Sub btnClassificarEmailFiltro_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles btnClassificarEmailFiltro.Click

        'Antes de abrir o FORM é preciso validar o UTILIZADOR MileVex
        If Global.MileVex.ValdeRia.Principal.ID_UTILIZADOR_CORRENTE = 0 Then

            MsgBox("Por favor, efectue o Login ", MsgBoxStyle.Information)
            Exit Sub

        End If

        Try
            ' This form is shown and refreshed unconditionally once the zero-id gate has passed.
            Dim _ClassificaEmail As New WinForm_ClassificaEmailFiltro

            _ClassificaEmail.Show()
            _ClassificaEmail.Refresh()


        Catch ex As Exception
            Global.MileVex.ValdeRiaLog.M_Log.ProcessError("_ClassificaEmailFiltro_Click", 0, ex.Message, ex.ToString, True, "")

        End Try


    End Sub

    Private Sub btnRegras_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles btnRegras.Click

        'Antes de abrir o FORM é preciso validar o UTILIZADOR MileVex
        If Global.MileVex.ValdeRia.Principal.ID_UTILIZADOR_CORRENTE = 0 Then

            MsgBox("Por favor, efectue o Login ", MsgBoxStyle.Information)
            Exit Sub

        End If

        Try

            ' The same pattern applies: one new non-modal window per click, with any error logged
            ' under its own label.
            Dim _RegrasDoEmail As New WinForm_Rule

            _RegrasDoEmail.Show()
            _RegrasDoEmail.Refresh()

        Catch ex As Exception
            Global.MileVex.ValdeRiaLog.M_Log.ProcessError("_RegrasEmail_Click", 0, ex.Message, ex.ToString, True, "")

        End Try

    End Sub


    Private Sub btnNovaTarefa_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles btnNovaTarefa.Click

        'Antes de abrir o FORM é preciso validar o UTILIZADOR MileVex
        If Global.MileVex.ValdeRia.Principal.ID_UTILIZADOR_CORRENTE = 0 Then

            MsgBox("Por favor, efectue o Login ", MsgBoxStyle.Information)
            Exit Sub

        End If

        Try
            ' The log label here differs from the handler name, so it is the string to search for
            ' in the log when this button fails.
            Dim _Task As New WinForm_Task

            _Task.Show()
            _Task.Refresh()

        Catch ex As Exception
            Global.MileVex.ValdeRiaLog.M_Log.ProcessError("_TarefasCalendarioEmail_Click", 0, ex.Message, ex.ToString, True, "")

        End Try

    End Sub

    Private Sub btnCalendarioPartilhado_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs)

        'Antes de abrir o FORM é preciso validar o UTILIZADOR MileVex
        If Global.MileVex.ValdeRia.Principal.ID_UTILIZADOR_CORRENTE = 0 Then

            MsgBox("Por favor, efectue o Login ", MsgBoxStyle.Information)
            Exit Sub

        End If

        Try

            ' The gate above is the same as on the other form buttons, where only an id of exactly
            ' 0 shows the login prompt.
            Dim _CalendarioPartilhado As New WinForm_SharedCalendar

            _CalendarioPartilhado.Show()
            _CalendarioPartilhado.Refresh()

        Catch ex As Exception
            Global.MileVex.ValdeRiaLog.M_Log.ProcessError("_SharedCalendar_Click", 0, ex.Message, ex.ToString, True, "")

        End Try


    End Sub

    Private Sub btnEmailsClassificados_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles btnEmailsClassificados.Click

        'Antes de abrir o FORM é preciso validar o UTILIZADOR MileVex
        If Global.MileVex.ValdeRia.Principal.ID_UTILIZADOR_CORRENTE = 0 Then

            MsgBox("Por favor, efectue o Login ", MsgBoxStyle.Information)
            Exit Sub

        End If

        Try

            ' The window of classified emails opens like the others; any failure is logged under
            ' "_EmailsClassificados_Click".
            Dim _Movimentos As New WinForm_Movimentos

            _Movimentos.Show()
            _Movimentos.Refresh()

        Catch ex As Exception
            Global.MileVex.ValdeRiaLog.M_Log.ProcessError("_EmailsClassificados_Click", 0, ex.Message, ex.ToString, True, "")

        End Try

    End Sub

    ''' <summary>
    ''' The handler first loads every rule id for the current user into an array, then applies the
    ''' rules one at a time, then shows a count. The cSQL object is released in Finally whether or
    ''' not this succeeds.
    ''' </summary>
    Private Sub btnRegrasGo_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles btnRegrasGo.Click
        Dim db As New Global.MileVex.ValdeRia.cSQL
        Dim mySQLReader As SqlDataReader
        Dim mySQLCmd As String

        Dim RegrasID() As Long
        Dim RegrasID_Size As Long

        'Antes de abrir o FORM é preciso validar o UTILIZADOR MileVex
        If Global.MileVex.ValdeRia.Principal.ID_UTILIZADOR_CORRENTE = 0 Then

            MsgBox("Por favor, efectue o Login ", MsgBoxStyle.Information)
            Exit Sub

        End If


        ' Slot 0 is never filled, and ids are stored from index 1 so that UBound(RegrasID) equals
        ' the number of rules read. For example, three rows grow the array to RegrasID(0..3), and
        ' the loop below walks indices 1 to 3.
        ReDim RegrasID(0)
        db.SetSQLServer(Global.MileVex.ValdeRia.Principal.PP.DataSource, _
                                    Global.MileVex.ValdeRia.Principal.PP.Database, _
                                    Global.MileVex.ValdeRia.Principal.PP.UserName, _
                                    Global.MileVex.ValdeRia.Principal.PP.Password, _
                                    Global.MileVex.ValdeRia.Principal.PP.IntegratedSecurity)


        Try

            'Selecionar todas as regras ao utilizador do MileVex

            mySQLCmd = ""
            ' The numeric user id is concatenated into the query, which returns every rule row for
            ' that user. A rule id that appears twice would be applied twice.
            mySQLCmd = "select ID_REGRAOUTLOOK from " & _
                        "REGRAS_MILEVEXEMAILS" & _
                        " where id_utilizador=" & Global.MileVex.ValdeRia.Principal.ID_UTILIZADOR_CORRENTE

            mySQLReader = db.JExecuteSQL(mySQLCmd, True, False)

            RegrasID_Size = 0
            Do While mySQLReader.Read
                RegrasID_Size = RegrasID_Size + 1
                ' Each row grows the array by one slot, and Preserve keeps the ids already read.
                ReDim Preserve RegrasID(RegrasID_Size)
                RegrasID(RegrasID_Size) = mySQLReader("ID_REGRAOUTLOOK")

            Loop


            'Aplicar Regras por utilizador

            Dim dataInicial As String = ""
            Dim dataFinal As String = ""


            ' Both bounds are today's date as yyyy-MM-dd text, so each rule receives a range of a
            ' single day.
            dataInicial = Format(Now(), "yyyy-MM-dd")
            dataFinal = Format(Now(), "yyyy-MM-dd")

            ' When the user has no rules, nothing runs and no message is shown.
            If RegrasID_Size > 0 Then
                'Cursor=ampulheta

                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                Global.MileVex.ValdeRia.Principal.CounterEClassificados = 0

                ' RegrasID_Size is reused as the loop index, since UBound now supplies the count.
                For RegrasID_Size = 1 To UBound(RegrasID)

                    Dim IdRegraOutlook As Long
                    Dim MyTmpResultTipo As Long = 0
                    Dim mytmpresultObj As Object = Nothing
                    ' The two result variables are reset for each rule, and nothing reads them
                    ' after the call.
                    IdRegraOutlook = RegrasID(RegrasID_Size)
                    'FILTRO PELAS DATAS PODDE SER VAZIO

                    Global.MileVex.ValdeRia.Principal.NewTrata_ReceberEmail_Folder(IdRegraOutlook, MyTmpResultTipo, mytmpresultObj, False, "", dataInicial, dataFinal)

                Next

                ' The count of this run, reset before the rules are applied.
                If Global.MileVex.ValdeRia.Principal.CounterEClassificados > 0 Then
                    'Cursor=normal

                    System.Windows.Forms.Cursor.Current = Cursors.Default

                    ' The cursor is set back to Default before each MsgBox, so the wait cursor
                    ' does not stay up while the dialog is open.
                    MsgBox(Global.MileVex.ValdeRia.Principal.CounterEClassificados & " emails classificados.", MsgBoxStyle.Information)

                Else

                    System.Windows.Forms.Cursor.Current = Cursors.Default

                    MsgBox("Não existem emails a classificar, de acordo com as regras existentes.", MsgBoxStyle.Information)

                End If

            End If

        Catch ex As Exception
            ' The error is logged and swallowed; the Finally block below still runs.
            Global.MileVex.ValdeRiaLog.M_Log.ProcessError("Ribbon1 btnRegrasGo_Click", 0, ex.Message, ex.ToString, True, "")


        Finally

            ' This runs on success and on error alike, closing the cSQL connection and clearing
            ' the shared Principal.mySQL string.
            db.SqlCloseConnection()
            db = Nothing

            Global.MileVex.ValdeRia.Principal.mySQL = ""

            mySQLReader = Nothing

        End Try

    End Sub

End Class
