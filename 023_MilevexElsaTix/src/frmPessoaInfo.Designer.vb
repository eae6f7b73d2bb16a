<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPessoaInfo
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPessoaInfo))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.PanRequerido = New System.Windows.Forms.Panel
        Me.cmbSolicitadorExec = New System.Windows.Forms.ComboBox
        Me.cbDOMICILIOCONVENCIONADO = New System.Windows.Forms.CheckBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.cmbTipoNotificacao = New System.Windows.Forms.ComboBox
        Me.PanAdv = New System.Windows.Forms.Panel
        Me.txtCEDULA = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.txtEMAIL = New System.Windows.Forms.TextBox
        Me.txtFAX = New System.Windows.Forms.TextBox
        Me.txtTELEFONE = New System.Windows.Forms.TextBox
        Me.txtCPLOCALIDADE = New System.Windows.Forms.TextBox
        Me.txtCP3 = New System.Windows.Forms.TextBox
        Me.txtCP4 = New System.Windows.Forms.TextBox
        Me.txtMORADACOMPLEMENTO = New System.Windows.Forms.TextBox
        Me.txtMORADA = New System.Windows.Forms.TextBox
        Me.txtNOME = New System.Windows.Forms.TextBox
        Me.txtBI = New System.Windows.Forms.TextBox
        Me.txtNIF = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.ButCancelar = New System.Windows.Forms.Button
        Me.ButOk = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.PanRequerido.SuspendLayout()
        Me.PanAdv.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.PanRequerido)
        Me.GroupBox1.Controls.Add(Me.PanAdv)
        Me.GroupBox1.Controls.Add(Me.txtEMAIL)
        Me.GroupBox1.Controls.Add(Me.txtFAX)
        Me.GroupBox1.Controls.Add(Me.txtTELEFONE)
        Me.GroupBox1.Controls.Add(Me.txtCPLOCALIDADE)
        Me.GroupBox1.Controls.Add(Me.txtCP3)
        Me.GroupBox1.Controls.Add(Me.txtCP4)
        Me.GroupBox1.Controls.Add(Me.txtMORADACOMPLEMENTO)
        Me.GroupBox1.Controls.Add(Me.txtMORADA)
        Me.GroupBox1.Controls.Add(Me.txtNOME)
        Me.GroupBox1.Controls.Add(Me.txtBI)
        Me.GroupBox1.Controls.Add(Me.txtNIF)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(3, 1)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(594, 274)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'PanRequerido
        '
        Me.PanRequerido.Controls.Add(Me.cmbSolicitadorExec)
        Me.PanRequerido.Controls.Add(Me.cbDOMICILIOCONVENCIONADO)
        Me.PanRequerido.Controls.Add(Me.Label13)
        Me.PanRequerido.Controls.Add(Me.cmbTipoNotificacao)
        Me.PanRequerido.Location = New System.Drawing.Point(12, 219)
        Me.PanRequerido.Name = "PanRequerido"
        Me.PanRequerido.Size = New System.Drawing.Size(569, 50)
        Me.PanRequerido.TabIndex = 12
        '
        'cmbSolicitadorExec
        '
        Me.cmbSolicitadorExec.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSolicitadorExec.Enabled = False
        Me.cmbSolicitadorExec.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbSolicitadorExec.FormattingEnabled = True
        Me.cmbSolicitadorExec.Items.AddRange(New Object() {"Tribunal", "Mandatário", "Solicitador"})
        Me.cmbSolicitadorExec.Location = New System.Drawing.Point(271, 25)
        Me.cmbSolicitadorExec.Name = "cmbSolicitadorExec"
        Me.cmbSolicitadorExec.Size = New System.Drawing.Size(297, 21)
        Me.cmbSolicitadorExec.TabIndex = 14
        '
        'cbDOMICILIOCONVENCIONADO
        '
        Me.cbDOMICILIOCONVENCIONADO.AutoSize = True
        Me.cbDOMICILIOCONVENCIONADO.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cbDOMICILIOCONVENCIONADO.Location = New System.Drawing.Point(122, 3)
        Me.cbDOMICILIOCONVENCIONADO.Name = "cbDOMICILIOCONVENCIONADO"
        Me.cbDOMICILIOCONVENCIONADO.Size = New System.Drawing.Size(158, 17)
        Me.cbDOMICILIOCONVENCIONADO.TabIndex = 12
        Me.cbDOMICILIOCONVENCIONADO.Text = "Domicilio Convencionado "
        Me.cbDOMICILIOCONVENCIONADO.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(49, 29)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(71, 13)
        Me.Label13.TabIndex = 28
        Me.Label13.Text = "Notificação :"
        '
        'cmbTipoNotificacao
        '
        Me.cmbTipoNotificacao.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTipoNotificacao.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbTipoNotificacao.FormattingEnabled = True
        Me.cmbTipoNotificacao.Items.AddRange(New Object() {"Tribunal", "Mandatário", "Solicitador"})
        Me.cmbTipoNotificacao.Location = New System.Drawing.Point(122, 25)
        Me.cmbTipoNotificacao.Name = "cmbTipoNotificacao"
        Me.cmbTipoNotificacao.Size = New System.Drawing.Size(143, 21)
        Me.cmbTipoNotificacao.TabIndex = 13
        '
        'PanAdv
        '
        Me.PanAdv.Controls.Add(Me.txtCEDULA)
        Me.PanAdv.Controls.Add(Me.Label12)
        Me.PanAdv.Location = New System.Drawing.Point(345, 11)
        Me.PanAdv.Name = "PanAdv"
        Me.PanAdv.Size = New System.Drawing.Size(143, 20)
        Me.PanAdv.TabIndex = 2
        '
        'txtCEDULA
        '
        Me.txtCEDULA.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCEDULA.Location = New System.Drawing.Point(63, -1)
        Me.txtCEDULA.Name = "txtCEDULA"
        Me.txtCEDULA.Size = New System.Drawing.Size(77, 22)
        Me.txtCEDULA.TabIndex = 2
        Me.txtCEDULA.Text = "12345"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(8, 4)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(52, 13)
        Me.Label12.TabIndex = 11
        Me.Label12.Text = "Cédula : "
        '
        'txtEMAIL
        '
        Me.txtEMAIL.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtEMAIL.Location = New System.Drawing.Point(134, 193)
        Me.txtEMAIL.Name = "txtEMAIL"
        Me.txtEMAIL.Size = New System.Drawing.Size(446, 22)
        Me.txtEMAIL.TabIndex = 11
        Me.txtEMAIL.Text = "12345678901234567890123456789012345678901234567890123456789012345678901234567890"
        '
        'txtFAX
        '
        Me.txtFAX.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFAX.Location = New System.Drawing.Point(262, 167)
        Me.txtFAX.Name = "txtFAX"
        Me.txtFAX.Size = New System.Drawing.Size(77, 22)
        Me.txtFAX.TabIndex = 10
        Me.txtFAX.Text = "123456789"
        '
        'txtTELEFONE
        '
        Me.txtTELEFONE.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtTELEFONE.Location = New System.Drawing.Point(134, 167)
        Me.txtTELEFONE.Name = "txtTELEFONE"
        Me.txtTELEFONE.Size = New System.Drawing.Size(77, 22)
        Me.txtTELEFONE.TabIndex = 9
        Me.txtTELEFONE.Text = "123456789"
        '
        'txtCPLOCALIDADE
        '
        Me.txtCPLOCALIDADE.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCPLOCALIDADE.Location = New System.Drawing.Point(135, 141)
        Me.txtCPLOCALIDADE.Name = "txtCPLOCALIDADE"
        Me.txtCPLOCALIDADE.Size = New System.Drawing.Size(445, 22)
        Me.txtCPLOCALIDADE.TabIndex = 8
        Me.txtCPLOCALIDADE.Text = "12345678901234567890123456789012345678901234567890"
        '
        'txtCP3
        '
        Me.txtCP3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCP3.Location = New System.Drawing.Point(262, 116)
        Me.txtCP3.Name = "txtCP3"
        Me.txtCP3.Size = New System.Drawing.Size(77, 22)
        Me.txtCP3.TabIndex = 7
        Me.txtCP3.Text = "123"
        '
        'txtCP4
        '
        Me.txtCP4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCP4.Location = New System.Drawing.Point(134, 116)
        Me.txtCP4.Name = "txtCP4"
        Me.txtCP4.Size = New System.Drawing.Size(77, 22)
        Me.txtCP4.TabIndex = 6
        Me.txtCP4.Text = "1234"
        '
        'txtMORADACOMPLEMENTO
        '
        Me.txtMORADACOMPLEMENTO.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMORADACOMPLEMENTO.Location = New System.Drawing.Point(134, 90)
        Me.txtMORADACOMPLEMENTO.Name = "txtMORADACOMPLEMENTO"
        Me.txtMORADACOMPLEMENTO.Size = New System.Drawing.Size(446, 22)
        Me.txtMORADACOMPLEMENTO.TabIndex = 5
        Me.txtMORADACOMPLEMENTO.Text = "1234567890123456789012345678901234567890"
        '
        'txtMORADA
        '
        Me.txtMORADA.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMORADA.Location = New System.Drawing.Point(134, 64)
        Me.txtMORADA.Name = "txtMORADA"
        Me.txtMORADA.Size = New System.Drawing.Size(446, 22)
        Me.txtMORADA.TabIndex = 4
        Me.txtMORADA.Text = "1234567890123456789012345678901234567890"
        '
        'txtNOME
        '
        Me.txtNOME.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNOME.Location = New System.Drawing.Point(134, 37)
        Me.txtNOME.Name = "txtNOME"
        Me.txtNOME.Size = New System.Drawing.Size(446, 22)
        Me.txtNOME.TabIndex = 3
        Me.txtNOME.Text = "1234567890123456789012345678901234567890"
        '
        'txtBI
        '
        Me.txtBI.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBI.Location = New System.Drawing.Point(262, 11)
        Me.txtBI.Name = "txtBI"
        Me.txtBI.Size = New System.Drawing.Size(77, 22)
        Me.txtBI.TabIndex = 1
        Me.txtBI.Text = "1234567890"
        '
        'txtNIF
        '
        Me.txtNIF.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNIF.Location = New System.Drawing.Point(134, 11)
        Me.txtNIF.Name = "txtNIF"
        Me.txtNIF.Size = New System.Drawing.Size(77, 22)
        Me.txtNIF.TabIndex = 0
        Me.txtNIF.Text = "123456789"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(84, 198)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(48, 13)
        Me.Label11.TabIndex = 10
        Me.Label11.Text = "E-Mail : "
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(223, 172)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(33, 13)
        Me.Label10.TabIndex = 9
        Me.Label10.Text = "Fax : "
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(70, 172)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(60, 13)
        Me.Label9.TabIndex = 8
        Me.Label9.Text = "Telefone : "
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(44, 146)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(87, 13)
        Me.Label8.TabIndex = 7
        Me.Label8.Text = "CP Localidade : "
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(217, 121)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(38, 13)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "CP 3 : "
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(89, 121)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(38, 13)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "CP 4 : "
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(1, 95)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(131, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Morada Complemento : "
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(76, 69)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Morada : "
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(84, 42)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(46, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Nome : "
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(230, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(26, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "BI : "
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(95, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(33, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "NIF : "
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.ButCancelar)
        Me.GroupBox2.Controls.Add(Me.ButOk)
        Me.GroupBox2.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(3, 281)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(594, 43)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        '
        'ButCancelar
        '
        Me.ButCancelar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButCancelar.Location = New System.Drawing.Point(510, 13)
        Me.ButCancelar.Name = "ButCancelar"
        Me.ButCancelar.Size = New System.Drawing.Size(70, 23)
        Me.ButCancelar.TabIndex = 16
        Me.ButCancelar.Text = "&Cancelar"
        Me.ButCancelar.UseVisualStyleBackColor = True
        '
        'ButOk
        '
        Me.ButOk.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButOk.Location = New System.Drawing.Point(434, 13)
        Me.ButOk.Name = "ButOk"
        Me.ButOk.Size = New System.Drawing.Size(70, 23)
        Me.ButOk.TabIndex = 15
        Me.ButOk.Text = "&Ok"
        Me.ButOk.UseVisualStyleBackColor = True
        '
        'frmPessoaInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(227, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(599, 330)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmPessoaInfo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " Dados de Pessoa"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.PanRequerido.ResumeLayout(False)
        Me.PanRequerido.PerformLayout()
        Me.PanAdv.ResumeLayout(False)
        Me.PanAdv.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ButCancelar As System.Windows.Forms.Button
    Friend WithEvents ButOk As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtNOME As System.Windows.Forms.TextBox
    Friend WithEvents txtBI As System.Windows.Forms.TextBox
    Friend WithEvents txtNIF As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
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
    Friend WithEvents txtCEDULA As System.Windows.Forms.TextBox
    Friend WithEvents txtEMAIL As System.Windows.Forms.TextBox
    Friend WithEvents txtFAX As System.Windows.Forms.TextBox
    Friend WithEvents txtTELEFONE As System.Windows.Forms.TextBox
    Friend WithEvents txtCPLOCALIDADE As System.Windows.Forms.TextBox
    Friend WithEvents txtCP3 As System.Windows.Forms.TextBox
    Friend WithEvents txtCP4 As System.Windows.Forms.TextBox
    Friend WithEvents txtMORADACOMPLEMENTO As System.Windows.Forms.TextBox
    Friend WithEvents txtMORADA As System.Windows.Forms.TextBox
    Friend WithEvents cbDOMICILIOCONVENCIONADO As System.Windows.Forms.CheckBox
    Friend WithEvents cmbSolicitadorExec As System.Windows.Forms.ComboBox
    Friend WithEvents cmbTipoNotificacao As System.Windows.Forms.ComboBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents PanAdv As System.Windows.Forms.Panel
    Friend WithEvents PanRequerido As System.Windows.Forms.Panel
End Class
