Imports NUnit.Framework
Imports System.IO
Imports System.Windows.Forms
Imports Ionic.Zip

' 005 UnZipCaller's window (frmMain) zipping a folder and unzipping the archive through
' Util.UnZip.clsMain on DotNetZip.
<TestFixture>
Public Class UnZipTests
    Inherits TestBase

    ''' <summary>
    ''' Builds a small folder tree, then drives frmMain's zip and unzip buttons through Run, which
    ''' fills the origin and destination boxes before invoking the handler. The archive is inspected
    ''' with DotNetZip and, for Zip64, by scanning its raw bytes. clsMain's option properties are
    ''' also set directly to show that they reach the archive, and a missing source is expected to
    ''' produce one message and no file. The source holds a 3000-character repeated text that
    ''' compresses well, and 3000 bytes cycling through 0 to 250 in a subfolder.
    ''' </summary>
    Private Function Folder() As String
        Dim src As String = WorkDir & "src" & Path.DirectorySeparatorChar
        Directory.CreateDirectory(src & "sub")
        File.WriteAllText(src & "a.txt", String.Concat(Enumerable.Repeat("texto repetido ", 200)))
        File.WriteAllBytes(Path.Combine(src, "sub", "b.bin"), Enumerable.Range(0, 3000).Select(Function(i) CByte(i Mod 251)).ToArray())
        Return src
    End Function

    Private Shared Sub Run(form As Util.UnZip.Caller.frmMain, button As String, orig As String, dest As String)
        Ctl(form, "txtOrig").Text = orig
        Ctl(form, "txtDest").Text = dest
        Handle(form, button)
    End Sub

    <Test>
    Public Sub ZipThenUnzip_GivesTheSameFilesAndBytes_CompressedWithoutZip64()
        ' The unzip handler is run with the output folder in txtOrig and the archive in txtDest,
        ' the reverse of the zip call.
        Dim src As String = Folder(), zip As String = WorkDir & "r.zip", out As String = WorkDir & "out"
        Using form As New Util.UnZip.Caller.frmMain
            Run(form, "butZip_Click", src, zip)
            Run(form, "ButUnzip_Click", out, zip)
        End Using
        For Each f In {"a.txt", Path.Combine("sub", "b.bin")}
            CollectionAssert.AreEqual(File.ReadAllBytes(src & f), File.ReadAllBytes(Path.Combine(out, f)), f)
        Next
        Using z = ZipFile.Read(zip)
            Dim a = z("a.txt")
            Assert.AreEqual(CompressionMethod.Deflate, a.CompressionMethod)
            ' Repeated text must shrink under Deflate; this proves compression was applied.
            Assert.Less(a.CompressedSize, a.UncompressedSize)
        End Using
        ' By default the small archive must have no Zip64 record.
        Assert.IsFalse(HasZip64(zip))
    End Sub

    <Test>
    Public Sub OptionsSet_ReachTheArchive()
        Dim zip As String = WorkDir & "o.zip"
        ' No compression, Zip64 always, and a log folder: each option is checked below.
        Dim m As New Util.UnZip.clsMain With {.OptCompressionLevel = Ionic.Zlib.CompressionLevel.None, .OptZip64Option = Zip64Option.Always, .OptLogPath = WorkDir & "LOG/"}
        m.ZipFolder(Folder(), zip)
        Using z = ZipFile.Read(zip)
            ' With CompressionLevel.None the entry is stored, so its compressed size equals its
            ' uncompressed size.
            Assert.AreEqual(z("a.txt").UncompressedSize, z("a.txt").CompressedSize)
        End Using
        Assert.IsTrue(HasZip64(zip))
        ' The first file in the log folder must name an archived entry.
        StringAssert.Contains("a.txt", File.ReadAllText(Directory.GetFiles(WorkDir & "LOG")(0)))
    End Sub

    <Test>
    Public Sub MissingSource_WritesNothing_AndSaysWhy()
        Dim messages As New List(Of String)
        ' ReadMessageBoxes answers each box with OK and keeps its text for the asserts.
        Using form As New Util.UnZip.Caller.frmMain, boxes = ReadMessageBoxes(messages)
            Run(form, "butZip_Click", WorkDir & "none", WorkDir & "n.zip")
        End Using
        Assert.IsFalse(File.Exists(WorkDir & "n.zip"))
        Assert.AreEqual(1, messages.Count)
        StringAssert.Contains("none", messages(0))
    End Sub

    ''' <summary>Whether the archive ends with a Zip64 end-of-central-directory record (PK 06 06).</summary>
    Private Shared Function HasZip64(zip As String) As Boolean
        Dim b() As Byte = File.ReadAllBytes(zip)
        ' Scans every offset, not only the end, for the bytes 50 4B 06 06. The range stops four
        ' bytes short of the end, so i + 3 stays inside the array.
        Return Enumerable.Range(0, b.Length - 4).Any(Function(i) b(i) = &H50 AndAlso b(i + 1) = &H4B AndAlso b(i + 2) = 6 AndAlso b(i + 3) = 6)
    End Function

End Class
