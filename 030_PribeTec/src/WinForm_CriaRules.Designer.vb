Partial Class WinForm_CriaRules
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WinForm_CriaRules))
        Me.cmbPastaOutlook = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtNomeRegraAssunto = New System.Windows.Forms.TextBox()
        Me.chkFileMSG = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblWho = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.cmbClassifica = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.chkExitDuracao = New System.Windows.Forms.CheckBox()
        Me.chkExitRule = New System.Windows.Forms.CheckBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.chkDiligenciaAssociar = New System.Windows.Forms.CheckBox()
        Me.txtDiligencia = New System.Windows.Forms.TextBox()
        Me.chkCriarDiligencia = New System.Windows.Forms.CheckBox()
        Me.cmdClassificar = New System.Windows.Forms.Button()
        Me.cmdCancelar = New System.Windows.Forms.Button()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.Tab = New System.Windows.Forms.TabControl()
        Me.TabAssunto = New System.Windows.Forms.TabPage()
        Me.btnSaveAssunto = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cmdAddWord = New System.Windows.Forms.Button()
        Me.cmbTagAssunto = New System.Windows.Forms.ComboBox()
        Me.chkTagAssunto = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtAddPalavra = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtPIR_PasContrato = New System.Windows.Forms.TextBox()
        Me.chkPastaNContrato = New System.Windows.Forms.CheckBox()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtPIR_ProcContrato = New System.Windows.Forms.TextBox()
        Me.chkProcNContrato = New System.Windows.Forms.CheckBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtPIR_PasNInterno = New System.Windows.Forms.TextBox()
        Me.chkNPastaInterno = New System.Windows.Forms.CheckBox()
        Me.chkNPasta = New System.Windows.Forms.CheckBox()
        Me.chkTagPasta = New System.Windows.Forms.CheckBox()
        Me.chkProcTribunal = New System.Windows.Forms.CheckBox()
        Me.chkNProcesso = New System.Windows.Forms.CheckBox()
        Me.chkTagProcesso = New System.Windows.Forms.CheckBox()
        Me.TabEndereco = New System.Windows.Forms.TabPage()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.BTNAtualizar = New System.Windows.Forms.Button()
        Me.CMBQuem = New System.Windows.Forms.ComboBox()
        Me.CMBADV = New System.Windows.Forms.ComboBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.btnSaveEnderecoEmail = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmbRecipienteType = New System.Windows.Forms.ComboBox()
        Me.chkEmail3 = New System.Windows.Forms.CheckBox()
        Me.chkEmail2 = New System.Windows.Forms.CheckBox()
        Me.chkEmail1 = New System.Windows.Forms.CheckBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtEnderecoUser = New System.Windows.Forms.TextBox()
        Me.txtEnderecoDomain = New System.Windows.Forms.TextBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.cmdPesquisar1 = New System.Windows.Forms.Button()
        Me.cmbOrderPCsRule = New System.Windows.Forms.ComboBox()
        Me.cmbPCsRule = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cmbOrderProRule = New System.Windows.Forms.ComboBox()
        Me.cmbOrderPasRule = New System.Windows.Forms.ComboBox()
        Me.cmbOrderCliRule = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cmdPesquisar3 = New System.Windows.Forms.Button()
        Me.cmdPesquisar2 = New System.Windows.Forms.Button()
        Me.cmdPesquisar = New System.Windows.Forms.Button()
        Me.cmbProcessosRule = New System.Windows.Forms.ComboBox()
        Me.cmbPastasRule = New System.Windows.Forms.ComboBox()
        Me.cmbClientesRule = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtEnderecoRule = New System.Windows.Forms.TextBox()
        Me.TabPosClass = New System.Windows.Forms.TabPage()
        Me.cmbPastaOutlookPos = New System.Windows.Forms.ComboBox()
        Me.chkPosClass = New System.Windows.Forms.CheckBox()
        Me.btnSavePosClassificacao = New System.Windows.Forms.Button()
        Me.TabRotina = New System.Windows.Forms.TabPage()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.BTN_TrataNomesClientes = New System.Windows.Forms.Button()
        Me.BTN_GravaEmails = New System.Windows.Forms.Button()
        Me.BTN_RelacaoEmails2Clientes = New System.Windows.Forms.Button()
        Me.BTN_LeGravaAssuntoEmails = New System.Windows.Forms.Button()
        Me.CHK1FASE = New System.Windows.Forms.CheckBox()
        Me.LBLProcessa = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.TXTNomePasta = New System.Windows.Forms.TextBox()
        Me.TBLClientes = New System.Windows.Forms.Button()
        Me.DirectorySearcher1 = New System.DirectoryServices.DirectorySearcher()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.Tab.SuspendLayout()
        Me.TabAssunto.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.TabEndereco.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.TabPosClass.SuspendLayout()
        Me.TabRotina.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmbPastaOutlook
        '
        Me.cmbPastaOutlook.Enabled = False
        Me.cmbPastaOutlook.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbPastaOutlook.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbPastaOutlook.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmbPastaOutlook.FormattingEnabled = True
        Me.cmbPastaOutlook.Location = New System.Drawing.Point(8, 24)
        Me.cmbPastaOutlook.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbPastaOutlook.Name = "cmbPastaOutlook"
        Me.cmbPastaOutlook.Size = New System.Drawing.Size(668, 27)
        Me.cmbPastaOutlook.TabIndex = 51
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.White
        Me.Label2.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(521, -48)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(194, 25)
        Me.Label2.TabIndex = 56
        Me.Label2.Text = "Criação de Regras"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtNomeRegraAssunto
        '
        Me.txtNomeRegraAssunto.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtNomeRegraAssunto.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNomeRegraAssunto.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.txtNomeRegraAssunto.Location = New System.Drawing.Point(9, 24)
        Me.txtNomeRegraAssunto.Margin = New System.Windows.Forms.Padding(4)
        Me.txtNomeRegraAssunto.MaxLength = 200
        Me.txtNomeRegraAssunto.Multiline = True
        Me.txtNomeRegraAssunto.Name = "txtNomeRegraAssunto"
        Me.txtNomeRegraAssunto.Size = New System.Drawing.Size(416, 26)
        Me.txtNomeRegraAssunto.TabIndex = 61
        '
        'chkFileMSG
        '
        Me.chkFileMSG.AutoSize = True
        Me.chkFileMSG.Checked = True
        Me.chkFileMSG.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkFileMSG.Enabled = False
        Me.chkFileMSG.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkFileMSG.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkFileMSG.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkFileMSG.Location = New System.Drawing.Point(466, 29)
        Me.chkFileMSG.Margin = New System.Windows.Forms.Padding(4)
        Me.chkFileMSG.Name = "chkFileMSG"
        Me.chkFileMSG.Size = New System.Drawing.Size(183, 23)
        Me.chkFileMSG.TabIndex = 70
        Me.chkFileMSG.Text = "Gravar em formato *.msg"
        Me.chkFileMSG.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label3.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(46, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(179, Byte), Integer))
        Me.Label3.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label3.Location = New System.Drawing.Point(8, 11)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(181, 28)
        Me.Label3.TabIndex = 31
        Me.Label3.Text = "Criação de Regras"
        '
        'lblWho
        '
        Me.lblWho.AutoSize = True
        Me.lblWho.BackColor = System.Drawing.Color.Transparent
        Me.lblWho.Enabled = False
        Me.lblWho.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblWho.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblWho.Location = New System.Drawing.Point(10, 854)
        Me.lblWho.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblWho.Name = "lblWho"
        Me.lblWho.Size = New System.Drawing.Size(49, 16)
        Me.lblWho.TabIndex = 82
        Me.lblWho.Text = "lblWho"
        Me.lblWho.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.chkFileMSG)
        Me.GroupBox3.Controls.Add(Me.txtNomeRegraAssunto)
        Me.GroupBox3.Font = New System.Drawing.Font("Segoe UI Semibold", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(46, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(179, Byte), Integer))
        Me.GroupBox3.Location = New System.Drawing.Point(12, 790)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox3.Size = New System.Drawing.Size(706, 60)
        Me.GroupBox3.TabIndex = 83
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Passo 4 - Nome da Regra (*)"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.cmbClassifica)
        Me.GroupBox4.Controls.Add(Me.Label10)
        Me.GroupBox4.Controls.Add(Me.chkExitDuracao)
        Me.GroupBox4.Controls.Add(Me.chkExitRule)
        Me.GroupBox4.Controls.Add(Me.cmbPastaOutlook)
        Me.GroupBox4.Font = New System.Drawing.Font("Segoe UI Semibold", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(46, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(179, Byte), Integer))
        Me.GroupBox4.Location = New System.Drawing.Point(12, 90)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox4.Size = New System.Drawing.Size(706, 91)
        Me.GroupBox4.TabIndex = 84
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Passo 1 - Pasta do Outlook (*)"
        '
        'cmbClassifica
        '
        Me.cmbClassifica.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbClassifica.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmbClassifica.FormattingEnabled = True
        Me.cmbClassifica.Location = New System.Drawing.Point(578, 58)
        Me.cmbClassifica.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbClassifica.Name = "cmbClassifica"
        Me.cmbClassifica.Size = New System.Drawing.Size(98, 25)
        Me.cmbClassifica.TabIndex = 97
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(462, 62)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(106, 19)
        Me.Label10.TabIndex = 96
        Me.Label10.Text = "Classificar como"
        '
        'chkExitDuracao
        '
        Me.chkExitDuracao.AutoSize = True
        Me.chkExitDuracao.Enabled = False
        Me.chkExitDuracao.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkExitDuracao.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkExitDuracao.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkExitDuracao.Location = New System.Drawing.Point(259, 62)
        Me.chkExitDuracao.Margin = New System.Windows.Forms.Padding(4)
        Me.chkExitDuracao.Name = "chkExitDuracao"
        Me.chkExitDuracao.Size = New System.Drawing.Size(180, 23)
        Me.chkExitDuracao.TabIndex = 95
        Me.chkExitDuracao.Text = "Pretendo indicar duração"
        Me.chkExitDuracao.UseVisualStyleBackColor = True
        Me.chkExitDuracao.Visible = False
        '
        'chkExitRule
        '
        Me.chkExitRule.AutoSize = True
        Me.chkExitRule.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkExitRule.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkExitRule.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkExitRule.Location = New System.Drawing.Point(18, 62)
        Me.chkExitRule.Margin = New System.Windows.Forms.Padding(4)
        Me.chkExitRule.Name = "chkExitRule"
        Me.chkExitRule.Size = New System.Drawing.Size(214, 23)
        Me.chkExitRule.TabIndex = 94
        Me.chkExitRule.Text = "Regra de Saída/ Itens Enviados"
        Me.chkExitRule.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.chkDiligenciaAssociar)
        Me.GroupBox6.Controls.Add(Me.txtDiligencia)
        Me.GroupBox6.Controls.Add(Me.chkCriarDiligencia)
        Me.GroupBox6.Font = New System.Drawing.Font("Segoe UI Semibold", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(46, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(179, Byte), Integer))
        Me.GroupBox6.Location = New System.Drawing.Point(12, 695)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox6.Size = New System.Drawing.Size(706, 89)
        Me.GroupBox6.TabIndex = 89
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Passo 3 - Visualização no MileVex"
        '
        'chkDiligenciaAssociar
        '
        Me.chkDiligenciaAssociar.AutoSize = True
        Me.chkDiligenciaAssociar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkDiligenciaAssociar.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDiligenciaAssociar.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkDiligenciaAssociar.Location = New System.Drawing.Point(8, 58)
        Me.chkDiligenciaAssociar.Margin = New System.Windows.Forms.Padding(4)
        Me.chkDiligenciaAssociar.Name = "chkDiligenciaAssociar"
        Me.chkDiligenciaAssociar.Size = New System.Drawing.Size(220, 23)
        Me.chkDiligenciaAssociar.TabIndex = 89
        Me.chkDiligenciaAssociar.Text = "Associar a diligência já existente"
        Me.chkDiligenciaAssociar.UseVisualStyleBackColor = True
        '
        'txtDiligencia
        '
        Me.txtDiligencia.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtDiligencia.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDiligencia.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.txtDiligencia.Location = New System.Drawing.Point(250, 52)
        Me.txtDiligencia.Margin = New System.Windows.Forms.Padding(4)
        Me.txtDiligencia.MaxLength = 200
        Me.txtDiligencia.Multiline = True
        Me.txtDiligencia.Name = "txtDiligencia"
        Me.txtDiligencia.Size = New System.Drawing.Size(432, 26)
        Me.txtDiligencia.TabIndex = 88
        '
        'chkCriarDiligencia
        '
        Me.chkCriarDiligencia.AutoSize = True
        Me.chkCriarDiligencia.Checked = True
        Me.chkCriarDiligencia.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCriarDiligencia.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkCriarDiligencia.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCriarDiligencia.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkCriarDiligencia.Location = New System.Drawing.Point(8, 24)
        Me.chkCriarDiligencia.Margin = New System.Windows.Forms.Padding(4)
        Me.chkCriarDiligencia.Name = "chkCriarDiligencia"
        Me.chkCriarDiligencia.Size = New System.Drawing.Size(270, 23)
        Me.chkCriarDiligencia.TabIndex = 86
        Me.chkCriarDiligencia.Text = "Criar Diligência com o Assunto do Email"
        Me.chkCriarDiligencia.UseVisualStyleBackColor = True
        '
        'cmdClassificar
        '
        Me.cmdClassificar.BackColor = System.Drawing.Color.Transparent
        Me.cmdClassificar.BackgroundImage = My.Resources.Resources.salvar_28x28
        Me.cmdClassificar.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.cmdClassificar.Enabled = False
        Me.cmdClassificar.FlatAppearance.BorderSize = 0
        Me.cmdClassificar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdClassificar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdClassificar.Location = New System.Drawing.Point(624, 50)
        Me.cmdClassificar.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdClassificar.Name = "cmdClassificar"
        Me.cmdClassificar.Size = New System.Drawing.Size(38, 38)
        Me.cmdClassificar.TabIndex = 69
        Me.cmdClassificar.UseVisualStyleBackColor = False
        '
        'cmdCancelar
        '
        Me.cmdCancelar.BackColor = System.Drawing.Color.Transparent
        Me.cmdCancelar.BackgroundImage = My.Resources.Resources.cancelar
        Me.cmdCancelar.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.cmdCancelar.FlatAppearance.BorderSize = 0
        Me.cmdCancelar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCancelar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdCancelar.Location = New System.Drawing.Point(665, 50)
        Me.cmdCancelar.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdCancelar.Name = "cmdCancelar"
        Me.cmdCancelar.Size = New System.Drawing.Size(38, 38)
        Me.cmdCancelar.TabIndex = 68
        Me.cmdCancelar.UseVisualStyleBackColor = False
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.Tab)
        Me.GroupBox10.Font = New System.Drawing.Font("Segoe UI Semibold", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(46, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(179, Byte), Integer))
        Me.GroupBox10.Location = New System.Drawing.Point(12, 185)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(706, 506)
        Me.GroupBox10.TabIndex = 90
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "Passo 2 - Critérios"
        '
        'Tab
        '
        Me.Tab.Controls.Add(Me.TabAssunto)
        Me.Tab.Controls.Add(Me.TabEndereco)
        Me.Tab.Controls.Add(Me.TabPosClass)
        Me.Tab.Controls.Add(Me.TabRotina)
        Me.Tab.Location = New System.Drawing.Point(7, 22)
        Me.Tab.Margin = New System.Windows.Forms.Padding(4)
        Me.Tab.Name = "Tab"
        Me.Tab.SelectedIndex = 0
        Me.Tab.Size = New System.Drawing.Size(696, 480)
        Me.Tab.TabIndex = 86
        '
        'TabAssunto
        '
        Me.TabAssunto.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.TabAssunto.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TabAssunto.Controls.Add(Me.btnSaveAssunto)
        Me.TabAssunto.Controls.Add(Me.GroupBox1)
        Me.TabAssunto.Controls.Add(Me.GroupBox2)
        Me.TabAssunto.Location = New System.Drawing.Point(4, 26)
        Me.TabAssunto.Margin = New System.Windows.Forms.Padding(4)
        Me.TabAssunto.Name = "TabAssunto"
        Me.TabAssunto.Padding = New System.Windows.Forms.Padding(4)
        Me.TabAssunto.Size = New System.Drawing.Size(688, 450)
        Me.TabAssunto.TabIndex = 0
        Me.TabAssunto.Text = "Por Assunto"
        '
        'btnSaveAssunto
        '
        Me.btnSaveAssunto.FlatAppearance.BorderColor = System.Drawing.Color.Blue
        Me.btnSaveAssunto.FlatAppearance.BorderSize = 15
        Me.btnSaveAssunto.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnSaveAssunto.Font = New System.Drawing.Font("Segoe UI", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSaveAssunto.Location = New System.Drawing.Point(448, 412)
        Me.btnSaveAssunto.Name = "btnSaveAssunto"
        Me.btnSaveAssunto.Size = New System.Drawing.Size(220, 25)
        Me.btnSaveAssunto.TabIndex = 67
        Me.btnSaveAssunto.Text = "Salvar modificações"
        Me.btnSaveAssunto.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.cmdAddWord)
        Me.GroupBox1.Controls.Add(Me.cmbTagAssunto)
        Me.GroupBox1.Controls.Add(Me.chkTagAssunto)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.txtAddPalavra)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 2)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Size = New System.Drawing.Size(661, 115)
        Me.GroupBox1.TabIndex = 65
        Me.GroupBox1.TabStop = False
        '
        'cmdAddWord
        '
        Me.cmdAddWord.BackColor = System.Drawing.Color.Transparent
        Me.cmdAddWord.BackgroundImage = My.Resources.Resources.novo_28x28
        Me.cmdAddWord.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.cmdAddWord.FlatAppearance.BorderSize = 0
        Me.cmdAddWord.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAddWord.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdAddWord.Location = New System.Drawing.Point(545, 36)
        Me.cmdAddWord.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdAddWord.Name = "cmdAddWord"
        Me.cmdAddWord.Size = New System.Drawing.Size(38, 38)
        Me.cmdAddWord.TabIndex = 68
        Me.cmdAddWord.UseVisualStyleBackColor = False
        '
        'cmbTagAssunto
        '
        Me.cmbTagAssunto.Enabled = False
        Me.cmbTagAssunto.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbTagAssunto.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbTagAssunto.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmbTagAssunto.FormattingEnabled = True
        Me.cmbTagAssunto.Location = New System.Drawing.Point(231, 81)
        Me.cmbTagAssunto.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbTagAssunto.Name = "cmbTagAssunto"
        Me.cmbTagAssunto.Size = New System.Drawing.Size(416, 27)
        Me.cmbTagAssunto.Sorted = True
        Me.cmbTagAssunto.TabIndex = 56
        Me.cmbTagAssunto.Visible = False
        '
        'chkTagAssunto
        '
        Me.chkTagAssunto.AutoSize = True
        Me.chkTagAssunto.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkTagAssunto.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTagAssunto.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkTagAssunto.Location = New System.Drawing.Point(8, 19)
        Me.chkTagAssunto.Margin = New System.Windows.Forms.Padding(4)
        Me.chkTagAssunto.Name = "chkTagAssunto"
        Me.chkTagAssunto.Size = New System.Drawing.Size(510, 23)
        Me.chkTagAssunto.TabIndex = 50
        Me.chkTagAssunto.Text = "Classificar Mensagens que tenham determinada(s) palavra(s)-chave no Assunto"
        Me.chkTagAssunto.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(8, 85)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(209, 19)
        Me.Label1.TabIndex = 55
        Me.Label1.Text = "Ver Palavra(s)-chave Adicionadas"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtAddPalavra
        '
        Me.txtAddPalavra.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtAddPalavra.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAddPalavra.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.txtAddPalavra.Location = New System.Drawing.Point(20, 48)
        Me.txtAddPalavra.Margin = New System.Windows.Forms.Padding(4)
        Me.txtAddPalavra.MaxLength = 200
        Me.txtAddPalavra.Multiline = True
        Me.txtAddPalavra.Name = "txtAddPalavra"
        Me.txtAddPalavra.Size = New System.Drawing.Size(514, 26)
        Me.txtAddPalavra.TabIndex = 53
        Me.txtAddPalavra.Visible = False
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.GroupBox9)
        Me.GroupBox2.Controls.Add(Me.GroupBox8)
        Me.GroupBox2.Controls.Add(Me.GroupBox7)
        Me.GroupBox2.Controls.Add(Me.chkNPasta)
        Me.GroupBox2.Controls.Add(Me.chkTagPasta)
        Me.GroupBox2.Controls.Add(Me.chkProcTribunal)
        Me.GroupBox2.Controls.Add(Me.chkNProcesso)
        Me.GroupBox2.Controls.Add(Me.chkTagProcesso)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 118)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox2.Size = New System.Drawing.Size(661, 285)
        Me.GroupBox2.TabIndex = 66
        Me.GroupBox2.TabStop = False
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.Label11)
        Me.GroupBox9.Controls.Add(Me.txtPIR_PasContrato)
        Me.GroupBox9.Controls.Add(Me.chkPastaNContrato)
        Me.GroupBox9.Location = New System.Drawing.Point(30, 238)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(323, 40)
        Me.GroupBox9.TabIndex = 63
        Me.GroupBox9.TabStop = False
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Segoe UI", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label11.Location = New System.Drawing.Point(149, 16)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(151, 17)
        Me.Label11.TabIndex = 62
        Me.Label11.Text = "Palavra Inicial Reservada"
        '
        'txtPIR_PasContrato
        '
        Me.txtPIR_PasContrato.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.txtPIR_PasContrato.Location = New System.Drawing.Point(122, 12)
        Me.txtPIR_PasContrato.MaxLength = 1
        Me.txtPIR_PasContrato.Name = "txtPIR_PasContrato"
        Me.txtPIR_PasContrato.Size = New System.Drawing.Size(20, 25)
        Me.txtPIR_PasContrato.TabIndex = 61
        '
        'chkPastaNContrato
        '
        Me.chkPastaNContrato.AutoSize = True
        Me.chkPastaNContrato.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkPastaNContrato.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkPastaNContrato.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkPastaNContrato.Location = New System.Drawing.Point(6, 13)
        Me.chkPastaNContrato.Margin = New System.Windows.Forms.Padding(4)
        Me.chkPastaNContrato.Name = "chkPastaNContrato"
        Me.chkPastaNContrato.Size = New System.Drawing.Size(102, 23)
        Me.chkPastaNContrato.TabIndex = 59
        Me.chkPastaNContrato.Text = "Nº Contrato"
        Me.chkPastaNContrato.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.Label13)
        Me.GroupBox8.Controls.Add(Me.txtPIR_ProcContrato)
        Me.GroupBox8.Controls.Add(Me.chkProcNContrato)
        Me.GroupBox8.Location = New System.Drawing.Point(30, 99)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(323, 40)
        Me.GroupBox8.TabIndex = 62
        Me.GroupBox8.TabStop = False
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Segoe UI", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label13.Location = New System.Drawing.Point(148, 15)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(151, 17)
        Me.Label13.TabIndex = 62
        Me.Label13.Text = "Palavra Inicial Reservada"
        '
        'txtPIR_ProcContrato
        '
        Me.txtPIR_ProcContrato.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.txtPIR_ProcContrato.Location = New System.Drawing.Point(122, 12)
        Me.txtPIR_ProcContrato.MaxLength = 1
        Me.txtPIR_ProcContrato.Name = "txtPIR_ProcContrato"
        Me.txtPIR_ProcContrato.Size = New System.Drawing.Size(20, 25)
        Me.txtPIR_ProcContrato.TabIndex = 61
        '
        'chkProcNContrato
        '
        Me.chkProcNContrato.AutoSize = True
        Me.chkProcNContrato.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkProcNContrato.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkProcNContrato.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkProcNContrato.Location = New System.Drawing.Point(5, 12)
        Me.chkProcNContrato.Margin = New System.Windows.Forms.Padding(4)
        Me.chkProcNContrato.Name = "chkProcNContrato"
        Me.chkProcNContrato.Size = New System.Drawing.Size(102, 23)
        Me.chkProcNContrato.TabIndex = 55
        Me.chkProcNContrato.Text = "Nº Contrato"
        Me.chkProcNContrato.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.Label14)
        Me.GroupBox7.Controls.Add(Me.txtPIR_PasNInterno)
        Me.GroupBox7.Controls.Add(Me.chkNPastaInterno)
        Me.GroupBox7.Location = New System.Drawing.Point(30, 197)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(323, 40)
        Me.GroupBox7.TabIndex = 61
        Me.GroupBox7.TabStop = False
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Segoe UI", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label14.Location = New System.Drawing.Point(149, 15)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(151, 17)
        Me.Label14.TabIndex = 62
        Me.Label14.Text = "Palavra Inicial Reservada"
        '
        'txtPIR_PasNInterno
        '
        Me.txtPIR_PasNInterno.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.txtPIR_PasNInterno.Location = New System.Drawing.Point(123, 13)
        Me.txtPIR_PasNInterno.MaxLength = 1
        Me.txtPIR_PasNInterno.Name = "txtPIR_PasNInterno"
        Me.txtPIR_PasNInterno.Size = New System.Drawing.Size(20, 25)
        Me.txtPIR_PasNInterno.TabIndex = 61
        '
        'chkNPastaInterno
        '
        Me.chkNPastaInterno.AutoSize = True
        Me.chkNPastaInterno.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkNPastaInterno.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkNPastaInterno.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkNPastaInterno.Location = New System.Drawing.Point(7, 13)
        Me.chkNPastaInterno.Margin = New System.Windows.Forms.Padding(4)
        Me.chkNPastaInterno.Name = "chkNPastaInterno"
        Me.chkNPastaInterno.Size = New System.Drawing.Size(92, 23)
        Me.chkNPastaInterno.TabIndex = 58
        Me.chkNPastaInterno.Text = "Nº Interno"
        Me.chkNPastaInterno.UseVisualStyleBackColor = True
        '
        'chkNPasta
        '
        Me.chkNPasta.AutoSize = True
        Me.chkNPasta.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkNPasta.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkNPasta.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkNPasta.Location = New System.Drawing.Point(34, 177)
        Me.chkNPasta.Margin = New System.Windows.Forms.Padding(4)
        Me.chkNPasta.Name = "chkNPasta"
        Me.chkNPasta.Size = New System.Drawing.Size(80, 23)
        Me.chkNPasta.TabIndex = 56
        Me.chkNPasta.Text = "Nº Pasta"
        Me.chkNPasta.UseVisualStyleBackColor = True
        '
        'chkTagPasta
        '
        Me.chkTagPasta.AutoSize = True
        Me.chkTagPasta.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkTagPasta.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTagPasta.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkTagPasta.Location = New System.Drawing.Point(8, 146)
        Me.chkTagPasta.Margin = New System.Windows.Forms.Padding(4)
        Me.chkTagPasta.Name = "chkTagPasta"
        Me.chkTagPasta.Size = New System.Drawing.Size(499, 23)
        Me.chkTagPasta.TabIndex = 55
        Me.chkTagPasta.Text = "Classificar Mensagens que tenham Identificação da ficha da Pasta no Assunto"
        Me.chkTagPasta.UseVisualStyleBackColor = True
        '
        'chkProcTribunal
        '
        Me.chkProcTribunal.AutoSize = True
        Me.chkProcTribunal.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkProcTribunal.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkProcTribunal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkProcTribunal.Location = New System.Drawing.Point(34, 71)
        Me.chkProcTribunal.Margin = New System.Windows.Forms.Padding(4)
        Me.chkProcTribunal.Name = "chkProcTribunal"
        Me.chkProcTribunal.Size = New System.Drawing.Size(176, 23)
        Me.chkProcTribunal.TabIndex = 53
        Me.chkProcTribunal.Text = "Nº Processo em Tribunal"
        Me.chkProcTribunal.UseVisualStyleBackColor = True
        '
        'chkNProcesso
        '
        Me.chkNProcesso.AutoSize = True
        Me.chkNProcesso.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkNProcesso.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkNProcesso.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkNProcesso.Location = New System.Drawing.Point(34, 42)
        Me.chkNProcesso.Margin = New System.Windows.Forms.Padding(4)
        Me.chkNProcesso.Name = "chkNProcesso"
        Me.chkNProcesso.Size = New System.Drawing.Size(101, 23)
        Me.chkNProcesso.TabIndex = 52
        Me.chkNProcesso.Text = "Nº Processo"
        Me.chkNProcesso.UseVisualStyleBackColor = True
        '
        'chkTagProcesso
        '
        Me.chkTagProcesso.AutoSize = True
        Me.chkTagProcesso.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkTagProcesso.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTagProcesso.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkTagProcesso.Location = New System.Drawing.Point(8, 14)
        Me.chkTagProcesso.Margin = New System.Windows.Forms.Padding(4)
        Me.chkTagProcesso.Name = "chkTagProcesso"
        Me.chkTagProcesso.Size = New System.Drawing.Size(521, 23)
        Me.chkTagProcesso.TabIndex = 51
        Me.chkTagProcesso.Text = "Classificar Mensagens que tenham Identificação da ficha do Processo no Assunto"
        Me.chkTagProcesso.UseVisualStyleBackColor = True
        '
        'TabEndereco
        '
        Me.TabEndereco.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.TabEndereco.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TabEndereco.Controls.Add(Me.GroupBox11)
        Me.TabEndereco.Controls.Add(Me.btnSaveEnderecoEmail)
        Me.TabEndereco.Controls.Add(Me.Label4)
        Me.TabEndereco.Controls.Add(Me.cmbRecipienteType)
        Me.TabEndereco.Controls.Add(Me.chkEmail3)
        Me.TabEndereco.Controls.Add(Me.chkEmail2)
        Me.TabEndereco.Controls.Add(Me.chkEmail1)
        Me.TabEndereco.Controls.Add(Me.Label12)
        Me.TabEndereco.Controls.Add(Me.txtEnderecoUser)
        Me.TabEndereco.Controls.Add(Me.txtEnderecoDomain)
        Me.TabEndereco.Controls.Add(Me.GroupBox5)
        Me.TabEndereco.Controls.Add(Me.txtEnderecoRule)
        Me.TabEndereco.Location = New System.Drawing.Point(4, 26)
        Me.TabEndereco.Margin = New System.Windows.Forms.Padding(4)
        Me.TabEndereco.Name = "TabEndereco"
        Me.TabEndereco.Padding = New System.Windows.Forms.Padding(4)
        Me.TabEndereco.Size = New System.Drawing.Size(688, 450)
        Me.TabEndereco.TabIndex = 1
        Me.TabEndereco.Text = "Por Endereço Email"
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.BTNAtualizar)
        Me.GroupBox11.Controls.Add(Me.CMBQuem)
        Me.GroupBox11.Controls.Add(Me.CMBADV)
        Me.GroupBox11.Controls.Add(Me.Button1)
        Me.GroupBox11.Location = New System.Drawing.Point(8, 144)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(670, 60)
        Me.GroupBox11.TabIndex = 96
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "Advogados"
        '
        'BTNAtualizar
        '
        Me.BTNAtualizar.Location = New System.Drawing.Point(495, 26)
        Me.BTNAtualizar.Margin = New System.Windows.Forms.Padding(4)
        Me.BTNAtualizar.Name = "BTNAtualizar"
        Me.BTNAtualizar.Size = New System.Drawing.Size(118, 27)
        Me.BTNAtualizar.TabIndex = 78
        Me.BTNAtualizar.Text = "Atualizar"
        Me.BTNAtualizar.UseVisualStyleBackColor = True
        '
        'CMBQuem
        '
        Me.CMBQuem.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMBQuem.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CMBQuem.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMBQuem.Font = New System.Drawing.Font("Segoe UI", 7.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CMBQuem.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.CMBQuem.FormattingEnabled = True
        Me.CMBQuem.Items.AddRange(New Object() {"Ambos", "Responsável", "Sub-Responsável"})
        Me.CMBQuem.Location = New System.Drawing.Point(7, 26)
        Me.CMBQuem.Margin = New System.Windows.Forms.Padding(4)
        Me.CMBQuem.Name = "CMBQuem"
        Me.CMBQuem.Size = New System.Drawing.Size(189, 23)
        Me.CMBQuem.Sorted = True
        Me.CMBQuem.TabIndex = 76
        '
        'CMBADV
        '
        Me.CMBADV.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMBADV.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CMBADV.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMBADV.Font = New System.Drawing.Font("Segoe UI", 7.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CMBADV.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.CMBADV.FormattingEnabled = True
        Me.CMBADV.Location = New System.Drawing.Point(214, 26)
        Me.CMBADV.Margin = New System.Windows.Forms.Padding(4)
        Me.CMBADV.Name = "CMBADV"
        Me.CMBADV.Size = New System.Drawing.Size(238, 23)
        Me.CMBADV.Sorted = True
        Me.CMBADV.TabIndex = 77
        '
        'Button1
        '
        Me.Button1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Button1.BackgroundImage = My.Resources.Resources.Encontrar
        Me.Button1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button1.Enabled = False
        Me.Button1.FlatAppearance.BorderSize = 0
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.Location = New System.Drawing.Point(627, 27)
        Me.Button1.Margin = New System.Windows.Forms.Padding(4)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(26, 26)
        Me.Button1.TabIndex = 61
        Me.Button1.UseVisualStyleBackColor = True
        '
        'btnSaveEnderecoEmail
        '
        Me.btnSaveEnderecoEmail.FlatAppearance.BorderColor = System.Drawing.Color.Blue
        Me.btnSaveEnderecoEmail.FlatAppearance.BorderSize = 15
        Me.btnSaveEnderecoEmail.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnSaveEnderecoEmail.Font = New System.Drawing.Font("Segoe UI", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSaveEnderecoEmail.Location = New System.Drawing.Point(458, 419)
        Me.btnSaveEnderecoEmail.Name = "btnSaveEnderecoEmail"
        Me.btnSaveEnderecoEmail.Size = New System.Drawing.Size(220, 25)
        Me.btnSaveEnderecoEmail.TabIndex = 95
        Me.btnSaveEnderecoEmail.Text = "Salvar modificações"
        Me.btnSaveEnderecoEmail.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(12, 114)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(101, 19)
        Me.Label4.TabIndex = 94
        Me.Label4.Text = "Tipo Recipiente"
        '
        'cmbRecipienteType
        '
        Me.cmbRecipienteType.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbRecipienteType.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmbRecipienteType.FormattingEnabled = True
        Me.cmbRecipienteType.Location = New System.Drawing.Point(254, 112)
        Me.cmbRecipienteType.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbRecipienteType.Name = "cmbRecipienteType"
        Me.cmbRecipienteType.Size = New System.Drawing.Size(98, 25)
        Me.cmbRecipienteType.TabIndex = 93
        '
        'chkEmail3
        '
        Me.chkEmail3.AutoSize = True
        Me.chkEmail3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkEmail3.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEmail3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkEmail3.Location = New System.Drawing.Point(12, 78)
        Me.chkEmail3.Margin = New System.Windows.Forms.Padding(4)
        Me.chkEmail3.Name = "chkEmail3"
        Me.chkEmail3.Size = New System.Drawing.Size(178, 23)
        Me.chkEmail3.TabIndex = 92
        Me.chkEmail3.Text = "Endereço de Email (User)"
        Me.chkEmail3.UseVisualStyleBackColor = True
        '
        'chkEmail2
        '
        Me.chkEmail2.AutoSize = True
        Me.chkEmail2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkEmail2.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEmail2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkEmail2.Location = New System.Drawing.Point(12, 47)
        Me.chkEmail2.Margin = New System.Windows.Forms.Padding(4)
        Me.chkEmail2.Name = "chkEmail2"
        Me.chkEmail2.Size = New System.Drawing.Size(221, 23)
        Me.chkEmail2.TabIndex = 91
        Me.chkEmail2.Text = "Endereço de Email (domínio)  @"
        Me.chkEmail2.UseVisualStyleBackColor = True
        '
        'chkEmail1
        '
        Me.chkEmail1.AutoSize = True
        Me.chkEmail1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkEmail1.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEmail1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkEmail1.Location = New System.Drawing.Point(12, 16)
        Me.chkEmail1.Margin = New System.Windows.Forms.Padding(4)
        Me.chkEmail1.Name = "chkEmail1"
        Me.chkEmail1.Size = New System.Drawing.Size(202, 23)
        Me.chkEmail1.TabIndex = 90
        Me.chkEmail1.Text = "Endereço de Email Completo"
        Me.chkEmail1.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Enabled = False
        Me.Label12.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label12.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label12.Location = New System.Drawing.Point(642, 87)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(22, 19)
        Me.Label12.TabIndex = 89
        Me.Label12.Text = "@"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtEnderecoUser
        '
        Me.txtEnderecoUser.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtEnderecoUser.Enabled = False
        Me.txtEnderecoUser.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEnderecoUser.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.txtEnderecoUser.Location = New System.Drawing.Point(254, 80)
        Me.txtEnderecoUser.Margin = New System.Windows.Forms.Padding(4)
        Me.txtEnderecoUser.MaxLength = 200
        Me.txtEnderecoUser.Multiline = True
        Me.txtEnderecoUser.Name = "txtEnderecoUser"
        Me.txtEnderecoUser.Size = New System.Drawing.Size(378, 26)
        Me.txtEnderecoUser.TabIndex = 87
        '
        'txtEnderecoDomain
        '
        Me.txtEnderecoDomain.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtEnderecoDomain.Enabled = False
        Me.txtEnderecoDomain.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEnderecoDomain.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.txtEnderecoDomain.Location = New System.Drawing.Point(254, 48)
        Me.txtEnderecoDomain.Margin = New System.Windows.Forms.Padding(4)
        Me.txtEnderecoDomain.MaxLength = 200
        Me.txtEnderecoDomain.Multiline = True
        Me.txtEnderecoDomain.Name = "txtEnderecoDomain"
        Me.txtEnderecoDomain.Size = New System.Drawing.Size(416, 26)
        Me.txtEnderecoDomain.TabIndex = 86
        '
        'GroupBox5
        '
        Me.GroupBox5.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox5.Controls.Add(Me.cmdPesquisar1)
        Me.GroupBox5.Controls.Add(Me.cmbOrderPCsRule)
        Me.GroupBox5.Controls.Add(Me.cmbPCsRule)
        Me.GroupBox5.Controls.Add(Me.Label5)
        Me.GroupBox5.Controls.Add(Me.cmbOrderProRule)
        Me.GroupBox5.Controls.Add(Me.cmbOrderPasRule)
        Me.GroupBox5.Controls.Add(Me.cmbOrderCliRule)
        Me.GroupBox5.Controls.Add(Me.Label9)
        Me.GroupBox5.Controls.Add(Me.cmdPesquisar3)
        Me.GroupBox5.Controls.Add(Me.cmdPesquisar2)
        Me.GroupBox5.Controls.Add(Me.cmdPesquisar)
        Me.GroupBox5.Controls.Add(Me.cmbProcessosRule)
        Me.GroupBox5.Controls.Add(Me.cmbPastasRule)
        Me.GroupBox5.Controls.Add(Me.cmbClientesRule)
        Me.GroupBox5.Controls.Add(Me.Label8)
        Me.GroupBox5.Controls.Add(Me.Label7)
        Me.GroupBox5.Controls.Add(Me.Label6)
        Me.GroupBox5.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.GroupBox5.Location = New System.Drawing.Point(6, 211)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox5.Size = New System.Drawing.Size(671, 189)
        Me.GroupBox5.TabIndex = 84
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Classificação"
        '
        'cmdPesquisar1
        '
        Me.cmdPesquisar1.FlatAppearance.BorderSize = 0
        Me.cmdPesquisar1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdPesquisar1.Image = CType(resources.GetObject("cmdPesquisar1.Image"), System.Drawing.Image)
        Me.cmdPesquisar1.Location = New System.Drawing.Point(531, 73)
        Me.cmdPesquisar1.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdPesquisar1.Name = "cmdPesquisar1"
        Me.cmdPesquisar1.Size = New System.Drawing.Size(26, 26)
        Me.cmdPesquisar1.TabIndex = 18
        Me.cmdPesquisar1.UseVisualStyleBackColor = True
        '
        'cmbOrderPCsRule
        '
        Me.cmbOrderPCsRule.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbOrderPCsRule.Font = New System.Drawing.Font("Segoe UI", 7.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbOrderPCsRule.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmbOrderPCsRule.FormattingEnabled = True
        Me.cmbOrderPCsRule.Location = New System.Drawing.Point(569, 73)
        Me.cmbOrderPCsRule.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbOrderPCsRule.Name = "cmbOrderPCsRule"
        Me.cmbOrderPCsRule.Size = New System.Drawing.Size(94, 23)
        Me.cmbOrderPCsRule.TabIndex = 17
        '
        'cmbPCsRule
        '
        Me.cmbPCsRule.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbPCsRule.Font = New System.Drawing.Font("Segoe UI", 7.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbPCsRule.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmbPCsRule.FormattingEnabled = True
        Me.cmbPCsRule.Location = New System.Drawing.Point(124, 73)
        Me.cmbPCsRule.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbPCsRule.Name = "cmbPCsRule"
        Me.cmbPCsRule.Size = New System.Drawing.Size(396, 23)
        Me.cmbPCsRule.Sorted = True
        Me.cmbPCsRule.TabIndex = 16
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(2, 75)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(114, 19)
        Me.Label5.TabIndex = 15
        Me.Label5.Text = "Partes Contrárias"
        '
        'cmbOrderProRule
        '
        Me.cmbOrderProRule.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbOrderProRule.Font = New System.Drawing.Font("Segoe UI", 7.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbOrderProRule.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmbOrderProRule.FormattingEnabled = True
        Me.cmbOrderProRule.Location = New System.Drawing.Point(569, 145)
        Me.cmbOrderProRule.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbOrderProRule.Name = "cmbOrderProRule"
        Me.cmbOrderProRule.Size = New System.Drawing.Size(94, 23)
        Me.cmbOrderProRule.TabIndex = 14
        '
        'cmbOrderPasRule
        '
        Me.cmbOrderPasRule.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbOrderPasRule.Font = New System.Drawing.Font("Segoe UI", 7.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbOrderPasRule.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmbOrderPasRule.FormattingEnabled = True
        Me.cmbOrderPasRule.Location = New System.Drawing.Point(569, 109)
        Me.cmbOrderPasRule.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbOrderPasRule.Name = "cmbOrderPasRule"
        Me.cmbOrderPasRule.Size = New System.Drawing.Size(94, 23)
        Me.cmbOrderPasRule.TabIndex = 13
        '
        'cmbOrderCliRule
        '
        Me.cmbOrderCliRule.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbOrderCliRule.Font = New System.Drawing.Font("Segoe UI", 7.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbOrderCliRule.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmbOrderCliRule.FormattingEnabled = True
        Me.cmbOrderCliRule.Location = New System.Drawing.Point(569, 37)
        Me.cmbOrderCliRule.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbOrderCliRule.Name = "cmbOrderCliRule"
        Me.cmbOrderCliRule.Size = New System.Drawing.Size(94, 23)
        Me.cmbOrderCliRule.TabIndex = 12
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(569, 16)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(76, 19)
        Me.Label9.TabIndex = 11
        Me.Label9.Text = "Ordenação"
        '
        'cmdPesquisar3
        '
        Me.cmdPesquisar3.FlatAppearance.BorderSize = 0
        Me.cmdPesquisar3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdPesquisar3.Image = CType(resources.GetObject("cmdPesquisar3.Image"), System.Drawing.Image)
        Me.cmdPesquisar3.Location = New System.Drawing.Point(531, 145)
        Me.cmdPesquisar3.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdPesquisar3.Name = "cmdPesquisar3"
        Me.cmdPesquisar3.Size = New System.Drawing.Size(26, 26)
        Me.cmdPesquisar3.TabIndex = 10
        Me.cmdPesquisar3.UseVisualStyleBackColor = True
        '
        'cmdPesquisar2
        '
        Me.cmdPesquisar2.FlatAppearance.BorderSize = 0
        Me.cmdPesquisar2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdPesquisar2.Image = CType(resources.GetObject("cmdPesquisar2.Image"), System.Drawing.Image)
        Me.cmdPesquisar2.Location = New System.Drawing.Point(531, 109)
        Me.cmdPesquisar2.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdPesquisar2.Name = "cmdPesquisar2"
        Me.cmdPesquisar2.Size = New System.Drawing.Size(26, 26)
        Me.cmdPesquisar2.TabIndex = 9
        Me.cmdPesquisar2.UseVisualStyleBackColor = True
        '
        'cmdPesquisar
        '
        Me.cmdPesquisar.FlatAppearance.BorderSize = 0
        Me.cmdPesquisar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdPesquisar.Image = My.Resources.Resources.Encontrar
        Me.cmdPesquisar.Location = New System.Drawing.Point(531, 37)
        Me.cmdPesquisar.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdPesquisar.Name = "cmdPesquisar"
        Me.cmdPesquisar.Size = New System.Drawing.Size(26, 26)
        Me.cmdPesquisar.TabIndex = 8
        Me.cmdPesquisar.UseVisualStyleBackColor = True
        '
        'cmbProcessosRule
        '
        Me.cmbProcessosRule.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbProcessosRule.Font = New System.Drawing.Font("Segoe UI", 7.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbProcessosRule.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmbProcessosRule.FormattingEnabled = True
        Me.cmbProcessosRule.Location = New System.Drawing.Point(124, 145)
        Me.cmbProcessosRule.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbProcessosRule.Name = "cmbProcessosRule"
        Me.cmbProcessosRule.Size = New System.Drawing.Size(396, 23)
        Me.cmbProcessosRule.Sorted = True
        Me.cmbProcessosRule.TabIndex = 13
        '
        'cmbPastasRule
        '
        Me.cmbPastasRule.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbPastasRule.Font = New System.Drawing.Font("Segoe UI", 7.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbPastasRule.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmbPastasRule.FormattingEnabled = True
        Me.cmbPastasRule.Location = New System.Drawing.Point(124, 109)
        Me.cmbPastasRule.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbPastasRule.Name = "cmbPastasRule"
        Me.cmbPastasRule.Size = New System.Drawing.Size(396, 23)
        Me.cmbPastasRule.Sorted = True
        Me.cmbPastasRule.TabIndex = 12
        '
        'cmbClientesRule
        '
        Me.cmbClientesRule.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbClientesRule.Font = New System.Drawing.Font("Segoe UI", 7.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbClientesRule.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmbClientesRule.FormattingEnabled = True
        Me.cmbClientesRule.Location = New System.Drawing.Point(124, 37)
        Me.cmbClientesRule.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbClientesRule.Name = "cmbClientesRule"
        Me.cmbClientesRule.Size = New System.Drawing.Size(396, 23)
        Me.cmbClientesRule.Sorted = True
        Me.cmbClientesRule.TabIndex = 11
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(47, 145)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(69, 19)
        Me.Label8.TabIndex = 4
        Me.Label8.Text = "Processos"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(68, 109)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(48, 19)
        Me.Label7.TabIndex = 3
        Me.Label7.Text = "Pastas"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(59, 40)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(57, 19)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "Clientes"
        '
        'txtEnderecoRule
        '
        Me.txtEnderecoRule.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtEnderecoRule.Enabled = False
        Me.txtEnderecoRule.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEnderecoRule.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.txtEnderecoRule.Location = New System.Drawing.Point(254, 16)
        Me.txtEnderecoRule.Margin = New System.Windows.Forms.Padding(4)
        Me.txtEnderecoRule.MaxLength = 200
        Me.txtEnderecoRule.Multiline = True
        Me.txtEnderecoRule.Name = "txtEnderecoRule"
        Me.txtEnderecoRule.Size = New System.Drawing.Size(416, 26)
        Me.txtEnderecoRule.TabIndex = 54
        '
        'TabPosClass
        '
        Me.TabPosClass.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.TabPosClass.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TabPosClass.Controls.Add(Me.cmbPastaOutlookPos)
        Me.TabPosClass.Controls.Add(Me.chkPosClass)
        Me.TabPosClass.Controls.Add(Me.btnSavePosClassificacao)
        Me.TabPosClass.Location = New System.Drawing.Point(4, 26)
        Me.TabPosClass.Name = "TabPosClass"
        Me.TabPosClass.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPosClass.Size = New System.Drawing.Size(688, 450)
        Me.TabPosClass.TabIndex = 2
        Me.TabPosClass.Text = "Após Classificação"
        '
        'cmbPastaOutlookPos
        '
        Me.cmbPastaOutlookPos.Enabled = False
        Me.cmbPastaOutlookPos.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbPastaOutlookPos.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbPastaOutlookPos.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmbPastaOutlookPos.FormattingEnabled = True
        Me.cmbPastaOutlookPos.Location = New System.Drawing.Point(16, 43)
        Me.cmbPastaOutlookPos.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbPastaOutlookPos.Name = "cmbPastaOutlookPos"
        Me.cmbPastaOutlookPos.Size = New System.Drawing.Size(649, 27)
        Me.cmbPastaOutlookPos.TabIndex = 71
        '
        'chkPosClass
        '
        Me.chkPosClass.AutoSize = True
        Me.chkPosClass.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkPosClass.Location = New System.Drawing.Point(16, 15)
        Me.chkPosClass.Name = "chkPosClass"
        Me.chkPosClass.Size = New System.Drawing.Size(379, 21)
        Me.chkPosClass.TabIndex = 70
        Me.chkPosClass.Text = "Pretendo mover as mensagens Classificadas para a Pasta:"
        Me.chkPosClass.UseVisualStyleBackColor = True
        '
        'btnSavePosClassificacao
        '
        Me.btnSavePosClassificacao.FlatAppearance.BorderColor = System.Drawing.Color.Blue
        Me.btnSavePosClassificacao.FlatAppearance.BorderSize = 15
        Me.btnSavePosClassificacao.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnSavePosClassificacao.Font = New System.Drawing.Font("Segoe UI", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSavePosClassificacao.Location = New System.Drawing.Point(462, 420)
        Me.btnSavePosClassificacao.Name = "btnSavePosClassificacao"
        Me.btnSavePosClassificacao.Size = New System.Drawing.Size(220, 25)
        Me.btnSavePosClassificacao.TabIndex = 68
        Me.btnSavePosClassificacao.Text = "Salvar modificações"
        Me.btnSavePosClassificacao.UseVisualStyleBackColor = True
        '
        'TabRotina
        '
        Me.TabRotina.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.TabRotina.Controls.Add(Me.Panel1)
        Me.TabRotina.Location = New System.Drawing.Point(4, 26)
        Me.TabRotina.Name = "TabRotina"
        Me.TabRotina.Padding = New System.Windows.Forms.Padding(3)
        Me.TabRotina.Size = New System.Drawing.Size(688, 450)
        Me.TabRotina.TabIndex = 3
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.BTN_TrataNomesClientes)
        Me.Panel1.Controls.Add(Me.BTN_GravaEmails)
        Me.Panel1.Controls.Add(Me.BTN_RelacaoEmails2Clientes)
        Me.Panel1.Controls.Add(Me.BTN_LeGravaAssuntoEmails)
        Me.Panel1.Controls.Add(Me.CHK1FASE)
        Me.Panel1.Controls.Add(Me.LBLProcessa)
        Me.Panel1.Controls.Add(Me.Label15)
        Me.Panel1.Controls.Add(Me.TXTNomePasta)
        Me.Panel1.Controls.Add(Me.TBLClientes)
        Me.Panel1.Location = New System.Drawing.Point(7, 6)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(664, 306)
        Me.Panel1.TabIndex = 10
        Me.Panel1.Visible = False
        '
        'BTN_TrataNomesClientes
        '
        Me.BTN_TrataNomesClientes.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BTN_TrataNomesClientes.Location = New System.Drawing.Point(11, 152)
        Me.BTN_TrataNomesClientes.Name = "BTN_TrataNomesClientes"
        Me.BTN_TrataNomesClientes.Size = New System.Drawing.Size(196, 25)
        Me.BTN_TrataNomesClientes.TabIndex = 9
        Me.BTN_TrataNomesClientes.Text = "0. Go_TrataNomesClientes"
        Me.BTN_TrataNomesClientes.UseVisualStyleBackColor = True
        '
        'BTN_GravaEmails
        '
        Me.BTN_GravaEmails.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BTN_GravaEmails.Location = New System.Drawing.Point(13, 243)
        Me.BTN_GravaEmails.Name = "BTN_GravaEmails"
        Me.BTN_GravaEmails.Size = New System.Drawing.Size(194, 25)
        Me.BTN_GravaEmails.TabIndex = 8
        Me.BTN_GravaEmails.Text = "3. Go_GravaEmails"
        Me.BTN_GravaEmails.UseVisualStyleBackColor = True
        '
        'BTN_RelacaoEmails2Clientes
        '
        Me.BTN_RelacaoEmails2Clientes.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BTN_RelacaoEmails2Clientes.Location = New System.Drawing.Point(11, 212)
        Me.BTN_RelacaoEmails2Clientes.Name = "BTN_RelacaoEmails2Clientes"
        Me.BTN_RelacaoEmails2Clientes.Size = New System.Drawing.Size(196, 25)
        Me.BTN_RelacaoEmails2Clientes.TabIndex = 7
        Me.BTN_RelacaoEmails2Clientes.Text = "2. Get_RelacaoEmails2Clientes"
        Me.BTN_RelacaoEmails2Clientes.UseVisualStyleBackColor = True
        '
        'BTN_LeGravaAssuntoEmails
        '
        Me.BTN_LeGravaAssuntoEmails.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BTN_LeGravaAssuntoEmails.Location = New System.Drawing.Point(11, 181)
        Me.BTN_LeGravaAssuntoEmails.Name = "BTN_LeGravaAssuntoEmails"
        Me.BTN_LeGravaAssuntoEmails.Size = New System.Drawing.Size(196, 25)
        Me.BTN_LeGravaAssuntoEmails.TabIndex = 6
        Me.BTN_LeGravaAssuntoEmails.Text = "1. Go_LeGravaAssuntoEmails"
        Me.BTN_LeGravaAssuntoEmails.UseVisualStyleBackColor = True
        '
        'CHK1FASE
        '
        Me.CHK1FASE.AutoSize = True
        Me.CHK1FASE.Location = New System.Drawing.Point(11, 9)
        Me.CHK1FASE.Name = "CHK1FASE"
        Me.CHK1FASE.Size = New System.Drawing.Size(171, 21)
        Me.CHK1FASE.TabIndex = 4
        Me.CHK1FASE.Text = "1ª Fase - Get/Inject Info"
        Me.CHK1FASE.UseVisualStyleBackColor = True
        '
        'LBLProcessa
        '
        Me.LBLProcessa.AutoSize = True
        Me.LBLProcessa.Location = New System.Drawing.Point(8, 108)
        Me.LBLProcessa.Name = "LBLProcessa"
        Me.LBLProcessa.Size = New System.Drawing.Size(25, 17)
        Me.LBLProcessa.TabIndex = 3
        Me.LBLProcessa.Text = "(...)"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(8, 46)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(101, 17)
        Me.Label15.TabIndex = 2
        Me.Label15.Text = "Nome da Pasta"
        '
        'TXTNomePasta
        '
        Me.TXTNomePasta.Location = New System.Drawing.Point(9, 66)
        Me.TXTNomePasta.Name = "TXTNomePasta"
        Me.TXTNomePasta.Size = New System.Drawing.Size(240, 25)
        Me.TXTNomePasta.TabIndex = 1
        '
        'TBLClientes
        '
        Me.TBLClientes.Location = New System.Drawing.Point(300, 66)
        Me.TBLClientes.Name = "TBLClientes"
        Me.TBLClientes.Size = New System.Drawing.Size(103, 28)
        Me.TBLClientes.TabIndex = 0
        Me.TBLClientes.Text = "TBL_Clientes"
        Me.TBLClientes.UseVisualStyleBackColor = True
        '
        'DirectorySearcher1
        '
        Me.DirectorySearcher1.ClientTimeout = System.TimeSpan.Parse("-00:00:01")
        Me.DirectorySearcher1.ServerPageTimeLimit = System.TimeSpan.Parse("-00:00:01")
        Me.DirectorySearcher1.ServerTimeLimit = System.TimeSpan.Parse("-00:00:01")
        '
        'WinForm_CriaRules
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(120.0!, 120.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(721, 878)
        Me.Controls.Add(Me.GroupBox10)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.lblWho)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cmdClassificar)
        Me.Controls.Add(Me.cmdCancelar)
        Me.Controls.Add(Me.Label2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "WinForm_CriaRules"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me.Tab.ResumeLayout(False)
        Me.TabAssunto.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.TabEndereco.ResumeLayout(False)
        Me.TabEndereco.PerformLayout()
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.TabPosClass.ResumeLayout(False)
        Me.TabPosClass.PerformLayout()
        Me.TabRotina.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub


End Class
