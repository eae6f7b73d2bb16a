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

' The stand-in database, reached with the registry's connection string as the programs reach it.
Public Module TestDb

    Public Function ConnectionString() As String
        Return New Util.o.GenericLib.Registry().Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\SELNEFEN\MILEVEX", "ConnectionString")
    End Function

    Public Function Cnn() As System.Data.SqlClient.SqlConnection
        Dim cn As New System.Data.SqlClient.SqlConnection(ConnectionString())
        cn.Open()
        Return cn
    End Function

    Public Function Exec(sql As String) As Integer
        Using cn = Cnn(), cmd As New System.Data.SqlClient.SqlCommand(sql, cn)
            Return cmd.ExecuteNonQuery()
        End Using
    End Function

    Public Function Scalar(sql As String) As Object
        Using cn = Cnn(), cmd As New System.Data.SqlClient.SqlCommand(sql, cn)
            Return cmd.ExecuteScalar()
        End Using
    End Function

    Public Function DataFolder() As String
        Return New Util.o.GenericLib.Registry().Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\SELNEFEN\MILEVEX", "RemotePath")
    End Function

End Module
