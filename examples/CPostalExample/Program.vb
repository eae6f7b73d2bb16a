''' <summary>
''' Example caller of 003 Util.CPostal: opens the postcode dialog on the postcode files of the data
''' folder (RemotePath\CPOSTAL), with the suite's log folder (RemotePath\LOG), and prints the postcode, street, customer and locality chosen.
'''   CPostalExample.exe [district] [text] [1 = admin, who may import postcode files]
''' </summary>
Module Program

    Sub Main(ByVal args() As String)
        Application.EnableVisualStyles()
        Dim RemotePath As String = New Util.o.GenericLib.Registry().Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\SELNEFEN\MILEVEX", "RemotePath")
        Dim cp As New Util.CPostal.ClsMain With {.FilesDBPath = RemotePath & "CPOSTAL", .RemotePath = RemotePath, .LogFilePath = RemotePath & "LOG\",
            .Distrito = If(args.Length > 0, args(0), ""), .FiltroCP = If(args.Length > 1, args(1), ""), .UserAdmin = args.Length > 2 AndAlso args(2) = "1"}
        cp.Go_CPostais()
        Console.WriteLine(cp.CODPOSTAL & "|" & cp.MORADA & "|" & cp.CLIENTE & "|" & cp.LOCALIDADE)
    End Sub

End Module
