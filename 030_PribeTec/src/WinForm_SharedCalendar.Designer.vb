<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WinForm_SharedCalendar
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
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cmbOrganizador = New System.Windows.Forms.ComboBox()
        Me.chkCalendarOrganizer = New System.Windows.Forms.CheckBox()
        Me.chkCalendarTudo = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.EndOfDay = New System.Windows.Forms.DateTimePicker()
        Me.StartOfDay = New System.Windows.Forms.DateTimePicker()
        Me.chkDataIntervalo = New System.Windows.Forms.CheckBox()
        Me.chkDataTudo = New System.Windows.Forms.CheckBox()
        Me.cmdActualiza = New System.Windows.Forms.Button()
        Me.cmdCancelar = New System.Windows.Forms.Button()
        Me.UltraGrid1 = New System.Windows.Forms.DataGridView()
        Me.cmbAccounts = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblWho = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.UltraGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(8, 52)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(38, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Conta"
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.cmbOrganizador)
        Me.GroupBox1.Controls.Add(Me.chkCalendarOrganizer)
        Me.GroupBox1.Controls.Add(Me.chkCalendarTudo)
        Me.GroupBox1.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(6, 98)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(277, 93)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Visualização"
        '
        'cmbOrganizador
        '
        Me.cmbOrganizador.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbOrganizador.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmbOrganizador.FormattingEnabled = True
        Me.cmbOrganizador.Location = New System.Drawing.Point(35, 67)
        Me.cmbOrganizador.Name = "cmbOrganizador"
        Me.cmbOrganizador.Size = New System.Drawing.Size(228, 21)
        Me.cmbOrganizador.TabIndex = 2
        '
        'chkCalendarOrganizer
        '
        Me.chkCalendarOrganizer.AutoSize = True
        Me.chkCalendarOrganizer.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkCalendarOrganizer.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCalendarOrganizer.Location = New System.Drawing.Point(15, 43)
        Me.chkCalendarOrganizer.Name = "chkCalendarOrganizer"
        Me.chkCalendarOrganizer.Size = New System.Drawing.Size(162, 17)
        Me.chkCalendarOrganizer.TabIndex = 1
        Me.chkCalendarOrganizer.Text = "Por Organizador de Evento"
        Me.chkCalendarOrganizer.UseVisualStyleBackColor = True
        '
        'chkCalendarTudo
        '
        Me.chkCalendarTudo.AutoSize = True
        Me.chkCalendarTudo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkCalendarTudo.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCalendarTudo.Location = New System.Drawing.Point(14, 20)
        Me.chkCalendarTudo.Name = "chkCalendarTudo"
        Me.chkCalendarTudo.Size = New System.Drawing.Size(92, 17)
        Me.chkCalendarTudo.TabIndex = 0
        Me.chkCalendarTudo.Text = "Mostrar Tudo"
        Me.chkCalendarTudo.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.EndOfDay)
        Me.GroupBox2.Controls.Add(Me.StartOfDay)
        Me.GroupBox2.Controls.Add(Me.chkDataIntervalo)
        Me.GroupBox2.Controls.Add(Me.chkDataTudo)
        Me.GroupBox2.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(289, 98)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(270, 91)
        Me.GroupBox2.TabIndex = 8
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Datas"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(130, 70)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(13, 13)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "e"
        '
        'EndOfDay
        '
        Me.EndOfDay.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.EndOfDay.Location = New System.Drawing.Point(150, 66)
        Me.EndOfDay.Name = "EndOfDay"
        Me.EndOfDay.Size = New System.Drawing.Size(104, 22)
        Me.EndOfDay.TabIndex = 3
        '
        'StartOfDay
        '
        Me.StartOfDay.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.StartOfDay.Location = New System.Drawing.Point(13, 66)
        Me.StartOfDay.Name = "StartOfDay"
        Me.StartOfDay.Size = New System.Drawing.Size(104, 22)
        Me.StartOfDay.TabIndex = 2
        '
        'chkDataIntervalo
        '
        Me.chkDataIntervalo.AutoSize = True
        Me.chkDataIntervalo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkDataIntervalo.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDataIntervalo.Location = New System.Drawing.Point(12, 44)
        Me.chkDataIntervalo.Name = "chkDataIntervalo"
        Me.chkDataIntervalo.Size = New System.Drawing.Size(176, 17)
        Me.chkDataIntervalo.TabIndex = 1
        Me.chkDataIntervalo.Text = "Por Intervalo de Data, entre ..."
        Me.chkDataIntervalo.UseVisualStyleBackColor = True
        '
        'chkDataTudo
        '
        Me.chkDataTudo.AutoSize = True
        Me.chkDataTudo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkDataTudo.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDataTudo.Location = New System.Drawing.Point(12, 22)
        Me.chkDataTudo.Name = "chkDataTudo"
        Me.chkDataTudo.Size = New System.Drawing.Size(49, 17)
        Me.chkDataTudo.TabIndex = 0
        Me.chkDataTudo.Text = "Tudo"
        Me.chkDataTudo.UseVisualStyleBackColor = True
        '
        'cmdActualiza
        '
        Me.cmdActualiza.BackColor = System.Drawing.Color.Transparent
        Me.cmdActualiza.FlatAppearance.BorderSize = 0
        Me.cmdActualiza.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdActualiza.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdActualiza.Image = My.Resources.Resources.refresh_28x28
        Me.cmdActualiza.Location = New System.Drawing.Point(565, 156)
        Me.cmdActualiza.Name = "cmdActualiza"
        Me.cmdActualiza.Size = New System.Drawing.Size(30, 30)
        Me.cmdActualiza.TabIndex = 9
        Me.cmdActualiza.UseVisualStyleBackColor = False
        '
        'cmdCancelar
        '
        Me.cmdCancelar.FlatAppearance.BorderSize = 0
        Me.cmdCancelar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCancelar.Image = My.Resources.Resources.cancelar
        Me.cmdCancelar.Location = New System.Drawing.Point(638, 49)
        Me.cmdCancelar.Name = "cmdCancelar"
        Me.cmdCancelar.Size = New System.Drawing.Size(30, 30)
        Me.cmdCancelar.TabIndex = 12
        Me.cmdCancelar.UseVisualStyleBackColor = True
        '
        'UltraGrid1
        '
        Me.UltraGrid1.AllowUserToAddRows = False
        Me.UltraGrid1.AllowUserToDeleteRows = False
        Me.UltraGrid1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.Transparent
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.UltraGrid1.DefaultCellStyle = DataGridViewCellStyle1
        Me.UltraGrid1.Location = New System.Drawing.Point(6, 197)
        Me.UltraGrid1.Name = "UltraGrid1"
        Me.UltraGrid1.ReadOnly = True
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.Transparent
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.UltraGrid1.RowHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.UltraGrid1.Size = New System.Drawing.Size(662, 252)
        Me.UltraGrid1.TabIndex = 13
        '
        'cmbAccounts
        '
        Me.cmbAccounts.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbAccounts.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmbAccounts.FormattingEnabled = True
        Me.cmbAccounts.Location = New System.Drawing.Point(6, 68)
        Me.cmbAccounts.Name = "cmbAccounts"
        Me.cmbAccounts.Size = New System.Drawing.Size(277, 21)
        Me.cmbAccounts.TabIndex = 14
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
        Me.Label1.Size = New System.Drawing.Size(177, 21)
        Me.Label1.TabIndex = 31
        Me.Label1.Text = "Calendário Partilhado"
        '
        'lblWho
        '
        Me.lblWho.AutoSize = True
        Me.lblWho.BackColor = System.Drawing.Color.Transparent
        Me.lblWho.Enabled = False
        Me.lblWho.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblWho.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblWho.Location = New System.Drawing.Point(3, 452)
        Me.lblWho.Name = "lblWho"
        Me.lblWho.Size = New System.Drawing.Size(45, 13)
        Me.lblWho.TabIndex = 83
        Me.lblWho.Text = "lblWho"
        Me.lblWho.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'WinForm_SharedCalendar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(673, 483)
        Me.Controls.Add(Me.lblWho)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmbAccounts)
        Me.Controls.Add(Me.UltraGrid1)
        Me.Controls.Add(Me.cmdCancelar)
        Me.Controls.Add(Me.cmdActualiza)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label3)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "WinForm_SharedCalendar"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.UltraGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbOrganizador As System.Windows.Forms.ComboBox
    Friend WithEvents chkCalendarOrganizer As System.Windows.Forms.CheckBox
    Friend WithEvents chkCalendarTudo As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents EndOfDay As System.Windows.Forms.DateTimePicker
    Friend WithEvents StartOfDay As System.Windows.Forms.DateTimePicker
    Friend WithEvents chkDataIntervalo As System.Windows.Forms.CheckBox
    Friend WithEvents chkDataTudo As System.Windows.Forms.CheckBox
    Friend WithEvents cmdActualiza As System.Windows.Forms.Button
    Friend WithEvents cmdCancelar As System.Windows.Forms.Button
    Friend WithEvents UltraGrid1 As System.Windows.Forms.DataGridView
    Friend WithEvents cmbAccounts As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblWho As System.Windows.Forms.Label
End Class
