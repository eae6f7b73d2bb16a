<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Classificar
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_Classificar))
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cmbClientes = New System.Windows.Forms.ComboBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancelar = New System.Windows.Forms.Button()
        Me.cmbPCs = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmbPastas = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cmbTarefas = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cmbProcessos = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cmbActos = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.chkCriarTarefaActo = New System.Windows.Forms.CheckBox()
        Me.labelDatahora = New System.Windows.Forms.Label()
        Me.labelExecutante = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.cmbSortClientes = New System.Windows.Forms.ComboBox()
        Me.cmbSortPCs = New System.Windows.Forms.ComboBox()
        Me.cmbSortPastas = New System.Windows.Forms.ComboBox()
        Me.cmbSortProcessos = New System.Windows.Forms.ComboBox()
        Me.chkExecutarDiligencia = New System.Windows.Forms.CheckBox()
        Me.txtActividade = New System.Windows.Forms.TextBox()
        Me.butSaveActividade = New System.Windows.Forms.Button()
        Me.butSend2Pend = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ButEditActividade = New System.Windows.Forms.Button()
        Me.ButCancelEditActividade = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(115, 167)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(43, 13)
        Me.Label5.TabIndex = 14
        Me.Label5.Text = "Cliente"
        '
        'cmbClientes
        '
        Me.cmbClientes.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbClientes.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbClientes.FormattingEnabled = True
        Me.cmbClientes.Location = New System.Drawing.Point(163, 163)
        Me.cmbClientes.Name = "cmbClientes"
        Me.cmbClientes.Size = New System.Drawing.Size(476, 21)
        Me.cmbClientes.Sorted = True
        Me.cmbClientes.TabIndex = 15
        '
        'btnOK
        '
        Me.btnOK.FlatAppearance.BorderSize = 0
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOK.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOK.Image = CType(resources.GetObject("btnOK.Image"), System.Drawing.Image)
        Me.btnOK.Location = New System.Drawing.Point(563, 44)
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
        Me.btnCancelar.Location = New System.Drawing.Point(607, 44)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(38, 38)
        Me.btnCancelar.TabIndex = 17
        Me.ToolTip1.SetToolTip(Me.btnCancelar, "Cancelar")
        Me.btnCancelar.UseVisualStyleBackColor = True
        '
        'cmbPCs
        '
        Me.cmbPCs.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbPCs.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbPCs.FormattingEnabled = True
        Me.cmbPCs.Location = New System.Drawing.Point(163, 190)
        Me.cmbPCs.Name = "cmbPCs"
        Me.cmbPCs.Size = New System.Drawing.Size(476, 21)
        Me.cmbPCs.Sorted = True
        Me.cmbPCs.TabIndex = 19
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(74, 194)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(84, 13)
        Me.Label4.TabIndex = 18
        Me.Label4.Text = "Parte Contrária"
        '
        'cmbPastas
        '
        Me.cmbPastas.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbPastas.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbPastas.FormattingEnabled = True
        Me.cmbPastas.Location = New System.Drawing.Point(163, 217)
        Me.cmbPastas.Name = "cmbPastas"
        Me.cmbPastas.Size = New System.Drawing.Size(476, 21)
        Me.cmbPastas.Sorted = True
        Me.cmbPastas.TabIndex = 21
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(124, 221)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(34, 13)
        Me.Label6.TabIndex = 20
        Me.Label6.Text = "Pasta"
        '
        'cmbTarefas
        '
        Me.cmbTarefas.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbTarefas.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbTarefas.FormattingEnabled = True
        Me.cmbTarefas.Location = New System.Drawing.Point(163, 243)
        Me.cmbTarefas.Name = "cmbTarefas"
        Me.cmbTarefas.Size = New System.Drawing.Size(476, 21)
        Me.cmbTarefas.Sorted = True
        Me.cmbTarefas.TabIndex = 23
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(120, 247)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(38, 13)
        Me.Label7.TabIndex = 22
        Me.Label7.Text = "Tarefa"
        '
        'cmbProcessos
        '
        Me.cmbProcessos.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbProcessos.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbProcessos.FormattingEnabled = True
        Me.cmbProcessos.Location = New System.Drawing.Point(163, 271)
        Me.cmbProcessos.Name = "cmbProcessos"
        Me.cmbProcessos.Size = New System.Drawing.Size(476, 21)
        Me.cmbProcessos.Sorted = True
        Me.cmbProcessos.TabIndex = 25
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(106, 275)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(52, 13)
        Me.Label8.TabIndex = 24
        Me.Label8.Text = "Processo"
        '
        'cmbActos
        '
        Me.cmbActos.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbActos.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbActos.FormattingEnabled = True
        Me.cmbActos.Location = New System.Drawing.Point(163, 297)
        Me.cmbActos.Name = "cmbActos"
        Me.cmbActos.Size = New System.Drawing.Size(476, 21)
        Me.cmbActos.Sorted = True
        Me.cmbActos.TabIndex = 27
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(71, 301)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(87, 13)
        Me.Label9.TabIndex = 26
        Me.Label9.Text = "Acto Processual"
        '
        'chkCriarTarefaActo
        '
        Me.chkCriarTarefaActo.AutoSize = True
        Me.chkCriarTarefaActo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkCriarTarefaActo.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCriarTarefaActo.Location = New System.Drawing.Point(163, 141)
        Me.chkCriarTarefaActo.Name = "chkCriarTarefaActo"
        Me.chkCriarTarefaActo.Size = New System.Drawing.Size(171, 17)
        Me.chkCriarTarefaActo.TabIndex = 28
        Me.chkCriarTarefaActo.Text = "Criar Tarefa / Acto Processual"
        Me.chkCriarTarefaActo.UseVisualStyleBackColor = True
        '
        'labelDatahora
        '
        Me.labelDatahora.AutoSize = True
        Me.labelDatahora.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labelDatahora.Location = New System.Drawing.Point(160, 70)
        Me.labelDatahora.Name = "labelDatahora"
        Me.labelDatahora.Size = New System.Drawing.Size(16, 13)
        Me.labelDatahora.TabIndex = 36
        Me.labelDatahora.Text = "..."
        '
        'labelExecutante
        '
        Me.labelExecutante.AutoSize = True
        Me.labelExecutante.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labelExecutante.Location = New System.Drawing.Point(160, 92)
        Me.labelExecutante.Name = "labelExecutante"
        Me.labelExecutante.Size = New System.Drawing.Size(16, 13)
        Me.labelExecutante.TabIndex = 35
        Me.labelExecutante.Text = "..."
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(99, 118)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(56, 13)
        Me.Label10.TabIndex = 34
        Me.Label10.Text = "Descrição"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(93, 92)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(63, 13)
        Me.Label11.TabIndex = 33
        Me.Label11.Text = "Executante"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(124, 70)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(31, 13)
        Me.Label12.TabIndex = 32
        Me.Label12.Text = "Data"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(12, 70)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(63, 13)
        Me.Label13.TabIndex = 31
        Me.Label13.Text = "Actividade:"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(5, 144)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(75, 13)
        Me.Label14.TabIndex = 37
        Me.Label14.Text = "Classificação:"
        '
        'cmbSortClientes
        '
        Me.cmbSortClientes.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbSortClientes.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbSortClientes.FormattingEnabled = True
        Me.cmbSortClientes.Items.AddRange(New Object() {"Nº", "Nome"})
        Me.cmbSortClientes.Location = New System.Drawing.Point(8, 163)
        Me.cmbSortClientes.Name = "cmbSortClientes"
        Me.cmbSortClientes.Size = New System.Drawing.Size(60, 21)
        Me.cmbSortClientes.TabIndex = 38
        '
        'cmbSortPCs
        '
        Me.cmbSortPCs.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbSortPCs.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbSortPCs.FormattingEnabled = True
        Me.cmbSortPCs.Items.AddRange(New Object() {"Nº", "Nome"})
        Me.cmbSortPCs.Location = New System.Drawing.Point(7, 190)
        Me.cmbSortPCs.Name = "cmbSortPCs"
        Me.cmbSortPCs.Size = New System.Drawing.Size(60, 21)
        Me.cmbSortPCs.TabIndex = 39
        '
        'cmbSortPastas
        '
        Me.cmbSortPastas.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbSortPastas.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbSortPastas.FormattingEnabled = True
        Me.cmbSortPastas.Items.AddRange(New Object() {"Nº", "Nome"})
        Me.cmbSortPastas.Location = New System.Drawing.Point(7, 217)
        Me.cmbSortPastas.Name = "cmbSortPastas"
        Me.cmbSortPastas.Size = New System.Drawing.Size(60, 21)
        Me.cmbSortPastas.TabIndex = 40
        '
        'cmbSortProcessos
        '
        Me.cmbSortProcessos.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbSortProcessos.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbSortProcessos.FormattingEnabled = True
        Me.cmbSortProcessos.Items.AddRange(New Object() {"Nº", "Nome"})
        Me.cmbSortProcessos.Location = New System.Drawing.Point(7, 271)
        Me.cmbSortProcessos.Name = "cmbSortProcessos"
        Me.cmbSortProcessos.Size = New System.Drawing.Size(60, 21)
        Me.cmbSortProcessos.TabIndex = 41
        '
        'chkExecutarDiligencia
        '
        Me.chkExecutarDiligencia.AutoSize = True
        Me.chkExecutarDiligencia.Enabled = False
        Me.chkExecutarDiligencia.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkExecutarDiligencia.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkExecutarDiligencia.Location = New System.Drawing.Point(338, 141)
        Me.chkExecutarDiligencia.Name = "chkExecutarDiligencia"
        Me.chkExecutarDiligencia.Size = New System.Drawing.Size(153, 17)
        Me.chkExecutarDiligencia.TabIndex = 61
        Me.chkExecutarDiligencia.Text = "Executar diligência criada"
        Me.chkExecutarDiligencia.UseVisualStyleBackColor = True
        '
        'txtActividade
        '
        Me.txtActividade.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtActividade.Enabled = False
        Me.txtActividade.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtActividade.Location = New System.Drawing.Point(163, 113)
        Me.txtActividade.Name = "txtActividade"
        Me.txtActividade.Size = New System.Drawing.Size(203, 22)
        Me.txtActividade.TabIndex = 62
        '
        'butSaveActividade
        '
        Me.butSaveActividade.Enabled = False
        Me.butSaveActividade.FlatAppearance.BorderSize = 0
        Me.butSaveActividade.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butSaveActividade.Image = CType(resources.GetObject("butSaveActividade.Image"), System.Drawing.Image)
        Me.butSaveActividade.Location = New System.Drawing.Point(399, 114)
        Me.butSaveActividade.Name = "butSaveActividade"
        Me.butSaveActividade.Size = New System.Drawing.Size(21, 20)
        Me.butSaveActividade.TabIndex = 63
        Me.butSaveActividade.UseVisualStyleBackColor = True
        '
        'butSend2Pend
        '
        Me.butSend2Pend.FlatAppearance.BorderSize = 0
        Me.butSend2Pend.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butSend2Pend.Image = CType(resources.GetObject("butSend2Pend.Image"), System.Drawing.Image)
        Me.butSend2Pend.Location = New System.Drawing.Point(452, 114)
        Me.butSend2Pend.Name = "butSend2Pend"
        Me.butSend2Pend.Size = New System.Drawing.Size(21, 20)
        Me.butSend2Pend.TabIndex = 64
        Me.ToolTip1.SetToolTip(Me.butSend2Pend, "Envio para área de Pendentes para reprocessamento")
        Me.butSend2Pend.UseVisualStyleBackColor = True
        Me.ToolTip1.ToolTipTitle = "Envio para pendentes"
        '
        'ButEditActividade
        '
        Me.ButEditActividade.FlatAppearance.BorderSize = 0
        Me.ButEditActividade.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButEditActividade.Image = CType(resources.GetObject("ButEditActividade.Image"), System.Drawing.Image)
        Me.ButEditActividade.Location = New System.Drawing.Point(372, 114)
        Me.ButEditActividade.Name = "ButEditActividade"
        Me.ButEditActividade.Size = New System.Drawing.Size(21, 20)
        Me.ButEditActividade.TabIndex = 65
        Me.ButEditActividade.UseVisualStyleBackColor = True
        '
        'ButCancelEditActividade
        '
        Me.ButCancelEditActividade.Enabled = False
        Me.ButCancelEditActividade.FlatAppearance.BorderSize = 0
        Me.ButCancelEditActividade.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButCancelEditActividade.Image = CType(resources.GetObject("ButCancelEditActividade.Image"), System.Drawing.Image)
        Me.ButCancelEditActividade.Location = New System.Drawing.Point(426, 114)
        Me.ButCancelEditActividade.Name = "ButCancelEditActividade"
        Me.ButCancelEditActividade.Size = New System.Drawing.Size(21, 20)
        Me.ButCancelEditActividade.TabIndex = 66
        Me.ButCancelEditActividade.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(651, 39)
        Me.GroupBox1.TabIndex = 77
        Me.GroupBox1.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(46, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(179, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(6, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(205, 21)
        Me.Label1.TabIndex = 71
        Me.Label1.Text = "CLASSIFICAR ACTIVIDADE"
        '
        'Form_Classificar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(651, 364)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ButCancelEditActividade)
        Me.Controls.Add(Me.ButEditActividade)
        Me.Controls.Add(Me.butSend2Pend)
        Me.Controls.Add(Me.butSaveActividade)
        Me.Controls.Add(Me.txtActividade)
        Me.Controls.Add(Me.chkExecutarDiligencia)
        Me.Controls.Add(Me.cmbSortProcessos)
        Me.Controls.Add(Me.cmbSortPastas)
        Me.Controls.Add(Me.cmbSortPCs)
        Me.Controls.Add(Me.cmbSortClientes)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.labelDatahora)
        Me.Controls.Add(Me.labelExecutante)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.chkCriarTarefaActo)
        Me.Controls.Add(Me.cmbActos)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.cmbProcessos)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.cmbTarefas)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.cmbPastas)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.cmbPCs)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.btnCancelar)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.cmbClientes)
        Me.Controls.Add(Me.Label5)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form_Classificar"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Classificar Actividade"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cmbClientes As System.Windows.Forms.ComboBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancelar As System.Windows.Forms.Button
    Friend WithEvents cmbPCs As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmbPastas As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cmbTarefas As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cmbProcessos As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cmbActos As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents chkCriarTarefaActo As System.Windows.Forms.CheckBox
    Friend WithEvents labelDatahora As System.Windows.Forms.Label
    Friend WithEvents labelExecutante As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents cmbSortClientes As System.Windows.Forms.ComboBox
    Friend WithEvents cmbSortPCs As System.Windows.Forms.ComboBox
    Friend WithEvents cmbSortPastas As System.Windows.Forms.ComboBox
    Friend WithEvents cmbSortProcessos As System.Windows.Forms.ComboBox
    Friend WithEvents chkExecutarDiligencia As System.Windows.Forms.CheckBox
    Friend WithEvents txtActividade As System.Windows.Forms.TextBox
    Friend WithEvents butSaveActividade As System.Windows.Forms.Button
    Friend WithEvents butSend2Pend As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ButEditActividade As System.Windows.Forms.Button
    Friend WithEvents ButCancelEditActividade As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
