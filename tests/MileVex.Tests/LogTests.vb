Imports NUnit.Framework
Imports Util.o.Log

<TestFixture>
Public Class LogTests
    Inherits TestBase

    ''' <summary>
    ''' The log folder sits beside the assembly that wrote the log, goes through DatedFolder, and
    ''' holds one file per day named yyyyMMdd.log. A test that runs across midnight would look in
    ''' the wrong file.
    ''' </summary>
    Private Shared Function LogFileBeside(t As Type) As String
        Return IO.Path.Combine(DatedFolder(IO.Path.Combine(IO.Path.GetDirectoryName(t.Assembly.Location), "Log")), Format(Now, "yyyyMMdd") & ".log")
    End Function

    <Test>
    Public Sub WriteLog_FromCallerSide_AppendsLineToDatedFile()
        ' The unique marker makes sure the last line of the file was written by this call.
        Dim marker As String = "falha " & Guid.NewGuid().ToString("N")
        M_Log.WriteLog("linha1" & vbCrLf & marker, clsMain.eLogtype.Erro, False)
        Dim line As String = IO.File.ReadAllLines(LogFileBeside(GetType(clsMain))).Last()
        ' The line break inside the text is written as "|", so the entry stays on one line. The
        ' fourth tab-separated field is 6 for the Erro type.
        StringAssert.EndsWith("linha1|" & marker, line)
        Assert.AreEqual("6", line.Split(ControlChars.Tab)(3))
    End Sub

    <Test>
    Public Sub GoWriteLog_OnlyLog_ShowsNothing_ShowInScreen_WritesNoFile()
        Dim l As New clsMain
        l._FilePath = WorkDir
        l._LogDesc = "só ficheiro"
        l._RegShowLogInfo = clsMain.eRegShowLogInfo.OnlyLog
        ' OnlyLog writes the file and opens no window.
        Assert.IsTrue(l.Go_WriteLog())
        Assert.AreEqual(0, Windows.Forms.Application.OpenForms.Count)
        Dim f As String = IO.Path.Combine(DatedFolder(WorkDir), l._FileName)
        Assert.AreEqual(2, IO.File.ReadAllLines(f).Length)

        Dim shown As String = Nothing
        Dim t As New Windows.Forms.Timer With {.Interval = 200}
        ' In ShowInScreen mode Go_WriteLog blocks while its window is open. The tick reads the
        ' window's txtLog text and closes it so that the call returns.
        AddHandler t.Tick, Sub()
                               t.Stop()
                               Dim frm = Windows.Forms.Application.OpenForms(0)
                               shown = frm.Controls.Find("txtLog", True)(0).Text
                               frm.Close()
                           End Sub
        t.Start()
        l._LogDesc = "só ecrã"
        l._RegShowLogInfo = clsMain.eRegShowLogInfo.ShowInScreen
        l.Go_WriteLog()
        StringAssert.EndsWith("só ecrã", shown)
        ' ShowInScreen adds no line, so the file still has the two lines of the first call.
        Assert.AreEqual(2, IO.File.ReadAllLines(f).Length)
    End Sub

    <Test>
    Public Sub GenericLib_CopyDirFiles_CopiesTreeAndLogsEachStep()
        IO.Directory.CreateDirectory(WorkDir & "src/sub")
        IO.File.WriteAllText(WorkDir & "src/a.txt", "A")
        IO.File.WriteAllText(WorkDir & "src/sub/b.txt", "B")
        Dim fd As New Util.o.GenericLib.FilesAndDirectories
        ' Copies recursively with subfolders and returns the number of files copied, 2 here. A
        ' missing source returns -1. Each step is logged in the file beside the assembly of
        ' FilesAndDirectories.
        Assert.AreEqual(2, fd.Go_CopyDirFiles(WorkDir & "src", WorkDir & "dst", "*.*", False, True))
        Assert.AreEqual("B", IO.File.ReadAllText(WorkDir & "dst/sub/b.txt"))
        Dim log As String = IO.File.ReadAllText(LogFileBeside(GetType(Util.o.GenericLib.FilesAndDirectories)))
        StringAssert.Contains("Ficheiro copiado«" & WorkDir & "src/sub/b.txt", log)
        Assert.AreEqual(-1, fd.Go_CopyDirFiles(WorkDir & "nada", WorkDir & "dst", "*.*", False, True))
        StringAssert.Contains("Directoria de origem não detectada «" & WorkDir & "nada»", IO.File.ReadAllText(LogFileBeside(GetType(Util.o.GenericLib.FilesAndDirectories))))
    End Sub

    <Test>
    Public Sub JPM_SetThenGet_CnnAndGenericProp()
        Dim jpm As New MileVex.JPM.clsMain
        jpm.FilePropPath = WorkDir
        Assert.IsTrue(jpm.Set_CnnProp("ConnectionString", "Data Source=127.0.0.1,14330;", True))
        jpm.Set_CnnProp("RemotePath", "/srv/milevex/")
        jpm.Set_CnnProp("ConnectionString", "Data Source=x=y;")
        ' The later set replaces the earlier value, and a value containing "=" is returned whole.
        ' The key lookup ignores case, and RemotePath keeps its own value.
        Assert.AreEqual("Data Source=x=y;", jpm.Get_CnnProp("connectionstring"))
        Assert.AreEqual("/srv/milevex/", jpm.Get_CnnProp("RemotePath"))
        jpm.Set_GenericProp("LogPath", "/tmp/log/", True)
        Assert.AreEqual("/tmp/log/", jpm.Get_GenericProp("LogPath"))
        ' Generic properties are kept apart from connection ones; an unknown name returns "".
        Assert.AreEqual("", jpm.Get_GenericProp("Nada"))
    End Sub

End Class
