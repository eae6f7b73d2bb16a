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
        Me.PanelHeader = New System.Windows.Forms.Panel()
        Me.LabelHeader = New System.Windows.Forms.Label()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ToolStripMenuItemOK = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemKO = New System.Windows.Forms.ToolStripMenuItem()
        Me.FindtxtMenuItem = New System.Windows.Forms.ToolStripTextBox()
        Me.FindMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStripGeral = New System.Windows.Forms.StatusStrip()
        Me.ProcessingInfo = New System.Windows.Forms.ToolStripStatusLabel()
        Me.PanelEdit = New System.Windows.Forms.Panel()
        Me.ListData = New System.Windows.Forms.ListBox()
        Me.PanelHeader.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.StatusStripGeral.SuspendLayout()
        Me.PanelEdit.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelHeader
        '
        Me.PanelHeader.Controls.Add(Me.LabelHeader)
        Me.PanelHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelHeader.Location = New System.Drawing.Point(0, 0)
        Me.PanelHeader.Name = "PanelHeader"
        Me.PanelHeader.Size = New System.Drawing.Size(553, 32)
        Me.PanelHeader.TabIndex = 18
        '
        'LabelHeader
        '
        Me.LabelHeader.BackColor = System.Drawing.Color.White
        Me.LabelHeader.Dock = System.Windows.Forms.DockStyle.Left
        Me.LabelHeader.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelHeader.ForeColor = System.Drawing.Color.FromArgb(CType(CType(46, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(179, Byte), Integer))
        Me.LabelHeader.Location = New System.Drawing.Point(0, 0)
        Me.LabelHeader.Name = "LabelHeader"
        Me.LabelHeader.Size = New System.Drawing.Size(434, 32)
        Me.LabelHeader.TabIndex = 6
        Me.LabelHeader.Text = " Morada"
        Me.LabelHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemOK, Me.ToolStripMenuItemKO, Me.FindtxtMenuItem, Me.FindMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 32)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(553, 25)
        Me.MenuStrip1.TabIndex = 19
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'ToolStripMenuItemOK
        '
        Me.ToolStripMenuItemOK.Name = "ToolStripMenuItemOK"
        Me.ToolStripMenuItemOK.Size = New System.Drawing.Size(32, 21)
        Me.ToolStripMenuItemOK.Text = "Ok"
        '
        'ToolStripMenuItemKO
        '
        Me.ToolStripMenuItemKO.Name = "ToolStripMenuItemKO"
        Me.ToolStripMenuItemKO.Size = New System.Drawing.Size(61, 21)
        Me.ToolStripMenuItemKO.Text = "Cancelar"
        '
        'FindtxtMenuItem
        '
        Me.FindtxtMenuItem.Name = "FindtxtMenuItem"
        Me.FindtxtMenuItem.Size = New System.Drawing.Size(100, 21)
        '
        'FindMenuItem
        '
        Me.FindMenuItem.Name = "FindMenuItem"
        Me.FindMenuItem.Size = New System.Drawing.Size(31, 21)
        Me.FindMenuItem.Text = "..."
        '
        'StatusStripGeral
        '
        Me.StatusStripGeral.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ProcessingInfo})
        Me.StatusStripGeral.Location = New System.Drawing.Point(0, 249)
        Me.StatusStripGeral.Name = "StatusStripGeral"
        Me.StatusStripGeral.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.StatusStripGeral.Size = New System.Drawing.Size(553, 22)
        Me.StatusStripGeral.TabIndex = 22
        Me.StatusStripGeral.Text = "StatusStrip1"
        '
        'ProcessingInfo
        '
        Me.ProcessingInfo.Name = "ProcessingInfo"
        Me.ProcessingInfo.Size = New System.Drawing.Size(19, 17)
        Me.ProcessingInfo.Text = "..."
        '
        'PanelEdit
        '
        Me.PanelEdit.Controls.Add(Me.ListData)
        Me.PanelEdit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelEdit.Location = New System.Drawing.Point(0, 57)
        Me.PanelEdit.Name = "PanelEdit"
        Me.PanelEdit.Size = New System.Drawing.Size(553, 192)
        Me.PanelEdit.TabIndex = 23
        '
        'ListData
        '
        Me.ListData.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ListData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListData.FormattingEnabled = True
        Me.ListData.Location = New System.Drawing.Point(0, 0)
        Me.ListData.Name = "ListData"
        Me.ListData.Size = New System.Drawing.Size(553, 182)
        Me.ListData.TabIndex = 0
        '
        'frmFind
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(553, 271)
        Me.Controls.Add(Me.PanelEdit)
        Me.Controls.Add(Me.StatusStripGeral)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.PanelHeader)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmFind"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.PanelHeader.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusStripGeral.ResumeLayout(False)
        Me.StatusStripGeral.PerformLayout()
        Me.PanelEdit.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PanelHeader As System.Windows.Forms.Panel
    Friend WithEvents LabelHeader As System.Windows.Forms.Label
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents ToolStripMenuItemOK As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemKO As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FindtxtMenuItem As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents StatusStripGeral As System.Windows.Forms.StatusStrip
    Friend WithEvents ProcessingInfo As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents PanelEdit As System.Windows.Forms.Panel
    Friend WithEvents ListData As System.Windows.Forms.ListBox
    Friend WithEvents FindMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
