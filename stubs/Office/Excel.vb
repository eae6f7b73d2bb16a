' Stand-in for Microsoft Excel's automation object (not Excel): Application (ProgId
' "Excel.Application"), Workbooks, Workbook, Worksheets, Worksheet, Range, with only the members
' the suite calls. Cell values, sheet names and bold fonts are kept and SaveAs writes a real
' workbook with NPOI (.xls or .xlsx by the file name); the other formatting calls are accepted
' and do not change the saved values.
Imports System.Runtime.InteropServices
Imports NPOI.SS.UserModel

Namespace Microsoft.Office.Interop.Excel

    <ProgId("Excel.Application"), ComVisible(True)>
    Public Class Application
        Public ReadOnly Property Workbooks As New Workbooks(Me)
        Public Property Visible As Boolean

        ''' <summary>A cell of the active sheet: the one of the workbook added or opened last.</summary>
        Public Property Cells(ByVal row As Integer, ByVal column As Integer) As Object
            Get
                ' Excel uses the active workbook's active sheet. Here it is always the first sheet
                ' of the workbook added or opened last, because ActiveSheet never moves.
                Return Workbooks(Workbooks.Count).ActiveSheet.Cells(row, column)
            End Get
            Set(value As Object)
                Workbooks(Workbooks.Count).ActiveSheet.Cells(row, column) = value
            End Set
        End Property

        Public Sub Quit()
            Workbooks.Clear()
        End Sub
    End Class

    Public Class Workbooks
        Implements IEnumerable
        Private ReadOnly _app As Application
        Private ReadOnly _books As New List(Of Workbook)

        Friend Sub New(app As Application)
            _app = app
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _books.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Object) As Workbook
            Get
                ' Only a number works here. A workbook name, which Excel also accepts, fails in
                ' CInt.
                Return _books(CInt(index) - 1)
            End Get
        End Property

        ''' <summary>A new workbook with one sheet, Folha1.</summary>
        Public Function Add() As Workbook
            Dim wb As New Workbook(_app, "")
            wb.Worksheets.Add()
            _books.Add(wb)
            Return wb
        End Function

        ''' <summary>Reads a saved workbook's sheets and cell values.</summary>
        Public Function Open(ByVal fileName As Object) As Workbook
            Dim wb As New Workbook(_app, CStr(fileName))
            Using fs As New Global.System.IO.FileStream(CStr(fileName), Global.System.IO.FileMode.Open, Global.System.IO.FileAccess.Read)
                Dim book As IWorkbook = WorkbookFactory.Create(fs)
                For i As Integer = 0 To book.NumberOfSheets - 1
                    Dim ws As Worksheet = wb.Worksheets.Add(If(i = 0, Nothing, wb.Worksheets(i)))
                    ws.Name = book.GetSheetAt(i).SheetName
                    For Each r As IRow In book.GetSheetAt(i)
                        For Each cell As ICell In r.Cells
                            ' Only numeric cells come back as numbers, so dates read as serial
                            ' numbers. Text, booleans, formulas and other cells come back as
                            ' NPOI's text of the cell.
                            ws.Cells(r.RowNum + 1, cell.ColumnIndex + 1) = If(cell.CellType = CellType.Numeric, CObj(cell.NumericCellValue), cell.ToString())
                        Next
                    Next
                Next
            End Using
            _books.Add(wb)
            Return wb
        End Function

        Friend Sub Remove(wb As Workbook)
            _books.Remove(wb)
        End Sub

        Friend Sub Clear()
            _books.Clear()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _books.GetEnumerator()
        End Function
    End Class

    Public Class Workbook
        Private ReadOnly _app As Application
        Public ReadOnly Property Worksheets As New Sheets(Me)
        Public ReadOnly Property FullName As String

        Public ReadOnly Property ActiveSheet As Worksheet
            Get
                ' Adding a sheet does not change this, whereas in Excel the new sheet becomes the
                ' active one.
                Return Worksheets(1)
            End Get
        End Property

        Friend Sub New(app As Application, fileName As String)
            _app = app
            FullName = fileName
        End Sub

        ''' <summary>Writes the workbook: .xlsx as Office Open XML, any other name as .xls.</summary>
        Public Sub SaveAs(ByVal fileName As Object)
            Dim path As String = CStr(fileName)
            Dim book As IWorkbook
            If path.EndsWith(".xlsx", StringComparison.OrdinalIgnoreCase) Then
                book = New NPOI.XSSF.UserModel.XSSFWorkbook()
            Else
                book = New NPOI.HSSF.UserModel.HSSFWorkbook()
            End If
            Dim bold As IFont = book.CreateFont()
            bold.IsBold = True
            Dim boldStyle As ICellStyle = book.CreateCellStyle()
            boldStyle.SetFont(bold)
            For Each ws As Worksheet In Worksheets
                ws.Save(book.CreateSheet(ws.Name), boldStyle)
            Next
            Using fs As New Global.System.IO.FileStream(path, Global.System.IO.FileMode.Create, Global.System.IO.FileAccess.Write)
                book.Write(fs)
            End Using
            _FullName = path
        End Sub

        Public Sub Close(Optional ByVal saveChanges As Object = Nothing)
            ' saveChanges is ignored, so nothing is written even where Excel would save the
            ' workbook.
            _app.Workbooks.Remove(Me)
        End Sub
    End Class

    Public Class Sheets
        Implements IEnumerable
        Private ReadOnly _book As Workbook
        Private ReadOnly _sheets As New List(Of Worksheet)

        Friend Sub New(book As Workbook)
            _book = book
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _sheets.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Object) As Worksheet
            Get
                If TypeOf index Is String Then Return _sheets.First(Function(s) s.Name = CStr(index))
                Return _sheets(CInt(index) - 1)
            End Get
        End Property

        ''' <summary>A new sheet after After or, as Excel does without it, before the active sheet (the first).</summary>
        Public Function Add(Optional After As Object = Nothing) As Worksheet
            Dim ws As New Worksheet("Folha" & (_sheets.Count + 1))
            _sheets.Insert(If(After Is Nothing, 0, _sheets.IndexOf(DirectCast(After, Worksheet)) + 1), ws)
            Return ws
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _sheets.GetEnumerator()
        End Function
    End Class

    Public Class Worksheet
        Public Property Name As String
        Friend ReadOnly Values As New Dictionary(Of Tuple(Of Integer, Integer), Object)
        Friend ReadOnly Bold As New HashSet(Of Tuple(Of Integer, Integer))
        Public ReadOnly Property PageSetup As New PageSetup
        Public ReadOnly Property Columns As New Range(Me, 1, 1, 1, 16384)

        Friend Sub New(name As String)
            Me.Name = name
        End Sub

        Public Property Cells(ByVal row As Integer, ByVal column As Integer) As Object
            Get
                Return New Range(Me, row, column, row, column)
            End Get
            Set(value As Object)
                Values(Tuple.Create(row, column)) = If(TypeOf value Is Range, CType(value, Range).Value, value)
            End Set
        End Property

        ''' <summary>An A1 address or range ("B4", "B4:F9").</summary>
        Public ReadOnly Property Range(ByVal address As Object, Optional ByVal address2 As Object = Nothing) As Range
            Get
                Dim parts() As String = CStr(address).Split(":"c)
                Dim r1, c1, r2, c2 As Integer
                ParseA1(parts(0), r1, c1)
                ' Excel accepts absolute addresses ("$B$4"), sheet-qualified addresses and names,
                ' but here they fail in ParseA1.
                If parts.Length > 1 Then ParseA1(parts(1), r2, c2) Else r2 = r1 : c2 = c1
                Return New Range(Me, Math.Min(r1, r2), Math.Min(c1, c2), Math.Max(r1, r2), Math.Max(c1, c2))
            End Get
        End Property

        Private Shared Sub ParseA1(a1 As String, ByRef row As Integer, ByRef column As Integer)
            column = 0
            Dim k As Integer = 0
            While k < a1.Length AndAlso Char.IsLetter(a1(k))
                column = column * 26 + (AscW(Char.ToUpperInvariant(a1(k))) - AscW("A"c) + 1)
                k += 1
            End While
            row = CInt(a1.Substring(k))
        End Sub

        Friend Sub Save(sheet As ISheet, boldStyle As ICellStyle)
            For Each kv In Values
                Dim r As IRow = If(sheet.GetRow(kv.Key.Item1 - 1), sheet.CreateRow(kv.Key.Item1 - 1))
                Dim cell As ICell = r.CreateCell(kv.Key.Item2 - 1)
                Dim v As Object = kv.Value
                ' Assigning Nothing writes an empty text cell here, where Excel leaves the cell
                ' blank.
                If v Is Nothing OrElse IsDBNull(v) Then
                    cell.SetCellValue("")
                ElseIf TypeOf v Is String AndAlso CStr(v).StartsWith("'") Then
                    cell.SetCellValue(CStr(v).Substring(1))
                ElseIf TypeOf v Is Date Then
                    ' Dates are saved as text, where Excel stores them as date serial numbers.
                    cell.SetCellValue(CDate(v).ToString("yyyy-MM-dd HH:mm:ss"))
                ElseIf TypeOf v Is Boolean Then
                    cell.SetCellValue(CBool(v))
                ElseIf IsNumeric(v) AndAlso Not TypeOf v Is String Then
                    cell.SetCellValue(CDbl(v))
                Else
                    cell.SetCellValue(CStr(v))
                End If
                If Bold.Contains(kv.Key) Then cell.CellStyle = boldStyle
            Next
        End Sub

    End Class

    ''' <summary>A block of cells; Value reads or writes its first cell.</summary>
    Public Class Range
        Private ReadOnly _sheet As Worksheet
        Private ReadOnly _r1, _c1, _r2, _c2 As Integer
        Public ReadOnly Property Font As New Font(Me)
        Public ReadOnly Property Interior As New Interior
        Public ReadOnly Property Borders As New Borders
        Public Property HorizontalAlignment As Object

        Friend Sub New(sheet As Worksheet, r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer)
            _sheet = sheet : _r1 = r1 : _c1 = c1 : _r2 = r2 : _c2 = c2
        End Sub

        Public Property Value As Object
            Get
                ' A multi-cell range gives only its first cell's value, where Excel would give a
                ' two-dimensional array.
                Dim v As Object = Nothing
                _sheet.Values.TryGetValue(Tuple.Create(_r1, _c1), v)
                Return v
            End Get
            Set(value As Object)
                For r As Integer = _r1 To _r2
                    For c As Integer = _c1 To _c2
                        _sheet.Values(Tuple.Create(r, c)) = value
                    Next
                Next
            End Set
        End Property

        Friend Sub SetBold(value As Boolean)
            ' Only cells that already hold a value are marked, so bold set on a range before it is
            ' filled is lost, unlike in Excel.
            For Each key In _sheet.Values.Keys.Where(Function(k) k.Item1 >= _r1 AndAlso k.Item1 <= _r2 AndAlso k.Item2 >= _c1 AndAlso k.Item2 <= _c2).ToList()
                If value Then _sheet.Bold.Add(key) Else _sheet.Bold.Remove(key)
            Next
            If _r1 = _r2 AndAlso _c1 = _c2 AndAlso value Then _sheet.Bold.Add(Tuple.Create(_r1, _c1))
        End Sub

        Public Sub AutoFit()
        End Sub

        Public Function BorderAround(Optional ByVal lineStyle As Object = Nothing, Optional ByVal weight As Object = Nothing, Optional ByVal colorIndex As Object = Nothing) As Object
            Return True
        End Function

        Public Function AutoFilter(Optional ByVal Field As Object = Nothing) As Object
            Return True
        End Function
    End Class

    Public Class Font
        Private ReadOnly _range As Range
        Private _bold As Boolean
        Public Property Name As Object
        Public Property Size As Object

        Friend Sub New(range As Range)
            _range = range
        End Sub

        Public Property Bold As Object
            Get
                Return _bold
            End Get
            Set(value As Object)
                _bold = CBool(value)
                _range.SetBold(_bold)
            End Set
        End Property
    End Class

    Public Class Interior
        Public Property ColorIndex As Object
    End Class

    Public Class Borders
        Public Property LineStyle As Object
        Public Property Weight As Object
    End Class

    Public Class PageSetup
        Public Property BottomMargin As Object
        Public Property TopMargin As Object
        Public Property HeaderMargin As Object
        Public Property FooterMargin As Object
        Public Property LeftMargin As Object
        Public Property RightMargin As Object
        Public Property Orientation As Object
    End Class

    Public Enum XlBorderWeight
        xlThin = 2
    End Enum

    Public Enum XlColorIndex
        xlColorIndexAutomatic = -4105
    End Enum

End Namespace
