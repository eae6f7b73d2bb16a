Imports Microsoft.Win32

''' <summary>
''' Methods here do not raise. Failures return "" or False, exceptions go to ErrDesc, and
''' missing keys or values go to WarnDesc. Both are cleared at the start of each public call, so
''' read them right after the call that set them.
''' </summary>
Public Class Registry

#Region "Properties"

    Private _ErrDesc As String
    Private _WarnDesc As String

    Public Property ErrDesc() As String
        Get
            Return Me._ErrDesc
        End Get
        Set(ByVal Value As String)
            Me._ErrDesc = Value
        End Set
    End Property

    Public Property WarnDesc() As String
        Get
            Return Me._WarnDesc
        End Get
        Set(ByVal Value As String)
            Me._WarnDesc = Value
        End Set
    End Property

    Private Sub ClearErr()
        Try
            ErrDesc = ""
            WarnDesc = ""
        Catch ex As Exception
        End Try
    End Sub

#End Region


#Region "Get_RegistryValue"

    ''' <summary>
    ''' Get_RegistryValue - Retorna um valor do registry a partir da TipoRegKey o subkey e value name
    ''' </summary>
    ''' <param name="TipoRegKey">Tipo - Microsoft.Win32.RegistryHive</param>
    ''' <param name="SubKey">String - Caminho</param>
    ''' <param name="Name">String - Nome da chave</param>
    ''' <returns>String - Valor da chave do registry</returns>
    ''' <remarks>
    ''' see: http://msdn.microsoft.com/en-us/library/microsoft.win32.registryhive.aspx
    '''     Microsoft.Win32.RegistryHive.ClassesRoot
    '''     Microsoft.Win32.RegistryHive.CurrentConfig    
    '''     Microsoft.Win32.RegistryHive.CurrentUser
    '''     Microsoft.Win32.RegistryHive.DynData
    '''     Microsoft.Win32.RegistryHive.LocalMachine
    '''     Microsoft.Win32.RegistryHive.PerformanceData
    '''     Microsoft.Win32.RegistryHive.Users
    ''' </remarks>
    Public Function Get_RegistryValue(ByVal TipoRegKey As RegistryHive, ByVal SubKey As String, ByVal Name As String) As String

        Dim strRet As String = ""

        ' Clearing first makes ErrDesc and WarnDesc describe only this call.
        Call ClearErr()

        Try

            ' This opens read-only, so a missing subkey gives Nothing here rather than being
            ' created. SubKey is passed by reference and comes back normalised with a trailing
            ' backslash.
            Dim RegKey As RegistryKey = Set_RegistryHive(TipoRegKey, SubKey, False)

            If Not RegKey Is Nothing Then

                Try
                    ' A value that exists but holds a type CType cannot turn into a String raises.
                    ' The error ends up in ErrDesc and "" is returned.
                    If Not RegKey.GetValue(Name) Is Nothing Then
                        strRet = CType(RegKey.GetValue(Name), String)
                    Else
                        WarnDesc &= CInt(TipoRegKey) & SubKey & Name & " - Not found"
                    End If
                Finally
                    RegKey.Close()
                End Try

            Else

                WarnDesc &= CInt(TipoRegKey) & "\" & SubKey & " - Not found"

            End If

        Catch ex As Exception
            ErrDesc &= ex.ToString()
        End Try

        Return strRet

    End Function


#End Region


#Region "Set_RegistryValue"

    ''' <summary>
    ''' Set_RegistryValue - Coloca um valor do registry a partir da TipoRegKey o subkey e value name
    ''' </summary>
    ''' <param name="TipoRegKey">Tipo - Microsoft.Win32.RegistryHive</param>
    ''' <param name="SubKey">String - Caminho</param>
    ''' <param name="Name">String - Nome da chave</param>
    ''' <param name="Valor">Object - Valor a ser inscrito</param>
    ''' <returns>Boolean</returns>
    ''' <remarks>
    ''' see: http://msdn.microsoft.com/en-us/library/microsoft.win32.registryhive.aspx
    '''     Microsoft.Win32.RegistryHive.ClassesRoot
    '''     Microsoft.Win32.RegistryHive.CurrentConfig
    '''     Microsoft.Win32.RegistryHive.CurrentUser
    '''     Microsoft.Win32.RegistryHive.DynData
    '''     Microsoft.Win32.RegistryHive.LocalMachine
    '''     Microsoft.Win32.RegistryHive.PerformanceData
    '''     Microsoft.Win32.RegistryHive.Users
    ''' </remarks>
    Public Function Set_RegistryValue(ByVal TipoRegKey As RegistryHive, ByVal SubKey As String, ByVal Name As String, ByVal Valor As Object) As Boolean

        Dim blnRet As Boolean = False

        Call ClearErr()

        Try

            ' Opening for write uses CreateSubKey, so a missing path is created. Nothing comes
            ' back only for an unsupported hive or when opening failed. In the latter case the
            ' exception is in ErrDesc and WarnDesc also reports "Not found".
            Dim RegKey As RegistryKey = Set_RegistryHive(TipoRegKey, SubKey, True)

            If Not RegKey Is Nothing Then

                Try
                    ' SetValue picks the registry value kind from the .NET type of Valor, so an
                    ' Integer is stored as a DWORD and a String as a string value.
                    RegKey.SetValue(Name, Valor)
                    blnRet = True
                Finally
                    RegKey.Close()
                End Try

            Else

                WarnDesc &= CInt(TipoRegKey) & "\" & SubKey & " - Not found"

            End If

        Catch ex As Exception
            ErrDesc &= ex.ToString()
        End Try

        Return blnRet

    End Function


#End Region

#Region "Delete_RegistryValue"

    ''' <summary>
    ''' Delete_RegistryValue - Remove um valor do registry a partir da TipoRegKey o subkey e value name
    ''' </summary>
    ''' <param name="TipoRegKey">Tipo - Microsoft.Win32.RegistryHive</param>
    ''' <param name="SubKey">String - Caminho</param>
    ''' <param name="Name">String - Nome da chave</param>
    ''' <returns>Boolean</returns>
    ''' <remarks>
    ''' see: http://msdn.microsoft.com/en-us/library/microsoft.win32.registryhive.aspx
    ''' Microsoft.Win32.RegistryHive.ClassesRoot
    ''' Microsoft.Win32.RegistryHive.CurrentConfig
    ''' Microsoft.Win32.RegistryHive.CurrentUser
    ''' Microsoft.Win32.RegistryHive.DynData
    ''' Microsoft.Win32.RegistryHive.LocalMachine
    ''' Microsoft.Win32.RegistryHive.PerformanceData
    ''' Microsoft.Win32.RegistryHive.Users
    ''' </remarks>
    Public Function Delete_RegistryValue(ByVal TipoRegKey As RegistryHive, ByVal SubKey As String, ByVal Name As String) As Boolean

        Dim blnRet As Boolean = False

        Call ClearErr()

        Try

            ' The path is first opened read-only, so a missing path is reported as not found
            ' rather than created. A missing name makes DeleteValue raise, which
            ' gives False with the error in ErrDesc.
            Dim CheckKey As String = SubKey
            Dim RegKey As RegistryKey = Set_RegistryHive(TipoRegKey, CheckKey, False)
            If Not RegKey Is Nothing Then
                RegKey.Close()
                RegKey = Set_RegistryHive(TipoRegKey, SubKey, True)
            End If

            If Not RegKey Is Nothing Then

                Try
                    RegKey.DeleteValue(Name)
                    blnRet = True
                Finally
                    RegKey.Close()
                End Try

            Else

                WarnDesc &= CInt(TipoRegKey) & "\" & SubKey & " - Not found"

            End If

        Catch ex As Exception
            ErrDesc &= ex.ToString()
        End Try

        Return blnRet

    End Function

#End Region


#Region "Set_RegistryHive"

    ''' <summary>
    ''' Set_RegistryHive - retorna a chave do registry em uso
    ''' </summary>
    ''' <param name="TipoRegKey"></param>
    ''' <param name="SubKey"></param>
    ''' <param name="OpenForCreate"></param>
    ''' <returns>Microsoft.Win32.RegistryKey</returns>
    ''' <remarks>
    ''' 
    ''' Private function that opens the reg key with either read/write 
    ''' access rights depending on the boolean OpenForCreate parameter. If the subkey passed
    ''' in to SubKey does not exist, OpenSubKey() will return nothing when opening for reading 
    ''' only, but CreateSubKey() will create the subkey as required.
    ''' 
    ''' see: http://msdn.microsoft.com/en-us/library/microsoft.win32.registryhive.aspx
    ''' Microsoft.Win32.RegistryHive.ClassesRoot
    ''' Microsoft.Win32.RegistryHive.CurrentConfig
    ''' Microsoft.Win32.RegistryHive.CurrentUser
    ''' Microsoft.Win32.RegistryHive.DynData
    ''' Microsoft.Win32.RegistryHive.LocalMachine
    ''' Microsoft.Win32.RegistryHive.PerformanceData
    ''' Microsoft.Win32.RegistryHive.Users
    ''' </remarks>
    Private Function Set_RegistryHive(ByVal TipoRegKey As RegistryHive, ByRef SubKey As String, ByVal OpenForCreate As Boolean) As RegistryKey

        ' This returns the opened key or Nothing, and the caller must close the key. SubKey is
        ' ByRef, so the normalised path is written back into the caller's variable.
        Dim RegKey As RegistryKey = Nothing

        Try

            SubKey = Set_SubKey(SubKey)

            If Not OpenForCreate Then

                Select Case TipoRegKey

                    Case RegistryHive.ClassesRoot
                        RegKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(SubKey)

                    Case RegistryHive.CurrentConfig
                        RegKey = Microsoft.Win32.Registry.CurrentConfig.OpenSubKey(SubKey)

                    Case RegistryHive.CurrentUser
                        RegKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(SubKey)

                    Case RegistryHive.LocalMachine
                        RegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(SubKey)

                    Case RegistryHive.PerformanceData
                        RegKey = Microsoft.Win32.Registry.PerformanceData.OpenSubKey(SubKey)

                    Case RegistryHive.Users
                        RegKey = Microsoft.Win32.Registry.Users.OpenSubKey(SubKey)

                    ' DynData and any other hive value give Nothing, which callers report as
                    ' not found.
                    Case Else
                        RegKey = Nothing

                End Select

            Else

                Select Case TipoRegKey

                    Case RegistryHive.ClassesRoot
                        RegKey = Microsoft.Win32.Registry.ClassesRoot.CreateSubKey(SubKey)

                    Case RegistryHive.CurrentConfig
                        RegKey = Microsoft.Win32.Registry.CurrentConfig.CreateSubKey(SubKey)

                    Case RegistryHive.CurrentUser
                        RegKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(SubKey)

                    Case RegistryHive.LocalMachine

                        RegKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(SubKey)

                    Case RegistryHive.PerformanceData
                        RegKey = Microsoft.Win32.Registry.PerformanceData.CreateSubKey(SubKey)

                    Case RegistryHive.Users
                        RegKey = Microsoft.Win32.Registry.Users.CreateSubKey(SubKey)

                    Case Else
                        RegKey = Nothing

                End Select

            End If

        Catch ex As Exception
            ErrDesc &= ex.ToString()
        End Try

        Return RegKey

    End Function

#End Region

#Region "Set_SubKey"

    ''' <summary>
    ''' Set_SubKey - Rescreve a Chave de pesquisa de forma correcta
    ''' </summary>
    ''' <param name="SubKey">String - Caminho e chave</param>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Private Function Set_SubKey(ByVal SubKey As String) As String

        Dim sRet As String = SubKey

        ' This clears ErrDesc and WarnDesc again. Each caller appends nothing before reaching
        ' here, so no message is lost.
        Call ClearErr()

        Try

            ' One leading backslash is removed and a trailing one ensured, e.g.
            ' "\Software\App" becomes "Software\App\". A Nothing SubKey raises here; the error
            ' goes to ErrDesc and Nothing is returned.
            If SubKey.StartsWith("\") Then
                SubKey = SubKey.Substring(1)
            End If

            If Not SubKey.EndsWith("\") Then
                SubKey &= "\"
            End If

            sRet = SubKey

        Catch ex As Exception
            ErrDesc &= ex.ToString()
        End Try

        Return sRet

    End Function

#End Region

End Class
