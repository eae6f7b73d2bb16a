''' <summary>
''' Converts numbers and strings between formats, pulls parts out of postal-code text, and wraps
''' folder creation, file writing, copying and deleting so that failures come back as "", 0 or False
''' instead of exceptions. Several routines report failures to M_Log.ProcessError. MakeDirectory and
''' WriteFile fail silently, and M_Log writes its own log through WriteFile. WriteFile relies on
''' MakeDirectory to create every folder of a file path before it opens the file.
''' </summary>
Public Module M_Generic
    Public Function DataHora2DateTimeStr(ByVal theDATAHORA As Double, Optional ByVal theDateSep As String = "-", Optional ByVal theSepBetweenDateAndTime As String = " ") As String
        ' Any error jumps to L1 and resumes at L0, so the function returns the "" set below. One
        ' such error is Substring throwing on text shorter than 14 characters.
        On Error GoTo L1:
        DataHora2DateTimeStr = ""
        Dim tmpTHEDATAHORA_STR As String
        tmpTHEDATAHORA_STR = Trim(Str(theDATAHORA))
        ' Digits 1-4, 5-6, 7-8, 9-10, 11-12 and 13-14 are each zero-padded. A 14-digit
        ' yyyyMMddHHmmss value becomes yyyy-MM-dd HH:mm:ss with the default separators.
        DataHora2DateTimeStr = _
        Trim(Format(Val(tmpTHEDATAHORA_STR.Substring(0, 4)), "0000")) & theDateSep & _
        Trim(Format(Val(tmpTHEDATAHORA_STR.Substring(4, 2)), "0#") & theDateSep & _
        Trim(Format(Val(tmpTHEDATAHORA_STR.Substring(6, 2)), "0#"))) & theSepBetweenDateAndTime & _
        Trim(Format(Val(tmpTHEDATAHORA_STR.Substring(8, 2)), "00")) & ":" & _
        Trim(Format(Val(tmpTHEDATAHORA_STR.Substring(10, 2)), "00")) & ":" & _
        Trim(Format(Val(tmpTHEDATAHORA_STR.Substring(12, 2)), "00"))
L0:
        Exit Function
L1:
        Resume L0
    End Function
    Public Function Get_DblFromStr(ByVal str As String) As Double
        Try
            Get_DblFromStr = 0.0#
            ' Input that is not numeric, including "", leaves the result at 0.
            If IsNumeric(str) = True Then
                Dim tmpString As String
                Dim Dec_Separator As String
                Dim CNT As Long

                ' 0.1 is formatted in the current culture and its first non-digit character is
                ' taken as the separator. For example, "0,1" yields ",".
                tmpString = CStr(0.1)
                Dec_Separator = ","
                For CNT = 1 To Len(tmpString)
                    If IsNumeric(Mid(tmpString, CNT, 1)) = False Then
                        Dec_Separator = Mid(tmpString, CNT, 1)
                        Exit For
                    End If
                Next
                Dim Dec_Separator2 As String
                Dec_Separator2 = "."
                ' The first non-digit other than a minus sign in the input is taken as its separator
                ' and swapped for the culture's, so "12.5" also converts to 12.5 under a comma
                ' culture. Inputs are expected to hold digits and at most one separator.
                For CNT = 1 To Len(str)
                    If IsNumeric(Mid(str, CNT, 1)) = False And Mid(str, CNT, 1) <> "-" Then
                        Dec_Separator2 = Mid(str, CNT, 1)
                        Exit For
                    End If
                Next
                ' Replace swaps every occurrence of the input's separator before CDbl parses in
                ' the current culture. If the conversion fails, the error is logged and the result
                ' stays 0.
                Get_DblFromStr = CDbl(Replace(str, Dec_Separator2, Dec_Separator))
            End If
        Catch ex As Exception
            M_Log.ProcessError("Get_DblFromStr", ex.ToString())
        End Try
    End Function

    Public Function CDbl2Str(ByVal theValue As Double, Optional ByVal theDecimalSep As String = ",", Optional ByVal theDecimalReplaceTo As String = ".", Optional ByVal replaceDecimalSep As Boolean = False) As String
        ' Str always writes a period as the separator and adds a leading space to non-negative
        ' values, which Trim removes.
        CDbl2Str = Trim(Str(theValue))
        If replaceDecimalSep = True Then
            ' The replacement covers all occurrences and compares case-insensitively.
            CDbl2Str = Replace(CDbl2Str, theDecimalSep, theDecimalReplaceTo, 1, -1, vbTextCompare)
        End If
    End Function
    ''' <summary>
    ''' Creates each missing folder on a path. The first two characters are the drive, and only
    ''' segments followed by a backslash count as folders. For "C:\a\b\f.txt", C:\a and C:\a\b are
    ''' created, and the loop stops at "\f.txt", so a folder-only path must end in a backslash.
    ''' </summary>
    Public Function MakeDirectory(ByVal strDirectory) As Boolean
        Try
            MakeDirectory = False
            Dim mFolderName As String
            Dim mDrive As String
            mFolderName = ""
            mDrive = Left(strDirectory, 2)
            strDirectory = Mid(strDirectory, 3)
            While InStr(2, strDirectory, "\") > 1
                mFolderName = mFolderName & Left(strDirectory, InStr(2, strDirectory, "\") - 1)
                strDirectory = Mid(strDirectory, InStr(2, strDirectory, "\"))
                ' Dir returns "" when nothing with these attributes exists at the path.
                If Dir(mDrive & mFolderName, FileAttribute.ReadOnly Or FileAttribute.Hidden Or FileAttribute.System Or FileAttribute.Directory) = "" Then
                    MkDir(mDrive & mFolderName)
                End If
            End While
            MakeDirectory = True
        Catch ex As Exception
            MakeDirectory = False
        End Try
    End Function
    ''' <summary>
    ''' Writes the text plus a line break, appending by default or truncating when OverWriteFile is
    ''' True. On any error it returns False without logging.
    ''' </summary>
    Function WriteFile(ByVal PathFile As String, ByVal StrToWrite As String, Optional ByVal OverWriteFile As Boolean = False) As Boolean
        Try
            Dim FicheiroNumero As Short
            WriteFile = False
            ' The result here is not checked, so a folder failure surfaces through FileOpen
            ' instead.
            MakeDirectory(PathFile)
            FicheiroNumero = FreeFile()
            If OverWriteFile = False Then
                FileOpen(FicheiroNumero, PathFile, OpenMode.Append, OpenAccess.Default, OpenShare.Shared) ' Abre Ficheiro Para "Append"
            Else
                FileOpen(FicheiroNumero, PathFile, OpenMode.Output, OpenAccess.Default, OpenShare.Shared) ' Abre Ficheiro Para "Output"
            End If
            PrintLine(FicheiroNumero, StrToWrite) 'Escreve linha
            FileClose(FicheiroNumero) 'Fecha ficheiro
            WriteFile = True
        Catch ex As Exception
            WriteFile = False
        End Try
    End Function
    ''' <summary>
    ''' Part 1 is the first run of digits padded to four digits. Part 2 is the second run padded to
    ''' three. Part 3 is the text from the first character that is not a digit, space or hyphen.
    ''' Empty input or a Part outside 1-3 returns "".
    ''' </summary>
    Public Function Get_CPostalPart(ByVal CpostalDes As String, ByVal Part As Integer) As String
        Get_CPostalPart = ""
        Try
            If CpostalDes <> "" And Part >= 1 And Part <= 3 Then
                Dim CNT As Integer
                Dim Num As Integer
                Dim Num_Str As String
                CNT = 0
                Num_Str = ""
                Num = 0
                Select Case Part
                    Case 1
                        Num_Str = ""
                        For CNT = 1 To Len(CpostalDes)
                            If IsNumeric(Mid(CpostalDes, CNT, 1)) = True Then
                                Num_Str = Num_Str & Mid(CpostalDes, CNT, 1)
                            Else
                                Num = Num + 1
                                If Num_Str <> "" Then
                                    Exit For
                                End If
                            End If
                        Next
                        Get_CPostalPart = Format(Val(Num_Str), "0000")
                    Case 2
                        Num_Str = ""
                        ' Tracing "1234-567 ABC": the hyphen raises Num to 1 and clears "1234",
                        ' then "567" is collected. The space raises Num to 2 and exits with "567".
                        For CNT = 1 To Len(CpostalDes)
                            If IsNumeric(Mid(CpostalDes, CNT, 1)) = True Then
                                Num_Str = Num_Str & Mid(CpostalDes, CNT, 1)
                            Else
                                If Num_Str <> "" Then Num = Num + 1
                                If Num > 1 And Num_Str <> "" Then
                                    Exit For
                                End If
                                Num_Str = ""
                            End If
                        Next
                        ' Num stays 0 when the text ends inside the first run, as in "1234". The
                        ' run is then discarded and the result is "000".
                        If Num = 0 Then Num_Str = ""
                        Get_CPostalPart = Format(Val(Num_Str), "000")
                    Case 3
                        Num_Str = ""
                        For CNT = 1 To Len(CpostalDes)
                            If Mid(CpostalDes, CNT, 1) <> " " And Mid(CpostalDes, CNT, 1) <> "-" And IsNumeric(Mid(CpostalDes, CNT, 1)) = False Then
                                ' For "1234-567 ABC" this returns "ABC". Text made only of digits,
                                ' spaces and hyphens returns "".
                                Get_CPostalPart = Trim(Mid(CpostalDes, CNT))
                                Exit For
                            End If
                        Next
                End Select
            End If
        Catch ex As Exception
            M_Log.ProcessError("Get_CPostalPart", ex.ToString())
        End Try
    End Function
    Public Function Go_CopyFile(ByVal OrigemPathFile As String, ByVal DestinoPathFile As String, ByVal Overwrite As Boolean) As Boolean
        Try
            Go_CopyFile = False
            ' A missing source, or an existing destination when Overwrite is False, throws. The
            ' error is logged and the result stays False.
            System.IO.File.Copy(OrigemPathFile, DestinoPathFile, Overwrite)
            Go_CopyFile = True
        Catch ex As Exception
            M_Log.ProcessError("Go_CopyFile", ex.ToString())
        End Try
    End Function
    Public Function Go_CopyFile2(ByVal OrigemPathFile As String, ByVal DestinoPathFile As String, ByVal Overwrite As Boolean) As String
        Try
            Go_CopyFile2 = ""
            System.IO.File.Copy(OrigemPathFile, DestinoPathFile, Overwrite)
            ' The result is the destination path on success and "" on failure.
            Go_CopyFile2 = DestinoPathFile
        Catch ex As Exception
            M_Log.ProcessError("Go_CopyFile", ex.ToString())
        End Try
    End Function
    Public Function Go_DeleteFile(ByVal FilePathName As String) As Boolean
        Try
            Go_DeleteFile = False
            ' File.Delete does not throw for an absent file, so a missing file still returns True.
            System.IO.File.Delete(FilePathName)
            Go_DeleteFile = True
        Catch ex As Exception
            M_Log.ProcessError("Go_DeleteFile", ex.ToString())
        End Try
    End Function

End Module
