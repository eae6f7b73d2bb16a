Imports Microsoft.Win32
Imports Util.o.GenericLib
Imports Util.o.Log

''' <summary>
''' Reads and writes string values under one registry key, which New chooses. Errors and warnings
''' from the generic registry helper, and any exceptions, are written to LogPath instead of being
''' raised to the caller.
''' </summary>
Public Class clsRegistry_DAL

    ''' <summary>
    ''' Public field backing RegistrySubKey, so it can be changed either directly or through the
    ''' property.
    ''' </summary>
    Public _RegistrySubKey As String

    Private _RegistryHive As RegistryHive
    ' Propriedades
    Private _LogPath As String

    Public Property RegistrySubKey() As String
        Get
            RegistrySubKey = _RegistrySubKey
        End Get
        Set(ByVal value As String)
            _RegistrySubKey = value
        End Set
    End Property
    Public Property RegistryHive() As RegistryHive
        Get
            RegistryHive = _RegistryHive
        End Get
        Set(ByVal value As RegistryHive)
            _RegistryHive = value
        End Set
    End Property
    Public Property LogPath() As String
        Get
            LogPath = _LogPath
        End Get
        Set(ByVal value As String)
            _LogPath = value
        End Set
    End Property

    ''' <summary>
    ''' Reads the value Name under RegistryHive\RegistrySubKey through the helper. Returns "" if an
    ''' exception is raised.
    ''' </summary>
    Public Function Get_RegValue(ByVal Name As String) As String

        Dim cGenRegistry As New Util.o.GenericLib.Registry

        Get_RegValue = ""

        Try

            Get_RegValue = cGenRegistry.Get_RegistryValue(_RegistryHive, _RegistrySubKey, Name)

            ' The helper reports problems through ErrDesc and WarnDesc, not by throwing. Both are
            ' checked, so one call can log an error and a warning.
            If cGenRegistry.ErrDesc <> "" Then
                WriteLog(cGenRegistry.ErrDesc, clsMain.eLogtype.err, False, _LogPath)
            End If
            If cGenRegistry.WarnDesc <> "" Then
                WriteLog(cGenRegistry.WarnDesc, clsMain.eLogtype.warning, False, _LogPath)
            End If

        Catch ex As Exception
            WriteLog(ex.ToString(), clsMain.eLogtype.err, False, _LogPath)
        Finally
            cGenRegistry = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns the helper's success flag. Returns False if an exception is raised.
    ''' </summary>
    Public Function Set_RegValue(ByVal Name As String, ByVal Value As String) As Boolean

        Dim cGenRegistry As New Util.o.GenericLib.Registry

        Set_RegValue = False

        Try

            Set_RegValue = cGenRegistry.Set_RegistryValue(_RegistryHive, _RegistrySubKey, Name, Value)

            If cGenRegistry.ErrDesc <> "" Then
                WriteLog(cGenRegistry.ErrDesc, clsMain.eLogtype.err, False, _LogPath)
            End If
            If cGenRegistry.WarnDesc <> "" Then
                WriteLog(cGenRegistry.WarnDesc, clsMain.eLogtype.warning, False, _LogPath)
            End If

        Catch ex As Exception
            WriteLog(ex.ToString(), clsMain.eLogtype.err, False, _LogPath)
        Finally
            cGenRegistry = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Defaults to the product's key under HKEY_LOCAL_MACHINE\SOFTWARE. On a 64-bit Windows the
    ''' WOW6432Node path is used, which is where the 32-bit registry view is kept.
    ''' </summary>
    Public Sub New()

        Try
            _RegistrySubKey = "SOFTWARE\SELNEFEN\MILEVEX"
            If Environment.Is64BitOperatingSystem Then _RegistrySubKey = "SOFTWARE\WOW6432Node\SELNEFEN\MILEVEX"
            _RegistryHive = Microsoft.Win32.RegistryHive.LocalMachine

        Catch ex As Exception
            ' LogPath has not been assigned yet at this point, so this log call receives an unset
            ' path.
            WriteLog(ex.ToString(), clsMain.eLogtype.err, False, _LogPath)
        End Try
    End Sub

End Class
