''' <summary>
''' Holds the file locations and user id shared by all clsMain instances and by WriteLog.
''' </summary>
Module modMain
#Region "Declaraciones"
    Public _FilePropPath As String
    Public _FileCnnPropName As String
    Public _FileGenericPropName As String
    Public _Id_Utiliza As Long
    Public _LogPath As String
#End Region

End Module
