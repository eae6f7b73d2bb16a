Imports NUnit.Framework
Imports MileVex.o.BLL
Imports MileVex.o.VO

' 010 MileVex.o.BLL on 025/019 and the stand-in database, called as a program of the suite would.
<TestFixture>
Public Class BllTests
    Inherits TestBase

    ''' <summary>
    ''' Builds its rows on top of the workflow seed. The ids are in the 2600 range so they stay
    ''' apart from the rows of other fixtures.
    ''' </summary>
    <OneTimeSetUp>
    Public Sub Seed()
        WorkflowTests.SeedWorkflowData()
        ' The movement type's name is stored through Cifrar, with apostrophes doubled for the SQL
        ' literal. The values list later shows it decoded as "Honorários".
        Exec("INSERT INTO T_MOV (ID_T_MOV, DES) VALUES (2601, '" & MileVex.JGWFLib.M_Cifrar.Cifrar("Honorários").Replace("'", "''") & "')")
        ' DET 2601 (TIPO 1) backs task 2601, and DET 2602 (TIPO 2) backs act 2601. The DOC rows of
        ' the export test hang on DET 2602.
        Exec("INSERT INTO DET (ID_DET, TIPO, DES) VALUES (2601, 1, ''), (2602, 2, '')")
        Exec("INSERT INTO TAREFAS (ID_TAREFA, ID_PASTA, ID_DET) VALUES (2601, 10, 2601)")
        Exec("INSERT INTO CLIENTES (ID_CLIENTE, ID_PESSOA, NUMERO) VALUES (2601, 3, 'C2601')")
        Exec("INSERT INTO PASTAS (ID_PASTA, ID_CLIENTE, NUMERO, DES) VALUES (2601, 2601, 'P2601', 'Pasta')")
        ' PROC is a reserved word in SQL Server, hence the brackets. Client 2601, folder 2601,
        ' case 2601 and act 2601 form the chain that the export follows from ID_Proc down to the
        ' documents.
        Exec("INSERT INTO [PROC] (ID_PROC, ID_PASTA, NUMERO, DES) VALUES (2601, 2601, 'PR2601', 'Processo')")
        Exec("INSERT INTO ACTOS (ID_ACTO, ID_PROC, ID_DET) VALUES (2601, 2601, 2602)")
        ' Task 2603 of a company client's folder, done by user 2604.
        Exec("INSERT INTO PESSOAS (ID_PESSOA, NOME, TIPO, NACIONAL) VALUES (2603, '', 'C', 0), (2604, '', 'I', 0)")
        ' The four tariffs are all different, so the rate test shows which one is picked: the
        ' expected 75.5 is TARIFA_NC.
        Exec("INSERT INTO UTILIZA (ID_UTILIZA, ID_PESSOA, INACTIVO, TARIFA_NI, TARIFA_NC, TARIFA_EI, TARIFA_EC) VALUES (2604, 2604, 0, 60, 75.5, 90, 105)")
        Exec("INSERT INTO CLIENTES (ID_CLIENTE, ID_PESSOA, NUMERO) VALUES (2603, 2603, 'C2603')")
        Exec("INSERT INTO PASTAS (ID_PASTA, ID_CLIENTE, NUMERO, DES) VALUES (2603, 2603, 'P2603', 'Pasta')")
        Exec("INSERT INTO DET (ID_DET, ID_PESSOA, TIPO, DES) VALUES (2603, 2604, 1, '')")
        Exec("INSERT INTO TAREFAS (ID_TAREFA, ID_PASTA, ID_DET) VALUES (2603, 2603, 2603)")
    End Sub

    ''' <summary>A value to bill for task 2601, with its movement, as Set_Valores writes it.</summary>
    Private Shared Function NewValue(total As Double, Optional price As Double = 120) As Long
        ' CustoGerarMovimento makes Set_Valores write a movement as well as the cost. The delete
        ' test relies on that when it reads ID_MOV. The duration is fixed at 90 and the price
        ' defaults to 120.
        Dim valor As New clsValores_VO.clsValoresData_VO With {.IdDet = 2601, .IdPasta = 10, .IdCliente = 1, .IdTMov = 2601, .Data = "2026-12-15",
            .Des = "Reunião", .CustoGerarMovimento = True, .CobrarValor = price, .CobrarDuracaoTotal = 90, .CobrarValorTotal = total, .CobrarAuxQT = 1}
        ' Call is needed to invoke a method on a New expression as a statement. Set_Valores fills
        ' IdCusto on the object passed in, which is what the function returns.
        Call New clsValores_BLL With {.SQLConnectionString = ConnectionString()}.Set_Valores(valor)
        Return valor.IdCusto
    End Function

    <Test>
    Public Sub SetValores_ThenTheTasksList_HoldsTheCalculatedTotal()
        ' Method 4 with price 120 and duration 90 is expected to give 180, which equals 120 × 90 /
        ' 60.
        Dim total As Double = New clsValores_BLL().Get_ValorTotal(New clsValores_VO.clsCalculoValorTotal_VO With {.MetodoCalculo = 4, .Valor = 120, .Duracao = 90})
        Assert.AreEqual(180, total)
        Dim idCusto As Long = NewValue(total)
        ' Every test adds values to task 2601, so the list is filtered down to the row created
        ' here.
        Dim rows = New clsValores_BLL With {.SQLConnectionString = ConnectionString()}.Get_Lst_Valores(New clsValores_VO.clsValoresFind_VO With {.IdDet = 2601}).Rows.Cast(Of DataRow).Where(Function(r) CLng(r("ID_CUSTO")) = idCusto).ToList()
        Assert.AreEqual(1, rows.Count)
        ' The 90-minute duration is shown as "01:30", and TIPO is the movement type's name decoded
        ' from T_MOV.
        Assert.AreEqual({"180", "01:30", "Honorários", "Reunião"}, {CDbl(rows(0)("VALORTOTAL")).ToString(), rows(0)("DURACAOHHMM"), rows(0)("TIPO"), rows(0)("DES")})
        ' A price with cents is stored as it is.
        Assert.AreEqual(12.5, CDbl(Scalar("SELECT VALOR FROM CUSTOS WHERE TIPO = 2 AND ID_CUSTO = " & NewValue(18.75, 12.5))))
    End Sub

    <Test>
    Public Sub ExecutantsRate_IsTheirTariffForTheKindOfClient()
        ' Method 9 reads the executant's tariff; task 2603 belongs to a client whose person has
        ' TIPO 'C' and NACIONAL 0.
        Dim find As New clsValores_VO.clsMetodoCalculoValorFind_VO With {.MetodoCalculo = 9, .IdDet = 2603, .IdUtiliza = 2604}
        Assert.AreEqual(75.5, New clsValores_BLL With {.SQLConnectionString = ConnectionString()}.Get_ValorFromMetodoCalculo(find))
    End Sub

    <Test>
    Public Sub ApagarValor_RemovesTheCostAndEveryRowHangingOnIt()
        Dim idCusto As Long = NewValue(60)
        ' ID_MOV is read before the delete, since once the cost is gone there is no other way to
        ' find its movement.
        Dim idMov As Object = Scalar("SELECT ID_MOV FROM CUSTOS WHERE ID_CUSTO = " & idCusto & " AND TIPO = 2")
        Assert.That(idMov, [Is].GreaterThan(0))
        Assert.IsTrue(New clsDelete_BLL With {.SQLConnectionString = ConnectionString()}.ApagarValor(idCusto, 0))
        ' Each table that refers to the cost is checked, with the query used as the failure
        ' message so the leftover table is named.
        For Each sql As String In {"CUSTOS WHERE ID_CUSTO = " & idCusto, "CUSTOAUX WHERE ID_CUSTO = " & idCusto, "R_DET_CU WHERE ID_CUSTO = " & idCusto, "MOV WHERE ID_MOV = " & idMov}
            Assert.AreEqual(0, Scalar("SELECT COUNT(*) FROM " & sql), sql)
        Next
    End Sub

    <Test>
    Public Sub DocExport_CopiesTheCasesFilesIntoClientFolderAndCaseSubfolders()
        ' Two files and two DOC rows, both on the act's DET 2602, so searching by case 2601 finds
        ' them.
        Dim source As String = WorkDir & "docs/"
        IO.Directory.CreateDirectory(source)
        For i As Integer = 1 To 2
            IO.File.WriteAllText(source & "d260" & i & ".txt", "documento " & i)
            Exec("INSERT INTO DOC (ID_DOC, ID_DET, FULLPATH, DES, DATA) VALUES (260" & i & ", 2602, 'd260" & i & ".txt', 'Carta " & i & "', '2026-12-15')")
        Next
        ' Returns the number of files copied. The target path is built from client, folder and
        ' case numbers, and each file is named after its DES with the source extension.
        Dim copied As Integer = New clsDOC_BLL With {.SQLConnectionString = ConnectionString()}.Go_DOC_Export(
            New clsDoc_VO.clsDocFind_VO With {.ID_Proc = 2601},
            New clsDoc_VO.clsDocExportOpt_VO With {.PathFrom = source, .PathTo = WorkDir & "out/", .SubFolder_NrCliente = True, .SubFolder_NrPasta = True, .SubFolder_NrProc = True})
        Assert.AreEqual(2, copied)
        Assert.AreEqual("documento 2", IO.File.ReadAllText(WorkDir & "out/C2601/P2601/PR2601/Carta 2.txt"))
    End Sub

    <Test>
    Public Sub ActivationCode_ThatDoesNotFit_IsRefused()
        ' COD_ACT is emptied first so the only code read is the 90-character one inserted next.
        Exec("DELETE FROM COD_ACT")
        Exec("INSERT INTO COD_ACT (CODIGO) VALUES ('" & New String("A"c, 90) & "')")
        Dim app As New clsApplication_BLL With {.SQLConnectionString = ConnectionString()}
        ' The whole 90-character code is read back, yet Get_CAOriginal must still return False for
        ' it.
        Assert.AreEqual(New String("A"c, 90), app.Get_CodigoActivacao())
        Assert.IsFalse(app.Get_CAOriginal())
    End Sub

End Class
