<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_DetalheDocumento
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
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_DetalheDocumento))
        Me.labelDescDoc = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.labelDataDoc = New System.Windows.Forms.Label()
        Me.labelExecutanteDoc = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.DataGridViewDocument = New System.Windows.Forms.DataGridView()
        Me.PROPRIEDADE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DESCRICAO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnCancelar = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.labelFullPath = New System.Windows.Forms.Label()
        Me.LabelTipoDocumento = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        CType(Me.DataGridViewDocument, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'labelDescDoc
        '
        Me.labelDescDoc.AutoSize = True
        Me.labelDescDoc.Cursor = System.Windows.Forms.Cursors.Hand
        Me.labelDescDoc.Font = New System.Drawing.Font("Segoe UI", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labelDescDoc.ForeColor = System.Drawing.Color.Blue
        Me.labelDescDoc.Location = New System.Drawing.Point(12, 99)
        Me.labelDescDoc.Name = "labelDescDoc"
        Me.labelDescDoc.Size = New System.Drawing.Size(19, 13)
        Me.labelDescDoc.TabIndex = 40
        Me.labelDescDoc.Text = "...."
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(319, 79)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(31, 13)
        Me.Label4.TabIndex = 41
        Me.Label4.Text = "Data"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(12, 79)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(157, 13)
        Me.Label6.TabIndex = 42
        Me.Label6.Text = "Propriedades do Documento"
        '
        'labelDataDoc
        '
        Me.labelDataDoc.AutoSize = True
        Me.labelDataDoc.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labelDataDoc.Location = New System.Drawing.Point(356, 79)
        Me.labelDataDoc.Name = "labelDataDoc"
        Me.labelDataDoc.Size = New System.Drawing.Size(16, 13)
        Me.labelDataDoc.TabIndex = 43
        Me.labelDataDoc.Text = "..."
        '
        'labelExecutanteDoc
        '
        Me.labelExecutanteDoc.AutoSize = True
        Me.labelExecutanteDoc.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labelExecutanteDoc.Location = New System.Drawing.Point(356, 99)
        Me.labelExecutanteDoc.Name = "labelExecutanteDoc"
        Me.labelExecutanteDoc.Size = New System.Drawing.Size(16, 13)
        Me.labelExecutanteDoc.TabIndex = 45
        Me.labelExecutanteDoc.Text = "..."
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(289, 99)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(63, 13)
        Me.Label7.TabIndex = 44
        Me.Label7.Text = "Executante"
        '
        'DataGridViewDocument
        '
        Me.DataGridViewDocument.AllowUserToAddRows = False
        Me.DataGridViewDocument.AllowUserToDeleteRows = False
        Me.DataGridViewDocument.AllowUserToOrderColumns = True
        Me.DataGridViewDocument.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewDocument.ColumnHeadersVisible = False
        Me.DataGridViewDocument.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PROPRIEDADE, Me.DESCRICAO})
        Me.DataGridViewDocument.Location = New System.Drawing.Point(14, 149)
        Me.DataGridViewDocument.MultiSelect = False
        Me.DataGridViewDocument.Name = "DataGridViewDocument"
        Me.DataGridViewDocument.ReadOnly = True
        Me.DataGridViewDocument.RowHeadersVisible = False
        Me.DataGridViewDocument.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewDocument.Size = New System.Drawing.Size(469, 324)
        Me.DataGridViewDocument.TabIndex = 46
        '
        'PROPRIEDADE
        '
        Me.PROPRIEDADE.HeaderText = "Propriedade"
        Me.PROPRIEDADE.Name = "PROPRIEDADE"
        Me.PROPRIEDADE.ReadOnly = True
        Me.PROPRIEDADE.Width = 130
        '
        'DESCRICAO
        '
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DESCRICAO.DefaultCellStyle = DataGridViewCellStyle1
        Me.DESCRICAO.HeaderText = "Descrição"
        Me.DESCRICAO.Name = "DESCRICAO"
        Me.DESCRICAO.ReadOnly = True
        Me.DESCRICAO.Width = 320
        '
        'btnCancelar
        '
        Me.btnCancelar.FlatAppearance.BorderSize = 0
        Me.btnCancelar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancelar.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancelar.Image = CType(resources.GetObject("btnCancelar.Image"), System.Drawing.Image)
        Me.btnCancelar.Location = New System.Drawing.Point(453, 42)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(38, 38)
        Me.btnCancelar.TabIndex = 48
        Me.ToolTip1.SetToolTip(Me.btnCancelar, "Cancelar")
        Me.btnCancelar.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.FlatAppearance.BorderSize = 0
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOK.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOK.Image = CType(resources.GetObject("btnOK.Image"), System.Drawing.Image)
        Me.btnOK.Location = New System.Drawing.Point(409, 42)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(38, 38)
        Me.btnOK.TabIndex = 47
        Me.ToolTip1.SetToolTip(Me.btnOK, "Ok")
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'labelFullPath
        '
        Me.labelFullPath.AutoSize = True
        Me.labelFullPath.Cursor = System.Windows.Forms.Cursors.Hand
        Me.labelFullPath.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labelFullPath.ForeColor = System.Drawing.Color.Blue
        Me.labelFullPath.Location = New System.Drawing.Point(185, 79)
        Me.labelFullPath.Name = "labelFullPath"
        Me.labelFullPath.Size = New System.Drawing.Size(16, 13)
        Me.labelFullPath.TabIndex = 49
        Me.labelFullPath.Text = "..."
        '
        'LabelTipoDocumento
        '
        Me.LabelTipoDocumento.AutoSize = True
        Me.LabelTipoDocumento.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelTipoDocumento.Location = New System.Drawing.Point(49, 123)
        Me.LabelTipoDocumento.Name = "LabelTipoDocumento"
        Me.LabelTipoDocumento.Size = New System.Drawing.Size(16, 13)
        Me.LabelTipoDocumento.TabIndex = 51
        Me.LabelTipoDocumento.Text = "..."
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(12, 123)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(32, 13)
        Me.Label8.TabIndex = 50
        Me.Label8.Text = "Tipo "
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(497, 39)
        Me.GroupBox1.TabIndex = 78
        Me.GroupBox1.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(46, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(179, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(6, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(212, 21)
        Me.Label1.TabIndex = 71
        Me.Label1.Text = "GESTOR DE DOCUMENTOS"
        '
        'Form_DetalheDocumento
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(497, 491)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.LabelTipoDocumento)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.labelFullPath)
        Me.Controls.Add(Me.btnCancelar)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.DataGridViewDocument)
        Me.Controls.Add(Me.labelExecutanteDoc)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.labelDataDoc)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.labelDescDoc)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form_DetalheDocumento"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MileVex Document Manager"
        CType(Me.DataGridViewDocument, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents labelDescDoc As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents labelDataDoc As System.Windows.Forms.Label
    Friend WithEvents labelExecutanteDoc As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents DataGridViewDocument As System.Windows.Forms.DataGridView
    Friend WithEvents btnCancelar As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents PROPRIEDADE As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DESCRICAO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents labelFullPath As System.Windows.Forms.Label
    Friend WithEvents LabelTipoDocumento As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
