Imports MileVex.ValdeRia

''' <summary>
''' Asked on send when the matching rule keeps the mail's duration (myTagItemSentDuration=1): the
''' start and the end of the work, handed to Grava_EmailClassificado as "yyyyMMdd HH:mm" in
''' myTagItemSent_DataTimei and myTagItemSent_DataTimef. Cancel leaves both empty.
''' </summary>
Public Class WinForm_Duration
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Both pickers show minutes but not seconds, and OK writes their values without seconds, so
    ''' the seconds taken from Now never reach the strings.
    ''' </summary>
    Friend WithEvents dtInicio As New DateTimePicker With {.Format = DateTimePickerFormat.Custom, .CustomFormat = "yyyy-MM-dd HH:mm", .Location = New Point(90, 12), .Width = 150}
    Friend WithEvents dtFim As New DateTimePicker With {.Format = DateTimePickerFormat.Custom, .CustomFormat = "yyyy-MM-dd HH:mm", .Location = New Point(90, 40), .Width = 150}
    Friend WithEvents cmdOk As New Button With {.Text = "OK", .Location = New Point(84, 72)}
    Friend WithEvents cmdCancelar As New Button With {.Text = "Cancelar", .Location = New Point(165, 72)}

    Public Sub New()
        Text = "MileVex - Duração"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(255, 106)
        ' The default range is the last hour: opened at 10:30, the pickers read 09:30 and 10:30.
        dtInicio.Value = Now.AddHours(-1)
        dtFim.Value = Now
        Controls.AddRange({New Label With {.Text = "Início", .Location = New Point(12, 15), .AutoSize = True}, dtInicio,
                           New Label With {.Text = "Fim", .Location = New Point(12, 43), .AutoSize = True}, dtFim, cmdOk, cmdCancelar})
        ' Enter runs the OK handler and Esc the Cancelar handler, so keyboard use sets the same
        ' shared strings as the buttons.
        AcceptButton = cmdOk
        CancelButton = cmdCancelar
    End Sub

    Private Sub cmdOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOk.Click
        ' The end is not checked against the start here.
        Principal.myTagItemSent_DataTimei = dtInicio.Value.ToString("yyyyMMdd HH:mm")
        Principal.myTagItemSent_DataTimef = dtFim.Value.ToString("yyyyMMdd HH:mm")
        Close()
    End Sub

    ''' <summary>
    ''' Closing with the title bar runs neither handler, so the two shared strings keep whatever
    ''' they already held.
    ''' </summary>
    Private Sub cmdCancelar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancelar.Click
        Principal.myTagItemSent_DataTimei = ""
        Principal.myTagItemSent_DataTimef = ""
        Close()
    End Sub
End Class
