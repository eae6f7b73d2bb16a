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
        Me.ToolStripGestEcra = New System.Windows.Forms.ToolStrip()
        Me.ToolStripGestEcraKO = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripGestEcraOK = New System.Windows.Forms.ToolStripButton()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.TreeViewTEnt = New System.Windows.Forms.TreeView()
        Me.TreeViewEnt = New System.Windows.Forms.TreeView()
        Me.ToolStripGestEnt = New System.Windows.Forms.ToolStrip()
        Me.ToolStripGestEntConsultar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripGestEntAdicionar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.BtnPesquisa = New System.Windows.Forms.ToolStripButton()
        Me.txtFilter = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripGestEntApagar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.LabEntityType = New System.Windows.Forms.Label()
        Me.ToolStripGestEcra.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.ToolStripGestEnt.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStripGestEcra
        '
        Me.ToolStripGestEcra.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripGestEcra.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripGestEcra.ImageScalingSize = New System.Drawing.Size(28, 28)
        Me.ToolStripGestEcra.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripGestEcraKO, Me.ToolStripGestEcraOK})
        Me.ToolStripGestEcra.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripGestEcra.Name = "ToolStripGestEcra"
        Me.ToolStripGestEcra.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ToolStripGestEcra.Size = New System.Drawing.Size(858, 35)
        Me.ToolStripGestEcra.TabIndex = 4
        Me.ToolStripGestEcra.TabStop = True
        Me.ToolStripGestEcra.Text = "ToolStrip2"
        '
        'ToolStripGestEcraKO
        '
        Me.ToolStripGestEcraKO.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripGestEcraKO.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripGestEcraKO.Image = CType(resources.GetObject("ToolStripGestEcraKO.Image"), System.Drawing.Image)
        Me.ToolStripGestEcraKO.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripGestEcraKO.Name = "ToolStripGestEcraKO"
        Me.ToolStripGestEcraKO.Size = New System.Drawing.Size(32, 32)
        Me.ToolStripGestEcraKO.Text = "Cancelar"
        '
        'ToolStripGestEcraOK
        '
        Me.ToolStripGestEcraOK.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripGestEcraOK.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripGestEcraOK.Image = CType(resources.GetObject("ToolStripGestEcraOK.Image"), System.Drawing.Image)
        Me.ToolStripGestEcraOK.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripGestEcraOK.Name = "ToolStripGestEcraOK"
        Me.ToolStripGestEcraOK.Size = New System.Drawing.Size(32, 32)
        Me.ToolStripGestEcraOK.Text = "OK"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 35)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.TreeViewTEnt)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.TreeViewEnt)
        Me.SplitContainer1.Panel2.Controls.Add(Me.ToolStripGestEnt)
        Me.SplitContainer1.Panel2.Controls.Add(Me.LabEntityType)
        Me.SplitContainer1.Size = New System.Drawing.Size(858, 398)
        Me.SplitContainer1.SplitterDistance = 239
        Me.SplitContainer1.TabIndex = 4
        Me.SplitContainer1.TabStop = False
        '
        'TreeViewTEnt
        '
        Me.TreeViewTEnt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TreeViewTEnt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeViewTEnt.Location = New System.Drawing.Point(0, 0)
        Me.TreeViewTEnt.Name = "TreeViewTEnt"
        Me.TreeViewTEnt.ShowNodeToolTips = True
        Me.TreeViewTEnt.Size = New System.Drawing.Size(237, 396)
        Me.TreeViewTEnt.TabIndex = 0
        '
        'TreeViewEnt
        '
        Me.TreeViewEnt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TreeViewEnt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeViewEnt.Location = New System.Drawing.Point(0, 40)
        Me.TreeViewEnt.Name = "TreeViewEnt"
        Me.TreeViewEnt.ShowNodeToolTips = True
        Me.TreeViewEnt.Size = New System.Drawing.Size(613, 356)
        Me.TreeViewEnt.TabIndex = 5
        '
        'ToolStripGestEnt
        '
        Me.ToolStripGestEnt.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripGestEnt.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripGestEnt.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripGestEntConsultar, Me.ToolStripGestEntAdicionar, Me.ToolStripSeparator5, Me.BtnPesquisa, Me.txtFilter, Me.ToolStripSeparator4, Me.ToolStripSeparator2, Me.ToolStripGestEntApagar, Me.ToolStripSeparator3})
        Me.ToolStripGestEnt.Location = New System.Drawing.Point(0, 15)
        Me.ToolStripGestEnt.Name = "ToolStripGestEnt"
        Me.ToolStripGestEnt.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ToolStripGestEnt.Size = New System.Drawing.Size(613, 25)
        Me.ToolStripGestEnt.TabIndex = 2
        Me.ToolStripGestEnt.TabStop = True
        Me.ToolStripGestEnt.Text = "ToolStrip1"
        '
        'ToolStripGestEntConsultar
        '
        Me.ToolStripGestEntConsultar.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripGestEntConsultar.Image = CType(resources.GetObject("ToolStripGestEntConsultar.Image"), System.Drawing.Image)
        Me.ToolStripGestEntConsultar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripGestEntConsultar.Name = "ToolStripGestEntConsultar"
        Me.ToolStripGestEntConsultar.Size = New System.Drawing.Size(77, 22)
        Me.ToolStripGestEntConsultar.Text = "Consultar"
        '
        'ToolStripGestEntAdicionar
        '
        Me.ToolStripGestEntAdicionar.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripGestEntAdicionar.Image = CType(resources.GetObject("ToolStripGestEntAdicionar.Image"), System.Drawing.Image)
        Me.ToolStripGestEntAdicionar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripGestEntAdicionar.Name = "ToolStripGestEntAdicionar"
        Me.ToolStripGestEntAdicionar.Size = New System.Drawing.Size(76, 22)
        Me.ToolStripGestEntAdicionar.Text = "Adicionar"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'BtnPesquisa
        '
        Me.BtnPesquisa.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.BtnPesquisa.Image = CType(resources.GetObject("BtnPesquisa.Image"), System.Drawing.Image)
        Me.BtnPesquisa.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnPesquisa.Name = "BtnPesquisa"
        Me.BtnPesquisa.Size = New System.Drawing.Size(76, 22)
        Me.BtnPesquisa.Text = "Pesquisar"
        '
        'txtFilter
        '
        Me.txtFilter.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.txtFilter.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFilter.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.txtFilter.Name = "txtFilter"
        Me.txtFilter.Size = New System.Drawing.Size(200, 25)
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripGestEntApagar
        '
        Me.ToolStripGestEntApagar.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripGestEntApagar.Image = CType(resources.GetObject("ToolStripGestEntApagar.Image"), System.Drawing.Image)
        Me.ToolStripGestEntApagar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripGestEntApagar.Name = "ToolStripGestEntApagar"
        Me.ToolStripGestEntApagar.Size = New System.Drawing.Size(64, 22)
        Me.ToolStripGestEntApagar.Text = "Apagar"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'LabEntityType
        '
        Me.LabEntityType.AutoSize = True
        Me.LabEntityType.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabEntityType.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.LabEntityType.Location = New System.Drawing.Point(0, 0)
        Me.LabEntityType.Name = "LabEntityType"
        Me.LabEntityType.Size = New System.Drawing.Size(16, 15)
        Me.LabEntityType.TabIndex = 10
        Me.LabEntityType.Text = "..."
        Me.LabEntityType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(858, 433)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.ToolStripGestEcra)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.Black
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Form1"
        Me.ToolStripGestEcra.ResumeLayout(False)
        Me.ToolStripGestEcra.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ToolStripGestEnt.ResumeLayout(False)
        Me.ToolStripGestEnt.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStripGestEcra As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripGestEcraOK As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripGestEcraKO As System.Windows.Forms.ToolStripButton
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents TreeViewTEnt As System.Windows.Forms.TreeView
    Friend WithEvents ToolStripGestEnt As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripGestEntConsultar As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripGestEntAdicionar As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripGestEntApagar As System.Windows.Forms.ToolStripButton
    Friend WithEvents TreeViewEnt As System.Windows.Forms.TreeView
    Friend WithEvents BtnPesquisa As System.Windows.Forms.ToolStripButton
    Friend WithEvents txtFilter As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents LabEntityType As System.Windows.Forms.Label
End Class
