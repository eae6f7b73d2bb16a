<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRMCampos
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
        Me.TxtNrCompromisso = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.LblNrDocumento = New System.Windows.Forms.Label()
        Me.LblDataEmissao = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.LblMoeda = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.TxtCodigoComprador = New System.Windows.Forms.TextBox()
        Me.TxtNrContrato = New System.Windows.Forms.TextBox()
        Me.LblFTRelacionadatxt = New System.Windows.Forms.Label()
        Me.LblFTRelacionada = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.LblGLN = New System.Windows.Forms.Label()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TxtGLN = New System.Windows.Forms.TextBox()
        Me.TXTEmailCliente = New System.Windows.Forms.TextBox()
        Me.LblNIF = New System.Windows.Forms.Label()
        Me.LblPais = New System.Windows.Forms.Label()
        Me.LblCodigoPostal = New System.Windows.Forms.Label()
        Me.LblLocalidade = New System.Windows.Forms.Label()
        Me.LblMorada = New System.Windows.Forms.Label()
        Me.LblNome = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.GBDocumento = New System.Windows.Forms.GroupBox()
        Me.CHKDataVencimento = New System.Windows.Forms.CheckBox()
        Me.DTPDataVencimento = New System.Windows.Forms.DateTimePicker()
        Me.TxtEmailEscritorio = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.BtnGuardar = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GBDocumento.SuspendLayout()
        Me.SuspendLayout()
        '
        'TxtNrCompromisso
        '
        Me.TxtNrCompromisso.Location = New System.Drawing.Point(167, 92)
        Me.TxtNrCompromisso.Name = "TxtNrCompromisso"
        Me.TxtNrCompromisso.Size = New System.Drawing.Size(123, 22)
        Me.TxtNrCompromisso.TabIndex = 15
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(11, 95)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(111, 16)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "Nr. Compromisso"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(11, 60)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(110, 16)
        Me.Label3.TabIndex = 17
        Me.Label3.Text = "Data de emissão"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(334, 92)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(96, 16)
        Me.Label5.TabIndex = 19
        Me.Label5.Text = "Nr. do Contrato"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(10, 30)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(96, 16)
        Me.Label8.TabIndex = 22
        Me.Label8.Text = "Nr. Documento"
        '
        'LblNrDocumento
        '
        Me.LblNrDocumento.AutoSize = True
        Me.LblNrDocumento.Enabled = False
        Me.LblNrDocumento.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblNrDocumento.Location = New System.Drawing.Point(167, 30)
        Me.LblNrDocumento.Name = "LblNrDocumento"
        Me.LblNrDocumento.Size = New System.Drawing.Size(71, 16)
        Me.LblNrDocumento.TabIndex = 23
        Me.LblNrDocumento.Text = "...FT /202"
        '
        'LblDataEmissao
        '
        Me.LblDataEmissao.AutoSize = True
        Me.LblDataEmissao.Enabled = False
        Me.LblDataEmissao.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblDataEmissao.Location = New System.Drawing.Point(164, 60)
        Me.LblDataEmissao.Name = "LblDataEmissao"
        Me.LblDataEmissao.Size = New System.Drawing.Size(93, 16)
        Me.LblDataEmissao.TabIndex = 24
        Me.LblDataEmissao.Text = "...2023-06-01"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(575, 30)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(50, 16)
        Me.Label11.TabIndex = 25
        Me.Label11.Text = "Moeda"
        '
        'LblMoeda
        '
        Me.LblMoeda.AutoSize = True
        Me.LblMoeda.Enabled = False
        Me.LblMoeda.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblMoeda.Location = New System.Drawing.Point(645, 30)
        Me.LblMoeda.Name = "LblMoeda"
        Me.LblMoeda.Size = New System.Drawing.Size(61, 16)
        Me.LblMoeda.TabIndex = 26
        Me.LblMoeda.Text = "EUR (€)"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(11, 128)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(141, 16)
        Me.Label14.TabIndex = 30
        Me.Label14.Text = "Codigo de Comprador"
        '
        'TxtCodigoComprador
        '
        Me.TxtCodigoComprador.Location = New System.Drawing.Point(167, 128)
        Me.TxtCodigoComprador.Name = "TxtCodigoComprador"
        Me.TxtCodigoComprador.Size = New System.Drawing.Size(123, 22)
        Me.TxtCodigoComprador.TabIndex = 31
        '
        'TxtNrContrato
        '
        Me.TxtNrContrato.Location = New System.Drawing.Point(481, 92)
        Me.TxtNrContrato.Name = "TxtNrContrato"
        Me.TxtNrContrato.Size = New System.Drawing.Size(123, 22)
        Me.TxtNrContrato.TabIndex = 32
        '
        'LblFTRelacionadatxt
        '
        Me.LblFTRelacionadatxt.AutoSize = True
        Me.LblFTRelacionadatxt.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.LblFTRelacionadatxt.Location = New System.Drawing.Point(328, 30)
        Me.LblFTRelacionadatxt.Name = "LblFTRelacionadatxt"
        Me.LblFTRelacionadatxt.Size = New System.Drawing.Size(120, 16)
        Me.LblFTRelacionadatxt.TabIndex = 33
        Me.LblFTRelacionadatxt.Text = "Fatura relacionada"
        '
        'LblFTRelacionada
        '
        Me.LblFTRelacionada.AutoSize = True
        Me.LblFTRelacionada.Enabled = False
        Me.LblFTRelacionada.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblFTRelacionada.Location = New System.Drawing.Point(460, 30)
        Me.LblFTRelacionada.Name = "LblFTRelacionada"
        Me.LblFTRelacionada.Size = New System.Drawing.Size(71, 16)
        Me.LblFTRelacionada.TabIndex = 34
        Me.LblFTRelacionada.Text = "...FT /202"
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Location = New System.Drawing.Point(347, 126)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(34, 16)
        Me.Label40.TabIndex = 43
        Me.Label40.Text = "País"
        '
        'LblGLN
        '
        Me.LblGLN.AutoSize = True
        Me.LblGLN.Location = New System.Drawing.Point(11, 155)
        Me.LblGLN.Name = "LblGLN"
        Me.LblGLN.Size = New System.Drawing.Size(34, 16)
        Me.LblGLN.TabIndex = 42
        Me.LblGLN.Text = "GLN"
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Location = New System.Drawing.Point(11, 126)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(28, 16)
        Me.Label43.TabIndex = 40
        Me.Label43.Text = "NIF"
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Location = New System.Drawing.Point(347, 94)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(92, 16)
        Me.Label44.TabIndex = 39
        Me.Label44.Text = "Código Postal"
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Location = New System.Drawing.Point(10, 94)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(75, 16)
        Me.Label45.TabIndex = 38
        Me.Label45.Text = "Localidade"
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Location = New System.Drawing.Point(10, 62)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(54, 16)
        Me.Label46.TabIndex = 37
        Me.Label46.Text = "Morada"
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Location = New System.Drawing.Point(10, 30)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(44, 16)
        Me.Label47.TabIndex = 36
        Me.Label47.Text = "Nome"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TxtGLN)
        Me.GroupBox1.Controls.Add(Me.TXTEmailCliente)
        Me.GroupBox1.Controls.Add(Me.LblNIF)
        Me.GroupBox1.Controls.Add(Me.LblPais)
        Me.GroupBox1.Controls.Add(Me.LblCodigoPostal)
        Me.GroupBox1.Controls.Add(Me.LblLocalidade)
        Me.GroupBox1.Controls.Add(Me.LblMorada)
        Me.GroupBox1.Controls.Add(Me.LblNome)
        Me.GroupBox1.Controls.Add(Me.Label47)
        Me.GroupBox1.Controls.Add(Me.Label40)
        Me.GroupBox1.Controls.Add(Me.Label46)
        Me.GroupBox1.Controls.Add(Me.LblGLN)
        Me.GroupBox1.Controls.Add(Me.Label45)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label44)
        Me.GroupBox1.Controls.Add(Me.Label43)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 175)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(756, 187)
        Me.GroupBox1.TabIndex = 44
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Cliente"
        '
        'TxtGLN
        '
        Me.TxtGLN.Location = New System.Drawing.Point(108, 152)
        Me.TxtGLN.Name = "TxtGLN"
        Me.TxtGLN.Size = New System.Drawing.Size(206, 22)
        Me.TxtGLN.TabIndex = 52
        '
        'TXTEmailCliente
        '
        Me.TXTEmailCliente.Location = New System.Drawing.Point(481, 155)
        Me.TXTEmailCliente.Name = "TXTEmailCliente"
        Me.TXTEmailCliente.Size = New System.Drawing.Size(269, 22)
        Me.TXTEmailCliente.TabIndex = 51
        '
        'LblNIF
        '
        Me.LblNIF.AutoSize = True
        Me.LblNIF.Enabled = False
        Me.LblNIF.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblNIF.Location = New System.Drawing.Point(105, 126)
        Me.LblNIF.Name = "LblNIF"
        Me.LblNIF.Size = New System.Drawing.Size(43, 16)
        Me.LblNIF.TabIndex = 50
        Me.LblNIF.Text = "...NIF"
        '
        'LblPais
        '
        Me.LblPais.AutoSize = True
        Me.LblPais.Enabled = False
        Me.LblPais.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblPais.Location = New System.Drawing.Point(481, 126)
        Me.LblPais.Name = "LblPais"
        Me.LblPais.Size = New System.Drawing.Size(50, 16)
        Me.LblPais.TabIndex = 49
        Me.LblPais.Text = "...País"
        '
        'LblCodigoPostal
        '
        Me.LblCodigoPostal.AutoSize = True
        Me.LblCodigoPostal.Enabled = False
        Me.LblCodigoPostal.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblCodigoPostal.Location = New System.Drawing.Point(481, 94)
        Me.LblCodigoPostal.Name = "LblCodigoPostal"
        Me.LblCodigoPostal.Size = New System.Drawing.Size(110, 16)
        Me.LblCodigoPostal.TabIndex = 48
        Me.LblCodigoPostal.Text = "...codigopostal"
        '
        'LblLocalidade
        '
        Me.LblLocalidade.AutoSize = True
        Me.LblLocalidade.Enabled = False
        Me.LblLocalidade.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblLocalidade.Location = New System.Drawing.Point(105, 94)
        Me.LblLocalidade.Name = "LblLocalidade"
        Me.LblLocalidade.Size = New System.Drawing.Size(93, 16)
        Me.LblLocalidade.TabIndex = 47
        Me.LblLocalidade.Text = "...localidade"
        '
        'LblMorada
        '
        Me.LblMorada.AutoSize = True
        Me.LblMorada.Enabled = False
        Me.LblMorada.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblMorada.Location = New System.Drawing.Point(105, 62)
        Me.LblMorada.Name = "LblMorada"
        Me.LblMorada.Size = New System.Drawing.Size(72, 16)
        Me.LblMorada.TabIndex = 46
        Me.LblMorada.Text = "...morada"
        '
        'LblNome
        '
        Me.LblNome.AutoSize = True
        Me.LblNome.Enabled = False
        Me.LblNome.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblNome.Location = New System.Drawing.Point(105, 30)
        Me.LblNome.Name = "LblNome"
        Me.LblNome.Size = New System.Drawing.Size(57, 16)
        Me.LblNome.TabIndex = 45
        Me.LblNome.Text = "...nome"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(347, 155)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(41, 16)
        Me.Label7.TabIndex = 41
        Me.Label7.Text = "Email"
        '
        'GBDocumento
        '
        Me.GBDocumento.Controls.Add(Me.CHKDataVencimento)
        Me.GBDocumento.Controls.Add(Me.DTPDataVencimento)
        Me.GBDocumento.Controls.Add(Me.TxtEmailEscritorio)
        Me.GBDocumento.Controls.Add(Me.Label2)
        Me.GBDocumento.Controls.Add(Me.Label5)
        Me.GBDocumento.Controls.Add(Me.LblFTRelacionada)
        Me.GBDocumento.Controls.Add(Me.Label14)
        Me.GBDocumento.Controls.Add(Me.Label1)
        Me.GBDocumento.Controls.Add(Me.Label11)
        Me.GBDocumento.Controls.Add(Me.LblFTRelacionadatxt)
        Me.GBDocumento.Controls.Add(Me.Label8)
        Me.GBDocumento.Controls.Add(Me.LblDataEmissao)
        Me.GBDocumento.Controls.Add(Me.TxtCodigoComprador)
        Me.GBDocumento.Controls.Add(Me.TxtNrCompromisso)
        Me.GBDocumento.Controls.Add(Me.LblMoeda)
        Me.GBDocumento.Controls.Add(Me.Label3)
        Me.GBDocumento.Controls.Add(Me.TxtNrContrato)
        Me.GBDocumento.Controls.Add(Me.LblNrDocumento)
        Me.GBDocumento.Location = New System.Drawing.Point(12, 10)
        Me.GBDocumento.Name = "GBDocumento"
        Me.GBDocumento.Size = New System.Drawing.Size(756, 159)
        Me.GBDocumento.TabIndex = 46
        Me.GBDocumento.TabStop = False
        Me.GBDocumento.Text = "..."
        '
        'CHKDataVencimento
        '
        Me.CHKDataVencimento.AutoSize = True
        Me.CHKDataVencimento.Location = New System.Drawing.Point(333, 57)
        Me.CHKDataVencimento.Name = "CHKDataVencimento"
        Me.CHKDataVencimento.Size = New System.Drawing.Size(192, 20)
        Me.CHKDataVencimento.TabIndex = 45
        Me.CHKDataVencimento.Text = "Definir Data de Vencimento"
        Me.CHKDataVencimento.UseVisualStyleBackColor = True
        '
        'DTPDataVencimento
        '
        Me.DTPDataVencimento.CustomFormat = ""
        Me.DTPDataVencimento.Enabled = False
        Me.DTPDataVencimento.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DTPDataVencimento.Location = New System.Drawing.Point(578, 57)
        Me.DTPDataVencimento.Name = "DTPDataVencimento"
        Me.DTPDataVencimento.Size = New System.Drawing.Size(128, 22)
        Me.DTPDataVencimento.TabIndex = 44
        '
        'TxtEmailEscritorio
        '
        Me.TxtEmailEscritorio.Location = New System.Drawing.Point(480, 125)
        Me.TxtEmailEscritorio.Name = "TxtEmailEscritorio"
        Me.TxtEmailEscritorio.Size = New System.Drawing.Size(270, 22)
        Me.TxtEmailEscritorio.TabIndex = 43
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(334, 128)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(114, 16)
        Me.Label2.TabIndex = 42
        Me.Label2.Text = "Email Fornecedor"
        '
        'BtnGuardar
        '
        Me.BtnGuardar.Location = New System.Drawing.Point(648, 368)
        Me.BtnGuardar.Name = "BtnGuardar"
        Me.BtnGuardar.Size = New System.Drawing.Size(120, 30)
        Me.BtnGuardar.TabIndex = 47
        Me.BtnGuardar.Text = "Guardar "
        Me.BtnGuardar.UseVisualStyleBackColor = True
        '
        'FRMCampos
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(780, 412)
        Me.Controls.Add(Me.BtnGuardar)
        Me.Controls.Add(Me.GBDocumento)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "FRMCampos"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GBDocumento.ResumeLayout(False)
        Me.GBDocumento.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TxtNrCompromisso As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents LblNrDocumento As System.Windows.Forms.Label
    Friend WithEvents LblDataEmissao As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents LblMoeda As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents TxtCodigoComprador As System.Windows.Forms.TextBox
    Friend WithEvents TxtNrContrato As System.Windows.Forms.TextBox
    Friend WithEvents LblFTRelacionadatxt As System.Windows.Forms.Label
    Friend WithEvents LblFTRelacionada As System.Windows.Forms.Label
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents LblGLN As System.Windows.Forms.Label
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents LblNIF As System.Windows.Forms.Label
    Friend WithEvents LblPais As System.Windows.Forms.Label
    Friend WithEvents LblCodigoPostal As System.Windows.Forms.Label
    Friend WithEvents LblLocalidade As System.Windows.Forms.Label
    Friend WithEvents LblMorada As System.Windows.Forms.Label
    Friend WithEvents LblNome As System.Windows.Forms.Label
    Friend WithEvents TxtGLN As System.Windows.Forms.TextBox
    Friend WithEvents GBDocumento As System.Windows.Forms.GroupBox
    Friend WithEvents BtnGuardar As System.Windows.Forms.Button
    Friend WithEvents TxtEmailEscritorio As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TXTEmailCliente As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents CHKDataVencimento As System.Windows.Forms.CheckBox
    Friend WithEvents DTPDataVencimento As System.Windows.Forms.DateTimePicker
End Class
