Imports NUnit.Framework
Imports System.Windows.Forms
Imports Util.CPostal

' 003 Util.CPostal's postcode dialog on 033's reader, with a copy of the data folder's postcode
' files: searching, choosing and importing.
<TestFixture>
Public Class CPostalTests
    Inherits TestBase

    ''' <summary>
    ''' Copies the postcode files into WorkDir, so searches and imports work on a copy and the data
    ''' folder stays untouched.
    ''' </summary>
    Private Function Files() As String
        Dim folder As String = WorkDir & "CPOSTAL"
        IO.Directory.CreateDirectory(folder)
        For Each f As String In IO.Directory.GetFiles(IO.Path.Combine(DataFolder(), "CPOSTAL"))
            IO.File.Copy(f, IO.Path.Combine(folder, IO.Path.GetFileName(f)))
        Next
        Return folder
    End Function

    ''' <summary>Opens the dialog on district Lisboa and text, runs onOpen on it, and returns the dialog's results.</summary>
    Private Function Pick(filter As String, onOpen As Action(Of Form), Optional concelho As String = "") As String
        ' Search settings are given before the dialog opens: the folder of files, district Lisboa,
        ' an optional municipality and the starting text.
        Dim cp As New ClsMain With {.FilesDBPath = Files(), .Distrito = "Lisboa", .Concelho = concelho, .FiltroCP = filter}
        ' Go_CPostais shows frmMain modally and blocks, so the test's actions run from a timer
        ' ticking inside the dialog's message loop. The handler waits until the dialog is visible
        ' and modal, then stops the timer so it acts only once.
        Dim timer As New Timer With {.Interval = 200}
        Dim failure As Exception = Nothing
        AddHandler timer.Tick, Sub()
                                   Dim form = Application.OpenForms.OfType(Of frmMain).FirstOrDefault()
                                   If form Is Nothing OrElse Not form.Visible OrElse Not form.Modal Then Return
                                   timer.Stop()
                                   ' An assertion failing inside the tick would be raised in the
                                   ' dialog's loop rather than reported to the test. It is kept in
                                   ' failure and the dialog is closed so Go_CPostais returns, and
                                   ' the failure is rethrown once the forms are disposed.
                                   Try
                                       Assert.IsTrue(form.Enabled, "the dialog opens usable")
                                       onOpen(form)
                                   Catch ex As Exception
                                       failure = ex
                                       form.Close()
                                   End Try
                               End Sub
        timer.Start()
        cp.Go_CPostais()
        ' The closed dialog stays in OpenForms under Mono; dispose it so the next test finds its own.
        For Each f In Application.OpenForms.OfType(Of frmMain).ToList()
            f.Dispose()
        Next
        If failure IsNot Nothing Then Throw failure
        ' The four results are joined with "|", so a dialog closed without a choice gives "|||".
        Return cp.CODPOSTAL & "|" & cp.MORADA & "|" & cp.CLIENTE & "|" & cp.LOCALIDADE
    End Function

    Private Shared Function Lines(form As Form) As String()
        ' Returns the list's items as the text they display.
        Return DirectCast(Ctl(form, "lstCodigosPostais"), ListBox).Items.Cast(Of Object).Select(Function(i) i.ToString()).ToArray()
    End Function

    <Test>
    Public Sub SearchByDistrictMunicipalityAndText_ListsOnlyMatchingLines_AndOKReturnsTheChosenOne()
        Dim found As String() = Nothing, ofSintra As String() = Nothing
        Dim result As String = Pick("Rua", Sub(form)
                                               found = Lines(form)
                                               Dim concelhos = DirectCast(Ctl(form, "cmbConcelhos"), ComboBox)
                                               ' The municipality is chosen by its display text;
                                               ' FindIndex gives -1 if "Sintra" is missing.
                                               concelhos.SelectedIndex = concelhos.Items.Cast(Of clsItem).ToList().FindIndex(Function(i) i.DisplayText = "Sintra")
                                               DirectCast(Ctl(form, "txtFiltro"), TextBox).Text = "Horta"
                                               ' The search is run again explicitly after both
                                               ' filters change, and the lines are then read from
                                               ' the new result.
                                               DirectCast(form, frmMain).Prep_Go_FindRecords()
                                               ofSintra = Lines(form)
                                               DirectCast(Ctl(form, "lstCodigosPostais"), ListBox).SelectedIndex = 0
                                               ' The first line is selected and cmdPesquisar
                                               ' returns it. The address, client and locality come
                                               ' back in the result.
                                               Handle(form, "cmdPesquisar_Click")
                                           End Sub)
        ' Each line reads "postcode LOCALITY | address |client|locality"; these two lines have no
        ' client.
        Assert.AreEqual({"1100-053 LISBOA | Rua Augusta ||Lisboa", "1100-060 LISBOA | Rua do Ouro ||Lisboa"}, found)
        Assert.AreEqual(1, ofSintra.Length)
        Assert.AreEqual("2710-616 SINTRA | Largo Doutor Virgílio Horta |Câmara Municipal de Sintra|Sintra", result)
    End Sub

    <Test>
    Public Sub KO_ReturnsNothing()
        ' Button1 closes the dialog without a choice, so all four results stay empty.
        Assert.AreEqual("|||", Pick("Rua", Sub(form) Handle(form, "Button1_Click")))
    End Sub

    <Test>
    Public Sub MunicipalityGivenByTheCaller_IsPreselected()
        Dim shown As String = Nothing
        Pick("", Sub(form)
                     shown = DirectCast(Ctl(form, "cmbConcelhos"), ComboBox).Text
                     Handle(form, "Button1_Click")
                 End Sub, "SINTRA")
        Assert.AreEqual("Sintra", shown)
    End Sub

    <Test>
    Public Sub ValidateFile_RefusesALineWithAnotherFieldCount()
        Dim file As String = WorkDir & "todos_CP.txt"
        ' This line has 17 semicolon-separated fields and is accepted with 0; the next one has 9
        ' and must be refused.
        IO.File.WriteAllLines(file, {"11;06;1;Lisboa;9;Rua;;;;Nova;;;;;1100;999;LISBOA"})
        Assert.AreEqual(0, ModMain.Go_ValidateFile(file))
        IO.File.WriteAllLines(file, {"11;06;1;Lisboa;9;Rua;Nova;1100;999"})
        Assert.AreNotEqual(0, ModMain.Go_ValidateFile(file))
    End Sub

    <Test>
    Public Sub ImportedFile_IsFoundByTheNextSearch()
        Dim import As String = WorkDir & "todos_CP.txt"
        ' The postcode 1200-288 is built from the fields 1200 and 288, and the address from "Rua"
        ' and "Nova do Almada".
        IO.File.WriteAllLines(import, {"11;06;1;Lisboa;9;Rua;;;;Nova do Almada;;;;;1200;288;LISBOA"})
        Dim found As String() = Nothing
        Pick("Almada", Sub(form)
                           ' The file is imported into pv_FilesDBPath, the folder the open dialog
                           ' reads from, so the search that follows sees the new line without
                           ' reopening the dialog.
                           Assert.AreEqual(0, ModMain.Go_ImportFile(import, ModMain.pv_FilesDBPath))
                           DirectCast(form, frmMain).Prep_Go_FindRecords()
                           found = Lines(form)
                           Handle(form, "Button1_Click")
                       End Sub)
        Assert.AreEqual({"1200-288 LISBOA | Rua Nova do Almada ||Lisboa"}, found)
    End Sub

End Class
