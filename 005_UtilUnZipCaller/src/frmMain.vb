''' <summary>
''' Builds a fresh clsMain on each button click, sets its options, then calls ZipFolder or
''' UnZipFolder with the source and destination text boxes. Zipping fixes compression, Zip64,
''' Unicode and encryption settings, while unzipping sets only progress and log path.
''' </summary>
Public Class frmMain

    Public Sub New()
        InitializeComponent()

        Me.Text = System.Diagnostics.Process.GetCurrentProcess.ProcessName & " -  v" & System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.Major & "." & System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.Minor & "." & System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.Build
    End Sub

    Private Sub butZip_Click(sender As Object, e As EventArgs) Handles butZip.Click


        ' Any exception from clsMain is caught and its message is shown to the user.
        Try

            ' A new instance per click keeps options from carrying over between runs.
            Dim m As New clsMain

            With m
                .OptZip64Option = Zip64Option.AsNecessary
                .OptCompressionLevel = Zlib.CompressionLevel.Default
                .OptCompressionMethod = Zip.CompressionMethod.DEFLATE
                .OptUseUnicodeAsNecessary = True
                .OptEncryption = Zip.EncryptionAlgorithm.None
                .OptPassword = Nothing
                .OptShowProgress = cbShowProgress.Checked
                ' Logs go to a LOGBR folder beside the executable, with a trailing backslash.
                .OptLogPath = My.Application.Info.DirectoryPath & "\LOGBR\"
                .ZipFolder(txtOrig.Text, txtDest.Text)
            End With

        Catch ex As Exception
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally

        End Try

    End Sub

    Private Sub ButUnzip_Click(sender As Object, e As EventArgs) Handles ButUnzip.Click

        Try

            Dim m As New clsMain

            With m
                ' Other options keep whatever clsMain sets by default.
                .OptShowProgress = cbShowProgress.Checked
                .OptLogPath = My.Application.Info.DirectoryPath & "\LOGBR\"
                .UnZipFolder(txtOrig.Text, txtDest.Text)
            End With

        Catch ex As Exception
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally

        End Try

    End Sub

End Class
