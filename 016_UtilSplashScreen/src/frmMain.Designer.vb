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
        Me.LabTitle = New System.Windows.Forms.Label()
        Me.LabSubTitle = New System.Windows.Forms.Label()
        Me.PicWorking = New System.Windows.Forms.PictureBox()
        Me.ProgBarMain = New System.Windows.Forms.ProgressBar()
        Me.ProgBarSubMain = New System.Windows.Forms.ProgressBar()
        CType(Me.PicWorking, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabTitle
        '
        Me.LabTitle.Location = New System.Drawing.Point(68, 20)
        Me.LabTitle.Name = "LabTitle"
        Me.LabTitle.Size = New System.Drawing.Size(292, 17)
        Me.LabTitle.TabIndex = 0
        Me.LabTitle.Text = "Label1"
        Me.LabTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabSubTitle
        '
        Me.LabSubTitle.Location = New System.Drawing.Point(68, 42)
        Me.LabSubTitle.Name = "LabSubTitle"
        Me.LabSubTitle.Size = New System.Drawing.Size(292, 13)
        Me.LabSubTitle.TabIndex = 1
        Me.LabSubTitle.Text = "Label2"
        Me.LabSubTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PicWorking
        '
        Me.PicWorking.Image = CType(resources.GetObject("PicWorking.Image"), System.Drawing.Image)
        Me.PicWorking.Location = New System.Drawing.Point(15, 12)
        Me.PicWorking.Name = "PicWorking"
        Me.PicWorking.Size = New System.Drawing.Size(47, 50)
        Me.PicWorking.TabIndex = 2
        Me.PicWorking.TabStop = False
        '
        'ProgBarMain
        '
        Me.ProgBarMain.Location = New System.Drawing.Point(15, 68)
        Me.ProgBarMain.Name = "ProgBarMain"
        Me.ProgBarMain.Size = New System.Drawing.Size(345, 7)
        Me.ProgBarMain.TabIndex = 3
        '
        'ProgBarSubMain
        '
        Me.ProgBarSubMain.Location = New System.Drawing.Point(15, 78)
        Me.ProgBarSubMain.Name = "ProgBarSubMain"
        Me.ProgBarSubMain.Size = New System.Drawing.Size(345, 7)
        Me.ProgBarSubMain.TabIndex = 4
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(377, 95)
        Me.ControlBox = False
        Me.Controls.Add(Me.ProgBarSubMain)
        Me.Controls.Add(Me.ProgBarMain)
        Me.Controls.Add(Me.PicWorking)
        Me.Controls.Add(Me.LabSubTitle)
        Me.Controls.Add(Me.LabTitle)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Processing ..."
        CType(Me.PicWorking, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LabTitle As System.Windows.Forms.Label
    Friend WithEvents LabSubTitle As System.Windows.Forms.Label
    Friend WithEvents PicWorking As System.Windows.Forms.PictureBox
    Friend WithEvents ProgBarMain As System.Windows.Forms.ProgressBar
    Friend WithEvents ProgBarSubMain As System.Windows.Forms.ProgressBar

End Class
