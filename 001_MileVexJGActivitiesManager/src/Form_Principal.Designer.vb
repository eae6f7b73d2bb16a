<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Principal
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_Principal))
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cmbExecutantes = New System.Windows.Forms.ComboBox()
        Me.DataGridViewActivities = New System.Windows.Forms.DataGridView()
        Me.ID_GLOBAL_ACTIVITY = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ID_WF_STATUS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ACTIVITY_COUNTER = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ID_ACTIVITY = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DATAHORA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ID_UTILIZADOR = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ID_UTILIZA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.IS_DOC = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.FULLPATH = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ID_VISUAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DES = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TABELA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CAMPO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ID_CAMPO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ID_T_CAMPO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CLASSIFICADO = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.btnClassificar = New System.Windows.Forms.Button()
        Me.btnDelegar = New System.Windows.Forms.Button()
        Me.chkNaoClassificadas = New System.Windows.Forms.CheckBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancelar = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.labelTotActividades = New System.Windows.Forms.Label()
        Me.dateIni = New System.Windows.Forms.DateTimePicker()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.dateEnd = New System.Windows.Forms.DateTimePicker()
        Me.btnDocumentos = New System.Windows.Forms.Button()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.btnApagar = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        CType(Me.DataGridViewActivities, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(12, 115)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(107, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Lista de Actividades"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(12, 93)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(63, 13)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Executante"
        '
        'cmbExecutantes
        '
        Me.cmbExecutantes.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbExecutantes.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbExecutantes.FormattingEnabled = True
        Me.cmbExecutantes.Location = New System.Drawing.Point(117, 87)
        Me.cmbExecutantes.Name = "cmbExecutantes"
        Me.cmbExecutantes.Size = New System.Drawing.Size(196, 21)
        Me.cmbExecutantes.Sorted = True
        Me.cmbExecutantes.TabIndex = 10
        '
        'DataGridViewActivities
        '
        Me.DataGridViewActivities.AllowUserToAddRows = False
        Me.DataGridViewActivities.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.DataGridViewActivities.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewActivities.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ID_GLOBAL_ACTIVITY, Me.ID_WF_STATUS, Me.ACTIVITY_COUNTER, Me.ID_ACTIVITY, Me.DATAHORA, Me.ID_UTILIZADOR, Me.ID_UTILIZA, Me.IS_DOC, Me.FULLPATH, Me.ID_VISUAL, Me.DES, Me.TABELA, Me.CAMPO, Me.ID_CAMPO, Me.ID_T_CAMPO, Me.CLASSIFICADO})
        Me.DataGridViewActivities.Location = New System.Drawing.Point(12, 134)
        Me.DataGridViewActivities.Name = "DataGridViewActivities"
        Me.DataGridViewActivities.ReadOnly = True
        Me.DataGridViewActivities.RowHeadersVisible = False
        Me.DataGridViewActivities.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewActivities.Size = New System.Drawing.Size(558, 191)
        Me.DataGridViewActivities.TabIndex = 11
        '
        'ID_GLOBAL_ACTIVITY
        '
        Me.ID_GLOBAL_ACTIVITY.HeaderText = "Actividade"
        Me.ID_GLOBAL_ACTIVITY.Name = "ID_GLOBAL_ACTIVITY"
        Me.ID_GLOBAL_ACTIVITY.ReadOnly = True
        Me.ID_GLOBAL_ACTIVITY.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ID_GLOBAL_ACTIVITY.Width = 60
        '
        'ID_WF_STATUS
        '
        Me.ID_WF_STATUS.HeaderText = "ID_WF_STATUS"
        Me.ID_WF_STATUS.Name = "ID_WF_STATUS"
        Me.ID_WF_STATUS.ReadOnly = True
        Me.ID_WF_STATUS.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ID_WF_STATUS.Visible = False
        Me.ID_WF_STATUS.Width = 96
        '
        'ACTIVITY_COUNTER
        '
        Me.ACTIVITY_COUNTER.HeaderText = "ACTIVITY_COUNTER"
        Me.ACTIVITY_COUNTER.Name = "ACTIVITY_COUNTER"
        Me.ACTIVITY_COUNTER.ReadOnly = True
        Me.ACTIVITY_COUNTER.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ACTIVITY_COUNTER.Visible = False
        Me.ACTIVITY_COUNTER.Width = 120
        '
        'ID_ACTIVITY
        '
        Me.ID_ACTIVITY.HeaderText = "Actividade"
        Me.ID_ACTIVITY.Name = "ID_ACTIVITY"
        Me.ID_ACTIVITY.ReadOnly = True
        Me.ID_ACTIVITY.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ID_ACTIVITY.Visible = False
        Me.ID_ACTIVITY.Width = 60
        '
        'DATAHORA
        '
        Me.DATAHORA.FillWeight = 41.87003!
        Me.DATAHORA.HeaderText = "Data"
        Me.DATAHORA.Name = "DATAHORA"
        Me.DATAHORA.ReadOnly = True
        Me.DATAHORA.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DATAHORA.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DATAHORA.Width = 90
        '
        'ID_UTILIZADOR
        '
        Me.ID_UTILIZADOR.HeaderText = "ID_UTILIZADOR"
        Me.ID_UTILIZADOR.Name = "ID_UTILIZADOR"
        Me.ID_UTILIZADOR.ReadOnly = True
        Me.ID_UTILIZADOR.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ID_UTILIZADOR.Visible = False
        Me.ID_UTILIZADOR.Width = 114
        '
        'ID_UTILIZA
        '
        Me.ID_UTILIZA.FillWeight = 41.87003!
        Me.ID_UTILIZA.HeaderText = "Utilizador"
        Me.ID_UTILIZA.Name = "ID_UTILIZA"
        Me.ID_UTILIZA.ReadOnly = True
        Me.ID_UTILIZA.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ID_UTILIZA.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ID_UTILIZA.Width = 90
        '
        'IS_DOC
        '
        Me.IS_DOC.FillWeight = 41.87003!
        Me.IS_DOC.HeaderText = "Documento"
        Me.IS_DOC.Name = "IS_DOC"
        Me.IS_DOC.ReadOnly = True
        Me.IS_DOC.Width = 68
        '
        'FULLPATH
        '
        Me.FULLPATH.HeaderText = "FULLPATH"
        Me.FULLPATH.Name = "FULLPATH"
        Me.FULLPATH.ReadOnly = True
        Me.FULLPATH.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.FULLPATH.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.FULLPATH.Visible = False
        Me.FULLPATH.Width = 68
        '
        'ID_VISUAL
        '
        Me.ID_VISUAL.HeaderText = "ID_VISUAL"
        Me.ID_VISUAL.Name = "ID_VISUAL"
        Me.ID_VISUAL.ReadOnly = True
        Me.ID_VISUAL.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ID_VISUAL.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ID_VISUAL.Visible = False
        Me.ID_VISUAL.Width = 68
        '
        'DES
        '
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.Blue
        Me.DES.DefaultCellStyle = DataGridViewCellStyle1
        Me.DES.FillWeight = 41.87003!
        Me.DES.HeaderText = "Descrição"
        Me.DES.Name = "DES"
        Me.DES.ReadOnly = True
        Me.DES.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DES.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DES.Width = 160
        '
        'TABELA
        '
        Me.TABELA.HeaderText = "TABELA"
        Me.TABELA.Name = "TABELA"
        Me.TABELA.ReadOnly = True
        Me.TABELA.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.TABELA.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.TABELA.Visible = False
        Me.TABELA.Width = 54
        '
        'CAMPO
        '
        Me.CAMPO.HeaderText = "CAMPO"
        Me.CAMPO.Name = "CAMPO"
        Me.CAMPO.ReadOnly = True
        Me.CAMPO.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.CAMPO.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.CAMPO.Visible = False
        Me.CAMPO.Width = 51
        '
        'ID_CAMPO
        '
        Me.ID_CAMPO.HeaderText = "ID_CAMPO"
        Me.ID_CAMPO.Name = "ID_CAMPO"
        Me.ID_CAMPO.ReadOnly = True
        Me.ID_CAMPO.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ID_CAMPO.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ID_CAMPO.Visible = False
        Me.ID_CAMPO.Width = 68
        '
        'ID_T_CAMPO
        '
        Me.ID_T_CAMPO.HeaderText = "ID_T_CAMPO"
        Me.ID_T_CAMPO.Name = "ID_T_CAMPO"
        Me.ID_T_CAMPO.ReadOnly = True
        Me.ID_T_CAMPO.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ID_T_CAMPO.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ID_T_CAMPO.Visible = False
        Me.ID_T_CAMPO.Width = 81
        '
        'CLASSIFICADO
        '
        Me.CLASSIFICADO.FillWeight = 41.87003!
        Me.CLASSIFICADO.HeaderText = "Classificada"
        Me.CLASSIFICADO.Name = "CLASSIFICADO"
        Me.CLASSIFICADO.ReadOnly = True
        Me.CLASSIFICADO.Width = 69
        '
        'btnClassificar
        '
        Me.btnClassificar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClassificar.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClassificar.Location = New System.Drawing.Point(495, 336)
        Me.btnClassificar.Name = "btnClassificar"
        Me.btnClassificar.Size = New System.Drawing.Size(75, 23)
        Me.btnClassificar.TabIndex = 12
        Me.btnClassificar.Text = "Classificar"
        Me.btnClassificar.UseVisualStyleBackColor = True
        '
        'btnDelegar
        '
        Me.btnDelegar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDelegar.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDelegar.Location = New System.Drawing.Point(414, 336)
        Me.btnDelegar.Name = "btnDelegar"
        Me.btnDelegar.Size = New System.Drawing.Size(75, 23)
        Me.btnDelegar.TabIndex = 13
        Me.btnDelegar.Text = "Delegar"
        Me.btnDelegar.UseVisualStyleBackColor = True
        '
        'chkNaoClassificadas
        '
        Me.chkNaoClassificadas.AutoSize = True
        Me.chkNaoClassificadas.Checked = True
        Me.chkNaoClassificadas.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkNaoClassificadas.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkNaoClassificadas.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkNaoClassificadas.Location = New System.Drawing.Point(460, 113)
        Me.chkNaoClassificadas.Name = "chkNaoClassificadas"
        Me.chkNaoClassificadas.Size = New System.Drawing.Size(112, 17)
        Me.chkNaoClassificadas.TabIndex = 29
        Me.chkNaoClassificadas.Text = "Não Classificadas"
        Me.chkNaoClassificadas.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        '
        'btnOK
        '
        Me.btnOK.FlatAppearance.BorderSize = 0
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOK.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOK.Image = CType(resources.GetObject("btnOK.Image"), System.Drawing.Image)
        Me.btnOK.Location = New System.Drawing.Point(451, 42)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(38, 38)
        Me.btnOK.TabIndex = 30
        Me.ToolTip1.SetToolTip(Me.btnOK, "Ok")
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancelar
        '
        Me.btnCancelar.FlatAppearance.BorderSize = 0
        Me.btnCancelar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancelar.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancelar.Image = CType(resources.GetObject("btnCancelar.Image"), System.Drawing.Image)
        Me.btnCancelar.Location = New System.Drawing.Point(495, 42)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(38, 38)
        Me.btnCancelar.TabIndex = 31
        Me.ToolTip1.SetToolTip(Me.btnCancelar, "Cancelar")
        Me.btnCancelar.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(12, 341)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(108, 13)
        Me.Label6.TabIndex = 32
        Me.Label6.Text = "Total de actividades"
        '
        'labelTotActividades
        '
        Me.labelTotActividades.AutoSize = True
        Me.labelTotActividades.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labelTotActividades.Location = New System.Drawing.Point(126, 341)
        Me.labelTotActividades.Name = "labelTotActividades"
        Me.labelTotActividades.Size = New System.Drawing.Size(16, 13)
        Me.labelTotActividades.TabIndex = 33
        Me.labelTotActividades.Text = "..."
        '
        'dateIni
        '
        Me.dateIni.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dateIni.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dateIni.Location = New System.Drawing.Point(225, 110)
        Me.dateIni.Name = "dateIni"
        Me.dateIni.Size = New System.Drawing.Size(88, 22)
        Me.dateIni.TabIndex = 34
        Me.dateIni.Value = New Date(2008, 1, 1, 0, 0, 0, 0)
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(181, 115)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(39, 13)
        Me.Label7.TabIndex = 35
        Me.Label7.Text = "Desde"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(328, 115)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(24, 13)
        Me.Label8.TabIndex = 37
        Me.Label8.Text = "Até"
        '
        'dateEnd
        '
        Me.dateEnd.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dateEnd.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dateEnd.Location = New System.Drawing.Point(357, 110)
        Me.dateEnd.Name = "dateEnd"
        Me.dateEnd.Size = New System.Drawing.Size(88, 22)
        Me.dateEnd.TabIndex = 36
        '
        'btnDocumentos
        '
        Me.btnDocumentos.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDocumentos.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDocumentos.Location = New System.Drawing.Point(252, 336)
        Me.btnDocumentos.Name = "btnDocumentos"
        Me.btnDocumentos.Size = New System.Drawing.Size(75, 23)
        Me.btnDocumentos.TabIndex = 38
        Me.btnDocumentos.Text = "Documentos"
        Me.btnDocumentos.UseVisualStyleBackColor = True
        Me.btnDocumentos.Visible = False
        '
        'btnExit
        '
        Me.btnExit.FlatAppearance.BorderSize = 0
        Me.btnExit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnExit.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExit.Location = New System.Drawing.Point(537, 42)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(38, 38)
        Me.btnExit.TabIndex = 39
        Me.btnExit.Text = "X"
        Me.ToolTip1.SetToolTip(Me.btnExit, "Terminar")
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'btnApagar
        '
        Me.btnApagar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnApagar.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnApagar.Location = New System.Drawing.Point(333, 336)
        Me.btnApagar.Name = "btnApagar"
        Me.btnApagar.Size = New System.Drawing.Size(75, 23)
        Me.btnApagar.TabIndex = 40
        Me.btnApagar.Text = "Apagar"
        Me.btnApagar.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(582, 39)
        Me.GroupBox1.TabIndex = 75
        Me.GroupBox1.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(46, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(179, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(6, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(202, 21)
        Me.Label1.TabIndex = 71
        Me.Label1.Text = "GESTOR DE ACTIVIDADES"
        '
        'Form_Principal
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(227, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(582, 369)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnApagar)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnDocumentos)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.dateEnd)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.dateIni)
        Me.Controls.Add(Me.labelTotActividades)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.btnCancelar)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.chkNaoClassificadas)
        Me.Controls.Add(Me.btnDelegar)
        Me.Controls.Add(Me.btnClassificar)
        Me.Controls.Add(Me.DataGridViewActivities)
        Me.Controls.Add(Me.cmbExecutantes)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form_Principal"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MileVex Activities Manager - v8.3.0"
        CType(Me.DataGridViewActivities, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cmbExecutantes As System.Windows.Forms.ComboBox
    Friend WithEvents DataGridViewActivities As System.Windows.Forms.DataGridView
    Friend WithEvents btnClassificar As System.Windows.Forms.Button
    Friend WithEvents btnDelegar As System.Windows.Forms.Button
    Friend WithEvents chkNaoClassificadas As System.Windows.Forms.CheckBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancelar As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents labelTotActividades As System.Windows.Forms.Label
    Friend WithEvents dateIni As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents dateEnd As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnDocumentos As System.Windows.Forms.Button
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents ID_GLOBAL_ACTIVITY As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ID_WF_STATUS As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ACTIVITY_COUNTER As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ID_ACTIVITY As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DATAHORA As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ID_UTILIZADOR As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ID_UTILIZA As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents IS_DOC As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents FULLPATH As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ID_VISUAL As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DES As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TABELA As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CAMPO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ID_CAMPO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ID_T_CAMPO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CLASSIFICADO As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents btnApagar As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label

End Class
