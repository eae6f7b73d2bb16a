Imports System.Windows.Forms
Imports NUnit.Framework
Imports Milevex.ElsaTix

' 023 ElsaTix: the preview built from the database, the confirmed export and a batch's state change,
' through the wizard's and the batch window's own code.
<TestFixture>
Public Class ElsaTixTests

    ''' <summary>
    ''' Seeds one parent client with two child clients flagged as litigation, each with one folder
    ''' and one case. It also seeds the export data of the claimant, the mandatary and one of the
    ''' two debtors, then points M_Base's paths at the test data folder.
    ''' </summary>
    <OneTimeSetUp>
    Public Sub Seed()
        ' Only person 9001's name is stored encrypted, with quotes doubled for the SQL literal.
        ' The lawyer and the bank keep plain names.
        Exec("INSERT INTO PESSOAS (ID_PESSOA, NOME) VALUES (9001, '" & MileVex.JGWFLib.M_Cifrar.Cifrar("Construções Lopes SA").Replace("'", "''") & "'), (9002, 'Ana Advogada'), (9004, 'Banco Exemplo SA')")
        Exec("INSERT INTO PESSOAS (ID_PESSOA, NOME, MORADA, CPDESC) VALUES (9003, 'Rui Devedor', 'Rua Nova 5', '4000-100 Porto')")
        Exec("INSERT INTO ADV (ID_ADV, ID_PESSOA, INICIAIS, NUMERO, INACTIVO) VALUES (9001, 9002, 'AA', '12345L', 0)")
        ' ID_PARENT 9001 makes clients 9002 and 9003 children of 9001. Their persons, 9003 and
        ' 9004, are the debtors of the two cases.
        Exec("INSERT INTO CLIENTES (ID_CLIENTE, ID_PESSOA, NUMERO, ID_ADV, ID_PARENT, CONTENCIOSO) VALUES (9001, 9001, 'C9001', 9001, 0, 0), (9002, 9003, 'PC9002', 9001, 9001, 1), (9003, 9004, 'PC9003', 9001, 9001, 1)")
        Exec("INSERT INTO PASTAS (ID_PASTA, ID_CLIENTE, NUMERO) VALUES (9002, 9002, 'P9002'), (9003, 9003, 'P9003')")
        Exec("INSERT INTO [PROC] (ID_PROC, ID_PASTA, NUMERO, DES, CONTENCIOSO) VALUES (9002, 9002, 'INJ-9002', 'Dívida Rui', 1), (9003, 9003, 'INJ-9003', 'Dívida Banco', 1)")
        ' The capitals are 3000 and 20000. The preview test expects court fees of 51.00 and 153.00
        ' for them.
        Exec("INSERT INTO CONTENCIOSO (ID_PROC, CAPITAL, CAUSAPEDIR, CONTRATODATA, NOTIFEMAIL, TIPOTRANSCOMERCIAL, DISTRIBUICAO, DISTRIBCODTRIB, CELCONTRATO) VALUES " &
             "(9002, 3000, 1, '2026-01-15', 0, 1, 0, '1001', 1), (9003, 20000, 2, '2026-02-20', 0, 1, 0, '1001', 1)")
        ' Person 9003 has no row here, so the debtor of case 9002 has no NIF; the preview reports
        ' this as its single error. Person 9004 has DOMICILIOCONVENCIONADO 1.
        Exec("INSERT INTO PESSOAS_INJUNCOES (ID_PESSOA, NIF, NOME, MORADA, CP4, CP3, CPLOCALIDADE, CEDULA, DOMICILIOCONVENCIONADO, TIPONOTIFICACAO, ID_SOLMAND, TIPOENTIDADE) VALUES " &
             "(9001, '500000003', 'Construções Lopes SA', 'Rua do Ouro 10', '1100', '060', 'Lisboa', '', 0, 0, 0, 1), " &
             "(9002, '123456789', 'Ana Advogada', 'Av. da Liberdade 1', '1250', '140', 'Lisboa', '12345L', 0, 0, 0, 3), " &
             "(9004, '200000002', 'Banco Exemplo SA', 'Praça do Comércio 1', '1100', '148', 'Lisboa', '', 1, 0, 0, 2)")
        ' The wizard and the batch window read these shared M_Base fields. The paths are nested
        ' with trailing backslashes, so each one can be built by concatenation.
        M_Base._ConnectionString = ConnectionString()
        M_Base._RemotePath = DataFolder()
        M_Base._DocPath = M_Base._RemotePath & "DOC\"
        M_Base._LogPath = M_Base._RemotePath & "LOG\"
        M_Base._InjuncoesExportPath = M_Base._DocPath & "INJUNCOES\"
    End Sub

    ''' <summary>A timer (not started) that closes the export options window whenever it is open.</summary>
    Private Shared Function OptionsWindowCloser() As Timer
        ' A Windows Forms timer only ticks while a message loop runs, so it can close the options
        ' window even while a modal dialog is blocking the calling code.
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               ' The list is copied before any form is closed, because closing a
                               ' form changes Application.OpenForms during the loop.
                               For Each opcoes In Application.OpenForms.OfType(Of frmOpcoesExportacao).ToList()
                                   opcoes.Close()
                               Next
                           End Sub
        Return t
    End Function

    ''' <summary>The wizard for client 9001's two cases, with its preview built.</summary>
    Private Shared Function PreviewWizard() As frmMain
        ' frmListaProcessos takes the case ids as a comma-separated list. Both cases belong to
        ' children of client 9001.
        Dim f As New frmMain With {.frmIdCliente = 9001, .frmListaProcessos = "9002,9003", .frmSelfSelect = False}
        f.Show()
        Dim adv = CType(Ctl(f, "cmbAdvRequerente"), ComboBox)
        adv.SelectedIndex = adv.Items.Cast(Of cItemData).ToList().FindIndex(Function(i) i.Id = 9001)
        ' The debtors step has to be reset before the preview, which builds its data from it.
        CallMember(f, "Reset_SepRequeridos")
        Dim t = OptionsWindowCloser()
        t.Start()
        ' The options window may open during the preview, so the closer runs only around this
        ' call. Reset_SepPreview returns True when the preview was built.
        Assert.IsTrue(CBool(CallMember(f, "Reset_SepPreview", False)))
        ' Stopped so that it cannot close an options window a later step needs.
        t.Stop()
        Return f
    End Function

    <Test>
    Public Sub Preview_HoldsTheCasesValues_AndFlagsARequeridoWithoutNif()
        Using f = PreviewWizard()
            ' Data2Export is shared module state, filled by the preview that PreviewWizard built.
            Dim d = M_Base.Data2Export
            Assert.AreEqual("500000003", d.Requerente.DadosEntidade.NIF)
            Assert.AreEqual("12345L", d.Requerente.DadosMandatario.Cedula)
            ' The case array starts at index 1 with slot 0 unused, so UBound 2 means two cases at
            ' indexes 1 and 2.
            Assert.AreEqual(2, UBound(d.Injuncoes))
            ' The capital is written with two decimals and a point separator, so 3000 becomes
            ' "3000.00".
            Assert.AreEqual("3000.00", d.Injuncoes(1).Capital)
            Assert.AreEqual("51.00", d.Injuncoes(1).TaxaJustica)
            Assert.AreEqual("153.00", d.Injuncoes(2).TaxaJustica)
            Assert.AreEqual("Rui Devedor", d.Injuncoes(1).Requeridos(1).Nome)
            Assert.AreEqual("4000", d.Injuncoes(1).Requeridos(1).CP4)
            ' The flag is the text "true" because person 9004 has DOMICILIOCONVENCIONADO 1.
            Assert.AreEqual("true", d.Injuncoes(2).Requeridos(1).domicilioConvencionado)
            Assert.AreEqual(2, UBound(d.ResumoTaxas))
            ' The error list also leaves slot 0 unused, so Skip(1) keeps only the real errors.
            Dim errors = M_Base.aListaErrorsExportacao.Skip(1).ToList()
            Assert.AreEqual(1, errors.Count, String.Join(";", errors.Select(Function(e) e.Referencia & " " & e.PreInfo)))
            StringAssert.Contains("Rui Devedor", errors(0).Referencia)
            ' The label with nothing after it marks the empty NIF of the debtor that has no
            ' PESSOAS_INJUNCOES row.
            Assert.AreEqual("NIF: ", errors(0).PreInfo)
        End Using
    End Sub

    <Test>
    Public Sub ConfirmedExport_WritesTheFourTables()
        Using f = PreviewWizard()
            ' Every message box that appears during the export is answered OK.
            Using AnswerMessageBoxes(DialogResult.OK)
                ' The export comes first; Go_ExportOK then confirms it and returns True on
                ' success.
                CallMember(f, "Go_ExportarData")
                Assert.IsTrue(CBool(CallMember(f, "Go_ExportOK")))
            End Using
        End Using
        ' MAX picks the newest batch, since other tests in this fixture may also export for the
        ' same client and lawyer.
        Dim id = Scalar("SELECT MAX(ID_INJUNCAOEXPORTACAO) FROM INJUNCAOEXPORTACAO WHERE ID_CLIENTE = 9001 AND ID_ADV = 9001")
        Assert.IsNotNull(id)
        Assert.AreEqual(2, Scalar("SELECT COUNT(*) FROM R_PROC_INJUNCAOEXPORTACAO WHERE ID_INJUNCAOEXPORTACAO = " & id))
        ' Each of the two cases gets a state row with state 10001 in the new batch.
        Assert.AreEqual(2, Scalar("SELECT COUNT(*) FROM R_PROC_TINJUNCAOESTADO WHERE ID_INJUNCAOEXPORTACAO = " & id & " AND ID_T_INJUNCAOESTADO = 10001"))
        ' Debtor person 9003 is recorded against case 9002 with ISINTER 0.
        Assert.AreEqual(1, Scalar("SELECT COUNT(*) FROM R_INJUNCAOEXPORTACAO_REQUERIDOS WHERE ID_INJUNCAOEXPORTACAO = " & id & " AND ID_PESSOA = 9003 AND ID_PROC = 9002 AND ISINTER = 0"))
        StringAssert.StartsWith("INJU", CStr(Scalar("SELECT FILENAME FROM INJUNCAOEXPORTACAO WHERE ID_INJUNCAOEXPORTACAO = " & id)))
    End Sub

    <Test>
    Public Sub ManageExported_ChangingAState_InsertsTheStateRow()
        Dim today As String = Format(Now, "yyyy-MM-dd")
        ' Inserts a batch with fixed id 99901 directly, so that the window has a known batch with
        ' one case and one state without running an export.
        Exec("INSERT INTO INJUNCAOEXPORTACAO (ID_FICHEIRO, ID_INJUNCAOEXPORTACAO, DATA, FILEPATH, FILENAME, CONFIRMADO, ID_CLIENTE, ID_ADV) VALUES (99901, 99901, '" & today & "', 'INJUNCOES\', 'x.xml', 0, 9001, 9001)")
        Exec("INSERT INTO R_PROC_INJUNCAOEXPORTACAO (ID_PROC, ID_INJUNCAOEXPORTACAO) VALUES (9002, 99901)")
        Exec("INSERT INTO R_PROC_TINJUNCAOESTADO (ID_R_PROC_TINJUNCAOESTADO, ID_PROC, ID_INJUNCAOEXPORTACAO, ID_T_INJUNCAOESTADO, DATA) VALUES (99901, 9002, 99901, 10001, '" & today & "')")
        Using f As New frmManageExported
            f.Show()
            Dim files = CType(Ctl(f, "DataGridViewFiles"), DataGridView)
            ' The row is found by the grid's "Nº Ficheiro" column, which holds the batch id.
            Dim row = files.Rows.Cast(Of DataGridViewRow).First(Function(r) CLng(r.Cells("Nº Ficheiro").Value) = 99901)
            files.ClearSelection()
            row.Selected = True
            ' Loads the cases of batch 99901 into the second grid, whose first row is then
            ' selected.
            CallMember(f, "DoSearchProcessos", 99901L)
            CType(Ctl(f, "DataGridViewInjuncoes"), DataGridView).Rows(0).Selected = True
            CType(Ctl(f, "chkEstado"), CheckBox).Checked = True
            ' The state checkbox and the "change" option together make the save alter the selected
            ' case's state.
            CType(Ctl(f, "rbtnAltera"), RadioButton).Checked = True
            Dim estados = CType(Ctl(f, "ComboEstadosAlterar"), ComboBox)
            estados.SelectedIndex = estados.Items.Cast(Of cItemData).ToList().FindIndex(Function(i) i.Id = 10002)
            ' Answers Yes to the save confirmation.
            Using AnswerMessageBoxes(DialogResult.Yes)
                Handle(f, "btnGravar_Click")
            End Using
        End Using
        ' The save must have added exactly one row with the new state 10002 for that case and
        ' batch.
        Assert.AreEqual(1, Scalar("SELECT COUNT(*) FROM R_PROC_TINJUNCAOESTADO WHERE ID_PROC = 9002 AND ID_INJUNCAOEXPORTACAO = 99901 AND ID_T_INJUNCAOESTADO = 10002"))
    End Sub

    <Test>
    Public Sub ConfirmedExport_FromTheStart_LeavesTheExportedBatchesWindowOpen_AndTheProgramEndsWithIt()
        ' The timer's handler sets these flags, because M_Start.Main holds control until the
        ' program ends.
        Dim exported, managerAlone, forced As Boolean
        Dim closedAt As Date = Date.MaxValue
        Dim options = OptionsWindowCloser()
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               ' Watchdog: if the program is still running 10 seconds after the
                               ' batches window closed, its loop is ended by force and forced
                               ' records that, so the test cannot hang.
                               If closedAt < Date.MaxValue AndAlso Now > closedAt.AddSeconds(10) Then
                                   forced = True
                                   Application.ExitThread()
                                   Return
                               End If
                               Dim wizard = Application.OpenForms.OfType(Of frmMain).FirstOrDefault(Function(f) f.Visible)
                               ' On the first tick that finds the wizard visible, it runs the same
                               ' steps as PreviewWizard and then presses the wizard's own export
                               ' OK button, only once.
                               If wizard IsNot Nothing AndAlso Not exported Then
                                   exported = True
                                   Dim adv = CType(Ctl(wizard, "cmbAdvRequerente"), ComboBox)
                                   adv.SelectedIndex = adv.Items.Cast(Of cItemData).ToList().FindIndex(Function(i) i.Id = 9001)
                                   CallMember(wizard, "Reset_SepRequeridos")
                                   CallMember(wizard, "Reset_SepPreview", False)
                                   CallMember(wizard, "Go_ExportarData")
                                   Handle(wizard, "butExportOK_Click")
                               ElseIf exported AndAlso wizard Is Nothing AndAlso closedAt = Date.MaxValue Then
                                   ' The user goes on in the exported-batches window, then closes it.
                                   closedAt = Now
                                   ' Once the wizard has gone, the exported-batches window must
                                   ' still be open. Closing it should then end the program.
                                   Dim manager = Application.OpenForms.OfType(Of frmManageExported).FirstOrDefault(Function(f) f.Visible)
                                   managerAlone = manager IsNot Nothing
                                   If managerAlone Then manager.Close()
                               End If
                           End Sub
        Using AnswerMessageBoxes(DialogResult.OK)
            options.Start()
            t.Start()
            ' Starts the program with "1", client 9001 and cases "9002,9003". The call only
            ' returns once the program's message loop ends.
            M_Start.Main({"1", "9001", "9002,9003"})
            t.Stop()
            options.Stop()
        End Using
        ' The export's progress splash is only hidden; the next tests count the open forms.
        For Each f In Application.OpenForms.Cast(Of Form).ToList()
            f.Dispose()
        Next
        Assert.IsTrue(exported)
        Assert.IsTrue(managerAlone, "the exported-batches window closed with the wizard")
        ' forced being True would mean Main only returned because of the watchdog.
        Assert.IsFalse(forced, "the program went on after its last window closed")
    End Sub

    ''' <summary>Validates a file in frmValidateXML as its button does; returns the error count and messages.</summary>
    Private Shared Function Validate(xml As String) As Tuple(Of Long, String)
        ' The message boxes are answered OK for as long as the form is open.
        Using f As New frmValidateXML, boxes = AnswerMessageBoxes(DialogResult.OK)
            f.Show()
            Ctl(f, "txtXmlFile").Text = xml
            Ctl(f, "txtXsdFile").Text = IO.Path.Combine(DataFolder(), "MODELOS", "INJUNCOES", "InjunLote_1_5.xsd")
            Handle(f, "butGoValidate_Click")
            ' The error count and the collected messages are read from the form after its validate
            ' handler ran.
            Return Tuple.Create(f.AuxCtrXMLvsXSDValidation, f.AuxStrXMLvsXSDValidation)
        End Using
    End Function

    <Test>
    Public Sub ValidateXml_AnExportedBatchIsClean_AWrongNifIsItsOnlyError()
        ' Runs only Go_ExportarData, which writes the XML file the validation below reads.
        Using f = PreviewWizard(), boxes = AnswerMessageBoxes(DialogResult.OK)
            CallMember(f, "Go_ExportarData")
        End Using
        ' Takes the most recently written XML anywhere under the export path. Backslashes are
        ' turned into '/' so the path also works where '/' is the separator.
        Dim file As String = New IO.DirectoryInfo(M_Base._InjuncoesExportPath.Replace("\", "/")).GetFiles("*.xml", IO.SearchOption.AllDirectories).OrderBy(Function(x) x.LastWriteTime).Last().FullName
        Assert.AreEqual(0L, Validate(file).Item1)
        Dim wrongNif As String = IO.Path.Combine(IO.Path.GetTempPath(), "milevex-nif.xml")
        ' Puts a letter into the claimant's NIF. The schema then rejects that attribute and
        ' nothing else.
        IO.File.WriteAllText(wrongNif, IO.File.ReadAllText(file).Replace("nif=""500000003""", "nif=""50000000X"""))
        Dim broken = Validate(wrongNif)
        Assert.AreEqual(1L, broken.Item1, broken.Item2)
        ' This is the wording of the schema validator's message for the bad attribute.
        StringAssert.Contains("nif' attribute has an invalid value", broken.Item2)
    End Sub

End Class
