' Lists the Outlook contacts held in Principal.myTmpContactos in a checkbox ListView and lets the
' user either return the ticked contacts' e-mails to a task form or write them as new entity
' records in the database. Load fills the list and ticks every row, the two option buttons tick or
' untick all rows, and a right-click menu opens a detail form for the selected row. cmdOk only
' hands e-mails back when Principal.Vem_Task is set, and it needs SetForm_Task to have been called
' first. cmdExporta reads the e-mails already stored for entity type 5, then skips any ticked
' contact whose main e-mail is already there.
Imports System.Windows.Forms
Imports MileVex.ValdeRia
Imports MileVex.ValdeRiaLog


Public Class WinForm_ExportarContactos
    ''' <summary>
    ''' eDesmarca and eMarca are set by the option-button handlers before each one changes the other
    ''' button. Because that change raises the other handler, which resets both flags, they only
    ''' last for the nested call.
    ''' </summary>
    Private eDesmarca As Boolean
    Private eMarca As Boolean

    ''' <summary>
    ''' Task form that receives the joined e-mail string in cmdOk. SetForm_Task must set it before
    ''' OK is pressed while Principal.Vem_Task is True.
    ''' </summary>
    Private myDadosContactos As WinForm_Task

    Private Sub WinForm_ExportarContactos_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try

            Principal.GetContactosOutlook()
            Principal.GetContactosUtilizadores()
            eDesmarca = False
            eMarca = False

            ' Contacts start at index 1 and slot 0 is not used. If only slot 0 exists, UBound is
            ' 0, the list stays empty and neither option is set.
            If UBound(Principal.myTmpContactos) > 0 Then
                Show_MyListView()
                eMarca = True
                ' Setting Checked raises optMarca_CheckedChanged, which ticks every row again and
                ' then clears both flags.
                optMarca.Checked = True
            End If

            ' Gives a string such as " v2.4.1". It has a leading space and no trailing one, so the
            ' label reads "MileVex Emails v2.4.1- Login [user]".
            Principal.myVersion = " v" &
                         System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.Major & "." &
                         System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.Minor & "." &
                         System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.Build


            lblWho.Text = "MileVex Emails" & Principal.myVersion & "- Login [" & Trim(Principal.GetLoginUtilizador) & "]"
            lblWho.Refresh()

        Catch ex As Exception
            Call M_Log.ProcessError("WinForm_ExportarContactos_Load WinForm_ExportarContactos", 0, ex.Message, ex.ToString, True, "")
        End Try
    End Sub

    ''' <summary>
    ''' Stores the caller's task form. cmdOk later sends the selected addresses to it through
    ''' Add_ContactoEmail.
    ''' </summary>
    Public Sub SetForm_Task(ByRef myForm As WinForm_Task)
        myDadosContactos = myForm
    End Sub

    Private Sub Show_MyListView()
        ' One ListViewItem is reused as a buffer for the names. Its SubItems already hold one
        ' entry at index 0, so after each Add the new name sits at index myCounter. For example,
        ' the first non-empty name goes to index 1 when myCounter becomes 1.
        Dim item As New System.Windows.Forms.ListViewItem

        Try
            ListView1.View = View.Details
            ListView1.LabelEdit = True
            ' Allow the user to edit item text.
            ListView1.CheckBoxes = True
            ' Allow the user to check items.
            ListView1.FullRowSelect = True
            ' Select the item and subitems when selection is made.
            ListView1.GridLines = False
            ' With ascending sorting, a row's position in the list can differ from its contact's
            ' index in myTmpContactos. This is why cmdExporta falls back to searching by name.
            ListView1.Sorting = System.Windows.Forms.SortOrder.Ascending
            ' Sort the items in the list in ascending order.

            ListView1.Columns.Add("Contactos", -2, HorizontalAlignment.Left)

            Dim i As Integer
            Dim myTmpContacto As String
            Dim myCounter As Integer

            myCounter = 0
            For i = 1 To UBound(Principal.myTmpContactos)

                myTmpContacto = ""

                myTmpContacto = Principal.myTmpContactos(i).myFileAs
                ' Contacts with an empty myFileAs get no row, so row count and array size can
                ' differ.
                If myTmpContacto <> "" Then
                    item.SubItems.Add(myTmpContacto)
                    myCounter = myCounter + 1
                    ListView1.Items.Add(item.SubItems(myCounter).Text, 0)
                End If

            Next i

            ListView1.Update()
            Me.Controls.Add(ListView1)

            i = 0
            ' Every row starts ticked, which matches optMarca being selected in Load.
            For i = 0 To ListView1.Items.Count - 1 Step 1
                ListView1.Items(i).Checked = True
            Next

        Catch ex As System.Exception
            Call M_Log.ProcessError("Show_MyListView WinForm_ExportarContactos", 0, ex.Message, ex.ToString, True, Trim(Principal.GetLoginUtilizador))
        End Try
    End Sub

    Private Sub ListView1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView1.MouseClick
        If (e.Button = Windows.Forms.MouseButtons.Right) Then

            ContextMenuStrip.Items.Clear()

            ContextMenuStrip.Items.Add("Ver Detalhe")
            ContextMenuStrip.Dock = DockStyle.Top

            ' The cursor position is converted to ListView coordinates, so the menu opens where
            ' the right-click happened.
            Dim myPoint As Point = ListView1.PointToClient(Cursor.Position)
            ContextMenuStrip.Show(ListView1, myPoint)
            ContextMenuStrip.Update()
        End If
    End Sub

    Private Sub ContextMenuStrip_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ContextMenuStrip.ItemClicked
        Dim myNewForm As WinForm_DetalheContacto
        Dim i As Integer

        myNewForm = New WinForm_DetalheContacto

        ' From here on, any runtime error skips the failing statement and continues.
        On Error Resume Next

        ' SourceControl is the ListView the menu was shown on, so its Text becomes the clicked
        ' menu item's caption.
        ContextMenuStrip.SourceControl.Text = e.ClickedItem.Text

        ' A single detail form instance is reused. If several rows are selected, it is shown once
        ' and its title ends as the text of the last selected row.
        For i = 0 To ListView1.Items.Count - 1

            If ListView1.Items(i).Selected Then
                myNewForm.Text = ListView1.Items(i).Text
                myNewForm.Show()
            End If

        Next

    End Sub

    ''' <summary>
    ''' Unticks every row when this option becomes checked. Setting optMarca to False raises
    ''' optMarca_CheckedChanged, which only clears both flags, so the loop below still runs.
    ''' </summary>
    Private Sub optDesmarca_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles optDesmarca.CheckedChanged
        If optDesmarca.Checked Then
            eDesmarca = True
            optMarca.Checked = False

            ' Skips the unticking when optMarca's handler has set eMarca and is still in progress.
            If eMarca Then Exit Sub

            Dim i As Integer

            For i = 0 To ListView1.Items.Count - 1 Step 1
                ListView1.Items(i).Checked = False
            Next

        End If

        ' Both flags are cleared on every call, including the unchecked case raised by the other
        ' handler.
        eDesmarca = False
        eMarca = False
    End Sub

    ''' <summary>
    ''' Ticks every row when this option becomes checked. It mirrors optDesmarca_CheckedChanged, and
    ''' eDesmarca stops it while that handler is in progress.
    ''' </summary>
    Private Sub optMarca_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles optMarca.CheckedChanged
        If optMarca.Checked Then
            eMarca = True
            optDesmarca.Checked = False

            If eDesmarca Then Exit Sub

            Dim i As Integer

            For i = 0 To ListView1.Items.Count - 1 Step 1
                ListView1.Items(i).Checked = True
            Next
        End If

        eDesmarca = False
        eMarca = False
    End Sub

    ''' <summary>
    ''' Joins the e-mails of the ticked rows with ";" and passes them to the task form. Each row
    ''' name is matched to the first contact with the same myFileAs. For example, ticked rows Ana
    ''' (a@x) and Rui (r@y) give "a@x;r@y".
    ''' </summary>
    Private Sub cmdOk_Click(sender As System.Object, e As System.EventArgs) Handles cmdOk.Click
        Dim i As Integer
        Dim s As Integer = 0
        Dim myEmail As String = ""

        If Principal.Vem_Task Then

            Dim minhaDescricao As String

            For i = 0 To ListView1.Items.Count - 1 Step 1

                If ListView1.Items(i).Checked Then

                    minhaDescricao = ""

                    minhaDescricao = ListView1.Items(i).Text
                    ' A ticked row with empty text ends the whole scan, so rows after it are
                    ' ignored.
                    If minhaDescricao = "" Then Exit For

                    For s = 1 To UBound(Principal.myTmpContactos)
                        If Principal.myTmpContactos(s).myFileAs = minhaDescricao Then

                            ' While myEmail is still empty, the next address replaces it. If the
                            ' first match has no e-mail and the second is r@y, the result is "r@y"
                            ' with no leading ";".
                            If myEmail = "" Then
                                myEmail = Principal.myTmpContactos(s).myEmail
                                Exit For
                            Else
                                myEmail = myEmail & ";" & Principal.myTmpContactos(s).myEmail
                                Exit For
                            End If

                        End If
                    Next
                End If
            Next
            myDadosContactos.Add_ContactoEmail(myEmail)
            Principal.Vem_Task = False
        End If
        ' The form is disposed even when Vem_Task is False, and in that case nothing is handed
        ' back.
        Me.Dispose()

    End Sub

    Private Sub cmdCancelar_Click(sender As System.Object, e As System.EventArgs) Handles cmdCancelar.Click
        ' Clears the flag that cmdOk checks before returning e-mails.
        Principal.Vem_Task = False
        Me.Dispose()
    End Sub

    Private Sub cmdExporta_Click(sender As System.Object, e As System.EventArgs) Handles cmdExporta.Click

        Dim i As Integer
        Dim s As Long
        Dim myCounter As Integer

        Dim myTmpEmail As String
        Dim temExiste As Boolean
        Dim myArrayContactosTMP() As Principal.myContactos
        Dim myArrayContactosENT() As Principal.myContactos
        Dim myOBJ_SQLServer As cSQL = New cSQL
        Dim myJ_ENTCounter As Long = Nothing
        Dim myENTCounter As Long = Nothing
        Dim readerEnts As SqlClient.SqlDataReader

        Try
            Cursor.Current = Cursors.WaitCursor
            ' DoEvents lets the wait cursor appear before the confirmation box and the database
            ' work.
            Application.DoEvents()

            If MsgBox("Pretende exportar os contatos para o MileVex?", MsgBoxStyle.YesNo, "Exportar Contatos") = MsgBoxResult.Yes Then

                myOBJ_SQLServer.SetSQLServer(Principal.PP.DataSource, Principal.PP.Database, Principal.PP.UserName, Principal.PP.Password, Principal.PP.IntegratedSecurity)
                temExiste = False

                For i = 0 To ListView1.Items.Count - 1
                    If ListView1.Items(i).Checked Then
                        temExiste = True
                        Exit For
                    End If
                Next

                ' Returning here keeps the form open, because it skips the Me.Close at the end.
                If Not temExiste Then Exit Sub

                ' Slot 0 stays unused and rows are stored from index 1, so UBound equals the
                ' number of rows read.
                ReDim myArrayContactosENT(0)

                myCounter = 0

                readerEnts = Nothing

                ' Loads the distinct EMAIL and EMAIL2 pairs of entity type 5 rows that are not
                ' marked EXTINTO and have at least one e-mail. These are the addresses a contact
                ' must not duplicate.
                Principal.mySQL = "SELECT DISTINCT ENT.EMAIL AS ENTEMAIL, ENT.EMAIL2 AS ENTEMAIL2 " &
                                    " FROM T_ENT " &
                                    " INNER JOIN ENT ON T_ENT.ID_T_ENT = ENT.ID_T_ENT " &
                                    " WHERE T_ENT.ID_T_ENT=5 " &
                                    " AND ((EMAIL <> '') OR (EMAIL2 <> '')) " &
                                    " AND (EXTINTO = 0)"

                Try
                    readerEnts = myOBJ_SQLServer.JExecuteSQL(Principal.mySQL, 0)

                    If Not IsNothing(readerEnts) Then
                        Do While readerEnts.Read = True
                            myCounter = myCounter + 1
                            ' The array grows by one slot per row. Both columns are trimmed, so
                            ' the comparisons below ignore padding spaces.
                            ReDim Preserve myArrayContactosENT(myCounter)
                            myArrayContactosENT(myCounter).myEmail = Trim(readerEnts("ENTEMAIL"))
                            myArrayContactosENT(myCounter).myEmail2 = Trim(readerEnts("ENTEMAIL2"))
                        Loop
                    End If
                Finally
                    If Not IsNothing(readerEnts) Then readerEnts.Close()
                    ' The connection is closed after every row has been read, or when reading fails.
                    myOBJ_SQLServer.SqlCloseConnection()
                End Try

                ' No existing e-mails were found, so every ticked row is exported. Each row is
                ' looked up in myTmpContactos by name.
                If myCounter = 0 Then
                    For i = 0 To ListView1.Items.Count - 1 Step 1
                        If ListView1.Items(i).Checked Then
                            For s = 1 To UBound(Principal.myTmpContactos)
                                If Principal.myTmpContactos(s).myFileAs = ListView1.Items(i).Text Then Exit For
                            Next
                            ' If no name matched, the For loop leaves s one past the end. For
                            ' example, with UBound 3 and no match, s is 4 and the row is skipped.
                            If s <= UBound(Principal.myTmpContactos) Then
                                With Principal.myTmpContactos(s)
                                    myJ_ENTCounter = myJ_ENTCounter + 1
                                    Principal.GravarENT_JENT(0, .myFileAs, .myMorada, .myLocalidade,
                                                   .myCPostal, .myTelefone1, .myTelefone2, .myFax,
                                                   "", 5, .myEmail, 0, "", .myEmail2, "", "ENT")
                                End With
                            End If
                        End If
                    Next
                    Cursor.Current = Cursors.Arrow

                    MsgBox("Foram exportados " & myJ_ENTCounter & " contactos do Outlook para o MileVex.", MsgBoxStyle.Information)
                    ' Closes the form straight away and returns, so the later summary and the
                    ' final Me.Close are not reached.
                    Me.Close()
                    Application.DoEvents()
                    Exit Sub
                End If

                ' Copies each ticked row's contact into a new array, indexed from 1 with s as the
                ' counter.
                ReDim myArrayContactosTMP(0)
                s = 0
                For i = 0 To ListView1.Items.Count - 1 Step 1

                    If ListView1.Items(i).Checked Then

                        Dim minhaDescricao As String = ""
                        Dim myContador As Integer

                        minhaDescricao = ListView1.Items(i).Text

                        If minhaDescricao = "" Then
                            Exit For
                        End If

                        s = s + 1
                        ReDim Preserve myArrayContactosTMP(s)

                        ' Fast path: it assumes row i belongs to contact i + 1. When sorting has
                        ' moved the rows, it falls back to a search by name.
                        If Principal.myTmpContactos(i + 1).myFileAs = minhaDescricao Then
                            myArrayContactosTMP(s).myFileAs = Principal.myTmpContactos(i + 1).myFileAs
                            myArrayContactosTMP(s).myMorada = Principal.myTmpContactos(i + 1).myMorada
                            myArrayContactosTMP(s).myLocalidade = Principal.myTmpContactos(i + 1).myLocalidade
                            myArrayContactosTMP(s).myCPostal = Principal.myTmpContactos(i + 1).myCPostal
                            myArrayContactosTMP(s).myTelefone1 = Principal.myTmpContactos(i + 1).myTelefone1
                            myArrayContactosTMP(s).myTelefone2 = Principal.myTmpContactos(i + 1).myTelefone2
                            myArrayContactosTMP(s).myFax = Principal.myTmpContactos(i + 1).myFax
                            myArrayContactosTMP(s).myEmail = Principal.myTmpContactos(i + 1).myEmail
                            myArrayContactosTMP(s).myEmail2 = Principal.myTmpContactos(i + 1).myEmail2
                        Else
                            For myContador = 1 To UBound(Principal.myTmpContactos)
                                If minhaDescricao = Principal.myTmpContactos(myContador).myFileAs Then

                                    myArrayContactosTMP(s).myFileAs = Principal.myTmpContactos(myContador).myFileAs
                                    myArrayContactosTMP(s).myMorada = Principal.myTmpContactos(myContador).myMorada
                                    myArrayContactosTMP(s).myLocalidade = Principal.myTmpContactos(myContador).myLocalidade
                                    myArrayContactosTMP(s).myCPostal = Principal.myTmpContactos(myContador).myCPostal
                                    myArrayContactosTMP(s).myTelefone1 = Principal.myTmpContactos(myContador).myTelefone1
                                    myArrayContactosTMP(s).myTelefone2 = Principal.myTmpContactos(myContador).myTelefone2
                                    myArrayContactosTMP(s).myFax = Principal.myTmpContactos(myContador).myFax
                                    myArrayContactosTMP(s).myEmail = Principal.myTmpContactos(myContador).myEmail
                                    myArrayContactosTMP(s).myEmail2 = Principal.myTmpContactos(myContador).myEmail2
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                Next

                ' Only the contact's myEmail is compared, against the EMAIL and EMAIL2 columns.
                ' Addresses written in this run are added to the list, so a second ticked contact
                ' with the same address is not exported.
                For myCounter = 1 To UBound(myArrayContactosTMP)

                    temExiste = False
                    myTmpEmail = ""
                    myTmpEmail = myArrayContactosTMP(myCounter).myEmail

                    For s = 1 To UBound(myArrayContactosENT)

                        ' The EMAIL column is compared even when the contact's e-mail is empty, so
                        ' an empty address matches a stored row with an empty EMAIL and a filled
                        ' EMAIL2. EMAIL2 is only compared when the address is not empty.
                        If myTmpEmail = myArrayContactosENT(s).myEmail OrElse (myTmpEmail <> "" AndAlso myTmpEmail = myArrayContactosENT(s).myEmail2) Then
                            temExiste = True
                            Exit For
                        End If

                    Next

                    If Not temExiste Then
                        myJ_ENTCounter = myJ_ENTCounter + 1
                        Principal.GravarENT_JENT(0, myArrayContactosTMP(myCounter).myFileAs,
                                       myArrayContactosTMP(myCounter).myMorada, myArrayContactosTMP(myCounter).myLocalidade,
                                       myArrayContactosTMP(myCounter).myCPostal, myArrayContactosTMP(myCounter).myTelefone1,
                                       myArrayContactosTMP(myCounter).myTelefone2, myArrayContactosTMP(myCounter).myFax,
                                       "", 5, myArrayContactosTMP(myCounter).myEmail, 0, "", myArrayContactosTMP(myCounter).myEmail2, "", "ENT")
                        If myTmpEmail <> "" Then
                            ReDim Preserve myArrayContactosENT(UBound(myArrayContactosENT) + 1)
                            myArrayContactosENT(UBound(myArrayContactosENT)).myEmail = myTmpEmail
                        End If
                    Else
                        ' Counts contacts skipped because their address already exists.
                        myENTCounter = myENTCounter + 1
                    End If
                Next

                Cursor.Current = Cursors.Arrow

                Erase myArrayContactosENT
                Erase myArrayContactosTMP

                ' Clear removes both the rows and the column, so the list is empty until
                ' Show_MyListView runs again.
                ListView1.Clear()

                myOBJ_SQLServer = Nothing
                readerEnts = Nothing
                Principal.mySQL = ""

                ' The counts choose the message. For example, 3 written and 0 skipped gives only
                ' the export message, 0 and 2 gives only the skipped message, and 3 and 2 gives
                ' both in one box.
                If (myENTCounter + myJ_ENTCounter) > 0 Then

                    If myJ_ENTCounter > 0 And myENTCounter = 0 Then
                        MsgBox("Foram exportados " & myJ_ENTCounter & " contactos do Outlook para o MileVex.", MsgBoxStyle.Information)
                    ElseIf myJ_ENTCounter = 0 And myENTCounter > 0 Then
                        MsgBox(myENTCounter & " contactos não foram exportados do Outlook porque já existem no MileVex.", MsgBoxStyle.Information)
                    End If

                    If myJ_ENTCounter > 0 And myENTCounter > 0 Then
                        MsgBox("Foram exportados " & myJ_ENTCounter & " contactos do Outlook para o MileVex." & vbNewLine & _
                               myENTCounter & " contactos não foram exportados do Outlook porque já existem no MileVex.", MsgBoxStyle.Information)
                    End If

                Else

                    MsgBox("Não foram exportados contactos do Outlook para o MileVex.", MsgBoxStyle.Information)

                End If

            Else

                ' Returning here after the user declines keeps the form open.
                MsgBox("A exportação foi cancelada.", MsgBoxStyle.Information, "Exportação Cancelada")

                Exit Sub

            End If

        Catch ex As Exception

            ' Errors are logged and reported, then the form closes below as it does after a normal
            ' export.
            Call M_Log.ProcessError("cmdExporta_Click WinForm_ExportarContactos", 0, ex.Message, ex.ToString, True, "")
            Cursor.Current = Cursors.Arrow
            MsgBox("Não foram exportados contactos do Outlook para o MileVex.", MsgBoxStyle.Exclamation)

        End Try

        Me.Close()
        Application.DoEvents()

    End Sub


End Class
