<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFindEntidade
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFindEntidade))
        Me.butFind = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GridFoundRecords = New System.Windows.Forms.DataGridView()
        Me.txt2Find = New System.Windows.Forms.TextBox()
        Me.butKo = New System.Windows.Forms.Button()
        Me.butOk = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.gbMain = New System.Windows.Forms.GroupBox()
        Me.GroupBox1.SuspendLayout()
        CType(Me.GridFoundRecords, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.gbMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'butFind
        '
        Me.butFind.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butFind.Location = New System.Drawing.Point(537, 12)
        Me.butFind.Name = "butFind"
        Me.butFind.Size = New System.Drawing.Size(65, 21)
        Me.butFind.TabIndex = 1
        Me.butFind.Text = "..."
        Me.butFind.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.GridFoundRecords)
        Me.GroupBox1.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(8, 54)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(608, 197)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        '
        'GridFoundRecords
        '
        Me.GridFoundRecords.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridFoundRecords.GridColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GridFoundRecords.Location = New System.Drawing.Point(6, 14)
        Me.GridFoundRecords.Name = "GridFoundRecords"
        Me.GridFoundRecords.Size = New System.Drawing.Size(596, 175)
        Me.GridFoundRecords.StandardTab = True
        Me.GridFoundRecords.TabIndex = 2
        '
        'txt2Find
        '
        Me.txt2Find.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt2Find.Location = New System.Drawing.Point(6, 11)
        Me.txt2Find.Name = "txt2Find"
        Me.txt2Find.Size = New System.Drawing.Size(525, 22)
        Me.txt2Find.TabIndex = 0
        '
        'butKo
        '
        Me.butKo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butKo.Location = New System.Drawing.Point(537, 11)
        Me.butKo.Name = "butKo"
        Me.butKo.Size = New System.Drawing.Size(65, 23)
        Me.butKo.TabIndex = 4
        Me.butKo.Text = "Cancelar"
        Me.butKo.UseVisualStyleBackColor = True
        '
        'butOk
        '
        Me.butOk.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butOk.Location = New System.Drawing.Point(466, 11)
        Me.butOk.Name = "butOk"
        Me.butOk.Size = New System.Drawing.Size(65, 23)
        Me.butOk.TabIndex = 3
        Me.butOk.Text = "OK"
        Me.butOk.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.butKo)
        Me.GroupBox2.Controls.Add(Me.butOk)
        Me.GroupBox2.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(8, 257)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(608, 39)
        Me.GroupBox2.TabIndex = 5
        Me.GroupBox2.TabStop = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.txt2Find)
        Me.GroupBox3.Controls.Add(Me.butFind)
        Me.GroupBox3.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(8, 9)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(608, 39)
        Me.GroupBox3.TabIndex = 6
        Me.GroupBox3.TabStop = False
        '
        'gbMain
        '
        Me.gbMain.Controls.Add(Me.GroupBox3)
        Me.gbMain.Controls.Add(Me.GroupBox1)
        Me.gbMain.Controls.Add(Me.GroupBox2)
        Me.gbMain.Location = New System.Drawing.Point(4, 3)
        Me.gbMain.Name = "gbMain"
        Me.gbMain.Size = New System.Drawing.Size(624, 304)
        Me.gbMain.TabIndex = 7
        Me.gbMain.TabStop = False
        '
        'frmFindEntidade
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(632, 315)
        Me.Controls.Add(Me.gbMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmFindEntidade"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " Pesquisa"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.GridFoundRecords, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.gbMain.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents butFind As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txt2Find As System.Windows.Forms.TextBox
    Friend WithEvents butKo As System.Windows.Forms.Button
    Friend WithEvents butOk As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GridFoundRecords As System.Windows.Forms.DataGridView
    Friend WithEvents gbMain As System.Windows.Forms.GroupBox
End Class
