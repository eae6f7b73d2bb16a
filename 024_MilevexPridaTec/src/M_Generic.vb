' Shared helper routines that clean tax identifiers, turn packed numeric timestamps and date
' strings into year-month-day text, build document references from FACTURACAO rows, split postal
' code text, and create folders or write text files. The three database lookups each open their
' own connection through cSQL with PP settings, read at most the first row, and close the
' connection before returning. They reuse GetTIPOFromDoc and FormatStrDate to format what they
' read. Option Compare Text makes string comparisons here case-insensitive, so Select Case and
' equality tests ignore letter case.
Option Compare Text
Public Module M_Generic
    ''' <summary>
    ''' Removes spaces, dots, dashes and both kinds of slash, so "PT 123.456-789" becomes
    ''' "PT123456789". Any exception is swallowed and whatever was built so far is returned.
    ''' </summary>
    Public Function GetNIF(ByVal xstr As String) As String
        GetNIF = xstr
        Try
            GetNIF = Replace(GetNIF, " ", "")
            GetNIF = Replace(GetNIF, ".", "")
            GetNIF = Replace(GetNIF, "-", "")
            GetNIF = Replace(GetNIF, "/", "")
            GetNIF = Replace(GetNIF, "\", "")

            GetNIF = Trim(GetNIF)
        Catch EXT As Exception
        End Try
    End Function
    ''' <summary>
    ''' Expects a 14-digit value in yyyyMMddHHmmss order. Str adds a leading space for non-negative
    ''' numbers, which Trim removes. Fixed offsets 0, 4, 6, 8, 10 and 12 then pick the parts, so
    ''' with the default separators yyyyMMddHHmmss becomes yyyy-MM-dd HH:mm:ss. A shorter string
    ''' makes Substring throw, and the error handler then returns Nothing.
    ''' </summary>
    Public Function DataHora2DateTimeStr(ByVal theDATAHORA As Double, Optional ByVal theDateSep As String = "-", Optional ByVal theSepBetweenDateAndTime As String = " ") As String
        On Error GoTo err_

        Dim theDate As String = ""
        Dim theDatahora_Str As String = Trim(Str(theDATAHORA))

        DataHora2DateTimeStr = Trim(Format(Val(theDatahora_Str.Substring(0, 4)), "0000")) & _
        theDateSep & Trim(Format(Val(theDatahora_Str.Substring(4, 2)), "0#") & theDateSep & Trim(Format(Val(theDatahora_Str.Substring(6, 2)), "0#"))) & _
        theSepBetweenDateAndTime & Trim(Format(Val(theDatahora_Str.Substring(8, 2)), "00")) & _
                ":" & Trim(Format(Val(theDatahora_Str.Substring(10, 2)), "00")) & _
                ":" & Trim(Format(Val(theDatahora_Str.Substring(12, 2)), "00"))
        Exit Function
exit_:
        Exit Function
err_:
        Resume exit_
    End Function
    ''' <summary>
    ''' Maps one-letter document codes to two-letter types: F to FT, D to ND, C to NC, R to VD and N
    ''' to PF. Any other code is returned unchanged. Under Option Compare Text a lowercase "f" also
    ''' matches.
    ''' </summary>
    Public Function GetTIPOFromDoc(ByVal theJGTipo As String) As String
        Dim jgTipo As String = ""
        Select Case theJGTipo
            Case "F"
                'Faturas
                jgTipo = "FT"
            Case "D"
                'notas de debito
                jgTipo = "ND"
            Case "C"
                'nota de credito
                jgTipo = "NC"
            Case "R"
                'vendas a dinheiro
                jgTipo = "VD"
            Case "N"
                'Faturas Pró-forma
                jgTipo = "PF"
            Case Else
                jgTipo = theJGTipo
        End Select
        GetTIPOFromDoc = jgTipo
    End Function
    ''' <summary>
    ''' Without a type, the id is matched against ID_FACTURACAO; with a type, it is matched against
    ''' ID_DOCFACTURACAO together with TIPO. A row with TIPO F, SERIE A and NRDOC 12 yields "FT
    ''' A/12". No row, or a nonzero ErrorNumber, yields an empty string.
    ''' </summary>
    Public Function SAFT_Get_OrderNumber(ByVal theID_FACTURACAO As Long, Optional ByVal TheId_Tipo As String = "") As String
        Dim mySQL As New cSQL
        Dim myDR As SqlClient.SqlDataReader
        Dim strSQL As String = ""
        ' A zero id returns at once, before any connection is opened.
        If theID_FACTURACAO = 0 Then Return ""
        SAFT_Get_OrderNumber = ""
        mySQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
        If TheId_Tipo = "" Then
            strSQL = "SELECT NRDOC, TIPO, DATA, SERIE FROM FACTURACAO WHERE ID_FACTURACAO=" & theID_FACTURACAO
        Else
            ' Single quotes in the type are doubled so the value stays inside the SQL string
            ' literal.
            strSQL = "SELECT NRDOC, TIPO, DATA, SERIE FROM FACTURACAO WHERE ID_DOCFACTURACAO=" & theID_FACTURACAO & " AND TIPO='" & Replace(TheId_Tipo, "'", "''") & "'"
        End If
        myDR = mySQL.JExecuteSQL(strSQL, True, False)
        If mySQL.ErrorNumber = 0 Then
            If myDR.HasRows Then
                myDR.Read()
                SAFT_Get_OrderNumber = Trim(GetTIPOFromDoc(myDR("TIPO")) & " " & Trim(myDR("SERIE")) & "/" & Trim(myDR("NRDOC")))
            End If
        End If
        ' The reader is ended and the connection closed whether or not the query reported an
        ' error.
        Call mySQL.JEndExecuteSQL(myDR)
        Call mySQL.SqlCloseConnection()
        mySQL = Nothing
    End Function
    ''' <summary>
    ''' Uses the same reference format as SAFT_Get_OrderNumber, but queries only when the id is
    ''' positive and a type is given. Otherwise it returns an empty string without touching the
    ''' database.
    ''' </summary>
    Public Function Get_SourceDocFromRef(ByVal ID_DOCFACTURACAO As Long, Optional ByVal TIPO As String = "") As String
        Dim mySQL As New cSQL
        Dim myDR As SqlClient.SqlDataReader
        Dim strSQL As String = ""
        Get_SourceDocFromRef = ""
        If ID_DOCFACTURACAO > 0 And TIPO <> "" Then
            mySQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            strSQL = "SELECT NRDOC, TIPO, SERIE FROM FACTURACAO WHERE ID_DOCFACTURACAO=" & ID_DOCFACTURACAO & " AND TIPO='" & Replace(TIPO, "'", "''") & "'"
            myDR = mySQL.JExecuteSQL(strSQL, True, False)
            If mySQL.ErrorNumber = 0 Then
                If myDR.HasRows Then
                    myDR.Read()
                    Get_SourceDocFromRef = Trim(GetTIPOFromDoc(myDR("TIPO")) & " " & Trim(myDR("SERIE")) & "/" & Trim(myDR("NRDOC")))
                End If
            End If
            Call mySQL.JEndExecuteSQL(myDR)
            Call mySQL.SqlCloseConnection()
            mySQL = Nothing
        End If
    End Function
    ''' <summary>
    ''' Finds the row by ID_FACTURACAO and returns its DATA field through FormatStrDate. A zero id,
    ''' no row or a query error gives an empty string.
    ''' </summary>
    Public Function SAFT_Get_OrderDate(ByVal theID_FACTURACAO As Long) As String
        Dim mySQL As New cSQL
        Dim myDR As SqlClient.SqlDataReader
        Dim strSQL As String = ""
        If theID_FACTURACAO = 0 Then Return ""
        SAFT_Get_OrderDate = ""
        mySQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
        strSQL = "SELECT NUMERO, TIPO, DATA FROM FACTURACAO WHERE ID_FACTURACAO=" & theID_FACTURACAO
        myDR = mySQL.JExecuteSQL(strSQL, True, False)
        If mySQL.ErrorNumber = 0 Then
            If myDR.HasRows Then
                myDR.Read()
                SAFT_Get_OrderDate = FormatStrDate(myDR("DATA"))
            End If
        End If
        Call mySQL.JEndExecuteSQL(myDR)
        Call mySQL.SqlCloseConnection()
        mySQL = Nothing
    End Function
    ''' <summary>
    ''' Str always writes a period as decimal separator and a leading space for non-negative values,
    ''' which Trim removes, so 1.5 gives "1.5". Replacement happens only when replaceDecimalSep is
    ''' True, swapping each theDecimalSep for theDecimalReplaceTo.
    ''' </summary>
    Public Function CDbl2Str(ByVal theValue As Double, Optional ByVal theDecimalSep As String = ",", Optional ByVal theDecimalReplaceTo As String = ".", Optional ByVal replaceDecimalSep As Boolean = False) As String
        Dim tmpStr As String = Trim(Str(theValue))
        If replaceDecimalSep Then
            Return Replace(tmpStr, theDecimalSep, theDecimalReplaceTo)
        End If
        Return tmpStr
    End Function
    ''' <summary>
    ''' Treats the first two characters as a drive prefix, then creates each missing folder along
    ''' the rest of the path one segment at a time. Only segments followed by a backslash are
    ''' created: "C:\A\B\" creates C:\A and then C:\A\B, while "C:\A\B" stops after C:\A. Any
    ''' exception returns False.
    ''' </summary>
    Public Function MakeDirectory(ByVal strDirectory) As Boolean
        Dim xFolder As String
        Dim tempDir, xd As String
        Try
            MakeDirectory = False

            xFolder = ""
            tempDir = Left(strDirectory, 2)
            strDirectory = Mid(strDirectory, 3)

            ' InStr from position 2 skips the segment's own leading backslash; when no further
            ' backslash remains it returns 0 and the loop ends.
            Do While (InStr(2, strDirectory, "\")) > 1
                xd = Left(strDirectory, InStr(2, strDirectory, "\") - 1)
                xFolder = xFolder + xd
                strDirectory = Mid(strDirectory, InStr(2, strDirectory, "\"))
                ' With the directory, hidden, system and read-only attributes, Dir$ returns an
                ' empty string only when nothing exists at that path, so existing folders are left
                ' alone.
                If (Dir$(tempDir + xFolder, vbReadOnly + vbHidden + vbSystem + vbDirectory)) = "" Then
                    MkDir(tempDir + xFolder)
                End If
            Loop
            MakeDirectory = True
        Catch EXT As Exception
            MakeDirectory = False
        End Try
    End Function
    ''' <summary>
    ''' Creates the target folder if needed, then either replaces or appends the text plus a CRLF,
    ''' so repeated appends give one entry per line. Returns False on any exception.
    ''' </summary>
    Public Function WriteFile(ByVal PathFile As String, ByVal StrToWrite As String, Optional OverWriteFile As Boolean = False) As Boolean
        Try
            WriteFile = False
            Dim PathDir As String = IO.Path.GetDirectoryName(PathFile)
            If Not IO.Directory.Exists(PathDir) Then
                IO.Directory.CreateDirectory(PathDir)
            End If
            If OverWriteFile Then
                IO.File.WriteAllText(PathFile, StrToWrite & vbCrLf)
            Else
                IO.File.AppendAllText(PathFile, StrToWrite & vbCrLf)
            End If
            WriteFile = True
        Catch EXT As Exception
            WriteFile = False
        End Try
    End Function
    ''' <summary>
    ''' Splits postal code text such as "1234-567 CITY". Part 1 is the first digit run padded to
    ''' four digits ("1234"). Part 2 is the digit run after the first separator padded to three
    ''' ("567"). Part 3 is the text from the first character that is not a digit, space or dash
    ''' ("CITY"). Empty input or a Part outside 1 to 3 returns an empty string, and exceptions are
    ''' logged.
    ''' </summary>
    Public Function Get_CPostalPart(ByVal CpostalDes As String, ByVal Part As Integer) As String
        Dim i As Long
        Dim xChr As Integer = 0
        Dim xStr As String

        Get_CPostalPart = ""
        Try
            If CpostalDes = "" Or Part < 1 Or Part > 3 Then Exit Try

            xStr = ""
            xChr = 0
            Select Case Part
                Case 1
                    xStr = ""
                    For i = 1 To Len(CpostalDes)
                        If IsNumeric(Mid(CpostalDes, i, 1)) Then
                            xStr = xStr & Mid(CpostalDes, i, 1)
                        Else
                            xChr = xChr + 1
                            ' The run stops only when the very first non-digit comes after digits.
                            ' If the text starts with a non-digit, later digits keep accumulating
                            ' across separators, so "A1234-567" gives "1234567".
                            If xChr = 1 And xStr <> "" Then Exit For
                        End If
                    Next
                    Get_CPostalPart = Format(Val(xStr), "0000")
                    Exit Try
                Case 2
                    xStr = ""
                    For i = 1 To Len(CpostalDes)
                        If IsNumeric(Mid(CpostalDes, i, 1)) Then
                            xStr = xStr & Mid(CpostalDes, i, 1)
                        Else
                            xChr = xChr + 1
                            ' The first non-digit only clears the collected digits. A later
                            ' non-digit ends the loop once digits follow it, so "1234-567 X" keeps
                            ' "567". With no later separator, digits run to the end of the text.
                            If xChr > 1 And xStr <> "" Then Exit For
                            xStr = ""
                        End If
                    Next
                    Get_CPostalPart = Format(Val(xStr), "000")
                    Exit Try
                Case 3
                    xStr = ""
                    For i = 1 To Len(CpostalDes)
                        If Mid(CpostalDes, i, 1) <> " " And Mid(CpostalDes, i, 1) <> "-" And Not IsNumeric(Mid(CpostalDes, i, 1)) Then
                            Get_CPostalPart = Trim(Mid(CpostalDes, i))
                            Exit For
                        End If
                    Next
                    Exit Try
                Case Else
                    Exit Try
            End Select
        Catch EXT As Exception
            WriteLog(EXT.ToString, Util.o.Log.clsMain.eLogtype.Report, False)
        End Try
    End Function
    ''' <summary>
    ''' If IsDate accepts the text under the current culture, it is returned as yyyy-mm-dd with
    ''' month and day zero-padded. Otherwise text whose sixth character is a slash, dash or dot is
    ''' read as dd?mm?yyyy and reordered to yyyy-mm-dd. Anything else is returned trimmed.
    ''' </summary>
    Public Function FormatStrDate(ByVal theDATE As String) As String
        theDATE = Trim(theDATE)
        If IsDate(theDATE) Then
            FormatStrDate = Trim(Year(theDATE)) & "-" & IIf(Month(theDATE) < 10, "0", "") & Trim(Month(theDATE)) & "-" & IIf(DateAndTime.Day(theDATE) < 10, "0", "") & Trim(DateAndTime.Day(theDATE))
        Else
            If Mid(theDATE, 6, 1) = "/" Or Mid(theDATE, 6, 1) = "-" Or Mid(theDATE, 6, 1) = "." Then
                FormatStrDate = Trim(Right(theDATE, 4)) & "-" & Mid(theDATE, 4, 2) & "-" & Left(theDATE, 2)
            Else
                FormatStrDate = Trim(theDATE)
            End If
        End If
    End Function
    Public Sub Go_JHLP(ByVal FILE2OPEN As String)
        On Error Resume Next
        ' PP.RemotePath must end with a backslash. If the local PDF is missing, the user is told so.
        ' Failures to start a viewer are ignored.
        If Dir$(PP.RemotePath & "JHLP\" & FILE2OPEN & ".PDF") <> "" Then
            System.Diagnostics.Process.Start(PP.RemotePath & "JHLP\" & FILE2OPEN & ".PDF")
        Else
            MsgBox("Ficheiro de ajuda não encontrado!" & vbNewLine & "«" & PP.RemotePath & "JHLP\" & FILE2OPEN & ".PDF»", MsgBoxStyle.Exclamation, "Atenção")
        End If

    End Sub
End Module
