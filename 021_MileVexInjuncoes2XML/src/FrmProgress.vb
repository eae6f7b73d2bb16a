''' <summary>Progress window of the XML export.</summary>
Public Class FrmProgress
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Friend so that ClsInjuncoesExport2XML can hand the bar to Go_Memory2XmlFile.
    ''' </summary>
    Friend WithEvents ProgBar As New System.Windows.Forms.ProgressBar

    Public Sub New()
        Me.Text = "Injunções - Exportação XML"
        Me.ClientSize = New System.Drawing.Size(360, 48)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        ' With no control box, the window closes only from code, in the caller's Finally.
        Me.ControlBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        ProgBar.SetBounds(12, 12, 336, 24)
        Me.Controls.Add(ProgBar)
    End Sub

End Class
