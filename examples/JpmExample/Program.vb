''' <summary>
''' Example caller of 013 MileVex.JPM: writes the property files JCP.JCF and JGP.JCF (beside the
''' library, its default folder) from the registry settings with clsConvert, reads them back with
''' clsMain and prints what was read.
'''   JpmExample.exe
''' </summary>
Module Program

    Sub Main()
        Dim convert As New MileVex.JPM.clsConvert
        Console.WriteLine("ConvertReg2JCnnPropFile: " & convert.ConvertReg2JCnnPropFile())
        Console.WriteLine("ConvertReg2JGenericPropFile: " & convert.ConvertReg2JGenericPropFile())
        For Each warning As String In convert.ErrLog.Skip(1)
            Console.WriteLine("Aviso: " & warning)
        Next
        Dim jpm As New MileVex.JPM.clsMain
        For Each tag As String In {"ConnectionString", "RemotePath", "RemoteServerName", "SQLLoginEnabled"}
            Console.WriteLine("JCP.JCF " & tag & " = " & jpm.Get_CnnProp(tag))
        Next
        Console.WriteLine("JGP.JCF Login = " & jpm.Get_GenericProp("Login"))
    End Sub

End Module
