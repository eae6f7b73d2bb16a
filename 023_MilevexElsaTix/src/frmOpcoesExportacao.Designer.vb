<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOpcoesExportacao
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOpcoesExportacao))
        Me.ckbCalcTxJustica = New System.Windows.Forms.CheckBox
        Me.ckbValTxJustica = New System.Windows.Forms.CheckBox
        Me.ckbExcludCamposOpt = New System.Windows.Forms.CheckBox
        Me.gbMain = New System.Windows.Forms.GroupBox
        Me.gbTemplate = New System.Windows.Forms.GroupBox
        Me.ButDeleteTemplate = New System.Windows.Forms.Button
        Me.ButSaveTemplate = New System.Windows.Forms.Button
        Me.ButReadTemplate = New System.Windows.Forms.Button
        Me.cmbListTemplates = New System.Windows.Forms.ComboBox
        Me.gbInfo = New System.Windows.Forms.GroupBox
        Me.ButShowTxJustica = New System.Windows.Forms.Button
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.rbExcludeOptFieldsFull = New System.Windows.Forms.RadioButton
        Me.rbExcludeOptFieldsInvalidInfo = New System.Windows.Forms.RadioButton
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.rbCalcTxJustTodas = New System.Windows.Forms.RadioButton
        Me.rbCalcTxJustValNFill = New System.Windows.Forms.RadioButton
        Me.gbFrmBut = New System.Windows.Forms.GroupBox
        Me.butKo = New System.Windows.Forms.Button
        Me.butOk = New System.Windows.Forms.Button
        Me.gbMain.SuspendLayout()
        Me.gbTemplate.SuspendLayout()
        Me.gbInfo.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.gbFrmBut.SuspendLayout()
        Me.SuspendLayout()
        '
        'ckbCalcTxJustica
        '
        Me.ckbCalcTxJustica.AutoSize = True
        Me.ckbCalcTxJustica.Checked = True
        Me.ckbCalcTxJustica.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckbCalcTxJustica.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ckbCalcTxJustica.Location = New System.Drawing.Point(6, 19)
        Me.ckbCalcTxJustica.Name = "ckbCalcTxJustica"
        Me.ckbCalcTxJustica.Size = New System.Drawing.Size(255, 17)
        Me.ckbCalcTxJustica.TabIndex = 4
        Me.ckbCalcTxJustica.Text = "Calcular Taxa de Justiça durante a exportação"
        Me.ckbCalcTxJustica.UseVisualStyleBackColor = True
        '
        'ckbValTxJustica
        '
        Me.ckbValTxJustica.AutoSize = True
        Me.ckbValTxJustica.Checked = True
        Me.ckbValTxJustica.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckbValTxJustica.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ckbValTxJustica.Location = New System.Drawing.Point(6, 89)
        Me.ckbValTxJustica.Name = "ckbValTxJustica"
        Me.ckbValTxJustica.Size = New System.Drawing.Size(146, 17)
        Me.ckbValTxJustica.TabIndex = 6
        Me.ckbValTxJustica.Text = "Validar a Taxa de Justiça"
        Me.ckbValTxJustica.UseVisualStyleBackColor = True
        '
        'ckbExcludCamposOpt
        '
        Me.ckbExcludCamposOpt.AutoSize = True
        Me.ckbExcludCamposOpt.Checked = True
        Me.ckbExcludCamposOpt.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckbExcludCamposOpt.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ckbExcludCamposOpt.Location = New System.Drawing.Point(6, 111)
        Me.ckbExcludCamposOpt.Name = "ckbExcludCamposOpt"
        Me.ckbExcludCamposOpt.Size = New System.Drawing.Size(467, 17)
        Me.ckbExcludCamposOpt.TabIndex = 7
        Me.ckbExcludCamposOpt.Text = "Excluir campos opcionais (Entidades : Requerente; Requerido; Mandatário; Solicitador)"
        Me.ckbExcludCamposOpt.UseVisualStyleBackColor = True
        '
        'gbMain
        '
        Me.gbMain.Controls.Add(Me.gbTemplate)
        Me.gbMain.Controls.Add(Me.gbInfo)
        Me.gbMain.Controls.Add(Me.gbFrmBut)
        Me.gbMain.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbMain.Location = New System.Drawing.Point(3, 3)
        Me.gbMain.Name = "gbMain"
        Me.gbMain.Size = New System.Drawing.Size(494, 279)
        Me.gbMain.TabIndex = 3
        Me.gbMain.TabStop = False
        '
        'gbTemplate
        '
        Me.gbTemplate.Controls.Add(Me.ButDeleteTemplate)
        Me.gbTemplate.Controls.Add(Me.ButSaveTemplate)
        Me.gbTemplate.Controls.Add(Me.ButReadTemplate)
        Me.gbTemplate.Controls.Add(Me.cmbListTemplates)
        Me.gbTemplate.Location = New System.Drawing.Point(6, 9)
        Me.gbTemplate.Name = "gbTemplate"
        Me.gbTemplate.Size = New System.Drawing.Size(482, 38)
        Me.gbTemplate.TabIndex = 8
        Me.gbTemplate.TabStop = False
        '
        'ButDeleteTemplate
        '
        Me.ButDeleteTemplate.Enabled = False
        Me.ButDeleteTemplate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButDeleteTemplate.Location = New System.Drawing.Point(423, 9)
        Me.ButDeleteTemplate.Name = "ButDeleteTemplate"
        Me.ButDeleteTemplate.Size = New System.Drawing.Size(50, 23)
        Me.ButDeleteTemplate.TabIndex = 3
        Me.ButDeleteTemplate.Text = "Apagar"
        Me.ButDeleteTemplate.UseVisualStyleBackColor = True
        '
        'ButSaveTemplate
        '
        Me.ButSaveTemplate.Enabled = False
        Me.ButSaveTemplate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButSaveTemplate.Location = New System.Drawing.Point(370, 9)
        Me.ButSaveTemplate.Name = "ButSaveTemplate"
        Me.ButSaveTemplate.Size = New System.Drawing.Size(50, 23)
        Me.ButSaveTemplate.TabIndex = 2
        Me.ButSaveTemplate.Text = "Gravar"
        Me.ButSaveTemplate.UseVisualStyleBackColor = True
        '
        'ButReadTemplate
        '
        Me.ButReadTemplate.Enabled = False
        Me.ButReadTemplate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButReadTemplate.Location = New System.Drawing.Point(319, 9)
        Me.ButReadTemplate.Name = "ButReadTemplate"
        Me.ButReadTemplate.Size = New System.Drawing.Size(50, 23)
        Me.ButReadTemplate.TabIndex = 1
        Me.ButReadTemplate.Text = "Ler"
        Me.ButReadTemplate.UseVisualStyleBackColor = True
        '
        'cmbListTemplates
        '
        Me.cmbListTemplates.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbListTemplates.FormattingEnabled = True
        Me.cmbListTemplates.Location = New System.Drawing.Point(6, 10)
        Me.cmbListTemplates.Name = "cmbListTemplates"
        Me.cmbListTemplates.Size = New System.Drawing.Size(307, 21)
        Me.cmbListTemplates.TabIndex = 0
        '
        'gbInfo
        '
        Me.gbInfo.Controls.Add(Me.ButShowTxJustica)
        Me.gbInfo.Controls.Add(Me.Panel2)
        Me.gbInfo.Controls.Add(Me.Panel1)
        Me.gbInfo.Controls.Add(Me.ckbCalcTxJustica)
        Me.gbInfo.Controls.Add(Me.ckbValTxJustica)
        Me.gbInfo.Controls.Add(Me.ckbExcludCamposOpt)
        Me.gbInfo.Location = New System.Drawing.Point(6, 46)
        Me.gbInfo.Name = "gbInfo"
        Me.gbInfo.Size = New System.Drawing.Size(482, 180)
        Me.gbInfo.TabIndex = 7
        Me.gbInfo.TabStop = False
        '
        'ButShowTxJustica
        '
        Me.ButShowTxJustica.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButShowTxJustica.Location = New System.Drawing.Point(270, 17)
        Me.ButShowTxJustica.Name = "ButShowTxJustica"
        Me.ButShowTxJustica.Size = New System.Drawing.Size(32, 21)
        Me.ButShowTxJustica.TabIndex = 9
        Me.ButShowTxJustica.Text = "..."
        Me.ButShowTxJustica.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.rbExcludeOptFieldsFull)
        Me.Panel2.Controls.Add(Me.rbExcludeOptFieldsInvalidInfo)
        Me.Panel2.Location = New System.Drawing.Point(24, 128)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(449, 46)
        Me.Panel2.TabIndex = 8
        '
        'rbExcludeOptFieldsFull
        '
        Me.rbExcludeOptFieldsFull.AutoSize = True
        Me.rbExcludeOptFieldsFull.Checked = True
        Me.rbExcludeOptFieldsFull.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rbExcludeOptFieldsFull.Location = New System.Drawing.Point(3, 6)
        Me.rbExcludeOptFieldsFull.Name = "rbExcludeOptFieldsFull"
        Me.rbExcludeOptFieldsFull.Size = New System.Drawing.Size(55, 17)
        Me.rbExcludeOptFieldsFull.TabIndex = 8
        Me.rbExcludeOptFieldsFull.TabStop = True
        Me.rbExcludeOptFieldsFull.Text = "Todos"
        Me.rbExcludeOptFieldsFull.UseVisualStyleBackColor = True
        '
        'rbExcludeOptFieldsInvalidInfo
        '
        Me.rbExcludeOptFieldsInvalidInfo.AutoSize = True
        Me.rbExcludeOptFieldsInvalidInfo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rbExcludeOptFieldsInvalidInfo.Location = New System.Drawing.Point(3, 26)
        Me.rbExcludeOptFieldsInvalidInfo.Name = "rbExcludeOptFieldsInvalidInfo"
        Me.rbExcludeOptFieldsInvalidInfo.Size = New System.Drawing.Size(151, 17)
        Me.rbExcludeOptFieldsInvalidInfo.TabIndex = 9
        Me.rbExcludeOptFieldsInvalidInfo.Text = "Com Informação Inválida"
        Me.rbExcludeOptFieldsInvalidInfo.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.rbCalcTxJustTodas)
        Me.Panel1.Controls.Add(Me.rbCalcTxJustValNFill)
        Me.Panel1.Location = New System.Drawing.Point(24, 42)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(449, 41)
        Me.Panel1.TabIndex = 7
        '
        'rbCalcTxJustTodas
        '
        Me.rbCalcTxJustTodas.AutoSize = True
        Me.rbCalcTxJustTodas.Checked = True
        Me.rbCalcTxJustTodas.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rbCalcTxJustTodas.Location = New System.Drawing.Point(3, 3)
        Me.rbCalcTxJustTodas.Name = "rbCalcTxJustTodas"
        Me.rbCalcTxJustTodas.Size = New System.Drawing.Size(54, 17)
        Me.rbCalcTxJustTodas.TabIndex = 5
        Me.rbCalcTxJustTodas.TabStop = True
        Me.rbCalcTxJustTodas.Text = "Todas"
        Me.rbCalcTxJustTodas.UseVisualStyleBackColor = True
        '
        'rbCalcTxJustValNFill
        '
        Me.rbCalcTxJustValNFill.AutoSize = True
        Me.rbCalcTxJustValNFill.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rbCalcTxJustValNFill.Location = New System.Drawing.Point(3, 23)
        Me.rbCalcTxJustValNFill.Name = "rbCalcTxJustValNFill"
        Me.rbCalcTxJustValNFill.Size = New System.Drawing.Size(175, 17)
        Me.rbCalcTxJustValNFill.TabIndex = 6
        Me.rbCalcTxJustValNFill.Text = "Para valores não preenchidos"
        Me.rbCalcTxJustValNFill.UseVisualStyleBackColor = True
        '
        'gbFrmBut
        '
        Me.gbFrmBut.Controls.Add(Me.butKo)
        Me.gbFrmBut.Controls.Add(Me.butOk)
        Me.gbFrmBut.Location = New System.Drawing.Point(6, 232)
        Me.gbFrmBut.Name = "gbFrmBut"
        Me.gbFrmBut.Size = New System.Drawing.Size(482, 39)
        Me.gbFrmBut.TabIndex = 6
        Me.gbFrmBut.TabStop = False
        '
        'butKo
        '
        Me.butKo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butKo.Location = New System.Drawing.Point(408, 11)
        Me.butKo.Name = "butKo"
        Me.butKo.Size = New System.Drawing.Size(65, 23)
        Me.butKo.TabIndex = 11
        Me.butKo.Text = "Cancelar"
        Me.butKo.UseVisualStyleBackColor = True
        '
        'butOk
        '
        Me.butOk.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butOk.Location = New System.Drawing.Point(333, 11)
        Me.butOk.Name = "butOk"
        Me.butOk.Size = New System.Drawing.Size(65, 23)
        Me.butOk.TabIndex = 10
        Me.butOk.Text = "OK"
        Me.butOk.UseVisualStyleBackColor = True
        '
        'frmOpcoesExportacao
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(500, 286)
        Me.Controls.Add(Me.gbMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmOpcoesExportacao"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " Opções de Exportação"
        Me.gbMain.ResumeLayout(False)
        Me.gbTemplate.ResumeLayout(False)
        Me.gbInfo.ResumeLayout(False)
        Me.gbInfo.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.gbFrmBut.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ckbCalcTxJustica As System.Windows.Forms.CheckBox
    Friend WithEvents ckbValTxJustica As System.Windows.Forms.CheckBox
    Friend WithEvents ckbExcludCamposOpt As System.Windows.Forms.CheckBox
    Friend WithEvents gbMain As System.Windows.Forms.GroupBox
    Friend WithEvents gbInfo As System.Windows.Forms.GroupBox
    Friend WithEvents gbFrmBut As System.Windows.Forms.GroupBox
    Friend WithEvents butKo As System.Windows.Forms.Button
    Friend WithEvents butOk As System.Windows.Forms.Button
    Friend WithEvents rbCalcTxJustValNFill As System.Windows.Forms.RadioButton
    Friend WithEvents rbCalcTxJustTodas As System.Windows.Forms.RadioButton
    Friend WithEvents rbExcludeOptFieldsInvalidInfo As System.Windows.Forms.RadioButton
    Friend WithEvents rbExcludeOptFieldsFull As System.Windows.Forms.RadioButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents gbTemplate As System.Windows.Forms.GroupBox
    Friend WithEvents ButReadTemplate As System.Windows.Forms.Button
    Friend WithEvents cmbListTemplates As System.Windows.Forms.ComboBox
    Friend WithEvents ButSaveTemplate As System.Windows.Forms.Button
    Friend WithEvents ButDeleteTemplate As System.Windows.Forms.Button
    Friend WithEvents ButShowTxJustica As System.Windows.Forms.Button
End Class
