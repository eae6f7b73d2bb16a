<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_MainS2X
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_MainS2X))
        Me.LabProgress = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ProgressBar2XML = New System.Windows.Forms.ProgressBar()
        Me.SuspendLayout()
        '
        'LabProgress
        '
        Me.LabProgress.BackColor = System.Drawing.Color.Transparent
        Me.LabProgress.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabProgress.Location = New System.Drawing.Point(12, 9)
        Me.LabProgress.Name = "LabProgress"
        Me.LabProgress.Size = New System.Drawing.Size(410, 13)
        Me.LabProgress.TabIndex = 0
        Me.LabProgress.Text = "A Gerar Ficheiro XML"
        Me.LabProgress.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 33)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(410, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "SAF-T PT (Standard Audit File for Tax Purposes) - Versão Portuguesa"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ProgressBar2XML
        '
        Me.ProgressBar2XML.Location = New System.Drawing.Point(12, 62)
        Me.ProgressBar2XML.Name = "ProgressBar2XML"
        Me.ProgressBar2XML.Size = New System.Drawing.Size(410, 10)
        Me.ProgressBar2XML.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar2XML.TabIndex = 2
        '
        'Form_MainS2X
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(434, 84)
        Me.Controls.Add(Me.ProgressBar2XML)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LabProgress)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form_MainS2X"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " SAF-T PT - Utilitário de Exportação"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LabProgress As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ProgressBar2XML As System.Windows.Forms.ProgressBar
End Class
