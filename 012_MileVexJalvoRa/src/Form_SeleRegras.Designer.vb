<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_SeleRegras
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lstRegras = New System.Windows.Forms.ListBox()
        Me.btnNova = New System.Windows.Forms.Button()
        Me.btnEditar = New System.Windows.Forms.Button()
        Me.btnApagar = New System.Windows.Forms.Button()
        Me.btnFechar = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lstRegras
        '
        Me.lstRegras.DisplayMember = "Description"
        Me.lstRegras.Location = New System.Drawing.Point(12, 12)
        Me.lstRegras.Name = "lstRegras"
        Me.lstRegras.Size = New System.Drawing.Size(360, 212)
        Me.lstRegras.TabIndex = 0
        '
        'btnNova
        '
        Me.btnNova.Location = New System.Drawing.Point(12, 232)
        Me.btnNova.Name = "btnNova"
        Me.btnNova.Size = New System.Drawing.Size(84, 25)
        Me.btnNova.TabIndex = 1
        Me.btnNova.Text = "Nova"
        '
        'btnEditar
        '
        Me.btnEditar.Location = New System.Drawing.Point(104, 232)
        Me.btnEditar.Name = "btnEditar"
        Me.btnEditar.Size = New System.Drawing.Size(84, 25)
        Me.btnEditar.TabIndex = 2
        Me.btnEditar.Text = "Editar"
        '
        'btnApagar
        '
        Me.btnApagar.Location = New System.Drawing.Point(196, 232)
        Me.btnApagar.Name = "btnApagar"
        Me.btnApagar.Size = New System.Drawing.Size(84, 25)
        Me.btnApagar.TabIndex = 3
        Me.btnApagar.Text = "Apagar"
        '
        'btnFechar
        '
        Me.btnFechar.Location = New System.Drawing.Point(288, 232)
        Me.btnFechar.Name = "btnFechar"
        Me.btnFechar.Size = New System.Drawing.Size(84, 25)
        Me.btnFechar.TabIndex = 4
        Me.btnFechar.Text = "Fechar"
        '
        'Form_SeleRegras
        '
        Me.ClientSize = New System.Drawing.Size(384, 269)
        Me.Controls.Add(Me.lstRegras)
        Me.Controls.Add(Me.btnNova)
        Me.Controls.Add(Me.btnEditar)
        Me.Controls.Add(Me.btnApagar)
        Me.Controls.Add(Me.btnFechar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_SeleRegras"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Regras"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents lstRegras As System.Windows.Forms.ListBox
    Friend WithEvents btnNova As System.Windows.Forms.Button
    Friend WithEvents btnEditar As System.Windows.Forms.Button
    Friend WithEvents btnApagar As System.Windows.Forms.Button
    Friend WithEvents btnFechar As System.Windows.Forms.Button
End Class
