<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmValidateXML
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmValidateXML))
        Me.txtXsdFile = New System.Windows.Forms.TextBox
        Me.txtXmlFile = New System.Windows.Forms.TextBox
        Me.butGetXSD = New System.Windows.Forms.Button
        Me.butGetXML = New System.Windows.Forms.Button
        Me.butGoValidate = New System.Windows.Forms.Button
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'txtXsdFile
        '
        Me.txtXsdFile.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtXsdFile.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtXsdFile.Location = New System.Drawing.Point(105, 10)
        Me.txtXsdFile.Name = "txtXsdFile"
        Me.txtXsdFile.Size = New System.Drawing.Size(337, 22)
        Me.txtXsdFile.TabIndex = 0
        '
        'txtXmlFile
        '
        Me.txtXmlFile.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtXmlFile.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtXmlFile.Location = New System.Drawing.Point(105, 38)
        Me.txtXmlFile.Name = "txtXmlFile"
        Me.txtXmlFile.Size = New System.Drawing.Size(336, 22)
        Me.txtXmlFile.TabIndex = 1
        '
        'butGetXSD
        '
        Me.butGetXSD.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butGetXSD.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butGetXSD.Location = New System.Drawing.Point(449, 12)
        Me.butGetXSD.Name = "butGetXSD"
        Me.butGetXSD.Size = New System.Drawing.Size(34, 19)
        Me.butGetXSD.TabIndex = 2
        Me.butGetXSD.Text = "..."
        Me.butGetXSD.UseVisualStyleBackColor = True
        '
        'butGetXML
        '
        Me.butGetXML.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butGetXML.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butGetXML.Location = New System.Drawing.Point(449, 40)
        Me.butGetXML.Name = "butGetXML"
        Me.butGetXML.Size = New System.Drawing.Size(34, 19)
        Me.butGetXML.TabIndex = 3
        Me.butGetXML.Text = "..."
        Me.butGetXML.UseVisualStyleBackColor = True
        '
        'butGoValidate
        '
        Me.butGoValidate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butGoValidate.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butGoValidate.Location = New System.Drawing.Point(489, 12)
        Me.butGoValidate.Name = "butGoValidate"
        Me.butGoValidate.Size = New System.Drawing.Size(139, 47)
        Me.butGoValidate.TabIndex = 4
        Me.butGoValidate.Text = "Validate"
        Me.butGoValidate.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(13, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(86, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "xsd (Injun.xsd) :"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(69, 43)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(30, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "xml :"
        '
        'frmValidateXML
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(227, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(635, 71)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.butGoValidate)
        Me.Controls.Add(Me.butGetXML)
        Me.Controls.Add(Me.butGetXSD)
        Me.Controls.Add(Me.txtXmlFile)
        Me.Controls.Add(Me.txtXsdFile)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmValidateXML"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " Validate XML"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtXsdFile As System.Windows.Forms.TextBox
    Friend WithEvents txtXmlFile As System.Windows.Forms.TextBox
    Friend WithEvents butGetXSD As System.Windows.Forms.Button
    Friend WithEvents butGetXML As System.Windows.Forms.Button
    Friend WithEvents butGoValidate As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
