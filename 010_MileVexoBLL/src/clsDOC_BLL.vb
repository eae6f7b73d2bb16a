' Lists and exports documents found by a search object. The data layer returns the matching rows,
' and each row's file is copied from a source root to a destination root, optionally under client,
' folder and process subfolders and with those numbers put in front of the file name.
' SQLConnectionString must be set first, because it is passed to the data layer on each call.
' Errors are logged and not thrown.
Imports System.IO
Imports MileVex.o.VO.clsDoc_VO
Imports Util.o.GenericLib
Imports Util.o.Log.clsMain

Public Class clsDOC_BLL

    Private _SQLConnectionString As String

    Public Property SQLConnectionString() As String
        Get
            Return _SQLConnectionString
        End Get
        Set(ByVal value As String)
            _SQLConnectionString = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the same rows that Go_DOC_Export walks, or Nothing when the read throws.
    ''' </summary>
    Public Function Get_DOC_ExportList(cDocFind As clsDocFind_VO) As DataTable
        Dim cDataProvider = New MileVex.o.DAL.clsDoc_DAL
        Get_DOC_ExportList = Nothing
        Try
            cDataProvider.SQLConnectionString = _SQLConnectionString
            Get_DOC_ExportList = cDataProvider.Read_Doc_ExportList(cDocFind)
        Catch ex As Exception
            WriteLog("", ex.ToString, eLogtype.Error, False)
        Finally
            cDataProvider = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns how many files were copied. The first exception ends the loop, so the later rows are
    ''' skipped and the count reached so far is returned.
    ''' </summary>
    Public Function Go_DOC_Export(cDocFind As clsDocFind_VO, cDocExportOpt As clsDocExportOpt_VO) As Integer
        Dim cDataProvider = New MileVex.o.DAL.clsDoc_DAL
        Dim cFilesAndDir As New FilesAndDirectories
        Go_DOC_Export = 0
        Try
            cDataProvider.SQLConnectionString = _SQLConnectionString
            Dim dtDocs As DataTable = cDataProvider.Read_Doc_ExportList(cDocFind)
            For cont = 0 To dtDocs.Rows.Count - 1
                Dim FriendlyName As String
                Dim Extension As String
                Dim aux As Integer
                Dim PTRename As String
                Dim newPath As String

                Dim SubFolderCliente As String = ""
                Dim SubFolderProc As String = ""
                Dim SubFolderPasta As String = ""
                ' A number is read only when its subfolder option or its file name option is set.
                ' Otherwise it stays "".
                If cDocExportOpt.SubFolder_NrCliente = True Or cDocExportOpt.FileName_NrCliente = True Then
                    SubFolderCliente = Trim(dtDocs.Rows(cont).Item("CLIENTES_NUMERO"))
                End If
                If cDocExportOpt.SubFolder_NrPasta = True Or cDocExportOpt.FileName_NrPasta = True Then
                    SubFolderPasta = Trim(dtDocs.Rows(cont).Item("PASTAS_NUMERO"))
                End If
                If cDocExportOpt.SubFolder_NrProc = True Or cDocExportOpt.FileName_NrProc = True Then
                    SubFolderProc = Trim(dtDocs.Rows(cont).Item("PROC_NUMERO"))
                End If

                Extension = cFilesAndDir.Get_FileExtension(Trim(dtDocs.Rows(cont).Item("DOC_FULLPATH")))
                ' The base name comes from DOC_DES, while the extension and the source path come
                ' from DOC_FULLPATH.
                FriendlyName = cFilesAndDir.Get_FriendlyName(Path.GetFileName(dtDocs.Rows(cont).Item("DOC_DES")))
                Dim PreFix As String = ""
                ' The prefix order is client, folder, process. Example: with client 123 and
                ' process 45 selected, the name Contract becomes 123_45_Contract.
                If cDocExportOpt.FileName_NrCliente = True Then PreFix += SubFolderCliente & "_"
                If cDocExportOpt.FileName_NrPasta = True Then PreFix += SubFolderPasta & "_"
                If cDocExportOpt.FileName_NrProc = True Then PreFix += SubFolderProc & "_"
                FriendlyName = PreFix & FriendlyName

                PTRename = FriendlyName

                newPath = ""
                ' PathTo is joined without a separator, and each selected subfolder adds its
                ' number and a backslash, in the order client, folder, process.
                newPath = cDocExportOpt.PathTo & IIf(cDocExportOpt.SubFolder_NrCliente, SubFolderCliente & "\", "") & _
                              IIf(cDocExportOpt.SubFolder_NrPasta, SubFolderPasta & "\", "") & _
                              IIf(cDocExportOpt.SubFolder_NrProc, SubFolderProc & "\", "")
                ' The folder is created before the copy because File.Copy does not create missing
                ' folders.
                If Not Directory.Exists(newPath) Then
                    Directory.CreateDirectory(newPath)
                End If

                aux = 0
                ' With overwriting off, a counter is appended until no file of that name exists:
                ' Contract, then Contract-1, then Contract-2, each built from the prefixed name.
                If cDocExportOpt.OverwriteFiles = False Then
                    Do While File.Exists(newPath & FriendlyName & Extension)
                        aux = aux + 1
                        FriendlyName = PTRename & "-" & aux
                    Loop
                End If
                ' With overwrite off, File.Copy throws if the target exists, and that ends the
                ' export.
                File.Copy(cDocExportOpt.PathFrom & Trim(dtDocs.Rows(cont).Item("DOC_FULLPATH")), newPath & FriendlyName & Extension, cDocExportOpt.OverwriteFiles)
                Go_DOC_Export += 1
            Next
        Catch ex As Exception
            WriteLog("", ex.ToString, eLogtype.Error, False)
        Finally
            cDataProvider = Nothing
        End Try
    End Function

End Class
