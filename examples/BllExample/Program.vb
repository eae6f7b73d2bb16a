Imports MileVex.o.BLL
Imports MileVex.o.VO

''' <summary>
''' Example caller of 010 MileVex.o.BLL: the connection from the registry, the clients, the users,
''' the activation-code check and the time values to bill of this year, printed; then, on the example
''' rows, a cost of the example task recorded and read back in the timesheet, that cost deleted, a
''' new task of folder P010 and the documents of case 100 exported into the data folder's
''' EXPORTAR\DOC, each printed with what it returned.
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

        Dim valores As New clsValores_BLL With {.SQLConnectionString = cnn}
        Dim total As Double = valores.Get_ValorTotal(New clsValores_VO.clsCalculoValorTotal_VO With {.MetodoCalculo = 4, .Valor = 120, .Duracao = 90})
        Dim valor As New clsValores_VO.clsValoresData_VO With {.IdDet = 1, .IdPasta = 10, .IdCliente = 1, .Data = Format(Today, "yyyy-MM-dd"), .Des = "Reunião com o cliente",
            .CustoGerarMovimento = True, .CobrarValor = 120, .CobrarDuracaoTotal = 90, .CobrarValorTotal = total, .CobrarAuxQT = 1}
        Console.WriteLine("Custo gravado: " & valores.Set_Valores(valor) & ", ID_CUSTO " & valor.IdCusto & ", total " & total)
        For Each row As DataRow In timesheet.Get_lstValoresCobrar_Timesheet().Select("X = " & valor.IdCusto)
            Console.WriteLine("Na timesheet: custo " & row("X") & " de " & row("B") & ", pasta " & row("PASTAS_NUMERO") & ", cliente " & row("CLIENTES_NUMERO") & ", valor " & row("C"))
        Next
        Console.WriteLine("Custo apagado: " & New clsDelete_BLL With {.SQLConnectionString = cnn}.ApagarValor(valor.IdCusto, 0))

        Dim agora As Double = CDbl(Format(Now, "yyyyMMddHHmm00"))
        Dim tarefa As New clsDiligencias_VO.clsDiligenciasData_VO With {.TIPO = clsDiligencias_VO.eTarefaActo.TarefaNaoRegistada, .ID_PastaProcesso = 10, .ID_PESSOA = 1,
            .Des = "Preparar contestação", .T1DATAHORA = agora, .T3DATAHORA = agora, .DATAHORA = agora}
        Console.WriteLine("Tarefa criada: ID_DET " & New clsDiligencias_BLL With {.SQLConnectionString = cnn}.Set_Diligencia(tarefa))

        Dim remotePath As String = New Util.o.GenericLib.Registry().Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\SELNEFEN\MILEVEX", "RemotePath")
        Dim exportOpt As New clsDoc_VO.clsDocExportOpt_VO With {.PathFrom = remotePath & "DOC\", .PathTo = remotePath & "EXPORTAR\DOC\", .OverwriteFiles = True,
            .SubFolder_NrCliente = True, .SubFolder_NrPasta = True, .SubFolder_NrProc = True}
        Console.WriteLine("Documentos exportados: " & New clsDOC_BLL With {.SQLConnectionString = cnn}.Go_DOC_Export(New clsDoc_VO.clsDocFind_VO With {.ID_Proc = 100}, exportOpt))
        For Each file As String In IO.Directory.GetFiles(remotePath & "EXPORTAR/DOC", "*", IO.SearchOption.AllDirectories)
            Console.WriteLine("  " & file)
        Next
    End Sub

End Module
