Imports NUnit.Framework
Imports MileVex.o.DAL
Imports MileVex.o.VO.clsDiligencias_VO

' 025 MileVex.o.DAL with 019's value objects on the stand-in database, called as 010 and 017 call it.
<TestFixture>
Public Class DalTests

    ''' <summary>
    ''' Runs once before the fixture's tests. It builds on the shared workflow seed, then adds two
    ''' persons, one lawyer with four different tariffs and two clients of that lawyer, so that the
    ''' rate test can tell by value which tariff column was read.
    ''' </summary>
    <OneTimeSetUp>
    Public Sub Seed()
        WorkflowTests.SeedWorkflowData()
        ' Person 2501 has its own TARIFARIO of 150, while person 2502 has 0. The two also differ
        ' in TIPO and NACIONAL, which the lawyer-rate test relies on.
        Exec("INSERT INTO PESSOAS (ID_PESSOA, NOME, TIPO, NACIONAL, TARIFARIO) VALUES (2501, 'Empresa Estrangeira', 'C', 1, 150), (2502, 'Cliente Sem Tarifa', 'I', 0, 0)")
        ' The four tariffs 60, 70, 80 and 90 are all distinct, so a returned rate names exactly
        ' one column: 60 is TARIFA_NI and 90 is TARIFA_EC.
        Exec("INSERT INTO ADV (ID_ADV, ID_PESSOA, TARIFA_NI, TARIFA_NC, TARIFA_EI, TARIFA_EC) VALUES (2501, 1, 60, 70, 80, 90)")
        ' Both clients point at lawyer 2501 through ID_ADV, so the lawyer's rate for either of
        ' them comes from the same ADV row.
        Exec("INSERT INTO CLIENTES (ID_CLIENTE, ID_PESSOA, NUMERO, ID_ADV) VALUES (2501, 2501, 'C2501', 2501), (2502, 2502, 'C2502', 2501)")
    End Sub

    <Test>
    Public Sub TimeEntry_IsWrittenWithItsTaskRow()
        ' DATAHORA is a yyyyMMddHHmmss number, here 15 December 2026 at 10:00:00. ID_PastaProcesso
        ' 10 is the folder from the shared seed.
        Dim entry As New clsDiligenciasData_VO With {.TIPO = eTarefaActo.TarefaNaoRegistada, .ID_PastaProcesso = 10, .ID_PESSOA = 1, .Des = "Reunião com o cliente", .DURACAOTOTAL = 1.5, .DATAHORA = 20261215100000}
        ' Write_Diligencia returns the id of the new DET row, which the next lines use to find
        ' both the task row and the stored description.
        Dim idDet As Long = New clsDiligencias_DAL With {.SQLConnectionString = ConnectionString()}.Write_Diligencia(entry)
        Assert.That(idDet, [Is].GreaterThan(0))
        ' The TAREFAS row ties the new DET to folder 10, the value given in ID_PastaProcesso.
        Assert.AreEqual(10, Scalar("SELECT ID_PASTA FROM TAREFAS WHERE ID_DET = " & idDet))
        ' DES is not stored as plain text. Passing the stored value through Cifrar with False must
        ' give back the original description.
        Assert.AreEqual("Reunião com o cliente", MileVex.JGWFLib.M_Cifrar.Cifrar(Scalar("SELECT DES FROM DET WHERE ID_DET = " & idDet), False))
    End Sub

    <Test>
    Public Sub FailedWriteInATransaction_RollsBackEveryRow()
        Dim sqlt As New Util.o.SQLT.clsSQLT
        ' Both calls must succeed before any insert runs. The True argument is what lets the
        ' rollback below undo the first insert.
        Assert.IsTrue(sqlt.Go_SqlOpenConnection(ConnectionString()) AndAlso sqlt.Go_SqlCreateCommand(True))
        sqlt.Go_ExecuteCommand("INSERT INTO T_MOV (ID_T_MOV, DES) VALUES (2501, 'Deslocações')", Util.o.SQLT.clsSQLT.sExecuteType.INSERT)
        Assert.AreEqual(0, sqlt.ErrorNumber)
        ' Reusing key 2501 makes the second insert fail. The failure shows up in ErrorNumber
        ' instead of an exception, so the test can go on to roll back.
        sqlt.Go_ExecuteCommand("INSERT INTO T_MOV (ID_T_MOV, DES) VALUES (2501, 'Repetido')", Util.o.SQLT.clsSQLT.sExecuteType.INSERT)
        Assert.AreNotEqual(0, sqlt.ErrorNumber)
        ' The rollback discards the first, successful insert as well, which is why the count below
        ' is 0 and not 1.
        sqlt.Go_SqlRollBackTransaction()
        sqlt.Go_SqlCloseCommand(False)
        sqlt.Go_SqlCloseConnection()
        Assert.AreEqual(0, Scalar("SELECT COUNT(*) FROM T_MOV WHERE ID_T_MOV = 2501"))
    End Sub

    <Test>
    Public Sub HourlyRate_IsTheClientsOwn_AndTheLawyersByTheClientsKind()
        Dim valores As New clsValores_DAL With {.SQLConnectionString = ConnectionString()}
        ' Client 2501's own TARIFARIO of 150 is returned as its hourly rate.
        Assert.AreEqual(150, valores.Read_ValorHoraCliente(2501))
        Assert.AreEqual(90, valores.Read_ValorHoraRespCliente(2501), "a foreign company pays the lawyer's EC rate")
        Assert.AreEqual(60, valores.Read_ValorHoraRespCliente(2502), "a national person pays the lawyer's NI rate")
    End Sub

    <Test>
    Public Sub ListData_ReturnsTheQueryAsATable()
        ' Read_lstData runs any SELECT and hands back a DataTable. ORDER BY fixes the row order
        ' the array comparison depends on.
        Dim table = New clsGeneric With {.SQLConnectionString = ConnectionString()}.Read_lstData("SELECT ID_CLIENTE, NUMERO FROM CLIENTES WHERE ID_CLIENTE IN (2501, 2502) ORDER BY ID_CLIENTE")
        Assert.AreEqual({"C2501", "C2502"}, table.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("NUMERO"))).ToArray())
    End Sub

    <Test>
    Public Sub ConnectionProperties_AreSplitFromTheRegistry()
        Dim cnn As New clsCnnProp_DAL
        ' Returns True once the stored connection string has been read and split into CnnStrProp.
        Assert.IsTrue(cnn.Read_SQLConnectionProperties())
        With cnn.SQLConnectionProperties.CnnStrProp
            ' The server part keeps host and port joined by a comma, as one piece, in the form SQL
            ' Server connection strings use.
            Assert.AreEqual({"127.0.0.1,14330", "MILEVEX", "milevex", "milevex"}, {.Server, .Database, .Login, .Password})
        End With
    End Sub

End Class
