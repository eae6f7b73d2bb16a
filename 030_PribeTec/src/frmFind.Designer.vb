<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFind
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
        Me.StatusStripGeral = New System.Windows.Forms.StatusStrip
        Me.ProcessingInfo = New System.Windows.Forms.ToolStripStatusLabel
        Me.PanelHeader = New System.Windows.Forms.Panel
        Me.LabelHeader = New System.Windows.Forms.Label
        Me.FindMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PanelEdit = New System.Windows.Forms.Panel
        Me.ListData = New System.Windows.Forms.ListBox
        Me.FindtxtMenuItem = New System.Windows.Forms.ToolStripTextBox
        Me.ToolStripMenuItemKO = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuStripMain = New System.Windows.Forms.MenuStrip
        Me.ToolStripMenuItemOK = New System.Windows.Forms.ToolStripMenuItem
        Me.StatusStripGeral.SuspendLayout()
        Me.PanelHeader.SuspendLayout()
        Me.PanelEdit.SuspendLayout()
        Me.MenuStripMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusStripGeral
        '
        Me.StatusStripGeral.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.StatusStripGeral.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ProcessingInfo})
        Me.StatusStripGeral.Location = New System.Drawing.Point(0, 490)
        Me.StatusStripGeral.Name = "StatusStripGeral"
        Me.StatusStripGeral.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.StatusStripGeral.Size = New System.Drawing.Size(575, 26)
        Me.StatusStripGeral.TabIndex = 25
        Me.StatusStripGeral.Text = "StatusStrip1"
        '
        'ProcessingInfo
        '
        Me.ProcessingInfo.Name = "ProcessingInfo"
        Me.ProcessingInfo.Size = New System.Drawing.Size(18, 20)
        Me.ProcessingInfo.Text = "..."
        '
        'PanelHeader
        '
        Me.PanelHeader.BackColor = System.Drawing.Color.White
        Me.PanelHeader.Controls.Add(Me.LabelHeader)
        Me.PanelHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelHeader.Location = New System.Drawing.Point(0, 0)
        Me.PanelHeader.Name = "PanelHeader"
        Me.PanelHeader.Size = New System.Drawing.Size(575, 32)
        Me.PanelHeader.TabIndex = 23
        '
        'LabelHeader
        '
        Me.LabelHeader.AutoSize = True
        Me.LabelHeader.BackColor = System.Drawing.Color.White
        Me.LabelHeader.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelHeader.ForeColor = System.Drawing.Color.FromArgb(CType(CType(46, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(179, Byte), Integer))
        Me.LabelHeader.Location = New System.Drawing.Point(12, 8)
        Me.LabelHeader.Name = "LabelHeader"
        Me.LabelHeader.Size = New System.Drawing.Size(290, 20)
        Me.LabelHeader.TabIndex = 0
        Me.LabelHeader.Text = "Titulo do que se está a pesquisar"
        '
        'FindMenuItem
        '
        Me.FindMenuItem.Image = My.Resources.Resources.Encontrar
        Me.FindMenuItem.Name = "FindMenuItem"
        Me.FindMenuItem.Size = New System.Drawing.Size(34, 26)
        '
        'PanelEdit
        '
        Me.PanelEdit.Controls.Add(Me.ListData)
        Me.PanelEdit.Location = New System.Drawing.Point(0, 70)
        Me.PanelEdit.Name = "PanelEdit"
        Me.PanelEdit.Size = New System.Drawing.Size(575, 421)
        Me.PanelEdit.TabIndex = 26
        '
        'ListData
        '
        Me.ListData.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ListData.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ListData.FormattingEnabled = True
        Me.ListData.ItemHeight = 19
        Me.ListData.Location = New System.Drawing.Point(0, 0)
        Me.ListData.Name = "ListData"
        Me.ListData.Size = New System.Drawing.Size(575, 399)
        Me.ListData.TabIndex = 0
        '
        'FindtxtMenuItem
        '
        Me.FindtxtMenuItem.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FindtxtMenuItem.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.FindtxtMenuItem.Name = "FindtxtMenuItem"
        Me.FindtxtMenuItem.Size = New System.Drawing.Size(400, 26)
        '
        'ToolStripMenuItemKO
        '
        Me.ToolStripMenuItemKO.Image = My.Resources.Resources.cancelar
        Me.ToolStripMenuItemKO.Name = "ToolStripMenuItemKO"
        Me.ToolStripMenuItemKO.Size = New System.Drawing.Size(100, 26)
        Me.ToolStripMenuItemKO.Text = "&Cancelar"
        '
        'MenuStripMain
        '
        Me.MenuStripMain.BackColor = System.Drawing.SystemColors.Control
        Me.MenuStripMain.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStripMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemOK, Me.ToolStripMenuItemKO, Me.FindtxtMenuItem, Me.FindMenuItem})
        Me.MenuStripMain.Location = New System.Drawing.Point(0, 32)
        Me.MenuStripMain.Name = "MenuStripMain"
        Me.MenuStripMain.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.MenuStripMain.Size = New System.Drawing.Size(575, 30)
        Me.MenuStripMain.TabIndex = 24
        Me.MenuStripMain.TabStop = True
        Me.MenuStripMain.Text = "MenuStrip1"
        '
        'ToolStripMenuItemOK
        '
        Me.ToolStripMenuItemOK.Image = My.Resources.Resources.Accao_OK
        Me.ToolStripMenuItemOK.Name = "ToolStripMenuItemOK"
        Me.ToolStripMenuItemOK.Size = New System.Drawing.Size(63, 26)
        Me.ToolStripMenuItemOK.Text = "&OK"
        '
        'frmFind
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(575, 516)
        Me.Controls.Add(Me.StatusStripGeral)
        Me.Controls.Add(Me.PanelEdit)
        Me.Controls.Add(Me.MenuStripMain)
        Me.Controls.Add(Me.PanelHeader)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmFind"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.StatusStripGeral.ResumeLayout(False)
        Me.StatusStripGeral.PerformLayout()
        Me.PanelHeader.ResumeLayout(False)
        Me.PanelHeader.PerformLayout()
        Me.PanelEdit.ResumeLayout(False)
        Me.MenuStripMain.ResumeLayout(False)
        Me.MenuStripMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents StatusStripGeral As System.Windows.Forms.StatusStrip
    Friend WithEvents ProcessingInfo As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents PanelHeader As System.Windows.Forms.Panel
    Friend WithEvents LabelHeader As System.Windows.Forms.Label
    Friend WithEvents FindMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PanelEdit As System.Windows.Forms.Panel
    Friend WithEvents ListData As System.Windows.Forms.ListBox
    Friend WithEvents FindtxtMenuItem As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripMenuItemKO As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStripMain As System.Windows.Forms.MenuStrip
    Friend WithEvents ToolStripMenuItemOK As System.Windows.Forms.ToolStripMenuItem
End Class
