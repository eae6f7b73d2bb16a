Imports System.IO

Module mod_Generic

    ''' <summary>
    ''' Returns every line of the file, or Nothing when the file is missing or reading it throws, so
    ''' callers test for Nothing before looping.
    ''' </summary>
    Private Function Go_ReadFileLines(ByVal FilePathName As String) As String()

        Dim sText() As String = Nothing

        Try

            If File.Exists(FilePathName) Then

                sText = File.ReadAllLines(FilePathName)

            End If

        Catch ex As Exception

            WriteLog(ex.StackTrace)

        End Try

        Return sText

    End Function

    ''' <summary>
    ''' Unregisters and then re-registers one component, returning 0 only when both commands exit
    ''' with code 0 and 1 otherwise. Tipo picks the tool: 0 runs regsvr32 silently, 1 runs the
    ''' regasm in the v2.0.50727 folder and 4 the one in v4.0.30319, both with a type library and
    ''' /codebase. Tipo 2, 3 or any other value runs nothing and gives 1. The PP framework paths
    ''' must be filled first.
    ''' </summary>
    Private Function RegDll(ByVal DLLName As String, ByVal DllPath As String, ByVal Tipo As Integer, Optional ByVal ShowMessages As Boolean = True) As Integer

        Dim iReturnValue As Integer = 1
        Dim result As Integer

        Try

            ' Ensures the folder can be joined to the name, e.g. "C:\Lib" and "Foo.dll" give
            ' "C:\Lib\Foo.dll".
            If Strings.Right(DllPath, 1) <> "\" Then DllPath = DllPath & "\"

            If File.Exists(DllPath & DLLName) Then

                Select Case Tipo

                    Case 0

                        If Not File.Exists(DllPath & DLLName) Then GoTo NotFound

                        result += Go_ExecuteCmd("regsvr32.exe /s /u " + Chr(34) + DllPath & DLLName & Chr(34))

                        result += Go_ExecuteCmd("regsvr32.exe /s " + Chr(34) + DllPath & DLLName & Chr(34))

                        ' Exit codes are summed, so a non-zero code from either the unregister or
                        ' the register leaves the return value at 1.
                        If result = 0 Then iReturnValue = 0

                    Case 1

                        ' The regasm cases need a type library beside the assembly, named by
                        ' swapping ".dll" for ".tlb", e.g. Foo.dll needs Foo.tlb; without it
                        ' nothing runs and the result stays 1.
                        If Not (File.Exists(DllPath & Strings.Replace(DLLName, ".dll", ".tlb")) And File.Exists(DllPath & DLLName)) Then GoTo NotFound

                        result = result + Go_ExecuteCmd(PP.FrameworkInstallPath_v2_0_50727 & "regasm.exe /u " & Chr(34) & DllPath & DLLName & Chr(34) & " /tlb:" & Chr(34) & DllPath & Strings.Replace(DLLName, ".dll", ".tlb") & Chr(34))
                        result = result + Go_ExecuteCmd(PP.FrameworkInstallPath_v2_0_50727 & "regasm.exe " & Chr(34) & DllPath & DLLName & Chr(34) & " /tlb:" & Chr(34) & DllPath & Strings.Replace(DLLName, ".dll", ".tlb") & Chr(34) & " /codebase")

                        If result = 0 Then iReturnValue = 0

                    Case 2

                    Case 3

                    Case 4
                        If (File.Exists(DllPath & Strings.Replace(DLLName, ".dll", ".tlb")) And File.Exists(DllPath & DLLName)) Then

                            result = result + Go_ExecuteCmd(PP.FrameworkInstallPath_v4_0_30319 & "regasm.exe /u " & Chr(34) & DllPath & DLLName & Chr(34) & " /tlb:" & Chr(34) & DllPath & Strings.Replace(DLLName, ".dll", ".tlb") & Chr(34))
                            result = result + Go_ExecuteCmd(PP.FrameworkInstallPath_v4_0_30319 & "regasm.exe " & Chr(34) & DllPath & DLLName & Chr(34) & " /tlb:" & Chr(34) & DllPath & Strings.Replace(DLLName, ".dll", ".tlb") & Chr(34) & " /codebase")

                            If result = 0 Then iReturnValue = 0

                        End If


                End Select

            Else
                ' The batch callers pass ShowMessages as False, so a missing file is not logged
                ' here and only the caller's KO line records it.
                If ShowMessages Then WriteLog("O ficheiro necessário à execução deste modulo não foi detectado. - " & DllPath & DLLName)
NotFound:
            End If

        Catch ex As Exception
            WriteLog(ex.StackTrace)
        End Try

        Return iReturnValue

    End Function

    ''' <summary>
    ''' Handles a command file whose lines have the form Tecnologia;FileName;FilePath, e.g.
    ''' "1;Foo.dll;C:\Lib" calls RegDll("Foo.dll", "C:\Lib", 1). Lines with any other field count
    ''' are skipped without a log entry. Failed registrations still give True; a non-numeric first
    ''' field makes CInt throw, which ends the loop, leaves the file in place and returns False.
    ''' </summary>
    Public Function Go_ProcessSpecifyFiles(ByVal sFile As String) As Boolean

        Dim Result As Integer
        Dim sText() As String
        Dim sCommand() As String

        Dim TotalResult As Integer
        Dim Success As Boolean = False

        Try

            If File.Exists(sFile) Then

                sText = Go_ReadFileLines(sFile)

                If sText IsNot Nothing Then

                    For i As Integer = 0 To sText.Length - 1

                        sCommand = Split(sText(i), ";")

                        'Tem que ter três valores
                        'Tecnologia;FileName;FilePath

                        If sCommand IsNot Nothing AndAlso sCommand.Length = 3 Then

                            'Operação a ser executada
                            Result = RegDll(sCommand(1), sCommand(2), CInt(sCommand(0)), False)

                            TotalResult = TotalResult + Result

                            If Result = 0 Then
                                WriteLog("Dll Registered OK : " & sText(i))
                            Else
                                WriteLog("Dll Registered KO : " & sText(i))
                            End If

                        End If

                    Next

                    ' Once every line is handled, the file gets a yyyyMMddHHmmss suffix and the
                    ' renamed file is deleted, so its commands are not run again on a later pass.
                    My.Computer.FileSystem.RenameFile(sFile, IO.Path.GetFileName(sFile) & Format(Now(), "yyyyMMddHHmmss"))
                    My.Computer.FileSystem.DeleteFile(IO.Path.GetDirectoryName(sFile) & "\" & IO.Path.GetFileName(sFile) & Format(Now(), "yyyyMMddHHmmss"))

                End If

            End If

            Success = True

        Catch ex As Exception
            WriteLog(ex.StackTrace)
        End Try

        Return Success

    End Function

    ''' <summary>
    ''' Follows the same flow as Go_ProcessSpecifyFiles, but each line has two fields,
    ''' Tecnologia;FileName, and the folder is always PP.LocalDirectoryPath, so
    ''' Fill_ProgramProperties must have run first.
    ''' </summary>
    Public Function Go_ProcessSpecifyFiles4JurDir(ByVal sFile As String) As Boolean

        Dim Result As Integer
        Dim sText() As String
        Dim sCommand() As String

        Dim TotalResult As Integer
        Dim Success As Boolean = False

        Try

            If File.Exists(sFile) Then

                sText = Go_ReadFileLines(sFile)

                If sText IsNot Nothing Then

                    For i As Integer = 0 To sText.Length - 1

                        sCommand = Split(sText(i), ";")

                        'Tem que ter dois valores
                        'Tecnologia;FileName

                        If sCommand IsNot Nothing AndAlso sCommand.Length = 2 Then

                            'Operação a ser executada
                            Result = RegDll(sCommand(1), PP.LocalDirectoryPath, CInt(sCommand(0)), False)

                            TotalResult = TotalResult + Result

                            If Result = 0 Then
                                WriteLog("Dll Registered OK : " & sText(i))
                            Else
                                WriteLog("Dll Registered KO : " & sText(i))
                            End If

                        End If

                    Next

                    My.Computer.FileSystem.RenameFile(sFile, IO.Path.GetFileName(sFile) & Format(Now(), "yyyyMMddHHmmss"))
                    My.Computer.FileSystem.DeleteFile(IO.Path.GetDirectoryName(sFile) & "\" & IO.Path.GetFileName(sFile) & Format(Now(), "yyyyMMddHHmmss"))

                End If

            End If

            Success = True

        Catch ex As Exception
            WriteLog(ex.StackTrace)
        End Try

        Return Success

    End Function

    ''' <summary>
    ''' Takes the text before the first space as the program and the rest as its arguments, e.g.
    ''' "regsvr32.exe /s "C:\Lib\Foo.dll"" starts regsvr32.exe with /s "C:\Lib\Foo.dll". Returns 1
    ''' when starting the process throws, as it does for an empty line.
    ''' </summary>
    Public Function Go_ExecuteCmd(ByVal Cmd2Execute As String) As Integer

        Dim iReturnValue As Integer = 1

        Try

            ' The command is logged before it starts, so the log shows what was attempted even
            ' when starting it fails.
            WriteLog(Cmd2Execute)
            ' Waits for the program, so an unregister ends before its register starts, and
            ' returns its exit code.
            Dim Parts() As String = Split(Cmd2Execute, " ", 2)
            Using Proc As Process = Process.Start(New ProcessStartInfo(Parts(0), If(Parts.Length > 1, Parts(1), "")) With {.UseShellExecute = False, .CreateNoWindow = True})
                Proc.WaitForExit()
                iReturnValue = Proc.ExitCode
            End Using

        Catch ex As Exception
            WriteLog(ex.StackTrace)
        End Try

        Return iReturnValue

    End Function

    ''' <summary>
    ''' Runs each line as a full command line and logs OK or KO by its exit code, then renames and
    ''' deletes the file like the other command files. Returns True unless an exception escapes.
    ''' </summary>
    Public Function Go_ProcessCommands(ByVal sFile As String) As Boolean

        Dim Result As Integer
        Dim sText() As String

        Dim TotalResult As Integer
        Dim Success As Boolean = False

        Try

            If File.Exists(sFile) Then

                sText = Go_ReadFileLines(sFile)

                If sText IsNot Nothing Then

                    For i As Integer = 0 To sText.Length - 1

                        Result = Go_ExecuteCmd(sText(i))

                        TotalResult = TotalResult + Result

                        If Result = 0 Then
                            WriteLog("Command Processed OK : " & sText(i))
                        Else
                            WriteLog("Command Processed KO : " & sText(i))
                        End If

                    Next

                    My.Computer.FileSystem.RenameFile(sFile, IO.Path.GetFileName(sFile) & Format(Now(), "yyyyMMddHHmmss"))
                    My.Computer.FileSystem.DeleteFile(IO.Path.GetDirectoryName(sFile) & "\" & IO.Path.GetFileName(sFile) & Format(Now(), "yyyyMMddHHmmss"))

                End If

            End If

            Success = True

        Catch ex As Exception
            WriteLog(ex.StackTrace)
        End Try

        Return Success

    End Function

End Module
