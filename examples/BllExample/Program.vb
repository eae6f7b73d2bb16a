Imports MileVex.o.BLL
Imports MileVex.o.VO

''' <summary>
''' Example caller of 010 MileVex.o.BLL: the connection from the registry, the clients, the users,
''' the activation-code check and the time values to bill of this year, printed.
'''   BllExample.exe
''' </summary>
Module Program

    Sub Main()
        Dim cnn As String = New clsCnnProp_BLL().Get_CnnProperties(1).ConnectionString
        Console.WriteLine("Ligação: " & cnn)
        For Each row As DataRow In New clsClientes_BLL With {.SQLConnectionString = cnn}.Get_Clientes_Lst(New clsClientes_VO.clsClientesFind_VO With {.orDes = ""}, "").Rows
            Console.WriteLine("Cliente: " & row("NUMERO_NOME"))
        Next
        For Each row As DataRow In New clsUsers_BLL With {.SQLConnectionString = cnn}.Get_Utilizadores_Lst(New clsUserProp_VO.clsUserFind_VO, False).Rows
            Console.WriteLine("Utilizador: " & row("NOME"))
        Next
        Dim app As New clsApplication_BLL With {.SQLConnectionString = cnn}
        Console.WriteLine("Código de activação válido: " & app.Get_CAOriginal() & ", programas ligados: " & app.Get_MileVexsConnectedCtr())
        Dim timesheet As New clsTimeSheet_BLL With {.SQLConnectionString = cnn, .DataInicio = New Date(Now.Year, 1, 1), .DataFim = Now}
        Console.WriteLine("Valores a cobrar: " & timesheet.Get_lstValoresCobrar_Timesheet().Rows.Count)
    End Sub

End Module
