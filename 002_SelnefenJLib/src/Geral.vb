' Groups small helpers into four instance classes and a module: downloading a URL's body as text,
' reading and writing registry values under a normalized subkey path, string, path and Portuguese
' date-text conversions, and building a version description from an assembly name and its file's
' date. Every public method catches its own failures and reports them as False, an empty string or
' the input unchanged, so callers must check the result rather than expect an exception. In the
' registry class, each public method goes through Set_RegistryHive, which normalizes the subkey
' with Set_SubKey before opening it. In the version class, Get_Versao clears the structure first
' and then fills it, calling Get_AssemblyVersionDate for the date fields.
Option Explicit On
Option Strict Off

Imports System.Diagnostics
Imports System.IO
Imports fs = Microsoft.VisualBasic.FileSystem

Imports System.Net
Imports JLib = Selnefen.JLib


Public Class Web

    ''' <summary>
    ''' Returns True only when the whole response body was read; Answer is assigned only on that
    ''' path, so after a failure the caller's variable keeps its previous content.
    ''' </summary>
    Public Function RequestFromWeb(ByVal URL As String, ByRef Answer As String) As Boolean

        Dim bOK As Boolean = False
        Dim oWebProxy As System.Net.WebProxy
        Dim oURI As Uri
        Dim oWebRequest As System.Net.WebRequest
        Dim oWebResponse As System.Net.WebResponse = Nothing
        Dim oStreamResponse As IO.Stream
        Dim oStreamReader As IO.StreamReader



        Try

            ' An empty WebProxy is set on the request in place of the default proxy, so no proxy
            ' address is configured for it.
            oWebProxy = New System.Net.WebProxy()
            oURI = New Uri(URL)

            oWebRequest = System.Net.WebRequest.Create(oURI)
            oWebRequest.Proxy = oWebProxy
            oWebResponse = oWebRequest.GetResponse()
            oStreamResponse = oWebResponse.GetResponseStream()
            ' The True argument lets the reader pick the text encoding from a byte order mark at
            ' the start of the body.
            oStreamReader = New IO.StreamReader(oStreamResponse, True)
            Answer = oStreamReader.ReadToEnd()

            bOK = True

            oStreamReader.Close()

        Catch ex As Exception

        Finally
            ' The response is closed in Finally so that it is also released when reading fails
            ' after GetResponse succeeded; any error while closing is ignored.
            Try
                If Not oWebResponse Is Nothing Then oWebResponse.Close()
            Catch
            End Try
        End Try

        RequestFromWeb = bOK

    End Function


End Class

Public Class Registry

    ''' <summary>
    ''' Returns an empty string when the subkey cannot be opened, when the value does not exist, or
    ''' when any step throws.
    ''' </summary>
    Public Function Get_RegistryValue(ByVal TipoRegKey As Microsoft.Win32.RegistryHive, ByVal SubKey As String, ByVal Name As String) As String

        Dim cAnswer As String = ""
        Dim oRegKey As Microsoft.Win32.RegistryKey


        Try

            oRegKey = Set_RegistryHive(TipoRegKey, SubKey, False)
            If Not oRegKey Is Nothing Then
                If Not oRegKey.GetValue(Name) Is Nothing Then
                    ' With Option Strict Off the Object from GetValue is converted to String at
                    ' run time; a value that cannot be converted raises an exception and the
                    ' result falls back to an empty string.
                    cAnswer = oRegKey.GetValue(Name)
                End If
                oRegKey.Close()
            End If

        Catch ex As Exception
            cAnswer = ""
        Finally
        End Try

        Get_RegistryValue = cAnswer
    End Function
    ''' <summary>
    ''' Opens the subkey through the create path, so a missing subkey is created before the value is
    ''' written; True means SetValue completed.
    ''' </summary>
    Public Function Set_RegistryValue(ByVal TipoRegKey As Microsoft.Win32.RegistryHive, ByVal SubKey As String, ByVal Name As String, ByVal Valor As Object) As Boolean

        Dim oRegKey As Microsoft.Win32.RegistryKey
        Dim bOK As Boolean = False

        Try

            oRegKey = Set_RegistryHive(TipoRegKey, SubKey, True)
            If Not oRegKey Is Nothing Then
                oRegKey.SetValue(Name, Valor)
                bOK = True
                oRegKey.Close()
            End If

        Catch ex As Exception
        Finally
        End Try

        Set_RegistryValue = bOK
    End Function
    ''' <summary>
    ''' Also opens through the create path, so a missing subkey is created before DeleteValue runs;
    ''' DeleteValue throws when the value is absent, which leaves the result False.
    ''' </summary>
    Public Function Delete_RegistryValue(ByVal TipoRegKey As Microsoft.Win32.RegistryHive, ByVal SubKey As String, ByVal Name As String) As Boolean

        Dim oRegKey As Microsoft.Win32.RegistryKey = Nothing
        Dim bOK As Boolean = False

        Try

            oRegKey = Set_RegistryHive(TipoRegKey, SubKey, True)
            If Not oRegKey Is Nothing Then
                oRegKey.DeleteValue(Name)
                bOK = True
            End If

        Catch ex As Exception
        Finally
            ' Closing here in Finally releases the key whether or not DeleteValue threw.
            If Not oRegKey Is Nothing Then oRegKey.Close()
        End Try

        Delete_RegistryValue = bOK

    End Function

    ''' <summary>
    ''' OpenForCreate chooses between OpenSubKey, which gives a read-only key or Nothing when the
    ''' subkey is absent, and CreateSubKey, which opens the subkey writable and creates it if
    ''' needed. A hive not listed in either Select returns Nothing, and so does any exception, so
    ''' callers only test for Nothing.
    ''' </summary>
    Private Function Set_RegistryHive(ByVal TipoRegKey As Microsoft.Win32.RegistryHive, ByRef SubKey As String, ByVal OpenForCreate As Boolean) As Microsoft.Win32.RegistryKey

        Dim oReg As Microsoft.Win32.RegistryKey = Nothing

        Try

            ' SubKey is ByRef, so the normalized path is also written back to the argument passed
            ' in.
            SubKey = Set_SubKey(SubKey)

            If Not OpenForCreate Then

                Select Case TipoRegKey
                    Case Microsoft.Win32.RegistryHive.ClassesRoot

                        oReg = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(SubKey)

                    Case Microsoft.Win32.RegistryHive.CurrentConfig

                        oReg = Microsoft.Win32.Registry.CurrentConfig.OpenSubKey(SubKey)

                    Case Microsoft.Win32.RegistryHive.CurrentUser

                        oReg = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(SubKey)

                    Case Microsoft.Win32.RegistryHive.DynData

                        oReg = Microsoft.Win32.Registry.DynData.OpenSubKey(SubKey)

                    Case Microsoft.Win32.RegistryHive.LocalMachine

                        oReg = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(SubKey)

                    Case Microsoft.Win32.RegistryHive.PerformanceData

                        oReg = Microsoft.Win32.Registry.PerformanceData.OpenSubKey(SubKey)

                    Case Microsoft.Win32.RegistryHive.Users

                        oReg = Microsoft.Win32.Registry.Users.OpenSubKey(SubKey)

                    Case Else
                        oReg = Nothing

                End Select

            Else

                Select Case TipoRegKey
                    Case Microsoft.Win32.RegistryHive.ClassesRoot

                        oReg = Microsoft.Win32.Registry.ClassesRoot.CreateSubKey(SubKey)

                    Case Microsoft.Win32.RegistryHive.CurrentConfig

                        oReg = Microsoft.Win32.Registry.CurrentConfig.CreateSubKey(SubKey)

                    Case Microsoft.Win32.RegistryHive.CurrentUser

                        oReg = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(SubKey)

                    Case Microsoft.Win32.RegistryHive.DynData

                        oReg = Microsoft.Win32.Registry.DynData.CreateSubKey(SubKey)

                    Case Microsoft.Win32.RegistryHive.LocalMachine

                        oReg = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(SubKey)

                    Case Microsoft.Win32.RegistryHive.PerformanceData

                        oReg = Microsoft.Win32.Registry.PerformanceData.CreateSubKey(SubKey)

                    Case Microsoft.Win32.RegistryHive.Users

                        oReg = Microsoft.Win32.Registry.Users.CreateSubKey(SubKey)

                    Case Else
                        oReg = Nothing

                End Select

            End If


        Catch ex As Exception
        End Try


        Set_RegistryHive = oReg

    End Function
    ''' <summary>
    ''' Removes one leading backslash and ensures one trailing backslash, for example
    ''' "\Software\App" becomes "Software\App\". If an exception occurs, the input is returned
    ''' unchanged.
    ''' </summary>
    Private Function Set_SubKey(ByVal SubKey As String) As String
        Set_SubKey = SubKey
        Try

            If SubKey.StartsWith("\") Then SubKey = SubKey.Substring(1)
            If Not (SubKey.EndsWith("\")) Then SubKey += "\"
            Set_SubKey = SubKey

        Catch ex As Exception
        End Try

    End Function

End Class

Public Class Varios
    ''' <summary>
    ''' Produces the Asc codes of the characters joined by Separator with none after the last, for
    ''' example "AB" gives "65|66"; an empty input gives an empty string.
    ''' </summary>
    Public Function StringToAsc(ByVal StringToTransform As String, Optional ByVal Separator As String = "|") As String
        Dim i As Integer
        StringToAsc = ""
        Try
            ' A blank or whitespace-only separator falls back to "|"; the same rule in AscToString
            ' keeps the two methods consistent.
            If Separator.Trim() = "" Then Separator = "|"
            For i = 0 To StringToTransform.Length - 1
                If i = StringToTransform.Length - 1 Then
                    StringToAsc = StringToAsc & Asc(StringToTransform.Substring(i, 1))
                Else
                    StringToAsc = StringToAsc & Asc(StringToTransform.Substring(i, 1)) & Separator
                End If
            Next

        Catch ex As Exception
        End Try

    End Function
    ''' <summary>
    ''' Reverses StringToAsc: "65|66" gives "AB". If any piece is not a valid character code, Chr
    ''' throws and the whole input is returned unchanged; an empty input likewise comes back as an
    ''' empty string.
    ''' </summary>
    Public Function AscToString(ByVal StringToTransform As String, Optional ByVal Separator As String = "|") As String
        Dim i As Integer
        AscToString = ""
        Dim aList As String()
        Try
            If Separator.Trim() = "" Then Separator = "|"
            aList = StringToTransform.Split(Separator)
            For i = 0 To aList.Length - 1
                AscToString = AscToString & Chr(aList(i))
            Next

        Catch ex As Exception
            AscToString = StringToTransform
        End Try

    End Function
    ''' <summary>
    ''' Starts the process described by the argument; the returned Process is discarded and any
    ''' failure to start is ignored.
    ''' </summary>
    Public Sub ProcessStart(ByVal ProcessStartInfo As ProcessStartInfo)

        Try
            Process.Start(ProcessStartInfo)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Takes what File.DirectoryName returns for cFile and ensures it ends with a backslash,
    ''' without adding a leading one.
    ''' </summary>
    Public Function Get_ApplicationFullPath(ByVal cFile As String) As String

        Dim _
            f As Selnefen.JLib.File = New Selnefen.JLib.File()

        Get_ApplicationFullPath = f.DirectoryName(cFile)
        Get_ApplicationFullPath = Get_CorrectPath(Get_ApplicationFullPath, False, True)

        f = Nothing
    End Function
    ''' <summary>
    ''' Adds a leading and/or trailing backslash only when missing, for example "C:\Temp" with the
    ''' defaults gives "C:\Temp\" and "Temp" with both flags gives "\Temp\". An empty path is
    ''' returned as is.
    ''' </summary>
    Public Function Get_CorrectPath(ByVal cPath As String, Optional ByVal lAddInicialBackSlash As Boolean = False, Optional ByVal lAddFinalBackSlash As Boolean = True) As String

        On Error GoTo Sair

        Get_CorrectPath = cPath
        If cPath = "" Then Exit Function

        If lAddInicialBackSlash Then
            If Not cPath.Substring(0, 1) = "\" Then
                cPath = "\" & cPath
            End If
        End If

        If lAddFinalBackSlash Then
            If Not cPath.Substring(cPath.Length - 1, 1) = "\" Then
                cPath = cPath & "\"
            End If
        End If

        Get_CorrectPath = cPath

Sair:
    End Function
    ''' <summary>
    ''' Expects year, month and day in that order, for example "2007.08.08" gives 8 August 2007.
    ''' With fewer than three parts or non-numeric parts the error jumps to Sair, the result stays
    ''' False and dData is left untouched. DateSerial rolls excess values over, so a month of 13
    ''' becomes January of the next year.
    ''' </summary>
    Public Function Get_DataFromString(ByVal cData As String, ByRef dData As Date, Optional ByVal cSeparator As String = ".") As Boolean
        On Error GoTo Sair
        Dim _
            aData() As String
        Dim _
            dData1 As Date

        Get_DataFromString = False

        aData = Split(cData, cSeparator)

        dData1 = DateSerial(aData(0), aData(1), aData(2))
        dData = dData1

        Get_DataFromString = True
Sair:
    End Function
    ''' <summary>
    ''' Expects hours, minutes and seconds, for example "14:30:05" with ":" gives that time of day;
    ''' the same failure rules as Get_DataFromString apply, leaving dData unchanged.
    ''' </summary>
    Public Function Get_TimeFromString(ByVal cData As String, ByRef dData As Date, Optional ByVal cSeparator As String = ":") As Boolean
        On Error GoTo Sair
        Dim _
            aData() As String
        Dim _
            dData1 As Date

        Get_TimeFromString = False

        aData = Split(cData, cSeparator)

        dData1 = TimeSerial(aData(0), aData(1), aData(2))
        dData = dData1

        Get_TimeFromString = True
Sair:
    End Function

    'Returns something like : 8 de Agosto de 2007
    Public Function Get_DataDescriptionForDate(ByVal dDate As Date, Optional ByVal lIncludeDay As Boolean = True, Optional ByVal ReturnMonthShortName As Boolean = False) As String

        On Error GoTo Sair

        ' Leaving out the day gives, for 8 August 2007, "Agosto de 2007"; with
        ' ReturnMonthShortName the month becomes "Ago".
        If lIncludeDay Then
            Get_DataDescriptionForDate = DatePart("d", dDate) & " de " & MonthToString(DatePart("m", dDate), ReturnMonthShortName) & " de " & DatePart("yyyy", dDate)
        Else
            Get_DataDescriptionForDate = MonthToString(DatePart("m", dDate), ReturnMonthShortName) & " de " & DatePart("yyyy", dDate)
        End If

Sair:
    End Function
    ''' <summary>
    ''' Any month outside 1 to 12 returns an empty string.
    ''' </summary>
    Public Function MonthToString(ByVal theMonth As Byte, Optional ByVal ReturnMonthShortName As Boolean = False) As String
        MonthToString = ""
        If theMonth = 1 Then
            If ReturnMonthShortName Then MonthToString = "Jan" Else MonthToString = "Janeiro"
        ElseIf theMonth = 2 Then
            If ReturnMonthShortName Then MonthToString = "Fev" Else MonthToString = "Fevereiro"
        ElseIf theMonth = 3 Then
            If ReturnMonthShortName Then MonthToString = "Mar" Else MonthToString = "Março"
        ElseIf theMonth = 4 Then
            If ReturnMonthShortName Then MonthToString = "Abr" Else MonthToString = "Abril"
        ElseIf theMonth = 5 Then
            If ReturnMonthShortName Then MonthToString = "Mai" Else MonthToString = "Maio"
        ElseIf theMonth = 6 Then
            If ReturnMonthShortName Then MonthToString = "Jun" Else MonthToString = "Junho"
        ElseIf theMonth = 7 Then
            If ReturnMonthShortName Then MonthToString = "Jul" Else MonthToString = "Julho"
        ElseIf theMonth = 8 Then
            If ReturnMonthShortName Then MonthToString = "Ago" Else MonthToString = "Agosto"
        ElseIf theMonth = 9 Then
            If ReturnMonthShortName Then MonthToString = "Set" Else MonthToString = "Setembro"
        ElseIf theMonth = 10 Then
            If ReturnMonthShortName Then MonthToString = "Out" Else MonthToString = "Outubro"
        ElseIf theMonth = 11 Then
            If ReturnMonthShortName Then MonthToString = "Nov" Else MonthToString = "Novembro"
        ElseIf theMonth = 12 Then
            If ReturnMonthShortName Then MonthToString = "Dez" Else MonthToString = "Dezembro"
        End If
    End Function
    ''' <summary>
    ''' Numbering starts with Sunday as 1; any value outside 1 to 7 returns an empty string.
    ''' </summary>
    Public Function DayToString(ByVal nDay As Byte, Optional ByVal ReturnDayShortName As Boolean = False) As String
        DayToString = ""
        If nDay = 1 Then
            If ReturnDayShortName Then DayToString = "Dom" Else DayToString = "Domingo"
        ElseIf nDay = 2 Then
            If ReturnDayShortName Then DayToString = "2ª" Else DayToString = "Segunda-feira"
        ElseIf nDay = 3 Then
            If ReturnDayShortName Then DayToString = "3ª" Else DayToString = "Terça-feira"
        ElseIf nDay = 4 Then
            If ReturnDayShortName Then DayToString = "4ª" Else DayToString = "Quarta-feira"
        ElseIf nDay = 5 Then
            If ReturnDayShortName Then DayToString = "5ª" Else DayToString = "Quinta-feira"
        ElseIf nDay = 6 Then
            If ReturnDayShortName Then DayToString = "6ª" Else DayToString = "Sexta-feira"
        ElseIf nDay = 7 Then
            If ReturnDayShortName Then DayToString = "Sab" Else DayToString = "Sábado"
        End If
    End Function


End Class

Public Class Version


    ''' <summary>
    ''' Returns False only if something throws, in which case the text fields are set to the
    ''' unavailable messages. For major 1, minor 2 and build 345, Description is "1.2 Build 345";
    ''' FullDescription is filled only when the assembly file date was found, otherwise it stays
    ''' empty.
    ''' </summary>
    Public Function Get_Versao(ByVal Assembly As System.Reflection.AssemblyName, ByRef Version As Selnefen.JLib.Version.SelnefenVersao) As Boolean
        Dim bOK As Boolean = False


        Try

            ' Clearing first ensures no text from an earlier call survives into a partially filled
            ' result.
            Clear_Versao(Version)
            With Assembly
                Version.Description = .Version.Major & "." & .Version.Minor & " Build " & .Version.Build
                Version.MajorPart = .Version.Major
                Version.MinorPart = .Version.Minor
                Version.BuildPart = .Version.Build
                If Get_AssemblyVersionDate(.CodeBase, Version) Then
                    Version.FullDescription = Version.Description & " de " & Version.DataDescription
                End If
            End With


            bOK = True
        Catch ex As Exception
            Clear_Versao(Version, True)
        End Try

        Return bOK

    End Function
    Private Function Get_AssemblyVersionDate(ByVal Filename As String, ByRef Version As Selnefen.JLib.Version.SelnefenVersao) As Boolean

        Dim f As Selnefen.JLib.File

        Dim dDate As Date
        Dim bOK As Boolean = False


        Try


            f = New Selnefen.JLib.File

            Filename = Filename.Replace("file:///", "")
            Filename = Filename.Replace("file:///", "")
            Filename = Filename.Replace("file:///", "")

            Filename = Filename.Replace("file:\\\", "")
            Filename = Filename.Replace("file:\\", "")
            Filename = Filename.Replace("file:\\", "")

            If f.FileExist(Filename) Then

                dDate = f.FileDateTime(Filename)

                Version.Data = dDate.Date
                ' Building a Date from the time-of-day ticks keeps only the time, placed on the
                ' first day of year 1.
                Version.Time = New Date(dDate.TimeOfDay.Ticks)

                ' Gives text such as "2007.08.08-14:30:05", which Get_Versao appends after " de ".
                Version.DataDescription = Format(dDate, "yyyy.MM.dd") & "-" & Format(dDate, "HH:mm:ss")
                bOK = True

            End If

        Catch ex As Exception
        End Try

        Return bOK

    End Function

    ''' <summary>
    ''' Data and Time are not reset here, so they keep whatever values the structure already held.
    ''' </summary>
    Private Sub Clear_Versao(ByRef Version As Selnefen.JLib.Version.SelnefenVersao, Optional ByVal lIncludeVersaoNaoEstaDisponivel As Boolean = False)
        On Error Resume Next

        If lIncludeVersaoNaoEstaDisponivel Then
            Version.Description = "Versão não está disponível"
            Version.DataDescription = "Data da versão não está disponível"
            Version.FullDescription = "Versão não está disponível"
        Else
            Version.Description = ""
            Version.DataDescription = ""
            Version.FullDescription = ""
        End If

        Version.MajorPart = ""
        Version.MinorPart = ""
        Version.BuildPart = ""


    End Sub

    ''' <summary>
    ''' The version parts are stored as strings; Option Strict Off lets Get_Versao assign the
    ''' integer parts of the version to them directly.
    ''' </summary>
    Public Structure SelnefenVersao
        Dim MajorPart As String
        Dim MinorPart As String
        Dim BuildPart As String
        Dim Data As Date
        Dim Time As Date
        Dim Description As String
        Dim DataDescription As String
        Dim FullDescription As String
    End Structure

End Class

Friend Module Geral1

    ''' <summary>
    ''' Same behavior as Varios.Get_CorrectPath, available inside this assembly without creating an
    ''' instance.
    ''' </summary>
    Public Function Get_CorrectPath(ByVal cPath As String, Optional ByVal lAddInicialBackSlash As Boolean = False, Optional ByVal lAddFinalBackSlash As Boolean = True) As String

        On Error GoTo Sair

        Get_CorrectPath = cPath
        If cPath = "" Then Exit Function

        If lAddInicialBackSlash Then
            If Not cPath.Substring(0, 1) = "\" Then
                cPath = "\" & cPath
            End If
        End If

        If lAddFinalBackSlash Then
            If Not cPath.Substring(cPath.Length - 1, 1) = "\" Then
                cPath = cPath & "\"
            End If
        End If

        Get_CorrectPath = cPath

Sair:
    End Function

End Module
