''' <summary>
''' Note ------------------------------------------------------------- <br/>
''' Add Reference: System.Net                                         <br/>
''' Instanciar Classe
''' Util.GenericLib.General			lib As	New Util.GenericLib.General
''' ----------------------------------------------------------------- <br/>
''' </summary>
Public Class General
    Public Function Is_64Bit() As Boolean
        Dim retBol As Boolean = False
        Try
            ' IntPtr.Size is 8 in a 64-bit process, so this reports the bitness of the running
            ' process, not of the OS.
            retBol = (IntPtr.Size = 8)
        Catch ex As Exception
            ' Each getter here shows any exception in a message box and then returns its default
            ' value.
            MsgBox(ex.ToString(), MsgBoxStyle.Critical, "Atenção")
        End Try
        Return retBol
    End Function

    '#Region "INFO PC"
    Public Function Get_IPAddress() As String
        Dim retStr As String = ""
        Try
            Dim strHostName As String = System.Net.Dns.GetHostName()
            ' AddressList(0) is whatever address resolution lists first for this host, which may
            ' be IPv6 or IPv4. An empty list throws, and after the message box the result is "".
            Dim ipaddress As String = System.Net.Dns.GetHostEntry(strHostName).AddressList(0).ToString()
            retStr = ipaddress
        Catch ex As Exception
            MsgBox(ex.ToString(), MsgBoxStyle.Critical, "Atenção")
        End Try
        Return retStr
    End Function

    Public Function Get_ComputerName() As String
        Dim retStr As String = ""
        Try
            Dim strHostName As String = System.Net.Dns.GetHostName()
            retStr = strHostName
        Catch ex As Exception
            MsgBox(ex.ToString(), MsgBoxStyle.Critical, "Atenção")
        End Try
        Return retStr
    End Function

    Public Function Get_UserName() As String
        Dim retStr As String = ""
        Try
            retStr = Environment.UserName
        Catch ex As Exception
            MsgBox(ex.ToString(), MsgBoxStyle.Critical, "Atenção")
        End Try
        Return retStr
    End Function

    Public Function Get_UserDomainName() As String
        Dim retStr As String = ""
        Try
            retStr = Environment.UserDomainName
        Catch ex As Exception
            MsgBox(ex.ToString(), MsgBoxStyle.Critical, "Atenção")
        End Try
        Return retStr
    End Function

    '#End Region

    '#Region "Arrays"
    Public Function Get_ArrayUbound(ByRef a As Object) As Integer
        Dim RetInt As Integer = -1
        On Error Resume Next
        ' LBound is only a probe. If a is Nothing or not an array, both calls fail under On Error
        ' Resume Next and -1 remains. For an empty array UBound itself returns -1, and for three
        ' elements it returns 2.
        RetInt = LBound(a)
        RetInt = UBound(a)
        Return RetInt
    End Function

    Public Function Get_ArrayLenght(ByRef a As Object) As Integer
        Dim retlen As Integer = 0
        On Error Resume Next
        If a Is Nothing = False Then
            ' Length is late-bound, so Nothing gives 0, and an object with no Length also leaves 0
            ' because of On Error Resume Next.
            retlen = a.Length()
        End If
        Return retlen
    End Function
    '#End Region


    'Gera um double a partir de uma string
    Public Shared Function Get_Double(ByVal doublestring As String) As Double

        Dim valor As Double
        Dim s As String

        s = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        ' Both '.' and ',' become the current decimal separator, so "3.5" and "3,5" each give 3.5.
        ' A value with a thousands mark such as "1.234,5" ends up with two separators and fails.
        ' TryParse then leaves valor at 0.
        Double.TryParse(Replace(Replace(doublestring, ".", s), ",", s), valor)
        Return valor

    End Function

    'Gera um double nullable a partir de uma string
    Public Shared Function Get_DoubleNullable(ByVal doublestring As String) As Double?

        Dim valor As Double
        Dim s As String

        s = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        ' Same conversion as Get_Double, but a failed parse returns Nothing, so blank or invalid
        ' text can be told apart from a real zero.
        If Double.TryParse(Replace(Replace(doublestring, ".", s), ",", s), valor) Then
            Return valor
        Else
            Return Nothing
        End If

    End Function

    Public Function Get_StrDouble(ByVal strDouble As String) As Double
        Dim f As String
        Dim RetDbl As Double = 0
        Try
            f = Trim(strDouble)
            If f = "" Then f = "0"
            f = Replace(f, ",", ".")
            ' Parsing with the invariant culture makes "1,5" give 1.5 on any machine. Text that
            ' still fails to parse returns 0.
            RetDbl = Double.Parse(f, System.Globalization.CultureInfo.InvariantCulture)
        Catch ex As Exception
        End Try
        Return RetDbl
    End Function


    '#Region "MONETARIAS - CONVERSORES"

    Public Function get_Str2StrFormatedCurrency(ByVal strValue As String, ByVal DecimalPlaces As Integer) As String
        If Trim(strValue) = "" Then strValue = "0"
        Dim f As String, c As Integer, strFinal As String = "", valstr As String
        Try
            f = strValue
            For c = 1 To f.Length
                ' Keeps digit characters only and drops signs, separators and letters, so "-12,34"
                ' becomes "1234".
                If IsNumeric(Mid(f, c, 1)) Then
                    strFinal = strFinal & Mid(f, c, 1)
                End If
                System.Windows.Forms.Application.DoEvents()
            Next
            If IsNumeric(strFinal) Then
                valstr = "#0."
                ' The last two digits are always taken as cents, whatever DecimalPlaces is: "1234"
                ' / 100 = 12.34, formatted with DecimalPlaces decimals and the current culture's
                ' separator. Input with no digits returns "". Blank input was turned into "0"
                ' above.
                strFinal = Format(Val(strFinal) / 100, valstr & New String("0"c, DecimalPlaces))
            End If
        Catch ex As Exception

        End Try
        Return strFinal
    End Function

    Public Function Get_Str2StrValueDotSeparator(ByVal strValue As String) As String
        Dim f As String, retStr As String = CStr(0)
        Try
            f = Trim(strValue)
            If f = "" Then f = "0"
            ' Only commas change, with no numeric check: " 2,5 " becomes "2.5", and "abc" passes
            ' through unchanged.
            f = Replace(f, ",", ".")
            retStr = f
        Catch ex As Exception

        End Try
        Return retStr
    End Function


    'Read file -> Format -> Upper chave; Value param
    'FileLoadFormat\ExampleData.PARAM
    '&WHERE_SQL=Autoper
    '**********
    Public Function Get_FileInfoDictionaryFormat(ByVal PathFile As String, ByVal Sep As String) As Dictionary(Of String, String)
        Dim chavestr As String, valstr As String, dadosstr As String
        Dim retValDict As New Dictionary(Of String, String)
        Dim FileLines() As String
        Dim retDic As Dictionary(Of String, String)
        Dim SPosC As Integer

        ' The function returns Nothing when the file does not exist or reading fails.
        retDic = Nothing
        Try
            If System.IO.File.Exists(PathFile) Then
                ' Lines are decoded as Windows code page 1252 whatever the file's actual encoding.
                FileLines = System.IO.File.ReadAllLines(PathFile, System.Text.Encoding.GetEncoding(1252))
                For I As Integer = 0 To FileLines.Length - 1 Step 1
                    If FileLines(I).Length > 0 Then
                        dadosstr = CType(FileLines(I), String)
                        chavestr = ""
                        ' Splits at the first occurrence of Sep using text comparison, so letters
                        ' in Sep match regardless of case. Lines without Sep are skipped.
                        SPosC = InStr(dadosstr, Sep, CompareMethod.Text)
                        If SPosC > 0 Then
                            ' For "&WHERE_SQL=Autoper" with Sep "=", the key is "&WHERE_SQL"
                            ' (trimmed and uppercased) and the value is "Autoper" (trimmed, case
                            ' kept).
                            chavestr = UCase(Trim(Mid(dadosstr, 1, SPosC - 1)))
                            valstr = Trim(Mid(dadosstr, SPosC + 1))
                            ' A repeated key makes Add throw, and the catch then returns Nothing
                            ' for the whole file, not a partial dictionary.
                            retValDict.Add(chavestr, valstr)
                        End If
                    End If
                    System.Windows.Forms.Application.DoEvents()
                Next
                retDic = retValDict
            End If
        Catch ex As Exception
        End Try
        Return retDic
    End Function

    '#End Region

End Class
