<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_InterfaceMileVex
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
        BtnPdfEstado = New Button()
        BtnPdfLink = New Button()
        BtnFilePDF = New Button()
        BtnFileCIUS = New Button()
        CMDExit = New Button()
        GroupBox1 = New GroupBox()
        GroupBox1.SuspendLayout()
        SuspendLayout()
        ' 
        ' BtnPdfEstado
        ' 
        BtnPdfEstado.BackColor = Color.White
        BtnPdfEstado.Font = New Font("Segoe UI", 7.8F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        BtnPdfEstado.Location = New Point(4, 55)
        BtnPdfEstado.Name = "BtnPdfEstado"
        BtnPdfEstado.Size = New Size(260, 30)
        BtnPdfEstado.TabIndex = 19
        BtnPdfEstado.Text = "PDF - Estado"
        BtnPdfEstado.UseVisualStyleBackColor = False
        ' 
        ' BtnPdfLink
        ' 
        BtnPdfLink.BackColor = Color.White
        BtnPdfLink.Font = New Font("Segoe UI", 7.8F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        BtnPdfLink.Location = New Point(4, 90)
        BtnPdfLink.Name = "BtnPdfLink"
        BtnPdfLink.Size = New Size(260, 30)
        BtnPdfLink.TabIndex = 18
        BtnPdfLink.Text = "PDF - Link"
        BtnPdfLink.UseVisualStyleBackColor = False
        ' 
        ' BtnFilePDF
        ' 
        BtnFilePDF.BackColor = Color.White
        BtnFilePDF.Font = New Font("Segoe UI", 7.8F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        BtnFilePDF.Location = New Point(4, 20)
        BtnFilePDF.Name = "BtnFilePDF"
        BtnFilePDF.Size = New Size(260, 30)
        BtnFilePDF.TabIndex = 16
        BtnFilePDF.Text = "PDF - Enviar - Estado"
        BtnFilePDF.UseVisualStyleBackColor = False
        ' 
        ' BtnFileCIUS
        ' 
        BtnFileCIUS.BackColor = Color.White
        BtnFileCIUS.Font = New Font("Segoe UI", 7.8F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        BtnFileCIUS.Location = New Point(25, 12)
        BtnFileCIUS.Name = "BtnFileCIUS"
        BtnFileCIUS.Size = New Size(260, 30)
        BtnFileCIUS.TabIndex = 17
        BtnFileCIUS.Text = "CIUS-PT - Enviar - Estado"
        BtnFileCIUS.UseVisualStyleBackColor = False
        ' 
        ' CMDExit
        ' 
        CMDExit.BackColor = Color.White
        CMDExit.Font = New Font("Segoe UI", 7.8F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        CMDExit.Location = New Point(25, 185)
        CMDExit.Name = "CMDExit"
        CMDExit.Size = New Size(260, 30)
        CMDExit.TabIndex = 20
        CMDExit.Text = "Exit"
        CMDExit.UseVisualStyleBackColor = False
        ' 
        ' GroupBox1
        ' 
        GroupBox1.Controls.Add(BtnFilePDF)
        GroupBox1.Controls.Add(BtnPdfEstado)
        GroupBox1.Controls.Add(BtnPdfLink)
        GroupBox1.FlatStyle = FlatStyle.System
        GroupBox1.ForeColor = Color.Black
        GroupBox1.Location = New Point(21, 44)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Size = New Size(273, 129)
        GroupBox1.TabIndex = 21
        GroupBox1.TabStop = False
        ' 
        ' Form_InterfaceMileVex
        ' 
        AutoScaleDimensions = New SizeF(8F, 20F)
        AutoScaleMode = AutoScaleMode.Font
        BackColor = Color.WhiteSmoke
        ClientSize = New Size(315, 227)
        Controls.Add(GroupBox1)
        Controls.Add(CMDExit)
        Controls.Add(BtnFileCIUS)
        FormBorderStyle = FormBorderStyle.None
        Name = "Form_InterfaceMileVex"
        StartPosition = FormStartPosition.CenterScreen
        GroupBox1.ResumeLayout(False)
        ResumeLayout(False)
    End Sub
    Friend WithEvents BtnPdfEstado As Button
    Friend WithEvents BtnPdfLink As Button
    Friend WithEvents BtnFilePDF As Button
    Friend WithEvents BtnFileCIUS As Button
    Friend WithEvents CMDExit As Button
    Friend WithEvents GroupBox1 As GroupBox
End Class
