' Writes tabular data into a new Excel workbook through late-bound COM automation and saves it to
' the configured folder and file name. ExportArray2Excel turns each element of an array of export
' records into its own worksheet, and ExportDataGridView2Excel writes one worksheet from a grid's
' headers and cells. Both lay out an optional title block, a header row, the data rows and a
' closing band with the same formatting. GetRangeIDX converts numeric column and row positions
' into A1-style addresses for every formatting call. Progress goes to the shared LabProgress
' object, and the shared AbortExport flag is polled after each DoEvents call.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Module M_ExcelIO

    ''' <summary>
    ''' Late-bound object whose Text property both exports overwrite with progress strings of the
    ''' form "2/2 - phase/2 - total/current". It is used without a Nothing check, so it must be
    ''' assigned before an export runs; otherwise the first progress update throws and the export
    ''' ends in the error message box.
    ''' </summary>
    Public LabProgress As Object
    ''' <summary>
    ''' Polled right after each DoEvents call. Because DoEvents lets pending UI events run, a
    ''' handler can set it to True mid-export. The export then returns an empty string, while its
    ''' Finally block still closes Excel unsaved and restores the culture. The exports never reset
    ''' it, so the caller must clear it before starting another export.
    ''' </summary>
    Public AbortExport As Boolean

    ''' <summary>
    ''' Builds an A1-style cell address from a 1-based column and row; for example, column 3 and row
    ''' 5 give "C5". Columns up to 26 map to one letter. Columns 27 to 255 use two letters, the
    ''' first from the number of whole 26-blocks in column-1 and the second from the remainder.
    ''' Above 255 no letters are produced and only the row digits come back.
    ''' </summary>
    Private Function GetRangeIDX(ByVal theColumn As Long, ByVal theRow As Long) As String

        Dim strTemp As String
        Dim strTemp3 As String

        ' This empty string is what the caller gets back when an exception is caught below.
        GetRangeIDX = ""

        Try

            'Avoid getting .5000000002 due to some long numbers :(
            strTemp = Trim(Str(theRow))


            'Reset to zero all variables ...
            strTemp3 = ""

            'Calculate first character
            'Check if the column is > 26, and calculate it's 2 digit
            If theColumn <= 255 Then
                If theColumn <= 26 Then
                    strTemp3 = Chr(65 + theColumn - 1)
                Else
                    ' Worked values: column 28 gives Int(27/26)=1, so "A", and 27-26=1, so "B",
                    ' yielding "AB". Column 52 gives "A" and 51-26=25, so "Z", yielding "AZ".
                    ' Column 53 gives Int(52/26)=2, so "B", and 52-52=0, so "A", yielding "BA".
                    strTemp3 = Chr(65 + (Int((theColumn - 1) / 26) - 1)) & Chr(65 + (theColumn - 1) - (26 * Int((theColumn - 1) / 26)))
                End If
            End If

            'Build and return the result string
            GetRangeIDX = strTemp3 & strTemp

        Catch ex As Exception
            ' Errors are shown in a modal box rather than rethrown, so the calling export keeps
            ' running with the empty address.
            MsgBox("Erro : " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Atenção")
        End Try

    End Function

    ''' <summary>
    ''' Creates one worksheet per element of TheArray starting at index 1, since element 0 is never
    ''' read. It returns the saved workbook's full path, or an empty string when the array has
    ''' nothing above index 0, when the user aborts, or when any step fails. Each element's Dados is
    ''' indexed as (column, row): row 0 holds the header texts, rows 1 onward hold the data, and
    ''' column index 0 is skipped.
    ''' </summary>
    Public Function ExportArray2Excel(ByRef TheArray() As ClsMain.tDadosExport) As String

        Dim objExcel As Object
        Dim objExcel_WorkBook As Object
        Dim objExcel_SheetBook As Object

        Dim Column As Integer
        Dim Line As Integer
        Dim y As Integer
        Dim z As Integer

        Dim LastColumn As Integer
        Dim LastLine As Integer

        Dim IsNumeric_Result As Boolean
        Dim ExportName_Temp As Integer
        Dim PrevPrint2Excel As Boolean

        Dim oldRegion As System.Globalization.CultureInfo

        ExportArray2Excel = ""
        'Creates the Excel Sheet with the data
        Try
            ' A UBound of 0 means only the unread slot 0 exists, so nothing is exported and Excel
            ' is never started.
            If UBound(TheArray) > 0 Then

                ' The current culture is saved before switching so the Finally block can put it
                ' back. oldRegion stays Nothing when this branch is skipped, which is why the
                ' restore there is guarded.
                oldRegion = System.Threading.Thread.CurrentThread.CurrentCulture
                ' Every Excel call below runs under en-US until the Finally block restores the
                ' saved culture.
                System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")

                ' Starts a separate Excel instance through late binding, which is why the workbook
                ' and sheet variables are Object and Option Strict is Off.
                objExcel = CreateObject("Excel.Application")            'Open Excel
                objExcel.Workbooks.Add()                                'Adds a new Workbook
                ' Index 1 refers to the workbook just added to this new instance.
                objExcel_WorkBook = objExcel.Workbooks(1)               'Assigns the first WorkBook

                Dim i As Long

                ' i counts sheet positions from 0 while TheArray is read at i + 1, so an array
                ' with UBound 3 produces three sheets from elements 1 to 3.
                For i = 0 To UBound(TheArray) - 1

                    'Create a new worksheet
                    If objExcel_WorkBook.Worksheets.Count - 1 >= i Then
                        ' Sheets that already exist in the new workbook are reused in order. With
                        ' three existing sheets, i = 0 to 2 take sheets 1 to 3 and i = 3 adds a
                        ' fourth. Existing sheets beyond the array's count stay in the saved file.
                        objExcel_SheetBook = objExcel_WorkBook.Worksheets.Item(i + 1)
                    Else
                        ' Adding after the current last sheet keeps the worksheet order matching
                        ' the array order.
                        objExcel_SheetBook = objExcel_WorkBook.Worksheets.Add(After:=objExcel_WorkBook.Worksheets(objExcel_WorkBook.Worksheets.Count))
                    End If

                    'Set the worksheet name
                    objExcel_SheetBook.Name = TheArray(i + 1).descricao

                    ' The sheet name set just above comes from descricao. Excel rejects names that
                    ' are too long, duplicated or contain certain characters, and that raises an
                    ' exception which ends the export in the Catch block.
                    With objExcel_SheetBook

                        PrevPrint2Excel = False

                        Line = 0
                        Column = 0
                        ' Line starts one row above xls_StartLine because each optional title,
                        ' sub-title and Data row increments it before writing.
                        Line = xls_StartLine - 1

                        ' Each optional block writes a label in the start column and its value in
                        ' the next column on the same row, then formats both cells. A blank field
                        ' is skipped and takes no row.
                        If TheArray(i + 1).Titulo <> "" Then                ' Add the Titulo
                            PrevPrint2Excel = True
                            Column = xls_StartColumn
                            Line = Line + 1                                 ' Increments the Line counter

                            .Cells(Line, Column) = "Título"                 ' Adds the Title label
                            ' Each formatting property gets its own Range lookup built by
                            ' GetRangeIDX from the current Column and Line, so those must still
                            ' point at the cell just written.
                            .Range(GetRangeIDX(Column, Line)).Interior.ColorIndex = 33
                            .Range(GetRangeIDX(Column, Line)).Borders.LineStyle = 1
                            .Range(GetRangeIDX(Column, Line)).Borders.Weight = 2
                            .Range(GetRangeIDX(Column, Line)).Font.Size = 9

                            Column = Column + 1

                            .Cells(Line, Column) = TheArray(i + 1).Titulo
                            .Range(GetRangeIDX(Column, Line)).Font.Bold = True
                            .Range(GetRangeIDX(Column, Line)).HorizontalAlignment = 2
                            .Range(GetRangeIDX(Column, Line)).Interior.ColorIndex = 33
                            .Range(GetRangeIDX(Column, Line)).Borders.LineStyle = 1
                            .Range(GetRangeIDX(Column, Line)).Borders.Weight = 2
                            .Range(GetRangeIDX(Column, Line)).Font.Size = 9

                        End If

                        ' Column is reset to the start column here because the title block left it
                        ' one column to the right.
                        If TheArray(i + 1).SubTitulo <> "" Then             ' Add the subTitulo
                            PrevPrint2Excel = True
                            Line = Line + 1                                 ' Increments the Line counter
                            Column = xls_StartColumn

                            .Cells(Line, Column) = "Sub-título"             ' Adds the SubTitle label
                            .Range(GetRangeIDX(Column, Line)).Interior.ColorIndex = 33
                            .Range(GetRangeIDX(Column, Line)).Borders.LineStyle = 1
                            .Range(GetRangeIDX(Column, Line)).Borders.Weight = 2
                            .Range(GetRangeIDX(Column, Line)).Font.Size = 9

                            Column = Column + 1

                            .Cells(Line, Column) = TheArray(i + 1).SubTitulo
                            .Range(GetRangeIDX(Column, Line)).Font.Bold = True
                            .Range(GetRangeIDX(Column, Line)).HorizontalAlignment = 2
                            .Range(GetRangeIDX(Column, Line)).Interior.ColorIndex = 33
                            .Range(GetRangeIDX(Column, Line)).Borders.LineStyle = 1
                            .Range(GetRangeIDX(Column, Line)).Borders.Weight = 2
                            .Range(GetRangeIDX(Column, Line)).Font.Size = 9


                        End If

                        If TheArray(i + 1).Data <> "" Then                  ' Add the Data
                            PrevPrint2Excel = True
                            Line = Line + 1                                 ' Increments the Line counter
                            Column = xls_StartColumn

                            .Cells(Line, Column) = "Data"                   ' Adds the Data label
                            .Range(GetRangeIDX(Column, Line)).Interior.ColorIndex = 33
                            .Range(GetRangeIDX(Column, Line)).Borders.LineStyle = 1
                            .Range(GetRangeIDX(Column, Line)).Borders.Weight = 2
                            .Range(GetRangeIDX(Column, Line)).Font.Size = 9

                            Column = Column + 1

                            .Cells(Line, Column) = TheArray(i + 1).Data     'Adds the Data
                            .Range(GetRangeIDX(Column, Line)).Font.Bold = True
                            .Range(GetRangeIDX(Column, Line)).HorizontalAlignment = 2
                            .Range(GetRangeIDX(Column, Line)).Interior.ColorIndex = 33
                            .Range(GetRangeIDX(Column, Line)).Borders.LineStyle = 1
                            .Range(GetRangeIDX(Column, Line)).Borders.Weight = 2
                            .Range(GetRangeIDX(Column, Line)).Font.Size = 9

                        End If

                        ' The header row sits two rows below the last title row, leaving one blank
                        ' row. With xls_StartLine = 1 and all three fields filled, the fields
                        ' occupy rows 1 to 3 and the header goes on row 5. With none filled, the
                        ' header starts at xls_StartLine itself.
                        If PrevPrint2Excel Then
                            ExportName_Temp = Line + 2                      ' Increments the Line counter
                        Else
                            ExportName_Temp = xls_StartLine
                        End If

                        'Exports the Columns HEADER
                        z = 0
                        Column = xls_StartColumn
                        Line = ExportName_Temp

                        ' z stays 0 here, so this pass writes Dados(y, 0), the header texts,
                        ' across consecutive columns of the header row. The upper bound of the
                        ' first dimension sets the table's column count.
                        For y = 1 To UBound(TheArray(i + 1).Dados, 1)

                            ' Phase 1 of 2 shows the total column count followed by the current
                            ' column.
                            LabProgress.Text = "2/2 - 1/2 - " & UBound(TheArray(i + 1).Dados, 1) & "/" & y

                            'Check if the Text is a Number, if so insert "'" before the number
                            IsNumeric_Result = False

                            ' A trimmed numeric value longer than 11 characters, or any value
                            ' containing a carriage return or line feed, gets a leading apostrophe
                            ' so Excel stores it as text. For example, "123456789012" (12 digits)
                            ' is prefixed, while "12345" is written as is.
                            If (IsNumeric(Trim(TheArray(i + 1).Dados(y, z))) And Len(Trim(TheArray(i + 1).Dados(y, z))) > 11) Or (InStr(1, TheArray(i + 1).Dados(y, z), Chr(13)) > 0 Or InStr(1, TheArray(i + 1).Dados(y, z), Chr(10)) > 0) Then
                                IsNumeric_Result = True
                            End If

                            If IsNumeric_Result Then
                                .Cells(Line, Column) = "'" & TheArray(i + 1).Dados(y, z)
                            Else
                                .Cells(Line, Column) = TheArray(i + 1).Dados(y, z)
                            End If

                            Column = Column + 1

                            ' DoEvents keeps the form responsive and lets an abort request arrive.
                            ' Exit Function here skips saving, and the Finally block closes the
                            ' workbook unsaved and quits Excel.
                            System.Windows.Forms.Application.DoEvents()

                            If AbortExport Then Exit Function

                        Next y

                        ' Line goes back to the header row because the data loop increments it
                        ' before writing, so data row z lands on header row + z.
                        Line = ExportName_Temp

                        ' The second dimension counts data rows. Each pass writes one sheet row
                        ' from the start column to the right.
                        For z = 1 To UBound(TheArray(i + 1).Dados, 2)

                            Column = xls_StartColumn
                            Line = Line + 1
                            LabProgress.Text = "2/2 - 2/2 - " & UBound(TheArray(i + 1).Dados, 2) & "/" & z

                            For y = 1 To UBound(TheArray(i + 1).Dados, 1)
                                'Check if the Text is a Number, if so insert "'" before the number
                                IsNumeric_Result = False

                                ' Same apostrophe rule as the header pass, applied to each data
                                ' value.
                                If (IsNumeric(Trim(TheArray(i + 1).Dados(y, z))) And Len(Trim(TheArray(i + 1).Dados(y, z))) > 11) Or (InStr(1, TheArray(i + 1).Dados(y, z), Chr(13)) > 0 Or InStr(1, TheArray(i + 1).Dados(y, z), Chr(10))) Then
                                    IsNumeric_Result = True
                                End If

                                If IsNumeric_Result Then
                                    .Cells(Line, Column) = "'" & TheArray(i + 1).Dados(y, z)
                                Else
                                    .Cells(Line, Column) = TheArray(i + 1).Dados(y, z)
                                End If

                                Column = Column + 1

                                System.Windows.Forms.Application.DoEvents()

                                If AbortExport Then Exit Function
                            Next

                            System.Windows.Forms.Application.DoEvents()

                            If AbortExport Then Exit Function
                        Next z

                        Column = xls_StartColumn
                        Line = ExportName_Temp
                        ' Worked layout: start column 1, four columns, header on row 5 and 10 data
                        ' rows give LastColumn = 4 and LastLine = 15. The header range is then
                        ' A5:D5 and the data block A5:D15.
                        LastColumn = xls_StartColumn + UBound(TheArray(i + 1).Dados, 1) - 1
                        LastLine = ExportName_Temp + UBound(TheArray(i + 1).Dados, 2)

                        'Set the Collumn Titles with format
                        .Range(GetRangeIDX(Column, ExportName_Temp) & ":" & GetRangeIDX(LastColumn, ExportName_Temp)).Interior.ColorIndex = 33
                        .Range(GetRangeIDX(Column, ExportName_Temp) & ":" & GetRangeIDX(LastColumn, ExportName_Temp)).Font.Bold = True
                        .Range(GetRangeIDX(Column, ExportName_Temp) & ":" & GetRangeIDX(LastColumn, ExportName_Temp)).Borders.LineStyle = 1
                        .Range(GetRangeIDX(Column, ExportName_Temp) & ":" & GetRangeIDX(LastColumn, ExportName_Temp)).Borders.Weight = 2

                        'Puts the Data Box with a <<>> and also change the Font and Size
                        .Range(GetRangeIDX(Column, ExportName_Temp) & ":" & GetRangeIDX(LastColumn, LastLine)).Font.Name = "Courier New"
                        .Range(GetRangeIDX(Column, ExportName_Temp) & ":" & GetRangeIDX(LastColumn, LastLine)).Font.Size = 9

                        ' AutoFilter is applied from the first header cell, and Excel extends it
                        ' over the contiguous block around that cell, which is the table just
                        ' written.
                        .Range(GetRangeIDX(Column, ExportName_Temp)).AutoFilter(Field:=1)

                        ' The row after the last data row becomes a colored closing band: row 16
                        ' in the example above. The border range from row 16 back to header row 5
                        ' frames the whole table, since Excel accepts the two corners in either
                        ' order.
                        LastLine = LastLine + 1
                        .Range(GetRangeIDX(Column, LastLine) & ":" & GetRangeIDX(LastColumn, LastLine)).Interior.ColorIndex = 33
                        .Range(GetRangeIDX(Column, LastLine) & ":" & GetRangeIDX(LastColumn, ExportName_Temp)).Borders.LineStyle = 1
                        .Range(GetRangeIDX(Column, LastLine) & ":" & GetRangeIDX(LastColumn, ExportName_Temp)).Borders.Weight = 2

                        ' The optional footer text goes two rows below the band, leaving one blank
                        ' row (row 18 in the example). Only the trimmed text is written, and a
                        ' blank setting writes nothing.
                        If Trim(xls_PoweredByText) <> "" Then
                            .Cells(LastLine + 2, xls_StartColumn) = Trim(xls_PoweredByText)
                            .Range(GetRangeIDX(Column, LastLine + 2)).Font.Name = "Courier New"
                            .Range(GetRangeIDX(Column, LastLine + 2)).Font.Size = 7
                            .Range(GetRangeIDX(Column, LastLine + 2)).Font.Bold = True
                        End If

                        ' PageSetup margins are in points, so every margin is set to 10 points.
                        .PageSetup.BottomMargin = 10
                        .PageSetup.TopMargin = 10
                        .PageSetup.HeaderMargin = 10
                        .PageSetup.FooterMargin = 10
                        .PageSetup.LeftMargin = 10
                        .PageSetup.RightMargin = 10

                        ' AutoFit runs after all cells are filled so column widths match the final
                        ' content, including the title and footer cells.
                        .Columns.AutoFit()                                  ' Adjust the columns to it's data.
                        .Columns.BorderAround()                             ' Adds a boarder

                        'Set the page orientation
                        .PageSetup.Orientation = xls_Orientation

                        ' Last abort check for this sheet before moving on to the next element.
                        System.Windows.Forms.Application.DoEvents()
                        If AbortExport Then Exit Function
                    End With
                Next i                                                  'End going to all the several array values

                'Check if file directory Exist
                If System.IO.Directory.Exists(xls_FilePath) = False Then
                    ' The folder is created when missing. xls_FilePath and xls_FileName are
                    ' concatenated directly below, so the folder setting must end with a path
                    ' separator.
                    System.IO.Directory.CreateDirectory(xls_FilePath)
                End If

                objExcel_WorkBook.SaveAs(xls_FilePath & xls_FileName)      ' path for excel file will be defined here
                ' FullName is read while the workbook is still open, and the Finally block closes
                ' it right after, so this must stay before leaving the Try.
                ExportArray2Excel = CStr(objExcel_WorkBook.FullName)            'Return the Excell FullName

            End If

        Catch ex As Exception
            ' Any failure, including an Excel or COM error, a rejected sheet name or a failed
            ' save, is shown to the user, and the function returns the empty string set at the
            ' start.
            MsgBox("Ocorreu um erro na criação do ficheiro Excel." & vbCrLf & Err.Number & " - " & Err.Description & vbCrLf & ex.ToString, MsgBoxStyle.Critical, "Atenção")

        Finally
            ' Runs on success, failure and abort alike. Close(False) discards anything not already
            ' written by SaveAs, Quit ends the Excel instance, and the references are cleared so
            ' the COM objects can be released.
            If objExcel_WorkBook IsNot Nothing Then objExcel_WorkBook.Close(False)    ' close excel file
            If objExcel IsNot Nothing Then objExcel.Quit()                            ' release excell process from memory
            objExcel_SheetBook = Nothing
            objExcel_WorkBook = Nothing
            objExcel = Nothing
            ' Restores the caller's culture only when it was switched, which happens only when the
            ' export branch was entered.
            If oldRegion IsNot Nothing Then System.Threading.Thread.CurrentThread.CurrentCulture = oldRegion
        End Try

    End Function

    ''' <summary>
    ''' Writes the grid's column headers and all its rows to one sheet of a new workbook, with the
    ''' same title block, formatting and footer as ExportArray2Excel. It returns the saved file's
    ''' full path, or an empty string when the grid has no rows, the user aborts, or a step fails.
    ''' The sheet is named from the grid's Tag.
    ''' </summary>
    Public Function ExportDataGridView2Excel(ByRef DataGridV As System.Windows.Forms.DataGridView, ByVal Titulo As String, ByVal SubTitulo As String, ByVal Data As String) As String

        Dim objExcel As Object
        Dim objExcel_WorkBook As Object
        Dim objExcel_SheetBook As Object

        Dim Column As Integer
        Dim Line As Integer
        Dim y As Integer
        Dim z As Integer

        Dim LastColumn As Integer
        Dim LastLine As Integer

        Dim IsNumeric_Result As Boolean
        Dim ExportName_Temp As Integer
        Dim PrevPrint2Excel As Boolean

        Dim oldRegion As System.Globalization.CultureInfo

        ExportDataGridView2Excel = ""
        'Creates the Excel Sheet with the data
        Try
            ' With Option Strict Off the row count is treated as a Boolean, so any nonzero count
            ' enters the export.
            If DataGridV.Rows.Count Then

                oldRegion = System.Threading.Thread.CurrentThread.CurrentCulture
                System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")

                objExcel = CreateObject("Excel.Application")            'Open Excel
                objExcel.Workbooks.Add()                                'Adds a new Workbook
                objExcel_WorkBook = objExcel.Workbooks(1)               'Assigns the first WorkBook

                'Create a new worksheet
                If objExcel_WorkBook.Worksheets.Count >= 1 Then
                    ' The workbook's first sheet is used when one exists; otherwise one is added,
                    ' so the grid lands on a single sheet.
                    objExcel_SheetBook = objExcel_WorkBook.Worksheets.Item(1)
                Else
                    objExcel_SheetBook = objExcel_WorkBook.Worksheets.Add
                End If

                'Set the worksheet name
                objExcel_SheetBook.Name = DataGridV.Tag

                ' The title, sub-title and Data blocks below are laid out exactly as in
                ' ExportArray2Excel, taking their values from the three parameters.
                With objExcel_SheetBook

                    PrevPrint2Excel = False

                    Line = 0
                    Column = 0
                    Line = xls_StartLine - 1

                    If Titulo <> "" Then                ' Add the Titulo
                        PrevPrint2Excel = True
                        Column = xls_StartColumn
                        Line = Line + 1                                 ' Increments the Line counter

                        .Cells(Line, Column) = "Título"                 ' Adds the Title label
                        .Range(GetRangeIDX(Column, Line)).Interior.ColorIndex = 33
                        .Range(GetRangeIDX(Column, Line)).Borders.LineStyle = 1
                        .Range(GetRangeIDX(Column, Line)).Borders.Weight = 2
                        .Range(GetRangeIDX(Column, Line)).Font.Size = 9

                        Column = Column + 1

                        .Cells(Line, Column) = Titulo
                        .Range(GetRangeIDX(Column, Line)).Font.Bold = True
                        .Range(GetRangeIDX(Column, Line)).HorizontalAlignment = 2
                        .Range(GetRangeIDX(Column, Line)).Interior.ColorIndex = 33
                        .Range(GetRangeIDX(Column, Line)).Borders.LineStyle = 1
                        .Range(GetRangeIDX(Column, Line)).Borders.Weight = 2
                        .Range(GetRangeIDX(Column, Line)).Font.Size = 9

                    End If

                    If SubTitulo <> "" Then             ' Add the subTitulo
                        PrevPrint2Excel = True
                        Line = Line + 1                                 ' Increments the Line counter
                        Column = xls_StartColumn

                        .Cells(Line, Column) = "Sub-título"             ' Adds the SubTitle label
                        .Range(GetRangeIDX(Column, Line)).Interior.ColorIndex = 33
                        .Range(GetRangeIDX(Column, Line)).Borders.LineStyle = 1
                        .Range(GetRangeIDX(Column, Line)).Borders.Weight = 2
                        .Range(GetRangeIDX(Column, Line)).Font.Size = 9

                        Column = Column + 1

                        .Cells(Line, Column) = SubTitulo
                        .Range(GetRangeIDX(Column, Line)).Font.Bold = True
                        .Range(GetRangeIDX(Column, Line)).HorizontalAlignment = 2
                        .Range(GetRangeIDX(Column, Line)).Interior.ColorIndex = 33
                        .Range(GetRangeIDX(Column, Line)).Borders.LineStyle = 1
                        .Range(GetRangeIDX(Column, Line)).Borders.Weight = 2
                        .Range(GetRangeIDX(Column, Line)).Font.Size = 9


                    End If

                    If Data <> "" Then                  ' Add the Data
                        PrevPrint2Excel = True
                        Line = Line + 1                                 ' Increments the Line counter
                        Column = xls_StartColumn

                        .Cells(Line, Column) = "Data"                   ' Adds the Data label
                        .Range(GetRangeIDX(Column, Line)).Interior.ColorIndex = 33
                        .Range(GetRangeIDX(Column, Line)).Borders.LineStyle = 1
                        .Range(GetRangeIDX(Column, Line)).Borders.Weight = 2
                        .Range(GetRangeIDX(Column, Line)).Font.Size = 9

                        Column = Column + 1

                        .Cells(Line, Column) = Data                     'Adds the Data
                        .Range(GetRangeIDX(Column, Line)).Font.Bold = True
                        .Range(GetRangeIDX(Column, Line)).HorizontalAlignment = 2
                        .Range(GetRangeIDX(Column, Line)).Interior.ColorIndex = 33
                        .Range(GetRangeIDX(Column, Line)).Borders.LineStyle = 1
                        .Range(GetRangeIDX(Column, Line)).Borders.Weight = 2
                        .Range(GetRangeIDX(Column, Line)).Font.Size = 9

                    End If

                    If PrevPrint2Excel Then
                        ExportName_Temp = Line + 2                      ' Increments the Line counter
                    Else
                        ExportName_Temp = xls_StartLine
                    End If

                    'Exports the Columns HEADER
                    z = 0
                    Column = xls_StartColumn
                    Line = ExportName_Temp

                    ' Header texts come from the grid columns in collection order, read at y - 1
                    ' because the loop is 1-based while the collection is 0-based.
                    For y = 1 To DataGridV.Columns.Count

                        LabProgress.Text = "2/2 - 1/2 - " & DataGridV.Columns.Count & "/" & y

                        'Check if the Text is a Number, if so insert "'" before the number
                        IsNumeric_Result = False


                        ' Header texts follow the same apostrophe rule as the data cells.
                        If (IsNumeric(Trim(DataGridV.Columns(y - 1).HeaderText)) And Len(Trim(DataGridV.Columns(y - 1).HeaderText)) > 11) Or (InStr(1, DataGridV.Columns(y - 1).HeaderText, Chr(13)) > 0 Or InStr(1, DataGridV.Columns(y - 1).HeaderText, Chr(10)) > 0) Then
                            IsNumeric_Result = True
                        End If

                        If IsNumeric_Result Then
                            .Cells(Line, Column) = "'" & DataGridV.Columns(y - 1).HeaderText
                        Else
                            .Cells(Line, Column) = DataGridV.Columns(y - 1).HeaderText
                        End If

                        Column = Column + 1

                        System.Windows.Forms.Application.DoEvents()

                        If AbortExport Then Exit Function

                    Next y

                    Line = ExportName_Temp

                    ' Grid row z goes to sheet row header + z, covering every row in the grid's
                    ' Rows collection.
                    For z = 1 To DataGridV.Rows.Count

                        Column = xls_StartColumn
                        Line = Line + 1
                        LabProgress.Text = "2/2 - 2/2 - " & DataGridV.Rows.Count & "/" & z

                        For y = 1 To DataGridV.Columns.Count
                            'Check if the Text is a Number, if so insert "'" before the number
                            IsNumeric_Result = False

                            ' Convert.ToString turns Nothing into an empty string, so empty cells
                            ' pass these tests, which run on the text form of each value.
                            If (IsNumeric(Trim(Convert.ToString(DataGridV.Rows(z - 1).Cells(y - 1).Value))) And Len(Trim(Convert.ToString(DataGridV.Rows(z - 1).Cells(y - 1).Value))) > 11) Or (InStr(1, Convert.ToString(DataGridV.Rows(z - 1).Cells(y - 1).Value), Chr(13)) > 0 Or InStr(1, Convert.ToString(DataGridV.Rows(z - 1).Cells(y - 1).Value), Chr(10))) Then
                                IsNumeric_Result = True
                            End If

                            If IsNumeric_Result Then
                                .Cells(Line, Column) = "'" & DataGridV.Rows(z - 1).Cells(y - 1).Value
                            Else
                                ' The raw cell value is assigned, so non-text values are passed as
                                ' they are rather than as their string form.
                                .Cells(Line, Column) = DataGridV.Rows(z - 1).Cells(y - 1).Value
                            End If

                            Column = Column + 1

                            System.Windows.Forms.Application.DoEvents()

                            If AbortExport Then Exit Function
                        Next

                        System.Windows.Forms.Application.DoEvents()

                        If AbortExport Then Exit Function
                    Next z

                    Column = xls_StartColumn
                    Line = ExportName_Temp
                    ' Same layout arithmetic as the array export, with the grid's column and row
                    ' counts in place of the Dados bounds.
                    LastColumn = xls_StartColumn + DataGridV.Columns.Count - 1
                    LastLine = ExportName_Temp + DataGridV.Rows.Count

                    'Set the Collumn Titles with format
                    .Range(GetRangeIDX(Column, ExportName_Temp) & ":" & GetRangeIDX(LastColumn, ExportName_Temp)).Interior.ColorIndex = 33
                    .Range(GetRangeIDX(Column, ExportName_Temp) & ":" & GetRangeIDX(LastColumn, ExportName_Temp)).Font.Bold = True
                    .Range(GetRangeIDX(Column, ExportName_Temp) & ":" & GetRangeIDX(LastColumn, ExportName_Temp)).Borders.LineStyle = 1
                    .Range(GetRangeIDX(Column, ExportName_Temp) & ":" & GetRangeIDX(LastColumn, ExportName_Temp)).Borders.Weight = 2

                    'Puts the Data Box with a <<>> and also change the Font and Size
                    .Range(GetRangeIDX(Column, ExportName_Temp) & ":" & GetRangeIDX(LastColumn, LastLine)).Font.Name = "Courier New"
                    .Range(GetRangeIDX(Column, ExportName_Temp) & ":" & GetRangeIDX(LastColumn, LastLine)).Font.Size = 9

                    .Range(GetRangeIDX(Column, ExportName_Temp)).AutoFilter(Field:=1)

                    LastLine = LastLine + 1
                    .Range(GetRangeIDX(Column, LastLine) & ":" & GetRangeIDX(LastColumn, LastLine)).Interior.ColorIndex = 33
                    .Range(GetRangeIDX(Column, LastLine) & ":" & GetRangeIDX(LastColumn, ExportName_Temp)).Borders.LineStyle = 1
                    .Range(GetRangeIDX(Column, LastLine) & ":" & GetRangeIDX(LastColumn, ExportName_Temp)).Borders.Weight = 2

                    If Trim(xls_PoweredByText) <> "" Then
                        .Cells(LastLine + 2, xls_StartColumn) = Trim(xls_PoweredByText)
                        .Range(GetRangeIDX(Column, LastLine + 2)).Font.Name = "Courier New"
                        .Range(GetRangeIDX(Column, LastLine + 2)).Font.Size = 7
                        .Range(GetRangeIDX(Column, LastLine + 2)).Font.Bold = True
                    End If

                    .PageSetup.BottomMargin = 10
                    .PageSetup.TopMargin = 10
                    .PageSetup.HeaderMargin = 10
                    .PageSetup.FooterMargin = 10
                    .PageSetup.LeftMargin = 10
                    .PageSetup.RightMargin = 10

                    .Columns.AutoFit()                                  ' Adjust the columns to it's data.
                    .Columns.BorderAround()                             ' Adds a boarder

                    'Set the page orientation
                    .PageSetup.Orientation = xls_Orientation

                    ' Lets pending UI events run once more before the file is saved.
                    System.Windows.Forms.Application.DoEvents()
                End With

                'Check if file directory Exist
                If System.IO.Directory.Exists(xls_FilePath) = False Then
                    ' Creates the target folder when missing. The folder and file name are joined
                    ' directly, as in the array export.
                    System.IO.Directory.CreateDirectory(xls_FilePath)
                End If

                objExcel_WorkBook.SaveAs(xls_FilePath & xls_FileName)      ' path for excel file will be defined here
                ' Read before the Finally block closes the workbook.
                ExportDataGridView2Excel = CStr(objExcel_WorkBook.FullName)            'Return the Excell FullName

            End If

        Catch ex As Exception
            MsgBox("Ocorreu um erro na criação do ficheiro Excel." & vbCrLf & Err.Number & " - " & Err.Description & vbCrLf & ex.ToString, MsgBoxStyle.Critical, "Atenção")

        Finally
            ' Same cleanup as the array export, reached on success, error or abort.
            If objExcel_WorkBook IsNot Nothing Then objExcel_WorkBook.Close(False)    ' close excel file
            If objExcel IsNot Nothing Then objExcel.Quit()                            ' release excell process from memory
            objExcel_SheetBook = Nothing
            objExcel_WorkBook = Nothing
            objExcel = Nothing
            If oldRegion IsNot Nothing Then System.Threading.Thread.CurrentThread.CurrentCulture = oldRegion
        End Try

    End Function

End Module
