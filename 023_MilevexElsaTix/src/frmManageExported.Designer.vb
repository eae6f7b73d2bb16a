<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmManageExported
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
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmManageExported))
        Me.gbMain = New System.Windows.Forms.GroupBox
        Me.gbListaFicheiros = New System.Windows.Forms.GroupBox
        Me.LabCtrFiles = New System.Windows.Forms.Label
        Me.btnGravarConfirmFiles = New System.Windows.Forms.Button
        Me.chkConfirmado = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.DateTimePicker2 = New System.Windows.Forms.DateTimePicker
        Me.ComboConfirmado = New System.Windows.Forms.ComboBox
        Me.DateTimePicker1 = New System.Windows.Forms.DateTimePicker
        Me.butPesquisar = New System.Windows.Forms.Button
        Me.DataGridViewFiles = New System.Windows.Forms.DataGridView
        Me.chkConfirmados = New System.Windows.Forms.CheckBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.butRequerenteNext = New System.Windows.Forms.Button
        Me.LabProgress = New System.Windows.Forms.Label
        Me.gbListaInjuncoes = New System.Windows.Forms.GroupBox
        Me.ckbVerRequeridos = New System.Windows.Forms.CheckBox
        Me.ckbVerCliente = New System.Windows.Forms.CheckBox
        Me.LabCtrInjun = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.theNumero = New System.Windows.Forms.TextBox
        Me.chkEstado = New System.Windows.Forms.CheckBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.theDesc = New System.Windows.Forms.TextBox
        Me.btnPesquisarInjuncoes = New System.Windows.Forms.Button
        Me.btnGravar = New System.Windows.Forms.Button
        Me.ComboEstados = New System.Windows.Forms.ComboBox
        Me.rbtnAlteraTodas = New System.Windows.Forms.RadioButton
        Me.Label3 = New System.Windows.Forms.Label
        Me.rbtnAltera = New System.Windows.Forms.RadioButton
        Me.ComboEstadosAlterar = New System.Windows.Forms.ComboBox
        Me.DataGridViewInjuncoes = New System.Windows.Forms.DataGridView
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.FicheirosToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CriarCópiaDeFicheiroToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ApagarRegistoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.InjunçõesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ListaDeFicheirosToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ListaDeInjunçõesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.ListaDeConteudoDeFicheiroBaseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ValidarFicheirosToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Button1 = New System.Windows.Forms.Button
        Me.SaveFileDialogInjExp = New System.Windows.Forms.SaveFileDialog
        Me.GroupBox7 = New System.Windows.Forms.GroupBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.gbMain.SuspendLayout()
        Me.gbListaFicheiros.SuspendLayout()
        CType(Me.DataGridViewFiles, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.gbListaInjuncoes.SuspendLayout()
        CType(Me.DataGridViewInjuncoes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbMain
        '
        Me.gbMain.Controls.Add(Me.gbListaFicheiros)
        Me.gbMain.Controls.Add(Me.Label8)
        Me.gbMain.Controls.Add(Me.Label6)
        Me.gbMain.Controls.Add(Me.GroupBox1)
        Me.gbMain.Controls.Add(Me.gbListaInjuncoes)
        Me.gbMain.Controls.Add(Me.MenuStrip1)
        Me.gbMain.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbMain.Location = New System.Drawing.Point(6, 50)
        Me.gbMain.Name = "gbMain"
        Me.gbMain.Size = New System.Drawing.Size(719, 486)
        Me.gbMain.TabIndex = 2
        Me.gbMain.TabStop = False
        '
        'gbListaFicheiros
        '
        Me.gbListaFicheiros.Controls.Add(Me.LabCtrFiles)
        Me.gbListaFicheiros.Controls.Add(Me.btnGravarConfirmFiles)
        Me.gbListaFicheiros.Controls.Add(Me.chkConfirmado)
        Me.gbListaFicheiros.Controls.Add(Me.Label2)
        Me.gbListaFicheiros.Controls.Add(Me.Label1)
        Me.gbListaFicheiros.Controls.Add(Me.DateTimePicker2)
        Me.gbListaFicheiros.Controls.Add(Me.ComboConfirmado)
        Me.gbListaFicheiros.Controls.Add(Me.DateTimePicker1)
        Me.gbListaFicheiros.Controls.Add(Me.butPesquisar)
        Me.gbListaFicheiros.Controls.Add(Me.DataGridViewFiles)
        Me.gbListaFicheiros.Controls.Add(Me.chkConfirmados)
        Me.gbListaFicheiros.Location = New System.Drawing.Point(7, 44)
        Me.gbListaFicheiros.Name = "gbListaFicheiros"
        Me.gbListaFicheiros.Size = New System.Drawing.Size(706, 191)
        Me.gbListaFicheiros.TabIndex = 19
        Me.gbListaFicheiros.TabStop = False
        Me.gbListaFicheiros.Text = "Ficheiros"
        '
        'LabCtrFiles
        '
        Me.LabCtrFiles.Location = New System.Drawing.Point(540, 22)
        Me.LabCtrFiles.Name = "LabCtrFiles"
        Me.LabCtrFiles.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.LabCtrFiles.Size = New System.Drawing.Size(70, 16)
        Me.LabCtrFiles.TabIndex = 19
        Me.LabCtrFiles.Text = "..."
        Me.LabCtrFiles.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnGravarConfirmFiles
        '
        Me.btnGravarConfirmFiles.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnGravarConfirmFiles.Location = New System.Drawing.Point(616, 164)
        Me.btnGravarConfirmFiles.Name = "btnGravarConfirmFiles"
        Me.btnGravarConfirmFiles.Size = New System.Drawing.Size(83, 21)
        Me.btnGravarConfirmFiles.TabIndex = 7
        Me.btnGravarConfirmFiles.Text = "Gravar"
        Me.btnGravarConfirmFiles.UseVisualStyleBackColor = True
        '
        'chkConfirmado
        '
        Me.chkConfirmado.AutoSize = True
        Me.chkConfirmado.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkConfirmado.Location = New System.Drawing.Point(7, 166)
        Me.chkConfirmado.Name = "chkConfirmado"
        Me.chkConfirmado.Size = New System.Drawing.Size(147, 17)
        Me.chkConfirmado.TabIndex = 4
        Me.chkConfirmado.Text = "Alterar Confirmado para"
        Me.chkConfirmado.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 23)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(21, 13)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "De"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(121, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(13, 13)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "a"
        '
        'DateTimePicker2
        '
        Me.DateTimePicker2.CustomFormat = "yyyy-MM-dd"
        Me.DateTimePicker2.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DateTimePicker2.Location = New System.Drawing.Point(140, 19)
        Me.DateTimePicker2.Name = "DateTimePicker2"
        Me.DateTimePicker2.Size = New System.Drawing.Size(86, 22)
        Me.DateTimePicker2.TabIndex = 1
        Me.DateTimePicker2.Value = New Date(2008, 9, 4, 0, 0, 0, 0)
        '
        'ComboConfirmado
        '
        Me.ComboConfirmado.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboConfirmado.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ComboConfirmado.FormattingEnabled = True
        Me.ComboConfirmado.Items.AddRange(New Object() {"Não", "Sim"})
        Me.ComboConfirmado.Location = New System.Drawing.Point(160, 164)
        Me.ComboConfirmado.Name = "ComboConfirmado"
        Me.ComboConfirmado.Size = New System.Drawing.Size(161, 21)
        Me.ComboConfirmado.TabIndex = 5
        '
        'DateTimePicker1
        '
        Me.DateTimePicker1.CustomFormat = "yyyy-MM-dd"
        Me.DateTimePicker1.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DateTimePicker1.Location = New System.Drawing.Point(33, 19)
        Me.DateTimePicker1.Name = "DateTimePicker1"
        Me.DateTimePicker1.Size = New System.Drawing.Size(86, 22)
        Me.DateTimePicker1.TabIndex = 0
        Me.DateTimePicker1.Value = New Date(2008, 9, 4, 0, 0, 0, 0)
        '
        'butPesquisar
        '
        Me.butPesquisar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butPesquisar.Location = New System.Drawing.Point(616, 18)
        Me.butPesquisar.Name = "butPesquisar"
        Me.butPesquisar.Size = New System.Drawing.Size(83, 21)
        Me.butPesquisar.TabIndex = 3
        Me.butPesquisar.Text = "Pesquisar"
        Me.butPesquisar.UseVisualStyleBackColor = True
        '
        'DataGridViewFiles
        '
        Me.DataGridViewFiles.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewFiles.Location = New System.Drawing.Point(7, 46)
        Me.DataGridViewFiles.Name = "DataGridViewFiles"
        Me.DataGridViewFiles.Size = New System.Drawing.Size(693, 112)
        Me.DataGridViewFiles.StandardTab = True
        Me.DataGridViewFiles.TabIndex = 3
        '
        'chkConfirmados
        '
        Me.chkConfirmados.AutoSize = True
        Me.chkConfirmados.CheckAlign = System.Drawing.ContentAlignment.TopRight
        Me.chkConfirmados.Checked = True
        Me.chkConfirmados.CheckState = System.Windows.Forms.CheckState.Indeterminate
        Me.chkConfirmados.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkConfirmados.Location = New System.Drawing.Point(232, 20)
        Me.chkConfirmados.Name = "chkConfirmados"
        Me.chkConfirmados.Size = New System.Drawing.Size(89, 17)
        Me.chkConfirmados.TabIndex = 2
        Me.chkConfirmados.Text = "Confirmados"
        Me.chkConfirmados.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkConfirmados.ThreeState = True
        Me.chkConfirmados.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(28, 347)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(0, 13)
        Me.Label8.TabIndex = 18
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(28, 324)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(0, 13)
        Me.Label6.TabIndex = 12
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.butRequerenteNext)
        Me.GroupBox1.Controls.Add(Me.LabProgress)
        Me.GroupBox1.Location = New System.Drawing.Point(7, 439)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(709, 40)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        '
        'butRequerenteNext
        '
        Me.butRequerenteNext.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butRequerenteNext.Location = New System.Drawing.Point(617, 12)
        Me.butRequerenteNext.Name = "butRequerenteNext"
        Me.butRequerenteNext.Size = New System.Drawing.Size(82, 21)
        Me.butRequerenteNext.TabIndex = 19
        Me.butRequerenteNext.Text = "Sair"
        Me.butRequerenteNext.UseVisualStyleBackColor = True
        '
        'LabProgress
        '
        Me.LabProgress.AutoSize = True
        Me.LabProgress.Location = New System.Drawing.Point(7, 16)
        Me.LabProgress.Name = "LabProgress"
        Me.LabProgress.Size = New System.Drawing.Size(16, 13)
        Me.LabProgress.TabIndex = 22
        Me.LabProgress.Text = "..."
        '
        'gbListaInjuncoes
        '
        Me.gbListaInjuncoes.Controls.Add(Me.ckbVerRequeridos)
        Me.gbListaInjuncoes.Controls.Add(Me.ckbVerCliente)
        Me.gbListaInjuncoes.Controls.Add(Me.LabCtrInjun)
        Me.gbListaInjuncoes.Controls.Add(Me.Label9)
        Me.gbListaInjuncoes.Controls.Add(Me.theNumero)
        Me.gbListaInjuncoes.Controls.Add(Me.chkEstado)
        Me.gbListaInjuncoes.Controls.Add(Me.Label7)
        Me.gbListaInjuncoes.Controls.Add(Me.theDesc)
        Me.gbListaInjuncoes.Controls.Add(Me.btnPesquisarInjuncoes)
        Me.gbListaInjuncoes.Controls.Add(Me.btnGravar)
        Me.gbListaInjuncoes.Controls.Add(Me.ComboEstados)
        Me.gbListaInjuncoes.Controls.Add(Me.rbtnAlteraTodas)
        Me.gbListaInjuncoes.Controls.Add(Me.Label3)
        Me.gbListaInjuncoes.Controls.Add(Me.rbtnAltera)
        Me.gbListaInjuncoes.Controls.Add(Me.ComboEstadosAlterar)
        Me.gbListaInjuncoes.Controls.Add(Me.DataGridViewInjuncoes)
        Me.gbListaInjuncoes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbListaInjuncoes.Location = New System.Drawing.Point(7, 241)
        Me.gbListaInjuncoes.Name = "gbListaInjuncoes"
        Me.gbListaInjuncoes.Size = New System.Drawing.Size(706, 192)
        Me.gbListaInjuncoes.TabIndex = 9
        Me.gbListaInjuncoes.TabStop = False
        Me.gbListaInjuncoes.Text = "Injunções"
        '
        'ckbVerRequeridos
        '
        Me.ckbVerRequeridos.AutoSize = True
        Me.ckbVerRequeridos.Checked = True
        Me.ckbVerRequeridos.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckbVerRequeridos.Location = New System.Drawing.Point(564, 14)
        Me.ckbVerRequeridos.Name = "ckbVerRequeridos"
        Me.ckbVerRequeridos.Size = New System.Drawing.Size(134, 17)
        Me.ckbVerRequeridos.TabIndex = 9
        Me.ckbVerRequeridos.Text = "Ver coluna Requeridos"
        Me.ckbVerRequeridos.UseVisualStyleBackColor = True
        '
        'ckbVerCliente
        '
        Me.ckbVerCliente.AutoSize = True
        Me.ckbVerCliente.Checked = True
        Me.ckbVerCliente.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckbVerCliente.Location = New System.Drawing.Point(435, 14)
        Me.ckbVerCliente.Name = "ckbVerCliente"
        Me.ckbVerCliente.Size = New System.Drawing.Size(122, 17)
        Me.ckbVerCliente.TabIndex = 8
        Me.ckbVerCliente.Text = "Ver coluna Entidade"
        Me.ckbVerCliente.UseVisualStyleBackColor = True
        '
        'LabCtrInjun
        '
        Me.LabCtrInjun.Location = New System.Drawing.Point(537, 42)
        Me.LabCtrInjun.Name = "LabCtrInjun"
        Me.LabCtrInjun.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.LabCtrInjun.Size = New System.Drawing.Size(73, 13)
        Me.LabCtrInjun.TabIndex = 20
        Me.LabCtrInjun.Text = "..."
        Me.LabCtrInjun.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(211, 42)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(66, 13)
        Me.Label9.TabIndex = 11
        Me.Label9.Text = "Nº Processo"
        '
        'theNumero
        '
        Me.theNumero.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.theNumero.Location = New System.Drawing.Point(283, 38)
        Me.theNumero.Name = "theNumero"
        Me.theNumero.Size = New System.Drawing.Size(54, 20)
        Me.theNumero.TabIndex = 11
        '
        'chkEstado
        '
        Me.chkEstado.AutoSize = True
        Me.chkEstado.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkEstado.Location = New System.Drawing.Point(7, 167)
        Me.chkEstado.Name = "chkEstado"
        Me.chkEstado.Size = New System.Drawing.Size(113, 17)
        Me.chkEstado.TabIndex = 14
        Me.chkEstado.Text = "Alterar Estado para"
        Me.chkEstado.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(343, 41)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(55, 13)
        Me.Label7.TabIndex = 9
        Me.Label7.Text = "Descrição"
        '
        'theDesc
        '
        Me.theDesc.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.theDesc.Location = New System.Drawing.Point(404, 38)
        Me.theDesc.Name = "theDesc"
        Me.theDesc.Size = New System.Drawing.Size(127, 20)
        Me.theDesc.TabIndex = 12
        '
        'btnPesquisarInjuncoes
        '
        Me.btnPesquisarInjuncoes.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPesquisarInjuncoes.Location = New System.Drawing.Point(616, 37)
        Me.btnPesquisarInjuncoes.Name = "btnPesquisarInjuncoes"
        Me.btnPesquisarInjuncoes.Size = New System.Drawing.Size(83, 21)
        Me.btnPesquisarInjuncoes.TabIndex = 13
        Me.btnPesquisarInjuncoes.Text = "Pesquisar"
        Me.btnPesquisarInjuncoes.UseVisualStyleBackColor = True
        '
        'btnGravar
        '
        Me.btnGravar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnGravar.Location = New System.Drawing.Point(617, 165)
        Me.btnGravar.Name = "btnGravar"
        Me.btnGravar.Size = New System.Drawing.Size(83, 21)
        Me.btnGravar.TabIndex = 18
        Me.btnGravar.Text = "Gravar"
        Me.btnGravar.UseVisualStyleBackColor = True
        '
        'ComboEstados
        '
        Me.ComboEstados.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboEstados.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ComboEstados.FormattingEnabled = True
        Me.ComboEstados.Location = New System.Drawing.Point(50, 38)
        Me.ComboEstados.Name = "ComboEstados"
        Me.ComboEstados.Size = New System.Drawing.Size(155, 21)
        Me.ComboEstados.TabIndex = 10
        '
        'rbtnAlteraTodas
        '
        Me.rbtnAlteraTodas.AutoSize = True
        Me.rbtnAlteraTodas.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rbtnAlteraTodas.Location = New System.Drawing.Point(444, 167)
        Me.rbtnAlteraTodas.Name = "rbtnAlteraTodas"
        Me.rbtnAlteraTodas.Size = New System.Drawing.Size(117, 17)
        Me.rbtnAlteraTodas.TabIndex = 17
        Me.rbtnAlteraTodas.Text = "Todas as Injunções"
        Me.rbtnAlteraTodas.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(4, 42)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(40, 13)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Estado"
        '
        'rbtnAltera
        '
        Me.rbtnAltera.AutoSize = True
        Me.rbtnAltera.Checked = True
        Me.rbtnAltera.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rbtnAltera.Location = New System.Drawing.Point(296, 167)
        Me.rbtnAltera.Name = "rbtnAltera"
        Me.rbtnAltera.Size = New System.Drawing.Size(141, 17)
        Me.rbtnAltera.TabIndex = 16
        Me.rbtnAltera.TabStop = True
        Me.rbtnAltera.Text = "Injunções seleccionadas"
        Me.rbtnAltera.UseVisualStyleBackColor = True
        '
        'ComboEstadosAlterar
        '
        Me.ComboEstadosAlterar.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboEstadosAlterar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ComboEstadosAlterar.FormattingEnabled = True
        Me.ComboEstadosAlterar.Location = New System.Drawing.Point(129, 165)
        Me.ComboEstadosAlterar.Name = "ComboEstadosAlterar"
        Me.ComboEstadosAlterar.Size = New System.Drawing.Size(161, 21)
        Me.ComboEstadosAlterar.TabIndex = 15
        '
        'DataGridViewInjuncoes
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewInjuncoes.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.DataGridViewInjuncoes.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewInjuncoes.DefaultCellStyle = DataGridViewCellStyle4
        Me.DataGridViewInjuncoes.Location = New System.Drawing.Point(6, 64)
        Me.DataGridViewInjuncoes.Name = "DataGridViewInjuncoes"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewInjuncoes.RowHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.DataGridViewInjuncoes.Size = New System.Drawing.Size(694, 95)
        Me.DataGridViewInjuncoes.StandardTab = True
        Me.DataGridViewInjuncoes.TabIndex = 9
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.Color.Transparent
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FicheirosToolStripMenuItem, Me.InjunçõesToolStripMenuItem, Me.ValidarFicheirosToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(3, 18)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(713, 24)
        Me.MenuStrip1.TabIndex = 20
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FicheirosToolStripMenuItem
        '
        Me.FicheirosToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CriarCópiaDeFicheiroToolStripMenuItem, Me.ApagarRegistoToolStripMenuItem})
        Me.FicheirosToolStripMenuItem.Name = "FicheirosToolStripMenuItem"
        Me.FicheirosToolStripMenuItem.Size = New System.Drawing.Size(66, 20)
        Me.FicheirosToolStripMenuItem.Text = "&Ficheiros"
        '
        'CriarCópiaDeFicheiroToolStripMenuItem
        '
        Me.CriarCópiaDeFicheiroToolStripMenuItem.Name = "CriarCópiaDeFicheiroToolStripMenuItem"
        Me.CriarCópiaDeFicheiroToolStripMenuItem.Size = New System.Drawing.Size(215, 22)
        Me.CriarCópiaDeFicheiroToolStripMenuItem.Text = "&Criar Cópia de Ficheiro"
        '
        'ApagarRegistoToolStripMenuItem
        '
        Me.ApagarRegistoToolStripMenuItem.Name = "ApagarRegistoToolStripMenuItem"
        Me.ApagarRegistoToolStripMenuItem.Size = New System.Drawing.Size(215, 22)
        Me.ApagarRegistoToolStripMenuItem.Text = "&Apagar Registo de Ficheiro"
        '
        'InjunçõesToolStripMenuItem
        '
        Me.InjunçõesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ListaDeFicheirosToolStripMenuItem, Me.ListaDeInjunçõesToolStripMenuItem, Me.ToolStripMenuItem1, Me.ListaDeConteudoDeFicheiroBaseToolStripMenuItem})
        Me.InjunçõesToolStripMenuItem.Name = "InjunçõesToolStripMenuItem"
        Me.InjunçõesToolStripMenuItem.Size = New System.Drawing.Size(121, 20)
        Me.InjunçõesToolStripMenuItem.Text = "&Exportações (Excel)"
        '
        'ListaDeFicheirosToolStripMenuItem
        '
        Me.ListaDeFicheirosToolStripMenuItem.Name = "ListaDeFicheirosToolStripMenuItem"
        Me.ListaDeFicheirosToolStripMenuItem.Size = New System.Drawing.Size(266, 22)
        Me.ListaDeFicheirosToolStripMenuItem.Text = "Lista de &Ficheiros"
        '
        'ListaDeInjunçõesToolStripMenuItem
        '
        Me.ListaDeInjunçõesToolStripMenuItem.Name = "ListaDeInjunçõesToolStripMenuItem"
        Me.ListaDeInjunçõesToolStripMenuItem.Size = New System.Drawing.Size(266, 22)
        Me.ListaDeInjunçõesToolStripMenuItem.Text = "Lista de &Injunções"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(263, 6)
        '
        'ListaDeConteudoDeFicheiroBaseToolStripMenuItem
        '
        Me.ListaDeConteudoDeFicheiroBaseToolStripMenuItem.Name = "ListaDeConteudoDeFicheiroBaseToolStripMenuItem"
        Me.ListaDeConteudoDeFicheiroBaseToolStripMenuItem.Size = New System.Drawing.Size(266, 22)
        Me.ListaDeConteudoDeFicheiroBaseToolStripMenuItem.Text = "Lista de &Conteúdo de Ficheiro (Base)"
        Me.ListaDeConteudoDeFicheiroBaseToolStripMenuItem.Visible = False
        '
        'ValidarFicheirosToolStripMenuItem
        '
        Me.ValidarFicheirosToolStripMenuItem.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ValidarFicheirosToolStripMenuItem.Name = "ValidarFicheirosToolStripMenuItem"
        Me.ValidarFicheirosToolStripMenuItem.Size = New System.Drawing.Size(104, 20)
        Me.ValidarFicheirosToolStripMenuItem.Text = "Validar Ficheiros"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(628, 12)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(97, 41)
        Me.Button1.TabIndex = 10
        Me.Button1.Text = "Correc Injunções"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.Label4)
        Me.GroupBox7.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox7.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(729, 40)
        Me.GroupBox7.TabIndex = 35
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
        Me.Label4.Size = New System.Drawing.Size(169, 21)
        Me.Label4.TabIndex = 33
        Me.Label4.Text = "INJUNÇÕES EM LOTE"
        '
        'frmManageExported
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(729, 541)
        Me.Controls.Add(Me.GroupBox7)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.gbMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmManageExported"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " Informação exportada"
        Me.gbMain.ResumeLayout(False)
        Me.gbMain.PerformLayout()
        Me.gbListaFicheiros.ResumeLayout(False)
        Me.gbListaFicheiros.PerformLayout()
        CType(Me.DataGridViewFiles, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.gbListaInjuncoes.ResumeLayout(False)
        Me.gbListaInjuncoes.PerformLayout()
        CType(Me.DataGridViewInjuncoes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gbMain As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents butRequerenteNext As System.Windows.Forms.Button
    Friend WithEvents chkConfirmados As System.Windows.Forms.CheckBox
    Friend WithEvents ComboEstados As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents DataGridViewFiles As System.Windows.Forms.DataGridView
    Friend WithEvents gbListaInjuncoes As System.Windows.Forms.GroupBox
    Friend WithEvents btnPesquisarInjuncoes As System.Windows.Forms.Button
    Friend WithEvents DataGridViewInjuncoes As System.Windows.Forms.DataGridView
    Friend WithEvents theDesc As System.Windows.Forms.TextBox
    Friend WithEvents rbtnAlteraTodas As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnAltera As System.Windows.Forms.RadioButton
    Friend WithEvents ComboEstadosAlterar As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents btnGravar As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents ComboConfirmado As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents chkConfirmado As System.Windows.Forms.CheckBox
    Friend WithEvents chkEstado As System.Windows.Forms.CheckBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents theNumero As System.Windows.Forms.TextBox
    Friend WithEvents SaveFileDialogInjExp As System.Windows.Forms.SaveFileDialog
    Friend WithEvents gbListaFicheiros As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DateTimePicker2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents butPesquisar As System.Windows.Forms.Button
    Friend WithEvents LabProgress As System.Windows.Forms.Label
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FicheirosToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CriarCópiaDeFicheiroToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ApagarRegistoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InjunçõesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ListaDeFicheirosToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ListaDeInjunçõesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents btnGravarConfirmFiles As System.Windows.Forms.Button
    Friend WithEvents LabCtrFiles As System.Windows.Forms.Label
    Friend WithEvents LabCtrInjun As System.Windows.Forms.Label
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ListaDeConteudoDeFicheiroBaseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ckbVerRequeridos As System.Windows.Forms.CheckBox
    Friend WithEvents ckbVerCliente As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ValidarFicheirosToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
