''' <summary>
''' Holds project-wide public variables that any code can read or overwrite. None is initialized
''' here, so the strings start as Nothing until assigned.
''' </summary>
Module modVars

    Public pv_FilePath As String
    Public pv_FileName As String
    Public pv_AppName As String
    Public pv_AppVersion As String
    Public pv_logType As clsMain.eLogtype
    Public pv_AppUser As String
    Public pv_IPAddress As String
    Public pv_HostName As String
    Public pv_UserName As String
    Public pv_LogDesc As String
    Public pv_RegShowLogInfo As clsMain.eRegShowLogInfo

End Module
