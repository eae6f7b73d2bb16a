''' <summary>
''' Helpers shared with the library's caller (023 calls M_AUXFunctions.Go_SaveAsFile).
''' </summary>
Public Module M_AUXFunctions

    ''' <summary>
    ''' Asks where to keep a copy of the file (Save As, with the given extension, title and
    ''' filter), copies it there and returns that path; "" when cancelled or on error.
    ''' </summary>
    Public Function Go_SaveAsFile(ByVal FilePath As String, ByVal Ext As String, ByVal Title As String, ByVal Filter As String) As String
        Go_SaveAsFile = ""
        Try
            Using dlg As New System.Windows.Forms.SaveFileDialog
                dlg.Title = Title
                dlg.Filter = Filter
                dlg.DefaultExt = Ext
                dlg.FileName = System.IO.Path.GetFileName(Replace(FilePath, "\", "/"))
                If dlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    If dlg.FileName <> FilePath Then System.IO.File.Copy(FilePath, dlg.FileName, True)
                    Go_SaveAsFile = dlg.FileName
                End If
            End Using
        Catch ex As Exception
            ProcessError("Go_SaveAsFile", ex.ToString)
        End Try
    End Function

End Module
