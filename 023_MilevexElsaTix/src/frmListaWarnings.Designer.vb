<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmListaWarnings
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmListaWarnings))
        Me.GridWarnings = New System.Windows.Forms.DataGridView()
        Me.GroupBoxMain = New System.Windows.Forms.GroupBox()
        Me.LabProgress = New System.Windows.Forms.Label()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ActualizToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportarToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ParaTxtToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ParaxlsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.GridWarnings, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxMain.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GridWarnings
        '
        Me.GridWarnings.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GridWarnings.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridWarnings.GridColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GridWarnings.Location = New System.Drawing.Point(9, 51)
        Me.GridWarnings.Name = "GridWarnings"
        Me.GridWarnings.RowHeadersVisible = False
        Me.GridWarnings.Size = New System.Drawing.Size(703, 168)
        Me.GridWarnings.StandardTab = True
        Me.GridWarnings.TabIndex = 0
        '
        'GroupBoxMain
        '
        Me.GroupBoxMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBoxMain.Controls.Add(Me.LabProgress)
        Me.GroupBoxMain.Controls.Add(Me.GridWarnings)
        Me.GroupBoxMain.Controls.Add(Me.MenuStrip1)
        Me.GroupBoxMain.Location = New System.Drawing.Point(5, 0)
        Me.GroupBoxMain.Name = "GroupBoxMain"
        Me.GroupBoxMain.Size = New System.Drawing.Size(721, 243)
        Me.GroupBoxMain.TabIndex = 4
        Me.GroupBoxMain.TabStop = False
        '
        'LabProgress
        '
        Me.LabProgress.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabProgress.AutoSize = True
        Me.LabProgress.Location = New System.Drawing.Point(7, 223)
        Me.LabProgress.Name = "LabProgress"
        Me.LabProgress.Size = New System.Drawing.Size(16, 13)
        Me.LabProgress.TabIndex = 5
        Me.LabProgress.Text = "..."
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.Color.Transparent
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ActualizToolStripMenuItem, Me.ExportarToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(3, 16)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(715, 24)
        Me.MenuStrip1.TabIndex = 6
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'ActualizToolStripMenuItem
        '
        Me.ActualizToolStripMenuItem.Name = "ActualizToolStripMenuItem"
        Me.ActualizToolStripMenuItem.Size = New System.Drawing.Size(91, 20)
        Me.ActualizToolStripMenuItem.Text = "Actualizar Lista"
        '
        'ExportarToolStripMenuItem
        '
        Me.ExportarToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ParaTxtToolStripMenuItem, Me.ParaxlsToolStripMenuItem})
        Me.ExportarToolStripMenuItem.Name = "ExportarToolStripMenuItem"
        Me.ExportarToolStripMenuItem.Size = New System.Drawing.Size(94, 20)
        Me.ExportarToolStripMenuItem.Text = "Exportar Dados"
        '
        'ParaTxtToolStripMenuItem
        '
        Me.ParaTxtToolStripMenuItem.Name = "ParaTxtToolStripMenuItem"
        Me.ParaTxtToolStripMenuItem.Size = New System.Drawing.Size(128, 22)
        Me.ParaTxtToolStripMenuItem.Text = "Para .txt"
        '
        'ParaxlsToolStripMenuItem
        '
        Me.ParaxlsToolStripMenuItem.Name = "ParaxlsToolStripMenuItem"
        Me.ParaxlsToolStripMenuItem.Size = New System.Drawing.Size(128, 22)
        Me.ParaxlsToolStripMenuItem.Text = "Para .xls"
        '
        'frmListaWarnings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(730, 245)
        Me.Controls.Add(Me.GroupBoxMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmListaWarnings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " Lista Avisos/Erros de Validação"
        CType(Me.GridWarnings, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxMain.ResumeLayout(False)
        Me.GroupBoxMain.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GridWarnings As System.Windows.Forms.DataGridView
    Friend WithEvents GroupBoxMain As System.Windows.Forms.GroupBox
    Friend WithEvents LabProgress As System.Windows.Forms.Label
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents ExportarToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ParaTxtToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ParaxlsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ActualizToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
