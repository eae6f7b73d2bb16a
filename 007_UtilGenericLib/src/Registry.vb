' Reads, writes and deletes named registry values under a chosen hive, and reports failure as an
' empty string or False instead of raising an error. Each public method asks Set_RegistryHive for
' a key: read-only for reads, create-if-missing for writes and deletes. Set_RegistryHive first
' normalises the subkey path through Set_SubKey, then opens or creates it under the root key that
' matches the RegistryHive value. The returned key is closed before the public method returns its
' result.
Imports Microsoft.Win32

Public Class Registry

    ''' <summary>
    ''' Returns the value converted to a string, for example a DWORD 5 becomes "5". It returns ""
    ''' when the key or value is absent, or when opening or converting the value throws.
    ''' </summary>
    Public Function Get_RegistryValue(ByVal TipoRegKey As RegistryHive, ByVal SubKey As String, ByVal Name As String) As String

        Dim regKey As RegistryKey = Nothing
        Dim mRet As String = ""

        Try

            'abre o ramo necessário para leitura dos dados do registry
            '--------------------------------------------------------------------------------------------
            regKey = Set_RegistryHive(TipoRegKey, SubKey, False)

            If Not regKey Is Nothing Then

                ' GetValue returns Nothing for a value name that is not present, so this check
                ' keeps a missing value as "" rather than converting Nothing.
                If Not regKey.GetValue(Name) Is Nothing Then

                    'Verifica se a Keyname existe
                    '-------------------------------------------------------------------------------------
                    mRet = regKey.GetValue(Name)

                End If

            End If
        Catch Ex As Exception

            ' Any failure, including a value type that cannot be converted to String, yields ""
            ' and is never passed to the caller.
            mRet = ""

        Finally

            'fecha regKey
            If Not regKey Is Nothing Then regKey.Close()

            ' Assigning in Finally sets the function result on every path, so even the Catch path
            ' returns mRet.
            Get_RegistryValue = mRet

        End Try

    End Function

    ''' <summary>
    ''' Opens with create rights, so a missing subkey path is created before the value is written.
    ''' The result is True only if SetValue completed.
    ''' </summary>
    Public Function Set_RegistryValue(ByVal TipoRegKey As RegistryHive, ByVal SubKey As String, ByVal Name As String, ByVal Valor As Object) As Boolean

        Dim regKey As RegistryKey
        Dim mRet As Boolean = False

        Try

            'abre o ramo necessário para escrita dos dados no registry
            '--------------------------------------------------------------------------------------------
            regKey = Set_RegistryHive(TipoRegKey, SubKey, True)

            If Not regKey Is Nothing Then
                regKey.SetValue(Name, Valor)
                mRet = True

                'fecha regKey
                '--------------------------------------------------------------------------
                regKey.Close()

            End If

        Catch Ex As Exception

        Finally

            Set_RegistryValue = mRet

        End Try

    End Function

    ''' <summary>
    ''' Opens with create rights as well, so deleting from a subkey that does not exist still
    ''' creates that subkey. DeleteValue then throws on the missing name, and the method returns
    ''' False.
    ''' </summary>
    Public Function Delete_RegistryValue(ByVal TipoRegKey As RegistryHive, ByVal SubKey As String, ByVal Name As String) As Boolean

        Dim regKey As RegistryKey = Nothing
        Dim mRet As Boolean = False

        Try

            'abre o ramo necessário para alteração dos dados do registry
            '--------------------------------------------------------------------------------------------
            regKey = Set_RegistryHive(TipoRegKey, SubKey, True)

            If Not regKey Is Nothing Then
                regKey.DeleteValue(Name)
                mRet = True

            End If

        Catch Ex As Exception

        Finally

            'fecha regKey
            If Not regKey Is Nothing Then regKey.Close()

            Delete_RegistryValue = mRet

        End Try

    End Function

    ''' <summary>
    ''' SubKey is ByRef, so the normalised path is written back into the caller's variable. The
    ''' public methods take SubKey ByVal, so their own callers never see the change. Any exception
    ''' gives Nothing.
    ''' </summary>
    Private Function Set_RegistryHive(ByVal TipoRegKey As RegistryHive, ByRef SubKey As String, ByVal OpenForCreate As Boolean) As RegistryKey

        Dim regKey As RegistryKey = Nothing

        Try

            ' For example, "\Software\App" becomes "Software\App\" before it is opened.
            SubKey = Set_SubKey(SubKey)

            ' False selects OpenSubKey, which opens read-only and returns Nothing if the path is
            ' absent. True selects CreateSubKey, which opens writable and creates missing keys.
            If OpenForCreate = False Then

                Select Case TipoRegKey

                    Case RegistryHive.ClassesRoot
                        regKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(SubKey)

                    Case RegistryHive.CurrentConfig
                        regKey = Microsoft.Win32.Registry.CurrentConfig.OpenSubKey(SubKey)

                    Case RegistryHive.CurrentUser
                        regKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(SubKey)

                    Case RegistryHive.DynData
                        regKey = Microsoft.Win32.Registry.DynData.OpenSubKey(SubKey)

                    Case RegistryHive.LocalMachine
                        regKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(SubKey)

                    Case RegistryHive.PerformanceData
                        regKey = Microsoft.Win32.Registry.PerformanceData.OpenSubKey(SubKey)

                    Case RegistryHive.Users
                        regKey = Microsoft.Win32.Registry.Users.OpenSubKey(SubKey)

                    ' A hive value outside the listed members leaves regKey as Nothing, which the
                    ' public methods treat as failure.
                    Case Else
                        'não é possível a abrir o  RegistryKey
                        regKey = Nothing
                End Select

            Else

                Select Case TipoRegKey

                    Case RegistryHive.ClassesRoot
                        regKey = Microsoft.Win32.Registry.ClassesRoot.CreateSubKey(SubKey)

                    Case RegistryHive.CurrentConfig
                        regKey = Microsoft.Win32.Registry.CurrentConfig.CreateSubKey(SubKey)

                    Case RegistryHive.CurrentUser
                        regKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(SubKey)

                    Case RegistryHive.DynData
                        regKey = Microsoft.Win32.Registry.DynData.CreateSubKey(SubKey)

                    Case RegistryHive.LocalMachine
                        regKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(SubKey)

                    Case RegistryHive.PerformanceData
                        regKey = Microsoft.Win32.Registry.PerformanceData.CreateSubKey(SubKey)

                    Case RegistryHive.Users
                        regKey = Microsoft.Win32.Registry.Users.CreateSubKey(SubKey)

                    Case Else
                        'não é possível a abrir o  RegistryKey
                        regKey = Nothing
                End Select

            End If


        Catch Ex As Exception

        End Try

        Set_RegistryHive = regKey

    End Function

    ''' <summary>
    ''' Removes only one leading backslash and guarantees exactly one trailing one. If SubKey is
    ''' Nothing, StartsWith throws and Nothing is returned unchanged.
    ''' </summary>
    Private Function Set_SubKey(ByVal SubKey As String) As String

        Dim mRet As String = SubKey

        Try

            If SubKey.StartsWith("\") Then
                SubKey = SubKey.Substring(1)

            End If

            If SubKey.EndsWith("\") = False Then
                SubKey &= "\"

            End If

            mRet = SubKey

        Catch Ex As Exception

        End Try

        Set_SubKey = mRet

    End Function

End Class
