<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WinForm_Pesquisa1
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.txtPesquisa = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cmbClientePC1 = New System.Windows.Forms.ComboBox()
        Me.chkClientePc = New System.Windows.Forms.CheckedListBox()
        Me.GroupPastas = New System.Windows.Forms.GroupBox()
        Me.chkPastas = New System.Windows.Forms.CheckedListBox()
        Me.GroupProcessos = New System.Windows.Forms.GroupBox()
        Me.chkProcessos = New System.Windows.Forms.CheckedListBox()
        Me.UltraGrid1 = New System.Windows.Forms.DataGridView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdCancelar = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdPesquisa = New System.Windows.Forms.Button()
        Me.UltraButton1 = New System.Windows.Forms.Button()
        Me.lblWho = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.GroupPastas.SuspendLayout()
        Me.GroupProcessos.SuspendLayout()
        CType(Me.UltraGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtPesquisa
        '
        Me.txtPesquisa.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtPesquisa.Location = New System.Drawing.Point(258, 106)
        Me.txtPesquisa.Margin = New System.Windows.Forms.Padding(4)
        Me.txtPesquisa.Multiline = True
        Me.txtPesquisa.Name = "txtPesquisa"
        Me.txtPesquisa.Size = New System.Drawing.Size(514, 28)
        Me.txtPesquisa.TabIndex = 3
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.cmbClientePC1)
        Me.GroupBox1.Controls.Add(Me.chkClientePc)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GroupBox1.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.GroupBox1.Location = New System.Drawing.Point(8, 98)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Size = New System.Drawing.Size(242, 152)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Clientes/Partes Contrárias"
        '
        'cmbClientePC1
        '
        Me.cmbClientePC1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbClientePC1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmbClientePC1.FormattingEnabled = True
        Me.cmbClientePC1.Location = New System.Drawing.Point(16, 21)
        Me.cmbClientePC1.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbClientePC1.Name = "cmbClientePC1"
        Me.cmbClientePC1.Size = New System.Drawing.Size(215, 27)
        Me.cmbClientePC1.TabIndex = 1
        '
        'chkClientePc
        '
        Me.chkClientePc.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.chkClientePc.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.chkClientePc.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkClientePc.FormattingEnabled = True
        Me.chkClientePc.Items.AddRange(New Object() {"Por Adv.Responsável", "Por Nome", "Por Número", "Por Nr.Contribuinte"})
        Me.chkClientePc.Location = New System.Drawing.Point(16, 55)
        Me.chkClientePc.Margin = New System.Windows.Forms.Padding(4)
        Me.chkClientePc.Name = "chkClientePc"
        Me.chkClientePc.Size = New System.Drawing.Size(215, 84)
        Me.chkClientePc.TabIndex = 0
        '
        'GroupPastas
        '
        Me.GroupPastas.BackColor = System.Drawing.Color.Transparent
        Me.GroupPastas.Controls.Add(Me.chkPastas)
        Me.GroupPastas.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GroupPastas.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupPastas.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.GroupPastas.Location = New System.Drawing.Point(8, 250)
        Me.GroupPastas.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupPastas.Name = "GroupPastas"
        Me.GroupPastas.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupPastas.Size = New System.Drawing.Size(241, 140)
        Me.GroupPastas.TabIndex = 6
        Me.GroupPastas.TabStop = False
        Me.GroupPastas.Text = "Pastas"
        '
        'chkPastas
        '
        Me.chkPastas.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.chkPastas.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.chkPastas.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkPastas.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkPastas.FormattingEnabled = True
        Me.chkPastas.Items.AddRange(New Object() {"Por Adv.Responsável", "Por Descrição", "Por Número", "Por Nr.Contrato", "Por Nr.Interno"})
        Me.chkPastas.Location = New System.Drawing.Point(15, 20)
        Me.chkPastas.Margin = New System.Windows.Forms.Padding(4)
        Me.chkPastas.Name = "chkPastas"
        Me.chkPastas.Size = New System.Drawing.Size(215, 105)
        Me.chkPastas.TabIndex = 0
        '
        'GroupProcessos
        '
        Me.GroupProcessos.BackColor = System.Drawing.Color.Transparent
        Me.GroupProcessos.Controls.Add(Me.chkProcessos)
        Me.GroupProcessos.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupProcessos.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.GroupProcessos.Location = New System.Drawing.Point(8, 388)
        Me.GroupProcessos.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupProcessos.Name = "GroupProcessos"
        Me.GroupProcessos.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupProcessos.Size = New System.Drawing.Size(236, 140)
        Me.GroupProcessos.TabIndex = 7
        Me.GroupProcessos.TabStop = False
        Me.GroupProcessos.Text = "Processos"
        '
        'chkProcessos
        '
        Me.chkProcessos.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.chkProcessos.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.chkProcessos.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkProcessos.FormattingEnabled = True
        Me.chkProcessos.Items.AddRange(New Object() {"Por Adv.Responsável", "Por Descrição", "Por Número", "Por Nr.Contrato", "Por Nr.Tribunal"})
        Me.chkProcessos.Location = New System.Drawing.Point(11, 24)
        Me.chkProcessos.Margin = New System.Windows.Forms.Padding(4)
        Me.chkProcessos.Name = "chkProcessos"
        Me.chkProcessos.Size = New System.Drawing.Size(214, 105)
        Me.chkProcessos.TabIndex = 0
        '
        'UltraGrid1
        '
        Me.UltraGrid1.AllowUserToAddRows = False
        Me.UltraGrid1.AllowUserToDeleteRows = False
        Me.UltraGrid1.BackgroundColor = System.Drawing.SystemColors.ControlLightLight
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.Transparent
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.UltraGrid1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.UltraGrid1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.Transparent
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.UltraGrid1.DefaultCellStyle = DataGridViewCellStyle2
        Me.UltraGrid1.GridColor = System.Drawing.Color.White
        Me.UltraGrid1.Location = New System.Drawing.Point(258, 151)
        Me.UltraGrid1.Margin = New System.Windows.Forms.Padding(4)
        Me.UltraGrid1.Name = "UltraGrid1"
        Me.UltraGrid1.ReadOnly = True
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.Transparent
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.UltraGrid1.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.UltraGrid1.RowHeadersWidth = 51
        Me.UltraGrid1.Size = New System.Drawing.Size(559, 376)
        Me.UltraGrid1.TabIndex = 10
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(46, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(179, Byte), Integer))
        Me.Label1.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label1.Location = New System.Drawing.Point(8, 11)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(93, 28)
        Me.Label1.TabIndex = 31
        Me.Label1.Text = "Pesquisa"
        '
        'cmdCancelar
        '
        Me.cmdCancelar.FlatAppearance.BorderSize = 0
        Me.cmdCancelar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCancelar.Image = My.Resources.Resources.cancelar
        Me.cmdCancelar.Location = New System.Drawing.Point(782, 61)
        Me.cmdCancelar.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdCancelar.Name = "cmdCancelar"
        Me.cmdCancelar.Size = New System.Drawing.Size(38, 38)
        Me.cmdCancelar.TabIndex = 9
        Me.cmdCancelar.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.cmdCancelar.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.Color.Transparent
        Me.cmdOK.FlatAppearance.BorderSize = 0
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdOK.Image = My.Resources.Resources.Accao_OK
        Me.cmdOK.Location = New System.Drawing.Point(744, 61)
        Me.cmdOK.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(38, 38)
        Me.cmdOK.TabIndex = 8
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'cmdPesquisa
        '
        Me.cmdPesquisa.FlatAppearance.BorderSize = 0
        Me.cmdPesquisa.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdPesquisa.Image = My.Resources.Resources.Encontrar
        Me.cmdPesquisa.Location = New System.Drawing.Point(779, 106)
        Me.cmdPesquisa.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdPesquisa.Name = "cmdPesquisa"
        Me.cmdPesquisa.Size = New System.Drawing.Size(38, 38)
        Me.cmdPesquisa.TabIndex = 4
        Me.cmdPesquisa.UseVisualStyleBackColor = True
        '
        'UltraButton1
        '
        Me.UltraButton1.BackColor = System.Drawing.Color.Transparent
        Me.UltraButton1.Image = My.Resources.Resources.Accao_OK
        Me.UltraButton1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.UltraButton1.Location = New System.Drawing.Point(434, 417)
        Me.UltraButton1.Name = "UltraButton1"
        Me.UltraButton1.Size = New System.Drawing.Size(108, 26)
        Me.UltraButton1.TabIndex = 8
        Me.UltraButton1.Text = "OK"
        Me.UltraButton1.UseVisualStyleBackColor = False
        '
        'lblWho
        '
        Me.lblWho.AutoSize = True
        Me.lblWho.BackColor = System.Drawing.Color.Transparent
        Me.lblWho.Enabled = False
        Me.lblWho.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblWho.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblWho.Location = New System.Drawing.Point(8, 535)
        Me.lblWho.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblWho.Name = "lblWho"
        Me.lblWho.Size = New System.Drawing.Size(52, 19)
        Me.lblWho.TabIndex = 83
        Me.lblWho.Text = "lblWho"
        Me.lblWho.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'WinForm_Pesquisa1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(120.0!, 120.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(826, 569)
        Me.Controls.Add(Me.lblWho)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.UltraGrid1)
        Me.Controls.Add(Me.cmdCancelar)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.GroupProcessos)
        Me.Controls.Add(Me.GroupPastas)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdPesquisa)
        Me.Controls.Add(Me.txtPesquisa)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "WinForm_Pesquisa1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupPastas.ResumeLayout(False)
        Me.GroupProcessos.ResumeLayout(False)
        CType(Me.UltraGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtPesquisa As System.Windows.Forms.TextBox
    Friend WithEvents cmdPesquisa As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbClientePC1 As System.Windows.Forms.ComboBox
    Friend WithEvents chkClientePc As System.Windows.Forms.CheckedListBox
    Friend WithEvents GroupPastas As System.Windows.Forms.GroupBox
    Friend WithEvents chkPastas As System.Windows.Forms.CheckedListBox
    Friend WithEvents GroupProcessos As System.Windows.Forms.GroupBox
    Friend WithEvents chkProcessos As System.Windows.Forms.CheckedListBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancelar As System.Windows.Forms.Button
    Friend WithEvents UltraGrid1 As System.Windows.Forms.DataGridView
    Friend WithEvents UltraButton1 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblWho As System.Windows.Forms.Label
End Class
