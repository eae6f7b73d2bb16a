Imports NUnit.Framework
Imports MileVex.JGWFLib
Imports MileVex.JGWFLib.M_Main
Imports MileVex.JGWFLib.M_DatabaseIO

' 006 JGWFLib and 008 WorkflowLibrary on the stand-in database, called as 001, 008 and 012 call them.
<TestFixture>
Public Class WorkflowTests

    Private Shared Seeded As Boolean

    Public Shared Sub SeedWorkflowData()
        If Seeded Then Return
        Seeded = True
        ' Each name is stored ciphered, and any single quote in the cipher output is doubled so
        ' that it cannot end the SQL string literal early.
        Exec("INSERT INTO PESSOAS (ID_PESSOA, NOME) VALUES (1, '" & M_Cifrar.Cifrar("Ana Advogada").Replace("'", "''") & "'), (2, '" & M_Cifrar.Cifrar("Rui Estagiário").Replace("'", "''") & "'), (3, '" & M_Cifrar.Cifrar("Cliente SA").Replace("'", "''") & "')")
        Exec("INSERT INTO UTILIZA (ID_UTILIZA, ID_PESSOA, EMAIL1, INACTIVO) VALUES (1, 1, 'ana@escritorio.example', 0), (2, 2, 'rui@escritorio.example', 0)")
        Exec("INSERT INTO ADV (ID_ADV, ID_PESSOA, NOMEPROFISSIONAL, INICIAIS) VALUES (1, 1, 'Dra. Ana', 'AA')")
        Exec("INSERT INTO CLIENTES (ID_CLIENTE, ID_PESSOA, NUMERO, ID_ADV, CONTENCIOSO) VALUES (1, 3, 'C001', 1, 0)")
        Exec("INSERT INTO PASTAS (ID_PASTA, ID_CLIENTE, NUMERO, DES, ID_ADV) VALUES (10, 1, 'P010', 'Contencioso geral', 1)")
        Exec("INSERT INTO [PROC] (ID_PROC, ID_PASTA, NUMERO, DES, ID_ADV) VALUES (100, 10, '123/26.0T8LSB', 'Acção de dívida', 1)")
        Exec("INSERT INTO PROCTRIB (ID_PROC, NUMTRIB) VALUES (100, 'T-77')")
        Exec("INSERT INTO ADV_SUB (ID_ADV, ID_CLIENTE, ID_PASTA, ID_PROC) VALUES (1, 1, 10, 100)")
        Exec("INSERT INTO VISUAL (ID_VISUAL, EXTENSAO) VALUES (1, 'PDF')")
        ' This runs after the inserts, so whatever it reads from the database sees the seeded
        ' rows. The PP.Paths folders used by the tests are read only afterwards.
        Fill_ProgramProperties()
    End Sub

    <OneTimeSetUp>
    Public Sub Seed()
        SeedWorkflowData()
    End Sub

    ''' <summary>A pending activity whose file lies in the pre-classified folder; returns its list index.</summary>
    Private Shared Function NewActivity(id As Integer, fileName As String) As Long
        ' The file is written before its row is inserted, so FULLPATH names a real file. Its text,
        ' for example "conteúdo 5001", is checked later to prove the document was moved intact.
        IO.File.WriteAllText(PP.Paths.DocPreClassificados & fileName, "conteúdo " & id)
        ' The row starts out pending: CLASSIFICADO is 0, ACTIVITY_COUNTER is 1, it belongs to user
        ' 1, and ID_ACTIVITY equals the global id.
        Exec("INSERT INTO WF_ACTIVITIES (ID_GLOBAL_ACTIVITY, ID_ACTIVITY, ID_WF_STATUS, ACTIVITY_COUNTER, IS_DOC, FULLPATH, ID_VISUAL, DES, DATAHORA, ID_UTILIZA, TABELA, CAMPO, ID_CAMPO, ID_T_CAMPO, CLASSIFICADO, ID_REGRA) " &
             "VALUES (" & id & ", " & id & ", 0, 1, 1, '" & fileName & "', 1, '" & IO.Path.GetFileNameWithoutExtension(fileName) & "', 20261215100000, 1, '', '', 0, 0, 0, 0)")
        ' The activity list is reloaded and searched from index 1 for the new id. The function
        ' returns 0 when the id is not found.
        LoadActivities(True, 0, True)
        For i As Long = 1 To totWF_Activities
            If lstWF_Activities(i).theID_GLOBAL_ACTIVITY = id Then Return i
        Next
        Return 0
    End Function

    <Test>
    Public Sub Classificar_TwoIntoFolder_CreatesATaskEachAndFilesTheDocuments()
        NewActivity(5007, "anexo5007.pdf")
        Dim idx As Long = NewActivity(5001, "peticao5001.pdf")
        ' The second NewActivity call reloaded the list, so the index from the first call may be
        ' out of date. It is looked up again here, and Single fails unless exactly one entry
        ' matches.
        Dim idx2 As Long = Enumerable.Range(1, CInt(totWF_Activities)).Single(Function(i) lstWF_Activities(i).theID_GLOBAL_ACTIVITY = 5007)
        ' Both activities are classified into folder 10, the seeded PASTAS row. The index list
        ' ends with 0, as in the Delegar call.
        Classificar({idx, idx2, 0}, 1, "Cliente SA", 0, 10, 0, 0, 0, True, 0, True, 0, "Petição inicial", 0, "Preparar petição")

        Assert.AreEqual(1, Scalar("SELECT CLASSIFICADO FROM WF_ACTIVITIES WHERE ID_GLOBAL_ACTIVITY = 5007"))
        ' Classifying an activity removes its file from the pre-classified folder.
        Assert.IsFalse(IO.File.Exists(PP.Paths.DocPreClassificados & "anexo5007.pdf"))
        Assert.AreEqual(1, Scalar("SELECT CLASSIFICADO FROM WF_ACTIVITIES WHERE ID_GLOBAL_ACTIVITY = 5001"))
        ' The first index gets the task: TABELA becomes TAREFAS and ID_CAMPO holds the new task
        ' id.
        Assert.AreEqual("TAREFAS", Scalar("SELECT TABELA FROM WF_ACTIVITIES WHERE ID_GLOBAL_ACTIVITY = 5001"))
        Dim idTarefa = Scalar("SELECT ID_CAMPO FROM WF_ACTIVITIES WHERE ID_GLOBAL_ACTIVITY = 5001")
        Dim idDet = Scalar("SELECT ID_DET FROM TAREFAS WHERE ID_TAREFA = " & idTarefa & " AND ID_PASTA = 10")
        ' The DET description is stored ciphered, and the test expects Cifrar with True to give
        ' back the plain text.
        Assert.AreEqual("Preparar petição", M_Cifrar.Cifrar(Scalar("SELECT DES FROM DET WHERE ID_DET = " & idDet), True))
        Dim fullPath As String = Scalar("SELECT FULLPATH FROM DOC WHERE ID_DET = " & idDet)
        ' The stored name ends in ".PDF" even though the source file was named in lowercase.
        StringAssert.EndsWith(".PDF", fullPath)
        ' DOC.FULLPATH is relative to PP.Paths.Doc.
        Assert.AreEqual("conteúdo 5001", IO.File.ReadAllText(PP.Paths.Doc & fullPath))
        Assert.IsFalse(IO.File.Exists(PP.Paths.DocPreClassificados & "peticao5001.pdf"))
    End Sub

    <Test>
    Public Sub Delegar_ClosesTheActivityAndOpensOneForTheOtherUser()
        Dim idx As Long = NewActivity(5002, "carta5002.pdf")
        Delegar(2, "Rui", {idx, 0}, 0, True)
        Assert.AreEqual(1, Scalar("SELECT CLASSIFICADO FROM WF_ACTIVITIES WHERE ID_GLOBAL_ACTIVITY = 5002"))
        ' Delegating keeps ID_ACTIVITY and adds a pending row for user 2 with the counter raised
        ' from 1 to 2.
        Assert.AreEqual(1, Scalar("SELECT COUNT(*) FROM WF_ACTIVITIES WHERE ID_ACTIVITY = 5002 AND ID_UTILIZA = 2 AND CLASSIFICADO = 0 AND ACTIVITY_COUNTER = 2"))
    End Sub

    <Test>
    Public Sub ApagarActividade_DeletesRowAndFile()
        NewActivity(5003, "lixo5003.pdf")
        ApagarActividade(5003, "lixo5003.pdf")
        Assert.AreEqual(0, Scalar("SELECT COUNT(*) FROM WF_ACTIVITIES WHERE ID_GLOBAL_ACTIVITY = 5003"))
        Assert.IsFalse(IO.File.Exists(PP.Paths.DocPreClassificados & "lixo5003.pdf"))
    End Sub

    <Test>
    Public Sub GravarRegra_ThenTheRuleListHoldsIt()
        GravarRegra(0, "Recibos", "RECIBO5004", 0, 1, 1, 0, 10, 0, 0, 0, 0, True, False, 0, 0, 0, "", "", "Recibos", 0, 0)
        LoadRegrasList()
        ' The first element is skipped, in line with the 1-based indexing used for the activity
        ' list.
        Dim r = theRegras.Skip(1).Single(Function(x) x.theKEYWORD = "RECIBO5004")
        Assert.AreEqual(10, r.theID_PASTA)
        Assert.IsTrue(r.theCRIARDET)
        ' The rule was saved with CRIARDET on and ACTIVA off.
        Assert.IsFalse(r.theACTIVA)
    End Sub

    <Test>
    Public Sub GoNewDocuments_AddsActivitiesAndAppliesTheKeywordRule()
        Exec("INSERT INTO WF_REGRAS (ID_REGRA, DES, KEYWORD, TIPO, ID_UTILIZA, ID_CLIENTE, ID_PC, ID_PASTA, ID_PROC, ID_TAREFA, ID_ACTO, ID_DET, CRIARDET, ACTIVA, SEARCHFIELD) " &
             "VALUES (900, 'Faturas para o Rui', 'FATURA5005', 1, 2, 0, 0, 0, 0, 0, 0, 0, 0, 1, 0)")
        ' Only this file name contains the rule's keyword.
        IO.File.WriteAllText(PP.Paths.DocPendentes & "FATURA5005 EDP.pdf", "f")
        IO.File.WriteAllText(PP.Paths.DocPendentes & "outro5005.pdf", "o")

        Dim wf As New MileVex.JGWorkflowLibrary.clsWorkFlow4Documents
        wf.Go_NewDocuments()
        ' The rule is switched off before the asserts run, so it cannot match files in later runs
        ' even if an assert below fails.
        Exec("UPDATE WF_REGRAS SET ACTIVA = 0 WHERE ID_REGRA = 900")

        Assert.AreEqual(2, wf.totList)
        Assert.IsFalse(IO.File.Exists(PP.Paths.DocPendentes & "outro5005.pdf"))
        ' A file that matches no rule is moved to the pre-classified folder and stays pending.
        Assert.IsTrue(IO.File.Exists(PP.Paths.DocPreClassificados & "outro5005.pdf"))
        Assert.AreEqual(0, Scalar("SELECT CLASSIFICADO FROM WF_ACTIVITIES WHERE FULLPATH = 'outro5005.pdf'"))
        ' A matching file is closed under rule 900 and reopened as a pending activity for the
        ' rule's user 2, in the same way as delegation.
        Assert.AreEqual(1, Scalar("SELECT COUNT(*) FROM WF_ACTIVITIES WHERE DES LIKE 'FATURA5005%' AND CLASSIFICADO = 1 AND ID_REGRA = 900"))
        Assert.AreEqual(1, Scalar("SELECT COUNT(*) FROM WF_ACTIVITIES WHERE DES LIKE 'FATURA5005%' AND CLASSIFICADO = 0 AND ID_UTILIZA = 2 AND ID_REGRA = 900"))
    End Sub

    <Test>
    Public Sub GoExportProcessos_WritesCsvWithTheDecipheredLawyerName()
        Dim csv As String = PP.RemotePath & "EXPORTAR\PROCResult\ProcResult.csv"
        ' The old export is deleted so that the lines read below come only from this run.
        If IO.File.Exists(csv) Then IO.File.Delete(csv)
        Call New MileVex.JGWorkflowLibrary.clsWorkFlow4Export().Go_ExportProcessos()
        Dim lines() As String = IO.File.ReadAllLines(csv)
        Assert.AreEqual("""Proc Numero"",""Proc Numero Tribunal"",""Adv Nome"",""Adv Nome Profissional"",""Adv Iniciais""", lines(0))
        ' The lawyer's name is stored ciphered in PESSOAS but appears in plain text in the CSV.
        CollectionAssert.Contains(lines, """123/26.0T8LSB"",""T-77"",""Ana Advogada"",""Dra. Ana"",""AA""")
    End Sub

    <Test>
    Public Sub LawyersNoticeMail_ReachesTheSmtpStandIn()
        Dim mailDir As String = IO.Path.Combine(DataFolder(), "MAIL")
        ' The files are counted first, so mails left by earlier runs do not upset the count check.
        Dim before As Integer = IO.Directory.GetFiles(mailDir).Length
        ' Client 1 points to ADV 1, whose ID_PESSOA 1 matches UTILIZA row 1, which gives EMAIL1.
        Dim toAddress As String = M_Email.GetAdvEmail_Cliente(1, False, False)
        Assert.AreEqual("ana@escritorio.example", toAddress)
        M_Email.SendEmail("jalvora@escritorio.example", toAddress, "Documento classificado 5006", "Foi classificado um documento.")
        Dim files() As String = IO.Directory.GetFiles(mailDir)
        Assert.AreEqual(before + 1, files.Length)
        ' The newest file by write time is taken as the mail just sent.
        Dim mail As String = IO.File.ReadAllText(files.OrderBy(Function(f) IO.File.GetLastWriteTime(f)).Last())
        StringAssert.Contains("ana@escritorio.example", mail)
        StringAssert.Contains("Documento classificado 5006", mail)
    End Sub

End Class
