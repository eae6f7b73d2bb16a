<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEntidade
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEntidade))
        Me.gbMain = New System.Windows.Forms.GroupBox()
        Me.gbEntidadeData = New System.Windows.Forms.GroupBox()
        Me.txtObs = New System.Windows.Forms.TextBox()
        Me.txtFax = New System.Windows.Forms.TextBox()
        Me.txtWebPage = New System.Windows.Forms.TextBox()
        Me.txtEmail2 = New System.Windows.Forms.TextBox()
        Me.txtEmail1 = New System.Windows.Forms.TextBox()
        Me.txtTelefone2 = New System.Windows.Forms.TextBox()
        Me.txtTelefone1 = New System.Windows.Forms.TextBox()
        Me.txtContacto = New System.Windows.Forms.TextBox()
        Me.txtLocalidade = New System.Windows.Forms.TextBox()
        Me.txtCPostal = New System.Windows.Forms.TextBox()
        Me.txtLocalMorada = New System.Windows.Forms.TextBox()
        Me.txtMorada = New System.Windows.Forms.TextBox()
        Me.txtNome = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtDataAlteracao = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtDataInsercao = New System.Windows.Forms.Label()
        Me.chkDiversos = New System.Windows.Forms.CheckBox()
        Me.chkExtinto = New System.Windows.Forms.CheckBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbTipoEntidade2 = New System.Windows.Forms.ComboBox()
        Me.cmbTipoEntidade1 = New System.Windows.Forms.ComboBox()
        Me.ToolStripGestEcra = New System.Windows.Forms.ToolStrip()
        Me.ToolStripGestEcraSair = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripGestEcraAlterar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripGestEcraGravar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripGestEcraCancelar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.gbMain.SuspendLayout()
        Me.gbEntidadeData.SuspendLayout()
        Me.ToolStripGestEcra.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbMain
        '
        Me.gbMain.Controls.Add(Me.gbEntidadeData)
        Me.gbMain.Controls.Add(Me.ToolStripGestEcra)
        Me.gbMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbMain.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbMain.Location = New System.Drawing.Point(0, 0)
        Me.gbMain.Name = "gbMain"
        Me.gbMain.Size = New System.Drawing.Size(734, 433)
        Me.gbMain.TabIndex = 0
        Me.gbMain.TabStop = False
        '
        'gbEntidadeData
        '
        Me.gbEntidadeData.Controls.Add(Me.txtObs)
        Me.gbEntidadeData.Controls.Add(Me.txtFax)
        Me.gbEntidadeData.Controls.Add(Me.txtWebPage)
        Me.gbEntidadeData.Controls.Add(Me.txtEmail2)
        Me.gbEntidadeData.Controls.Add(Me.txtEmail1)
        Me.gbEntidadeData.Controls.Add(Me.txtTelefone2)
        Me.gbEntidadeData.Controls.Add(Me.txtTelefone1)
        Me.gbEntidadeData.Controls.Add(Me.txtContacto)
        Me.gbEntidadeData.Controls.Add(Me.txtLocalidade)
        Me.gbEntidadeData.Controls.Add(Me.txtCPostal)
        Me.gbEntidadeData.Controls.Add(Me.txtLocalMorada)
        Me.gbEntidadeData.Controls.Add(Me.txtMorada)
        Me.gbEntidadeData.Controls.Add(Me.txtNome)
        Me.gbEntidadeData.Controls.Add(Me.Label15)
        Me.gbEntidadeData.Controls.Add(Me.txtDataAlteracao)
        Me.gbEntidadeData.Controls.Add(Me.Label13)
        Me.gbEntidadeData.Controls.Add(Me.txtDataInsercao)
        Me.gbEntidadeData.Controls.Add(Me.chkDiversos)
        Me.gbEntidadeData.Controls.Add(Me.chkExtinto)
        Me.gbEntidadeData.Controls.Add(Me.Label11)
        Me.gbEntidadeData.Controls.Add(Me.Label10)
        Me.gbEntidadeData.Controls.Add(Me.Label9)
        Me.gbEntidadeData.Controls.Add(Me.Label8)
        Me.gbEntidadeData.Controls.Add(Me.Label7)
        Me.gbEntidadeData.Controls.Add(Me.Label6)
        Me.gbEntidadeData.Controls.Add(Me.Label5)
        Me.gbEntidadeData.Controls.Add(Me.Label4)
        Me.gbEntidadeData.Controls.Add(Me.Label3)
        Me.gbEntidadeData.Controls.Add(Me.Label2)
        Me.gbEntidadeData.Controls.Add(Me.Label1)
        Me.gbEntidadeData.Controls.Add(Me.cmbTipoEntidade2)
        Me.gbEntidadeData.Controls.Add(Me.cmbTipoEntidade1)
        Me.gbEntidadeData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbEntidadeData.Location = New System.Drawing.Point(3, 43)
        Me.gbEntidadeData.Name = "gbEntidadeData"
        Me.gbEntidadeData.Size = New System.Drawing.Size(728, 387)
        Me.gbEntidadeData.TabIndex = 6
        Me.gbEntidadeData.TabStop = False
        Me.gbEntidadeData.Text = "IDENT"
        '
        'txtObs
        '
        Me.txtObs.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtObs.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtObs.Location = New System.Drawing.Point(92, 313)
        Me.txtObs.Multiline = True
        Me.txtObs.Name = "txtObs"
        Me.txtObs.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtObs.Size = New System.Drawing.Size(627, 67)
        Me.txtObs.TabIndex = 16
        '
        'txtFax
        '
        Me.txtFax.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFax.Location = New System.Drawing.Point(457, 283)
        Me.txtFax.MaxLength = 40
        Me.txtFax.Name = "txtFax"
        Me.txtFax.Size = New System.Drawing.Size(262, 22)
        Me.txtFax.TabIndex = 15
        '
        'txtWebPage
        '
        Me.txtWebPage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtWebPage.Location = New System.Drawing.Point(92, 283)
        Me.txtWebPage.MaxLength = 100
        Me.txtWebPage.Name = "txtWebPage"
        Me.txtWebPage.Size = New System.Drawing.Size(262, 22)
        Me.txtWebPage.TabIndex = 14
        '
        'txtEmail2
        '
        Me.txtEmail2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtEmail2.Location = New System.Drawing.Point(457, 256)
        Me.txtEmail2.MaxLength = 200
        Me.txtEmail2.Name = "txtEmail2"
        Me.txtEmail2.Size = New System.Drawing.Size(262, 22)
        Me.txtEmail2.TabIndex = 13
        '
        'txtEmail1
        '
        Me.txtEmail1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtEmail1.Location = New System.Drawing.Point(92, 256)
        Me.txtEmail1.MaxLength = 200
        Me.txtEmail1.Name = "txtEmail1"
        Me.txtEmail1.Size = New System.Drawing.Size(262, 22)
        Me.txtEmail1.TabIndex = 12
        '
        'txtTelefone2
        '
        Me.txtTelefone2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtTelefone2.Location = New System.Drawing.Point(457, 228)
        Me.txtTelefone2.MaxLength = 40
        Me.txtTelefone2.Name = "txtTelefone2"
        Me.txtTelefone2.Size = New System.Drawing.Size(262, 22)
        Me.txtTelefone2.TabIndex = 11
        '
        'txtTelefone1
        '
        Me.txtTelefone1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtTelefone1.Location = New System.Drawing.Point(92, 228)
        Me.txtTelefone1.MaxLength = 40
        Me.txtTelefone1.Name = "txtTelefone1"
        Me.txtTelefone1.Size = New System.Drawing.Size(262, 22)
        Me.txtTelefone1.TabIndex = 10
        '
        'txtContacto
        '
        Me.txtContacto.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtContacto.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtContacto.Location = New System.Drawing.Point(92, 117)
        Me.txtContacto.MaxLength = 200
        Me.txtContacto.Name = "txtContacto"
        Me.txtContacto.Size = New System.Drawing.Size(627, 22)
        Me.txtContacto.TabIndex = 5
        '
        'txtLocalidade
        '
        Me.txtLocalidade.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtLocalidade.Location = New System.Drawing.Point(457, 200)
        Me.txtLocalidade.MaxLength = 70
        Me.txtLocalidade.Name = "txtLocalidade"
        Me.txtLocalidade.Size = New System.Drawing.Size(262, 22)
        Me.txtLocalidade.TabIndex = 9
        '
        'txtCPostal
        '
        Me.txtCPostal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCPostal.Location = New System.Drawing.Point(92, 200)
        Me.txtCPostal.MaxLength = 10
        Me.txtCPostal.Name = "txtCPostal"
        Me.txtCPostal.Size = New System.Drawing.Size(262, 22)
        Me.txtCPostal.TabIndex = 8
        '
        'txtLocalMorada
        '
        Me.txtLocalMorada.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtLocalMorada.Location = New System.Drawing.Point(92, 173)
        Me.txtLocalMorada.MaxLength = 70
        Me.txtLocalMorada.Name = "txtLocalMorada"
        Me.txtLocalMorada.Size = New System.Drawing.Size(262, 22)
        Me.txtLocalMorada.TabIndex = 7
        '
        'txtMorada
        '
        Me.txtMorada.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMorada.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMorada.Location = New System.Drawing.Point(92, 145)
        Me.txtMorada.MaxLength = 200
        Me.txtMorada.Name = "txtMorada"
        Me.txtMorada.Size = New System.Drawing.Size(627, 22)
        Me.txtMorada.TabIndex = 6
        '
        'txtNome
        '
        Me.txtNome.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNome.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNome.Location = New System.Drawing.Point(92, 89)
        Me.txtNome.MaxLength = 200
        Me.txtNome.Name = "txtNome"
        Me.txtNome.Size = New System.Drawing.Size(627, 22)
        Me.txtNome.TabIndex = 4
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(6, 178)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(82, 13)
        Me.Label15.TabIndex = 18
        Me.Label15.Text = "Local Morada :"
        '
        'txtDataAlteracao
        '
        Me.txtDataAlteracao.AutoSize = True
        Me.txtDataAlteracao.Location = New System.Drawing.Point(641, 50)
        Me.txtDataAlteracao.Name = "txtDataAlteracao"
        Me.txtDataAlteracao.Size = New System.Drawing.Size(82, 13)
        Me.txtDataAlteracao.TabIndex = 17
        Me.txtDataAlteracao.Text = "Data Alteração"
        Me.txtDataAlteracao.Visible = False
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(26, 288)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(62, 13)
        Me.Label13.TabIndex = 16
        Me.Label13.Text = "WebPage :"
        '
        'txtDataInsercao
        '
        Me.txtDataInsercao.AutoSize = True
        Me.txtDataInsercao.Location = New System.Drawing.Point(645, 27)
        Me.txtDataInsercao.Name = "txtDataInsercao"
        Me.txtDataInsercao.Size = New System.Drawing.Size(77, 13)
        Me.txtDataInsercao.TabIndex = 15
        Me.txtDataInsercao.Text = "Data Inserção"
        Me.txtDataInsercao.Visible = False
        '
        'chkDiversos
        '
        Me.chkDiversos.AutoSize = True
        Me.chkDiversos.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.chkDiversos.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkDiversos.Location = New System.Drawing.Point(92, 46)
        Me.chkDiversos.Name = "chkDiversos"
        Me.chkDiversos.Size = New System.Drawing.Size(66, 17)
        Me.chkDiversos.TabIndex = 2
        Me.chkDiversos.Text = "Diversos"
        Me.chkDiversos.UseVisualStyleBackColor = False
        '
        'chkExtinto
        '
        Me.chkExtinto.AutoSize = True
        Me.chkExtinto.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkExtinto.Location = New System.Drawing.Point(92, 66)
        Me.chkExtinto.Name = "chkExtinto"
        Me.chkExtinto.Size = New System.Drawing.Size(59, 17)
        Me.chkExtinto.TabIndex = 3
        Me.chkExtinto.Text = "Extinto"
        Me.chkExtinto.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(384, 205)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(68, 13)
        Me.Label11.TabIndex = 12
        Me.Label11.Text = "Localidade :"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(3, 205)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(85, 13)
        Me.Label10.TabIndex = 11
        Me.Label10.Text = "Código Postal :"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(22, 233)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(66, 13)
        Me.Label9.TabIndex = 10
        Me.Label9.Text = "Telefone 1 :"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(386, 233)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(66, 13)
        Me.Label8.TabIndex = 9
        Me.Label8.Text = "Telefone 2 :"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(422, 288)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(30, 13)
        Me.Label7.TabIndex = 8
        Me.Label7.Text = "Fax :"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(28, 122)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(60, 13)
        Me.Label6.TabIndex = 7
        Me.Label6.Text = "Contacto :"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(48, 261)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(40, 13)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Email :"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 316)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(78, 13)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Observações :"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(403, 261)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(49, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Email 2 :"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(35, 150)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Morada :"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(42, 94)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(46, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Nome : "
        '
        'cmbTipoEntidade2
        '
        Me.cmbTipoEntidade2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTipoEntidade2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbTipoEntidade2.FormattingEnabled = True
        Me.cmbTipoEntidade2.Location = New System.Drawing.Point(292, 19)
        Me.cmbTipoEntidade2.Name = "cmbTipoEntidade2"
        Me.cmbTipoEntidade2.Size = New System.Drawing.Size(194, 21)
        Me.cmbTipoEntidade2.TabIndex = 1
        '
        'cmbTipoEntidade1
        '
        Me.cmbTipoEntidade1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTipoEntidade1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbTipoEntidade1.FormattingEnabled = True
        Me.cmbTipoEntidade1.Location = New System.Drawing.Point(92, 19)
        Me.cmbTipoEntidade1.Name = "cmbTipoEntidade1"
        Me.cmbTipoEntidade1.Size = New System.Drawing.Size(194, 21)
        Me.cmbTipoEntidade1.TabIndex = 0
        '
        'ToolStripGestEcra
        '
        Me.ToolStripGestEcra.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripGestEcra.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripGestEcra.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripGestEcraSair, Me.ToolStripSeparator1, Me.ToolStripSeparator2, Me.ToolStripGestEcraCancelar, Me.ToolStripGestEcraGravar, Me.ToolStripGestEcraAlterar})
        Me.ToolStripGestEcra.Location = New System.Drawing.Point(3, 18)
        Me.ToolStripGestEcra.Name = "ToolStripGestEcra"
        Me.ToolStripGestEcra.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ToolStripGestEcra.Size = New System.Drawing.Size(728, 25)
        Me.ToolStripGestEcra.TabIndex = 17
        Me.ToolStripGestEcra.TabStop = True
        Me.ToolStripGestEcra.Text = "ToolStrip2"
        '
        'ToolStripGestEcraSair
        '
        Me.ToolStripGestEcraSair.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripGestEcraSair.Image = CType(resources.GetObject("ToolStripGestEcraSair.Image"), System.Drawing.Image)
        Me.ToolStripGestEcraSair.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripGestEcraSair.Name = "ToolStripGestEcraSair"
        Me.ToolStripGestEcraSair.Size = New System.Drawing.Size(46, 22)
        Me.ToolStripGestEcraSair.Text = "Sair"
        '
        'ToolStripGestEcraAlterar
        '
        Me.ToolStripGestEcraAlterar.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripGestEcraAlterar.Image = CType(resources.GetObject("ToolStripGestEcraAlterar.Image"), System.Drawing.Image)
        Me.ToolStripGestEcraAlterar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripGestEcraAlterar.Name = "ToolStripGestEcraAlterar"
        Me.ToolStripGestEcraAlterar.Size = New System.Drawing.Size(61, 22)
        Me.ToolStripGestEcraAlterar.Text = "Alterar"
        '
        'ToolStripGestEcraGravar
        '
        Me.ToolStripGestEcraGravar.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripGestEcraGravar.Image = CType(resources.GetObject("ToolStripGestEcraGravar.Image"), System.Drawing.Image)
        Me.ToolStripGestEcraGravar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripGestEcraGravar.Name = "ToolStripGestEcraGravar"
        Me.ToolStripGestEcraGravar.Size = New System.Drawing.Size(60, 22)
        Me.ToolStripGestEcraGravar.Text = "Gravar"
        '
        'ToolStripGestEcraCancelar
        '
        Me.ToolStripGestEcraCancelar.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripGestEcraCancelar.Image = CType(resources.GetObject("ToolStripGestEcraCancelar.Image"), System.Drawing.Image)
        Me.ToolStripGestEcraCancelar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripGestEcraCancelar.Name = "ToolStripGestEcraCancelar"
        Me.ToolStripGestEcraCancelar.Size = New System.Drawing.Size(71, 22)
        Me.ToolStripGestEcraCancelar.Text = "Cancelar"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'frmEntidade
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(734, 433)
        Me.Controls.Add(Me.gbMain)
        Me.Name = "frmEntidade"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Entidade"
        Me.gbMain.ResumeLayout(False)
        Me.gbMain.PerformLayout()
        Me.gbEntidadeData.ResumeLayout(False)
        Me.gbEntidadeData.PerformLayout()
        Me.ToolStripGestEcra.ResumeLayout(False)
        Me.ToolStripGestEcra.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gbMain As System.Windows.Forms.GroupBox
    Friend WithEvents gbEntidadeData As System.Windows.Forms.GroupBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbTipoEntidade2 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbTipoEntidade1 As System.Windows.Forms.ComboBox
    Friend WithEvents ToolStripGestEcra As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripGestEcraSair As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripGestEcraGravar As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtDataAlteracao As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtDataInsercao As System.Windows.Forms.Label
    Friend WithEvents chkDiversos As System.Windows.Forms.CheckBox
    Friend WithEvents chkExtinto As System.Windows.Forms.CheckBox
    Friend WithEvents txtObs As System.Windows.Forms.TextBox
    Friend WithEvents txtFax As System.Windows.Forms.TextBox
    Friend WithEvents txtWebPage As System.Windows.Forms.TextBox
    Friend WithEvents txtEmail2 As System.Windows.Forms.TextBox
    Friend WithEvents txtEmail1 As System.Windows.Forms.TextBox
    Friend WithEvents txtTelefone2 As System.Windows.Forms.TextBox
    Friend WithEvents txtTelefone1 As System.Windows.Forms.TextBox
    Friend WithEvents txtContacto As System.Windows.Forms.TextBox
    Friend WithEvents txtLocalidade As System.Windows.Forms.TextBox
    Friend WithEvents txtCPostal As System.Windows.Forms.TextBox
    Friend WithEvents txtLocalMorada As System.Windows.Forms.TextBox
    Friend WithEvents txtMorada As System.Windows.Forms.TextBox
    Friend WithEvents txtNome As System.Windows.Forms.TextBox
    Friend WithEvents ToolStripGestEcraAlterar As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripGestEcraCancelar As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
End Class
