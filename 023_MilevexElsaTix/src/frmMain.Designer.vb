<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.SaveFileDialogInjExp = New System.Windows.Forms.SaveFileDialog()
        Me.TabPageExportacao = New System.Windows.Forms.TabPage()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.butExportOK = New System.Windows.Forms.Button()
        Me.butExportKO = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtOrigFilePath = New System.Windows.Forms.TextBox()
        Me.txtOrigFileName = New System.Windows.Forms.TextBox()
        Me.TabPagePreview = New System.Windows.Forms.TabPage()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.butPreviewBack = New System.Windows.Forms.Button()
        Me.butPreviewNext = New System.Windows.Forms.Button()
        Me.TreeViewPreview = New System.Windows.Forms.TreeView()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.MenuItemActualizarArvore = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemExpandTree = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemExpandTreeFull = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemExpandTreeSelected = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemEditEntidade = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemErrosValidacao = New System.Windows.Forms.ToolStripMenuItem()
        Me.TabPageRequerido = New System.Windows.Forms.TabPage()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.butRequeridoBack = New System.Windows.Forms.Button()
        Me.butRequeridosNext = New System.Windows.Forms.Button()
        Me.gbIntervenientes = New System.Windows.Forms.GroupBox()
        Me.clbTiposIntervenientes = New System.Windows.Forms.CheckedListBox()
        Me.rbIntervProcesso = New System.Windows.Forms.RadioButton()
        Me.rbIntervPasta = New System.Windows.Forms.RadioButton()
        Me.rbRequeridos2 = New System.Windows.Forms.RadioButton()
        Me.gbParteContraria = New System.Windows.Forms.GroupBox()
        Me.ButGoFindPContrRequerido = New System.Windows.Forms.Button()
        Me.cmbPartesContrarias = New System.Windows.Forms.ComboBox()
        Me.rbRequeridos1 = New System.Windows.Forms.RadioButton()
        Me.TabPageRequerente = New System.Windows.Forms.TabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.butRequerenteNext = New System.Windows.Forms.Button()
        Me.gbRequerente = New System.Windows.Forms.GroupBox()
        Me.gbCliente = New System.Windows.Forms.GroupBox()
        Me.butGoFindPContr = New System.Windows.Forms.Button()
        Me.butGoFindCliente = New System.Windows.Forms.Button()
        Me.cmbSubCliente = New System.Windows.Forms.ComboBox()
        Me.cmbCliente = New System.Windows.Forms.ComboBox()
        Me.rbRequerente2 = New System.Windows.Forms.RadioButton()
        Me.rbRequerente1 = New System.Windows.Forms.RadioButton()
        Me.gbEscritorio = New System.Windows.Forms.GroupBox()
        Me.butGoFindMandatario = New System.Windows.Forms.Button()
        Me.cmbAdvRequerente = New System.Windows.Forms.ComboBox()
        Me.TabControlInjuncoes = New System.Windows.Forms.TabControl()
        Me.TabPageInjuncoes = New System.Windows.Forms.TabPage()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.labCtr = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.butInjuncoesBack = New System.Windows.Forms.Button()
        Me.butInjuncoesNext = New System.Windows.Forms.Button()
        Me.butResetInjuncoes = New System.Windows.Forms.Button()
        Me.butProcurar = New System.Windows.Forms.Button()
        Me.cmbInjuncaoEstado = New System.Windows.Forms.ComboBox()
        Me.GridInjuncoes = New System.Windows.Forms.DataGridView()
        Me.PBProgress = New System.Windows.Forms.ProgressBar()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TabPageExportacao.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPagePreview.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.TabPageRequerido.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.gbIntervenientes.SuspendLayout()
        Me.gbParteContraria.SuspendLayout()
        Me.TabPageRequerente.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.gbRequerente.SuspendLayout()
        Me.gbCliente.SuspendLayout()
        Me.gbEscritorio.SuspendLayout()
        Me.TabControlInjuncoes.SuspendLayout()
        Me.TabPageInjuncoes.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.GridInjuncoes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox7.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabPageExportacao
        '
        Me.TabPageExportacao.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.TabPageExportacao.Controls.Add(Me.GroupBox6)
        Me.TabPageExportacao.Controls.Add(Me.GroupBox1)
        Me.TabPageExportacao.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabPageExportacao.Location = New System.Drawing.Point(4, 25)
        Me.TabPageExportacao.Name = "TabPageExportacao"
        Me.TabPageExportacao.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageExportacao.Size = New System.Drawing.Size(685, 295)
        Me.TabPageExportacao.TabIndex = 3
        Me.TabPageExportacao.Text = "Exportação"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.butExportOK)
        Me.GroupBox6.Controls.Add(Me.butExportKO)
        Me.GroupBox6.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox6.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(679, 49)
        Me.GroupBox6.TabIndex = 22
        Me.GroupBox6.TabStop = False
        '
        'butExportOK
        '
        Me.butExportOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butExportOK.Image = My.Resources.Resources.ok_28x28
        Me.butExportOK.Location = New System.Drawing.Point(640, 10)
        Me.butExportOK.Name = "butExportOK"
        Me.butExportOK.Size = New System.Drawing.Size(33, 33)
        Me.butExportOK.TabIndex = 29
        Me.butExportOK.UseVisualStyleBackColor = True
        '
        'butExportKO
        '
        Me.butExportKO.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butExportKO.Image = My.Resources.Resources.apagar28x28
        Me.butExportKO.Location = New System.Drawing.Point(571, 10)
        Me.butExportKO.Name = "butExportKO"
        Me.butExportKO.Size = New System.Drawing.Size(33, 33)
        Me.butExportKO.TabIndex = 30
        Me.butExportKO.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtOrigFilePath)
        Me.GroupBox1.Controls.Add(Me.txtOrigFileName)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 58)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(669, 75)
        Me.GroupBox1.TabIndex = 21
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Ficheiro Exportado"
        '
        'txtOrigFilePath
        '
        Me.txtOrigFilePath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtOrigFilePath.Enabled = False
        Me.txtOrigFilePath.Location = New System.Drawing.Point(6, 19)
        Me.txtOrigFilePath.Name = "txtOrigFilePath"
        Me.txtOrigFilePath.Size = New System.Drawing.Size(289, 22)
        Me.txtOrigFilePath.TabIndex = 0
        '
        'txtOrigFileName
        '
        Me.txtOrigFileName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtOrigFileName.Enabled = False
        Me.txtOrigFileName.Location = New System.Drawing.Point(6, 45)
        Me.txtOrigFileName.Name = "txtOrigFileName"
        Me.txtOrigFileName.Size = New System.Drawing.Size(289, 22)
        Me.txtOrigFileName.TabIndex = 7
        '
        'TabPagePreview
        '
        Me.TabPagePreview.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.TabPagePreview.Controls.Add(Me.GroupBox5)
        Me.TabPagePreview.Controls.Add(Me.TreeViewPreview)
        Me.TabPagePreview.Controls.Add(Me.MenuStrip1)
        Me.TabPagePreview.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabPagePreview.Location = New System.Drawing.Point(4, 25)
        Me.TabPagePreview.Name = "TabPagePreview"
        Me.TabPagePreview.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPagePreview.Size = New System.Drawing.Size(685, 295)
        Me.TabPagePreview.TabIndex = 4
        Me.TabPagePreview.Text = "Previsão de Exportação"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.butPreviewBack)
        Me.GroupBox5.Controls.Add(Me.butPreviewNext)
        Me.GroupBox5.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox5.Location = New System.Drawing.Point(3, 27)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(679, 49)
        Me.GroupBox5.TabIndex = 24
        Me.GroupBox5.TabStop = False
        '
        'butPreviewBack
        '
        Me.butPreviewBack.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butPreviewBack.Image = My.Resources.Resources.PREVIOUS_28x28
        Me.butPreviewBack.Location = New System.Drawing.Point(601, 10)
        Me.butPreviewBack.Name = "butPreviewBack"
        Me.butPreviewBack.Size = New System.Drawing.Size(33, 33)
        Me.butPreviewBack.TabIndex = 25
        Me.butPreviewBack.UseVisualStyleBackColor = True
        '
        'butPreviewNext
        '
        Me.butPreviewNext.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butPreviewNext.Image = My.Resources.Resources.NEXT_28x28
        Me.butPreviewNext.Location = New System.Drawing.Point(640, 10)
        Me.butPreviewNext.Name = "butPreviewNext"
        Me.butPreviewNext.Size = New System.Drawing.Size(33, 33)
        Me.butPreviewNext.TabIndex = 24
        Me.butPreviewNext.UseVisualStyleBackColor = True
        '
        'TreeViewPreview
        '
        Me.TreeViewPreview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TreeViewPreview.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TreeViewPreview.LabelEdit = True
        Me.TreeViewPreview.Location = New System.Drawing.Point(8, 86)
        Me.TreeViewPreview.Name = "TreeViewPreview"
        Me.TreeViewPreview.Size = New System.Drawing.Size(669, 200)
        Me.TreeViewPreview.TabIndex = 22
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.Color.Transparent
        Me.MenuStrip1.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItemActualizarArvore, Me.MenuItemExpandTree, Me.MenuItemEditEntidade, Me.MenuItemErrosValidacao})
        Me.MenuStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.MenuStrip1.Location = New System.Drawing.Point(3, 3)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(679, 24)
        Me.MenuStrip1.TabIndex = 25
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'MenuItemActualizarArvore
        '
        Me.MenuItemActualizarArvore.Name = "MenuItemActualizarArvore"
        Me.MenuItemActualizarArvore.Size = New System.Drawing.Size(157, 20)
        Me.MenuItemActualizarArvore.Text = "Actualizar Dados da Árvore"
        '
        'MenuItemExpandTree
        '
        Me.MenuItemExpandTree.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItemExpandTreeFull, Me.MenuItemExpandTreeSelected})
        Me.MenuItemExpandTree.Name = "MenuItemExpandTree"
        Me.MenuItemExpandTree.Size = New System.Drawing.Size(153, 20)
        Me.MenuItemExpandTree.Text = "Expandir Ramos da Árvore"
        '
        'MenuItemExpandTreeFull
        '
        Me.MenuItemExpandTreeFull.Name = "MenuItemExpandTreeFull"
        Me.MenuItemExpandTreeFull.Size = New System.Drawing.Size(142, 22)
        Me.MenuItemExpandTreeFull.Text = "Todos"
        '
        'MenuItemExpandTreeSelected
        '
        Me.MenuItemExpandTreeSelected.Name = "MenuItemExpandTreeSelected"
        Me.MenuItemExpandTreeSelected.Size = New System.Drawing.Size(142, 22)
        Me.MenuItemExpandTreeSelected.Text = "Selecionado"
        '
        'MenuItemEditEntidade
        '
        Me.MenuItemEditEntidade.Name = "MenuItemEditEntidade"
        Me.MenuItemEditEntidade.Size = New System.Drawing.Size(163, 20)
        Me.MenuItemEditEntidade.Text = "Editar Entidade Selecionada"
        Me.MenuItemEditEntidade.Visible = False
        '
        'MenuItemErrosValidacao
        '
        Me.MenuItemErrosValidacao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.MenuItemErrosValidacao.Name = "MenuItemErrosValidacao"
        Me.MenuItemErrosValidacao.Size = New System.Drawing.Size(196, 20)
        Me.MenuItemErrosValidacao.Text = "9999 Avisos/Erros de Validação"
        '
        'TabPageRequerido
        '
        Me.TabPageRequerido.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.TabPageRequerido.Controls.Add(Me.GroupBox3)
        Me.TabPageRequerido.Controls.Add(Me.gbIntervenientes)
        Me.TabPageRequerido.Controls.Add(Me.rbRequeridos2)
        Me.TabPageRequerido.Controls.Add(Me.gbParteContraria)
        Me.TabPageRequerido.Controls.Add(Me.rbRequeridos1)
        Me.TabPageRequerido.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabPageRequerido.Location = New System.Drawing.Point(4, 25)
        Me.TabPageRequerido.Name = "TabPageRequerido"
        Me.TabPageRequerido.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageRequerido.Size = New System.Drawing.Size(685, 295)
        Me.TabPageRequerido.TabIndex = 1
        Me.TabPageRequerido.Text = "Requeridos"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.butRequeridoBack)
        Me.GroupBox3.Controls.Add(Me.butRequeridosNext)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox3.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(679, 49)
        Me.GroupBox3.TabIndex = 16
        Me.GroupBox3.TabStop = False
        '
        'butRequeridoBack
        '
        Me.butRequeridoBack.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butRequeridoBack.Image = My.Resources.Resources.PREVIOUS_28x28
        Me.butRequeridoBack.Location = New System.Drawing.Point(596, 10)
        Me.butRequeridoBack.Name = "butRequeridoBack"
        Me.butRequeridoBack.Size = New System.Drawing.Size(33, 33)
        Me.butRequeridoBack.TabIndex = 17
        Me.butRequeridoBack.UseVisualStyleBackColor = True
        '
        'butRequeridosNext
        '
        Me.butRequeridosNext.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butRequeridosNext.Image = My.Resources.Resources.NEXT_28x28
        Me.butRequeridosNext.Location = New System.Drawing.Point(635, 10)
        Me.butRequeridosNext.Name = "butRequeridosNext"
        Me.butRequeridosNext.Size = New System.Drawing.Size(33, 33)
        Me.butRequeridosNext.TabIndex = 16
        Me.butRequeridosNext.UseVisualStyleBackColor = True
        '
        'gbIntervenientes
        '
        Me.gbIntervenientes.Controls.Add(Me.clbTiposIntervenientes)
        Me.gbIntervenientes.Controls.Add(Me.rbIntervProcesso)
        Me.gbIntervenientes.Controls.Add(Me.rbIntervPasta)
        Me.gbIntervenientes.Location = New System.Drawing.Point(8, 174)
        Me.gbIntervenientes.Name = "gbIntervenientes"
        Me.gbIntervenientes.Size = New System.Drawing.Size(669, 108)
        Me.gbIntervenientes.TabIndex = 13
        Me.gbIntervenientes.TabStop = False
        '
        'clbTiposIntervenientes
        '
        Me.clbTiposIntervenientes.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.clbTiposIntervenientes.FormattingEnabled = True
        Me.clbTiposIntervenientes.Items.AddRange(New Object() {"1111", "2222", "3333"})
        Me.clbTiposIntervenientes.Location = New System.Drawing.Point(81, 19)
        Me.clbTiposIntervenientes.Name = "clbTiposIntervenientes"
        Me.clbTiposIntervenientes.Size = New System.Drawing.Size(582, 70)
        Me.clbTiposIntervenientes.TabIndex = 15
        '
        'rbIntervProcesso
        '
        Me.rbIntervProcesso.AutoSize = True
        Me.rbIntervProcesso.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rbIntervProcesso.Location = New System.Drawing.Point(6, 42)
        Me.rbIntervProcesso.Name = "rbIntervProcesso"
        Me.rbIntervProcesso.Size = New System.Drawing.Size(69, 17)
        Me.rbIntervProcesso.TabIndex = 14
        Me.rbIntervProcesso.TabStop = True
        Me.rbIntervProcesso.Text = "Processo"
        Me.rbIntervProcesso.UseVisualStyleBackColor = True
        '
        'rbIntervPasta
        '
        Me.rbIntervPasta.AutoSize = True
        Me.rbIntervPasta.Checked = True
        Me.rbIntervPasta.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rbIntervPasta.Location = New System.Drawing.Point(6, 19)
        Me.rbIntervPasta.Name = "rbIntervPasta"
        Me.rbIntervPasta.Size = New System.Drawing.Size(51, 17)
        Me.rbIntervPasta.TabIndex = 13
        Me.rbIntervPasta.TabStop = True
        Me.rbIntervPasta.Text = "Pasta"
        Me.rbIntervPasta.UseVisualStyleBackColor = True
        '
        'rbRequeridos2
        '
        Me.rbRequeridos2.AutoSize = True
        Me.rbRequeridos2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rbRequeridos2.Location = New System.Drawing.Point(8, 151)
        Me.rbRequeridos2.Name = "rbRequeridos2"
        Me.rbRequeridos2.Size = New System.Drawing.Size(97, 17)
        Me.rbRequeridos2.TabIndex = 12
        Me.rbRequeridos2.TabStop = True
        Me.rbRequeridos2.Text = "Intervenientes"
        Me.rbRequeridos2.UseVisualStyleBackColor = True
        '
        'gbParteContraria
        '
        Me.gbParteContraria.Controls.Add(Me.ButGoFindPContrRequerido)
        Me.gbParteContraria.Controls.Add(Me.cmbPartesContrarias)
        Me.gbParteContraria.Location = New System.Drawing.Point(8, 90)
        Me.gbParteContraria.Name = "gbParteContraria"
        Me.gbParteContraria.Size = New System.Drawing.Size(669, 55)
        Me.gbParteContraria.TabIndex = 10
        Me.gbParteContraria.TabStop = False
        '
        'ButGoFindPContrRequerido
        '
        Me.ButGoFindPContrRequerido.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButGoFindPContrRequerido.Location = New System.Drawing.Point(635, 19)
        Me.ButGoFindPContrRequerido.Name = "ButGoFindPContrRequerido"
        Me.ButGoFindPContrRequerido.Size = New System.Drawing.Size(28, 21)
        Me.ButGoFindPContrRequerido.TabIndex = 11
        Me.ButGoFindPContrRequerido.Text = "..."
        Me.ButGoFindPContrRequerido.UseVisualStyleBackColor = True
        '
        'cmbPartesContrarias
        '
        Me.cmbPartesContrarias.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPartesContrarias.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbPartesContrarias.FormattingEnabled = True
        Me.cmbPartesContrarias.Location = New System.Drawing.Point(6, 19)
        Me.cmbPartesContrarias.Name = "cmbPartesContrarias"
        Me.cmbPartesContrarias.Size = New System.Drawing.Size(623, 21)
        Me.cmbPartesContrarias.TabIndex = 10
        '
        'rbRequeridos1
        '
        Me.rbRequeridos1.AutoSize = True
        Me.rbRequeridos1.Checked = True
        Me.rbRequeridos1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rbRequeridos1.Location = New System.Drawing.Point(8, 67)
        Me.rbRequeridos1.Name = "rbRequeridos1"
        Me.rbRequeridos1.Size = New System.Drawing.Size(157, 17)
        Me.rbRequeridos1.TabIndex = 0
        Me.rbRequeridos1.TabStop = True
        Me.rbRequeridos1.Text = "Entidade (Parte-Contrária)"
        Me.rbRequeridos1.UseVisualStyleBackColor = True
        '
        'TabPageRequerente
        '
        Me.TabPageRequerente.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.TabPageRequerente.Controls.Add(Me.GroupBox2)
        Me.TabPageRequerente.Controls.Add(Me.gbRequerente)
        Me.TabPageRequerente.Controls.Add(Me.gbEscritorio)
        Me.TabPageRequerente.Location = New System.Drawing.Point(4, 25)
        Me.TabPageRequerente.Name = "TabPageRequerente"
        Me.TabPageRequerente.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageRequerente.Size = New System.Drawing.Size(685, 295)
        Me.TabPageRequerente.TabIndex = 0
        Me.TabPageRequerente.Text = "Requerente"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.butRequerenteNext)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox2.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(679, 49)
        Me.GroupBox2.TabIndex = 8
        Me.GroupBox2.TabStop = False
        '
        'butRequerenteNext
        '
        Me.butRequerenteNext.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butRequerenteNext.Image = My.Resources.Resources.NEXT_28x28
        Me.butRequerenteNext.Location = New System.Drawing.Point(635, 11)
        Me.butRequerenteNext.Name = "butRequerenteNext"
        Me.butRequerenteNext.Size = New System.Drawing.Size(33, 33)
        Me.butRequerenteNext.TabIndex = 8
        Me.butRequerenteNext.UseVisualStyleBackColor = True
        '
        'gbRequerente
        '
        Me.gbRequerente.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.gbRequerente.Controls.Add(Me.gbCliente)
        Me.gbRequerente.Controls.Add(Me.rbRequerente2)
        Me.gbRequerente.Controls.Add(Me.rbRequerente1)
        Me.gbRequerente.Enabled = False
        Me.gbRequerente.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbRequerente.Location = New System.Drawing.Point(8, 50)
        Me.gbRequerente.Name = "gbRequerente"
        Me.gbRequerente.Size = New System.Drawing.Size(669, 125)
        Me.gbRequerente.TabIndex = 0
        Me.gbRequerente.TabStop = False
        '
        'gbCliente
        '
        Me.gbCliente.Controls.Add(Me.butGoFindPContr)
        Me.gbCliente.Controls.Add(Me.butGoFindCliente)
        Me.gbCliente.Controls.Add(Me.cmbSubCliente)
        Me.gbCliente.Controls.Add(Me.cmbCliente)
        Me.gbCliente.Enabled = False
        Me.gbCliente.Location = New System.Drawing.Point(6, 55)
        Me.gbCliente.Name = "gbCliente"
        Me.gbCliente.Size = New System.Drawing.Size(657, 62)
        Me.gbCliente.TabIndex = 2
        Me.gbCliente.TabStop = False
        '
        'butGoFindPContr
        '
        Me.butGoFindPContr.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butGoFindPContr.Location = New System.Drawing.Point(623, 34)
        Me.butGoFindPContr.Name = "butGoFindPContr"
        Me.butGoFindPContr.Size = New System.Drawing.Size(28, 21)
        Me.butGoFindPContr.TabIndex = 5
        Me.butGoFindPContr.Text = "..."
        Me.butGoFindPContr.UseVisualStyleBackColor = True
        '
        'butGoFindCliente
        '
        Me.butGoFindCliente.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butGoFindCliente.Location = New System.Drawing.Point(623, 11)
        Me.butGoFindCliente.Name = "butGoFindCliente"
        Me.butGoFindCliente.Size = New System.Drawing.Size(28, 21)
        Me.butGoFindCliente.TabIndex = 3
        Me.butGoFindCliente.Text = "..."
        Me.butGoFindCliente.UseVisualStyleBackColor = True
        '
        'cmbSubCliente
        '
        Me.cmbSubCliente.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSubCliente.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbSubCliente.FormattingEnabled = True
        Me.cmbSubCliente.Location = New System.Drawing.Point(6, 35)
        Me.cmbSubCliente.Name = "cmbSubCliente"
        Me.cmbSubCliente.Size = New System.Drawing.Size(611, 21)
        Me.cmbSubCliente.TabIndex = 4
        '
        'cmbCliente
        '
        Me.cmbCliente.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCliente.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbCliente.FormattingEnabled = True
        Me.cmbCliente.Location = New System.Drawing.Point(6, 12)
        Me.cmbCliente.Name = "cmbCliente"
        Me.cmbCliente.Size = New System.Drawing.Size(611, 21)
        Me.cmbCliente.TabIndex = 2
        '
        'rbRequerente2
        '
        Me.rbRequerente2.AutoSize = True
        Me.rbRequerente2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rbRequerente2.Location = New System.Drawing.Point(6, 35)
        Me.rbRequerente2.Name = "rbRequerente2"
        Me.rbRequerente2.Size = New System.Drawing.Size(60, 17)
        Me.rbRequerente2.TabIndex = 1
        Me.rbRequerente2.Text = "Cliente"
        Me.rbRequerente2.UseVisualStyleBackColor = True
        '
        'rbRequerente1
        '
        Me.rbRequerente1.AutoSize = True
        Me.rbRequerente1.Checked = True
        Me.rbRequerente1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rbRequerente1.Location = New System.Drawing.Point(6, 12)
        Me.rbRequerente1.Name = "rbRequerente1"
        Me.rbRequerente1.Size = New System.Drawing.Size(72, 17)
        Me.rbRequerente1.TabIndex = 0
        Me.rbRequerente1.TabStop = True
        Me.rbRequerente1.Text = "Escritório"
        Me.rbRequerente1.UseVisualStyleBackColor = True
        '
        'gbEscritorio
        '
        Me.gbEscritorio.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.gbEscritorio.Controls.Add(Me.butGoFindMandatario)
        Me.gbEscritorio.Controls.Add(Me.cmbAdvRequerente)
        Me.gbEscritorio.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbEscritorio.Location = New System.Drawing.Point(8, 181)
        Me.gbEscritorio.Name = "gbEscritorio"
        Me.gbEscritorio.Size = New System.Drawing.Size(669, 54)
        Me.gbEscritorio.TabIndex = 6
        Me.gbEscritorio.TabStop = False
        Me.gbEscritorio.Text = "Mandatário"
        '
        'butGoFindMandatario
        '
        Me.butGoFindMandatario.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butGoFindMandatario.Location = New System.Drawing.Point(629, 19)
        Me.butGoFindMandatario.Name = "butGoFindMandatario"
        Me.butGoFindMandatario.Size = New System.Drawing.Size(28, 21)
        Me.butGoFindMandatario.TabIndex = 7
        Me.butGoFindMandatario.Text = "..."
        Me.butGoFindMandatario.UseVisualStyleBackColor = True
        '
        'cmbAdvRequerente
        '
        Me.cmbAdvRequerente.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAdvRequerente.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbAdvRequerente.FormattingEnabled = True
        Me.cmbAdvRequerente.Location = New System.Drawing.Point(6, 19)
        Me.cmbAdvRequerente.Name = "cmbAdvRequerente"
        Me.cmbAdvRequerente.Size = New System.Drawing.Size(617, 21)
        Me.cmbAdvRequerente.TabIndex = 6
        '
        'TabControlInjuncoes
        '
        Me.TabControlInjuncoes.Appearance = System.Windows.Forms.TabAppearance.FlatButtons
        Me.TabControlInjuncoes.Controls.Add(Me.TabPageRequerente)
        Me.TabControlInjuncoes.Controls.Add(Me.TabPageRequerido)
        Me.TabControlInjuncoes.Controls.Add(Me.TabPageInjuncoes)
        Me.TabControlInjuncoes.Controls.Add(Me.TabPagePreview)
        Me.TabControlInjuncoes.Controls.Add(Me.TabPageExportacao)
        Me.TabControlInjuncoes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlInjuncoes.Location = New System.Drawing.Point(0, 40)
        Me.TabControlInjuncoes.Name = "TabControlInjuncoes"
        Me.TabControlInjuncoes.SelectedIndex = 0
        Me.TabControlInjuncoes.Size = New System.Drawing.Size(693, 324)
        Me.TabControlInjuncoes.SizeMode = System.Windows.Forms.TabSizeMode.FillToRight
        Me.TabControlInjuncoes.TabIndex = 1
        Me.TabControlInjuncoes.TabStop = False
        '
        'TabPageInjuncoes
        '
        Me.TabPageInjuncoes.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.TabPageInjuncoes.Controls.Add(Me.Label3)
        Me.TabPageInjuncoes.Controls.Add(Me.labCtr)
        Me.TabPageInjuncoes.Controls.Add(Me.GroupBox4)
        Me.TabPageInjuncoes.Controls.Add(Me.butResetInjuncoes)
        Me.TabPageInjuncoes.Controls.Add(Me.butProcurar)
        Me.TabPageInjuncoes.Controls.Add(Me.cmbInjuncaoEstado)
        Me.TabPageInjuncoes.Controls.Add(Me.GridInjuncoes)
        Me.TabPageInjuncoes.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabPageInjuncoes.Location = New System.Drawing.Point(4, 25)
        Me.TabPageInjuncoes.Name = "TabPageInjuncoes"
        Me.TabPageInjuncoes.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageInjuncoes.Size = New System.Drawing.Size(685, 295)
        Me.TabPageInjuncoes.TabIndex = 5
        Me.TabPageInjuncoes.Text = "Injunções"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label3.Location = New System.Drawing.Point(11, 76)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(101, 13)
        Me.Label3.TabIndex = 27
        Me.Label3.Text = "Estado Injunções :"
        '
        'labCtr
        '
        Me.labCtr.AutoSize = True
        Me.labCtr.Location = New System.Drawing.Point(608, 96)
        Me.labCtr.Name = "labCtr"
        Me.labCtr.Size = New System.Drawing.Size(40, 13)
        Me.labCtr.TabIndex = 26
        Me.labCtr.Text = "Label3"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.butInjuncoesBack)
        Me.GroupBox4.Controls.Add(Me.butInjuncoesNext)
        Me.GroupBox4.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox4.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(679, 49)
        Me.GroupBox4.TabIndex = 21
        Me.GroupBox4.TabStop = False
        '
        'butInjuncoesBack
        '
        Me.butInjuncoesBack.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butInjuncoesBack.Image = My.Resources.Resources.PREVIOUS_28x28
        Me.butInjuncoesBack.Location = New System.Drawing.Point(601, 10)
        Me.butInjuncoesBack.Name = "butInjuncoesBack"
        Me.butInjuncoesBack.Size = New System.Drawing.Size(33, 33)
        Me.butInjuncoesBack.TabIndex = 22
        Me.butInjuncoesBack.UseVisualStyleBackColor = True
        '
        'butInjuncoesNext
        '
        Me.butInjuncoesNext.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butInjuncoesNext.Image = My.Resources.Resources.NEXT_28x28
        Me.butInjuncoesNext.Location = New System.Drawing.Point(640, 10)
        Me.butInjuncoesNext.Name = "butInjuncoesNext"
        Me.butInjuncoesNext.Size = New System.Drawing.Size(33, 33)
        Me.butInjuncoesNext.TabIndex = 21
        Me.butInjuncoesNext.UseVisualStyleBackColor = True
        '
        'butResetInjuncoes
        '
        Me.butResetInjuncoes.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butResetInjuncoes.Location = New System.Drawing.Point(617, 72)
        Me.butResetInjuncoes.Name = "butResetInjuncoes"
        Me.butResetInjuncoes.Size = New System.Drawing.Size(59, 21)
        Me.butResetInjuncoes.TabIndex = 23
        Me.butResetInjuncoes.Text = "Reset"
        Me.butResetInjuncoes.UseVisualStyleBackColor = True
        '
        'butProcurar
        '
        Me.butProcurar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butProcurar.Location = New System.Drawing.Point(552, 71)
        Me.butProcurar.Name = "butProcurar"
        Me.butProcurar.Size = New System.Drawing.Size(59, 21)
        Me.butProcurar.TabIndex = 19
        Me.butProcurar.Text = "Procurar"
        Me.butProcurar.UseVisualStyleBackColor = True
        '
        'cmbInjuncaoEstado
        '
        Me.cmbInjuncaoEstado.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbInjuncaoEstado.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbInjuncaoEstado.FormattingEnabled = True
        Me.cmbInjuncaoEstado.Location = New System.Drawing.Point(118, 72)
        Me.cmbInjuncaoEstado.Name = "cmbInjuncaoEstado"
        Me.cmbInjuncaoEstado.Size = New System.Drawing.Size(125, 21)
        Me.cmbInjuncaoEstado.TabIndex = 18
        '
        'GridInjuncoes
        '
        Me.GridInjuncoes.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridInjuncoes.Location = New System.Drawing.Point(7, 128)
        Me.GridInjuncoes.Name = "GridInjuncoes"
        Me.GridInjuncoes.Size = New System.Drawing.Size(671, 161)
        Me.GridInjuncoes.StandardTab = True
        Me.GridInjuncoes.TabIndex = 20
        '
        'PBProgress
        '
        Me.PBProgress.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PBProgress.Location = New System.Drawing.Point(0, 364)
        Me.PBProgress.Name = "PBProgress"
        Me.PBProgress.Size = New System.Drawing.Size(693, 10)
        Me.PBProgress.TabIndex = 4
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.Label4)
        Me.GroupBox7.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox7.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(693, 40)
        Me.GroupBox7.TabIndex = 34
        Me.GroupBox7.TabStop = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label4.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(46, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(179, Byte), Integer))
        Me.Label4.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label4.Location = New System.Drawing.Point(6, 12)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(403, 21)
        Me.Label4.TabIndex = 33
        Me.Label4.Text = "INJUNÇÕES EM LOTE - UTILITÁRIO DE EXPORTAÇÃO"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(693, 374)
        Me.Controls.Add(Me.TabControlInjuncoes)
        Me.Controls.Add(Me.GroupBox7)
        Me.Controls.Add(Me.PBProgress)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " Injunções em Lote  - Utilitário de Exportação - v2.6"
        Me.TabPageExportacao.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPagePreview.ResumeLayout(False)
        Me.TabPagePreview.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.TabPageRequerido.ResumeLayout(False)
        Me.TabPageRequerido.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.gbIntervenientes.ResumeLayout(False)
        Me.gbIntervenientes.PerformLayout()
        Me.gbParteContraria.ResumeLayout(False)
        Me.TabPageRequerente.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.gbRequerente.ResumeLayout(False)
        Me.gbRequerente.PerformLayout()
        Me.gbCliente.ResumeLayout(False)
        Me.gbEscritorio.ResumeLayout(False)
        Me.TabControlInjuncoes.ResumeLayout(False)
        Me.TabPageInjuncoes.ResumeLayout(False)
        Me.TabPageInjuncoes.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        CType(Me.GridInjuncoes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SaveFileDialogInjExp As System.Windows.Forms.SaveFileDialog
    Friend WithEvents TabPageExportacao As System.Windows.Forms.TabPage
    Friend WithEvents butExportKO As System.Windows.Forms.Button
    Friend WithEvents butExportOK As System.Windows.Forms.Button
    Friend WithEvents txtOrigFilePath As System.Windows.Forms.TextBox
    Friend WithEvents TabPagePreview As System.Windows.Forms.TabPage
    Friend WithEvents TreeViewPreview As System.Windows.Forms.TreeView
    Friend WithEvents TabPageRequerido As System.Windows.Forms.TabPage
    Friend WithEvents gbIntervenientes As System.Windows.Forms.GroupBox
    Friend WithEvents clbTiposIntervenientes As System.Windows.Forms.CheckedListBox
    Friend WithEvents rbIntervProcesso As System.Windows.Forms.RadioButton
    Friend WithEvents rbIntervPasta As System.Windows.Forms.RadioButton
    Friend WithEvents rbRequeridos2 As System.Windows.Forms.RadioButton
    Friend WithEvents gbParteContraria As System.Windows.Forms.GroupBox
    Friend WithEvents ButGoFindPContrRequerido As System.Windows.Forms.Button
    Friend WithEvents cmbPartesContrarias As System.Windows.Forms.ComboBox
    Friend WithEvents rbRequeridos1 As System.Windows.Forms.RadioButton
    Friend WithEvents TabPageRequerente As System.Windows.Forms.TabPage
    Friend WithEvents gbEscritorio As System.Windows.Forms.GroupBox
    Friend WithEvents butGoFindMandatario As System.Windows.Forms.Button
    Friend WithEvents cmbAdvRequerente As System.Windows.Forms.ComboBox
    Friend WithEvents TabControlInjuncoes As System.Windows.Forms.TabControl
    Friend WithEvents butRequeridoBack As System.Windows.Forms.Button
    Friend WithEvents butRequeridosNext As System.Windows.Forms.Button
    Friend WithEvents butRequerenteNext As System.Windows.Forms.Button
    Friend WithEvents butPreviewBack As System.Windows.Forms.Button
    Friend WithEvents butPreviewNext As System.Windows.Forms.Button
    Friend WithEvents gbRequerente As System.Windows.Forms.GroupBox
    Friend WithEvents gbCliente As System.Windows.Forms.GroupBox
    Friend WithEvents rbRequerente2 As System.Windows.Forms.RadioButton
    Friend WithEvents rbRequerente1 As System.Windows.Forms.RadioButton
    Friend WithEvents txtOrigFileName As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbSubCliente As System.Windows.Forms.ComboBox
    Friend WithEvents cmbCliente As System.Windows.Forms.ComboBox
    Friend WithEvents butGoFindCliente As System.Windows.Forms.Button
    Friend WithEvents butGoFindPContr As System.Windows.Forms.Button
    Friend WithEvents TabPageInjuncoes As System.Windows.Forms.TabPage
    Friend WithEvents GridInjuncoes As System.Windows.Forms.DataGridView
    Friend WithEvents cmbInjuncaoEstado As System.Windows.Forms.ComboBox
    Friend WithEvents butProcurar As System.Windows.Forms.Button
    Friend WithEvents butInjuncoesBack As System.Windows.Forms.Button
    Friend WithEvents butInjuncoesNext As System.Windows.Forms.Button
    Friend WithEvents butResetInjuncoes As System.Windows.Forms.Button
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents MenuItemActualizarArvore As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemExpandTree As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemEditEntidade As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemErrosValidacao As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemExpandTreeFull As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemExpandTreeSelected As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents labCtr As System.Windows.Forms.Label
    Friend WithEvents PBProgress As System.Windows.Forms.ProgressBar
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

End Class
