<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.gbHeader = New System.Windows.Forms.GroupBox()
        Me.LabCaption = New System.Windows.Forms.Label()
        Me.gbButtons = New System.Windows.Forms.GroupBox()
        Me.butKO = New System.Windows.Forms.Button()
        Me.butOK = New System.Windows.Forms.Button()
        Me.gbContent = New System.Windows.Forms.GroupBox()
        Me.LabCtr = New System.Windows.Forms.Label()
        Me.ButFindCP = New System.Windows.Forms.Button()
        Me.lstCodigosPostais = New System.Windows.Forms.ListBox()
        Me.cmbConcelhos = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmbDistritos = New System.Windows.Forms.ComboBox()
        Me.txtFiltro = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdHLP = New System.Windows.Forms.Button()
        Me.gbHeader.SuspendLayout()
        Me.gbButtons.SuspendLayout()
        Me.gbContent.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbHeader
        '
        Me.gbHeader.Controls.Add(Me.cmdHLP)
        Me.gbHeader.Controls.Add(Me.LabCaption)
        Me.gbHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.gbHeader.Location = New System.Drawing.Point(0, 0)
        Me.gbHeader.Name = "gbHeader"
        Me.gbHeader.Size = New System.Drawing.Size(555, 46)
        Me.gbHeader.TabIndex = 0
        Me.gbHeader.TabStop = False
        '
        'LabCaption
        '
        Me.LabCaption.AutoSize = True
        Me.LabCaption.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.LabCaption.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.LabCaption.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabCaption.ForeColor = System.Drawing.Color.FromArgb(CType(CType(46, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(179, Byte), Integer))
        Me.LabCaption.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LabCaption.Location = New System.Drawing.Point(6, 15)
        Me.LabCaption.Name = "LabCaption"
        Me.LabCaption.Size = New System.Drawing.Size(150, 21)
        Me.LabCaption.TabIndex = 32
        Me.LabCaption.Text = "CÓDIGOS POSTAIS"
        '
        'gbButtons
        '
        Me.gbButtons.Controls.Add(Me.butKO)
        Me.gbButtons.Controls.Add(Me.butOK)
        Me.gbButtons.Dock = System.Windows.Forms.DockStyle.Top
        Me.gbButtons.Location = New System.Drawing.Point(0, 46)
        Me.gbButtons.Name = "gbButtons"
        Me.gbButtons.Size = New System.Drawing.Size(555, 47)
        Me.gbButtons.TabIndex = 1
        Me.gbButtons.TabStop = False
        '
        'butKO
        '
        Me.butKO.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butKO.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.butKO.FlatAppearance.BorderSize = 0
        Me.butKO.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butKO.Image = CType(resources.GetObject("butKO.Image"), System.Drawing.Image)
        Me.butKO.Location = New System.Drawing.Point(516, 9)
        Me.butKO.Name = "butKO"
        Me.butKO.Size = New System.Drawing.Size(33, 33)
        Me.butKO.TabIndex = 6
        Me.butKO.UseVisualStyleBackColor = True
        '
        'butOK
        '
        Me.butOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butOK.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.butOK.FlatAppearance.BorderSize = 0
        Me.butOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butOK.Image = CType(resources.GetObject("butOK.Image"), System.Drawing.Image)
        Me.butOK.Location = New System.Drawing.Point(477, 9)
        Me.butOK.Name = "butOK"
        Me.butOK.Size = New System.Drawing.Size(33, 33)
        Me.butOK.TabIndex = 5
        Me.butOK.UseVisualStyleBackColor = True
        '
        'gbContent
        '
        Me.gbContent.Controls.Add(Me.LabCtr)
        Me.gbContent.Controls.Add(Me.ButFindCP)
        Me.gbContent.Controls.Add(Me.lstCodigosPostais)
        Me.gbContent.Controls.Add(Me.cmbConcelhos)
        Me.gbContent.Controls.Add(Me.Label2)
        Me.gbContent.Controls.Add(Me.cmbDistritos)
        Me.gbContent.Controls.Add(Me.txtFiltro)
        Me.gbContent.Controls.Add(Me.Label1)
        Me.gbContent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbContent.Location = New System.Drawing.Point(0, 93)
        Me.gbContent.Name = "gbContent"
        Me.gbContent.Size = New System.Drawing.Size(555, 294)
        Me.gbContent.TabIndex = 2
        Me.gbContent.TabStop = False
        '
        'LabCtr
        '
        Me.LabCtr.AutoSize = True
        Me.LabCtr.Location = New System.Drawing.Point(13, 277)
        Me.LabCtr.Name = "LabCtr"
        Me.LabCtr.Size = New System.Drawing.Size(16, 13)
        Me.LabCtr.TabIndex = 65
        Me.LabCtr.Text = "..."
        '
        'ButFindCP
        '
        Me.ButFindCP.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButFindCP.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ButFindCP.FlatAppearance.BorderSize = 0
        Me.ButFindCP.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButFindCP.Image = CType(resources.GetObject("ButFindCP.Image"), System.Drawing.Image)
        Me.ButFindCP.Location = New System.Drawing.Point(507, 77)
        Me.ButFindCP.Name = "ButFindCP"
        Me.ButFindCP.Size = New System.Drawing.Size(33, 33)
        Me.ButFindCP.TabIndex = 3
        Me.ButFindCP.UseVisualStyleBackColor = True
        '
        'lstCodigosPostais
        '
        Me.lstCodigosPostais.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstCodigosPostais.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstCodigosPostais.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lstCodigosPostais.FormattingEnabled = True
        Me.lstCodigosPostais.Location = New System.Drawing.Point(16, 116)
        Me.lstCodigosPostais.Name = "lstCodigosPostais"
        Me.lstCodigosPostais.Size = New System.Drawing.Size(523, 158)
        Me.lstCodigosPostais.TabIndex = 4
        '
        'cmbConcelhos
        '
        Me.cmbConcelhos.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbConcelhos.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbConcelhos.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmbConcelhos.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmbConcelhos.FormattingEnabled = True
        Me.cmbConcelhos.Location = New System.Drawing.Point(88, 47)
        Me.cmbConcelhos.Name = "cmbConcelhos"
        Me.cmbConcelhos.Size = New System.Drawing.Size(451, 21)
        Me.cmbConcelhos.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(12, 51)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(70, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Concelhos : "
        '
        'cmbDistritos
        '
        Me.cmbDistritos.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbDistritos.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDistritos.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmbDistritos.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmbDistritos.FormattingEnabled = True
        Me.cmbDistritos.Location = New System.Drawing.Point(88, 20)
        Me.cmbDistritos.Name = "cmbDistritos"
        Me.cmbDistritos.Size = New System.Drawing.Size(451, 21)
        Me.cmbDistritos.TabIndex = 0
        '
        'txtFiltro
        '
        Me.txtFiltro.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFiltro.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFiltro.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.txtFiltro.Location = New System.Drawing.Point(16, 84)
        Me.txtFiltro.Name = "txtFiltro"
        Me.txtFiltro.Size = New System.Drawing.Size(490, 22)
        Me.txtFiltro.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(23, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(59, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Distritos : "
        '
        'cmdHLP
        '
        Me.cmdHLP.BackColor = System.Drawing.Color.Transparent
        Me.cmdHLP.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.cmdHLP.FlatAppearance.BorderSize = 0
        Me.cmdHLP.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdHLP.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHLP.Image = CType(resources.GetObject("cmdHLP.Image"), System.Drawing.Image)
        Me.cmdHLP.Location = New System.Drawing.Point(525, 15)
        Me.cmdHLP.Name = "cmdHLP"
        Me.cmdHLP.Size = New System.Drawing.Size(18, 20)
        Me.cmdHLP.TabIndex = 33
        Me.cmdHLP.UseVisualStyleBackColor = False
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(555, 387)
        Me.Controls.Add(Me.gbContent)
        Me.Controls.Add(Me.gbButtons)
        Me.Controls.Add(Me.gbHeader)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " Códigos Postais"
        Me.gbHeader.ResumeLayout(False)
        Me.gbHeader.PerformLayout()
        Me.gbButtons.ResumeLayout(False)
        Me.gbContent.ResumeLayout(False)
        Me.gbContent.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gbHeader As System.Windows.Forms.GroupBox
    Friend WithEvents LabCaption As System.Windows.Forms.Label
    Friend WithEvents gbButtons As System.Windows.Forms.GroupBox
    Friend WithEvents butKO As System.Windows.Forms.Button
    Friend WithEvents butOK As System.Windows.Forms.Button
    Friend WithEvents gbContent As System.Windows.Forms.GroupBox
    Friend WithEvents lstCodigosPostais As System.Windows.Forms.ListBox
    Friend WithEvents cmbConcelhos As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbDistritos As System.Windows.Forms.ComboBox
    Friend WithEvents txtFiltro As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ButFindCP As System.Windows.Forms.Button
    Friend WithEvents LabCtr As System.Windows.Forms.Label
    Friend WithEvents cmdHLP As System.Windows.Forms.Button
End Class
