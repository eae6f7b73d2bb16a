Imports MileVex.ValdeRia
Imports MileVex.ValdeRiaLog

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class WinForm_ClassificarEmail
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Assigning a control to a WithEvents field attaches this form's Handles clauses to it.
    ''' Replacing the reference detaches them from the previous control.
    ''' </summary>
    Friend WithEvents cmbFicheiros As System.Windows.Forms.CheckedListBox
    Friend WithEvents txtDe As System.Windows.Forms.TextBox
    Friend WithEvents txtAssunto As System.Windows.Forms.TextBox
    Friend WithEvents cmbOrdenaClientes As System.Windows.Forms.ComboBox
    Friend WithEvents cmbActos As System.Windows.Forms.ComboBox
    Friend WithEvents cmbOrdenaPastas As System.Windows.Forms.ComboBox
    Friend WithEvents cmbProcessos As System.Windows.Forms.ComboBox
    Friend WithEvents cmbOrdenaProcessos As System.Windows.Forms.ComboBox
    Friend WithEvents cmbTarefas As System.Windows.Forms.ComboBox
    Friend WithEvents cmbPastas As System.Windows.Forms.ComboBox
    Friend WithEvents cmbClientes As System.Windows.Forms.ComboBox
    Friend WithEvents chkCorreioEnviado As System.Windows.Forms.CheckBox
    Friend WithEvents cmdClassificar As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cmdPesquisar As System.Windows.Forms.Button
    Friend WithEvents cmdPesquisar2 As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdPesquisar3 As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents lblMilevex As System.Windows.Forms.Label
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents ButFindActos As System.Windows.Forms.Button
    Friend WithEvents butFindTarefas As System.Windows.Forms.Button
    Friend WithEvents LabvPCT As System.Windows.Forms.Label
    Friend WithEvents cmdPesquisarPCT As System.Windows.Forms.Button
    Friend WithEvents cmbPCT As System.Windows.Forms.ComboBox
    Friend WithEvents cmbOrdenaPCT As System.Windows.Forms.ComboBox
    Friend WithEvents gbEMail As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdCancelar As System.Windows.Forms.Button
    Friend WithEvents lblWho As System.Windows.Forms.Label
    Friend WithEvents chkGetAll As System.Windows.Forms.CheckBox
    Friend WithEvents cmbAssunto As System.Windows.Forms.ComboBox
    Friend WithEvents cmbDe As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbData As System.Windows.Forms.ComboBox
    Friend WithEvents CMBADV As System.Windows.Forms.ComboBox
    Friend WithEvents CMBQuem As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents BTNAtualizar As System.Windows.Forms.Button
    Friend WithEvents chkUndoGetAll As System.Windows.Forms.CheckBox

    Private EClientes As Boolean
    Private EPContraria As Boolean
    Private myClienteChoice As String
    Private myPastaChoice As String
    Private myProcChoice As String
    Private myActoChoice As String
    Private myTarefaChoice As String
    Private OrdenaCombo As Boolean
    Private isFormLoading As Boolean
    ''' <summary>
    ''' Field initializers run before the constructor body, so this tooltip exists before
    ''' InitializeComponent creates the controls.
    ''' </summary>
    Private toolTip1 As New ToolTip()

    Private clickDe As Boolean
    Private clickAssunto As Boolean

    Private eGetEmail2ClassificarArray As Boolean
    Private eIncluiHistoric As Boolean
    Private IsProcessingEvent As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Reads the explorer's selection: one mail fills the sender, the subject and the attachments
    ''' (all ticked); several fill myEmail2Classify(1..n) and the sender and subject lists, whose
    ''' values are the mails' positions; none is refused. Then the date, who and lawyer lists, the
    ''' sort lists and, through BTNAtualizar, the clients and opposing parties.
    ''' </summary>
    Private Sub WinForm_ClassificarEmail_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' When no user is logged in (id 0), Load only shows the notice and returns, so the form
        ' stays open with every list empty.
        If ID_UTILIZADOR_CORRENTE = 0 Then
            MsgBox("Por favor, efectue o Login ", MsgBoxStyle.Information)
            Exit Sub
        End If
        Try
            ' Resetting the five shared selection indexes first means a value left from an earlier
            ' use of the form cannot carry into this one.
            Cli_ItemSelected = 0 : Pas_ItemSelected = 0 : Tar_ItemSelected = 0 : Proc_ItemSelected = 0 : Act_ItemSelected = 0
            ' The version is built from Major, Minor and Build only; for example, 2, 5 and 17 give
            ' " v2.5.17", and Revision is left out.
            myVersion = " v" & Reflection.Assembly.GetExecutingAssembly.GetName.Version.Major & "." & Reflection.Assembly.GetExecutingAssembly.GetName.Version.Minor & "." & Reflection.Assembly.GetExecutingAssembly.GetName.Version.Build
            lblMilevex.Text = "MileVex Emails" & myVersion
            lblWho.Text = "Login [" & Trim(GetLoginUtilizador) & "]"

            ' The selection is late-bound, and its Count and Item are 1-based, which is why every
            ' loop below starts at 1.
            Dim mySelection As Object = myApp.ActiveExplorer.Selection
            eGetEmail2ClassificarArray = False
            If mySelection.Count = 0 Then
                MsgBox("ATENÇÃO: Para executar a classificação de correio electrónico tem que ter uma mensagem seleccionada.", MsgBoxStyle.Exclamation)
                ' Closed once Load has returned: Mono ignores a Close made while the window loads.
                BeginInvoke(New MethodInvoker(AddressOf Close))
                Exit Sub
            End If
            ' The first selected item is taken before the branch, so in the several-mail case
            ' myItem still holds the first mail.
            myItem = mySelection.Item(1)
            If mySelection.Count = 1 Then
                ' txtAssunto is filled from mySubject only after IdentificaEmail(myItem) has run,
                ' so this call must come first.
                IdentificaEmail(myItem)
                txtDe.Text = myItem.SenderEmailAddress
                txtAssunto.Text = mySubject
                ' Attachments are also 1-based; only the file names are listed, in the mail's own
                ' order.
                For i As Integer = 1 To myItem.Attachments.Count
                    cmbFicheiros.Items.Add(myItem.Attachments.Item(i).FileName)
                Next
                chkGetAll.Checked = True
            Else
                eGetEmail2ClassificarArray = True
                ' ReDim to Count gives indices 0 to Count, and slot 0 is never filled; with three
                ' mails the array has four slots and 1 to 3 are used.
                ReDim myEmail2Classify(mySelection.Count)
                For i As Integer = 1 To mySelection.Count
                    Dim myMail As Object = mySelection.Item(i)
                    With myEmail2Classify(i)
                        .mySubject = Trim(myMail.Subject)
                        .mySenderName = myMail.SenderName
                        .SenderEmailAddress = myMail.SenderEmailAddress
                        ' The sent date is kept twice, once through Formata_myDataEmail and once
                        ' as the raw SentOn string, while ReceivedTime is stored as the mail
                        ' returns it.
                        .myDataEmail = Formata_myDataEmail(myMail.SentOn.ToString)
                        .myBody = myMail.Body
                        .mySentOn = myMail.SentOn.ToString
                        .ReceivedTime = myMail.ReceivedTime
                        ' The attachment names use the same 1-based layout with slot 0 empty; a
                        ' mail with no attachments gets a one-slot array and the loop does not
                        ' run.
                        ReDim .myAttach_FileName(myMail.Attachments.Count)
                        For j As Integer = 1 To myMail.Attachments.Count
                            .myAttach_FileName(j) = myMail.Attachments.Item(j).FileName
                        Next
                        .myGetEmail2Classificar = True
                    End With
                    ' The value i ties each sender and subject entry back to myEmail2Classify(i),
                    ' so a choice in either list can find its mail.
                    cmbDe.Items.Add(New ValueDescriptionPair(i, myMail.SenderEmailAddress))
                    cmbAssunto.Items.Add(New ValueDescriptionPair(i, Trim(myMail.Subject)))
                Next
            End If

            cmbData.Items.AddRange({"Data actual", "Data de recepção"})
            ' Index 0, the current date, is the default choice.
            cmbData.SelectedIndex = 0
            CMBQuem.Items.AddRange({"Ambos", "Responsável", "Sub-Responsável"})
            Fill_CmbADV(CMBADV)
            ' CheckUserIsAdv is only compared with zero and with the list values; when it is above
            ' zero, the loop selects the matching entry, and otherwise index 0 stays selected.
            Dim adv As Long = CheckUserIsAdv(ID_UTILIZADOR_CORRENTE)
            ' Index 1 selects "Responsável" as the default.
            CMBQuem.SelectedIndex = 1
            CMBADV.SelectedIndex = 0
            For i As Integer = 0 To CMBADV.Items.Count - 1
                ' The item values are read late-bound through .value; with adv = 7 and the entry
                ' at index 3 holding 7, SelectedIndex becomes 3, and if several entries match, the
                ' last one wins.
                If adv > 0 AndAlso CMBADV.Items(i).value = adv Then CMBADV.SelectedIndex = i
            Next

            eIncluiHistoric = IncluiHistoric(ID_UTILIZADOR_CORRENTE)
            ' isFormLoading is True only while the sort lists are filled and the refresh runs, so
            ' any code called in between can tell a load from a user action.
            isFormLoading = True
            OrdenaCombos(cmbOrdenaClientes)
            OrdenaCombos(cmbOrdenaPCT)
            OrdenaCombos(cmbOrdenaPastas)
            OrdenaCombos(cmbOrdenaProcessos)
            ' The refresh handler is called directly with empty arguments, which does the same
            ' work as a click on BTNAtualizar.
            BTNAtualizar_Click(BTNAtualizar, EventArgs.Empty)
            isFormLoading = False
            ' OrdenaCombo becomes True only here, after every step of Load has succeeded; an
            ' exception earlier leaves it False.
            OrdenaCombo = True
        Catch ex As Exception
            ' Every failure in Load is logged under this procedure name, and the form then stays
            ' open with whatever was filled before the error.
            M_Log.ProcessError("WinForm_ClassificarEmail_Load", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        End Try
    End Sub

    ''' <summary>A chosen client loads its folders, as cmbPCT_SelectedIndexChanged does for an opposing party.</summary>
    Private Sub cmbClientes_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbClientes.SelectedIndexChanged
        ' IsProcessingEvent makes any nested entry into this handler return at once, because
        ' clearing and refilling the dependent lists can raise further change events.
        If IsProcessingEvent Then Exit Sub
        IsProcessingEvent = True
        ' The folder, task, process and act lists are emptied and disabled on every change, even
        ' when the selection becomes Nothing, so no stale choice from the previous client is left.
        For Each myCmb In {cmbPastas, cmbTarefas, cmbProcessos, cmbActos}
            myCmb.Items.Clear()
            myCmb.Text = ""
            myCmb.Enabled = False
        Next
        Try
            If cmbClientes.SelectedItem IsNot Nothing Then
                ' Value holds the client number; a value of 0 or less loads nothing and leaves the
                ' folder list disabled.
                Cli_ItemSelected = CType(cmbClientes.SelectedItem, ValueDescriptionPair).Value
                ' Because of AndAlso, CarregaPastas is skipped for a client number of 0 or less,
                ' and the folder list and its sort list are enabled only when it returns True.
                If Cli_ItemSelected > 0 AndAlso CarregaPastas(cmbPastas, Cli_ItemSelected, False, True, False) Then
                    cmbPastas.Enabled = True
                    cmbOrdenaPastas.Enabled = True
                End If
            End If
        Catch ex As Exception
            ' A failure is logged and swallowed, so the dependent lists stay cleared and disabled.
            M_Log.ProcessError("WinForm_ClassificarEmail_cmbClientes_SelectedIndexChanged", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        Finally
            ' The guard is reset in Finally, so an exception cannot leave the handler blocked for
            ' the next change.
            IsProcessingEvent = False
        End Try
    End Sub

    ''' <summary>
    ''' This attribute makes the debugger step over Dispose by default.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Runs even if freeing the designer components throws, so the base form always releases
        ' its window handle and controls.
        Try
            ' The disposing flag is false when called from the finalizer, where other managed
            ' objects must not be touched. The components container may also be Nothing if the
            ' designer added nothing to it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
