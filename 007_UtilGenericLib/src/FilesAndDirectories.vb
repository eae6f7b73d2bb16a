''' <summary>
''' Note ------------------------------------------------------------- <br/>
''' Add Reference: System.IO                                          <br/>
''' 'Instanciar Classe
''' Util.GenericLib.FilesAndDirectories			lib As	New Util.GenericLib.FilesAndDirectories
''' ----------------------------------------------------------------- <br/>
''' </summary>
Public Class FilesAndDirectories

    Public Sub New()

    End Sub

#Region "FILES and DIRECTORIES"

    ''' <summary>
    ''' Copies each file matching fMask from SourcePath into DestinationPath unless a file with the
    ''' same name is already there, and returns how many were copied. The target is built as
    ''' DestinationPath &amp; file name with no separator added, so DestinationPath must end with a
    ''' path separator for copies to land inside that folder. Returns -1 when SourcePath does not
    ''' exist or anything throws; files copied before a failure stay copied but are not counted.
    ''' </summary>
    Public Function Go_SyncDirFiles(ByVal SourcePath As String, ByVal DestinationPath As String, ByVal fMask As String, Optional ByRef LabProgress As Object = Nothing, Optional ByRef ProgBar As Object = Nothing) As Integer
        'Syncroniza Diretorios - Copia os Arquivos da Pasta que Nao Existem no Destino
        Dim RetNumFiles As Integer = -1, NumFiles As Integer
        Dim arrFiles() As String
        Dim TotalFiles As Integer, CurFile As Integer
        Dim FileFlagName As String = ""
        Try
            NumFiles = 0

            ' This runs before the source check, so the destination folder exists afterwards even
            ' when the method returns -1 for a missing source. CreateDirectory does nothing if the
            ' folder already exists.
            System.IO.Directory.CreateDirectory(DestinationPath)

            If System.IO.Directory.Exists(SourcePath) Then
                ' GetFiles matches fMask in the top folder only; subfolders are never visited.
                arrFiles = System.IO.Directory.GetFiles(SourcePath, fMask)
                If arrFiles Is Nothing = False Then
                    TotalFiles = arrFiles.Length()
                    If ProgBar Is Nothing = False Then
                        ' ProgBar and LabProgress are late-bound Objects, so any control exposing
                        ' Maximum/Value or text works. A member missing at run time throws, which
                        ' ends the run with -1.
                        ProgBar.Maximum = TotalFiles
                    End If
                    For CurFile = 0 To arrFiles.Length() - 1 Step 1

                        FileFlagName = System.IO.Path.GetFileName(arrFiles(CurFile))

                        If ProgBar Is Nothing = False Then
                            ' The bar gets the 1-based position, so with N files the last one
                            ' brings Value up to the Maximum of N.
                            ProgBar.Value = CurFile + 1
                        End If

                        If LabProgress Is Nothing = False Then
                            LabProgress.text = FileFlagName
                        End If

                        If System.IO.File.Exists(SourcePath) = False Then
                            ' Existing destination files are skipped, never overwritten, and do
                            ' not add to the returned count.
                            If System.IO.File.Exists(DestinationPath & FileFlagName) = False Then
                                System.IO.File.Copy(arrFiles(CurFile), DestinationPath & FileFlagName)
                                NumFiles = NumFiles + 1
                            End If
                        End If
                        ' Lets the UI repaint the label and bar between files; other queued UI
                        ' events can also run mid-loop.
                        System.Windows.Forms.Application.DoEvents()
                    Next
                End If
                ' Also reached when nothing matched, giving 0 rather than -1.
                RetNumFiles = NumFiles
            End If

        Catch ex As Exception
            RetNumFiles = -1
        End Try
        Return RetNumFiles
    End Function

    ''' <summary>
    ''' Same flow as Go_SyncDirFiles but moves instead of copies, so each counted file is gone from
    ''' SourcePath. A file whose name already exists in the destination stays in the source. The
    ''' same rules hold: DestinationPath needs a trailing separator, and a missing source or any
    ''' exception gives -1.
    ''' </summary>
    Public Function Go_MoveDirFiles(ByVal SourcePath As String, ByVal DestinationPath As String, ByVal fMask As String, Optional ByRef LabDesc As Object = Nothing, Optional ByRef ProgBar As Object = Nothing) As Integer
        'Move os Arquivos da Pasta que Nao Existem no Destino
        Dim RetNumFiles As Integer = -1, NumFiles As Integer
        Dim arrFiles() As String
        Dim TotalFiles As Integer, CurFile As Integer
        Dim FileFlagName As String = ""
        Try

            NumFiles = 0

            System.IO.Directory.CreateDirectory(DestinationPath)

            If System.IO.Directory.Exists(SourcePath) Then
                arrFiles = System.IO.Directory.GetFiles(SourcePath, fMask)
                If arrFiles Is Nothing = False Then
                    TotalFiles = arrFiles.Length()
                    If ProgBar Is Nothing = False Then
                        ProgBar.Maximum = TotalFiles
                    End If
                    For CurFile = 0 To arrFiles.Length - 1 Step 1
                        FileFlagName = System.IO.Path.GetFileName(arrFiles(CurFile))
                        If ProgBar Is Nothing = False Then
                            ProgBar.Value = CurFile + 1
                        End If

                        If LabDesc Is Nothing = False Then
                            LabDesc.text = FileFlagName
                        End If

                        If System.IO.File.Exists(SourcePath) = False Then
                            If System.IO.File.Exists(DestinationPath & FileFlagName) = False Then
                                ' Move removes the source file, so a failure partway leaves some
                                ' files moved and the rest in place.
                                System.IO.File.Move(arrFiles(CurFile), DestinationPath & FileFlagName)
                                NumFiles = NumFiles + 1
                            End If
                        End If
                        System.Windows.Forms.Application.DoEvents()
                    Next
                End If
                RetNumFiles = NumFiles
            End If

        Catch ex As Exception
            RetNumFiles = -1
        End Try
        Return RetNumFiles
    End Function


    'Function for Move files to directory compared with Reference date
    Public Function Go_MoveDirFilesOlder(ByVal SourcePath As String, ByVal DestinationPath As String, ByVal fMask As String, ByVal RefDate As String, Optional ByRef LabDesc As Object = Nothing, Optional ByRef ProgBar As Object = Nothing) As Integer
        'Move os Arquivos da Pasta, substituindo os existentes no Destino
        Dim RetNumFiles As Integer = -1
        ' Moves matching files created before RefDate into DestinationPath, replacing any
        ' same-named file there, and returns the count or -1.
        Dim NumFiles As Integer : Dim arrFiles() As String : Dim TotalFiles As Integer
        Dim CurFile As Integer
        Dim FileFlagName As String = ""
        Try

            NumFiles = 0

            System.IO.Directory.CreateDirectory(DestinationPath)

            If System.IO.Directory.Exists(SourcePath) Then
                arrFiles = System.IO.Directory.GetFiles(SourcePath, fMask)
                If arrFiles Is Nothing = False Then
                    TotalFiles = arrFiles.Length()
                    If ProgBar Is Nothing = False Then
                        ProgBar.Maximum = TotalFiles
                    End If
                    For CurFile = 0 To arrFiles.Length() - 1 Step 1
                        FileFlagName = System.IO.Path.GetFileName(arrFiles(CurFile))
                        If ProgBar Is Nothing = False Then
                            ProgBar.Value = CurFile + 1
                        End If
                        If LabDesc Is Nothing = False Then
                            LabDesc.text = FileFlagName
                        End If
                        If System.IO.File.Exists(SourcePath) = False Then
                            ' Compares the full creation timestamp in UTC with RefDate parsed by
                            ' CDate in the current culture, and takes only strictly earlier files.
                            ' A RefDate that CDate cannot parse throws on the first file, so the
                            ' call returns -1 with nothing moved.
                            If System.DateTime.Compare(System.IO.File.GetCreationTimeUtc(arrFiles(CurFile)), CDate(RefDate)) < 0 Then
                                If System.IO.File.Exists(DestinationPath & FileFlagName) = True Then
                                    ' The existing target is deleted first because File.Move here
                                    ' does not overwrite; without this step the Move would throw
                                    ' and abort the loop.
                                    System.IO.File.Delete(DestinationPath & FileFlagName)
                                End If
                                System.IO.File.Move(arrFiles(CurFile), DestinationPath & FileFlagName)
                                NumFiles = NumFiles + 1
                            End If
                        End If
                        System.Windows.Forms.Application.DoEvents()
                    Next
                End If
                RetNumFiles = NumFiles
            End If

        Catch ex As Exception
            RetNumFiles = -1
        End Try
        Return RetNumFiles
    End Function

    'Function for Copy files to directory if file is older then Reference date
    Public Function Go_CopyDirFilesOlder(ByVal SourcePath As String, ByVal DestinationPath As String, ByVal fMask As String, ByVal RefDate As String, Optional ByRef LabDesc As Object = Nothing, Optional ByRef ProgBar As Object = Nothing) As Integer
        'Copia os Arquivos da Pasta anteriores a Data de Referencia
        Dim RetNumFiles As Integer = -1
        ' Copies matching files last written on a calendar day before RefDate, overwriting
        ' targets, and returns the count or -1.
        Dim NumFiles As Integer, arrFiles() As String, TotalFiles As Integer, CurFile As Integer
        Dim FileFlagName As String = ""
        Try
            NumFiles = 0
            If System.IO.Directory.Exists(SourcePath) Then
                ' Unlike the methods above, the destination is only created when the source folder
                ' exists.
                System.IO.Directory.CreateDirectory(DestinationPath)
                arrFiles = System.IO.Directory.GetFiles(SourcePath, fMask)
                If arrFiles Is Nothing = False Then
                    TotalFiles = arrFiles.Length()
                    If ProgBar Is Nothing = False Then
                        ProgBar.Maximum = TotalFiles
                    End If
                    For CurFile = 0 To arrFiles.Length() - 1 Step 1
                        FileFlagName = System.IO.Path.GetFileName(arrFiles(CurFile))
                        If ProgBar Is Nothing = False Then
                            ProgBar.Value = CurFile + 1
                        End If
                        If LabDesc Is Nothing = False Then
                            LabDesc.text = FileFlagName
                        End If
                        ' Both dates are reduced to yyyy-MM-dd text, which sorts in date order, so
                        ' the test works per day with times dropped. A file last written late on
                        ' the day before RefDate is copied; one written early on RefDate itself is
                        ' not. This uses last write time, not the creation time used by
                        ' Go_MoveDirFilesOlder.
                        If Format(System.IO.File.GetLastWriteTimeUtc(arrFiles(CurFile)), "yyyy-MM-dd") < Format(CDate(RefDate), "yyyy-MM-dd") Then
                            ' The True argument overwrites an existing copy, so repeated runs
                            ' refresh the destination instead of skipping it.
                            System.IO.File.Copy(arrFiles(CurFile), DestinationPath & FileFlagName, True)
                            NumFiles = NumFiles + 1
                        End If
                        System.Windows.Forms.Application.DoEvents()
                    Next
                End If
                RetNumFiles = NumFiles
            End If
        Catch ex As Exception
            RetNumFiles = -1
        End Try
        Return RetNumFiles
    End Function

    'Function for Delete files in directory if file is older then Reference date
    Public Function Go_DeleteDirFilesOlder(ByVal SourcePath As String, ByVal fMask As String, ByVal RefDate As String, Optional ByRef LabDesc As Object = Nothing, Optional ByRef ProgBar As Object = Nothing) As Integer
        'Apaga os Arquivos da Pasta anteriores a Data de Referencia

        Dim RetNumFiles As Integer = -1
        ' Deletes matching files in SourcePath last written on a day before RefDate and returns
        ' how many were removed, or -1.
        Dim NumFiles As Integer : Dim arrFiles() As String : Dim TotalFiles As Integer
        Dim CurFile As Integer
        Dim FileFlagName As String = ""
        Try
            NumFiles = 0
            If System.IO.Directory.Exists(SourcePath) Then
                arrFiles = System.IO.Directory.GetFiles(SourcePath, fMask)
                If arrFiles Is Nothing = False Then
                    TotalFiles = arrFiles.Length()
                    If ProgBar Is Nothing = False Then
                        ProgBar.Maximum = TotalFiles
                    End If
                    For CurFile = 0 To arrFiles.Length() - 1 Step 1
                        FileFlagName = System.IO.Path.GetFileName(arrFiles(CurFile))
                        If ProgBar Is Nothing = False Then
                            ProgBar.Value = CurFile + 1
                        End If
                        If LabDesc Is Nothing = False Then
                            LabDesc.text = FileFlagName
                        End If
                        ' Uses the same day-level text comparison as Go_CopyDirFilesOlder.
                        If Format(System.IO.File.GetLastWriteTimeUtc(arrFiles(CurFile)), "yyyy-MM-dd") < Format(CDate(RefDate), "yyyy-MM-dd") Then
                            ' File.Delete removes the file directly; nothing goes to a recycle
                            ' bin.
                            System.IO.File.Delete(arrFiles(CurFile))
                            NumFiles = NumFiles + 1
                        End If
                        System.Windows.Forms.Application.DoEvents()
                    Next
                End If
                RetNumFiles = NumFiles
            End If

        Catch ex As Exception
            RetNumFiles = -1
        End Try
        Return RetNumFiles
    End Function

    'Returns Directory Size
    Public Function Get_DirectorySize(ByVal strfolder As String, ByVal SubDirs As Boolean) As Long
        Dim dirInfo As System.IO.DirectoryInfo
        Dim fileInfo() As System.IO.FileInfo
        Dim totalSize As Long
        Dim file As System.IO.FileInfo

        ' The function keeps 0 on any error, such as a missing folder or a denied subfolder, so a
        ' failure looks like an empty folder.
        Get_DirectorySize = 0
        Try
            totalSize = 0
            dirInfo = New System.IO.DirectoryInfo(strfolder)

            If SubDirs Then
                ' AllDirectories walks the whole tree below strfolder; an error anywhere in it
                ' discards the total.
                fileInfo = dirInfo.GetFiles("*", IO.SearchOption.AllDirectories)
            Else
                fileInfo = dirInfo.GetFiles("*", IO.SearchOption.TopDirectoryOnly)
            End If

            For Each file In fileInfo
                ' Length is in bytes, so the result is the byte total of all listed files.
                totalSize += file.Length
            Next
            Get_DirectorySize = totalSize
        Catch ex As Exception

        End Try
    End Function

#End Region

End Class
