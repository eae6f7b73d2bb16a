<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WinForm_ClassificaEmailFiltro
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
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

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim dataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.Label1 = New System.Windows.Forms.Label
        Me.UltraGridFiltro = New System.Windows.Forms.DataGridView
        Me.txtEmailAssunto = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.chkClientes = New System.Windows.Forms.CheckBox
        Me.cmdSearch = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtFiltro = New System.Windows.Forms.TextBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdClassificar = New System.Windows.Forms.Button
        Me.cmdCancelar = New System.Windows.Forms.Button
        Me.lblWho = New System.Windows.Forms.Label
        CType(Me.UltraGridFiltro, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(46, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(179, Byte), Integer))
        Me.Label1.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label1.Location = New System.Drawing.Point(6, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(239, 21)
        Me.Label1.TabIndex = 31
        Me.Label1.Text = "Classificação de Emails - Filtro"
        '
        'UltraGridFiltro
        '
        Me.UltraGridFiltro.AllowUserToAddRows = False
        Me.UltraGridFiltro.AllowUserToDeleteRows = False
        Me.UltraGridFiltro.BackgroundColor = System.Drawing.Color.White
        dataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        dataGridViewCellStyle2.BackColor = System.Drawing.Color.Transparent
        dataGridViewCellStyle2.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        dataGridViewCellStyle2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        dataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        dataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        dataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.UltraGridFiltro.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle2
        Me.UltraGridFiltro.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.UltraGridFiltro.Location = New System.Drawing.Point(6, 193)
        Me.UltraGridFiltro.Name = "UltraGridFiltro"
        Me.UltraGridFiltro.ReadOnly = True
        Me.UltraGridFiltro.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.UltraGridFiltro.Size = New System.Drawing.Size(779, 290)
        Me.UltraGridFiltro.TabIndex = 69
        '
        'txtEmailAssunto
        '
        Me.txtEmailAssunto.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtEmailAssunto.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.txtEmailAssunto.Location = New System.Drawing.Point(74, 75)
        Me.txtEmailAssunto.Multiline = True
        Me.txtEmailAssunto.Name = "txtEmailAssunto"
        Me.txtEmailAssunto.Size = New System.Drawing.Size(592, 20)
        Me.txtEmailAssunto.TabIndex = 72
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label4.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label4.Location = New System.Drawing.Point(6, 75)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(49, 13)
        Me.Label4.TabIndex = 73
        Me.Label4.Text = "Assunto"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkClientes)
        Me.GroupBox2.Controls.Add(Me.cmdSearch)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.txtFiltro)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 100)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(659, 86)
        Me.GroupBox2.TabIndex = 76
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Filtro"
        '
        'chkClientes
        '
        Me.chkClientes.AutoSize = True
        Me.chkClientes.Location = New System.Drawing.Point(9, 64)
        Me.chkClientes.Name = "chkClientes"
        Me.chkClientes.Size = New System.Drawing.Size(258, 17)
        Me.chkClientes.TabIndex = 76
        Me.chkClientes.Text = "Incluir pesquisa de Clientes/Partes Contrárias"
        Me.chkClientes.UseVisualStyleBackColor = True
        '
        'cmdSearch
        '
        Me.cmdSearch.BackgroundImage = My.Resources.Resources.Encontrar
        Me.cmdSearch.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.cmdSearch.FlatAppearance.BorderSize = 0
        Me.cmdSearch.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdSearch.Location = New System.Drawing.Point(559, 38)
        Me.cmdSearch.Name = "cmdSearch"
        Me.cmdSearch.Size = New System.Drawing.Size(30, 30)
        Me.cmdSearch.TabIndex = 73
        Me.ToolTip1.SetToolTip(Me.cmdSearch, "Pesquisar Filtros")
        Me.cmdSearch.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(6, 15)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(386, 13)
        Me.Label3.TabIndex = 72
        Me.Label3.Text = "para múltiplos critérios de pesquisa, utilizar o caracter "" ; "" para separá-los"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtFiltro
        '
        Me.txtFiltro.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtFiltro.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.txtFiltro.Location = New System.Drawing.Point(9, 38)
        Me.txtFiltro.Multiline = True
        Me.txtFiltro.Name = "txtFiltro"
        Me.txtFiltro.Size = New System.Drawing.Size(544, 20)
        Me.txtFiltro.TabIndex = 35
        '
        'cmdClassificar
        '
        Me.cmdClassificar.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdClassificar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdClassificar.Image = My.Resources.Resources.classificar_email_16x16
        Me.cmdClassificar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdClassificar.Location = New System.Drawing.Point(677, 161)
        Me.cmdClassificar.Name = "cmdClassificar"
        Me.cmdClassificar.Size = New System.Drawing.Size(108, 26)
        Me.cmdClassificar.TabIndex = 70
        Me.cmdClassificar.Text = "Classificar"
        Me.ToolTip1.SetToolTip(Me.cmdClassificar, "Classificar Email ")
        Me.cmdClassificar.UseVisualStyleBackColor = True
        '
        'cmdCancelar
        '
        Me.cmdCancelar.BackColor = System.Drawing.Color.Transparent
        Me.cmdCancelar.BackgroundImage = My.Resources.Resources.cancelar
        Me.cmdCancelar.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.cmdCancelar.FlatAppearance.BorderSize = 0
        Me.cmdCancelar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCancelar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdCancelar.Location = New System.Drawing.Point(755, 49)
        Me.cmdCancelar.Name = "cmdCancelar"
        Me.cmdCancelar.Size = New System.Drawing.Size(30, 30)
        Me.cmdCancelar.TabIndex = 78
        Me.cmdCancelar.UseVisualStyleBackColor = False
        '
        'lblWho
        '
        Me.lblWho.AutoSize = True
        Me.lblWho.BackColor = System.Drawing.Color.Transparent
        Me.lblWho.Enabled = False
        Me.lblWho.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblWho.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblWho.Location = New System.Drawing.Point(6, 488)
        Me.lblWho.Name = "lblWho"
        Me.lblWho.Size = New System.Drawing.Size(45, 13)
        Me.lblWho.TabIndex = 79
        Me.lblWho.Text = "lblWho"
        Me.lblWho.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'WinForm_ClassificaEmailFiltro
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(792, 511)
        Me.Controls.Add(Me.lblWho)
        Me.Controls.Add(Me.txtEmailAssunto)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cmdCancelar)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.cmdClassificar)
        Me.Controls.Add(Me.UltraGridFiltro)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "WinForm_ClassificaEmailFiltro"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.UltraGridFiltro, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents UltraGridFiltro As System.Windows.Forms.DataGridView
    Friend WithEvents cmdClassificar As System.Windows.Forms.Button
    Friend WithEvents txtEmailAssunto As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents chkClientes As System.Windows.Forms.CheckBox
    Friend WithEvents cmdSearch As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtFiltro As System.Windows.Forms.TextBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents cmdCancelar As System.Windows.Forms.Button
    Friend WithEvents lblWho As System.Windows.Forms.Label
End Class
