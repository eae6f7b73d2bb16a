<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Main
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_Main))
        Me.TabControlWordTagsConfig = New System.Windows.Forms.TabControl()
        Me.TabPageGeneralConfig = New System.Windows.Forms.TabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtReplaceChar = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkUserTagsAlias = New System.Windows.Forms.CheckBox()
        Me.RBReplace0 = New System.Windows.Forms.RadioButton()
        Me.RBReplace1 = New System.Windows.Forms.RadioButton()
        Me.RBReplace2 = New System.Windows.Forms.RadioButton()
        Me.TabPageListTagsDB = New System.Windows.Forms.TabPage()
        Me.GridWordTagsRefDB = New System.Windows.Forms.DataGridView()
        Me.MenuListaTagsDB = New System.Windows.Forms.MenuStrip()
        Me.AdicionarAPalavrasChaveDBToolMenuListaTagsDB = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportarToolListaTagsDB = New System.Windows.Forms.ToolStripMenuItem()
        Me.XlsToolMenuListaTagsDB = New System.Windows.Forms.ToolStripMenuItem()
        Me.TxtToolMenuListaTagsDB = New System.Windows.Forms.ToolStripMenuItem()
        Me.FilterToolListaTagsDB = New System.Windows.Forms.ToolStripTextBox()
        Me.TabPageUserDefinedTagsDB = New System.Windows.Forms.TabPage()
        Me.DataGridUserDefinedTagDB = New System.Windows.Forms.DataGridView()
        Me.MenuUserTagsDB = New System.Windows.Forms.MenuStrip()
        Me.AdicionarLinhaToolMenuUserTagsDB = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoverLinhaToolMenuUserTagsDB = New System.Windows.Forms.ToolStripMenuItem()
        Me.ValidarToolMenuUserTagsDB = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportarToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.XlsToolMenuUserTagsDB = New System.Windows.Forms.ToolStripMenuItem()
        Me.TxtToolMenuUserTagsDB = New System.Windows.Forms.ToolStripMenuItem()
        Me.ColectorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TabPageUserDefinedTagsUser = New System.Windows.Forms.TabPage()
        Me.DataGridUserDefinedTagUser = New System.Windows.Forms.DataGridView()
        Me.MenuUserTagsUser = New System.Windows.Forms.MenuStrip()
        Me.AdicionarLinhaToolMenuUserTagsUser = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoverLinhaToolMenuUserTagsUser = New System.Windows.Forms.ToolStripMenuItem()
        Me.ValidarToolMenuUserTagsUser = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportarToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.XlsToolMenuUserTagsUser = New System.Windows.Forms.ToolStripMenuItem()
        Me.TxtToolMenuUserTagsUser = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuMain = New System.Windows.Forms.MenuStrip()
        Me.GravarToolMenuMain = New System.Windows.Forms.ToolStripMenuItem()
        Me.SairToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GravarESairToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TabControlWordTagsConfig.SuspendLayout()
        Me.TabPageGeneralConfig.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPageListTagsDB.SuspendLayout()
        CType(Me.GridWordTagsRefDB, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuListaTagsDB.SuspendLayout()
        Me.TabPageUserDefinedTagsDB.SuspendLayout()
        CType(Me.DataGridUserDefinedTagDB, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuUserTagsDB.SuspendLayout()
        Me.TabPageUserDefinedTagsUser.SuspendLayout()
        CType(Me.DataGridUserDefinedTagUser, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuUserTagsUser.SuspendLayout()
        Me.MenuMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControlWordTagsConfig
        '
        Me.TabControlWordTagsConfig.Controls.Add(Me.TabPageGeneralConfig)
        Me.TabControlWordTagsConfig.Controls.Add(Me.TabPageListTagsDB)
        Me.TabControlWordTagsConfig.Controls.Add(Me.TabPageUserDefinedTagsDB)
        Me.TabControlWordTagsConfig.Controls.Add(Me.TabPageUserDefinedTagsUser)
        Me.TabControlWordTagsConfig.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlWordTagsConfig.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabControlWordTagsConfig.Location = New System.Drawing.Point(0, 24)
        Me.TabControlWordTagsConfig.Name = "TabControlWordTagsConfig"
        Me.TabControlWordTagsConfig.SelectedIndex = 0
        Me.TabControlWordTagsConfig.Size = New System.Drawing.Size(589, 234)
        Me.TabControlWordTagsConfig.TabIndex = 0
        '
        'TabPageGeneralConfig
        '
        Me.TabPageGeneralConfig.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.TabPageGeneralConfig.Controls.Add(Me.GroupBox2)
        Me.TabPageGeneralConfig.Controls.Add(Me.GroupBox1)
        Me.TabPageGeneralConfig.Location = New System.Drawing.Point(4, 22)
        Me.TabPageGeneralConfig.Name = "TabPageGeneralConfig"
        Me.TabPageGeneralConfig.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageGeneralConfig.Size = New System.Drawing.Size(581, 208)
        Me.TabPageGeneralConfig.TabIndex = 0
        Me.TabPageGeneralConfig.Text = "Configurações Gerais"
        Me.TabPageGeneralConfig.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.txtReplaceChar)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 160)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(567, 40)
        Me.GroupBox2.TabIndex = 6
        Me.GroupBox2.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(140, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Caracter de substituição : "
        '
        'txtReplaceChar
        '
        Me.txtReplaceChar.Location = New System.Drawing.Point(152, 11)
        Me.txtReplaceChar.MaxLength = 1
        Me.txtReplaceChar.Name = "txtReplaceChar"
        Me.txtReplaceChar.Size = New System.Drawing.Size(20, 22)
        Me.txtReplaceChar.TabIndex = 3
        Me.txtReplaceChar.Text = "_"
        Me.txtReplaceChar.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkUserTagsAlias)
        Me.GroupBox1.Controls.Add(Me.RBReplace0)
        Me.GroupBox1.Controls.Add(Me.RBReplace1)
        Me.GroupBox1.Controls.Add(Me.RBReplace2)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(565, 148)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        '
        'chkUserTagsAlias
        '
        Me.chkUserTagsAlias.AutoSize = True
        Me.chkUserTagsAlias.Location = New System.Drawing.Point(9, 111)
        Me.chkUserTagsAlias.Name = "chkUserTagsAlias"
        Me.chkUserTagsAlias.Size = New System.Drawing.Size(255, 17)
        Me.chkUserTagsAlias.TabIndex = 3
        Me.chkUserTagsAlias.Text = "Substituir Palavras Chave de Utilizador (User)"
        Me.chkUserTagsAlias.UseVisualStyleBackColor = True
        '
        'RBReplace0
        '
        Me.RBReplace0.AutoSize = True
        Me.RBReplace0.Checked = True
        Me.RBReplace0.Location = New System.Drawing.Point(9, 21)
        Me.RBReplace0.Name = "RBReplace0"
        Me.RBReplace0.Size = New System.Drawing.Size(384, 17)
        Me.RBReplace0.TabIndex = 0
        Me.RBReplace0.TabStop = True
        Me.RBReplace0.Text = "Substituição Completa (Verifica todas as palavras chave possiveis) (DB)"
        Me.RBReplace0.UseVisualStyleBackColor = True
        '
        'RBReplace1
        '
        Me.RBReplace1.AutoSize = True
        Me.RBReplace1.Location = New System.Drawing.Point(9, 47)
        Me.RBReplace1.Name = "RBReplace1"
        Me.RBReplace1.Size = New System.Drawing.Size(440, 17)
        Me.RBReplace1.TabIndex = 1
        Me.RBReplace1.TabStop = True
        Me.RBReplace1.Text = "Substituição Contextual (Verifica as palavras chave no contexto da Entidade) (DB)"
        Me.RBReplace1.UseVisualStyleBackColor = True
        '
        'RBReplace2
        '
        Me.RBReplace2.AutoSize = True
        Me.RBReplace2.Location = New System.Drawing.Point(9, 71)
        Me.RBReplace2.Name = "RBReplace2"
        Me.RBReplace2.Size = New System.Drawing.Size(425, 17)
        Me.RBReplace2.TabIndex = 2
        Me.RBReplace2.Text = "Substituição Explicita (Verifica as palavras chave definidas pelo utilizador) (DB)"
        Me.RBReplace2.UseVisualStyleBackColor = True
        '
        'TabPageListTagsDB
        '
        Me.TabPageListTagsDB.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.TabPageListTagsDB.Controls.Add(Me.GridWordTagsRefDB)
        Me.TabPageListTagsDB.Controls.Add(Me.MenuListaTagsDB)
        Me.TabPageListTagsDB.Location = New System.Drawing.Point(4, 22)
        Me.TabPageListTagsDB.Name = "TabPageListTagsDB"
        Me.TabPageListTagsDB.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageListTagsDB.Size = New System.Drawing.Size(581, 208)
        Me.TabPageListTagsDB.TabIndex = 2
        Me.TabPageListTagsDB.Text = "Lista Palavras Chave (DB)"
        Me.TabPageListTagsDB.UseVisualStyleBackColor = True
        '
        'GridWordTagsRefDB
        '
        Me.GridWordTagsRefDB.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridWordTagsRefDB.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridWordTagsRefDB.Location = New System.Drawing.Point(3, 28)
        Me.GridWordTagsRefDB.Name = "GridWordTagsRefDB"
        Me.GridWordTagsRefDB.Size = New System.Drawing.Size(575, 177)
        Me.GridWordTagsRefDB.TabIndex = 9
        Me.GridWordTagsRefDB.Tag = "Lista Palavras Chave (DB)"
        '
        'MenuListaTagsDB
        '
        Me.MenuListaTagsDB.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.MenuListaTagsDB.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AdicionarAPalavrasChaveDBToolMenuListaTagsDB, Me.ExportarToolListaTagsDB, Me.FilterToolListaTagsDB})
        Me.MenuListaTagsDB.Location = New System.Drawing.Point(3, 3)
        Me.MenuListaTagsDB.Name = "MenuListaTagsDB"
        Me.MenuListaTagsDB.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.MenuListaTagsDB.Size = New System.Drawing.Size(575, 25)
        Me.MenuListaTagsDB.TabIndex = 8
        Me.MenuListaTagsDB.Text = "MenuStrip4"
        '
        'AdicionarAPalavrasChaveDBToolMenuListaTagsDB
        '
        Me.AdicionarAPalavrasChaveDBToolMenuListaTagsDB.Image = CType(resources.GetObject("AdicionarAPalavrasChaveDBToolMenuListaTagsDB.Image"), System.Drawing.Image)
        Me.AdicionarAPalavrasChaveDBToolMenuListaTagsDB.Name = "AdicionarAPalavrasChaveDBToolMenuListaTagsDB"
        Me.AdicionarAPalavrasChaveDBToolMenuListaTagsDB.Size = New System.Drawing.Size(202, 21)
        Me.AdicionarAPalavrasChaveDBToolMenuListaTagsDB.Text = "Adicionar a «Palavras Chave (DB)»"
        '
        'ExportarToolListaTagsDB
        '
        Me.ExportarToolListaTagsDB.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.XlsToolMenuListaTagsDB, Me.TxtToolMenuListaTagsDB})
        Me.ExportarToolListaTagsDB.Image = CType(resources.GetObject("ExportarToolListaTagsDB.Image"), System.Drawing.Image)
        Me.ExportarToolListaTagsDB.Name = "ExportarToolListaTagsDB"
        Me.ExportarToolListaTagsDB.Size = New System.Drawing.Size(77, 21)
        Me.ExportarToolListaTagsDB.Text = "Exportar"
        '
        'XlsToolMenuListaTagsDB
        '
        Me.XlsToolMenuListaTagsDB.Name = "XlsToolMenuListaTagsDB"
        Me.XlsToolMenuListaTagsDB.Size = New System.Drawing.Size(152, 22)
        Me.XlsToolMenuListaTagsDB.Text = "*.xls"
        '
        'TxtToolMenuListaTagsDB
        '
        Me.TxtToolMenuListaTagsDB.Name = "TxtToolMenuListaTagsDB"
        Me.TxtToolMenuListaTagsDB.Size = New System.Drawing.Size(152, 22)
        Me.TxtToolMenuListaTagsDB.Text = "*.txt"
        '
        'FilterToolListaTagsDB
        '
        Me.FilterToolListaTagsDB.Name = "FilterToolListaTagsDB"
        Me.FilterToolListaTagsDB.Size = New System.Drawing.Size(100, 21)
        '
        'TabPageUserDefinedTagsDB
        '
        Me.TabPageUserDefinedTagsDB.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.TabPageUserDefinedTagsDB.Controls.Add(Me.DataGridUserDefinedTagDB)
        Me.TabPageUserDefinedTagsDB.Controls.Add(Me.MenuUserTagsDB)
        Me.TabPageUserDefinedTagsDB.Location = New System.Drawing.Point(4, 22)
        Me.TabPageUserDefinedTagsDB.Name = "TabPageUserDefinedTagsDB"
        Me.TabPageUserDefinedTagsDB.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageUserDefinedTagsDB.Size = New System.Drawing.Size(581, 208)
        Me.TabPageUserDefinedTagsDB.TabIndex = 1
        Me.TabPageUserDefinedTagsDB.Text = "Palavras Chave (DB)"
        Me.TabPageUserDefinedTagsDB.UseVisualStyleBackColor = True
        '
        'DataGridUserDefinedTagDB
        '
        Me.DataGridUserDefinedTagDB.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridUserDefinedTagDB.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridUserDefinedTagDB.Location = New System.Drawing.Point(3, 27)
        Me.DataGridUserDefinedTagDB.Name = "DataGridUserDefinedTagDB"
        Me.DataGridUserDefinedTagDB.Size = New System.Drawing.Size(575, 178)
        Me.DataGridUserDefinedTagDB.TabIndex = 8
        Me.DataGridUserDefinedTagDB.Tag = "Palavras Chave (DB)"
        '
        'MenuUserTagsDB
        '
        Me.MenuUserTagsDB.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.MenuUserTagsDB.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AdicionarLinhaToolMenuUserTagsDB, Me.RemoverLinhaToolMenuUserTagsDB, Me.ValidarToolMenuUserTagsDB, Me.ExportarToolStripMenuItem, Me.ColectorToolStripMenuItem})
        Me.MenuUserTagsDB.Location = New System.Drawing.Point(3, 3)
        Me.MenuUserTagsDB.Name = "MenuUserTagsDB"
        Me.MenuUserTagsDB.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.MenuUserTagsDB.Size = New System.Drawing.Size(575, 24)
        Me.MenuUserTagsDB.TabIndex = 7
        Me.MenuUserTagsDB.Text = "MenuStrip2"
        '
        'AdicionarLinhaToolMenuUserTagsDB
        '
        Me.AdicionarLinhaToolMenuUserTagsDB.Image = CType(resources.GetObject("AdicionarLinhaToolMenuUserTagsDB.Image"), System.Drawing.Image)
        Me.AdicionarLinhaToolMenuUserTagsDB.Name = "AdicionarLinhaToolMenuUserTagsDB"
        Me.AdicionarLinhaToolMenuUserTagsDB.Size = New System.Drawing.Size(107, 20)
        Me.AdicionarLinhaToolMenuUserTagsDB.Text = "Adicionar Linha"
        '
        'RemoverLinhaToolMenuUserTagsDB
        '
        Me.RemoverLinhaToolMenuUserTagsDB.Image = CType(resources.GetObject("RemoverLinhaToolMenuUserTagsDB.Image"), System.Drawing.Image)
        Me.RemoverLinhaToolMenuUserTagsDB.Name = "RemoverLinhaToolMenuUserTagsDB"
        Me.RemoverLinhaToolMenuUserTagsDB.Size = New System.Drawing.Size(106, 20)
        Me.RemoverLinhaToolMenuUserTagsDB.Text = "Remover Linha"
        '
        'ValidarToolMenuUserTagsDB
        '
        Me.ValidarToolMenuUserTagsDB.Image = CType(resources.GetObject("ValidarToolMenuUserTagsDB.Image"), System.Drawing.Image)
        Me.ValidarToolMenuUserTagsDB.Name = "ValidarToolMenuUserTagsDB"
        Me.ValidarToolMenuUserTagsDB.Size = New System.Drawing.Size(67, 20)
        Me.ValidarToolMenuUserTagsDB.Text = "Validar"
        '
        'ExportarToolStripMenuItem
        '
        Me.ExportarToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.XlsToolMenuUserTagsDB, Me.TxtToolMenuUserTagsDB})
        Me.ExportarToolStripMenuItem.Image = CType(resources.GetObject("ExportarToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ExportarToolStripMenuItem.Name = "ExportarToolStripMenuItem"
        Me.ExportarToolStripMenuItem.Size = New System.Drawing.Size(77, 20)
        Me.ExportarToolStripMenuItem.Text = "Exportar"
        '
        'XlsToolMenuUserTagsDB
        '
        Me.XlsToolMenuUserTagsDB.Name = "XlsToolMenuUserTagsDB"
        Me.XlsToolMenuUserTagsDB.Size = New System.Drawing.Size(152, 22)
        Me.XlsToolMenuUserTagsDB.Text = "*.xls"
        '
        'TxtToolMenuUserTagsDB
        '
        Me.TxtToolMenuUserTagsDB.Name = "TxtToolMenuUserTagsDB"
        Me.TxtToolMenuUserTagsDB.Size = New System.Drawing.Size(152, 22)
        Me.TxtToolMenuUserTagsDB.Text = "*.txt"
        '
        'ColectorToolStripMenuItem
        '
        Me.ColectorToolStripMenuItem.Image = CType(resources.GetObject("ColectorToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ColectorToolStripMenuItem.Name = "ColectorToolStripMenuItem"
        Me.ColectorToolStripMenuItem.Size = New System.Drawing.Size(115, 20)
        Me.ColectorToolStripMenuItem.Text = "Colector Learner"
        '
        'TabPageUserDefinedTagsUser
        '
        Me.TabPageUserDefinedTagsUser.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.TabPageUserDefinedTagsUser.Controls.Add(Me.DataGridUserDefinedTagUser)
        Me.TabPageUserDefinedTagsUser.Controls.Add(Me.MenuUserTagsUser)
        Me.TabPageUserDefinedTagsUser.Location = New System.Drawing.Point(4, 22)
        Me.TabPageUserDefinedTagsUser.Name = "TabPageUserDefinedTagsUser"
        Me.TabPageUserDefinedTagsUser.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageUserDefinedTagsUser.Size = New System.Drawing.Size(581, 208)
        Me.TabPageUserDefinedTagsUser.TabIndex = 3
        Me.TabPageUserDefinedTagsUser.Text = "Palavras Chave  (User)"
        Me.TabPageUserDefinedTagsUser.UseVisualStyleBackColor = True
        '
        'DataGridUserDefinedTagUser
        '
        Me.DataGridUserDefinedTagUser.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridUserDefinedTagUser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridUserDefinedTagUser.Location = New System.Drawing.Point(3, 27)
        Me.DataGridUserDefinedTagUser.Name = "DataGridUserDefinedTagUser"
        Me.DataGridUserDefinedTagUser.Size = New System.Drawing.Size(575, 178)
        Me.DataGridUserDefinedTagUser.TabIndex = 10
        Me.DataGridUserDefinedTagUser.Tag = "Palavras Chaver (User)"
        '
        'MenuUserTagsUser
        '
        Me.MenuUserTagsUser.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.MenuUserTagsUser.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AdicionarLinhaToolMenuUserTagsUser, Me.RemoverLinhaToolMenuUserTagsUser, Me.ValidarToolMenuUserTagsUser, Me.ExportarToolStripMenuItem1})
        Me.MenuUserTagsUser.Location = New System.Drawing.Point(3, 3)
        Me.MenuUserTagsUser.Name = "MenuUserTagsUser"
        Me.MenuUserTagsUser.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.MenuUserTagsUser.Size = New System.Drawing.Size(575, 24)
        Me.MenuUserTagsUser.TabIndex = 9
        Me.MenuUserTagsUser.Text = "MenuStrip3"
        '
        'AdicionarLinhaToolMenuUserTagsUser
        '
        Me.AdicionarLinhaToolMenuUserTagsUser.Image = CType(resources.GetObject("AdicionarLinhaToolMenuUserTagsUser.Image"), System.Drawing.Image)
        Me.AdicionarLinhaToolMenuUserTagsUser.Name = "AdicionarLinhaToolMenuUserTagsUser"
        Me.AdicionarLinhaToolMenuUserTagsUser.Size = New System.Drawing.Size(107, 20)
        Me.AdicionarLinhaToolMenuUserTagsUser.Text = "Adicionar Linha"
        '
        'RemoverLinhaToolMenuUserTagsUser
        '
        Me.RemoverLinhaToolMenuUserTagsUser.Image = CType(resources.GetObject("RemoverLinhaToolMenuUserTagsUser.Image"), System.Drawing.Image)
        Me.RemoverLinhaToolMenuUserTagsUser.Name = "RemoverLinhaToolMenuUserTagsUser"
        Me.RemoverLinhaToolMenuUserTagsUser.Size = New System.Drawing.Size(106, 20)
        Me.RemoverLinhaToolMenuUserTagsUser.Text = "Remover Linha"
        '
        'ValidarToolMenuUserTagsUser
        '
        Me.ValidarToolMenuUserTagsUser.Image = CType(resources.GetObject("ValidarToolMenuUserTagsUser.Image"), System.Drawing.Image)
        Me.ValidarToolMenuUserTagsUser.Name = "ValidarToolMenuUserTagsUser"
        Me.ValidarToolMenuUserTagsUser.Size = New System.Drawing.Size(67, 20)
        Me.ValidarToolMenuUserTagsUser.Text = "Validar"
        '
        'ExportarToolStripMenuItem1
        '
        Me.ExportarToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.XlsToolMenuUserTagsUser, Me.TxtToolMenuUserTagsUser})
        Me.ExportarToolStripMenuItem1.Image = CType(resources.GetObject("ExportarToolStripMenuItem1.Image"), System.Drawing.Image)
        Me.ExportarToolStripMenuItem1.Name = "ExportarToolStripMenuItem1"
        Me.ExportarToolStripMenuItem1.Size = New System.Drawing.Size(77, 20)
        Me.ExportarToolStripMenuItem1.Text = "Exportar"
        '
        'XlsToolMenuUserTagsUser
        '
        Me.XlsToolMenuUserTagsUser.Name = "XlsToolMenuUserTagsUser"
        Me.XlsToolMenuUserTagsUser.Size = New System.Drawing.Size(109, 22)
        Me.XlsToolMenuUserTagsUser.Text = "*.xls"
        '
        'TxtToolMenuUserTagsUser
        '
        Me.TxtToolMenuUserTagsUser.Name = "TxtToolMenuUserTagsUser"
        Me.TxtToolMenuUserTagsUser.Size = New System.Drawing.Size(109, 22)
        Me.TxtToolMenuUserTagsUser.Text = "*.txt"
        '
        'MenuMain
        '
        Me.MenuMain.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.MenuMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SairToolStripMenuItem, Me.GravarESairToolStripMenuItem, Me.GravarToolMenuMain})
        Me.MenuMain.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.MenuMain.Location = New System.Drawing.Point(0, 0)
        Me.MenuMain.Name = "MenuMain"
        Me.MenuMain.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.MenuMain.Size = New System.Drawing.Size(589, 24)
        Me.MenuMain.TabIndex = 3
        Me.MenuMain.Text = "MenuStrip1"
        '
        'GravarToolMenuMain
        '
        Me.GravarToolMenuMain.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.GravarToolMenuMain.Image = CType(resources.GetObject("GravarToolMenuMain.Image"), System.Drawing.Image)
        Me.GravarToolMenuMain.Name = "GravarToolMenuMain"
        Me.GravarToolMenuMain.Size = New System.Drawing.Size(68, 20)
        Me.GravarToolMenuMain.Text = "Gravar"
        '
        'SairToolStripMenuItem
        '
        Me.SairToolStripMenuItem.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.SairToolStripMenuItem.Image = CType(resources.GetObject("SairToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SairToolStripMenuItem.Name = "SairToolStripMenuItem"
        Me.SairToolStripMenuItem.Size = New System.Drawing.Size(53, 20)
        Me.SairToolStripMenuItem.Text = "Sair"
        '
        'GravarESairToolStripMenuItem
        '
        Me.GravarESairToolStripMenuItem.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.GravarESairToolStripMenuItem.Image = CType(resources.GetObject("GravarESairToolStripMenuItem.Image"), System.Drawing.Image)
        Me.GravarESairToolStripMenuItem.Name = "GravarESairToolStripMenuItem"
        Me.GravarESairToolStripMenuItem.Size = New System.Drawing.Size(98, 20)
        Me.GravarESairToolStripMenuItem.Text = "Gravar e Sair"
        '
        'Form_Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(589, 258)
        Me.Controls.Add(Me.TabControlWordTagsConfig)
        Me.Controls.Add(Me.MenuMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuMain
        Me.Name = "Form_Main"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " Configurador de Opções de Substituição"
        Me.TabControlWordTagsConfig.ResumeLayout(False)
        Me.TabPageGeneralConfig.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPageListTagsDB.ResumeLayout(False)
        Me.TabPageListTagsDB.PerformLayout()
        CType(Me.GridWordTagsRefDB, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuListaTagsDB.ResumeLayout(False)
        Me.MenuListaTagsDB.PerformLayout()
        Me.TabPageUserDefinedTagsDB.ResumeLayout(False)
        Me.TabPageUserDefinedTagsDB.PerformLayout()
        CType(Me.DataGridUserDefinedTagDB, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuUserTagsDB.ResumeLayout(False)
        Me.MenuUserTagsDB.PerformLayout()
        Me.TabPageUserDefinedTagsUser.ResumeLayout(False)
        Me.TabPageUserDefinedTagsUser.PerformLayout()
        CType(Me.DataGridUserDefinedTagUser, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuUserTagsUser.ResumeLayout(False)
        Me.MenuUserTagsUser.PerformLayout()
        Me.MenuMain.ResumeLayout(False)
        Me.MenuMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TabControlWordTagsConfig As System.Windows.Forms.TabControl
    Friend WithEvents TabPageGeneralConfig As System.Windows.Forms.TabPage
    Friend WithEvents TabPageUserDefinedTagsDB As System.Windows.Forms.TabPage
    Friend WithEvents RBReplace0 As System.Windows.Forms.RadioButton
    Friend WithEvents RBReplace2 As System.Windows.Forms.RadioButton
    Friend WithEvents RBReplace1 As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtReplaceChar As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TabPageListTagsDB As System.Windows.Forms.TabPage
    Friend WithEvents TabPageUserDefinedTagsUser As System.Windows.Forms.TabPage
    Friend WithEvents chkUserTagsAlias As System.Windows.Forms.CheckBox
    Friend WithEvents MenuMain As System.Windows.Forms.MenuStrip
    Friend WithEvents GravarToolMenuMain As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuListaTagsDB As System.Windows.Forms.MenuStrip
    Friend WithEvents AdicionarAPalavrasChaveDBToolMenuListaTagsDB As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuUserTagsDB As System.Windows.Forms.MenuStrip
    Friend WithEvents AdicionarLinhaToolMenuUserTagsDB As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoverLinhaToolMenuUserTagsDB As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ValidarToolMenuUserTagsDB As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuUserTagsUser As System.Windows.Forms.MenuStrip
    Friend WithEvents AdicionarLinhaToolMenuUserTagsUser As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoverLinhaToolMenuUserTagsUser As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ValidarToolMenuUserTagsUser As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GridWordTagsRefDB As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridUserDefinedTagDB As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridUserDefinedTagUser As System.Windows.Forms.DataGridView
    Friend WithEvents ExportarToolListaTagsDB As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents XlsToolMenuListaTagsDB As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TxtToolMenuListaTagsDB As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportarToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents XlsToolMenuUserTagsDB As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TxtToolMenuUserTagsDB As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportarToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents XlsToolMenuUserTagsUser As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TxtToolMenuUserTagsUser As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FilterToolListaTagsDB As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ColectorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SairToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GravarESairToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
