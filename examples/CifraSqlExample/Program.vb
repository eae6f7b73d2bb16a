''' <summary>
''' Example caller of 011's SQL Server function Cifra, called as the server calls it: the text,
''' its encoding (ending in "@@") and the encoding decoded again.
'''   CifraSqlExample.exe [text]
''' </summary>
Module Program

    Sub Main(ByVal args() As String)
        Dim text As String = If(args.Length > 0, args(0), "Ana Advogada")
        Dim encoded As String = JCifraSQL.UserDefinedFunctions.Cifra(text).Value
        Console.WriteLine("Texto: " & text)
        Console.WriteLine("Cifrado: " & String.Join(" ", encoded.Select(Function(c) AscW(c).ToString())))
        Console.WriteLine("Decifrado: " & JCifraSQL.UserDefinedFunctions.Cifra(encoded).Value)
    End Sub

End Module
