Partial Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyClass.New()

        'Necessário para o suporte do Windows Form Designer
        If (container IsNot Nothing) Then
            container.Add(Me)
        End If

    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New(Globals.Factory.GetRibbonFactory())

        'O Windows Form Designer requer essa chamada.
        Me.InitializeComponent()

    End Sub

    'Libera os recursos que estão sendo usados
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Obrigatório pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.MileVex = Me.Factory.CreateRibbonTab
        Me.Group1 = Me.Factory.CreateRibbonGroup
        Me.btnLogin = Me.Factory.CreateRibbonButton
        Me.btnClassificarEmail = Me.Factory.CreateRibbonButton
        Me.btnClassificarEmailFiltro = Me.Factory.CreateRibbonButton
        Me.btnRegras = Me.Factory.CreateRibbonButton
        Me.btnNovaTarefa = Me.Factory.CreateRibbonButton
        Me.btnEmailsClassificados = Me.Factory.CreateRibbonButton
        Me.btnRegrasGo = Me.Factory.CreateRibbonButton
        Me.MileVex.SuspendLayout()
        Me.Group1.SuspendLayout()
        '
        'MileVex
        '
        Me.MileVex.Groups.Add(Me.Group1)
        Me.MileVex.Label = "MileVex"
        Me.MileVex.Name = "MileVex"
        '
        'Group1
        '
        Me.Group1.Items.Add(Me.btnLogin)
        Me.Group1.Items.Add(Me.btnClassificarEmail)
        Me.Group1.Items.Add(Me.btnClassificarEmailFiltro)
        Me.Group1.Items.Add(Me.btnRegras)
        Me.Group1.Items.Add(Me.btnNovaTarefa)
        Me.Group1.Items.Add(Me.btnEmailsClassificados)
        Me.Group1.Items.Add(Me.btnRegrasGo)
        Me.Group1.Name = "Group1"
        '
        'btnLogin
        '
        Me.btnLogin.Description = "Identificação do Utilizador"
        Me.btnLogin.Image = My.Resources.Resources.tools16x16
        Me.btnLogin.Label = "Login"
        Me.btnLogin.Name = "btnLogin"
        Me.btnLogin.ShowImage = True
        '
        'btnClassificarEmail
        '
        Me.btnClassificarEmail.Description = "Classificar email do Outlook para o MileVex"
        Me.btnClassificarEmail.Image = My.Resources.Resources.classificar_email_16x16
        Me.btnClassificarEmail.Label = "Classificar Email"
        Me.btnClassificarEmail.Name = "btnClassificarEmail"
        Me.btnClassificarEmail.ShowImage = True
        '
        'btnClassificarEmailFiltro
        '
        Me.btnClassificarEmailFiltro.Description = "Classificação de email do Outlook para o MileVex"
        Me.btnClassificarEmailFiltro.Image = My.Resources.Resources.classificar_email_16x16
        Me.btnClassificarEmailFiltro.Label = "Classificar Email - Filtro"
        Me.btnClassificarEmailFiltro.Name = "btnClassificarEmailFiltro"
        Me.btnClassificarEmailFiltro.ShowImage = True
        '
        'btnRegras
        '
        Me.btnRegras.Description = "Criar Regras de classificação automática  de Emails para o MileVex"
        Me.btnRegras.Image = My.Resources.Resources.regras_16x16
        Me.btnRegras.Label = "Regras"
        Me.btnRegras.Name = "btnRegras"
        Me.btnRegras.ShowImage = True
        '
        'btnNovaTarefa
        '
        Me.btnNovaTarefa.Description = "Criar Tarefas no Outlook que fiquem lançadas no MileVex e no Calendário de ambos os programas"
        Me.btnNovaTarefa.Image = My.Resources.Resources.calendario_16x16
        Me.btnNovaTarefa.Label = "Nova Diligência - Calendário"
        Me.btnNovaTarefa.Name = "btnNovaTarefa"
        Me.btnNovaTarefa.ShowImage = True
        '
        'btnEmailsClassificados
        '
        Me.btnEmailsClassificados.Description = "Consulta de Emails Classificados para o MileVex"
        Me.btnEmailsClassificados.Image = My.Resources.Resources.consultar_16x16
        Me.btnEmailsClassificados.Label = "Emails Classificados"
        Me.btnEmailsClassificados.Name = "btnEmailsClassificados"
        Me.btnEmailsClassificados.ShowImage = True
        '
        'btnRegrasGo
        '
        Me.btnRegrasGo.Description = "Processar Regras do Utilizador para o MileVex"
        Me.btnRegrasGo.Image = My.Resources.Resources.regras_16x16
        Me.btnRegrasGo.Label = "Regras - Processa"
        Me.btnRegrasGo.Name = "btnRegrasGo"
        Me.btnRegrasGo.ShowImage = True
        Me.btnRegrasGo.SuperTip = "Processamento de Regras do Utilizador sobre as mensagens do dia corrente"
        '
        'Ribbon1
        '
        Me.Name = "Ribbon1"
        Me.RibbonType = "Microsoft.Outlook.Explorer"
        Me.Tabs.Add(Me.MileVex)
        Me.MileVex.ResumeLayout(False)
        Me.MileVex.PerformLayout()
        Me.Group1.ResumeLayout(False)
        Me.Group1.PerformLayout()

    End Sub

    Friend WithEvents MileVex As Microsoft.Office.Tools.Ribbon.RibbonTab
    Friend WithEvents Group1 As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents btnLogin As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnClassificarEmail As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnClassificarEmailFiltro As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnRegras As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnNovaTarefa As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnEmailsClassificados As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnRegrasGo As Microsoft.Office.Tools.Ribbon.RibbonButton
End Class

<System.Diagnostics.DebuggerNonUserCode()> _
<System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "16.0.0.0")> _
Friend NotInheritable Class ThisRibbonCollection
    Inherits Microsoft.Office.Tools.Ribbon.RibbonCollectionBase

    <System.Diagnostics.DebuggerNonUserCode()> _
    Friend ReadOnly Property Ribbon1() As Ribbon1
        Get
            Return Me.GetRibbon(Of Ribbon1)()
        End Get
    End Property

    Friend Sub New(ByVal factory As Microsoft.Office.Tools.Ribbon.RibbonFactory)
        MyBase.New(factory)
    End Sub

    Default Friend ReadOnly Property Item(ByVal inspector As Microsoft.Office.Interop.Outlook.Inspector) As ThisRibbonCollection
        Get
            Return Me.GetRibbonContextCollection(Of ThisRibbonCollection)(inspector)
        End Get
    End Property

    Default Friend ReadOnly Property Item(ByVal explorer As Microsoft.Office.Interop.Outlook.Explorer) As ThisRibbonCollection
        Get
            Return Me.GetRibbonContextCollection(Of ThisRibbonCollection)(explorer)
        End Get
    End Property
End Class
