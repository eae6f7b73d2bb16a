<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Documentos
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_Documentos))
        Me.DataGridViewDocuments = New System.Windows.Forms.DataGridView()
        Me.ID_DOC = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DATA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EXECUTANTE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DESCRICAO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TIPODOC = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.dateEnd = New System.Windows.Forms.DateTimePicker()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.dateIni = New System.Windows.Forms.DateTimePicker()
        Me.cmbExecutantes = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnCancelar = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.cmdCriterios = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.labelTotDocumentos = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtNumCliente = New System.Windows.Forms.TextBox()
        Me.txtNomeCliente = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtNInternoPasta = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtNumPasta = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtNIFCliente = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtContratoPasta = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.cmbCentroResultados = New System.Windows.Forms.ComboBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.cmbDepartamentos = New System.Windows.Forms.ComboBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.cmbCamposDinamicosPasta = New System.Windows.Forms.ComboBox()
        Me.txtCampoDinamicoPasta = New System.Windows.Forms.TextBox()
        Me.txtNumTribProc = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.txtNumProc = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.txtContratoProc = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.txtValorProc = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.cmbEspecies = New System.Windows.Forms.ComboBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.cmbTiposProc = New System.Windows.Forms.ComboBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.txtDescPasta = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.txtDescProc = New System.Windows.Forms.TextBox()
        Me.cmbTribunais = New System.Windows.Forms.ComboBox()
        Me.cmbCamposDinamicosProc = New System.Windows.Forms.ComboBox()
        Me.txtCampoDinamicoProc = New System.Windows.Forms.TextBox()
        Me.cmdLimpar = New System.Windows.Forms.Button()
        Me.cmbTipoDocumento = New System.Windows.Forms.ComboBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.txtKeyWords = New System.Windows.Forms.TextBox()
        Me.butClearTipo = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtDescricao = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        CType(Me.DataGridViewDocuments, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'DataGridViewDocuments
        '
        Me.DataGridViewDocuments.AllowUserToAddRows = False
        Me.DataGridViewDocuments.AllowUserToDeleteRows = False
        Me.DataGridViewDocuments.AllowUserToOrderColumns = True
        Me.DataGridViewDocuments.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewDocuments.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridViewDocuments.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewDocuments.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ID_DOC, Me.DATA, Me.EXECUTANTE, Me.DESCRICAO, Me.TIPODOC})
        Me.DataGridViewDocuments.Location = New System.Drawing.Point(370, 114)
        Me.DataGridViewDocuments.MultiSelect = False
        Me.DataGridViewDocuments.Name = "DataGridViewDocuments"
        Me.DataGridViewDocuments.ReadOnly = True
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewDocuments.RowHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridViewDocuments.RowHeadersVisible = False
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataGridViewDocuments.RowsDefaultCellStyle = DataGridViewCellStyle3
        Me.DataGridViewDocuments.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewDocuments.Size = New System.Drawing.Size(350, 463)
        Me.DataGridViewDocuments.TabIndex = 15
        '
        'ID_DOC
        '
        Me.ID_DOC.HeaderText = "ID_DOC"
        Me.ID_DOC.Name = "ID_DOC"
        Me.ID_DOC.ReadOnly = True
        Me.ID_DOC.Visible = False
        '
        'DATA
        '
        Me.DATA.HeaderText = "Data"
        Me.DATA.Name = "DATA"
        Me.DATA.ReadOnly = True
        Me.DATA.Width = 70
        '
        'EXECUTANTE
        '
        Me.EXECUTANTE.HeaderText = "Executante"
        Me.EXECUTANTE.Name = "EXECUTANTE"
        Me.EXECUTANTE.ReadOnly = True
        '
        'DESCRICAO
        '
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.Color.Blue
        Me.DESCRICAO.DefaultCellStyle = DataGridViewCellStyle4
        Me.DESCRICAO.HeaderText = "Descrição"
        Me.DESCRICAO.Name = "DESCRICAO"
        Me.DESCRICAO.ReadOnly = True
        Me.DESCRICAO.Width = 159
        '
        'TIPODOC (the document type that LoadGridDocuments hands as each row's fifth value)
        '
        Me.TIPODOC.HeaderText = "Tipo"
        Me.TIPODOC.Name = "TIPODOC"
        Me.TIPODOC.ReadOnly = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(246, 118)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(24, 13)
        Me.Label8.TabIndex = 43
        Me.Label8.Text = "Até"
        '
        'dateEnd
        '
        Me.dateEnd.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dateEnd.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dateEnd.Location = New System.Drawing.Point(276, 114)
        Me.dateEnd.Name = "dateEnd"
        Me.dateEnd.Size = New System.Drawing.Size(88, 22)
        Me.dateEnd.TabIndex = 42
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(233, 96)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(39, 13)
        Me.Label7.TabIndex = 41
        Me.Label7.Text = "Desde"
        '
        'dateIni
        '
        Me.dateIni.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dateIni.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dateIni.Location = New System.Drawing.Point(276, 92)
        Me.dateIni.Name = "dateIni"
        Me.dateIni.Size = New System.Drawing.Size(88, 22)
        Me.dateIni.TabIndex = 40
        Me.dateIni.Value = New Date(2008, 1, 1, 0, 0, 0, 0)
        '
        'cmbExecutantes
        '
        Me.cmbExecutantes.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbExecutantes.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbExecutantes.FormattingEnabled = True
        Me.cmbExecutantes.Location = New System.Drawing.Point(79, 100)
        Me.cmbExecutantes.Name = "cmbExecutantes"
        Me.cmbExecutantes.Size = New System.Drawing.Size(149, 21)
        Me.cmbExecutantes.Sorted = True
        Me.cmbExecutantes.TabIndex = 39
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(12, 104)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(63, 13)
        Me.Label5.TabIndex = 38
        Me.Label5.Text = "Executante"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(372, 92)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(116, 13)
        Me.Label4.TabIndex = 44
        Me.Label4.Text = "Lista de Documentos"
        '
        'btnCancelar
        '
        Me.btnCancelar.FlatAppearance.BorderSize = 0
        Me.btnCancelar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancelar.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancelar.Image = CType(resources.GetObject("btnCancelar.Image"), System.Drawing.Image)
        Me.btnCancelar.Location = New System.Drawing.Point(682, 40)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(38, 35)
        Me.btnCancelar.TabIndex = 46
        Me.ToolTip1.SetToolTip(Me.btnCancelar, "Cancelar")
        Me.btnCancelar.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.FlatAppearance.BorderSize = 0
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOK.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOK.Image = CType(resources.GetObject("btnOK.Image"), System.Drawing.Image)
        Me.btnOK.Location = New System.Drawing.Point(638, 40)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(38, 34)
        Me.btnOK.TabIndex = 45
        Me.ToolTip1.SetToolTip(Me.btnOK, "Ok")
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'cmdCriterios
        '
        Me.cmdCriterios.FlatAppearance.BorderSize = 0
        Me.cmdCriterios.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCriterios.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCriterios.Image = CType(resources.GetObject("cmdCriterios.Image"), System.Drawing.Image)
        Me.cmdCriterios.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdCriterios.Location = New System.Drawing.Point(276, 40)
        Me.cmdCriterios.Name = "cmdCriterios"
        Me.cmdCriterios.Size = New System.Drawing.Size(84, 34)
        Me.cmdCriterios.TabIndex = 47
        Me.cmdCriterios.Text = "Aplicar"
        Me.cmdCriterios.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdCriterios.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(12, 78)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(196, 13)
        Me.Label6.TabIndex = 48
        Me.Label6.Text = "Critérios de selecção de documentos"
        '
        'labelTotDocumentos
        '
        Me.labelTotDocumentos.AutoSize = True
        Me.labelTotDocumentos.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labelTotDocumentos.Location = New System.Drawing.Point(493, 585)
        Me.labelTotDocumentos.Name = "labelTotDocumentos"
        Me.labelTotDocumentos.Size = New System.Drawing.Size(16, 13)
        Me.labelTotDocumentos.TabIndex = 50
        Me.labelTotDocumentos.Text = "..."
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(372, 585)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(115, 13)
        Me.Label9.TabIndex = 49
        Me.Label9.Text = "Total de documentos"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(6, 20)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(20, 13)
        Me.Label10.TabIndex = 51
        Me.Label10.Text = "Nº"
        '
        'txtNumCliente
        '
        Me.txtNumCliente.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNumCliente.Location = New System.Drawing.Point(31, 15)
        Me.txtNumCliente.Name = "txtNumCliente"
        Me.txtNumCliente.Size = New System.Drawing.Size(55, 22)
        Me.txtNumCliente.TabIndex = 52
        '
        'txtNomeCliente
        '
        Me.txtNomeCliente.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNomeCliente.Location = New System.Drawing.Point(235, 15)
        Me.txtNomeCliente.Name = "txtNomeCliente"
        Me.txtNomeCliente.Size = New System.Drawing.Size(113, 22)
        Me.txtNomeCliente.TabIndex = 54
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(196, 20)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(37, 13)
        Me.Label11.TabIndex = 53
        Me.Label11.Text = "Nome"
        '
        'txtNInternoPasta
        '
        Me.txtNInternoPasta.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNInternoPasta.Location = New System.Drawing.Point(152, 15)
        Me.txtNInternoPasta.Name = "txtNInternoPasta"
        Me.txtNInternoPasta.Size = New System.Drawing.Size(71, 22)
        Me.txtNInternoPasta.TabIndex = 58
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(87, 20)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(61, 13)
        Me.Label12.TabIndex = 57
        Me.Label12.Text = "Nº Interno"
        '
        'txtNumPasta
        '
        Me.txtNumPasta.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNumPasta.Location = New System.Drawing.Point(31, 15)
        Me.txtNumPasta.Name = "txtNumPasta"
        Me.txtNumPasta.Size = New System.Drawing.Size(54, 22)
        Me.txtNumPasta.TabIndex = 56
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(6, 20)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(20, 13)
        Me.Label13.TabIndex = 55
        Me.Label13.Text = "Nº"
        '
        'txtNIFCliente
        '
        Me.txtNIFCliente.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNIFCliente.Location = New System.Drawing.Point(119, 15)
        Me.txtNIFCliente.Name = "txtNIFCliente"
        Me.txtNIFCliente.Size = New System.Drawing.Size(70, 22)
        Me.txtNIFCliente.TabIndex = 60
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(92, 20)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(24, 13)
        Me.Label14.TabIndex = 59
        Me.Label14.Text = "NIF"
        '
        'txtContratoPasta
        '
        Me.txtContratoPasta.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtContratoPasta.Location = New System.Drawing.Point(302, 15)
        Me.txtContratoPasta.Name = "txtContratoPasta"
        Me.txtContratoPasta.Size = New System.Drawing.Size(46, 22)
        Me.txtContratoPasta.TabIndex = 62
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(227, 20)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(69, 13)
        Me.Label15.TabIndex = 61
        Me.Label15.Text = "Nº Contrato"
        '
        'cmbCentroResultados
        '
        Me.cmbCentroResultados.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbCentroResultados.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbCentroResultados.FormattingEnabled = True
        Me.cmbCentroResultados.Location = New System.Drawing.Point(112, 69)
        Me.cmbCentroResultados.Name = "cmbCentroResultados"
        Me.cmbCentroResultados.Size = New System.Drawing.Size(236, 21)
        Me.cmbCentroResultados.Sorted = True
        Me.cmbCentroResultados.TabIndex = 64
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(6, 73)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(102, 13)
        Me.Label16.TabIndex = 63
        Me.Label16.Text = "Centro Resultados"
        '
        'cmbDepartamentos
        '
        Me.cmbDepartamentos.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbDepartamentos.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbDepartamentos.FormattingEnabled = True
        Me.cmbDepartamentos.Location = New System.Drawing.Point(95, 96)
        Me.cmbDepartamentos.Name = "cmbDepartamentos"
        Me.cmbDepartamentos.Size = New System.Drawing.Size(253, 21)
        Me.cmbDepartamentos.Sorted = True
        Me.cmbDepartamentos.TabIndex = 66
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(8, 100)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(81, 13)
        Me.Label17.TabIndex = 65
        Me.Label17.Text = "Departamento"
        '
        'cmbCamposDinamicosPasta
        '
        Me.cmbCamposDinamicosPasta.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbCamposDinamicosPasta.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbCamposDinamicosPasta.FormattingEnabled = True
        Me.cmbCamposDinamicosPasta.Location = New System.Drawing.Point(9, 125)
        Me.cmbCamposDinamicosPasta.Name = "cmbCamposDinamicosPasta"
        Me.cmbCamposDinamicosPasta.Size = New System.Drawing.Size(185, 21)
        Me.cmbCamposDinamicosPasta.Sorted = True
        Me.cmbCamposDinamicosPasta.TabIndex = 67
        '
        'txtCampoDinamicoPasta
        '
        Me.txtCampoDinamicoPasta.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCampoDinamicoPasta.Location = New System.Drawing.Point(197, 124)
        Me.txtCampoDinamicoPasta.Name = "txtCampoDinamicoPasta"
        Me.txtCampoDinamicoPasta.Size = New System.Drawing.Size(151, 22)
        Me.txtCampoDinamicoPasta.TabIndex = 68
        '
        'txtNumTribProc
        '
        Me.txtNumTribProc.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNumTribProc.Location = New System.Drawing.Point(161, 15)
        Me.txtNumTribProc.Name = "txtNumTribProc"
        Me.txtNumTribProc.Size = New System.Drawing.Size(61, 22)
        Me.txtNumTribProc.TabIndex = 72
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(91, 20)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(65, 13)
        Me.Label18.TabIndex = 71
        Me.Label18.Text = "Nº Tribunal"
        '
        'txtNumProc
        '
        Me.txtNumProc.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNumProc.Location = New System.Drawing.Point(31, 15)
        Me.txtNumProc.Name = "txtNumProc"
        Me.txtNumProc.Size = New System.Drawing.Size(54, 22)
        Me.txtNumProc.TabIndex = 70
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(6, 20)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(20, 13)
        Me.Label19.TabIndex = 69
        Me.Label19.Text = "Nº"
        '
        'txtContratoProc
        '
        Me.txtContratoProc.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtContratoProc.Location = New System.Drawing.Point(298, 15)
        Me.txtContratoProc.Name = "txtContratoProc"
        Me.txtContratoProc.Size = New System.Drawing.Size(50, 22)
        Me.txtContratoProc.TabIndex = 74
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(227, 20)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(69, 13)
        Me.Label20.TabIndex = 73
        Me.Label20.Text = "Nº Contrato"
        '
        'txtValorProc
        '
        Me.txtValorProc.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtValorProc.Location = New System.Drawing.Point(76, 66)
        Me.txtValorProc.Name = "txtValorProc"
        Me.txtValorProc.Size = New System.Drawing.Size(69, 22)
        Me.txtValorProc.TabIndex = 76
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(6, 71)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(67, 13)
        Me.Label21.TabIndex = 75
        Me.Label21.Text = "Valor Acção"
        '
        'cmbEspecies
        '
        Me.cmbEspecies.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbEspecies.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbEspecies.FormattingEnabled = True
        Me.cmbEspecies.Location = New System.Drawing.Point(51, 95)
        Me.cmbEspecies.Name = "cmbEspecies"
        Me.cmbEspecies.Size = New System.Drawing.Size(94, 21)
        Me.cmbEspecies.Sorted = True
        Me.cmbEspecies.TabIndex = 78
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(6, 99)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(45, 13)
        Me.Label22.TabIndex = 77
        Me.Label22.Text = "Espécie"
        '
        'cmbTiposProc
        '
        Me.cmbTiposProc.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbTiposProc.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbTiposProc.FormattingEnabled = True
        Me.cmbTiposProc.Location = New System.Drawing.Point(199, 95)
        Me.cmbTiposProc.Name = "cmbTiposProc"
        Me.cmbTiposProc.Size = New System.Drawing.Size(149, 21)
        Me.cmbTiposProc.Sorted = True
        Me.cmbTiposProc.TabIndex = 80
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(164, 99)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(29, 13)
        Me.Label23.TabIndex = 79
        Me.Label23.Text = "Tipo"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(149, 71)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(49, 13)
        Me.Label24.TabIndex = 81
        Me.Label24.Text = "Tribunal"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtNIFCliente)
        Me.GroupBox1.Controls.Add(Me.txtNumCliente)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Label14)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.txtNomeCliente)
        Me.GroupBox1.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(10, 223)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(354, 43)
        Me.GroupBox1.TabIndex = 85
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Cliente/Parte Contrária"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label25)
        Me.GroupBox2.Controls.Add(Me.txtDescPasta)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.txtNumPasta)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.txtNInternoPasta)
        Me.GroupBox2.Controls.Add(Me.Label15)
        Me.GroupBox2.Controls.Add(Me.txtContratoPasta)
        Me.GroupBox2.Controls.Add(Me.Label16)
        Me.GroupBox2.Controls.Add(Me.cmbCentroResultados)
        Me.GroupBox2.Controls.Add(Me.cmbDepartamentos)
        Me.GroupBox2.Controls.Add(Me.Label17)
        Me.GroupBox2.Controls.Add(Me.cmbCamposDinamicosPasta)
        Me.GroupBox2.Controls.Add(Me.txtCampoDinamicoPasta)
        Me.GroupBox2.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(10, 268)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(354, 152)
        Me.GroupBox2.TabIndex = 86
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Pasta"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(8, 46)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(56, 13)
        Me.Label25.TabIndex = 69
        Me.Label25.Text = "Descrição"
        '
        'txtDescPasta
        '
        Me.txtDescPasta.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDescPasta.Location = New System.Drawing.Point(69, 41)
        Me.txtDescPasta.Name = "txtDescPasta"
        Me.txtDescPasta.Size = New System.Drawing.Size(279, 22)
        Me.txtDescPasta.TabIndex = 70
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label26)
        Me.GroupBox3.Controls.Add(Me.txtDescProc)
        Me.GroupBox3.Controls.Add(Me.cmbEspecies)
        Me.GroupBox3.Controls.Add(Me.cmbTribunais)
        Me.GroupBox3.Controls.Add(Me.cmbCamposDinamicosProc)
        Me.GroupBox3.Controls.Add(Me.Label22)
        Me.GroupBox3.Controls.Add(Me.txtCampoDinamicoProc)
        Me.GroupBox3.Controls.Add(Me.Label23)
        Me.GroupBox3.Controls.Add(Me.cmbTiposProc)
        Me.GroupBox3.Controls.Add(Me.txtNumProc)
        Me.GroupBox3.Controls.Add(Me.Label19)
        Me.GroupBox3.Controls.Add(Me.Label24)
        Me.GroupBox3.Controls.Add(Me.Label18)
        Me.GroupBox3.Controls.Add(Me.txtNumTribProc)
        Me.GroupBox3.Controls.Add(Me.txtContratoProc)
        Me.GroupBox3.Controls.Add(Me.Label20)
        Me.GroupBox3.Controls.Add(Me.txtValorProc)
        Me.GroupBox3.Controls.Add(Me.Label21)
        Me.GroupBox3.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(10, 426)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(354, 150)
        Me.GroupBox3.TabIndex = 87
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Processo"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(8, 46)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(56, 13)
        Me.Label26.TabIndex = 86
        Me.Label26.Text = "Descrição"
        '
        'txtDescProc
        '
        Me.txtDescProc.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDescProc.Location = New System.Drawing.Point(76, 41)
        Me.txtDescProc.Name = "txtDescProc"
        Me.txtDescProc.Size = New System.Drawing.Size(272, 22)
        Me.txtDescProc.TabIndex = 87
        '
        'cmbTribunais
        '
        Me.cmbTribunais.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbTribunais.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbTribunais.FormattingEnabled = True
        Me.cmbTribunais.Location = New System.Drawing.Point(199, 67)
        Me.cmbTribunais.Name = "cmbTribunais"
        Me.cmbTribunais.Size = New System.Drawing.Size(149, 21)
        Me.cmbTribunais.Sorted = True
        Me.cmbTribunais.TabIndex = 85
        '
        'cmbCamposDinamicosProc
        '
        Me.cmbCamposDinamicosProc.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbCamposDinamicosProc.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbCamposDinamicosProc.FormattingEnabled = True
        Me.cmbCamposDinamicosProc.Location = New System.Drawing.Point(9, 123)
        Me.cmbCamposDinamicosProc.Name = "cmbCamposDinamicosProc"
        Me.cmbCamposDinamicosProc.Size = New System.Drawing.Size(185, 21)
        Me.cmbCamposDinamicosProc.Sorted = True
        Me.cmbCamposDinamicosProc.TabIndex = 83
        '
        'txtCampoDinamicoProc
        '
        Me.txtCampoDinamicoProc.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCampoDinamicoProc.Location = New System.Drawing.Point(197, 122)
        Me.txtCampoDinamicoProc.Name = "txtCampoDinamicoProc"
        Me.txtCampoDinamicoProc.Size = New System.Drawing.Size(151, 22)
        Me.txtCampoDinamicoProc.TabIndex = 84
        '
        'cmdLimpar
        '
        Me.cmdLimpar.FlatAppearance.BorderSize = 0
        Me.cmdLimpar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdLimpar.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdLimpar.Image = CType(resources.GetObject("cmdLimpar.Image"), System.Drawing.Image)
        Me.cmdLimpar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdLimpar.Location = New System.Drawing.Point(7, 40)
        Me.cmdLimpar.Name = "cmdLimpar"
        Me.cmdLimpar.Size = New System.Drawing.Size(126, 34)
        Me.cmdLimpar.TabIndex = 88
        Me.cmdLimpar.Text = "Limpar Valores"
        Me.cmdLimpar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdLimpar.UseVisualStyleBackColor = True
        '
        'cmbTipoDocumento
        '
        Me.cmbTipoDocumento.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTipoDocumento.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbTipoDocumento.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbTipoDocumento.FormattingEnabled = True
        Me.cmbTipoDocumento.Location = New System.Drawing.Point(105, 166)
        Me.cmbTipoDocumento.Name = "cmbTipoDocumento"
        Me.cmbTipoDocumento.Size = New System.Drawing.Size(149, 21)
        Me.cmbTipoDocumento.Sorted = True
        Me.cmbTipoDocumento.TabIndex = 90
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.Location = New System.Drawing.Point(62, 170)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(38, 13)
        Me.Label27.TabIndex = 89
        Me.Label27.Text = "Tipo : "
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label28.Location = New System.Drawing.Point(9, 198)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(91, 13)
        Me.Label28.TabIndex = 91
        Me.Label28.Text = "Palavras Chave : "
        '
        'txtKeyWords
        '
        Me.txtKeyWords.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtKeyWords.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtKeyWords.Location = New System.Drawing.Point(104, 193)
        Me.txtKeyWords.Name = "txtKeyWords"
        Me.txtKeyWords.Size = New System.Drawing.Size(256, 22)
        Me.txtKeyWords.TabIndex = 92
        '
        'butClearTipo
        '
        Me.butClearTipo.FlatAppearance.BorderSize = 0
        Me.butClearTipo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butClearTipo.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butClearTipo.Location = New System.Drawing.Point(260, 165)
        Me.butClearTipo.Name = "butClearTipo"
        Me.butClearTipo.Size = New System.Drawing.Size(39, 22)
        Me.butClearTipo.TabIndex = 93
        Me.butClearTipo.Text = "X"
        Me.butClearTipo.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label1)
        Me.GroupBox4.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox4.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(732, 39)
        Me.GroupBox4.TabIndex = 96
        Me.GroupBox4.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(46, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(179, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(6, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(212, 21)
        Me.Label1.TabIndex = 71
        Me.Label1.Text = "GESTOR DE DOCUMENTOS"
        '
        'txtDescricao
        '
        Me.txtDescricao.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDescricao.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDescricao.Location = New System.Drawing.Point(104, 138)
        Me.txtDescricao.Name = "txtDescricao"
        Me.txtDescricao.Size = New System.Drawing.Size(256, 22)
        Me.txtDescricao.TabIndex = 98
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(34, 143)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 13)
        Me.Label2.TabIndex = 97
        Me.Label2.Text = "Descrição : "
        '
        'Form_Documentos
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(732, 607)
        Me.Controls.Add(Me.txtDescricao)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.butClearTipo)
        Me.Controls.Add(Me.txtKeyWords)
        Me.Controls.Add(Me.Label28)
        Me.Controls.Add(Me.cmbTipoDocumento)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me.cmdLimpar)
        Me.Controls.Add(Me.labelTotDocumentos)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.cmdCriterios)
        Me.Controls.Add(Me.btnCancelar)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.dateEnd)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.dateIni)
        Me.Controls.Add(Me.cmbExecutantes)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.DataGridViewDocuments)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form_Documentos"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MileVex Document Manager  - v5.6.8"
        CType(Me.DataGridViewDocuments, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DataGridViewDocuments As System.Windows.Forms.DataGridView
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents dateEnd As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents dateIni As System.Windows.Forms.DateTimePicker
    Friend WithEvents cmbExecutantes As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnCancelar As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents cmdCriterios As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents labelTotDocumentos As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtNumCliente As System.Windows.Forms.TextBox
    Friend WithEvents txtNomeCliente As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtNInternoPasta As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtNumPasta As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtNIFCliente As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtContratoPasta As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents cmbCentroResultados As System.Windows.Forms.ComboBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents cmbDepartamentos As System.Windows.Forms.ComboBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents cmbCamposDinamicosPasta As System.Windows.Forms.ComboBox
    Friend WithEvents txtCampoDinamicoPasta As System.Windows.Forms.TextBox
    Friend WithEvents txtNumTribProc As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents txtNumProc As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents txtContratoProc As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents txtValorProc As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents cmbEspecies As System.Windows.Forms.ComboBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents cmbTiposProc As System.Windows.Forms.ComboBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents ID_DOC As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DATA As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents EXECUTANTE As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DESCRICAO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TIPODOC As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbCamposDinamicosProc As System.Windows.Forms.ComboBox
    Friend WithEvents txtCampoDinamicoProc As System.Windows.Forms.TextBox
    Friend WithEvents cmbTribunais As System.Windows.Forms.ComboBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents txtDescPasta As System.Windows.Forms.TextBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents txtDescProc As System.Windows.Forms.TextBox
    Friend WithEvents cmdLimpar As System.Windows.Forms.Button
    Friend WithEvents cmbTipoDocumento As System.Windows.Forms.ComboBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents txtKeyWords As System.Windows.Forms.TextBox
    Friend WithEvents butClearTipo As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtDescricao As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
