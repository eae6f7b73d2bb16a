<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form2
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblErro = New System.Windows.Forms.Label()
        Me.lblOK = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtPwd = New System.Windows.Forms.TextBox()
        Me.txtUser = New System.Windows.Forms.TextBox()
        Me.btn_GetToken = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.btnGetListDocuments = New System.Windows.Forms.Button()
        Me.rbNotaDebito = New System.Windows.Forms.RadioButton()
        Me.rbNotaCredito = New System.Windows.Forms.RadioButton()
        Me.rbFaturas = New System.Windows.Forms.RadioButton()
        Me.lblDoc = New System.Windows.Forms.Label()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.ListaDocumentos = New System.Windows.Forms.ListBox()
        Me.BtnFilePDF = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.lblfilename = New System.Windows.Forms.Label()
        Me.cmbTipo = New System.Windows.Forms.ComboBox()
        Me.BtnFileCIUS = New System.Windows.Forms.Button()
        Me.txtNIFemissor = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Button3 = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblErro)
        Me.GroupBox1.Controls.Add(Me.lblOK)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.txtPwd)
        Me.GroupBox1.Controls.Add(Me.txtUser)
        Me.GroupBox1.Controls.Add(Me.btn_GetToken)
        Me.GroupBox1.Font = New System.Drawing.Font("Segoe UI", 7.8!)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 10)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(322, 126)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "1. Autenticação"
        '
        'lblErro
        '
        Me.lblErro.AutoSize = True
        Me.lblErro.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblErro.ForeColor = System.Drawing.Color.Red
        Me.lblErro.Location = New System.Drawing.Point(209, 87)
        Me.lblErro.Name = "lblErro"
        Me.lblErro.Size = New System.Drawing.Size(53, 20)
        Me.lblErro.TabIndex = 6
        Me.lblErro.Text = "ERRO!"
        Me.lblErro.Visible = False
        '
        'lblOK
        '
        Me.lblOK.AutoSize = True
        Me.lblOK.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblOK.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblOK.Location = New System.Drawing.Point(212, 103)
        Me.lblOK.Name = "lblOK"
        Me.lblOK.Size = New System.Drawing.Size(30, 20)
        Me.lblOK.TabIndex = 5
        Me.lblOK.Text = "OK"
        Me.lblOK.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 57)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(64, 17)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Password"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 28)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(78, 17)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "User (email)"
        '
        'txtPwd
        '
        Me.txtPwd.Location = New System.Drawing.Point(102, 57)
        Me.txtPwd.Name = "txtPwd"
        Me.txtPwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPwd.Size = New System.Drawing.Size(195, 25)
        Me.txtPwd.TabIndex = 2
        Me.txtPwd.Text = "PASSWORD"
        '
        'txtUser
        '
        Me.txtUser.ForeColor = System.Drawing.Color.DimGray
        Me.txtUser.Location = New System.Drawing.Point(102, 24)
        Me.txtUser.Name = "txtUser"
        Me.txtUser.Size = New System.Drawing.Size(195, 25)
        Me.txtUser.TabIndex = 1
        Me.txtUser.Text = "suporte@empresa.example"
        '
        'btn_GetToken
        '
        Me.btn_GetToken.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btn_GetToken.Location = New System.Drawing.Point(102, 90)
        Me.btn_GetToken.Name = "btn_GetToken"
        Me.btn_GetToken.Size = New System.Drawing.Size(101, 29)
        Me.btn_GetToken.TabIndex = 0
        Me.btn_GetToken.Text = "&Get &Token"
        Me.btn_GetToken.UseVisualStyleBackColor = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Button1)
        Me.GroupBox2.Controls.Add(Me.GroupBox4)
        Me.GroupBox2.Controls.Add(Me.lblDoc)
        Me.GroupBox2.Controls.Add(Me.Button2)
        Me.GroupBox2.Controls.Add(Me.ListaDocumentos)
        Me.GroupBox2.Controls.Add(Me.BtnFilePDF)
        Me.GroupBox2.Font = New System.Drawing.Font("Segoe UI", 7.8!)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 274)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(321, 357)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "3. Enviar Documento PDF"
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Button1.Font = New System.Drawing.Font("Segoe UI", 7.8!)
        Me.Button1.Location = New System.Drawing.Point(12, 287)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(260, 30)
        Me.Button1.TabIndex = 15
        Me.Button1.Text = "PDF - Estado"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.btnGetListDocuments)
        Me.GroupBox4.Controls.Add(Me.rbNotaDebito)
        Me.GroupBox4.Controls.Add(Me.rbNotaCredito)
        Me.GroupBox4.Controls.Add(Me.rbFaturas)
        Me.GroupBox4.Font = New System.Drawing.Font("Segoe UI", 7.8!)
        Me.GroupBox4.Location = New System.Drawing.Point(12, 26)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(291, 93)
        Me.GroupBox4.TabIndex = 14
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Filtro"
        '
        'btnGetListDocuments
        '
        Me.btnGetListDocuments.Location = New System.Drawing.Point(200, 48)
        Me.btnGetListDocuments.Name = "btnGetListDocuments"
        Me.btnGetListDocuments.Size = New System.Drawing.Size(53, 38)
        Me.btnGetListDocuments.TabIndex = 3
        Me.btnGetListDocuments.Text = ">>"
        Me.btnGetListDocuments.UseVisualStyleBackColor = True
        '
        'rbNotaDebito
        '
        Me.rbNotaDebito.AutoSize = True
        Me.rbNotaDebito.Font = New System.Drawing.Font("Segoe UI", 7.8!)
        Me.rbNotaDebito.Location = New System.Drawing.Point(20, 62)
        Me.rbNotaDebito.Name = "rbNotaDebito"
        Me.rbNotaDebito.Size = New System.Drawing.Size(120, 21)
        Me.rbNotaDebito.TabIndex = 2
        Me.rbNotaDebito.TabStop = True
        Me.rbNotaDebito.Text = "Nota de Débito"
        Me.rbNotaDebito.UseVisualStyleBackColor = True
        '
        'rbNotaCredito
        '
        Me.rbNotaCredito.AutoSize = True
        Me.rbNotaCredito.Font = New System.Drawing.Font("Segoe UI", 7.8!)
        Me.rbNotaCredito.Location = New System.Drawing.Point(20, 38)
        Me.rbNotaCredito.Name = "rbNotaCredito"
        Me.rbNotaCredito.Size = New System.Drawing.Size(124, 21)
        Me.rbNotaCredito.TabIndex = 1
        Me.rbNotaCredito.TabStop = True
        Me.rbNotaCredito.Text = "Nota de Crédito"
        Me.rbNotaCredito.UseVisualStyleBackColor = True
        '
        'rbFaturas
        '
        Me.rbFaturas.AutoSize = True
        Me.rbFaturas.Font = New System.Drawing.Font("Segoe UI", 7.8!)
        Me.rbFaturas.Location = New System.Drawing.Point(20, 16)
        Me.rbFaturas.Name = "rbFaturas"
        Me.rbFaturas.Size = New System.Drawing.Size(71, 21)
        Me.rbFaturas.TabIndex = 0
        Me.rbFaturas.TabStop = True
        Me.rbFaturas.Text = "Faturas"
        Me.rbFaturas.UseVisualStyleBackColor = True
        '
        'lblDoc
        '
        Me.lblDoc.AutoSize = True
        Me.lblDoc.Font = New System.Drawing.Font("Segoe UI", 7.8!, System.Drawing.FontStyle.Bold)
        Me.lblDoc.Location = New System.Drawing.Point(12, 290)
        Me.lblDoc.Name = "lblDoc"
        Me.lblDoc.Size = New System.Drawing.Size(16, 17)
        Me.lblDoc.TabIndex = 13
        Me.lblDoc.Text = "  "
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Button2.Font = New System.Drawing.Font("Segoe UI", 7.8!)
        Me.Button2.Location = New System.Drawing.Point(12, 320)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(260, 30)
        Me.Button2.TabIndex = 11
        Me.Button2.Text = "PDF - Link"
        Me.Button2.UseVisualStyleBackColor = False
        '
        'ListaDocumentos
        '
        Me.ListaDocumentos.Font = New System.Drawing.Font("Segoe UI", 7.8!)
        Me.ListaDocumentos.FormattingEnabled = True
        Me.ListaDocumentos.ItemHeight = 17
        Me.ListaDocumentos.Location = New System.Drawing.Point(12, 125)
        Me.ListaDocumentos.Name = "ListaDocumentos"
        Me.ListaDocumentos.Size = New System.Drawing.Size(291, 123)
        Me.ListaDocumentos.TabIndex = 8
        '
        'BtnFilePDF
        '
        Me.BtnFilePDF.BackColor = System.Drawing.Color.LightCoral
        Me.BtnFilePDF.Font = New System.Drawing.Font("Segoe UI", 7.8!)
        Me.BtnFilePDF.Location = New System.Drawing.Point(12, 254)
        Me.BtnFilePDF.Name = "BtnFilePDF"
        Me.BtnFilePDF.Size = New System.Drawing.Size(260, 30)
        Me.BtnFilePDF.TabIndex = 7
        Me.BtnFilePDF.Text = "PDF - Enviar - Estado"
        Me.BtnFilePDF.UseVisualStyleBackColor = False
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Button3)
        Me.GroupBox3.Controls.Add(Me.lblfilename)
        Me.GroupBox3.Controls.Add(Me.cmbTipo)
        Me.GroupBox3.Controls.Add(Me.BtnFileCIUS)
        Me.GroupBox3.Controls.Add(Me.txtNIFemissor)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Font = New System.Drawing.Font("Segoe UI", 7.8!)
        Me.GroupBox3.Location = New System.Drawing.Point(14, 142)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(320, 126)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "2. Enviar Documento XML CIUS-PT"
        '
        'lblfilename
        '
        Me.lblfilename.AutoSize = True
        Me.lblfilename.Location = New System.Drawing.Point(179, 57)
        Me.lblfilename.Name = "lblfilename"
        Me.lblfilename.Size = New System.Drawing.Size(17, 17)
        Me.lblfilename.TabIndex = 12
        Me.lblfilename.Text = "..."
        '
        'cmbTipo
        '
        Me.cmbTipo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTipo.FormattingEnabled = True
        Me.cmbTipo.Items.AddRange(New Object() {"<Seleccione o Tipo>", "Fatura", "Nota de Crédito", "Nota de Débito"})
        Me.cmbTipo.Location = New System.Drawing.Point(77, 23)
        Me.cmbTipo.Name = "cmbTipo"
        Me.cmbTipo.Size = New System.Drawing.Size(160, 25)
        Me.cmbTipo.TabIndex = 11
        '
        'BtnFileCIUS
        '
        Me.BtnFileCIUS.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BtnFileCIUS.Location = New System.Drawing.Point(6, 89)
        Me.BtnFileCIUS.Name = "BtnFileCIUS"
        Me.BtnFileCIUS.Size = New System.Drawing.Size(260, 30)
        Me.BtnFileCIUS.TabIndex = 7
        Me.BtnFileCIUS.Text = "CIUS-PT - Enviar - Estado"
        Me.BtnFileCIUS.UseVisualStyleBackColor = False
        '
        'txtNIFemissor
        '
        Me.txtNIFemissor.Location = New System.Drawing.Point(77, 57)
        Me.txtNIFemissor.Name = "txtNIFemissor"
        Me.txtNIFemissor.Size = New System.Drawing.Size(96, 25)
        Me.txtNIFemissor.TabIndex = 5
        Me.txtNIFemissor.Text = "123456789"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(28, 60)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(27, 17)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "NIF"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(28, 23)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(38, 17)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Tipo "
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(278, 86)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(38, 34)
        Me.Button3.TabIndex = 13
        Me.Button3.Text = "Button3"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Form2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(345, 641)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "Form2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MileVex ->Saphety"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents txtPwd As TextBox
    Friend WithEvents txtUser As TextBox
    Friend WithEvents btn_GetToken As Button
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents BtnFilePDF As Button
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents lblErro As Label
    Friend WithEvents lblOK As Label
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents lblfilename As Label
    Friend WithEvents cmbTipo As ComboBox
    Friend WithEvents BtnFileCIUS As Button
    Friend WithEvents txtNIFemissor As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents ListaDocumentos As ListBox
    Friend WithEvents lblDoc As Label
    Friend WithEvents Button2 As Button
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents rbNotaDebito As RadioButton
    Friend WithEvents rbNotaCredito As RadioButton
    Friend WithEvents rbFaturas As RadioButton
    Friend WithEvents btnGetListDocuments As Button
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents Button1 As Button
    Friend WithEvents Button3 As Button
End Class
