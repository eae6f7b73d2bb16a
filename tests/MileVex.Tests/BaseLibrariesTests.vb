Imports NUnit.Framework

''' <summary>
''' TestBase supplies WorkDir and DatedFolder, which these tests use for the files the libraries
''' write.
''' </summary>
<TestFixture>
Public Class BaseLibrariesTests
    Inherits TestBase

    <Test>
    Public Sub Validation_AcceptsAndRefuses_NifPostcodeEmail()
        Dim v As New Util.GenericLib.Validation
        Assert.IsTrue(v.Is_ValidNIF_PT("123456789"))
        ' This NIF differs from the accepted one only in its last digit, and the next one differs
        ' only in its first digit; both must be refused.
        Assert.IsFalse(v.Is_ValidNIF_PT("123456780"))
        Assert.IsFalse(v.Is_ValidNIF_PT("323456789"))
        Assert.IsTrue(v.Is_ValidCodigoPostal_PT("1000-001"))
        ' The same digits without the hyphen are refused, so the hyphen is required.
        Assert.IsFalse(v.Is_ValidCodigoPostal_PT("1000001"))
        Assert.IsTrue(v.Is_ValidEmailFormat("ana.silva@example.pt"))
        ' Refused because of the doubled dot and the domain with no dot.
        Assert.IsFalse(v.Is_ValidEmailFormat("ana..silva@example"))
    End Sub

    <Test>
    Public Sub JCifraSQL_Cifra_EncodesWithMarker_AndDecodesBack()
        ' Cifra returns a SQL string; Value gives the plain text, which ends with the "@@" marker.
        Dim encoded As String = JCifraSQL.UserDefinedFunctions.Cifra("Maria Lopes").Value
        StringAssert.EndsWith("@@", encoded)
        ' The database function and the programs' Cifrar must give the same text, because rows
        ' written by either are read by the other.
        Assert.AreEqual(MileVex.JGWFLib.M_Cifrar.Cifrar("Maria Lopes"), encoded, "the programs' Cifrar")
        ' Passing an already marked value to the same function turns it back into the original
        ' text.
        Assert.AreEqual("Maria Lopes", JCifraSQL.UserDefinedFunctions.Cifra(encoded).Value)
    End Sub

    <Test>
    Public Sub ZaldaDex_GoProcessLog_WritesDatedLogFile()
        Dim jlog As New MileVex.ZaldaDex.ClsJLog
        jlog.LogFilePath = WorkDir
        jlog.LogFileName = "WF"
        jlog.LogProcessType = MileVex.ZaldaDex.ClsJLog.eTipoErrorProcess.WriteLog
        ' With WriteLog, the entry goes to a yyyyMMdd_WF.log file inside the dated folder under
        ' LogFilePath, and the message is formatted as "Erro (process) : number - text".
        jlog.Go_ProcessLog("Classificar", 5, "falhou", "detalhe")
        Dim f As String = IO.Path.Combine(DatedFolder(WorkDir), Format(Today, "yyyyMMdd") & "_WF.log")
        Assert.IsTrue(IO.File.Exists(f), f)
        StringAssert.Contains("Erro (Classificar) : 5 - falhou", IO.File.ReadAllText(f))
    End Sub

    <Test>
    Public Sub UtilLog_GoProcessLog_AppendsRecordUnderHeader()
        Dim l As New Util.Log.clsMain
        l._FilePath = WorkDir
        l._AppName = "Teste"
        l._LogType = Util.Log.clsMain.eLogtype.SQL
        l._LogDesc = "primeiro"
        l.Go_ProcessLog()
        l._LogDesc = "segundo"
        l.Go_ProcessLog()
        ' This log's file name is just the date plus .log, without the application name.
        Dim lines() As String = IO.File.ReadAllLines(IO.Path.Combine(DatedFolder(WorkDir), Format(Now, "yyyyMMdd") & ".log"))
        ' Three lines for two calls: the header is written once, and the second call appends its
        ' record without writing it again.
        Assert.AreEqual(3, lines.Length)
        StringAssert.StartsWith("Data", lines(0))
        StringAssert.EndsWith(vbTab & "primeiro", lines(1))
        ' The records are tab-separated, and the fourth field of the second record reads 2.
        Assert.AreEqual("2", lines(2).Split(ControlChars.Tab)(3))
    End Sub

    <Test>
    Public Sub JLib_File_WritesCopiesListsAndRefusesOverwrite()
        Dim f As New Selnefen.JLib.File
        f.DirectoryMake(WorkDir & "a")
        f.FileWrite(WorkDir & "a/um.txt", "texto")
        f.FileCopy(WorkDir & "a/um.txt", WorkDir & "a/dois.txt")
        Assert.AreEqual("texto", f.FileRead(WorkDir & "a/dois.txt"))
        Dim files() As String = Nothing
        ' The file list comes back through the files argument, which is why it starts as Nothing;
        ' both copies match *.txt.
        Assert.IsTrue(f.FilesInFolderToArray(WorkDir & "a", "*.txt", files, False))
        Assert.AreEqual(2, files.Length)
        ' Copying onto an existing file must throw. Afterwards, Err.Number is expected to hold 55,
        ' so the refusal is raised through the VB Err object.
        Assert.Catch(Sub() f.FileCopy(WorkDir & "a/um.txt", WorkDir & "a/dois.txt"))
        Assert.AreEqual(55, Err.Number)
    End Sub

End Class
