Public Class clsDoc_VO
    ''' <summary>The client, folder or case whose documents are listed (0 = any).</summary>
    Class clsDocFind_VO
        Public Property ID_Cliente As Long
        Public Property ID_Pasta As Long
        Public Property ID_Proc As Long
    End Class
    ''' <summary>Where documents are copied to, and which numbers name their subfolders and files.</summary>
    Class clsDocExportOpt_VO
        Public Property PathFrom As String
        Public Property PathTo As String
        Public Property OverwriteFiles As Boolean
        Public Property SubFolder_NrCliente As Boolean
        Public Property SubFolder_NrPasta As Boolean
        Public Property SubFolder_NrProc As Boolean
        Public Property FileName_NrCliente As Boolean
        Public Property FileName_NrPasta As Boolean
        Public Property FileName_NrProc As Boolean
    End Class
End Class
