Imports System.Windows.Forms
Imports NPOI.SS.UserModel
Imports NUnit.Framework

' 034 + 036 Util.o.Excel: both exports through the Excel stand-in, read back with NPOI.
<TestFixture>
Public Class ExcelExportTests
    Inherits TestBase

    ''' <summary>
    ''' Reads the first sheet back as text; WorkbookFactory opens both .xls and .xlsx. Missing rows
    ''' become empty arrays so each list index matches a sheet row. LastCellNum is -1 on a row with
    ''' no cells, so Math.Max keeps the range count at zero or more. Missing cells read as "".
    ''' </summary>
    Private Shared Function ReadSheet(path As String) As List(Of String())
        Using fs As New IO.FileStream(path, IO.FileMode.Open, IO.FileAccess.Read)
            Dim sheet As ISheet = WorkbookFactory.Create(fs).GetSheetAt(0)
            Dim rows As New List(Of String())
            For r As Integer = 0 To sheet.LastRowNum
                Dim row As IRow = sheet.GetRow(r)
                rows.Add(If(row Is Nothing, {}, Enumerable.Range(0, Math.Max(0, CInt(row.LastCellNum))).Select(Function(c) If(row.GetCell(c) Is Nothing, "", row.GetCell(c).ToString())).ToArray()))
            Next
            Return rows
        End Using
    End Function

    ''' <summary>
    ''' Builds the 1-based export array: element 0 is left empty and element 1 holds the sheet.
    ''' Dados is (column, row), with row 0 as the headers. For rows = 2, Dados(1,0) is "Número",
    ''' Dados(1,2) is "C2" and Dados(2,2) is "Cliente 2".
    ''' </summary>
    Private Shared Function Export(rows As Integer) As Util.o.Excel.ClsMain.tDadosExport()
        Dim data(1) As Util.o.Excel.ClsMain.tDadosExport
        data(1).descricao = "Clientes"
        data(1).Titulo = "Lista de clientes"
        data(1).SubTitulo = "Activos"
        data(1).Data = "2026-12-15"
        ReDim data(1).Dados(2, rows)
        data(1).Dados(1, 0) = "Número" : data(1).Dados(2, 0) = "Nome"
        For z As Integer = 1 To rows
            data(1).Dados(1, z) = "C" & z : data(1).Dados(2, z) = "Cliente " & z
        Next
        Return data
    End Function

    <Test>
    Public Sub ExportArray_WritesTitleHeaderAndRows()
        Dim xls As New Util.o.Excel.ClsMain With {.FilePath = WorkDir, .FileName = "clientes.xls"}
        ' The returned path is FilePath & FileName joined as they are, so WorkDir must end with a
        ' separator.
        Dim path As String = xls.Go_ExcelIO(Export(2))
        Assert.AreEqual(WorkDir & "clientes.xls", path)
        Dim rows = ReadSheet(path)
        ' Layout: title, subtitle and date on rows 0 to 2, row 3 empty, headers on row 4 and data
        ' from row 5. That puts the second client on row 6.
        CollectionAssert.AreEqual({"Título", "Lista de clientes"}, rows(0))
        CollectionAssert.AreEqual({"Sub-título", "Activos"}, rows(1))
        CollectionAssert.AreEqual({"Data", "2026-12-15"}, rows(2))
        CollectionAssert.AreEqual({"Número", "Nome"}, rows(4))
        CollectionAssert.AreEqual({"C2", "Cliente 2"}, rows(6))
        Using fs As New IO.FileStream(path, IO.FileMode.Open, IO.FileAccess.Read)
            Dim book = WorkbookFactory.Create(fs)
            ' The sheet takes its name from descricao, and the header cells are written bold.
            Assert.AreEqual("Clientes", book.GetSheetName(0))
            Assert.IsTrue(book.GetSheetAt(0).GetRow(4).GetCell(0).CellStyle.GetFont(book).IsBold)
        End Using
    End Sub

    <Test>
    Public Sub ExportDataGridView_WritesItsColumnsAndRows()
        ' With AllowUserToAddRows off, the grid has no trailing blank row that would export as an
        ' extra line.
        Using grid As New DataGridView With {.AllowUserToAddRows = False, .Tag = "Tags"}
            grid.Columns.Add("TAG", "Tag")
            grid.Columns.Add("VALOR", "Valor")
            grid.Rows.Add("<<NOME>>", "Ana")
            grid.Rows.Add("<<NIF>>", "123456789012345")
            Dim xls As New Util.o.Excel.ClsMain With {.FilePath = WorkDir, .FileName = "tags.xlsx"}
            ' With the subtitle and date empty, the grid's headers land on row 2 and its rows
            ' follow.
            Dim path As String = xls.Go_ExcelIO(grid, "Tags do documento", "", "")
            Dim rows = ReadSheet(path)
            CollectionAssert.AreEqual({"Título", "Tags do documento"}, rows(0))
            CollectionAssert.AreEqual({"Tag", "Valor"}, rows(2))
            CollectionAssert.AreEqual({"<<NOME>>", "Ana"}, rows(3))
            ' The 15-digit value must come back digit for digit, not converted to a number format.
            CollectionAssert.AreEqual({"<<NIF>>", "123456789012345"}, rows(4))
        End Using

        ' A grid bound to a table with a NULL value exports that cell empty.
        Using table As New System.Data.DataTable(), bound As New DataGridView With {.AllowUserToAddRows = False, .Tag = "Tags", .BindingContext = New BindingContext()}
            table.Columns.Add("TAG") : table.Columns.Add("VALOR")
            table.Rows.Add("<<MORADA>>", DBNull.Value)
            bound.DataSource = table
            Dim xls As New Util.o.Excel.ClsMain With {.FilePath = WorkDir, .FileName = "nulos.xlsx"}
            Dim path As String
            ' Message boxes raised during the export are captured, not left waiting for input; the
            ' captured list is not checked.
            Using boxes = ReadMessageBoxes(New List(Of String))
                path = xls.Go_ExcelIO(bound, "Tags do documento", "", "")
            End Using
            CollectionAssert.AreEqual({"<<MORADA>>", ""}, ReadSheet(path)(3))
        End Using
    End Sub

    ''' <summary>
    ''' 20000 rows keep the export running long enough for the timer to find the progress window
    ''' Frm_Main.
    ''' </summary>
    <Test>
    Public Sub AbortFromTheProgressWindow_StopsBeforeTheLastRow()
        Dim xls As New Util.o.Excel.ClsMain With {.FilePath = WorkDir, .FileName = "longa.xls"}
        Dim aborted As Boolean = False
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               Dim progress = Application.OpenForms.OfType(Of Util.o.Excel.Frm_Main).FirstOrDefault()
                               ' The aborted flag, together with t.Stop, makes sure the window is
                               ' clicked only once, even if another tick arrives while the
                               ' confirmation is open.
                               If progress Is Nothing OrElse aborted Then Return
                               aborted = True
                               t.Stop()
                               ' Clicking PictureBox1 asks for confirmation; the answer Yes makes
                               ' the export stop.
                               Using AnswerMessageBoxes(DialogResult.Yes)
                                   Handle(progress, "PictureBox1_Click")
                               End Using
                           End Sub
        t.Start()
        Dim path As String = xls.Go_ExcelIO(Export(20000))
        Assert.IsTrue(aborted)
        ' An aborted export returns "" and leaves no file behind.
        Assert.AreEqual("", path)
        Assert.IsFalse(IO.File.Exists(WorkDir & "longa.xls"))
    End Sub

End Class
