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
        Me.gbMain = New System.Windows.Forms.GroupBox
        Me.gbLog = New System.Windows.Forms.GroupBox
        Me.txtLog = New System.Windows.Forms.TextBox
        Me.MenuStripMain = New System.Windows.Forms.MenuStrip
        Me.SairToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CopiarMenssagemToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.gbMain.SuspendLayout()
        Me.gbLog.SuspendLayout()
        Me.MenuStripMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbMain
        '
        Me.gbMain.Controls.Add(Me.gbLog)
        Me.gbMain.Location = New System.Drawing.Point(2, 27)
        Me.gbMain.Name = "gbMain"
        Me.gbMain.Size = New System.Drawing.Size(504, 286)
        Me.gbMain.TabIndex = 0
        Me.gbMain.TabStop = False
        '
        'gbLog
        '
        Me.gbLog.Controls.Add(Me.txtLog)
        Me.gbLog.Location = New System.Drawing.Point(6, 10)
        Me.gbLog.Name = "gbLog"
        Me.gbLog.Size = New System.Drawing.Size(492, 270)
        Me.gbLog.TabIndex = 1
        Me.gbLog.TabStop = False
        '
        'txtLog
        '
        Me.txtLog.Location = New System.Drawing.Point(5, 11)
        Me.txtLog.Multiline = True
        Me.txtLog.Name = "txtLog"
        Me.txtLog.ReadOnly = True
        Me.txtLog.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtLog.Size = New System.Drawing.Size(481, 253)
        Me.txtLog.TabIndex = 0
        '
        'MenuStripMain
        '
        Me.MenuStripMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SairToolStripMenuItem, Me.CopiarMenssagemToolStripMenuItem})
        Me.MenuStripMain.Location = New System.Drawing.Point(0, 0)
        Me.MenuStripMain.Name = "MenuStripMain"
        Me.MenuStripMain.Size = New System.Drawing.Size(507, 24)
        Me.MenuStripMain.TabIndex = 1
        Me.MenuStripMain.Text = "MenuStrip1"
        '
        'SairToolStripMenuItem
        '
        Me.SairToolStripMenuItem.Name = "SairToolStripMenuItem"
        Me.SairToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.SairToolStripMenuItem.Text = "Sair"
        Me.SairToolStripMenuItem.TextDirection = System.Windows.Forms.ToolStripTextDirection.Horizontal
        '
        'CopiarMenssagemToolStripMenuItem
        '
        Me.CopiarMenssagemToolStripMenuItem.Name = "CopiarMenssagemToolStripMenuItem"
        Me.CopiarMenssagemToolStripMenuItem.Size = New System.Drawing.Size(109, 20)
        Me.CopiarMenssagemToolStripMenuItem.Text = "Copiar Menssagem"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(227, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(507, 314)
        Me.Controls.Add(Me.gbMain)
        Me.Controls.Add(Me.MenuStripMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStripMain
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Log Info"
        Me.gbMain.ResumeLayout(False)
        Me.gbLog.ResumeLayout(False)
        Me.gbLog.PerformLayout()
        Me.MenuStripMain.ResumeLayout(False)
        Me.MenuStripMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents gbMain As System.Windows.Forms.GroupBox
    Friend WithEvents gbLog As System.Windows.Forms.GroupBox
    Friend WithEvents txtLog As System.Windows.Forms.TextBox
    Friend WithEvents MenuStripMain As System.Windows.Forms.MenuStrip
    Friend WithEvents SairToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopiarMenssagemToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
