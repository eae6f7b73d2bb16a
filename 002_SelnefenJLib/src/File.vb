''' <summary>
''' Wraps System.IO and VB file-system calls so that failures reach callers as classic Err.Raise
''' errors rather than .NET exceptions. Some methods re-raise whatever Err.Number VB derived from
''' the caught exception, while others map specific exception types to fixed numbers such as 5, 52,
''' 53, 55, 58, 75 and 76. FileWrite and FileWriteBinary call DirectoryName and then DirectoryMake,
''' so the target folder exists before the file is opened. FilesInFolderToArray feeds FileKillByType
''' and, when asked, strips paths through FileName. FileVersion fills the nested SelnefenFileVersion
''' structure, using FileVersionClear for the empty and failure states.
''' </summary>
Public Class File

    Public Function DirectoriesInDirectoryToArray(ByVal cFolder As String, ByRef aFoldersInFolder As String()) As Boolean
        DirectoriesInDirectoryToArray = False
        Try
            ' Clearing the ByRef array first means that if GetDirectories throws, the caller gets
            ' Nothing instead of whatever array it passed in.
            aFoldersInFolder = Nothing
            aFoldersInFolder = System.IO.Directory.GetDirectories(cFolder)
            DirectoriesInDirectoryToArray = True
        Catch ex As Exception
            ' Inside a Catch block VB fills Err from the exception, so this re-raises with the
            ' number and text VB derived from the .NET exception type.
            Err.Raise(Err.Number, , Err.Description)
        End Try
    End Function

    Public Function DirectoryExist(ByVal cFolderName As String) As Boolean
        Try
            DirectoryExist = System.IO.Directory.Exists(cFolderName)
        Catch ex As Exception
            Err.Raise(Err.Number, , Err.Description)
        End Try
    End Function

    ''' <summary>
    ''' Only IOException becomes an Err error. A bad path (ArgumentException) or a folder that is
    ''' already gone is ignored silently, and other exception types propagate unchanged.
    ''' </summary>
    Public Sub DirectoryKill(ByVal Path As String)
        Try
            My.Computer.FileSystem.DeleteDirectory(Path, FileIO.DeleteDirectoryOption.DeleteAllContents)

        Catch ex As ArgumentException

        Catch ex As System.IO.DirectoryNotFoundException

        Catch ex As System.IO.IOException
            Err.Raise(Err.Number, , Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' CreateDirectory creates every missing level and returns normally if the folder already
    ''' exists. FileNotFoundException derives from IOException, so its Catch must stay above the
    ''' IOException one or it would never be reached.
    ''' </summary>
    Public Sub DirectoryMake(ByVal Path As String)
        Try
            System.IO.Directory.CreateDirectory(Path)
        Catch ex As ArgumentException
            Err.Raise(52, , "Path is not specified or is empty")

        Catch ex As System.IO.FileNotFoundException
            Err.Raise(76, , "Directory does not exist")

        Catch ex As System.IO.IOException
            Err.Raise(75, , "Target directory contains files.")

        End Try
    End Sub

    ''' <summary>
    ''' For a bare name such as "log.txt" this returns "", and for a root path it returns Nothing.
    ''' The write methods test for both before calling DirectoryMake.
    ''' </summary>
    Public Function DirectoryName(ByVal cFile As String) As String
        DirectoryName = System.IO.Path.GetDirectoryName(cFile)
    End Function

    Public Sub FileAttributesToNormal(ByVal cFile As String)
        Try
            System.IO.File.SetAttributes(cFile, IO.FileAttributes.Normal)
        Catch ex As Exception
            Err.Raise(Err.Number, , Err.Description)
        End Try
    End Sub

    Public Sub FileCopy(ByVal Source As String, ByVal Destination As String)
        Try
            System.IO.File.Copy(Source, Destination)
        Catch ex As ArgumentException
            Err.Raise(52, , "Source or Destination is invalid or not specified")

        Catch ex As System.IO.FileNotFoundException
            Err.Raise(53, , "File does not exist")

        Catch ex As System.IO.IOException
            Err.Raise(55, , "File is already open")

        End Try
    End Sub

    ''' <summary>
    ''' Returns the creation time, not the last write time. A missing file is thrown explicitly here
    ''' so that it maps to error 53 through the Catch below.
    ''' </summary>
    Public Function FileDateTime(ByVal PathName As String) As System.DateTime
        Try
            Dim oFileInfo As System.IO.FileInfo
            oFileInfo = New System.IO.FileInfo(PathName)
            If (oFileInfo.Exists = False) Then Throw New System.IO.FileNotFoundException("File does not exist", PathName)
            FileDateTime = oFileInfo.CreationTime
        Catch ex As System.IO.FileNotFoundException
            Err.Raise(53, , "File does not exist")

        End Try
    End Function

    ''' <summary>
    ''' FileInfo.Length throws FileNotFoundException for a missing file, which becomes error 53.
    ''' Other failures propagate as exceptions.
    ''' </summary>
    Public Function FileLen(ByVal PathName As String) As Long
        Try
            Dim oFileInfo As System.IO.FileInfo
            oFileInfo = New System.IO.FileInfo(PathName)
            FileLen = oFileInfo.Length
        Catch ex As System.IO.FileNotFoundException
            Err.Raise(53, , "File does not exist")

        End Try
    End Function

    ''' <summary>
    ''' Same call and error mapping as FileMove. IOException, which covers an existing NewPath,
    ''' becomes 58, and the specific FileNotFoundException is caught before it.
    ''' </summary>
    Public Sub FileRename(ByVal OldPath As String, ByVal NewPath As String)
        Try
            System.IO.File.Move(OldPath, NewPath)
        Catch ex As ArgumentException
            Err.Raise(5, , "Pathname is invalid")

        Catch ex As System.IO.FileNotFoundException
            Err.Raise(53, , "OldPath file does not exist")

        Catch ex As System.IO.IOException
            Err.Raise(58, , "NewPath file already exists")

        End Try
    End Sub

    Public Function FileExist(ByVal PathName As String) As Boolean
        Try
            FileExist = System.IO.File.Exists(PathName)
        Catch ex As Exception
            Err.Raise(Err.Number, , Err.Description)
        End Try
    End Function

    ''' <summary>
    ''' cFileType is a GetFiles search pattern such as "*.txt". The function returns True only when
    ''' the listing succeeds; otherwise the ByRef array stays Nothing and an Err error is raised.
    ''' </summary>
    Public Function FilesInFolderToArray(ByVal cFolder As String, ByVal cFileType As String, ByRef aFilesInFolder As String(), Optional ByVal IncludeFullPath As Boolean = True) As Boolean
        FilesInFolderToArray = False
        Try
            aFilesInFolder = Nothing
            aFilesInFolder = System.IO.Directory.GetFiles(cFolder, cFileType)
            If (IncludeFullPath = False) Then
                RemoveFullPathFromFiles(aFilesInFolder)
            End If
            FilesInFolderToArray = True
        Catch ex As Exception
            Err.Raise(Err.Number, , Err.Description)
        End Try
    End Function

    ''' <summary>
    ''' Arrays are reference types, so even ByVal the loop overwrites the caller's elements in
    ''' place, e.g. "C:\a\b.txt" becomes "b.txt". Errors are swallowed and leave any remaining
    ''' entries unchanged.
    ''' </summary>
    Private Sub RemoveFullPathFromFiles(ByVal aFilesInFolder As String())
        Try
            For i As Integer = 0 To aFilesInFolder.GetUpperBound(0) Step 1
                aFilesInFolder(i) = FileName(aFilesInFolder(i))
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Deletes every file matching the pattern, e.g. "*.tmp". All errors are swallowed, so the
    ''' first failing delete stops the loop silently and leaves the files deleted before it gone.
    ''' </summary>
    Public Sub FileKillByType(ByVal cFolder As String, ByVal cFileType As String)
        Try
            Dim aFiles As String()
            aFiles = Nothing
            If (FilesInFolderToArray(cFolder, cFileType, aFiles) = True) Then
                ' For an empty listing UBound is -1, so nTotFiles is 0 and the loop does not run.
                Dim nTotFiles As Long = UBound(aFiles) + 1
                For i As Long = 0 To nTotFiles - 1 Step 1
                    FileSystem.Kill(aFiles(i))
                Next
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Maps FileNotFoundException to 53 and other IOExceptions, such as a file in use, to 55. The
    ''' specific type is caught first.
    ''' </summary>
    Public Sub FileKill(ByVal FileName As String)
        Try
            System.IO.File.Delete(FileName)
        Catch ex As System.IO.FileNotFoundException
            Err.Raise(53, , "Target file not found.")

        Catch ex As System.IO.IOException
            Err.Raise(55, , "Target file is open.")

        End Try
    End Sub

    ''' <summary>
    ''' ArgumentException (invalid path) maps to 5, FileNotFoundException to 53, and any other
    ''' IOException, including an existing NewPath, to 58.
    ''' </summary>
    Public Sub FileMove(ByVal OldPath As String, ByVal NewPath As String)
        Try
            System.IO.File.Move(OldPath, NewPath)
        Catch ex As ArgumentException
            Err.Raise(5, , "Pathname is invalid")

        Catch ex As System.IO.FileNotFoundException
            Err.Raise(53, , "OldPath file does not exist")

        Catch ex As System.IO.IOException
            Err.Raise(58, , "NewPath file already exists")

        End Try
    End Sub

    Public Function FileName(ByVal cFile As String) As String
        FileName = System.IO.Path.GetFileName(cFile)
    End Function

    Public Function FileNameWithoutExtension(ByVal cFile As String) As String
        FileNameWithoutExtension = System.IO.Path.GetFileNameWithoutExtension(cFile)
    End Function

    ''' <summary>
    ''' The result includes the dot and covers only the last suffix: "a.tar.gz" gives ".gz", while
    ''' FileNameWithoutExtension gives "a.tar".
    ''' </summary>
    Public Function FileNameExtension(ByVal cFile As String) As String
        FileNameExtension = System.IO.Path.GetExtension(cFile)
    End Function

    ''' <summary>
    ''' On success the version parts are copied as strings, e.g. file version 2.1.30 gives Descricao
    ''' "(Versão 2.1 Build 30)". Any failure returns empty parts with the "not available"
    ''' description instead of raising.
    ''' </summary>
    Public Function FileVersion(ByRef cFileName As String) As SelnefenFileVersion
        Dim oVersaoTmp As New SelnefenFileVersion
        Dim oVersao As New SelnefenFileVersion
        FileVersionClear(oVersaoTmp)
        Try
            Dim oFileVersion As System.Diagnostics.FileVersionInfo
            oFileVersion = System.Diagnostics.FileVersionInfo.GetVersionInfo(cFileName)
            oVersaoTmp.Descricao = "(Versão " & CStr(oFileVersion.FileMajorPart) & "." &
                                    CStr(oFileVersion.FileMinorPart) & " Build " &
                                    CStr(oFileVersion.FileBuildPart) & ")"
            oVersaoTmp.MajorPart = CStr(oFileVersion.FileMajorPart)
            oVersaoTmp.MinorPart = CStr(oFileVersion.FileMinorPart)
            oVersaoTmp.BuildPart = CStr(oFileVersion.FileBuildPart)

            oFileVersion = Nothing

            FileVersion = oVersaoTmp

        Catch ex As Exception
            FileVersionClear(oVersaoTmp, True)
            FileVersion = oVersaoTmp
        End Try
    End Function

    ''' <summary>
    ''' Resets every field to "". The optional flag puts the unavailable text into Descricao, which
    ''' is how FileVersion marks a failed lookup.
    ''' </summary>
    Private Sub FileVersionClear(ByRef oVersao As SelnefenFileVersion, Optional ByVal lIncludeVersaoNaoEstaDisponivel As Boolean = False)
        On Error Resume Next
        If (lIncludeVersaoNaoEstaDisponivel = True) Then
            oVersao.Descricao = "Versão não está disponível"
        Else
            oVersao.Descricao = ""
        End If
        oVersao.MajorPart = ""
        oVersao.MinorPart = ""
        oVersao.BuildPart = ""
    End Sub

    ''' <summary>
    ''' A blank or whitespace name returns without doing anything. With lOverWriteFile set,
    ''' FileMode.Create truncates the file; otherwise Append adds to it or creates it. The text is
    ''' encoded with the system default code page, and any failure becomes error 5.
    ''' </summary>
    Public Sub FileWrite(ByVal FileName As String, ByVal cText As String, Optional ByVal lOverWriteFile As Boolean = False)
        Dim oStreamWriter As System.IO.StreamWriter
        If (FileName.Trim() = "") Then Exit Sub
        Try
            Dim cDir As String = Me.DirectoryName(FileName)
            If (String.IsNullOrEmpty(cDir) = False) Then Me.DirectoryMake(cDir)
            If (lOverWriteFile = True) Then
                oStreamWriter = New System.IO.StreamWriter(System.IO.File.Open(FileName, System.IO.FileMode.Create), System.Text.Encoding.Default)
            Else
                oStreamWriter = New System.IO.StreamWriter(System.IO.File.Open(FileName, System.IO.FileMode.Append), System.Text.Encoding.Default)
            End If
            oStreamWriter.Write(cText)
            oStreamWriter.Flush()
        Catch ex As Exception
            Err.Raise(5, , "File could not be created or written to")
        Finally
            ' Closing the writer also closes the FileStream it wraps, releasing the file even when
            ' Write failed.
            If (oStreamWriter Is Nothing = False) Then
                oStreamWriter.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' BinaryWriter.Write(String) stores a length prefix followed by the encoded bytes, which is
    ''' the format ReadString in FileReadBinary expects. Appending therefore stores one prefixed
    ''' record per call.
    ''' </summary>
    Public Sub FileWriteBinary(ByVal FileName As String, ByVal cText As String, Optional ByVal lOverWriteFile As Boolean = False)
        Dim oStreamWriter As System.IO.BinaryWriter
        If (FileName.Trim() = "") Then Exit Sub
        Try
            Dim cDir As String = Me.DirectoryName(FileName)
            If (String.IsNullOrEmpty(cDir) = False) Then Me.DirectoryMake(cDir)
            If (lOverWriteFile = True) Then
                oStreamWriter = New System.IO.BinaryWriter(System.IO.File.Open(FileName, System.IO.FileMode.Create), System.Text.Encoding.Default)
            Else
                oStreamWriter = New System.IO.BinaryWriter(System.IO.File.Open(FileName, System.IO.FileMode.Append), System.Text.Encoding.Default)
            End If
            oStreamWriter.Write(cText)
        Catch ex As Exception
            Err.Raise(5, , "File could not be created or written to")
        Finally
            If (oStreamWriter Is Nothing = False) Then
                oStreamWriter.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' StreamReader honours a byte order mark if one is present and falls back to the default code
    ''' page otherwise. Any failure, including a missing file, raises error 5.
    ''' </summary>
    Public Function FileRead(ByVal FileName As String) As String
        Dim oStreamReader As System.IO.StreamReader
        Dim cText As String = ""
        Try
            oStreamReader = New System.IO.StreamReader(FileName, System.Text.Encoding.Default)
            cText = oStreamReader.ReadToEnd()
        Catch ex As Exception
            Err.Raise(5, , "File could not be created or written to")
        Finally
            If (oStreamReader Is Nothing = False) Then
                oStreamReader.Close()
            End If
        End Try
        Return cText
    End Function

    ''' <summary>
    ''' Same as the overload above, but the caller chooses the fallback encoding.
    ''' </summary>
    Public Function FileRead(ByVal FileName As String, ByVal Encoding As System.Text.Encoding) As String
        Dim oStreamReader As System.IO.StreamReader
        Dim cText As String = ""
        Try
            oStreamReader = New System.IO.StreamReader(FileName, Encoding)
            cText = oStreamReader.ReadToEnd()
        Catch ex As Exception
            Err.Raise(5, , "File could not be created or written to")
        Finally
            If (oStreamReader Is Nothing = False) Then
                oStreamReader.Close()
            End If
        End Try
        Return cText
    End Function

    Public Function FileReadBinary(ByVal FileName As String) As String
        Dim oStreamReader As System.IO.BinaryReader
        Dim cText As String = ""
        Try
            ' ReadString reads a single length-prefixed string, so a file holding several appended
            ' records returns only the first one.
            oStreamReader = New System.IO.BinaryReader(System.IO.File.Open(FileName, System.IO.FileMode.Open), System.Text.Encoding.Default)
            cText = oStreamReader.ReadString
        Catch ex As Exception
            Err.Raise(5, , "File could not be created or written to")
        Finally
            If (oStreamReader Is Nothing = False) Then
                oStreamReader.Close()
            End If
        End Try
        Return cText
    End Function

    ''' <summary>
    ''' Same as the overload above with a caller-chosen encoding, which must match the one used when
    ''' the file was written.
    ''' </summary>
    Public Function FileReadBinary(ByVal FileName As String, ByVal Encoding As System.Text.Encoding) As String
        Dim oStreamReader As System.IO.BinaryReader
        Dim cText As String = ""
        Try
            oStreamReader = New System.IO.BinaryReader(System.IO.File.Open(FileName, System.IO.FileMode.Open), Encoding)
            cText = oStreamReader.ReadString
        Catch ex As Exception
            Err.Raise(5, , "File could not be created or written to")
        Finally
            If (oStreamReader Is Nothing = False) Then
                oStreamReader.Close()
            End If
        End Try
        Return cText
    End Function

    ''' <summary>
    ''' Holds version numbers as strings, so "" in the parts means no version could be read.
    ''' </summary>
    Public Structure SelnefenFileVersion
        Dim Descricao As String
        Dim MajorPart As String
        Dim MinorPart As String
        Dim BuildPart As String
    End Structure
End Class
