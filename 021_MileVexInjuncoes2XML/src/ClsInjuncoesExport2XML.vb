''' <summary>
''' Entry of the library for its callers (023): writes a batch to the court schema's XML file
''' with Go_Memory2XmlFile, behind a progress window, and validates it against the schemas under
''' RemotePath\MODELOS\INJUNCOES\. Returns the written file's path, or "".
''' </summary>
Public Class ClsInjuncoesExport2XML

    Public Property LogPath As String
    Public Property RemotePath As String

    Public Function Go_InjuncoesExport2XML(ByVal Data2Export As clsInjuncoesMemStruct.sInjuncoesExport, ByVal FilePath As String, ByVal FileName As String) As String
        Go_InjuncoesExport2XML = ""
        Dim frm As New FrmProgress
        Try
            _LogPath = LogPath & IIf(Right(LogPath, 1) <> "\", "\", "")
            _XSDFilePath = RemotePath & IIf(Right(RemotePath, 1) <> "\", "\", "") & "MODELOS\INJUNCOES\"
            _XSDFileNameInjuncao = "InjunLote_1_5.xsd"
            _XSDFileNameTribunais = "tribunais.xsd"
            LoteInjuncoes = Data2Export
            frm.Show()
            Go_InjuncoesExport2XML = Go_Memory2XmlFile(frm, frm.ProgBar, FilePath, FileName)
        Catch ex As Exception
            ProcessError("Go_InjuncoesExport2XML", ex.ToString)
        Finally
            frm.Close()
        End Try
    End Function

End Class
