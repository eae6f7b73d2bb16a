<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Regra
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_Regra))
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancelar = New System.Windows.Forms.Button()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtDES = New System.Windows.Forms.TextBox()
        Me.txtKEYWORD = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.GroupBoxDelegar = New System.Windows.Forms.GroupBox()
        Me.cmbExecutantes = New System.Windows.Forms.ComboBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.rdBtnDelegar = New System.Windows.Forms.RadioButton()
        Me.rdBtnClassificar = New System.Windows.Forms.RadioButton()
        Me.GroupBoxClassificar = New System.Windows.Forms.GroupBox()
        Me.LabSplitChar = New System.Windows.Forms.Label()
        Me.txtSpliChar = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.txtReplaceChar = New System.Windows.Forms.TextBox()
        Me.GroupBoxClassificarDet = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cmbClientes = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmbSortProcessos = New System.Windows.Forms.ComboBox()
        Me.cmbPCs = New System.Windows.Forms.ComboBox()
        Me.cmbSortPastas = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cmbSortPCs = New System.Windows.Forms.ComboBox()
        Me.cmbPastas = New System.Windows.Forms.ComboBox()
        Me.cmbSortClientes = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cmbTarefas = New System.Windows.Forms.ComboBox()
        Me.cmbActos = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cmbProcessos = New System.Windows.Forms.ComboBox()
        Me.chkTrataDescricao = New System.Windows.Forms.CheckBox()
        Me.chkExecutarDiligencia = New System.Windows.Forms.CheckBox()
        Me.chkCriarTarefaActo = New System.Windows.Forms.CheckBox()
        Me.chkActiva = New System.Windows.Forms.CheckBox()
        Me.cmbSearchFields = New System.Windows.Forms.ComboBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtTaskName = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmbFindPCTs = New System.Windows.Forms.ComboBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.butFindClientes = New System.Windows.Forms.Button()
        Me.butFindPCTs = New System.Windows.Forms.Button()
        Me.cmbFindClientes = New System.Windows.Forms.ComboBox()
        Me.GroupBoxDelegar.SuspendLayout()
        Me.GroupBoxClassificar.SuspendLayout()
        Me.GroupBoxClassificarDet.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.FlatAppearance.BorderSize = 0
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOK.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOK.Image = CType(resources.GetObject("btnOK.Image"), System.Drawing.Image)
        Me.btnOK.Location = New System.Drawing.Point(660, 36)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(38, 38)
        Me.btnOK.TabIndex = 16
        Me.ToolTip1.SetToolTip(Me.btnOK, "Ok")
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancelar
        '
        Me.btnCancelar.FlatAppearance.BorderSize = 0
        Me.btnCancelar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancelar.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancelar.Image = CType(resources.GetObject("btnCancelar.Image"), System.Drawing.Image)
        Me.btnCancelar.Location = New System.Drawing.Point(704, 36)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(38, 38)
        Me.btnCancelar.TabIndex = 17
        Me.ToolTip1.SetToolTip(Me.btnCancelar, "Cancelar")
        Me.btnCancelar.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(36, 81)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(95, 13)
        Me.Label10.TabIndex = 34
        Me.Label10.Text = "Nome da Regra : "
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(304, 110)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(76, 13)
        Me.Label13.TabIndex = 31
        Me.Label13.Text = "Palavra-chave"
        '
        'txtDES
        '
        Me.txtDES.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDES.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDES.Location = New System.Drawing.Point(137, 76)
        Me.txtDES.Name = "txtDES"
        Me.txtDES.Size = New System.Drawing.Size(525, 22)
        Me.txtDES.TabIndex = 44
        '
        'txtKEYWORD
        '
        Me.txtKEYWORD.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtKEYWORD.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtKEYWORD.Location = New System.Drawing.Point(386, 105)
        Me.txtKEYWORD.Name = "txtKEYWORD"
        Me.txtKEYWORD.Size = New System.Drawing.Size(158, 22)
        Me.txtKEYWORD.TabIndex = 45
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(550, 110)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(192, 13)
        Me.Label11.TabIndex = 47
        Me.Label11.Text = "(a detectar no nome do documento)"
        '
        'GroupBoxDelegar
        '
        Me.GroupBoxDelegar.Controls.Add(Me.cmbExecutantes)
        Me.GroupBoxDelegar.Controls.Add(Me.Label15)
        Me.GroupBoxDelegar.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxDelegar.Location = New System.Drawing.Point(12, 241)
        Me.GroupBoxDelegar.Name = "GroupBoxDelegar"
        Me.GroupBoxDelegar.Size = New System.Drawing.Size(724, 37)
        Me.GroupBoxDelegar.TabIndex = 48
        Me.GroupBoxDelegar.TabStop = False
        Me.GroupBoxDelegar.Text = "Delegar"
        '
        'cmbExecutantes
        '
        Me.cmbExecutantes.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbExecutantes.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbExecutantes.FormattingEnabled = True
        Me.cmbExecutantes.Location = New System.Drawing.Point(96, 11)
        Me.cmbExecutantes.Name = "cmbExecutantes"
        Me.cmbExecutantes.Size = New System.Drawing.Size(622, 21)
        Me.cmbExecutantes.Sorted = True
        Me.cmbExecutantes.TabIndex = 45
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(26, 16)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(63, 13)
        Me.Label15.TabIndex = 44
        Me.Label15.Text = "Executante"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(24, 220)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(78, 13)
        Me.Label12.TabIndex = 49
        Me.Label12.Text = "Tipo de Regra"
        '
        'rdBtnDelegar
        '
        Me.rdBtnDelegar.AutoSize = True
        Me.rdBtnDelegar.Checked = True
        Me.rdBtnDelegar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rdBtnDelegar.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdBtnDelegar.Location = New System.Drawing.Point(108, 218)
        Me.rdBtnDelegar.Name = "rdBtnDelegar"
        Me.rdBtnDelegar.Size = New System.Drawing.Size(64, 17)
        Me.rdBtnDelegar.TabIndex = 50
        Me.rdBtnDelegar.TabStop = True
        Me.rdBtnDelegar.Text = "Delegar"
        Me.rdBtnDelegar.UseVisualStyleBackColor = True
        '
        'rdBtnClassificar
        '
        Me.rdBtnClassificar.AutoSize = True
        Me.rdBtnClassificar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rdBtnClassificar.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdBtnClassificar.Location = New System.Drawing.Point(187, 218)
        Me.rdBtnClassificar.Name = "rdBtnClassificar"
        Me.rdBtnClassificar.Size = New System.Drawing.Size(75, 17)
        Me.rdBtnClassificar.TabIndex = 51
        Me.rdBtnClassificar.Text = "Classificar"
        Me.rdBtnClassificar.UseVisualStyleBackColor = True
        '
        'GroupBoxClassificar
        '
        Me.GroupBoxClassificar.Controls.Add(Me.LabSplitChar)
        Me.GroupBoxClassificar.Controls.Add(Me.txtSpliChar)
        Me.GroupBoxClassificar.Controls.Add(Me.Label16)
        Me.GroupBoxClassificar.Controls.Add(Me.txtReplaceChar)
        Me.GroupBoxClassificar.Controls.Add(Me.GroupBoxClassificarDet)
        Me.GroupBoxClassificar.Controls.Add(Me.chkTrataDescricao)
        Me.GroupBoxClassificar.Controls.Add(Me.chkExecutarDiligencia)
        Me.GroupBoxClassificar.Controls.Add(Me.chkCriarTarefaActo)
        Me.GroupBoxClassificar.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxClassificar.Location = New System.Drawing.Point(12, 284)
        Me.GroupBoxClassificar.Name = "GroupBoxClassificar"
        Me.GroupBoxClassificar.Size = New System.Drawing.Size(724, 216)
        Me.GroupBoxClassificar.TabIndex = 52
        Me.GroupBoxClassificar.TabStop = False
        Me.GroupBoxClassificar.Text = "Classificar"
        '
        'LabSplitChar
        '
        Me.LabSplitChar.AutoSize = True
        Me.LabSplitChar.Location = New System.Drawing.Point(503, 17)
        Me.LabSplitChar.Name = "LabSplitChar"
        Me.LabSplitChar.Size = New System.Drawing.Size(66, 13)
        Me.LabSplitChar.TabIndex = 64
        Me.LabSplitChar.Text = "Split Char : "
        '
        'txtSpliChar
        '
        Me.txtSpliChar.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSpliChar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSpliChar.Location = New System.Drawing.Point(570, 13)
        Me.txtSpliChar.MaxLength = 1
        Me.txtSpliChar.Name = "txtSpliChar"
        Me.txtSpliChar.Size = New System.Drawing.Size(18, 20)
        Me.txtSpliChar.TabIndex = 63
        Me.txtSpliChar.Text = "_"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(593, 17)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(83, 13)
        Me.Label16.TabIndex = 62
        Me.Label16.Text = "Replace Char : "
        '
        'txtReplaceChar
        '
        Me.txtReplaceChar.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtReplaceChar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtReplaceChar.Location = New System.Drawing.Point(680, 13)
        Me.txtReplaceChar.MaxLength = 3
        Me.txtReplaceChar.Name = "txtReplaceChar"
        Me.txtReplaceChar.Size = New System.Drawing.Size(24, 20)
        Me.txtReplaceChar.TabIndex = 61
        Me.txtReplaceChar.Text = "-;/"
        '
        'GroupBoxClassificarDet
        '
        Me.GroupBoxClassificarDet.Controls.Add(Me.Label5)
        Me.GroupBoxClassificarDet.Controls.Add(Me.cmbClientes)
        Me.GroupBoxClassificarDet.Controls.Add(Me.Label4)
        Me.GroupBoxClassificarDet.Controls.Add(Me.cmbSortProcessos)
        Me.GroupBoxClassificarDet.Controls.Add(Me.cmbPCs)
        Me.GroupBoxClassificarDet.Controls.Add(Me.cmbSortPastas)
        Me.GroupBoxClassificarDet.Controls.Add(Me.Label6)
        Me.GroupBoxClassificarDet.Controls.Add(Me.cmbSortPCs)
        Me.GroupBoxClassificarDet.Controls.Add(Me.cmbPastas)
        Me.GroupBoxClassificarDet.Controls.Add(Me.cmbSortClientes)
        Me.GroupBoxClassificarDet.Controls.Add(Me.Label7)
        Me.GroupBoxClassificarDet.Controls.Add(Me.cmbTarefas)
        Me.GroupBoxClassificarDet.Controls.Add(Me.cmbActos)
        Me.GroupBoxClassificarDet.Controls.Add(Me.Label8)
        Me.GroupBoxClassificarDet.Controls.Add(Me.Label9)
        Me.GroupBoxClassificarDet.Controls.Add(Me.cmbProcessos)
        Me.GroupBoxClassificarDet.Location = New System.Drawing.Point(6, 31)
        Me.GroupBoxClassificarDet.Name = "GroupBoxClassificarDet"
        Me.GroupBoxClassificarDet.Size = New System.Drawing.Size(714, 179)
        Me.GroupBoxClassificarDet.TabIndex = 56
        Me.GroupBoxClassificarDet.TabStop = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(120, 18)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(43, 13)
        Me.Label5.TabIndex = 42
        Me.Label5.Text = "Cliente"
        '
        'cmbClientes
        '
        Me.cmbClientes.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbClientes.FormattingEnabled = True
        Me.cmbClientes.Location = New System.Drawing.Point(169, 14)
        Me.cmbClientes.Name = "cmbClientes"
        Me.cmbClientes.Size = New System.Drawing.Size(531, 21)
        Me.cmbClientes.Sorted = True
        Me.cmbClientes.TabIndex = 43
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(79, 45)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(84, 13)
        Me.Label4.TabIndex = 44
        Me.Label4.Text = "Parte Contrária"
        '
        'cmbSortProcessos
        '
        Me.cmbSortProcessos.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbSortProcessos.FormattingEnabled = True
        Me.cmbSortProcessos.Items.AddRange(New Object() {"Nº", "Nome"})
        Me.cmbSortProcessos.Location = New System.Drawing.Point(6, 121)
        Me.cmbSortProcessos.Name = "cmbSortProcessos"
        Me.cmbSortProcessos.Size = New System.Drawing.Size(60, 21)
        Me.cmbSortProcessos.TabIndex = 58
        '
        'cmbPCs
        '
        Me.cmbPCs.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbPCs.FormattingEnabled = True
        Me.cmbPCs.Location = New System.Drawing.Point(169, 41)
        Me.cmbPCs.Name = "cmbPCs"
        Me.cmbPCs.Size = New System.Drawing.Size(531, 21)
        Me.cmbPCs.Sorted = True
        Me.cmbPCs.TabIndex = 45
        '
        'cmbSortPastas
        '
        Me.cmbSortPastas.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbSortPastas.FormattingEnabled = True
        Me.cmbSortPastas.Items.AddRange(New Object() {"Nº", "Nome"})
        Me.cmbSortPastas.Location = New System.Drawing.Point(6, 68)
        Me.cmbSortPastas.Name = "cmbSortPastas"
        Me.cmbSortPastas.Size = New System.Drawing.Size(60, 21)
        Me.cmbSortPastas.TabIndex = 57
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(129, 72)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(34, 13)
        Me.Label6.TabIndex = 46
        Me.Label6.Text = "Pasta"
        '
        'cmbSortPCs
        '
        Me.cmbSortPCs.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbSortPCs.FormattingEnabled = True
        Me.cmbSortPCs.Items.AddRange(New Object() {"Nº", "Nome"})
        Me.cmbSortPCs.Location = New System.Drawing.Point(6, 41)
        Me.cmbSortPCs.Name = "cmbSortPCs"
        Me.cmbSortPCs.Size = New System.Drawing.Size(60, 21)
        Me.cmbSortPCs.TabIndex = 56
        '
        'cmbPastas
        '
        Me.cmbPastas.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbPastas.FormattingEnabled = True
        Me.cmbPastas.Location = New System.Drawing.Point(169, 68)
        Me.cmbPastas.Name = "cmbPastas"
        Me.cmbPastas.Size = New System.Drawing.Size(531, 21)
        Me.cmbPastas.Sorted = True
        Me.cmbPastas.TabIndex = 47
        '
        'cmbSortClientes
        '
        Me.cmbSortClientes.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbSortClientes.FormattingEnabled = True
        Me.cmbSortClientes.Items.AddRange(New Object() {"Nº", "Nome"})
        Me.cmbSortClientes.Location = New System.Drawing.Point(6, 14)
        Me.cmbSortClientes.Name = "cmbSortClientes"
        Me.cmbSortClientes.Size = New System.Drawing.Size(60, 21)
        Me.cmbSortClientes.TabIndex = 55
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(125, 98)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(38, 13)
        Me.Label7.TabIndex = 48
        Me.Label7.Text = "Tarefa"
        '
        'cmbTarefas
        '
        Me.cmbTarefas.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbTarefas.FormattingEnabled = True
        Me.cmbTarefas.Location = New System.Drawing.Point(169, 94)
        Me.cmbTarefas.Name = "cmbTarefas"
        Me.cmbTarefas.Size = New System.Drawing.Size(531, 21)
        Me.cmbTarefas.Sorted = True
        Me.cmbTarefas.TabIndex = 49
        '
        'cmbActos
        '
        Me.cmbActos.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbActos.FormattingEnabled = True
        Me.cmbActos.Location = New System.Drawing.Point(169, 148)
        Me.cmbActos.Name = "cmbActos"
        Me.cmbActos.Size = New System.Drawing.Size(531, 21)
        Me.cmbActos.Sorted = True
        Me.cmbActos.TabIndex = 53
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(111, 125)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(52, 13)
        Me.Label8.TabIndex = 50
        Me.Label8.Text = "Processo"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(76, 152)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(87, 13)
        Me.Label9.TabIndex = 52
        Me.Label9.Text = "Acto Processual"
        '
        'cmbProcessos
        '
        Me.cmbProcessos.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbProcessos.FormattingEnabled = True
        Me.cmbProcessos.Location = New System.Drawing.Point(169, 121)
        Me.cmbProcessos.Name = "cmbProcessos"
        Me.cmbProcessos.Size = New System.Drawing.Size(531, 21)
        Me.cmbProcessos.Sorted = True
        Me.cmbProcessos.TabIndex = 51
        '
        'chkTrataDescricao
        '
        Me.chkTrataDescricao.AutoSize = True
        Me.chkTrataDescricao.Enabled = False
        Me.chkTrataDescricao.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkTrataDescricao.Location = New System.Drawing.Point(347, 15)
        Me.chkTrataDescricao.Name = "chkTrataDescricao"
        Me.chkTrataDescricao.Size = New System.Drawing.Size(147, 17)
        Me.chkTrataDescricao.TabIndex = 60
        Me.chkTrataDescricao.Text = "Tratar descrição a gravar"
        Me.chkTrataDescricao.UseVisualStyleBackColor = True
        '
        'chkExecutarDiligencia
        '
        Me.chkExecutarDiligencia.AutoSize = True
        Me.chkExecutarDiligencia.Enabled = False
        Me.chkExecutarDiligencia.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkExecutarDiligencia.Location = New System.Drawing.Point(188, 15)
        Me.chkExecutarDiligencia.Name = "chkExecutarDiligencia"
        Me.chkExecutarDiligencia.Size = New System.Drawing.Size(153, 17)
        Me.chkExecutarDiligencia.TabIndex = 59
        Me.chkExecutarDiligencia.Text = "Executar diligência criada"
        Me.chkExecutarDiligencia.UseVisualStyleBackColor = True
        '
        'chkCriarTarefaActo
        '
        Me.chkCriarTarefaActo.AutoSize = True
        Me.chkCriarTarefaActo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkCriarTarefaActo.Location = New System.Drawing.Point(11, 15)
        Me.chkCriarTarefaActo.Name = "chkCriarTarefaActo"
        Me.chkCriarTarefaActo.Size = New System.Drawing.Size(171, 17)
        Me.chkCriarTarefaActo.TabIndex = 54
        Me.chkCriarTarefaActo.Text = "Criar Tarefa / Acto Processual"
        Me.chkCriarTarefaActo.UseVisualStyleBackColor = True
        '
        'chkActiva
        '
        Me.chkActiva.AutoSize = True
        Me.chkActiva.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkActiva.Checked = True
        Me.chkActiva.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkActiva.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkActiva.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkActiva.Location = New System.Drawing.Point(678, 79)
        Me.chkActiva.Name = "chkActiva"
        Me.chkActiva.Size = New System.Drawing.Size(53, 17)
        Me.chkActiva.TabIndex = 53
        Me.chkActiva.Text = "Activa"
        Me.chkActiva.UseVisualStyleBackColor = True
        '
        'cmbSearchFields
        '
        Me.cmbSearchFields.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSearchFields.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbSearchFields.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbSearchFields.FormattingEnabled = True
        Me.cmbSearchFields.Items.AddRange(New Object() {"Indefinido", "Nr. de Pasta", "Nr. de Processo"})
        Me.cmbSearchFields.Location = New System.Drawing.Point(137, 106)
        Me.cmbSearchFields.Name = "cmbSearchFields"
        Me.cmbSearchFields.Size = New System.Drawing.Size(151, 21)
        Me.cmbSearchFields.Sorted = True
        Me.cmbSearchFields.TabIndex = 55
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(28, 110)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(103, 13)
        Me.Label14.TabIndex = 56
        Me.Label14.Text = "Tipo de pesquisa : "
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(745, 39)
        Me.GroupBox1.TabIndex = 80
        Me.GroupBox1.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(46, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(179, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(6, 11)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(224, 21)
        Me.Label2.TabIndex = 71
        Me.Label2.Text = "REGRAS PARA ACTIVIDADES"
        '
        'txtTaskName
        '
        Me.txtTaskName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtTaskName.Enabled = False
        Me.txtTaskName.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTaskName.Location = New System.Drawing.Point(137, 134)
        Me.txtTaskName.MaxLength = 200
        Me.txtTaskName.Name = "txtTaskName"
        Me.txtTaskName.Size = New System.Drawing.Size(407, 22)
        Me.txtTaskName.TabIndex = 82
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 139)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(119, 13)
        Me.Label1.TabIndex = 81
        Me.Label1.Text = "Descrição Diligência : "
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(550, 139)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(156, 13)
        Me.Label17.TabIndex = 84
        Me.Label17.Text = "(Omisso = Nome do Ficheiro)"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(48, 168)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(83, 13)
        Me.Label3.TabIndex = 85
        Me.Label3.Text = "Pesquisar em : "
        '
        'cmbFindPCTs
        '
        Me.cmbFindPCTs.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFindPCTs.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbFindPCTs.FormattingEnabled = True
        Me.cmbFindPCTs.Location = New System.Drawing.Point(195, 191)
        Me.cmbFindPCTs.Name = "cmbFindPCTs"
        Me.cmbFindPCTs.Size = New System.Drawing.Size(506, 21)
        Me.cmbFindPCTs.Sorted = True
        Me.cmbFindPCTs.TabIndex = 87
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(137, 168)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(52, 13)
        Me.Label18.TabIndex = 88
        Me.Label18.Text = "Cliente : "
        '
        'butFindClientes
        '
        Me.butFindClientes.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.butFindClientes.Location = New System.Drawing.Point(705, 165)
        Me.butFindClientes.Name = "butFindClientes"
        Me.butFindClientes.Size = New System.Drawing.Size(31, 21)
        Me.butFindClientes.TabIndex = 89
        Me.butFindClientes.Text = "..."
        Me.butFindClientes.UseVisualStyleBackColor = True
        '
        'butFindPCTs
        '
        Me.butFindPCTs.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.butFindPCTs.Location = New System.Drawing.Point(705, 190)
        Me.butFindPCTs.Name = "butFindPCTs"
        Me.butFindPCTs.Size = New System.Drawing.Size(31, 21)
        Me.butFindPCTs.TabIndex = 90
        Me.butFindPCTs.Text = "..."
        Me.butFindPCTs.UseVisualStyleBackColor = True
        '
        'cmbFindClientes
        '
        Me.cmbFindClientes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFindClientes.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbFindClientes.FormattingEnabled = True
        Me.cmbFindClientes.Location = New System.Drawing.Point(195, 166)
        Me.cmbFindClientes.Name = "cmbFindClientes"
        Me.cmbFindClientes.Size = New System.Drawing.Size(506, 21)
        Me.cmbFindClientes.Sorted = True
        Me.cmbFindClientes.TabIndex = 91
        '
        'Form_Regra
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(745, 512)
        Me.Controls.Add(Me.cmbFindClientes)
        Me.Controls.Add(Me.butFindPCTs)
        Me.Controls.Add(Me.butFindClientes)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.cmbFindPCTs)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.txtTaskName)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.cmbSearchFields)
        Me.Controls.Add(Me.chkActiva)
        Me.Controls.Add(Me.GroupBoxClassificar)
        Me.Controls.Add(Me.rdBtnClassificar)
        Me.Controls.Add(Me.rdBtnDelegar)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.GroupBoxDelegar)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.txtKEYWORD)
        Me.Controls.Add(Me.txtDES)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.btnCancelar)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form_Regra"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Regra para Actividade"
        Me.GroupBoxDelegar.ResumeLayout(False)
        Me.GroupBoxDelegar.PerformLayout()
        Me.GroupBoxClassificar.ResumeLayout(False)
        Me.GroupBoxClassificar.PerformLayout()
        Me.GroupBoxClassificarDet.ResumeLayout(False)
        Me.GroupBoxClassificarDet.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancelar As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtDES As System.Windows.Forms.TextBox
    Friend WithEvents txtKEYWORD As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents GroupBoxDelegar As System.Windows.Forms.GroupBox
    Friend WithEvents cmbExecutantes As System.Windows.Forms.ComboBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents rdBtnDelegar As System.Windows.Forms.RadioButton
    Friend WithEvents rdBtnClassificar As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBoxClassificar As System.Windows.Forms.GroupBox
    Friend WithEvents cmbSortProcessos As System.Windows.Forms.ComboBox
    Friend WithEvents cmbSortPastas As System.Windows.Forms.ComboBox
    Friend WithEvents cmbSortPCs As System.Windows.Forms.ComboBox
    Friend WithEvents cmbSortClientes As System.Windows.Forms.ComboBox
    Friend WithEvents chkCriarTarefaActo As System.Windows.Forms.CheckBox
    Friend WithEvents cmbActos As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents cmbProcessos As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cmbTarefas As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cmbPastas As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cmbPCs As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmbClientes As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents chkActiva As System.Windows.Forms.CheckBox
    Friend WithEvents cmbSearchFields As System.Windows.Forms.ComboBox
    Friend WithEvents chkExecutarDiligencia As System.Windows.Forms.CheckBox
    Friend WithEvents chkTrataDescricao As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBoxClassificarDet As System.Windows.Forms.GroupBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtReplaceChar As System.Windows.Forms.TextBox
    Friend WithEvents LabSplitChar As System.Windows.Forms.Label
    Friend WithEvents txtSpliChar As System.Windows.Forms.TextBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtTaskName As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmbFindPCTs As System.Windows.Forms.ComboBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents butFindClientes As System.Windows.Forms.Button
    Friend WithEvents butFindPCTs As System.Windows.Forms.Button
    Friend WithEvents cmbFindClientes As System.Windows.Forms.ComboBox
End Class
