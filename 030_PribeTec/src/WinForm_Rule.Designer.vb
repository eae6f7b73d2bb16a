<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WinForm_Rule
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WinForm_Rule))
        Me.chkRegras_01 = New System.Windows.Forms.CheckBox
        Me.cmdGoRegraCheck = New System.Windows.Forms.Button
        Me.cmdApagarRegra = New System.Windows.Forms.Button
        Me.cmbRegras = New System.Windows.Forms.ComboBox
        Me.lblcontrol = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmdCriaRule = New System.Windows.Forms.Button
        Me.cmdCancelar = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdCheckRegra = New System.Windows.Forms.Button
        Me.lblWho = New System.Windows.Forms.Label
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.chkRegras_02 = New System.Windows.Forms.CheckBox
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.chkDataIntervalo = New System.Windows.Forms.CheckBox
        Me.chkDataTudo = New System.Windows.Forms.CheckBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.data1 = New System.Windows.Forms.DateTimePicker
        Me.data2 = New System.Windows.Forms.DateTimePicker
        Me.rtbDetalhe = New System.Windows.Forms.RichTextBox
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.chkRegras_04 = New System.Windows.Forms.CheckBox
        Me.chkRegras_03 = New System.Windows.Forms.CheckBox
        Me.cmdRegraDef = New System.Windows.Forms.Button
        Me.chkRegras_05 = New System.Windows.Forms.CheckBox
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkRegras_01
        '
        Me.chkRegras_01.BackColor = System.Drawing.Color.Transparent
        Me.chkRegras_01.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkRegras_01.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRegras_01.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkRegras_01.Location = New System.Drawing.Point(6, 72)
        Me.chkRegras_01.Margin = New System.Windows.Forms.Padding(4)
        Me.chkRegras_01.Name = "chkRegras_01"
        Me.chkRegras_01.Size = New System.Drawing.Size(285, 21)
        Me.chkRegras_01.TabIndex = 5
        Me.chkRegras_01.Text = "01. Aplicar Regras na chegada de emails"
        Me.chkRegras_01.UseVisualStyleBackColor = False
        '
        'cmdGoRegraCheck
        '
        Me.cmdGoRegraCheck.BackColor = System.Drawing.Color.Transparent
        Me.cmdGoRegraCheck.FlatAppearance.BorderSize = 0
        Me.cmdGoRegraCheck.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdGoRegraCheck.Image = CType(resources.GetObject("cmdGoRegraCheck.Image"), System.Drawing.Image)
        Me.cmdGoRegraCheck.Location = New System.Drawing.Point(588, 11)
        Me.cmdGoRegraCheck.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdGoRegraCheck.Name = "cmdGoRegraCheck"
        Me.cmdGoRegraCheck.Size = New System.Drawing.Size(38, 38)
        Me.cmdGoRegraCheck.TabIndex = 91
        Me.ToolTip1.SetToolTip(Me.cmdGoRegraCheck, "Aplicar Regra")
        Me.cmdGoRegraCheck.UseVisualStyleBackColor = False
        '
        'cmdApagarRegra
        '
        Me.cmdApagarRegra.BackColor = System.Drawing.Color.Transparent
        Me.cmdApagarRegra.BackgroundImage = My.Resources.Resources.Apagar
        Me.cmdApagarRegra.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.cmdApagarRegra.FlatAppearance.BorderSize = 0
        Me.cmdApagarRegra.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdApagarRegra.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdApagarRegra.Location = New System.Drawing.Point(632, 11)
        Me.cmdApagarRegra.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdApagarRegra.Name = "cmdApagarRegra"
        Me.cmdApagarRegra.Size = New System.Drawing.Size(38, 38)
        Me.cmdApagarRegra.TabIndex = 90
        Me.cmdApagarRegra.Tag = ""
        Me.ToolTip1.SetToolTip(Me.cmdApagarRegra, "Apagar Regra")
        Me.cmdApagarRegra.UseVisualStyleBackColor = False
        '
        'cmbRegras
        '
        Me.cmbRegras.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmbRegras.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbRegras.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmbRegras.FormattingEnabled = True
        Me.cmbRegras.Location = New System.Drawing.Point(8, 19)
        Me.cmbRegras.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbRegras.Name = "cmbRegras"
        Me.cmbRegras.Size = New System.Drawing.Size(469, 27)
        Me.cmbRegras.TabIndex = 0
        '
        'lblcontrol
        '
        Me.lblcontrol.AutoSize = True
        Me.lblcontrol.BackColor = System.Drawing.Color.Transparent
        Me.lblcontrol.Enabled = False
        Me.lblcontrol.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblcontrol.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblcontrol.Location = New System.Drawing.Point(14, 530)
        Me.lblcontrol.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblcontrol.Name = "lblcontrol"
        Me.lblcontrol.Size = New System.Drawing.Size(18, 19)
        Me.lblcontrol.TabIndex = 92
        Me.lblcontrol.Text = "..."
        Me.lblcontrol.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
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
        Me.Label1.Size = New System.Drawing.Size(76, 28)
        Me.Label1.TabIndex = 31
        Me.Label1.Text = "Regras"
        '
        'cmdCriaRule
        '
        Me.cmdCriaRule.BackColor = System.Drawing.Color.Transparent
        Me.cmdCriaRule.BackgroundImage = My.Resources.Resources.novo_28x28
        Me.cmdCriaRule.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.cmdCriaRule.FlatAppearance.BorderSize = 0
        Me.cmdCriaRule.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCriaRule.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdCriaRule.Location = New System.Drawing.Point(614, 32)
        Me.cmdCriaRule.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdCriaRule.Name = "cmdCriaRule"
        Me.cmdCriaRule.Size = New System.Drawing.Size(38, 38)
        Me.cmdCriaRule.TabIndex = 89
        Me.cmdCriaRule.Tag = ""
        Me.ToolTip1.SetToolTip(Me.cmdCriaRule, "Criar Regra")
        Me.cmdCriaRule.UseVisualStyleBackColor = False
        '
        'cmdCancelar
        '
        Me.cmdCancelar.FlatAppearance.BorderSize = 0
        Me.cmdCancelar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCancelar.Image = CType(resources.GetObject("cmdCancelar.Image"), System.Drawing.Image)
        Me.cmdCancelar.Location = New System.Drawing.Point(654, 31)
        Me.cmdCancelar.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdCancelar.Name = "cmdCancelar"
        Me.cmdCancelar.Size = New System.Drawing.Size(38, 38)
        Me.cmdCancelar.TabIndex = 10
        Me.ToolTip1.SetToolTip(Me.cmdCancelar, "Cancelar")
        Me.cmdCancelar.UseVisualStyleBackColor = True
        '
        'cmdCheckRegra
        '
        Me.cmdCheckRegra.BackColor = System.Drawing.Color.Transparent
        Me.cmdCheckRegra.FlatAppearance.BorderSize = 0
        Me.cmdCheckRegra.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCheckRegra.Image = CType(resources.GetObject("cmdCheckRegra.Image"), System.Drawing.Image)
        Me.cmdCheckRegra.Location = New System.Drawing.Point(542, 11)
        Me.cmdCheckRegra.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdCheckRegra.Name = "cmdCheckRegra"
        Me.cmdCheckRegra.Size = New System.Drawing.Size(38, 38)
        Me.cmdCheckRegra.TabIndex = 92
        Me.ToolTip1.SetToolTip(Me.cmdCheckRegra, "Consultar/Editar Regra")
        Me.cmdCheckRegra.UseVisualStyleBackColor = False
        '
        'lblWho
        '
        Me.lblWho.AutoSize = True
        Me.lblWho.BackColor = System.Drawing.Color.Transparent
        Me.lblWho.Enabled = False
        Me.lblWho.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblWho.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblWho.Location = New System.Drawing.Point(9, 560)
        Me.lblWho.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblWho.Name = "lblWho"
        Me.lblWho.Size = New System.Drawing.Size(52, 19)
        Me.lblWho.TabIndex = 91
        Me.lblWho.Text = "lblWho"
        Me.lblWho.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 120000
        '
        'chkRegras_02
        '
        Me.chkRegras_02.BackColor = System.Drawing.Color.Transparent
        Me.chkRegras_02.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkRegras_02.Location = New System.Drawing.Point(6, 101)
        Me.chkRegras_02.Margin = New System.Windows.Forms.Padding(4)
        Me.chkRegras_02.Name = "chkRegras_02"
        Me.chkRegras_02.Size = New System.Drawing.Size(352, 21)
        Me.chkRegras_02.TabIndex = 93
        Me.chkRegras_02.Text = "02. Verificar Regras, quando o Utilizador faz login"
        Me.chkRegras_02.UseVisualStyleBackColor = False
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(12, 76)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(4)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(684, 450)
        Me.TabControl1.TabIndex = 94
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.TabPage1.Controls.Add(Me.chkDataIntervalo)
        Me.TabPage1.Controls.Add(Me.chkDataTudo)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.data1)
        Me.TabPage1.Controls.Add(Me.data2)
        Me.TabPage1.Controls.Add(Me.cmdCheckRegra)
        Me.TabPage1.Controls.Add(Me.rtbDetalhe)
        Me.TabPage1.Controls.Add(Me.cmdApagarRegra)
        Me.TabPage1.Controls.Add(Me.cmdGoRegraCheck)
        Me.TabPage1.Controls.Add(Me.cmbRegras)
        Me.TabPage1.Location = New System.Drawing.Point(4, 28)
        Me.TabPage1.Margin = New System.Windows.Forms.Padding(4)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(4)
        Me.TabPage1.Size = New System.Drawing.Size(676, 418)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Regras"
        '
        'chkDataIntervalo
        '
        Me.chkDataIntervalo.AutoSize = True
        Me.chkDataIntervalo.Checked = True
        Me.chkDataIntervalo.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDataIntervalo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkDataIntervalo.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDataIntervalo.Location = New System.Drawing.Point(76, 62)
        Me.chkDataIntervalo.Margin = New System.Windows.Forms.Padding(4)
        Me.chkDataIntervalo.Name = "chkDataIntervalo"
        Me.chkDataIntervalo.Size = New System.Drawing.Size(209, 23)
        Me.chkDataIntervalo.TabIndex = 98
        Me.chkDataIntervalo.Text = "Por Intervalo de Data, entre ..."
        Me.chkDataIntervalo.UseVisualStyleBackColor = True
        '
        'chkDataTudo
        '
        Me.chkDataTudo.AutoSize = True
        Me.chkDataTudo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkDataTudo.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDataTudo.Location = New System.Drawing.Point(8, 62)
        Me.chkDataTudo.Margin = New System.Windows.Forms.Padding(4)
        Me.chkDataTudo.Name = "chkDataTudo"
        Me.chkDataTudo.Size = New System.Drawing.Size(58, 23)
        Me.chkDataTudo.TabIndex = 97
        Me.chkDataTudo.Text = "Tudo"
        Me.chkDataTudo.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(426, 62)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(16, 19)
        Me.Label3.TabIndex = 96
        Me.Label3.Text = "e"
        '
        'data1
        '
        Me.data1.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.data1.Location = New System.Drawing.Point(304, 59)
        Me.data1.Margin = New System.Windows.Forms.Padding(4)
        Me.data1.Name = "data1"
        Me.data1.Size = New System.Drawing.Size(114, 26)
        Me.data1.TabIndex = 93
        '
        'data2
        '
        Me.data2.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.data2.Location = New System.Drawing.Point(450, 59)
        Me.data2.Margin = New System.Windows.Forms.Padding(4)
        Me.data2.Name = "data2"
        Me.data2.Size = New System.Drawing.Size(114, 26)
        Me.data2.TabIndex = 94
        '
        'rtbDetalhe
        '
        Me.rtbDetalhe.AutoWordSelection = True
        Me.rtbDetalhe.BackColor = System.Drawing.Color.White
        Me.rtbDetalhe.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.rtbDetalhe.BulletIndent = 1
        Me.rtbDetalhe.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbDetalhe.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.rtbDetalhe.Location = New System.Drawing.Point(8, 91)
        Me.rtbDetalhe.Margin = New System.Windows.Forms.Padding(4)
        Me.rtbDetalhe.Name = "rtbDetalhe"
        Me.rtbDetalhe.RightMargin = 900
        Me.rtbDetalhe.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.rtbDetalhe.Size = New System.Drawing.Size(658, 318)
        Me.rtbDetalhe.TabIndex = 3
        Me.rtbDetalhe.Text = ""
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.TabPage2.Controls.Add(Me.chkRegras_05)
        Me.TabPage2.Controls.Add(Me.chkRegras_04)
        Me.TabPage2.Controls.Add(Me.chkRegras_03)
        Me.TabPage2.Controls.Add(Me.cmdRegraDef)
        Me.TabPage2.Controls.Add(Me.chkRegras_01)
        Me.TabPage2.Controls.Add(Me.chkRegras_02)
        Me.TabPage2.Location = New System.Drawing.Point(4, 28)
        Me.TabPage2.Margin = New System.Windows.Forms.Padding(4)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(4)
        Me.TabPage2.Size = New System.Drawing.Size(676, 418)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Definições"
        '
        'chkRegras_04
        '
        Me.chkRegras_04.BackColor = System.Drawing.Color.Transparent
        Me.chkRegras_04.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkRegras_04.Location = New System.Drawing.Point(6, 159)
        Me.chkRegras_04.Margin = New System.Windows.Forms.Padding(4)
        Me.chkRegras_04.Name = "chkRegras_04"
        Me.chkRegras_04.Size = New System.Drawing.Size(628, 24)
        Me.chkRegras_04.TabIndex = 96
        Me.chkRegras_04.Text = "04. Na classificação do email com criação de diligência, esta fica como não execu" & _
            "tada"
        Me.chkRegras_04.UseVisualStyleBackColor = False
        '
        'chkRegras_03
        '
        Me.chkRegras_03.BackColor = System.Drawing.Color.Transparent
        Me.chkRegras_03.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkRegras_03.Location = New System.Drawing.Point(6, 130)
        Me.chkRegras_03.Margin = New System.Windows.Forms.Padding(4)
        Me.chkRegras_03.Name = "chkRegras_03"
        Me.chkRegras_03.Size = New System.Drawing.Size(561, 21)
        Me.chkRegras_03.TabIndex = 95
        Me.chkRegras_03.Text = "03. Na aplicação da regras com criação de diligência, esta fica com a data do ema" & _
            "il "
        Me.chkRegras_03.UseVisualStyleBackColor = False
        '
        'cmdRegraDef
        '
        Me.cmdRegraDef.BackColor = System.Drawing.Color.Transparent
        Me.cmdRegraDef.BackgroundImage = My.Resources.Resources.salvar_28x28
        Me.cmdRegraDef.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.cmdRegraDef.FlatAppearance.BorderSize = 0
        Me.cmdRegraDef.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdRegraDef.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdRegraDef.Location = New System.Drawing.Point(629, 16)
        Me.cmdRegraDef.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdRegraDef.Name = "cmdRegraDef"
        Me.cmdRegraDef.Size = New System.Drawing.Size(38, 38)
        Me.cmdRegraDef.TabIndex = 94
        Me.cmdRegraDef.UseVisualStyleBackColor = False
        '
        'chkRegras_05
        '
        Me.chkRegras_05.BackColor = System.Drawing.Color.Transparent
        Me.chkRegras_05.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkRegras_05.Location = New System.Drawing.Point(6, 191)
        Me.chkRegras_05.Margin = New System.Windows.Forms.Padding(4)
        Me.chkRegras_05.Name = "chkRegras_05"
        Me.chkRegras_05.Size = New System.Drawing.Size(628, 24)
        Me.chkRegras_05.TabIndex = 97
        Me.chkRegras_05.Text = "05. Na classificação manual do email incluir Histórico no critério de pesquisa"
        Me.chkRegras_05.UseVisualStyleBackColor = False
        '
        'WinForm_Rule
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(120.0!, 120.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(702, 586)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.lblcontrol)
        Me.Controls.Add(Me.lblWho)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdCriaRule)
        Me.Controls.Add(Me.cmdCancelar)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "WinForm_Rule"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkRegras_01 As System.Windows.Forms.CheckBox
    Friend WithEvents cmbRegras As System.Windows.Forms.ComboBox
    Friend WithEvents cmdCancelar As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdCriaRule As System.Windows.Forms.Button
    Friend WithEvents cmdApagarRegra As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents cmdGoRegraCheck As System.Windows.Forms.Button
    Friend WithEvents lblWho As System.Windows.Forms.Label
    Friend WithEvents lblcontrol As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents chkRegras_02 As System.Windows.Forms.CheckBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents rtbDetalhe As System.Windows.Forms.RichTextBox
    Friend WithEvents cmdRegraDef As System.Windows.Forms.Button
    Friend WithEvents chkRegras_03 As System.Windows.Forms.CheckBox
    Friend WithEvents cmdCheckRegra As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents data1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents data2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents chkDataIntervalo As System.Windows.Forms.CheckBox
    Friend WithEvents chkDataTudo As System.Windows.Forms.CheckBox
    Friend WithEvents chkRegras_04 As System.Windows.Forms.CheckBox
    Friend WithEvents chkRegras_05 As System.Windows.Forms.CheckBox
End Class
