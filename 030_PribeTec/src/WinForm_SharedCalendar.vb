' Lists appointments from a shared Outlook group calendar in a grid, filtered by organizer, by
' date range, or both. On load the account combo is filled from Outlook's accounts, and the
' account stored in the database under CONTA_CALENDARIO is preselected. The refresh button
' resolves that account as a recipient and opens its shared calendar. It then counts the matching
' items with a Restrict filter, and GetDados copies each appointment into the aLista array, which
' FormatGrid turns into the DataTable bound to the grid. Ticking the organizer box fills the
' organizer combo, whose selection feeds the filter, and double-clicking a Ver cell reopens that
' appointment through its EntryID.
Imports MileVex.ValdeRia.Principal
Imports MileVex.ValdeRia
Imports MileVex.ValdeRiaLog

Public Class WinForm_SharedCalendar

    Private myRecipient As Microsoft.Office.Interop.Outlook.Recipient
    Private myNamespace As Microsoft.Office.Interop.Outlook.NameSpace
    ''' <summary>
    ''' Shared calendar opened by the last refresh or organizer lookup; ShowAppointment searches it,
    ''' so one of those must have run first.
    ''' </summary>
    Private CalendarFolder As Microsoft.Office.Interop.Outlook.MAPIFolder
    Private colMyAppts As Microsoft.Office.Interop.Outlook.Items
    Private objAppt As Microsoft.Office.Interop.Outlook.AppointmentItem
    Private myContaGrupo As String
    Private Tabela As New System.Data.DataTable("TabelaDados")
    ''' <summary>
    ''' One grid row as text: subject, location, start, end, EntryID and organizer, in the order of
    ''' the first six table columns.
    ''' </summary>
    Public Structure myUltraGrid1
        Dim myColuna0 As String
        Dim myColuna1 As String
        Dim myColuna2 As String
        Dim myColuna3 As String
        Dim myColuna4 As String
        Dim myColuna5 As String
    End Structure

    ''' <summary>
    ''' Filled by GetDados, sized to the match count and trimmed to the appointments actually read;
    ''' FormatGrid reads its first myTotal entries.
    ''' </summary>
    Private aLista() As myUltraGrid1
    ''' <summary>
    ''' Set once the organizer combo has been filled; TrataDados reads the combo only when this is
    ''' set.
    ''' </summary>
    Private TemOrganizer As Boolean

    Private Sub WinForm_SharedCalendar_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim myAccounts As Microsoft.Office.Interop.Outlook.Accounts
        Dim myAccount As Microsoft.Office.Interop.Outlook.Account

        ' With no logged-in user the form stays empty and no Outlook session is opened.
        If ID_UTILIZADOR_CORRENTE = 0 Then
            MsgBox("Por favor, efectue o Login ", MsgBoxStyle.Information)
            Exit Sub
        End If

        Try

            ' Major, minor and build only, giving text such as " v2.3.15"; the revision is left
            ' out.
            myVersion = " v" & Reflection.Assembly.GetExecutingAssembly.GetName.Version.Major & "." & _
                               Reflection.Assembly.GetExecutingAssembly.GetName.Version.Minor & "." & _
                               Reflection.Assembly.GetExecutingAssembly.GetName.Version.Build

            lblWho.Text = "MileVex Emails" & myVersion & "- Login [" & Trim(GetLoginUtilizador) & "]"
            lblWho.Refresh()

            cmbAccounts.Items.Clear()

            myAccounts = (New Microsoft.Office.Interop.Outlook.Application()).Application.Session.Accounts
            Dim myStr As New System.Text.StringBuilder()

            ' Each account's display name goes into the combo; the refresh uses the combo's text,
            ' which GetContaCalendario then overwrites with the stored account if one exists.
            For Each myAccount In myAccounts
                cmbAccounts.Items.Add(myAccount.DisplayName)

            Next

            '****************************************************
            GetContaCalendario()
            TemOrganizer = False

        Catch ex As Exception
            M_Log.ProcessError("Load WinForm_SharedCalendar", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        End Try

    End Sub
    ''' <summary>
    ''' Writes the account saved in the ESCRITOR table under CONTA_CALENDARIO into the combo text.
    ''' Only the first row is used; with no row the text stays as it was.
    ''' </summary>
    Private Sub GetContaCalendario()
        Dim myCmdSQL As New cSQL
        Dim myRead As SqlClient.SqlDataReader
        Try

            myCmdSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

            mySQL = "SELECT DES FROM ESCRITOR WHERE NOME ='CONTA_CALENDARIO'"

            myRead = myCmdSQL.JExecuteSQL(mySQL, True, False)

            If Not IsNothing(myRead) Then
                myRead.Read()
                If myRead.HasRows Then
                    cmbAccounts.Text = Trim(myRead("DES"))
                End If
            End If

        Catch ex As Exception
            M_Log.ProcessError("GetContaCalendario WinForm_SharedCalendar", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        End Try
        ' Outside the Try, so the connection is closed whether the query worked or its error was
        ' logged.
        myCmdSQL.SqlCloseConnection()

    End Sub

    ''' <summary>
    ''' Rebuilds the grid's DataTable from the first myTotal entries of aLista. Columns are cleared
    ''' and added again on each call, so repeated refreshes don't pile up columns; the Ver column
    ''' gets no value and serves only as the cell to double-click.
    ''' </summary>
    Private Sub FormatGrid(ByVal myTotal As Long, ByVal ETudo As Boolean)
        Dim col_Assunto As New System.Data.DataColumn("Assunto", System.Type.GetType("System.String"))
        Dim col_Local As New System.Data.DataColumn("Localização", System.Type.GetType("System.String"))
        Dim col_dataI As New System.Data.DataColumn("Data Inicio", System.Type.GetType("System.String"))
        Dim col_dataF As New System.Data.DataColumn("Data Fim", System.Type.GetType("System.String"))
        Dim col_vazia As New System.Data.DataColumn("", System.Type.GetType("System.String"))
        Dim col_Organizador As New System.Data.DataColumn("Organizador", System.Type.GetType("System.String"))
        Dim col_Ver As New System.Data.DataColumn("Ver", GetType(System.Drawing.Bitmap))

        ' From here any error is skipped and the next statement runs, so the table is still bound
        ' to the grid.
        On Error Resume Next

        Dim CTRowDados As System.Data.DataRow

        Dim myId As Integer

        Dim myColection As System.Data.DataColumnCollection

        '******************
        'COLUNAS
        myColection = Me.Tabela.Columns
        myColection.Clear()
        myColection.Add(col_Assunto)
        myColection.Add(col_Local)
        myColection.Add(col_dataI)
        myColection.Add(col_dataF)
        myColection.Add(col_vazia)
        myColection.Add(col_Organizador)
        myColection.Add(col_Ver)

        myColection = Nothing
        Me.Tabela.Rows.Clear()

        '******************
        'DADOS
        For myId = 0 To myTotal - 1

            CTRowDados = Tabela.NewRow

            ' Items 0 to 5 take the structure fields in order; item 4 is the unnamed column
            ' holding the EntryID that the double-click handler reads back by index.
            CTRowDados.Item(0) = aLista(myId).myColuna0
            CTRowDados.Item(1) = aLista(myId).myColuna1
            CTRowDados.Item(2) = aLista(myId).myColuna2
            CTRowDados.Item(3) = aLista(myId).myColuna3
            CTRowDados.Item(4) = aLista(myId).myColuna4
            CTRowDados.Item(5) = aLista(myId).myColuna5

            Me.Tabela.Rows.Add(CTRowDados)
        Next myId
        '******************

        With UltraGrid1
            ' With myTotal zero the loop above doesn't run and the grid shows an empty table with
            ' headers only.
            .DataSource = Me.Tabela
            .AccessibleRole = AccessibleRole.Table

        End With


    End Sub

    Private Sub cmdActualiza_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdActualiza.Click
        Cursor.Current = Cursors.WaitCursor
        ' Lets the form repaint with the wait cursor before the Outlook calls hold the UI thread.
        Application.DoEvents()
        TrataDados()
        Cursor.Current = Cursors.Arrow

    End Sub
    ''' <summary>
    ''' Reads the filter controls, opens the shared calendar and hands the filter and its match
    ''' count to GetDados. If the recipient can't be resolved it returns without any message.
    ''' </summary>
    Private Sub TrataDados()

        Dim myFilter As String = ""
        Dim myOrg As String = ""

        Dim myTotal As Long
        Dim myDataIStr As String = ""
        Dim myDataFStr As String = ""

        myContaGrupo = ""

        '************************************************
        'verificções
        Erase aLista
        myTotal = 0
        ' The previous result is cleared first, so a refresh that ends early or fails leaves an
        ' empty grid.
        UltraGrid1.DataSource = Nothing
        UltraGrid1.Refresh()

        myContaGrupo = Trim(cmbAccounts.Text)

        ' The organizer name is the Description of the selected pair; with no selection myOrg
        ' stays empty.
        If TemOrganizer AndAlso cmbOrganizador.SelectedItem IsNot Nothing Then
            myOrg = CType(cmbOrganizador.SelectedItem, ValueDescriptionPair).Description
        End If

        If myContaGrupo = "" Then
            MsgBox("Por favor indique a Conta de Grupo Partilhada", MsgBoxStyle.Information)
            Exit Sub
        End If

        '**********************
        myNamespace = myApp.GetNameSpace("MAPI")
        myRecipient = myNamespace.CreateRecipient(myContaGrupo)
        myRecipient.Resolve()

        If myRecipient.Resolved Then
            Try

                ' Reset so the Catch can tell a failure to open the shared calendar from a later
                ' failure.
                CalendarFolder = Nothing
                CalendarFolder = myNamespace.GetSharedDefaultFolder(myRecipient, Microsoft.Office.Interop.Outlook.OlDefaultFolders.olFolderCalendar)
                ' If the organizer box is ticked but nothing is selected, this falls to the Else
                ' branch and no organizer condition is applied.
                If chkCalendarOrganizer.Checked And Trim(myOrg) <> "" Then
                    ' The name sits between double quotes in the Restrict filter, so an apostrophe
                    ' in it does not end the string.
                    myFilter = "[Organizer] = " & Chr(34) & Trim(myOrg) & Chr(34)
                    If chkDataIntervalo.Checked Then

                        myDataIStr = Trim(StartOfDay.Text)
                        ' Example: with the end picker on the 10th, the bound is the 11th at
                        ' midnight, so an appointment ending at 18:00 on the 10th is kept. The
                        ' start bound is whatever text the start picker shows.
                        myDataFStr = Trim(EndOfDay.Value.Date.AddDays(1).ToShortDateString)

                        ' Keeps only appointments that both start and end inside the range. For
                        ' example, one that starts the day before the start date is left out. The
                        ' dates are short-format text; the end bound is the day after the end date.
                        myFilter = myFilter & " AND [Start] >= '" & myDataIStr.ToString & "'" & " AND " & _
                                              "[End] < '" & myDataFStr.ToString & "'"
                    End If
                    ' The count covers every item Restrict returns, not only appointments;
                    ' GetDados trims the array when fewer appointments are read.
                    myTotal = CalendarFolder.Items.Restrict(myFilter).Count
                    If myTotal > 0 Then
                        GetDados(myFilter, myTotal, True)
                    Else
                        MsgBox("Não existem registos", MsgBoxStyle.Information)
                    End If
                Else

                    myTotal = CalendarFolder.Items.Count
                    If chkDataIntervalo.Checked Then

                        myDataIStr = Trim(StartOfDay.Text)
                        myDataFStr = Trim(EndOfDay.Value.Date.AddDays(1).ToShortDateString)

                        ' Same date range as the organizer branch, without the organizer
                        ' condition.
                        myFilter = "[Start] >= '" & myDataIStr.ToString & "'" & " AND " & _
                                              "[End] < '" & myDataFStr.ToString & "'"
                        myTotal = CalendarFolder.Items.Restrict(myFilter).Count
                    Else
                        myTotal = CalendarFolder.Items.Count
                    End If

                    If myTotal > 0 Then
                        ' myFilter is still empty when no date range is set, which makes GetDados
                        ' take every item in the folder.
                        GetDados(myFilter, myTotal, False)

                    Else
                        MsgBox("Não existem registos", MsgBoxStyle.Information)
                    End If
                End If

            Catch ex As Exception
                M_Log.ProcessError("TrataDados WinForm_SharedCalendar", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
                ' A Nothing folder here means GetSharedDefaultFolder failed, which is reported as
                ' the account not being a group calendar.
                If CalendarFolder Is Nothing Then
                    MsgBox(myContaGrupo & " - não é calendário de grupo", MsgBoxStyle.Information)
                    Exit Sub

                End If

            End Try

        End If

    End Sub
    ''' <summary>
    ''' Fills aLista from the folder items matching myStrSearch, or all items when it is empty, and
    ''' then builds the grid. myTotal is the count TrataDados got for the same filter and sets the
    ''' array size.
    ''' </summary>
    Private Sub GetDados(ByVal myStrSearch As String, ByVal myTotal As Long, ByVal EOrganizer As Boolean)

        Dim cont As Long
        Dim myItem As Object

        ReDim aLista(0 To 0)
        ' A fresh array resized to myTotal entries; for example a count of 3 gives indexes 0 to 2.
        ReDim Preserve aLista(0 To myTotal - 1)

        colMyAppts = Nothing
        objAppt = Nothing

        '*************************
        'inicializa coluna
        For cont = 0 To myTotal - 1
            ' Every field starts as empty text, so a missing subject or location shows blank.
            aLista(cont).myColuna0 = ""
            aLista(cont).myColuna1 = ""
            aLista(cont).myColuna2 = ""
            aLista(cont).myColuna3 = ""
            aLista(cont).myColuna4 = ""
            aLista(cont).myColuna5 = ""

        Next

        '**************************
        cont = 0
        If myStrSearch <> "" Then
            ' Restrict runs again here; the collection counted in TrataDados is not reused.
            colMyAppts = CalendarFolder.Items.Restrict(myStrSearch)
        Else
            colMyAppts = CalendarFolder.Items
        End If


        If Not colMyAppts Is Nothing Then
            Try
                For Each myItem In colMyAppts
                    ' Non-appointment items take no slot; cont counts only appointments, so the
                    ' slot written is cont - 1.
                    If TypeOf myItem Is Microsoft.Office.Interop.Outlook.AppointmentItem Then
                        objAppt = myItem
                        cont = cont + 1
                        If Not IsNothing(objAppt.Subject) Then
                            aLista(cont - 1).myColuna0 = objAppt.Subject
                        End If
                        If Not IsNothing(objAppt.Location) Then
                            aLista(cont - 1).myColuna1 = objAppt.Location
                        End If


                        If Not IsNothing(objAppt.Start) Then
                            ' CDate gives a Date that is stored as text, so the grid shows it in
                            ' the current culture's format.
                            aLista(cont - 1).myColuna2 = CDate(objAppt.Start)
                        End If
                        If Not IsNothing(objAppt.End) Then
                            aLista(cont - 1).myColuna3 = CDate(objAppt.End)
                        End If

                        aLista(cont - 1).myColuna4 = objAppt.EntryID
                        aLista(cont - 1).myColuna5 = objAppt.Organizer
                    End If
                Next
            Catch ex As Exception
                M_Log.ProcessError("GetDados WinForm_SharedCalendar", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
            Finally
                ' Runs even after an error, so appointments read so far are still shown. Example:
                ' 5 matches with 4 appointments give cont 4 and the array is cut to indexes 0 to
                ' 3; with none it becomes an empty array.
                If cont < myTotal Then
                    myTotal = cont
                    ReDim Preserve aLista(0 To myTotal - 1)
                End If

                ' EOrganizer only chooses the second argument passed to FormatGrid.
                If EOrganizer Then
                    FormatGrid(myTotal, False)
                Else
                    FormatGrid(myTotal, True)
                End If
            End Try

        End If

    End Sub

    ''' <summary>
    ''' When ticked, unticks the show-all box and fills cmbOrganizador with the distinct organizers
    ''' of every appointment in the shared calendar; when unticked, it only hides the combo.
    ''' </summary>
    Private Sub chkCalendarOrganizer_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCalendarOrganizer.CheckedChanged
        Dim myOrganizador() As String
        Dim cont As Long
        Dim myCont As Long
        Dim myAchei As Boolean
        Dim myItem As Object
        If chkCalendarOrganizer.Checked Then
            chkCalendarTudo.Checked = False

            '*****************************
            ' Seleccionar Tipo de Organizador
            ReDim myOrganizador(0 To 0)
            cont = 0

            '******************
            'Obtem Organizer
            myContaGrupo = ""

            myContaGrupo = Trim(cmbAccounts.Text)

            If myContaGrupo <> "" Then
                myNamespace = myApp.GetNameSpace("MAPI")
                myRecipient = myNamespace.CreateRecipient(myContaGrupo)

                Try


                    myRecipient.Resolve()

                    If myRecipient.Resolved Then
                        CalendarFolder = myNamespace.GetSharedDefaultFolder(myRecipient, Microsoft.Office.Interop.Outlook.OlDefaultFolders.olFolderCalendar)
                        colMyAppts = CalendarFolder.Items
                        For Each myItem In colMyAppts
                            If Not TypeOf myItem Is Microsoft.Office.Interop.Outlook.AppointmentItem Then Continue For
                            objAppt = myItem
                            ' The first organizer is added directly; later ones are appended only
                            ' if a scan of indexes 1 to cont finds no equal name, so organizers A,
                            ' B, A give a list of A and B.
                            If cont = 0 Then
                                cont = cont + 1
                                ReDim Preserve myOrganizador(0 To cont)
                                myOrganizador(cont) = objAppt.Organizer
                            Else
                                myAchei = False
                                For myCont = 1 To UBound(myOrganizador)
                                    If myOrganizador(myCont) = objAppt.Organizer Then
                                        myAchei = True
                                        Exit For
                                    End If
                                Next

                                If Not myAchei Then
                                    cont = cont + 1
                                    ReDim Preserve myOrganizador(0 To cont)
                                    myOrganizador(cont) = objAppt.Organizer

                                End If
                            End If
                        Next
                    End If

                Catch ex As Exception
                    M_Log.ProcessError("chkCalendarOrganizer_CheckedChanged WinForm_SharedCalendar", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))

                End Try

                '******************************
                'Preenche combo com Organizadores
                If cont > 0 Then

                    cmbOrganizador.Items.Clear()

                    cmbOrganizador.Visible = True
                    For cont = 1 To UBound(myOrganizador)
                        ' The pair's value is the list index; its description is the organizer
                        ' name TrataDados puts into the filter.
                        cmbOrganizador.Items.Add(New ValueDescriptionPair(cont, myOrganizador(cont)))
                    Next

                    ' Nothing is preselected, so a refresh without a choice applies no organizer
                    ' filter.
                    cmbOrganizador.SelectedIndex = -1
                    TemOrganizer = True

                End If

            End If

        Else

            cmbOrganizador.Visible = False

        End If

    End Sub

    ''' <summary>
    ''' Ticking show-all unticks the organizer box, whose handler then only hides its combo, so the
    ''' two boxes don't keep toggling each other.
    ''' </summary>
    Private Sub chkCalendarTudo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCalendarTudo.CheckedChanged
        If chkCalendarTudo.Checked Then
            chkCalendarOrganizer.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' Searches every item of the last opened CalendarFolder, not the filtered set, for the EntryID
    ''' and opens the first match in an Outlook window; with no match nothing happens.
    ''' </summary>
    Private Sub ShowAppointment(ByVal myEntryId As String)
        colMyAppts = Nothing
        objAppt = Nothing
        colMyAppts = CalendarFolder.Items
        If Not colMyAppts Is Nothing Then
            For Each objAppt In colMyAppts
                If objAppt.EntryID = myEntryId Then
                    objAppt.Display()
                    Exit Sub
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' The two date boxes work as a pair: ticking one unticks the other, and unticking does
    ''' nothing.
    ''' </summary>
    Private Sub chkDataTudo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDataTudo.CheckedChanged
        If chkDataTudo.Checked Then
            chkDataIntervalo.Checked = False
        End If
    End Sub

    Private Sub chkDataIntervalo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDataIntervalo.CheckedChanged
        If chkDataIntervalo.Checked Then
            chkDataTudo.Checked = False
        End If
    End Sub

    Private Sub cmdCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        ' Disposing the form closes it.
        Me.Dispose()
    End Sub

    Private Sub UltraGrid1_CellContentDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles UltraGrid1.CellContentDoubleClick
        Dim myEntryID As String
        Dim myDataView As System.Windows.Forms.DataGridView

        myDataView = sender
        ' Acts only on the Ver column; a header cell gives ColumnIndex -1 and is ignored.
        If e.ColumnIndex >= 0 AndAlso myDataView.Columns(e.ColumnIndex).Name = "Ver" And myDataView.CurrentRow.Index >= 0 Then

            ' The EntryID comes from the current row's fifth cell, the unnamed column filled from
            ' myColuna4, so that column must stay at index 4.
            myEntryID = myDataView.CurrentRow.Cells(4).Value
            ShowAppointment(myEntryID)


        End If
    End Sub
End Class
