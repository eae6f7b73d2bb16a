''' <summary>
''' Holds the shared values behind clsMain's properties, which Go_ProcessLog reads when it writes or
''' shows an entry.
''' </summary>
Module modVars

    Public pv_FilePath As String
    Public pv_FileName As String
    Public pv_AppName As String
    Public pv_AppVersion As String
    Public pv_logType As clsMain.eLogtype
    Public pv_IdUser As Long
    Public pv_LoginUser As String
    Public pv_IPAddress As String
    Public pv_HostName As String
    Public pv_LogDesc As String
    Public pv_RegShoeLogInfo As clsMain.eRegShowLogInfo

End Module
