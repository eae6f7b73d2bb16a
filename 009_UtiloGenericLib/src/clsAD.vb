Imports System.DirectoryServices
Imports Microsoft.Win32

''' <summary>
''' The Windows user and domain of this session, and logins checked against the directory server
''' with an LDAP simple bind. The server is the registry value ADServer of SOFTWARE\SELNEFEN\MILEVEX
''' ("host:port"), else the domain itself. LogInfo keeps the last failure.
''' </summary>
Public Class clsAD

    Public Structure sLogInfo
        Dim LogCode As Long
        Dim LogDesc As String
        Dim LogType As clsLog.eLogType
    End Structure

    Public LogInfo As sLogInfo

    Public Function Get_UserDomain() As String
        Return Environment.UserDomainName
    End Function

    Public Function Get_UserLogin() As String
        Return Environment.UserName
    End Function

    ''' <summary>Binds as DOMAIN\Login.</summary>
    Public Function ValidateLoginAD(ByVal Domain As String, ByVal Login As String, ByVal Password As String) As Boolean
        Return Go_Bind(Domain, Domain & "\" & Login, Password)
    End Function

    ''' <summary>There is no Windows logon here: binds as Login@Domain.</summary>
    Public Function IsNTPasswordValid(ByVal Login As String, ByVal Password As String, ByVal Domain As String) As Boolean
        Return Go_Bind(Domain, Login & "@" & Domain, Password)
    End Function

    Private Function Go_Bind(ByVal Domain As String, ByVal User As String, ByVal Password As String) As Boolean
        LogInfo = New sLogInfo
        Try
            Dim Server As String = New Registry().Get_RegistryValue(RegistryHive.LocalMachine, "SOFTWARE\SELNEFEN\MILEVEX", "ADServer")
            If Server = "" Then Server = Domain
            Using Entry As New DirectoryEntry("LDAP://" & Server, User, Password, AuthenticationTypes.None)
                Entry.RefreshCache()
            End Using
            Return True
        Catch ex As Exception
            LogInfo.LogCode = -1
            LogInfo.LogDesc = ex.Message
            LogInfo.LogType = clsLog.eLogType.elt_Errors
            Return False
        End Try
    End Function

End Class
