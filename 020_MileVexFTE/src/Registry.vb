' Reads, writes and deletes one named value under a subkey of a chosen registry hive. Each public
' method passes the hive and path to Set_RegistryHive, which normalizes the path through
' Set_SubKey. It then opens the key read-only for reads, or creates or opens it writable for
' writes and deletes. The key is closed before returning. Errors are swallowed: a failed read
' returns an empty string, and a failed write or delete returns False.
Imports Microsoft.Win32.Registry
Imports Microsoft.Win32.RegistryKey
Imports Microsoft.Win32.RegistryHive

Public Class Registry

    Public Function Get_RegistryValue(ByVal TipoRegKey As Microsoft.Win32.RegistryHive, ByVal SubKey As String, ByVal Name As String) As String
        Dim xVal As String = ""
        Dim xRegKey As Microsoft.Win32.RegistryKey = Nothing
        Try
            xRegKey = Set_RegistryHive(TipoRegKey, SubKey, False)
            If xRegKey IsNot Nothing Then
                ' A missing value leaves the empty string. A value that CStr cannot convert raises
                ' an exception, which the Catch also turns into an empty string.
                If xRegKey.GetValue(Name) IsNot Nothing Then xVal = CStr(xRegKey.GetValue(Name))
                xRegKey.Close()
                ' Clearing the variable after Close stops the Finally block from closing the key a
                ' second time.
                xRegKey = Nothing
            End If
        Catch ex As Exception
            xVal = ""
        Finally
            If xRegKey IsNot Nothing Then xRegKey.Close()
        End Try

        Return xVal
    End Function

    Public Function Set_RegistryValue(ByVal TipoRegKey As Microsoft.Win32.RegistryHive, ByVal SubKey As String, ByVal Name As String, ByVal Valor As Object) As Boolean
        Dim xRet As Boolean = False
        Dim xRegKey As Microsoft.Win32.RegistryKey = Nothing

        Try

            ' Opening in create mode means a write to a subkey path that does not exist first
            ' creates the whole path.
            xRegKey = Set_RegistryHive(TipoRegKey, SubKey, True)
            If xRegKey IsNot Nothing Then
                ' SetValue picks the registry value kind from the runtime type of Valor, so
                ' passing an Integer or a String stores different kinds.
                xRegKey.SetValue(Name, Valor)
                xRet = True
                xRegKey.Close()
                xRegKey = Nothing
            End If

        Catch ex As Exception
        End Try

        Return xRet

    End Function

    Public Function Delete_RegistryValue(ByVal TipoRegKey As Microsoft.Win32.RegistryHive, ByVal SubKey As String, ByVal Name As String) As Boolean
        Dim xRet As Boolean = False
        Dim xRegKey As Microsoft.Win32.RegistryKey = Nothing

        Try

            ' This also uses create mode, so deleting from a missing subkey creates that empty
            ' key. A missing value name makes DeleteValue throw, and the method returns False.
            xRegKey = Set_RegistryHive(TipoRegKey, SubKey, True)
            If xRegKey IsNot Nothing Then
                xRegKey.DeleteValue(Name)
                xRet = True
                xRegKey.Close()
                xRegKey = Nothing
            End If

        Catch ex As Exception
        Finally
            If xRegKey IsNot Nothing Then xRegKey.Close()
        End Try

        Return xRet

    End Function

    ''' <summary>
    ''' SubKey is ByRef, but each caller passes its own ByVal parameter, so the normalized path
    ''' never reaches the outside caller.
    ''' </summary>
    Private Function Set_RegistryHive(ByVal TipoRegKey As Microsoft.Win32.RegistryHive, ByRef SubKey As String, ByVal OpenForCreate As Boolean) As Microsoft.Win32.RegistryKey

        Dim xRet As Microsoft.Win32.RegistryKey = Nothing

        Try

            ' For example, "\Software\App" becomes "Software\App\" before it is opened.
            SubKey = Set_SubKey(SubKey)

            If OpenForCreate = False Then
                Select Case TipoRegKey
                    Case Microsoft.Win32.RegistryHive.ClassesRoot
                        xRet = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(SubKey)
                    Case Microsoft.Win32.RegistryHive.CurrentConfig
                        xRet = Microsoft.Win32.Registry.CurrentConfig.OpenSubKey(SubKey)
                    Case Microsoft.Win32.RegistryHive.CurrentUser
                        xRet = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(SubKey)
                    Case Microsoft.Win32.RegistryHive.LocalMachine
                        xRet = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(SubKey)
                    Case Microsoft.Win32.RegistryHive.PerformanceData
                        xRet = Microsoft.Win32.Registry.PerformanceData.OpenSubKey(SubKey)
                    Case Microsoft.Win32.RegistryHive.Users
                        xRet = Microsoft.Win32.Registry.Users.OpenSubKey(SubKey)
                    ' Any hive not listed here yields Nothing, and the public methods treat
                    ' Nothing as failure.
                    Case Else
                        xRet = Nothing
                End Select
            Else
                ' CreateSubKey opens the key writable if it exists and creates it if not.
                Select Case TipoRegKey
                    Case Microsoft.Win32.RegistryHive.ClassesRoot
                        xRet = Microsoft.Win32.Registry.ClassesRoot.CreateSubKey(SubKey)
                    Case Microsoft.Win32.RegistryHive.CurrentConfig
                        xRet = Microsoft.Win32.Registry.CurrentConfig.CreateSubKey(SubKey)
                    Case Microsoft.Win32.RegistryHive.CurrentUser
                        xRet = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(SubKey)
                    Case Microsoft.Win32.RegistryHive.LocalMachine
                        xRet = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(SubKey)
                    Case Microsoft.Win32.RegistryHive.PerformanceData
                        xRet = Microsoft.Win32.Registry.PerformanceData.CreateSubKey(SubKey)
                    Case Microsoft.Win32.RegistryHive.Users
                        xRet = Microsoft.Win32.Registry.Users.CreateSubKey(SubKey)
                    Case Else
                        xRet = Nothing
                End Select
            End If

        Catch ex As Exception
        End Try

        Return xRet

    End Function

    Private Function Set_SubKey(ByVal SubKey As String) As String

        ' If SubKey is Nothing, StartsWith throws and the input comes back unchanged.
        Dim xRet As String = SubKey

        Try

            If SubKey.StartsWith("\") Then SubKey = SubKey.Substring(1)
            If SubKey.EndsWith("\") = False Then SubKey = SubKey & "\"

            xRet = SubKey
        Catch ex As Exception
        End Try

        Return xRet

    End Function

End Class
