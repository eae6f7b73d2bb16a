Imports NUnit.Framework

' Gives each test a fresh folder under the system's temporary folder.
Public MustInherit Class TestBase

    Protected WorkDir As String

    <SetUp>
    Public Sub MakeWorkDir()
        WorkDir = IO.Path.Combine(IO.Path.GetTempPath(), "milevex-tests", Guid.NewGuid().ToString("N")) & IO.Path.DirectorySeparatorChar
        IO.Directory.CreateDirectory(WorkDir)
    End Sub

    Protected Shared Function DatedFolder(root As String) As String
        Return IO.Path.Combine(root, Format(Today, "yyyy"), Format(Today, "MM"))
    End Function

End Class
