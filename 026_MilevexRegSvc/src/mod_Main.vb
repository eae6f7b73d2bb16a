''' <summary>
''' Holds the program-wide settings in PP and the logging routine the other module calls.
''' Fill_ProgramProperties must run before anything reads PP: it sets the log location first, then
''' reads the install folder, remote path and .NET Framework root from the local machine registry
''' and builds the regasm folders and command file paths from them. Each registry lookup catches its
''' own errors, logs them and returns an empty string, so a missing key leaves the dependent paths
''' relative instead of stopping start-up.
''' </summary>
Module mod_Main

#Region "Declarations"

    Public mLogFile As String
    Public PP As sProgramProperties

#End Region

#Region "Methodos"

    ''' <summary>
    ''' Appends a timestamped entry and a blank line to a daily file named by the yyyy-MM-dd_ day
    ''' stamp followed by LogFileName, so each day starts a new file.
    ''' </summary>
    Public Sub WriteLog(ByVal pMsg As String)

        pMsg = Format(Now, "yyyy-MM-dd HH:mm:ss : ") + pMsg + vbCrLf & vbCrLf

        FileIO.FileSystem.WriteAllText(PP.LogFile.LogFilePath & Format(Now(), "yyyy-MM-dd_") & PP.LogFile.LogFileName, pMsg, True)

    End Sub

    ''' <summary>
    ''' The log location is set before the lookups so that any errors they log go to the program
    ''' folder. Returns False only if an exception escapes here, since each lookup handles its own.
    ''' </summary>
    Public Function Fill_ProgramProperties() As Boolean

        Dim Success As Boolean = False

        Try

            PP.LogFile.LogFileName = "Milevex.RegSvc.Log"
            PP.LogFile.LogFilePath = My.Application.Info.DirectoryPath & "\"

            PP.LocalDirectoryPath = Get_InstalationPath4("Selnefen MileVex")

            PP.RemoteDirectoryPath = Get_RemotePath()

            PP.FrameworkInstallPath = Get_InstalationPathDotNetFrameWork()
            ' RegDll appends "regasm.exe" directly to these, so each one ends in a backslash.
            PP.FrameworkInstallPath_v2_0_50727 = PP.FrameworkInstallPath & "v2.0.50727\"
            PP.FrameworkInstallPath_v4_0_30319 = PP.FrameworkInstallPath & "v4.0.30319\"

            PP.Files2Process.RawFile = PP.LocalDirectoryPath & "RawFile2Process.jus"
            PP.Files2Process.FileSpecifyDll = PP.LocalDirectoryPath & "FileSpecifyDll.jus"
            PP.Files2Process.FileSpecifyDll4JurDir = PP.LocalDirectoryPath & "FileSpecifyDll4JurDir.jus"

            Success = True

        Catch ex As Exception
            WriteLog(ex.ToString)
        End Try

        Return Success

    End Function

    ''' <summary>
    ''' Scans every uninstall entry under HKLM and returns the InstallLocation, with a trailing
    ''' backslash added, of the entry whose DisplayName equals Description. The loop does not stop
    ''' at a match, so the last matching entry wins. Returns "" when nothing matches or the key
    ''' cannot be read.
    ''' </summary>
    Public Function Get_InstalationPath4(ByVal Description As String) As String

        Dim sPath As String = ""

        Try

            Dim keys As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall"
            Dim key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(keys)

            For Each subkey As String In key.GetSubKeyNames()

                Dim programKey As Microsoft.Win32.RegistryKey = key.OpenSubKey(subkey)

                Using programKey

                    If Not IsDBNull(programKey.GetValue("DisplayName")) Then
                        If programKey.GetValue("DisplayName") = Description Then
                            If programKey.GetValue("InstallLocation") IsNot Nothing Then
                                sPath = programKey.GetValue("InstallLocation")

                                If Strings.Right(sPath, 1) <> "\" Then sPath = sPath & "\"

                            End If
                        End If
                    End If

                End Using

                programKey.Close()

            Next

            key.Close()

        Catch ex As Exception
            WriteLog(ex.ToString)
        End Try

        Return sPath

    End Function

    Public Function Get_InstalationPathDotNetFrameWork() As String

        Dim sPath As String = ""

        Try

            Dim keys As String = "SOFTWARE\Microsoft\.NETFramework"
            Dim key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(keys)

            If Not IsDBNull(key.GetValue("InstallRoot")) Then sPath = key.GetValue("InstallRoot")

            key.Close()

        Catch ex As Exception
            WriteLog(ex.ToString)
        End Try

        Return sPath

    End Function

    Public Function Is64BitsOS() As Boolean

        Dim BitsValue As Integer = 0
        Dim IsOS64Bits As Boolean = False

        ' Judged by the pointer size of the running process: 4 bytes give 32 and 8 bytes give 64.
        BitsValue = Runtime.InteropServices.Marshal.SizeOf(GetType(IntPtr)) * 8

        If BitsValue = 32 Then
            IsOS64Bits = False
        ElseIf BitsValue = 64 Then
            IsOS64Bits = True
        End If

        Return IsOS64Bits

    End Function

    Public Function Get_RemotePath() As String

        Dim sPath As String = ""

        Try

            Dim keys As String

            ' On a 64-bit result the key is read under Wow6432Node, where HKLM\SOFTWARE entries of
            ' 32-bit programs are kept.
            If Is64BitsOS() Then
                keys = "SOFTWARE\Wow6432Node\Selnefen\Milevex"
            Else
                keys = "SOFTWARE\Selnefen\Milevex"
            End If

            Dim key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(keys)

            If Not IsDBNull(key.GetValue("RemotePath")) Then sPath = key.GetValue("RemotePath")

            key.Close()

        Catch ex As Exception
            WriteLog(ex.ToString)
        End Try

        Return sPath

    End Function

#End Region

#Region "Structures"

    Public Structure sFiles2Process

        Dim RawFile As String
        Dim FileSpecifyDll As String
        Dim FileSpecifyDll4JurDir As String

    End Structure

    Public Structure sLogFile

        Dim LogFilePath As String
        Dim LogFileName As String

    End Structure

    Public Structure sProgramProperties

        Dim LogFile As sLogFile
        Dim LocalDirectoryPath As String
        Dim RemoteDirectoryPath As String
        Dim FrameworkInstallPath As String
        Dim FrameworkInstallPath_v2_0_50727 As String
        Dim FrameworkInstallPath_v4_0_30319 As String
        Dim Files2Process As sFiles2Process

    End Structure

#End Region

End Module
