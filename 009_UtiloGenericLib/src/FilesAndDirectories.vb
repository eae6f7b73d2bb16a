' Copies, moves, deletes and measures files in folders, checks a PDF header, and turns text into a
' usable file name. The folder routines share one pattern: list files by mask, update optional
' late-bound progress objects for each file, act on the files that pass a test, and return the
' count acted on, or -1 when a step throws. Progress controls come either as optional arguments
' or, for Go_CopyDirFiles, from the LabProgress and ProgBar fields, which a caller must assign
' beforehand. Go_CopyDirFiles and the routines after it log through Set_log, inherited from
' clsLog.
Imports System.IO

Public Class FilesAndDirectories
    Inherits clsLog

    ' ###################################################################
    ' ##########################      MACROS    #########################
    ' ###################################################################
    Public LabProgress As Object = Nothing
    ''' <summary>
    ''' LabProgress and ProgBar are typed Object, so any control with Text, Maximum and Value
    ''' members can be assigned; those members are resolved by late binding at run time.
    ''' </summary>
    Public ProgBar As Object = Nothing
    ''' <summary>
    ''' Starts with no progress targets, so Go_CopyDirFiles skips all UI updates until a caller
    ''' assigns them.
    ''' </summary>
    Public Sub New()
        Try
            LabProgress = Nothing
            ProgBar = Nothing
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Copies one file and returns 1 on success, or -1 when the source is missing or any step
    ''' throws. The LabProgress and ProgBar parameters hide the fields of the same names, so only
    ''' objects passed in are updated.
    ''' </summary>
    Public Function Go_CopyFile(ByVal SourcePathFile As String, ByVal DestinationPathFile As String, ByVal FOverWrite As Boolean, Optional ByRef LabProgress As Object = Nothing, Optional ByRef ProgBar As Object = Nothing) As Integer
        Go_CopyFile = -1
        Try
            ' The destination folder is created before the source is checked, so a call with a
            ' missing source can still leave an empty folder behind.
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(DestinationPathFile))
            If IO.File.Exists(SourcePathFile) Then
                ' Maximum 1 and then Value 1 show the single file as complete before the copy
                ' starts.
                If Not ProgBar Is Nothing Then ProgBar.Maximum = 1
                Dim fName As String = IO.Path.GetFileName(SourcePathFile)
                If Not ProgBar Is Nothing Then ProgBar.Value = 1
                If Not LabProgress Is Nothing Then LabProgress.text = fName
                ' With FOverWrite False, an existing destination makes this throw, and the Catch
                ' turns that into -1.
                My.Computer.FileSystem.CopyFile(SourcePathFile, DestinationPathFile, FOverWrite)
                Go_CopyFile = 1
            End If

        Catch ex As Exception
            Go_CopyFile = -1
        End Try
    End Function


    ''' <summary>
    ''' Copies top-level files matching fMask into DestinationPath and skips any name that already
    ''' exists there. Returns the number copied, or -1 when SourcePath is missing or a step throws;
    ''' copies made before an exception stay in place.
    ''' </summary>
    Public Function Go_SyncDirFiles(ByVal SourcePath As String, ByVal DestinationPath As String, ByVal fMask As String, Optional ByRef LabProgress As Object = Nothing, Optional ByRef ProgBar As Object = Nothing) As Integer
        Go_SyncDirFiles = -1
        Try
            Dim plist() As String = Nothing
            Dim cCount As Integer = 0
            ' DestinationPath is later joined to the file name by plain concatenation, so it needs
            ' a trailing separator: "D:\out\" plus "a.txt" gives "D:\out\a.txt", while "D:\out"
            ' gives "D:\outa.txt".
            IO.Directory.CreateDirectory(DestinationPath)
            If System.IO.Directory.Exists(SourcePath) Then
                plist = IO.Directory.GetFiles(SourcePath, fMask)
                If Not plist Is Nothing Then
                    If Not ProgBar Is Nothing Then ProgBar.Maximum = plist.Length
                    For c As Integer = 0 To plist.Length - 1
                        Dim fName As String = IO.Path.GetFileName(plist(c))
                        If Not ProgBar Is Nothing Then ProgBar.Value = c + 1
                        If Not LabProgress Is Nothing Then LabProgress.text = fName
                        If Not IO.File.Exists(SourcePath) AndAlso Not IO.File.Exists(DestinationPath & fName) Then
                            IO.File.Copy(plist(c), DestinationPath & fName)
                            cCount += 1
                        End If
                        ' DoEvents lets the form repaint the progress controls between files; it
                        ' also lets other UI events run while the loop is midway.
                        Application.DoEvents()
                    Next
                End If
                ' Only copied files are counted, so the result is 0 when nothing matched or every
                ' name already existed.
                Go_SyncDirFiles = cCount
            End If
        Catch ex As Exception
            Go_SyncDirFiles = -1
        End Try
    End Function

    ''' <summary>
    ''' Moves matching top-level files the same way Go_SyncDirFiles copies them. Names already
    ''' present in the destination are skipped and stay in the source, and the number moved is
    ''' returned.
    ''' </summary>
    Public Function Go_MoveDirFiles(ByVal SourcePath As String, ByVal DestinationPath As String, ByVal fMask As String, Optional ByRef LabDesc As Object = Nothing, Optional ByRef ProgBar As Object = Nothing) As Integer
        Go_MoveDirFiles = -1
        Try
            Dim plist() As String = Nothing
            Dim cCount As Integer = 0
            IO.Directory.CreateDirectory(DestinationPath)
            If System.IO.Directory.Exists(SourcePath) Then
                plist = IO.Directory.GetFiles(SourcePath, fMask)
                If Not plist Is Nothing Then
                    If Not ProgBar Is Nothing Then ProgBar.Maximum = plist.Length
                    For c As Integer = 0 To plist.Length - 1
                        Dim fName As String = IO.Path.GetFileName(plist(c))
                        If Not ProgBar Is Nothing Then ProgBar.Value = c + 1
                        If Not LabDesc Is Nothing Then LabDesc.text = fName
                        If Not IO.File.Exists(SourcePath) AndAlso Not IO.File.Exists(DestinationPath & fName) Then
                            IO.File.Move(plist(c), DestinationPath & fName)
                            cCount += 1
                        End If
                        Application.DoEvents()
                    Next
                End If
                Go_MoveDirFiles = cCount
            End If
        Catch ex As Exception
            Go_MoveDirFiles = -1
        End Try
    End Function

    ''' <summary>
    ''' Moves matching files created before RefDate, replacing any destination file of the same
    ''' name, and returns the number moved.
    ''' </summary>
    Public Function Go_MoveDirFilesOlder(ByVal SourcePath As String, ByVal DestinationPath As String, ByVal fMask As String, ByVal RefDate As String, Optional ByRef LabDesc As Object = Nothing, Optional ByRef ProgBar As Object = Nothing) As Integer
        Go_MoveDirFilesOlder = -1
        Try
            Dim plist() As String = Nothing
            Dim cCount As Integer = 0
            IO.Directory.CreateDirectory(DestinationPath)
            If System.IO.Directory.Exists(SourcePath) Then
                plist = IO.Directory.GetFiles(SourcePath, fMask)
                If Not plist Is Nothing Then
                    If Not ProgBar Is Nothing Then ProgBar.Maximum = plist.Length
                    For c As Integer = 0 To plist.Length - 1
                        Dim fName As String = IO.Path.GetFileName(plist(c))
                        If Not ProgBar Is Nothing Then ProgBar.Value = c + 1
                        If Not LabDesc Is Nothing Then LabDesc.text = fName
                        ' CDate parses RefDate by the current culture, and a string it cannot read
                        ' throws, so the result is -1. The comparison uses the full timestamp, not
                        ' just the day.
                        If Not IO.File.Exists(SourcePath) AndAlso DateTime.Compare(IO.File.GetCreationTimeUtc(plist(c)), CDate(RefDate)) < 0 Then
                            ' The existing target is deleted first because File.Move does not
                            ' overwrite an existing file.
                            If IO.File.Exists(DestinationPath & fName) Then IO.File.Delete(DestinationPath & fName)
                            IO.File.Move(plist(c), DestinationPath & fName)
                            cCount += 1
                        End If
                        Application.DoEvents()
                    Next
                End If
                Go_MoveDirFilesOlder = cCount
            End If
        Catch ex As Exception
            Go_MoveDirFilesOlder = -1
        End Try
    End Function
    ''' <summary>
    ''' Copies, with overwrite, matching files last written before RefDate's day. Unlike the sync
    ''' and move routines, the destination folder is created only when the source folder exists.
    ''' </summary>
    Public Function Go_CopyDirFilesOlder(ByVal SourcePath As String, ByVal DestinationPath As String, ByVal fMask As String, ByVal RefDate As String, Optional ByRef LabDesc As Object = Nothing, Optional ByRef ProgBar As Object = Nothing) As Integer
        Go_CopyDirFilesOlder = -1
        Try
            Dim plist() As String = Nothing
            Dim cCount As Integer = 0
            If System.IO.Directory.Exists(SourcePath) Then
                IO.Directory.CreateDirectory(DestinationPath)
                plist = IO.Directory.GetFiles(SourcePath, fMask)
                If Not plist Is Nothing Then
                    If Not ProgBar Is Nothing Then ProgBar.Maximum = plist.Length
                    For c As Integer = 0 To plist.Length - 1
                        Dim fName As String = IO.Path.GetFileName(plist(c))
                        If Not ProgBar Is Nothing Then ProgBar.Value = c + 1
                        If Not LabDesc Is Nothing Then LabDesc.text = fName
                        ' Both sides are formatted as yyyy-MM-dd text, and string order then
                        ' matches date order. So only the day counts: a file written at any time
                        ' on RefDate's day is not older, while one written the day before is.
                        If Format(IO.File.GetLastWriteTimeUtc(plist(c)), "yyyy-MM-dd") < Format(CDate(RefDate), "yyyy-MM-dd") Then
                            IO.File.Copy(plist(c), DestinationPath & fName, True)
                            cCount += 1
                        End If
                        Application.DoEvents()
                    Next
                End If
                Go_CopyDirFilesOlder = cCount
            End If
        Catch ex As Exception
            Go_CopyDirFilesOlder = -1
        End Try
    End Function

    ''' <summary>
    ''' Deletes matching top-level files last written before RefDate's day and returns the number
    ''' deleted. Returns -1 when the folder is missing or a deletion or parse throws, and any
    ''' earlier deletions are already done.
    ''' </summary>
    Public Function Go_DeleteDirFilesOlder(ByVal SourcePath As String, ByVal fMask As String, ByVal RefDate As String, Optional ByRef LabDesc As Object = Nothing, Optional ByRef ProgBar As Object = Nothing) As Integer
        Go_DeleteDirFilesOlder = -1
        Try
            Dim plist() As String = Nothing
            Dim cCount As Integer = 0
            If System.IO.Directory.Exists(SourcePath) Then
                plist = IO.Directory.GetFiles(SourcePath, fMask)
                If Not plist Is Nothing Then
                    If Not ProgBar Is Nothing Then ProgBar.Maximum = plist.Length
                    For c As Integer = 0 To plist.Length - 1
                        Dim fName As String = IO.Path.GetFileName(plist(c))
                        If Not ProgBar Is Nothing Then ProgBar.Value = c + 1
                        If Not LabDesc Is Nothing Then LabDesc.text = fName
                        ' Uses the same day-only text comparison as Go_CopyDirFilesOlder.
                        If Format(IO.File.GetLastWriteTimeUtc(plist(c)), "yyyy-MM-dd") < Format(CDate(RefDate), "yyyy-MM-dd") Then
                            IO.File.Delete(plist(c))
                            cCount += 1
                        End If
                        Application.DoEvents()
                    Next
                End If
                Go_DeleteDirFilesOlder = cCount
            End If
        Catch ex As Exception
            Go_DeleteDirFilesOlder = -1
        End Try
    End Function

    ''' <summary>
    ''' Sums the byte lengths of the files in strfolder, including every subfolder when SubDirs is
    ''' True. Any exception, such as a missing or unlistable folder, returns 0 rather than a partial
    ''' total.
    ''' </summary>
    Public Function Get_DirectorySize(ByVal strfolder As String, ByVal SubDirs As Boolean) As Long
        Get_DirectorySize = 0
        Try
            Dim lDirSize As Long = 0
            Dim di As DirectoryInfo = New DirectoryInfo(strfolder)
            Dim arrFI() As FileInfo
            If SubDirs Then
                arrFI = di.GetFiles("*", SearchOption.AllDirectories)
            Else
                arrFI = di.GetFiles("*", SearchOption.TopDirectoryOnly)
            End If
            For Each fi As FileInfo In arrFI
                lDirSize += fi.Length
            Next
            Get_DirectorySize = lDirSize
        Catch pEx As Exception
        End Try
    End Function
    ' *********************************************************************************************************************************************
    ' *********************************************************************************************************************************************
    ' *********************************************************************************************************************************************
    ' ******************* PDF FUNCTIONS ***********************************************************************************************************
    ' *********************************************************************************************************************************************
    ' *********************************************************************************************************************************************
    ' *********************************************************************************************************************************************
    Public Function Go_ValidatePdfFileHeader(ByVal filePathName As String) As Boolean
        ' Returns True only when the first text line contains "%PDF" anywhere in it. For an empty
        ' file, ReadLine gives Nothing, Contains throws, and the Catch leaves False; an unreadable
        ' file also yields False.
        Go_ValidatePdfFileHeader = False
        Try
            Using reader As New IO.StreamReader(filePathName)
                Dim line As String
                line = reader.ReadLine
                If Not line.Contains("%PDF") Then
                    Go_ValidatePdfFileHeader = False
                Else
                    Go_ValidatePdfFileHeader = True
                End If
            End Using
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Replaces each of the nine characters in InvalidChars with an underscore, so "a:b?c" becomes
    ''' "a_b_c". On error the input comes back unchanged, whereas Get_FriendlyName returns "".
    ''' </summary>
    Public Function Go_CreateFileFriendlyName(ByVal FName As String) As String
        Go_CreateFileFriendlyName = FName
        Try
            Dim InvalidChars As String = "<>*?|/\:$"
            Dim r As String = FName
            Dim I As Integer
            For I = 1 To Len(InvalidChars)
                If InStr(r, Mid(InvalidChars, I, 1)) > 0 Then
                    r = Replace(r, Mid(InvalidChars, I, 1), "_")
                End If
            Next I
            Go_CreateFileFriendlyName = r
        Catch pEx As Exception
        End Try
    End Function


    ''' <summary>
    ''' Copies files matching fMask, optionally from subfolders too, into DestinationPath with the
    ''' same relative folder layout, logging each step. Returns the number copied, or -1 when the
    ''' source is missing or a step throws. Progress goes to the fields, not to arguments.
    ''' </summary>
    Public Function Go_CopyDirFiles(ByVal SourcePath As String, ByVal DestinationPath As String, ByVal fMask As String, ByVal Overwrite As Boolean, ByVal SubDirs As Boolean) As Integer
        Go_CopyDirFiles = -1
        Try
            Dim plist() As String = Nothing
            Dim cCount As Integer = 0
            Set_log(-1, "Base Directories «" & SourcePath & " -> " & DestinationPath & "»", clsLog.eLogType.elt_Info)
            If System.IO.Directory.Exists(SourcePath) Then
                Set_log(-1, "Directoria de origem detectada «" & SourcePath & "»", clsLog.eLogType.elt_Info)
                ' IIf returns Object, which is converted to SearchOption for this call by late
                ' binding.
                plist = IO.Directory.GetFiles(SourcePath, fMask, IIf(SubDirs, IO.SearchOption.AllDirectories, IO.SearchOption.TopDirectoryOnly))

                If Not plist Is Nothing Then
                    If Not ProgBar Is Nothing Then ProgBar.Maximum = plist.Length
                    For c As Integer = 0 To plist.Length - 1
                        Dim fName As String = IO.Path.GetFileName(plist(c))
                        If Not ProgBar Is Nothing Then ProgBar.Value = c + 1
                        If Not LabProgress Is Nothing Then LabProgress.text = fName
                        If IO.File.Exists(plist(c)) Then
                            ' txh is the relative folder, found by removing SourcePath and the
                            ' file name from the full path. With SourcePath "C:\src" and file
                            ' "C:\src\a\f.txt", txh is "\a\", so DestinationPath "D:\dst" gives
                            ' "D:\dst\a\f.txt"; a top-level file gives "\". Both paths should
                            ' therefore agree on having or not having a trailing separator.
                            Dim txh As String = Replace(Replace(plist(c), SourcePath, ""), fName, "")
                            If Not IO.Directory.Exists(DestinationPath & txh) Then
                                IO.Directory.CreateDirectory(DestinationPath & txh)
                                Set_log(-1, "Directoria criada«" & DestinationPath & txh & "»", clsLog.eLogType.elt_Info)
                            Else
                                Set_log(-1, "Directoria detectada«" & DestinationPath & txh & "»", clsLog.eLogType.elt_Info)
                            End If
                            ' Copies when the target is absent or Overwrite is True. With
                            ' Overwrite False, an existing target is logged as not copied and is
                            ' not counted.
                            If (Not IO.File.Exists(DestinationPath & txh & fName)) Or Overwrite Then

                                IO.File.Copy(plist(c), DestinationPath & txh & fName, Overwrite)
                                cCount += 1
                                Set_log(-1, "Ficheiro copiado«" & plist(c) & " -> " & DestinationPath & txh & fName & "»", clsLog.eLogType.elt_Info)
                            Else
                                Set_log(-1, "Ficheiro não copiado«" & plist(c) & " -> " & DestinationPath & txh & fName & "»", clsLog.eLogType.elt_Info)
                            End If
                        Else
                            Set_log(-1, "Ficheiro não detectado«" & plist(c) & "»", clsLog.eLogType.elt_Warnings)
                        End If
                        Application.DoEvents()
                    Next
                Else
                    Set_log(-1, "Sem ficheiros detectados para transição«" & SourcePath & "»", clsLog.eLogType.elt_Errors)
                End If
                Go_CopyDirFiles = cCount
            Else
                Set_log(-1, "Directoria de origem não detectada «" & SourcePath & "»", clsLog.eLogType.elt_Errors)
            End If
        Catch ex As Exception
            Go_CopyDirFiles = -1
            Set_log(-1, ex.ToString, clsLog.eLogType.elt_Errors)
        End Try
    End Function
    ''' <summary>
    ''' Returns True when sPath already exists, or when it is created and then found. Otherwise
    ''' returns False and logs an error.
    ''' </summary>
    Public Function Go_CreateDirectory(ByVal sPath As String) As Boolean
        Go_CreateDirectory = False
        Try
            Set_log(-1, "Base Directory «" & sPath & "»", clsLog.eLogType.elt_Info)
            If System.IO.Directory.Exists(sPath) Then
                Set_log(-1, "Directoria já existente «" & sPath & "»", clsLog.eLogType.elt_Info)
                Go_CreateDirectory = True
            Else
                Set_log(-1, "Directoria não existente «" & sPath & "»", clsLog.eLogType.elt_Info)
                System.IO.Directory.CreateDirectory(sPath)
                ' The second check confirms the folder is really there, rather than relying on
                ' CreateDirectory not throwing.
                If System.IO.Directory.Exists(sPath) Then
                    Set_log(-1, "Directoria criada «" & sPath & "»", clsLog.eLogType.elt_Info)
                    Go_CreateDirectory = True
                Else
                    Set_log(-1, "Directoria não criada «" & sPath & "»", clsLog.eLogType.elt_Errors)
                End If
            End If
        Catch ex As Exception
            Go_CreateDirectory = False
            Set_log(-1, ex.ToString, clsLog.eLogType.elt_Errors)
        End Try
    End Function
    ''' <summary>
    ''' Lists files in DirPath that match SearchPathern. AlDirs is converted to SearchOption, so 0
    ''' means top folder only and 1 means all subfolders.
    ''' </summary>
    Public Function Get_DirFilesList(ByVal DirPath As String, ByVal SearchPathern As String, Optional ByVal AlDirs As Integer = 0) As String()
        Get_DirFilesList = Nothing
        Try
            Get_DirFilesList = Nothing
            ' The array is sized before GetFiles runs, so on failure callers get a one-element
            ' array holding Nothing instead of Nothing.
            ReDim Get_DirFilesList(0)
            Get_DirFilesList = IO.Directory.GetFiles(DirPath, SearchPathern, AlDirs)
        Catch ex As Exception
            Set_log(-1, ex.ToString, clsLog.eLogType.elt_Errors)
        End Try
    End Function
    ''' <summary>
    ''' Returns the extension with its leading dot, such as ".pdf" for "x.pdf". Returns "" when
    ''' there is no extension or on error, which is logged.
    ''' </summary>
    Public Function Get_FileExtension(ByVal FilePath As String) As String
        Get_FileExtension = ""
        Try
            Get_FileExtension = IO.Path.GetExtension(FilePath)
        Catch ex As Exception
            Set_log(-1, ex.ToString, clsLog.eLogType.elt_Errors)
        End Try
    End Function
    ''' <summary>
    ''' Uses the same underscore replacement as Go_CreateFileFriendlyName, but returns "" and logs
    ''' when an error occurs.
    ''' </summary>
    Public Function Get_FriendlyName(ByVal fName As String) As String
        Get_FriendlyName = ""
        Try
            Dim InvalidChars As String = "<>*?|/\:$"
            Dim r As String = fName
            Dim I As Integer
            For I = 1 To Len(InvalidChars)
                If InStr(r, Mid(InvalidChars, I, 1)) > 0 Then
                    r = Replace(r, Mid(InvalidChars, I, 1), "_")
                End If
            Next I
            Get_FriendlyName = r
        Catch ex As Exception
            Set_log(-1, ex.ToString, clsLog.eLogType.elt_Errors)
        End Try
    End Function
End Class
