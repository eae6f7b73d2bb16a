' Formats values as text and writes them to disk: one function turns a yyyyMMddHHmmss number into
' a date-time string, another renders a Double as text with an optional separator swap, and two
' create folders or write text to a file. MakeDirectory builds a path one level at a time, while
' WriteFile creates its target folder itself before writing. Both return False instead of raising
' when an exception occurs.
Imports System.IO

Public Module M_Generic
    Public Function DataHora2DateTimeStr(ByVal theDATAHORA As Double, Optional ByVal theDateSep As String = "-", Optional ByVal theSepBetweenDateAndTime As String = " ") As String
        On Error GoTo Err_Datahora2DateStr

        '   20041209144659
        '   012345678901234
        Dim WRK_DataHoraStr As String = ""
        Dim WRK_StrValue As String = ""

        ' Str puts a leading space before a positive number, so Trim is needed before the
        ' fixed-position Substring calls below.
        WRK_StrValue = Trim(Str(theDATAHORA))

        ' Positions 0-3, 4-5, 6-7, 8-9, 10-11 and 12-13 hold year, month, day, hour, minute and
        ' second, so digits YYYYMMDDhhmmss become "YYYY-MM-DD hh:mm:ss" with the default
        ' separators.
        WRK_DataHoraStr = Trim(Format(Val(WRK_StrValue.Substring(0, 4)), "0000")) & theDateSep & _
                          Trim(Format(Val(WRK_StrValue.Substring(4, 2)), "0#") & theDateSep & _
                               Trim(Format(Val(WRK_StrValue.Substring(6, 2)), "0#"))) & theSepBetweenDateAndTime & _
                          Trim(Format(Val(WRK_StrValue.Substring(8, 2)), "00")) & ":" & _
                          Trim(Format(Val(WRK_StrValue.Substring(10, 2)), "00")) & ":" & _
                          Trim(Format(Val(WRK_StrValue.Substring(12, 2)), "00"))

        DataHora2DateTimeStr = WRK_DataHoraStr

Exit_Datahora2DateStr:
        Exit Function
Err_Datahora2DateStr:
        ' A value with fewer than 14 digits makes Substring throw and execution lands here, so the
        ' function returns Nothing.
        Resume Exit_Datahora2DateStr
    End Function
    Public Function CDbl2Str(ByVal theValue As Double, Optional ByVal theDecimalSep As String = ",", Optional ByVal theDecimalReplaceTo As String = ".", Optional ByVal replaceDecimalSep As Boolean = False) As String
        Dim WRK_STR As String
        WRK_STR = Trim(Str(theValue))
        If replaceDecimalSep = True Then
            WRK_STR = Replace(WRK_STR, theDecimalSep, theDecimalReplaceTo, 1, -1, CompareMethod.Text)
        End If
        CDbl2Str = WRK_STR
    End Function
    Public Function MakeDirectory(ByVal strDirectory) As Boolean
        'Cria uma directoria por níveis.
        Dim strAux_DirAccumulated As String
        Dim strAux_DirDrive As String

        Try

        MakeDirectory = False
        strAux_DirAccumulated = ""
        ' The first two characters are treated as the drive, so the path is expected in "X:\..."
        ' form.
        strAux_DirDrive = Left(strDirectory, 2)
        strDirectory = Mid(strDirectory, 3)

        ' Each pass appends the next "\name" segment and creates it if missing; for "C:\a\b\" it
        ' creates C:\a, then C:\a\b. A last segment without a trailing backslash is never created.
        Do While InStr(2, strDirectory, "\") > 1
            strAux_DirAccumulated = strAux_DirAccumulated & Left(strDirectory, InStr(2, strDirectory, "\") - 1)
            strDirectory = Mid(strDirectory, InStr(2, strDirectory, "\"))
                If Dir(strAux_DirDrive & strAux_DirAccumulated, FileAttribute.ReadOnly Or FileAttribute.Hidden Or FileAttribute.System Or FileAttribute.Directory) = "" Then
                    MkDir(strAux_DirDrive & strAux_DirAccumulated)
                End If
        Loop

            MakeDirectory = True
        Catch ex As Exception
            MakeDirectory = False
        End Try


    End Function
    Public Function WriteFile(ByVal PathFile As String, ByVal StrToWrite As String, Optional ByVal OverWriteFile As Boolean = False) As Boolean
        Dim SW As StreamWriter
        Dim ArgV_FileHandle As Short

        Try

            WriteFile = False

            'verificar se a directoria final existe
            If Not Directory.Exists(Path.GetDirectoryName(PathFile)) Then
                Directory.CreateDirectory(Path.GetDirectoryName(PathFile))
            End If
            ArgV_FileHandle = FreeFile()

            ' False replaces any existing content of the file; True appends to it.
            If OverWriteFile = False Then
                System.IO.File.WriteAllText(PathFile, StrToWrite)
            Else
                System.IO.File.AppendAllText(PathFile, StrToWrite)
            End If
            WriteFile = True
        Catch ex As Exception
            WriteFile = False
        End Try

    End Function

End Module
