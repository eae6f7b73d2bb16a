''' <summary>
''' The export's settings, set by ClsInjuncoesExport2XML: the log folder and the schema files.
''' Paths end with "\".
''' </summary>
Module M_Main
    Public _LogPath As String
    Public _XSDFilePath As String
    Public _XSDFileNameInjuncao As String
    Public _XSDFileNameTribunais As String
End Module
