''' <summary>
''' Writes tabular data into a new Excel workbook through late-bound COM automation and returns the
''' saved file's full name, or an empty string when nothing is exported or an error is shown. There
''' are two sources: an array of tDadosExport entries, each written to its own sheet, or a single
''' DataGridView written to one sheet. Both exporters follow the same steps. They switch the thread
''' culture to en-US, start Excel, reduce the new workbook to one sheet, write a title block in rows
''' 1 to 3, headers in row 5 and data from row 6, then format and save; in Finally they close Excel
''' and restore the culture. ColumnLetter turns the column count into the letter used in every range
''' address, while the caller's Label is rewritten with progress text and DoEvents keeps the form
''' repainting.
''' </summary>
Module M_ExcelIO

    ' Exportação de informação para Excel
    ' Sem formatação, apenas fundos a cinzento e filtros automáticos
    Public Function ExportArray2Excel(theFilePath As String, theFilename As String, ByRef TheArray() As tDadosExport, theTitle As String, theSubTitle As String, ByRef LabProgress As Label, Orientation As Integer) As String
        ' Exports entries 1 to UBound of TheArray, each to its own sheet; element 0 is never read.
        ' Cells are addressed as Cells(row, column), so here l_c holds the row, l_r the column and
        ' l_j the header row.
        Dim xlsApp As Object, xlsBook As Object, xlsSheet As Object, xlCulture As Globalization.CultureInfo
        Dim l_i&, l_j%, l_k%, l_c%, l_r%, l_rDados%, l_nrColunas%

        ' Devolve nome completo do ficheiro criado
        ExportArray2Excel = ""

        ' The result stays empty when TheArray holds only element 0, since that element is
        ' skipped, and when any step throws; the Catch then shows the error and the Finally still
        ' closes Excel.
        Try

            ' Não foi possível exportar
            If UBound(TheArray) = 0 Then Exit Function

            ' Azar... excel não funciona com espaços nos formatos numericos
            ' Passo temporariamente o CultureInfo da thread para "en-US"
            ' Problema detectado no Windows 7 Portugues
            xlCulture = Threading.Thread.CurrentThread.CurrentCulture
            ' The previous culture is kept in xlCulture and put back in Finally; an exit before
            ' this point leaves xlCulture Nothing, and nothing is restored because nothing was
            ' changed.
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")

            ' Carrega na libraria do Excel
            ' Cria um objecto Excel
            xlsApp = CreateObject("Excel.Application")

            ' Adiciona Livro
            xlsApp.Workbooks.Add()
            ' Adiciona Sheet
            xlsBook = xlsApp.Workbooks(1)

            ' Apaga todas as Sheets
            While xlsBook.Worksheets.Count > 1
                ' Deleting index 1 until one sheet remains leaves exactly one sheet, whatever the
                ' default sheet count of a new workbook is, and the loop below reuses it for the
                ' first entry.
                xlsBook.Worksheets.Item(1).Delete()
                Application.DoEvents()
            End While

            ' Cria cada sheet
            For l_i& = 0 To UBound(TheArray) - 1

                ' The first entry writes into the remaining sheet; each later one is appended
                ' after the last sheet, so sheet order follows array order.
                If l_i& = 0 Then
                    ' Sheet da pasta
                    xlsSheet = xlsBook.Worksheets.Item(1)
                Else
                    ' Outras sheets
                    xlsSheet = xlsBook.Worksheets.Add(After:=xlsBook.Worksheets(xlsBook.Worksheets.Count))
                End If
                ' Excel rejects a sheet name that is too long, contains reserved characters or
                ' repeats another sheet's name; that error lands in the Catch and no file is
                ' saved.
                xlsSheet.Name = TheArray(l_i& + 1).descricao

                ' Exporta titulos
                l_c% = 1
                l_r% = 1
                ' Title block: labels in column A, values in column B, on rows 1 (title), 2
                ' (subtitle) and 3 (date).
                xlsSheet.Cells(l_c%, l_r%) = "Título"
                xlsSheet.Range("A" & Trim(Str(l_c%))).Interior.ColorIndex = 33

                l_r% = 2
                xlsSheet.Cells(l_c%, l_r%) = theTitle
                xlsSheet.Range("B" & Trim(Str(l_c%))).Font.Bold = True
                xlsSheet.Range("B" & Trim(Str(l_c%))).HorizontalAlignment = 2
                xlsSheet.Range("B" & Trim(Str(l_c%))).Interior.ColorIndex = 33

                l_c% = 2
                l_r% = 1
                xlsSheet.Cells(l_c%, l_r%) = "Sub-título"
                xlsSheet.Range("A" & Trim(Str(l_c%))).Interior.ColorIndex = 33

                l_r% = 2
                If theSubTitle <> "" Then
                    xlsSheet.Cells(l_c%, l_r%) = theSubTitle
                Else
                    ' With no subtitle given, the entry's descricao fills the subtitle cell.
                    xlsSheet.Cells(l_c%, l_r%) = TheArray(l_i& + 1).descricao
                End If
                xlsSheet.Range("B" & Trim(Str(l_c%))).Font.Bold = True
                xlsSheet.Range("B" & Trim(Str(l_c%))).HorizontalAlignment = 2
                xlsSheet.Range("B" & Trim(Str(l_c%))).Interior.ColorIndex = 33

                l_c% = 3
                l_r% = 1
                xlsSheet.Cells(l_c%, l_r%) = "Data"
                xlsSheet.Range("A" & Trim(Str(l_c%))).Interior.ColorIndex = 33

                l_r% = 2
                xlsSheet.Cells(l_c%, l_r%) = Format(Now, "yyyy-MM-dd")

                xlsSheet.Range("B" & Trim(Str(l_c%))).Font.Bold = True
                xlsSheet.Range("B" & Trim(Str(l_c%))).HorizontalAlignment = 2
                xlsSheet.Range("B" & Trim(Str(l_c%))).Interior.ColorIndex = 33

                ' Row 5 holds the column headers, leaving row 4 blank between the title block and
                ' the table.
                l_j% = 5 ' Cabeçalhos das colunas
                l_c% = l_j%
                l_r% = 1
                ' Cabeçalhos das colunas
                For l_k = 1 To UBound(TheArray(l_i& + 1).Dados, 1)
                    LabProgress.Text = "2/2 - 1/2 - " & UBound(TheArray(l_i& + 1).Dados, 1) & "/" & l_k
                    ' The first index of Dados is the column and the second the row, with row 0
                    ' holding the headers. The leading apostrophe makes Excel store every header
                    ' and value as text, keeping the exact characters instead of converting them
                    ' to numbers or dates.
                    xlsSheet.Cells(l_c, l_r) = "'" & TheArray(l_i& + 1).Dados(l_k, 0)
                    l_r += 1
                    Application.DoEvents()
                Next
                ' l_r ends one past the last written column, so this is the column count, e.g. 3
                ' when UBound(Dados, 1) is 3.
                l_nrColunas = l_r - 1

                ' Last data row: with UBound(Dados, 2) = 10, data fills rows 6 to 15 and l_rDados
                ' is 15.
                l_rDados = l_j + UBound(TheArray(l_i& + 1).Dados, 2)

                ' Scrolla as Colunas
                For l_c = 1 To UBound(TheArray(l_i& + 1).Dados, 2)
                    ' Each data row restarts at column A; l_c now counts data rows, each written
                    ' to sheet row l_j + l_c.
                    l_r = 1
                    LabProgress.Text = "2/2 - 2/2 - " & UBound(TheArray(l_i& + 1).Dados, 2) & "/" & l_c
                    For l_k = 1 To UBound(TheArray(l_i& + 1).Dados, 1)
                        xlsSheet.Cells(l_j + l_c, l_r) = "'" & TheArray(l_i& + 1).Dados(l_k, l_c)
                        l_r += 1
                        Application.DoEvents()
                    Next
                    ' Every data row gets thin borders from A to the last column, and each even
                    ' data row (sheet rows 7, 9, ...) also gets a fill, giving banded rows.
                    xlsSheet.Range("A" & Trim(Str(l_j + l_c)) & ":" & ColumnLetter(l_nrColunas) & Trim(Str(l_j + l_c))).Borders.LineStyle = 1
                    If l_c Mod 2 = 0 Then
                        xlsSheet.Range("A" & Trim(Str(l_j + l_c)) & ":" & ColumnLetter(l_nrColunas) & Trim(Str(l_j + l_c))).Interior.ColorIndex = 36
                    End If
                    Application.DoEvents()
                Next

                ' Linha do Titulo
                xlsSheet.Range("A" & Trim(Str(l_j)) & ":" & ColumnLetter(l_nrColunas) & Trim(Str(l_j))).Interior.ColorIndex = 33
                ' Linha dos Dados
                xlsSheet.Range("A" & Trim(Str(l_j)) & ":" & ColumnLetter(l_nrColunas) & Trim(Str(l_j))).Interior.ColorIndex = 33
                ' Linha do Titulo
                xlsSheet.Range("A" & Trim(Str(l_j)) & ":" & ColumnLetter(l_nrColunas) & Trim(Str(l_j))).Font.Bold = True
                ' Linha do Titulo
                xlsSheet.Range("A" & Trim(Str(l_j)) & ":" & ColumnLetter(l_nrColunas) & Trim(Str(l_j))).Borders.LineStyle = 1
                xlsSheet.Range("A" & Trim(Str(l_j)) & ":" & ColumnLetter(l_nrColunas) & Trim(Str(l_j))).Borders.Weight = 2
                ' Dados
                xlsSheet.Range("A" & Trim(Str(l_j)) & ":" & ColumnLetter(l_nrColunas) & Trim(Str(l_rDados))).Font.Name = "Courier New"
                ' Font changes span the header row through the last data row, e.g. A5:C15.
                xlsSheet.Range("A" & Trim(Str(l_j)) & ":" & ColumnLetter(l_nrColunas) & Trim(Str(l_rDados))).Font.Size = 9
                ' Linha do Titulo
                xlsSheet.Range("A" & Trim(Str(l_j)) & ":" & ColumnLetter(l_nrColunas) & Trim(Str(l_j))).Interior.ColorIndex = 33
                ' Header
                xlsSheet.Range("A" & Trim(Str(l_j))).AutoFilter(Field:=1)

                ' Cores ------------------------------------------------------------------------
                ' Linha do Rodape
                l_rDados = l_rDados + 1
                ' The footer row sits just after the data, e.g. row 16; since l_rDados now points
                ' at it, the credit line below lands two rows further on, in row 18.
                xlsSheet.Range("A" & Trim(Str(l_rDados)) & ":" & ColumnLetter(l_nrColunas) & Trim(Str(l_rDados))).Interior.ColorIndex = 33
                ' Linha do Rodape
                xlsSheet.Range("A" & Trim(Str(l_rDados)) & ":" & ColumnLetter(l_nrColunas) & Trim(Str(l_j))).Borders.LineStyle = 1
                ' The range runs from the footer row back up to the header row, so the borders
                ' cover the whole table, e.g. A5:C16.
                xlsSheet.Range("A" & Trim(Str(l_rDados)) & ":" & ColumnLetter(l_nrColunas) & Trim(Str(l_j))).Borders.Weight = 2
                ' Produzido por MileVex
                xlsSheet.Cells(l_rDados + 2, 1) = "Produzido por MileVex"
                ' Autofits
                xlsSheet.Columns.AutoFit()
                ' AutoFit runs after all values are written, so widths match the final content.
                xlsSheet.Columns.BorderAround()

                ' Dados
                xlsSheet.Range("A" & Trim(Str(l_rDados + 2))).Font.Name = "Courier New"
                ' Row l_rDados + 2 is the credit line written above, so these font settings affect
                ' only that cell.
                xlsSheet.Range("A" & Trim(Str(l_rDados + 2))).Font.Size = 7
                xlsSheet.Range("A" & Trim(Str(l_rDados + 2))).Font.Bold = True

                xlsSheet.PageSetup.BottomMargin = 10
                xlsSheet.PageSetup.TopMargin = 10
                xlsSheet.PageSetup.HeaderMargin = 10
                xlsSheet.PageSetup.FooterMargin = 10
                xlsSheet.PageSetup.LeftMargin = 10
                xlsSheet.PageSetup.RightMargin = 10
                ' Margins are in points; Orientation is handed to PageSetup unchanged, so the
                ' caller must pass a value Excel accepts.
                xlsSheet.PageSetup.Orientation = Orientation

                Application.DoEvents()
            Next

            ' Grava Ficheiro e retira do ecrã
            If Not System.IO.Directory.Exists(theFilePath) Then MkDir(theFilePath)
            ' theFilePath is joined directly to theFilename, so it must end with a path separator
            ' for the file to land inside that folder.
            xlsBook.SaveAs(theFilePath & theFilename)
            ' FullName is the path Excel actually saved to, and it becomes the return value.
            ExportArray2Excel = xlsBook.FullName

        Catch ex As Exception

            ' Any failure is shown to the user, and the function returns the empty string set at
            ' the start.
            MsgBox("Ocorreu um erro na criação do ficheiro Excel." & vbCrLf & Err.Number & " - " & Err.Description & vbCrLf & ex.ToString, MsgBoxStyle.Critical, "Atenção")

        Finally

            ' Closing without saving and quitting run whether the export succeeded or failed; a
            ' saved file is unaffected because SaveAs has already written it.
            If xlsBook IsNot Nothing Then xlsBook.Close(False)
            If xlsApp IsNot Nothing Then xlsApp.Quit()

            ' The COM references are dropped once Excel has been told to quit.
            xlsSheet = Nothing
            xlsBook = Nothing
            xlsApp = Nothing

            ' Restores the caller's culture only if it was captured, matching the early exit
            ' above.
            If xlCulture IsNot Nothing Then Threading.Thread.CurrentThread.CurrentCulture = xlCulture
        End Try
    End Function

    ' Exportação de informação para Excel
    ' Sem formatação, apenas fundos a cinzento e filtros automáticos
    Public Function ExportGridView2Excel(theFilePath As String, theFilename As String, ByRef DataGridV As DataGridView, theTitle As String, theSubTitle As String, ByRef LabProgress As Label, Orientation As Integer) As String
        ' Same sheet layout as ExportArray2Excel, but from one DataGridView. Only visible columns
        ' are exported, in grid order, and values keep their own types unless they must be forced
        ' to text.
        Dim xlsApp As Object, xlsBook As Object, xlsSheet As Object, xlCulture As Globalization.CultureInfo
        Dim l_i&, l_j%, l_k%, l_c%, l_r%, l_rDados%, l_nrColunas%
        Dim l_String As Boolean

        Try

            ' Não foi possível exportar
            ExportGridView2Excel = ""
            ' An empty grid returns the empty string before Excel is started or the culture is
            ' changed.
            If DataGridV.ColumnCount = 0 Then Exit Function
            If DataGridV.RowCount = 0 Then Exit Function

            ' Azar... excel não funciona com espaços nos formatos numericos
            ' Passo temporariamente o CultureInfo da thread para "en-US"
            ' Problema detectado no Windows 7 Portugues
            xlCulture = Threading.Thread.CurrentThread.CurrentCulture
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")

            ' Carrega na libraria do Excel
            ' Cria um objecto Excel
            xlsApp = CreateObject("Excel.Application")

            ' Adiciona Livro
            xlsApp.Workbooks.Add()
            ' Adiciona Sheet
            xlsBook = xlsApp.Workbooks(1)

            ' Apaga todas as Sheets
            While xlsBook.Worksheets.Count > 1
                xlsBook.Worksheets.Item(1).Delete()
                Application.DoEvents()
            End While

            ' De momento apenas cria uma Sheet
            For l_i& = 0 To 0

                ' The loop runs once, so only the worksheet left after the deletions is used,
                ' named after the grid's Name.
                If l_i& = 0 Then
                    ' Sheet da pasta
                    xlsSheet = xlsBook.Worksheets.Item(1)
                Else
                    ' Outras sheets
                    xlsSheet = xlsBook.Worksheets.Add()
                End If
                xlsSheet.Name = DataGridV.Name

                ' Exporta titulos
                l_c% = 1
                l_r% = 1
                xlsSheet.Cells(l_c%, l_r%) = "Título"
                xlsSheet.Range("A" & Trim(Str(l_c%))).Interior.ColorIndex = 33

                l_r% = 2
                xlsSheet.Cells(l_c%, l_r%) = theTitle
                xlsSheet.Range("B" & Trim(Str(l_c%))).Font.Bold = True
                xlsSheet.Range("B" & Trim(Str(l_c%))).HorizontalAlignment = 2
                xlsSheet.Range("B" & Trim(Str(l_c%))).Interior.ColorIndex = 33

                l_c% = 2
                l_r% = 1
                xlsSheet.Cells(l_c%, l_r%) = "Sub-título"
                xlsSheet.Range("A" & Trim(Str(l_c%))).Interior.ColorIndex = 33

                l_r% = 2
                If theSubTitle <> "" Then
                    xlsSheet.Cells(l_c%, l_r%) = theSubTitle
                Else
                    xlsSheet.Cells(l_c%, l_r%) = DataGridV.Name
                End If
                xlsSheet.Range("B" & Trim(Str(l_c%))).Font.Bold = True
                xlsSheet.Range("B" & Trim(Str(l_c%))).HorizontalAlignment = 2
                xlsSheet.Range("B" & Trim(Str(l_c%))).Interior.ColorIndex = 33

                l_c% = 3
                l_r% = 1
                xlsSheet.Cells(l_c%, l_r%) = "Data"
                xlsSheet.Range("A" & Trim(Str(l_c%))).Interior.ColorIndex = 33

                l_r% = 2
                xlsSheet.Cells(l_c%, l_r%) = Format(Now, "yyyy-MM-dd")

                xlsSheet.Range("B" & Trim(Str(l_c%))).Font.Bold = True
                xlsSheet.Range("B" & Trim(Str(l_c%))).HorizontalAlignment = 2
                xlsSheet.Range("B" & Trim(Str(l_c%))).Interior.ColorIndex = 33

                l_j% = 5 ' Cabeçalhos das colunas
                l_c% = l_j%
                l_r% = 1
                ' Cabeçalhos das colunas
                For l_k = 1 To DataGridV.ColumnCount
                    LabProgress.Text = "2/2 - 1/2 -  ( " & DataGridV.ColumnCount & "/" & l_k & ")"
                    ' Hidden columns are skipped and l_r advances only for visible ones, so Excel
                    ' columns stay contiguous; with grid columns 1 and 3 visible, they land in A
                    ' and B.
                    If DataGridV.Columns(l_k - 1).Visible Then
                        l_String = False
                        ' And binds tighter than Or, so text is forced to a string when it is
                        ' numeric and longer than 11 characters, or when it contains a carriage
                        ' return or line feed. For example, 123456789012 (12 digits) gets the
                        ' apostrophe, while 12345 is written as a plain value.
                        If IsNumeric(Trim(DataGridV.Columns(l_k - 1).HeaderText)) And Len(Trim(DataGridV.Columns(l_k - 1).HeaderText)) > 11 Or
                            InStr(1, DataGridV.Columns(l_k - 1).HeaderText, Chr(13)) > 0 Or
                            InStr(1, DataGridV.Columns(l_k - 1).HeaderText, Chr(10)) > 0 Then
                            l_String = True
                        End If
                        If l_String Then
                            xlsSheet.Cells(l_c, l_r) = "'" & DataGridV.Columns(l_k - 1).HeaderText
                        Else
                            xlsSheet.Cells(l_c, l_r) = DataGridV.Columns(l_k - 1).HeaderText
                        End If
                        l_r += 1
                        Application.DoEvents()
                    End If
                Next
                ' Counts visible columns only, and every range below is sized by this count.
                l_nrColunas = l_r - 1

                ' With 20 grid rows, data fills rows 6 to 25 and l_rDados is 25.
                l_rDados = l_j + DataGridV.Rows.Count

                ' Scrolla as Colunas
                For l_c = 1 To DataGridV.Rows.Count
                    l_r = 1
                    LabProgress.Text = "2/2 - 2/2  ( " & DataGridV.RowCount & "/" & l_c & ")"
                    For l_k = 1 To DataGridV.ColumnCount
                        If DataGridV.Columns(l_k - 1).Visible Then
                            ' A DBNull cell is left empty, but l_r still advances below so later
                            ' values stay under their headers.
                            If Not IsDBNull(DataGridV.Rows(l_c - 1).Cells(l_k - 1).Value) Then
                                l_String = False
                                If IsNumeric(Trim(DataGridV.Rows(l_c - 1).Cells(l_k - 1).Value)) And Len(Trim(DataGridV.Rows(l_c - 1).Cells(l_k - 1).Value)) > 11 Or
                                    InStr(1, DataGridV.Rows(l_c - 1).Cells(l_k - 1).Value, Chr(13)) > 0 Or
                                    InStr(1, DataGridV.Rows(l_c - 1).Cells(l_k - 1).Value, Chr(10)) > 0 Then
                                    l_String = True
                                End If
                                If l_String Then
                                    xlsSheet.Cells(l_j + l_c, l_r) = "'" & DataGridV.Rows(l_c - 1).Cells(l_k - 1).Value
                                Else
                                    ' Written as the cell's own value, so numbers and dates reach
                                    ' Excel typed rather than as text.
                                    xlsSheet.Cells(l_j + l_c, l_r) = DataGridV.Rows(l_c - 1).Cells(l_k - 1).Value
                                End If
                            End If
                            l_r += 1
                        End If
                        Application.DoEvents()
                    Next
                    ' Same banding as the array export: borders on every row and a fill on even
                    ' data rows.
                    xlsSheet.Range("A" & Trim(Str(l_j + l_c)) & ":" & ColumnLetter(l_nrColunas) & Trim(Str(l_j + l_c))).Borders.LineStyle = 1
                    If l_c Mod 2 = 0 Then
                        xlsSheet.Range("A" & Trim(Str(l_j + l_c)) & ":" & ColumnLetter(l_nrColunas) & Trim(Str(l_j + l_c))).Interior.ColorIndex = 36
                    End If
                    Application.DoEvents()
                Next

                ' Linha do Titulo
                xlsSheet.Range("A" & Trim(Str(l_j)) & ":" & ColumnLetter(l_nrColunas) & Trim(Str(l_j))).Interior.ColorIndex = 33
                ' Linha dos Dados
                xlsSheet.Range("A" & Trim(Str(l_j)) & ":" & ColumnLetter(l_nrColunas) & Trim(Str(l_j))).Interior.ColorIndex = 33
                ' Linha do Titulo
                xlsSheet.Range("A" & Trim(Str(l_j)) & ":" & ColumnLetter(l_nrColunas) & Trim(Str(l_j))).Font.Bold = True
                ' Linha do Titulo
                xlsSheet.Range("A" & Trim(Str(l_j)) & ":" & ColumnLetter(l_nrColunas) & Trim(Str(l_j))).Borders.LineStyle = 1
                xlsSheet.Range("A" & Trim(Str(l_j)) & ":" & ColumnLetter(l_nrColunas) & Trim(Str(l_j))).Borders.Weight = 2
                ' Dados
                xlsSheet.Range("A" & Trim(Str(l_j)) & ":" & ColumnLetter(l_nrColunas) & Trim(Str(l_rDados))).Font.Name = "Courier New"
                xlsSheet.Range("A" & Trim(Str(l_j)) & ":" & ColumnLetter(l_nrColunas) & Trim(Str(l_rDados))).Font.Size = 9
                ' Linha do Titulo
                xlsSheet.Range("A" & Trim(Str(l_j)) & ":" & ColumnLetter(l_nrColunas) & Trim(Str(l_j))).Interior.ColorIndex = 33
                ' Header
                xlsSheet.Range("A" & Trim(Str(l_j))).AutoFilter(Field:=1)

                ' Cores ------------------------------------------------------------------------
                ' Linha do Rodape
                l_rDados = l_rDados + 1
                ' Footer and credit rows follow the same layout as in ExportArray2Excel, e.g.
                ' footer at row 26 and credit at row 28 for 20 grid rows.
                xlsSheet.Range("A" & Trim(Str(l_rDados)) & ":" & ColumnLetter(l_nrColunas) & Trim(Str(l_rDados))).Interior.ColorIndex = 33
                ' Linha do Rodape
                xlsSheet.Range("A" & Trim(Str(l_rDados)) & ":" & ColumnLetter(l_nrColunas) & Trim(Str(l_j))).Borders.LineStyle = 1
                xlsSheet.Range("A" & Trim(Str(l_rDados)) & ":" & ColumnLetter(l_nrColunas) & Trim(Str(l_j))).Borders.Weight = 2
                ' Produzido por MileVex
                xlsSheet.Cells(l_rDados + 2, 1) = "Produzido por MileVex"
                ' Autofits
                xlsSheet.Columns.AutoFit()
                xlsSheet.Columns.BorderAround()

                ' Dados
                xlsSheet.Range("A" & Trim(Str(l_rDados + 2))).Font.Name = "Courier New"
                xlsSheet.Range("A" & Trim(Str(l_rDados + 2))).Font.Size = 7
                xlsSheet.Range("A" & Trim(Str(l_rDados + 2))).Font.Bold = True

                xlsSheet.PageSetup.BottomMargin = 10
                xlsSheet.PageSetup.TopMargin = 10
                xlsSheet.PageSetup.HeaderMargin = 10
                xlsSheet.PageSetup.FooterMargin = 10
                xlsSheet.PageSetup.LeftMargin = 10
                xlsSheet.PageSetup.RightMargin = 10
                xlsSheet.PageSetup.Orientation = Orientation

                Application.DoEvents()
            Next

            ' Grava Ficheiro e retira do ecrã
            If Not System.IO.Directory.Exists(theFilePath) Then MkDir(theFilePath)
            ' The same joining rule applies: theFilePath needs a trailing separator.
            xlsBook.SaveAs(theFilePath & theFilename)
            ExportGridView2Excel = xlsBook.FullName

        Catch ex As Exception

            ' The error is shown, and the result stays the empty string set at the top of the Try.
            MsgBox("Ocorreu um erro na criação do ficheiro Excel." & vbCrLf & Err.Number & " - " & Err.Description & vbCrLf & ex.ToString, MsgBoxStyle.Critical, "Atenção")

        Finally

            ' Excel is closed without saving and quit in every outcome, including the early exits
            ' for an empty grid, where both references are still Nothing.
            If xlsBook IsNot Nothing Then xlsBook.Close(False)
            If xlsApp IsNot Nothing Then xlsApp.Quit()

            xlsSheet = Nothing
            xlsBook = Nothing
            xlsApp = Nothing

            ' Restores the culture only when it was switched, which an empty grid never does.
            If xlCulture IsNot Nothing Then Threading.Thread.CurrentThread.CurrentCulture = xlCulture
        End Try
    End Function

    ' Devolve a letra (ou letras) da coluna Excel para um número de coluna começado em 1
    Private Function ColumnLetter(ByVal theColumn As Integer) As String
        Dim l_Letter As String = ""
        While theColumn > 0
            ' Counts in base 26 with digits 1 to 26 (A to Z), hence the minus one before each
            ' step. For column 28, (27 Mod 26) = 1 gives B, then (27 \ 26) = 1 gives A, for AB; 26
            ' gives Z, and 0 or less gives an empty string.
            l_Letter = Chr(65 + (theColumn - 1) Mod 26) & l_Letter
            theColumn = (theColumn - 1) \ 26
        End While
        Return l_Letter
    End Function

    ''' <summary>
    ''' One sheet's worth of export data for ExportArray2Excel.
    ''' </summary>
    Public Structure tDadosExport
        ''' <summary>
        ''' Used as the sheet name and, when no subtitle is given, as the subtitle.
        ''' </summary>
        Dim descricao As String
        ''' <summary>
        ''' Indexed (column, row), with row 0 holding the header text and rows 1 to UBound(Dados, 2)
        ''' the data. Column 0 is never exported, so real columns start at index 1.
        ''' </summary>
        Dim Dados(,) As String
    End Structure

End Module
