Imports NUnit.Framework
Imports System.IO

' 026 RegSvc, the registration service: start, one timer pass over the three command files of the
' install folder (from the registry that setup seeds) and stop, with the Windows programs it calls
' replaced by the stand-ins of stubs/Windows, which log their arguments.
<TestFixture>
Public Class RegSvcTests
    Inherits TestBase

    <Test>
    Public Sub OneTimerPass_RunsTheCommandFilesLogsThemAndRemovesThem()
        Dim install As String = DataFolder() & "INSTALL/"
        Dim calls As String = WorkDir & "calls.log"
        Dim windows As String = Path.GetFullPath(Path.Combine(DataFolder(), "..", "stubs", "Windows"))
        ' The programs found through PATH append their arguments to this file.
        Environment.SetEnvironmentVariable("WINDOWS_COMMANDS_LOG", calls)
        ' The folder that stubs/Windows provides is put first on PATH, so the commands run there
        ' resolve to it.
        Environment.SetEnvironmentVariable("PATH", Path.Combine(windows, "bin") & ":" & Environment.GetEnvironmentVariable("PATH"))
        Dim dlls As String = WorkDir & "dlls/"
        Directory.CreateDirectory(dlls)
        ' Empty files stand for libraries and type libraries that exist. none.dll is left absent.
        For Each f In {dlls & "a.dll", dlls & "a.tlb", install & "j.dll", install & "j.tlb"}
            File.WriteAllText(f, "")
        Next
        ' A command that starts and fails ("false" exits with 1).
        File.WriteAllLines(install & "RawFile2Process.jus", {"net start ""Milevex RegSvc""", "false"})
        ' A library that is not there, then one of each technology.
        File.WriteAllLines(install & "FileSpecifyDll.jus", {"0;none.dll;" & dlls, "0;a.dll;" & dlls, "1;a.dll;" & dlls, "4;a.dll;" & dlls})
        ' This line has no folder, so the expected calls take the library from the install folder.
        File.WriteAllLines(install & "FileSpecifyDll4JurDir.jus", {"4;j.dll"})

        ' The service log sits next to the service assembly and is named by today's date. It is
        ' deleted first, so the asserts read this run only.
        Dim log As String = Path.Combine(Path.GetDirectoryName(GetType(Milevex.RegSvc.RegisterService).Assembly.Location), Format(Now, "yyyy-MM-dd_") & "Milevex.RegSvc.Log")
        If File.Exists(log) Then File.Delete(log)
        Dim svc As New Milevex.RegSvc.RegisterService
        CallMember(svc, "OnStart", New Object() {New String() {}})
        ' The timer is stopped right after OnStart so that the pass below, called directly, is the
        ' only one.
        DirectCast(svc.GetType().GetField("mvTimer", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(svc), Timers.Timer).Stop()
        CallMember(svc, "mvTimer_Elapsed", Nothing, Nothing)
        ' Stopped again after the pass so that no second pass runs before OnStop.
        DirectCast(svc.GetType().GetField("mvTimer", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(svc), Timers.Timer).Stop()
        CallMember(svc, "OnStop")

        Dim v2 As String = Path.Combine(windows, "Framework", "v2.0.50727", "regasm.exe"), v4 As String = Path.Combine(windows, "Framework", "v4.0.30319", "regasm.exe")
        Dim regsvr32 As String = Path.Combine(windows, "bin", "regsvr32.exe"), dll As String = dlls & "\a.dll", tlb As String = "/tlb:" & dlls & "\a.tlb"
        Dim expected As String() = {
            Path.Combine(windows, "bin", "net") & " [start] [Milevex RegSvc]",
            regsvr32 & " [/s] [/u] [" & dll & "]", regsvr32 & " [/s] [" & dll & "]",
            v2 & " [/u] [" & dll & "] [" & tlb & "]", v2 & " [" & dll & "] [" & tlb & "] [/codebase]",
            v4 & " [/u] [" & dll & "] [" & tlb & "]", v4 & " [" & dll & "] [" & tlb & "] [/codebase]",
            v4 & " [/u] [" & install & "\j.dll] [/tlb:" & install & "\j.tlb]", v4 & " [" & install & "\j.dll] [/tlb:" & install & "\j.tlb] [/codebase]"}
        ' Polls every 100 ms, for at most 20 seconds, until the call log has as many lines as
        ' expected. On timeout the assert below reports the difference.
        Dim until As Date = Now.AddSeconds(20)
        While (Not File.Exists(calls) OrElse File.ReadAllLines(calls).Length < expected.Length) AndAlso Now < until
            Threading.Thread.Sleep(100)
        End While
        ' AreEquivalent ignores order, so only which calls were made, and their arguments, are
        ' compared.
        CollectionAssert.AreEquivalent(expected, File.ReadAllLines(calls))

        Dim text As String = File.ReadAllText(log)
        StringAssert.Contains("LocalDirPath : " & install, text)
        StringAssert.Contains("Command Processed OK : net start ""Milevex RegSvc""", text)
        StringAssert.Contains("Command Processed KO : false", text)
        StringAssert.Contains("Dll Registered KO : 0;none.dll;", text)
        For Each line In {"0;a.dll;", "1;a.dll;", "4;a.dll;"}
            StringAssert.Contains("Dll Registered OK : " & line, text)
        Next
        StringAssert.Contains("Dll Registered OK : 4;j.dll", text)
        StringAssert.EndsWith("Service ends now..." & vbCrLf & vbCrLf, text)
        ' Every command file in the install folder was removed after the pass.
        Assert.IsEmpty(Directory.GetFiles(install, "*.jus*"))
    End Sub

End Class
