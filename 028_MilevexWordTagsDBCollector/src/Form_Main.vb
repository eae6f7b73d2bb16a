''' <summary>Progress window of Go_WordTagsDBCollector.</summary>
Public Class Form_Main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The label is created with the form, so it exists before New positions it and adds it to
    ''' Controls.
    ''' </summary>
    Friend WithEvents LabProgress As New System.Windows.Forms.Label

    ''' <summary>
    ''' A fixed-size, centred dialog with no control box; LabProgress is its only control.
    ''' </summary>
    Public Sub New()
        Me.Text = "Word Tags - Recolha de informação"
        Me.ClientSize = New System.Drawing.Size(360, 48)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.ControlBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        LabProgress.SetBounds(12, 16, 336, 20)
        Me.Controls.Add(LabProgress)
    End Sub

End Class
