''' <summary>
''' Reads and rewrites two flat property files of Tag=Value lines, one for connection settings and
''' one for generic settings, each found by a folder path joined to a file name. The constructor
''' fills in defaults from the running assembly's folder, and the write-only properties override
''' them. Every getter and setter opens its file afresh on each call, so no contents are cached. The
''' path, file names, user id and log folder live in module fields of modMain, so every instance and
''' WriteLog share them. Failures are logged and turned into empty or False results.
''' </summary>
Public Class clsMain

#Region "Declaraciones"

#End Region
#Region "Properties"
    ''' <summary>
    ''' Stored as given and joined directly to a file name, so it needs its own trailing backslash,
    ''' like the default built in New.
    ''' </summary>
    Public WriteOnly Property FilePropPath() As String
        Set(value As String)
            _FilePropPath = value
        End Set
    End Property
    Public WriteOnly Property FileCnnPropName() As String
        Set(value As String)
            _FileCnnPropName = value
        End Set
    End Property
    Public WriteOnly Property FileGenericPropName() As String
        Set(value As String)
            _FileGenericPropName = value
        End Set
    End Property
    ''' <summary>
    ''' Used only by WriteLog, which passes it to the log as the application user.
    ''' </summary>
    Public WriteOnly Property Id_utiliza() As Long
        Set(value As Long)
            _Id_Utiliza = value
        End Set
    End Property
    Public WriteOnly Property LogPath() As String
        Set(value As String)
            _LogPath = value
        End Set
    End Property
    ''' <summary>
    ''' Splits each non-blank line at its first '=', so values may contain '='. For
    ''' 'ConnectionString=Data Source=x' the key is 'ConnectionString' and the value is 'Data
    ''' Source=x'. Keys compare case-insensitively, and the loop does not stop at a match, so when a
    ''' tag appears twice the last line wins. A missing file gives an empty string.
    ''' </summary>
    Public Function Get_CnnProp(Tag As String) As String
        Dim filedata() As String
        Dim filerow(2 - 1) As String
        Get_CnnProp = ""
        Try
            If IO.File.Exists(_FilePropPath & _FileCnnPropName) Then
                filedata = IO.File.ReadAllLines(_FilePropPath & _FileCnnPropName)
                For i = 0 To filedata.Length - 1
                    If Trim(filedata(i)) <> "" Then
                        filerow(0) = Mid(filedata(i), 1, InStr(filedata(i), "=", CompareMethod.Text) - 1)
                        filerow(1) = Mid(filedata(i), InStr(filedata(i), "=", CompareMethod.Text) + 1)
                        If UCase(Tag) = UCase(filerow(0)) Then
                            Get_CnnProp = filerow(1)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            WriteLog(_LogPath, ex.ToString, 1, False)
        End Try
    End Function
    ''' <summary>
    ''' Same lookup as Get_CnnProp, run against the generic property file.
    ''' </summary>
    Public Function Get_GenericProp(Tag As String) As String
        Dim filedata() As String
        Dim filerow(2 - 1) As String
        Get_GenericProp = ""
        Try
            If IO.File.Exists(_FilePropPath & _FileGenericPropName) Then
                filedata = IO.File.ReadAllLines(_FilePropPath & _FileGenericPropName)
                For i = 0 To filedata.Length - 1
                    If Trim(filedata(i)) <> "" Then
                        filerow(0) = Mid(filedata(i), 1, InStr(filedata(i), "=", CompareMethod.Text) - 1)
                        filerow(1) = Mid(filedata(i), InStr(filedata(i), "=", CompareMethod.Text) + 1)
                        If UCase(Tag) = UCase(filerow(0)) Then
                            Get_GenericProp = filerow(1)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            WriteLog(_LogPath, ex.ToString, 1, False)
        End Try
    End Function
    ''' <summary>
    ''' Rebuilds the whole file rather than editing it in place. Blank lines are dropped. The
    ''' matching tag, compared case-insensitively, gets the new value but keeps the key spelling
    ''' found in the file. Other keyed lines are copied through, and the tag is appended at the end
    ''' when no line matched. When the file is missing, a one-line file is created only if
    ''' ForceCreate is set. Returns True only when something was written.
    ''' </summary>
    Public Function Set_CnnProp(Tag As String, info As String, Optional ForceCreate As Boolean = False) As Boolean
        Dim filedata() As String
        Dim filerow(2 - 1) As String
        Dim NewFiledata() As String
        Dim idx As Integer
        Dim Lok As Boolean
        Set_CnnProp = False
        Try
            NewFiledata = Nothing

            If IO.File.Exists(_FilePropPath & _FileCnnPropName) Then
                Dim Newtag As Boolean = True
                filedata = IO.File.ReadAllLines(_FilePropPath & _FileCnnPropName)
                For i = 0 To filedata.Length - 1
                    If Trim(filedata(i)) <> "" Then
                        filerow(0) = Mid(filedata(i), 1, InStr(filedata(i), "=", CompareMethod.Text) - 1)
                        filerow(1) = Mid(filedata(i), InStr(filedata(i), "=", CompareMethod.Text) + 1)
                        If UCase(Tag) = UCase(filerow(0)) And UCase(Tag) <> "" Then
                            filerow(1) = info
                            Lok = True
                            Newtag = False
                        ElseIf UCase(filerow(0)) <> "" Then
                            Lok = True
                        End If
                        If Lok Then
                            ' idx counts the lines gathered so far, so the array grows by one slot
                            ' for each kept line.
                            ReDim Preserve NewFiledata(idx)
                            NewFiledata(idx) = filerow(0) & "=" & filerow(1)
                            idx += 1
                        End If
                    End If
                Next
                If Newtag Then
                    ReDim Preserve NewFiledata(idx)
                    NewFiledata(idx) = Tag & "=" & info
                    idx += 1
                End If
            ElseIf ForceCreate Then
                ReDim Preserve NewFiledata(idx)
                NewFiledata(idx) = Tag & "=" & info
                idx += 1
            End If
            ' With idx still 0 nothing is written, so a missing file stays absent when ForceCreate
            ' is off.
            If idx > 0 Then
                IO.File.WriteAllLines(_FilePropPath & _FileCnnPropName, NewFiledata)
                Set_CnnProp = True
            End If
        Catch ex As Exception
            WriteLog(_LogPath, ex.ToString, 1, False)
        End Try
    End Function
    ''' <summary>
    ''' Works like Set_CnnProp on the generic file, but returns True whenever no exception occurs,
    ''' even when there was nothing to write.
    ''' </summary>
    Public Function Set_GenericProp(Tag As String, info As String, Optional ForceCreate As Boolean = False) As Boolean
        Dim filedata() As String
        Dim filerow(2 - 1) As String
        Dim NewFiledata() As String
        Dim idx As Integer
        Dim Lok As Boolean
        Try
            NewFiledata = Nothing

            If IO.File.Exists(_FilePropPath & _FileGenericPropName) Then
                Dim Newtag As Boolean = True
                filedata = IO.File.ReadAllLines(_FilePropPath & _FileGenericPropName)
                For i = 0 To filedata.Length - 1
                    If Trim(filedata(i)) <> "" Then
                        filerow(0) = Mid(filedata(i), 1, InStr(filedata(i), "=", CompareMethod.Text) - 1)
                        filerow(1) = Mid(filedata(i), InStr(filedata(i), "=", CompareMethod.Text) + 1)
                        If UCase(Tag) = UCase(filerow(0)) And UCase(Tag) <> "" Then
                            filerow(1) = info
                            Lok = True
                            Newtag = False
                        ElseIf UCase(filerow(0)) <> "" Then
                            Lok = True
                        End If
                        If Lok Then
                            ReDim Preserve NewFiledata(idx)
                            NewFiledata(idx) = filerow(0) & "=" & filerow(1)
                            idx += 1
                        End If
                    End If
                Next
                If Newtag Then
                    ReDim Preserve NewFiledata(idx)
                    NewFiledata(idx) = Tag & "=" & info
                    idx += 1
                End If
            ElseIf ForceCreate Then
                ReDim Preserve NewFiledata(idx)
                NewFiledata(idx) = Tag & "=" & info
                idx += 1
            End If
            If idx > 0 Then
                IO.File.WriteAllLines(_FilePropPath & _FileGenericPropName, NewFiledata)
            End If
            Set_GenericProp = True
        Catch ex As Exception
            WriteLog(_LogPath, ex.ToString, 1, False)
        End Try
    End Function
#End Region
    ''' <summary>
    ''' The defaults point both property files and the Log subfolder at the directory holding this
    ''' assembly. Because they sit in shared module fields, creating a new instance resets any paths
    ''' set earlier through the properties.
    ''' </summary>
    Public Sub New()
        Try
            _FilePropPath = IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location) & "\"
            _FileCnnPropName = "JCP.JCF"
            _FileGenericPropName = "JGP.JCF"
            _Id_Utiliza = 0
            _LogPath = IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location) & "\Log\"
        Catch ex As Exception
            WriteLog(_LogPath, ex.ToString, 1, False)
        End Try
    End Sub
End Class
