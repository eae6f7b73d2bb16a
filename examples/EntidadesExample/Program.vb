''' <summary>
''' Example caller of 015 Entidades: opens the entity picker with the settings of the registry and
''' prints what it returns ("id|name", or "0|" when nothing was chosen).
'''   EntidadesExample.exe [ID_UTILIZA (999999 = super-user)]
''' </summary>
Module Program

    Sub Main(ByVal args() As String)
        Application.EnableVisualStyles()
        Dim reg As New Util.o.GenericLib.Registry
        Dim key As String = "SOFTWARE\SELNEFEN\MILEVEX"
        Dim entidades As New Milevex.Entidades.ClsSelnefenMilevexEntidades With {
            .ConnectionString = reg.Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, key, "ConnectionString"),
            .RemotePath = reg.Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, key, "RemotePath"),
            .Pais = reg.Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, key, "PAIS")}
        Console.WriteLine(entidades.Go_SelnefenMilevexEntidades(If(args.Length > 0, CLng(Val(args(0))), 1), 0, 0))
    End Sub

End Module
