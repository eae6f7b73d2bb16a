' The designer-generated part of a Windows Forms form declares its controls, a directory-search
' component and many private fields for the form's state. The constructor builds the form and then
' calls InitializeComponent to set up its contents. Dispose releases the component container
' before handing off to the base form. The private fields start at their type defaults and are not
' changed in this part.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class WinForm_CriaRules
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend WithEvents lets handlers bind to these controls through Handles clauses and lets
    ''' other code in the same assembly reach them; each stays Nothing until it is assigned.
    ''' </summary>
    Friend WithEvents cmbOrderPCsRule As System.Windows.Forms.ComboBox
    Friend WithEvents cmbPCsRule As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cmbOrderProRule As System.Windows.Forms.ComboBox
    Friend WithEvents cmbOrderPasRule As System.Windows.Forms.ComboBox
    Friend WithEvents cmbOrderCliRule As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents cmdPesquisar3 As System.Windows.Forms.Button
    Friend WithEvents cmdPesquisar2 As System.Windows.Forms.Button
    Friend WithEvents cmdPesquisar As System.Windows.Forms.Button
    Friend WithEvents cmbProcessosRule As System.Windows.Forms.ComboBox
    Friend WithEvents cmbPastasRule As System.Windows.Forms.ComboBox
    Friend WithEvents cmbClientesRule As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtEnderecoRule As System.Windows.Forms.TextBox
    Friend WithEvents TabPosClass As System.Windows.Forms.TabPage
    Friend WithEvents btnSavePosClassificacao As System.Windows.Forms.Button
    Friend WithEvents cmbPastaOutlookPos As System.Windows.Forms.ComboBox
    Friend WithEvents chkPosClass As System.Windows.Forms.CheckBox
    Friend WithEvents TabRotina As System.Windows.Forms.TabPage
    ''' <summary>
    ''' DirectorySearcher comes from System.DirectoryServices and is a component, not a visible
    ''' control, so it can be held in the form's component container.
    ''' </summary>
    Friend WithEvents DirectorySearcher1 As System.DirectoryServices.DirectorySearcher
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents BTN_TrataNomesClientes As System.Windows.Forms.Button
    Friend WithEvents BTN_GravaEmails As System.Windows.Forms.Button
    Friend WithEvents BTN_RelacaoEmails2Clientes As System.Windows.Forms.Button
    Friend WithEvents BTN_LeGravaAssuntoEmails As System.Windows.Forms.Button
    Friend WithEvents CHK1FASE As System.Windows.Forms.CheckBox
    Friend WithEvents LBLProcessa As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents TXTNomePasta As System.Windows.Forms.TextBox
    Friend WithEvents TBLClientes As System.Windows.Forms.Button
    Friend WithEvents GroupBox11 As System.Windows.Forms.GroupBox
    Friend WithEvents BTNAtualizar As System.Windows.Forms.Button
    Friend WithEvents CMBQuem As System.Windows.Forms.ComboBox
    Friend WithEvents CMBADV As System.Windows.Forms.ComboBox
    Friend WithEvents Button1 As System.Windows.Forms.Button

    ''' <summary>
    ''' Arrays declared without a size, such as this one, myTagAssunto and MyArrayNomes, are Nothing
    ''' until they are assigned or ReDim'ed, so indexing them before then throws.
    ''' </summary>
    Private myAuxRotina() As EDadosRotina
    Private myCounter As Long
    Private sSql As String
    Private myTagAssunto() As String
    Private counter As Integer
    Private myTAG_NPROC As Integer
    Private myTAG_PROCTRIB As Integer
    Private myTAG_PROCNCONTRATO As Integer
    Private myTAG_NPASTA As Integer
    Private myTAG_PASTANINTERNO As Integer
    Private myTAG_PASTACONTRATO As Integer
    Private myTAG_MSG As Integer
    ''' <summary>
    ''' Boolean flags start as False until code sets them.
    ''' </summary>
    Private eTagProcesso As Boolean
    Private eTagPasta As Boolean
    Private eNProcesso As Boolean
    Private eProcTribunal As Boolean
    Private eProcNContrato As Boolean
    Private eNPasta As Boolean
    Private eNPastaInterno As Boolean
    Private ePastaNContrato As Boolean

    ''' <summary>
    ''' String fields start as Nothing and Long fields start at 0 until they are assigned.
    ''' </summary>
    Private myTAG_EMAILDE As String
    Private myTAG_IDCLIENTE As Long
    Private myTAG_IDPASTA As Long
    Private myTAG_IDPROCESSO As Long
    Private myTAG_NOMECLIENTE As String
    Private myTAG_NOMEPASTA As String
    Private myTAG_NOMEPROCESSO As String
    ''' <summary>
    ''' Byte fields hold only 0 to 255, so assigning a larger or negative value raises an overflow
    ''' error.
    ''' </summary>
    Private myTAG_CRIARDILIGENCIA As Byte
    Private myTAG_ASSOCIARDILIGENCIA As Byte
    Private myTAG_QUALDILIGENCIA As String
    Private myTAG_EMAILDEDOMAIN As String
    Private myTAG_EMAILDEUSER As String
    Private myTAG_ItemSent As Byte
    Private myTAG_ItemSentDuration As Byte
    Private myTAG_ItemType As Integer
    Private myTAG_Classifica As Integer
    Private myTAG_PIR_ProcContrato As String
    Private myTAG_PIR_PasContrato As String
    Private myTAG_PIR_PasNInterno As String

    Private myTAG_PosClassifica As Byte
    Private myTAG_PosFolderID As String
    Private myTAG_PosFolderStoreID As String
    Private myTAG_PosFolderName As String

    Private Folder_PosName As String
    Private MyArrayNomes() As String
    Private eIncluiHistoricRule As Boolean
    ''' <summary>
    ''' Declared as Object, so any value can be stored here, and using its members needs a cast or
    ''' late binding.
    ''' </summary>
    Private namesSet As Object
    ''' <summary>
    ''' Starts as False when the form is constructed.
    ''' </summary>
    Private isFormLoading As Boolean

    ''' <summary>
    ''' The base Form is constructed first, so InitializeComponent can then create the form's
    ''' contents on a fully built form.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes the base Dispose run even if disposing the container throws.
        Try
            ' When disposing is False, the call comes from finalization and managed objects must
            ' not be touched; components is also checked because it may never have been created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
