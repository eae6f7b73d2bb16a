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
