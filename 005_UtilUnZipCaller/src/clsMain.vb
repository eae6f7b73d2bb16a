Imports System.IO
Imports Ionic.Zip

Namespace Global.Util.UnZip

    ''' <summary>
    ''' Zips a folder into an archive and unzips an archive into a folder with DotNetZip, with the
    ''' options set, writing each step to the day's log under OptLogPath and showing a progress
    ''' window when OptShowProgress is set. A missing source throws before anything is written.
    ''' </summary>
    Public Class clsMain

        Public Property OptZip64Option As Zip64Option = Zip64Option.AsNecessary
        Public Property OptCompressionLevel As Ionic.Zlib.CompressionLevel = Ionic.Zlib.CompressionLevel.Default
        Public Property OptCompressionMethod As CompressionMethod = CompressionMethod.Deflate
        Public Property OptUseUnicodeAsNecessary As Boolean
        Public Property OptEncryption As EncryptionAlgorithm = EncryptionAlgorithm.None
        Public Property OptPassword As String
        Public Property OptShowProgress As Boolean
        Public Property OptLogPath As String = ""

        Private _progress As Form

        ''' <summary>
        ''' The folder is checked before anything is logged, so a missing source throws
        ''' DirectoryNotFoundException with no log line and no archive written.
        ''' </summary>
        Public Sub ZipFolder(ByVal mySource As String, ByVal myZipFile As String)
            If Not Directory.Exists(mySource) Then Throw New DirectoryNotFoundException(mySource)
            WriteLog("Zip " & mySource & " -> " & myZipFile)
            Using zip As New ZipFile()
                zip.UseZip64WhenSaving = OptZip64Option
                zip.CompressionLevel = OptCompressionLevel
                zip.CompressionMethod = OptCompressionMethod
                ' In a single-line If every statement joined by the colon belongs to the If, so
                ' both the UTF-8 alternate encoding and its AsNecessary usage are set only when
                ' OptUseUnicodeAsNecessary is True.
                If OptUseUnicodeAsNecessary Then zip.AlternateEncoding = Text.Encoding.UTF8 : zip.AlternateEncodingUsage = ZipOption.AsNecessary
                zip.Password = OptPassword
                zip.Encryption = OptEncryption
                zip.AddDirectory(mySource)
                ' The handler is attached after the entries are added and fires during Save; only
                ' Saving_AfterWriteEntry events pass, so each entry counts once, e.g. the third of
                ' ten entries shows the bar at 3 of 10.
                AddHandler zip.SaveProgress, Sub(s, e) If e.EventType = ZipProgressEventType.Saving_AfterWriteEntry Then Step_(e.CurrentEntry.FileName, e.EntriesSaved, e.EntriesTotal)
                Try
                    zip.Save(myZipFile)
                Finally
                    ' Finally closes the progress window even when Save throws; the exception
                    ' still leaves the method, so "Zip done" is logged only on success.
                    EndProgress()
                End Try
            End Using
            WriteLog("Zip done: " & myZipFile)
        End Sub

        ''' <summary>Extracts the archive into the folder: the same two boxes, folder first, as ZipFolder.</summary>
        Public Sub UnZipFolder(ByVal myDestination As String, ByVal myZipFile As String)
            If Not File.Exists(myZipFile) Then Throw New FileNotFoundException(myZipFile)
            WriteLog("Unzip " & myZipFile & " -> " & myDestination)
            Using zip As ZipFile = ZipFile.Read(myZipFile)
                ' Only the password applies when reading; the compression, encoding and encryption
                ' options are used by ZipFolder alone.
                zip.Password = OptPassword
                AddHandler zip.ExtractProgress, Sub(s, e) If e.EventType = ZipProgressEventType.Extracting_AfterExtractEntry Then Step_(e.CurrentEntry.FileName, e.EntriesExtracted, e.EntriesTotal)
                Try
                    ' OverwriteSilently replaces files already in the destination without asking.
                    zip.ExtractAll(myDestination, ExtractExistingFileAction.OverwriteSilently)
                Finally
                    EndProgress()
                End Try
            End Using
            WriteLog("Unzip done: " & myDestination)
        End Sub

        Private Sub Step_(ByVal myEntry As String, ByVal myDone As Integer, ByVal myTotal As Integer)
            WriteLog("  " & myEntry)
            ' Each entry is logged before this check, so the log lists every entry whether or not
            ' the window is shown.
            If Not OptShowProgress Then Return
            ' The window is made on the first entry of a call and disposed by EndProgress at its
            ' end, so each call gets a fresh one.
            If _progress Is Nothing Then
                _progress = New Form With {.Text = "Util.UnZip", .Width = 400, .Height = 80, .StartPosition = FormStartPosition.CenterScreen}
                _progress.Controls.Add(New ProgressBar With {.Dock = DockStyle.Fill})
                _progress.Show()
            End If
            Dim bar = DirectCast(_progress.Controls(0), ProgressBar)
            ' Maximum is kept at least 1 and Value is capped at Maximum, which keeps Value in the
            ' bar's range, e.g. a total of 0 gives Maximum 1 and Value 0.
            bar.Maximum = Math.Max(myTotal, 1) : bar.Value = Math.Min(myDone, bar.Maximum)
            _progress.Text = myEntry
            ' Refresh repaints at once, since this runs inside Save or ExtractAll on the caller's
            ' thread and no message loop paints meanwhile.
            _progress.Refresh()
        End Sub

        Private Sub EndProgress()
            ' Setting the field back to Nothing lets Step_ create a new window on the next call.
            If _progress IsNot Nothing Then _progress.Dispose() : _progress = Nothing
        End Sub

        Private Sub WriteLog(ByVal myText As String)
            ' An empty OptLogPath turns logging off; otherwise it must end with "\", because the
            ' yyyyMMdd.log file name is appended to it directly.
            If OptLogPath = "" Then Return
            Directory.CreateDirectory(OptLogPath)
            File.AppendAllText(OptLogPath & Format(Now, "yyyyMMdd") & ".log", Format(Now, "yyyy-MM-dd HH:mm:ss") & " " & myText & vbCrLf)
        End Sub

    End Class

End Namespace
