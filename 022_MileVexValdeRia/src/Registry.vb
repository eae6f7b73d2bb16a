Imports Microsoft.Win32

''' <summary>
''' Wraps Microsoft.Win32.Registry for reads, writes and deletes by hive, path and name. Its public
''' methods report failure through the return value (an empty string or False) instead of throwing.
''' </summary>
Public Class Registry
    ''' <summary>
    ''' Opens the key read-only and returns the value converted with CStr. It returns an empty
    ''' string when the key or value is missing or when any step throws.
    ''' </summary>
    Public Function Get_RegistryValue(ByVal TipoRegKey As RegistryHive, ByVal SubKey As String, ByVal Name As String) As String

        Dim RetVal As String
        Dim oReg As RegistryKey

        Try

            RetVal = ""
            oReg = Set_RegistryHive(TipoRegKey, SubKey, False)
            If Not oReg Is Nothing Then
                If Not oReg.GetValue(Name) Is Nothing Then
                    RetVal = CStr(oReg.GetValue(Name))
                End If
                oReg.Close()
            End If

        Catch ex As Exception
            RetVal = ""

        End Try

        Return RetVal

    End Function


    Public Function Set_RegistryValue(ByVal TipoRegKey As RegistryHive, ByVal SubKey As String, ByVal Name As String, ByVal Valor As Object) As Boolean

        Dim RetVal As Boolean
        Dim oReg As RegistryKey

        Try

            RetVal = False
            ' CreateSubKey returns a writable key and creates the key and any missing parents, so
            ' writing to a new path works.
            oReg = Set_RegistryHive(TipoRegKey, SubKey, True)
            If Not oReg Is Nothing Then

                ' The runtime type of Valor decides which registry value kind SetValue stores.
                oReg.SetValue(Name, Valor)
                RetVal = True
            End If

        Catch ex As Exception

        Finally
            ' Closing here covers both the success path and the failure path.
            If Not oReg Is Nothing Then
                oReg.Close()
            End If

        End Try

        Return RetVal

    End Function


    Public Function Delete_RegistryValue(ByVal TipoRegKey As RegistryHive, ByVal SubKey As String, ByVal Name As String) As Boolean

        Dim RetVal As Boolean
        Dim oReg As RegistryKey

        Try

            RetVal = False
            ' The key is first opened read-only, so a missing key stays Nothing. Only an existing
            ' key is reopened writable through CreateSubKey, which keeps a delete from creating
            ' the key.
            oReg = Set_RegistryHive(TipoRegKey, SubKey, False)
            If Not oReg Is Nothing Then
                oReg.Close()
                oReg = Set_RegistryHive(TipoRegKey, SubKey, True)
            End If
            If Not oReg Is Nothing Then

                ' DeleteValue throws when the value does not exist, and the Catch turns that into
                ' a False return.
                oReg.DeleteValue(Name)
                RetVal = True
            End If

        Catch ex As Exception

        Finally
            If Not oReg Is Nothing Then
                oReg.Close()
            End If

        End Try

        Return RetVal

    End Function

    ''' <summary>
    ''' SubKey is ByRef, so the normalised path is written back to the caller's variable. A hive not
    ''' listed in the Select returns Nothing, and so does any exception, including one caused by a
    ''' Nothing SubKey.
    ''' </summary>
    Private Function Set_RegistryHive(ByVal TipoRegKey As Microsoft.Win32.RegistryHive, ByRef SubKey As String, ByVal OpenForCreate As Boolean) As RegistryKey

        Dim oResult As RegistryKey

        Try

            oResult = Nothing
            SubKey = Set_SubKey(SubKey)
            ' OpenSubKey with only a name opens the key read-only, while the Else branch uses
            ' CreateSubKey to get a writable handle.
            If OpenForCreate = False Then
                Select Case TipoRegKey
                    Case RegistryHive.ClassesRoot
                        oResult = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(SubKey)
                    Case RegistryHive.CurrentConfig
                        oResult = Microsoft.Win32.Registry.CurrentConfig.OpenSubKey(SubKey)
                    Case RegistryHive.CurrentUser
                        oResult = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(SubKey)
                    Case RegistryHive.LocalMachine
                        oResult = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(SubKey)
                    Case RegistryHive.PerformanceData
                        oResult = Microsoft.Win32.Registry.PerformanceData.OpenSubKey(SubKey)
                    Case RegistryHive.Users
                        oResult = Microsoft.Win32.Registry.Users.OpenSubKey(SubKey)
                    Case Else
                        oResult = Nothing
                End Select

            Else
                Select Case TipoRegKey
                    Case RegistryHive.ClassesRoot
                        oResult = Microsoft.Win32.Registry.ClassesRoot.CreateSubKey(SubKey)
                    Case RegistryHive.CurrentConfig
                        oResult = Microsoft.Win32.Registry.CurrentConfig.CreateSubKey(SubKey)
                    Case RegistryHive.CurrentUser
                        oResult = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(SubKey)
                    Case RegistryHive.LocalMachine
                        oResult = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(SubKey)
                    Case RegistryHive.PerformanceData
                        oResult = Microsoft.Win32.Registry.PerformanceData.CreateSubKey(SubKey)
                    Case RegistryHive.Users
                        oResult = Microsoft.Win32.Registry.Users.CreateSubKey(SubKey)
                    Case Else
                        oResult = Nothing
                End Select

            End If

        Catch ex As Exception

        End Try

        Return oResult

    End Function

    ''' <summary>
    ''' Strips one leading backslash and makes sure there is a trailing one, so "\Software\App"
    ''' becomes "Software\App\". A Nothing input throws inside the Try and is returned unchanged.
    ''' </summary>
    Private Function Set_SubKey(ByVal SubKey As String) As String

        Dim RetVal As String

        RetVal = SubKey

        Try

            If SubKey.StartsWith("\") Then
                SubKey = SubKey.Substring(1)
            End If
            If SubKey.EndsWith("\") = False Then
                SubKey = SubKey & "\"
            End If

            RetVal = SubKey

        Catch ex As Exception

        End Try

        Return RetVal

    End Function

End Class
