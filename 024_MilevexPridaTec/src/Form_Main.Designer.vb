<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Main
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_Main))
        Me.gbMain = New System.Windows.Forms.GroupBox()
        Me.cmbSAFTVersion = New System.Windows.Forms.ComboBox()
        Me.cmbMesFiscalFim = New System.Windows.Forms.ComboBox()
        Me.ProgressBar2Memory = New System.Windows.Forms.ProgressBar()
        Me.cmbAnoFiscalFim = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.LabFileNameExt = New System.Windows.Forms.Label()
        Me.LabNomePref = New System.Windows.Forms.Label()
        Me.txtFileName = New System.Windows.Forms.TextBox()
        Me.ButSelectFolder = New System.Windows.Forms.Button()
        Me.txtExportPath = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.labSaveFile = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmbMesFiscal = New System.Windows.Forms.ComboBox()
        Me.cmbAnoFiscal = New System.Windows.Forms.ComboBox()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cmdHLP = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ButSair = New System.Windows.Forms.Button()
        Me.ButGoExportar = New System.Windows.Forms.Button()
        Me.gboxSaveFilePath = New System.Windows.Forms.GroupBox()
        Me.gbMain.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.gboxSaveFilePath.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbMain
        '
        Me.gbMain.BackColor = System.Drawing.Color.Transparent
        Me.gbMain.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.gbMain.Controls.Add(Me.cmbMesFiscalFim)
        Me.gbMain.Controls.Add(Me.gboxSaveFilePath)
        Me.gbMain.Controls.Add(Me.cmbAnoFiscalFim)
        Me.gbMain.Controls.Add(Me.Label8)
        Me.gbMain.Controls.Add(Me.cmbSAFTVersion)
        Me.gbMain.Controls.Add(Me.ProgressBar2Memory)
        Me.gbMain.Controls.Add(Me.Label7)
        Me.gbMain.Controls.Add(Me.LabFileNameExt)
        Me.gbMain.Controls.Add(Me.LabNomePref)
        Me.gbMain.Controls.Add(Me.txtFileName)
        Me.gbMain.Controls.Add(Me.Label4)
        Me.gbMain.Controls.Add(Me.Label2)
        Me.gbMain.Controls.Add(Me.cmbMesFiscal)
        Me.gbMain.Controls.Add(Me.cmbAnoFiscal)
        Me.gbMain.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.gbMain.Location = New System.Drawing.Point(6, 83)
        Me.gbMain.Name = "gbMain"
        Me.gbMain.Size = New System.Drawing.Size(437, 238)
        Me.gbMain.TabIndex = 4
        Me.gbMain.TabStop = False
        '
        'cmbSAFTVersion
        '
        Me.cmbSAFTVersion.BackColor = System.Drawing.Color.White
        Me.cmbSAFTVersion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSAFTVersion.Enabled = False
        Me.cmbSAFTVersion.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbSAFTVersion.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbSAFTVersion.FormattingEnabled = True
        Me.cmbSAFTVersion.Items.AddRange(New Object() {"1.03", "1.04"})
        Me.cmbSAFTVersion.Location = New System.Drawing.Point(9, 19)
        Me.cmbSAFTVersion.Name = "cmbSAFTVersion"
        Me.cmbSAFTVersion.Size = New System.Drawing.Size(113, 21)
        Me.cmbSAFTVersion.TabIndex = 19
        '
        'cmbMesFiscalFim
        '
        Me.cmbMesFiscalFim.BackColor = System.Drawing.Color.White
        Me.cmbMesFiscalFim.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMesFiscalFim.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbMesFiscalFim.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbMesFiscalFim.FormattingEnabled = True
        Me.cmbMesFiscalFim.Location = New System.Drawing.Point(292, 83)
        Me.cmbMesFiscalFim.Name = "cmbMesFiscalFim"
        Me.cmbMesFiscalFim.Size = New System.Drawing.Size(43, 21)
        Me.cmbMesFiscalFim.TabIndex = 16
        '
        'ProgressBar2Memory
        '
        Me.ProgressBar2Memory.Location = New System.Drawing.Point(9, 218)
        Me.ProgressBar2Memory.Maximum = 5
        Me.ProgressBar2Memory.Name = "ProgressBar2Memory"
        Me.ProgressBar2Memory.Size = New System.Drawing.Size(418, 10)
        Me.ProgressBar2Memory.Step = 1
        Me.ProgressBar2Memory.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar2Memory.TabIndex = 5
        '
        'cmbAnoFiscalFim
        '
        Me.cmbAnoFiscalFim.BackColor = System.Drawing.Color.White
        Me.cmbAnoFiscalFim.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAnoFiscalFim.Enabled = False
        Me.cmbAnoFiscalFim.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbAnoFiscalFim.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbAnoFiscalFim.FormattingEnabled = True
        Me.cmbAnoFiscalFim.Location = New System.Drawing.Point(221, 83)
        Me.cmbAnoFiscalFim.Name = "cmbAnoFiscalFim"
        Me.cmbAnoFiscalFim.Size = New System.Drawing.Size(65, 21)
        Me.cmbAnoFiscalFim.TabIndex = 15
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(178, 85)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(31, 13)
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "Fim :"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(168, 57)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(41, 13)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "Início :"
        '
        'LabFileNameExt
        '
        Me.LabFileNameExt.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabFileNameExt.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.LabFileNameExt.Location = New System.Drawing.Point(274, 179)
        Me.LabFileNameExt.Name = "LabFileNameExt"
        Me.LabFileNameExt.Size = New System.Drawing.Size(51, 20)
        Me.LabFileNameExt.TabIndex = 10
        Me.LabFileNameExt.Text = ".XML"
        '
        'LabNomePref
        '
        Me.LabNomePref.AutoSize = True
        Me.LabNomePref.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabNomePref.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.LabNomePref.Location = New System.Drawing.Point(6, 179)
        Me.LabNomePref.Name = "LabNomePref"
        Me.LabNomePref.Size = New System.Drawing.Size(96, 13)
        Me.LabNomePref.TabIndex = 9
        Me.LabNomePref.Text = "20110101092211_"
        '
        'txtFileName
        '
        Me.txtFileName.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFileName.Location = New System.Drawing.Point(119, 175)
        Me.txtFileName.Name = "txtFileName"
        Me.txtFileName.Size = New System.Drawing.Size(155, 21)
        Me.txtFileName.TabIndex = 8
        '
        'ButSelectFolder
        '
        Me.ButSelectFolder.BackColor = System.Drawing.Color.Transparent
        Me.ButSelectFolder.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButSelectFolder.Location = New System.Drawing.Point(392, 31)
        Me.ButSelectFolder.Name = "ButSelectFolder"
        Me.ButSelectFolder.Size = New System.Drawing.Size(27, 22)
        Me.ButSelectFolder.TabIndex = 6
        Me.ButSelectFolder.Text = "..."
        Me.ButSelectFolder.UseVisualStyleBackColor = False
        '
        'txtExportPath
        '
        Me.txtExportPath.BackColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(225, Byte), Integer))
        Me.txtExportPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtExportPath.Location = New System.Drawing.Point(6, 31)
        Me.txtExportPath.Name = "txtExportPath"
        Me.txtExportPath.ReadOnly = True
        Me.txtExportPath.Size = New System.Drawing.Size(382, 22)
        Me.txtExportPath.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(5, 156)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(158, 13)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Nome do Ficheiro a Guardar :"
        '
        'labSaveFile
        '
        Me.labSaveFile.AutoSize = True
        Me.labSaveFile.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labSaveFile.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.labSaveFile.Location = New System.Drawing.Point(3, 10)
        Me.labSaveFile.Name = "labSaveFile"
        Me.labSaveFile.Size = New System.Drawing.Size(117, 13)
        Me.labSaveFile.TabIndex = 3
        Me.labSaveFile.Text = "Guardar Ficheiro em :"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(6, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(160, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Período Fiscal da Exportação :"
        '
        'cmbMesFiscal
        '
        Me.cmbMesFiscal.BackColor = System.Drawing.Color.White
        Me.cmbMesFiscal.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMesFiscal.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbMesFiscal.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbMesFiscal.FormattingEnabled = True
        Me.cmbMesFiscal.Location = New System.Drawing.Point(292, 55)
        Me.cmbMesFiscal.Name = "cmbMesFiscal"
        Me.cmbMesFiscal.Size = New System.Drawing.Size(43, 21)
        Me.cmbMesFiscal.TabIndex = 1
        '
        'cmbAnoFiscal
        '
        Me.cmbAnoFiscal.BackColor = System.Drawing.Color.White
        Me.cmbAnoFiscal.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAnoFiscal.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbAnoFiscal.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbAnoFiscal.FormattingEnabled = True
        Me.cmbAnoFiscal.Location = New System.Drawing.Point(221, 55)
        Me.cmbAnoFiscal.Name = "cmbAnoFiscal"
        Me.cmbAnoFiscal.Size = New System.Drawing.Size(65, 21)
        Me.cmbAnoFiscal.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmdHLP)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(449, 42)
        Me.GroupBox1.TabIndex = 13
        Me.GroupBox1.TabStop = False
        '
        'cmdHLP
        '
        Me.cmdHLP.BackColor = System.Drawing.Color.Transparent
        Me.cmdHLP.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.cmdHLP.FlatAppearance.BorderSize = 0
        Me.cmdHLP.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdHLP.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHLP.Image = Global.Milevex.PridaTec.My.Resources.Resources.ajuda16x16
        Me.cmdHLP.Location = New System.Drawing.Point(422, 12)
        Me.cmdHLP.Name = "cmdHLP"
        Me.cmdHLP.Size = New System.Drawing.Size(18, 20)
        Me.cmdHLP.TabIndex = 13
        Me.cmdHLP.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(46, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(179, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(5, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(395, 20)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "SAF-T PT (Standard Audit File for Tax Purposes - Versão Portuguesa)"
        '
        'ButSair
        '
        Me.ButSair.BackColor = System.Drawing.Color.Transparent
        Me.ButSair.BackgroundImage = Global.Milevex.PridaTec.My.Resources.Resources.cancelar_28x28
        Me.ButSair.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ButSair.FlatAppearance.BorderSize = 0
        Me.ButSair.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButSair.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButSair.Location = New System.Drawing.Point(410, 48)
        Me.ButSair.Name = "ButSair"
        Me.ButSair.Size = New System.Drawing.Size(33, 33)
        Me.ButSair.TabIndex = 12
        Me.ButSair.UseVisualStyleBackColor = False
        '
        'ButGoExportar
        '
        Me.ButGoExportar.BackColor = System.Drawing.Color.Transparent
        Me.ButGoExportar.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ButGoExportar.FlatAppearance.BorderSize = 0
        Me.ButGoExportar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButGoExportar.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButGoExportar.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ButGoExportar.Image = Global.Milevex.PridaTec.My.Resources.Resources.Copy_of_export
        Me.ButGoExportar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ButGoExportar.Location = New System.Drawing.Point(6, 48)
        Me.ButGoExportar.Name = "ButGoExportar"
        Me.ButGoExportar.Size = New System.Drawing.Size(93, 33)
        Me.ButGoExportar.TabIndex = 11
        Me.ButGoExportar.Text = "Exportar"
        Me.ButGoExportar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ButGoExportar.UseVisualStyleBackColor = False
        '
        'gboxSaveFilePath
        '
        Me.gboxSaveFilePath.Controls.Add(Me.labSaveFile)
        Me.gboxSaveFilePath.Controls.Add(Me.txtExportPath)
        Me.gboxSaveFilePath.Controls.Add(Me.ButSelectFolder)
        Me.gboxSaveFilePath.Location = New System.Drawing.Point(8, 103)
        Me.gboxSaveFilePath.Name = "gboxSaveFilePath"
        Me.gboxSaveFilePath.Size = New System.Drawing.Size(421, 66)
        Me.gboxSaveFilePath.TabIndex = 20
        Me.gboxSaveFilePath.TabStop = False
        '
        'Form_Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(449, 326)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ButSair)
        Me.Controls.Add(Me.ButGoExportar)
        Me.Controls.Add(Me.gbMain)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form_Main"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " SAF-T PT - Utilitário de Exportação"
        Me.gbMain.ResumeLayout(False)
        Me.gbMain.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.gboxSaveFilePath.ResumeLayout(False)
        Me.gboxSaveFilePath.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gbMain As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbMesFiscal As System.Windows.Forms.ComboBox
    Friend WithEvents cmbAnoFiscal As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents labSaveFile As System.Windows.Forms.Label
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents txtExportPath As System.Windows.Forms.TextBox
    Friend WithEvents txtFileName As System.Windows.Forms.TextBox
    Friend WithEvents ButSelectFolder As System.Windows.Forms.Button
    Friend WithEvents LabFileNameExt As System.Windows.Forms.Label
    Friend WithEvents LabNomePref As System.Windows.Forms.Label
    Friend WithEvents ButGoExportar As System.Windows.Forms.Button
    Friend WithEvents ButSair As System.Windows.Forms.Button
    Friend WithEvents ProgressBar2Memory As System.Windows.Forms.ProgressBar
    Friend WithEvents cmbMesFiscalFim As System.Windows.Forms.ComboBox
    Friend WithEvents cmbAnoFiscalFim As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbSAFTVersion As System.Windows.Forms.ComboBox
    Friend WithEvents cmdHLP As System.Windows.Forms.Button
    Friend WithEvents gboxSaveFilePath As System.Windows.Forms.GroupBox
End Class
