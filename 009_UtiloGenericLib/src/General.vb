Imports System.Net
Imports System.Net.Sockets
Imports System.Windows.Forms

''' <summary>
''' Most instance helpers here never let an exception reach the caller. Some show it in a
''' message box titled "Atenção" and others swallow it, and both then return their starting
''' value.
''' </summary>
Public Class General

#Region "PC Determine 32/64 BIT"

    ''' <summary>
    ''' Determine if PC is 64BIT or 32BIT
    ''' </summary>
    ''' <returns>Boolean</returns>
    Public Function Is_64Bit() As Boolean

        Dim blnIs64Bit As Boolean = False

        Try

            ' IntPtr.Size is 8 only in a 64-bit process, so this reports the bitness of the
            ' running process. A 32-bit build on 64-bit Windows returns False.
            blnIs64Bit = (IntPtr.Size = 8)

        Catch ex As Exception
            MsgBox(ex.ToString(), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Atenção")
        End Try

        Return blnIs64Bit

    End Function

#End Region

#Region "Get_IPAddress - Funções para encontrar o IPAddress da máquina"


    ''' <summary>
    ''' Get_IPAddress - Retorna o primeiro IP da lista de IPs usados pela máquina.
    ''' </summary>
    ''' <returns>String com o primeiro IP da lista</returns>
    ''' <remarks></remarks>
    Public Function Get_IPAddress() As String

        Dim strLocalIP As String = ""

        Try

            ' AddressList(0) is whichever address the resolver lists first, which can be an
            ' IPv6 one. An empty list raises, shows the message box and returns "".
            strLocalIP = Dns.GetHostEntry(Dns.GetHostName()).AddressList(0).ToString()

        Catch ex As Exception
            MsgBox(ex.ToString(), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Atenção")
        End Try

        Return strLocalIP

    End Function

    ''' <summary>
    ''' Returns an IPV4 address from the list of IPs of the machine.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Get_IPv4Address() As String

        Dim myIP As String = String.Empty

        Try

            ' The loop has no exit, so the last IPv4 address in the list is returned, not the
            ' first. With none, or on any failure, String.Empty comes back without a message.
            For Each ip As IPAddress In Dns.GetHostEntry(Dns.GetHostName()).AddressList

                If ip.AddressFamily = AddressFamily.InterNetwork Then

                    myIP = ip.ToString()

                End If

            Next

        Catch ex As Exception

        End Try


        Return myIP

    End Function

#End Region

#Region "Get_HostName - Retorna o 'Nome' para o equipamento que está a executar este programa"

    ''' <summary>
    ''' Get_HostName - retorna o 'Nome' para o equipamento que está a 
    '''                 executar este programa
    ''' </summary>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public Function Get_HostName() As String

        Dim strHost As String = ""

        Try

            strHost = System.Net.Dns.GetHostName

        Catch ex As Exception
            MsgBox(ex.ToString(), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Atenção")
        End Try

        Return strHost

    End Function

#End Region

#Region "Get_UserName - Retorna o 'Nome' do Utilizador logado na máquina"

    ''' <summary>
    ''' Get_UserName - retorna o 'Nome' do Utilizador logado na máquina
    ''' </summary>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public Function Get_UserName() As String

        Dim strHost As String = ""

        Try

            strHost = System.Environment.UserName

        Catch ex As Exception
            MsgBox(ex.ToString(), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Atenção")
        End Try

        Return strHost

    End Function

#End Region

#Region "Get_UserDomainName - Retorna o 'DomainName' do Utilizador logado na máquina"

    ''' <summary>
    ''' Get_UserDomainName - retorna o 'DomainName' do Utilizador logado na máquina
    ''' </summary>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public Function Get_UserDomainName() As String

        Dim strHost As String = ""

        Try

            strHost = System.Environment.UserDomainName

        Catch ex As Exception
            MsgBox(ex.ToString(), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Atenção")
        End Try

        Return strHost

    End Function

#End Region

#Region "Get_ArrayUbound - Retorna a upperbound de um array genérico"

    ''' <summary>
    ''' Retorna um inteiro com o número do upperbound para um tipo de array
    ''' independentemente do seu tipo de origem
    ''' [0 o principio do indice]
    ''' </summary>
    ''' <param name="a">Array a validar</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Get_ArrayUbound(ByRef a As Object) As Integer

        'retornar -1 se o array estiver vazio
        Dim Ub As Integer = -1

        ' If a is Nothing or not an array, UBound raises and the error is skipped, leaving -1.
        ' A zero-length array also gives -1, so the two cases look the same.
        On Error Resume Next

        ' Only the first dimension is read, so a 3x5 array gives 2.
        Ub = UBound(a, 1)

        Return Ub

    End Function

    ''' <summary>
    ''' Retorna um inteiro com o número de elementos de um array independentemente
    ''' do seu tipo de origem
    ''' </summary>
    ''' <param name="a">Array a validar</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Get_ArrayLenght(ByRef a As Object) As Integer

        Dim Lt As Integer = 0

        On Error Resume Next

        If Not a Is Nothing Then
            ' Length is resolved at run time, so any object with a Length member works, arrays
            ' and strings included. One without it raises, the error is skipped and 0 is
            ' returned. For a multi-dimensional array this is the total element count.
            Lt = CInt(a.Length)
        End If

        Return Lt
    End Function

#End Region

#Region "Get_Double ::  Is_Numeric: Return Boolean | Get_Double: Return Double"

    ''' <summary>
    ''' Both '.' and ',' are mapped to the current culture's decimal separator before parsing,
    ''' so "3.5" and "3,5" both give 3.5 in any culture. Thousands separators cannot be used:
    ''' "1.234,5" ends up with two decimal separators, fails, and returns 0, the same as a real
    ''' zero.
    ''' </summary>
    Public Shared Function Get_Double(ByVal doublestring As String) As Double
        Dim ParseDot As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        Dim result As Double
        Double.TryParse(Replace(Replace(doublestring, ".", ParseDot), ",", ParseDot), result)
        Return result
    End Function

    ''' <summary>
    ''' This uses the same mapping as Get_Double, but a string that does not parse gives Nothing
    ''' instead of 0, so callers can tell a failure from zero.
    ''' </summary>
    Public Shared Function Get_DoubleNullable(ByVal doublestring As String) As Double?

        Dim ParseDot As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        Dim result As Double

        If Double.TryParse(Replace(Replace(doublestring, ".", ParseDot), ",", ParseDot), result) Then
            Return result
        Else
            Return Nothing
        End If

    End Function

#End Region

#Region "Util_Double_Str_Functions_Pack"

#Region "Get_StrDouble"

    ''' <summary>
    ''' Retorna o valor numérico correcto em função do local de actuação
    ''' </summary>
    ''' <param name="strDouble"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Get_StrDouble(ByVal strDouble As String) As Double

        Dim dblValue As Double = 0

        Try

            Dim strTemp As String
            strTemp = Trim(strDouble)
            ' Blank input is read as zero rather than raising.
            If strTemp = "" Then strTemp = "0"

            ' Only commas are changed. The value is then parsed with the invariant culture, so
            ' '.' is always the decimal mark. Any failure is swallowed and 0 returned.
            strTemp = Replace(strTemp, ",", ".")

            dblValue = Double.Parse(strTemp, System.Globalization.CultureInfo.InvariantCulture)


        Catch ex As Exception

        End Try

        Return dblValue

    End Function

#End Region

#Region "Get_Str2StrFormatedCurrency - Retorna o Double num formato de moeda 'fixo'"

    ''' <summary>
    ''' Get_Str2StrFormatedCurrency - Retorna o Double num formato de moeda 'fixo'
    ''' </summary>
    ''' <param name="strValue"></param>
    ''' <param name="DecimalPlaces"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' se o valor passado tiver mais do que o número de digitos da 'moeda'
    ''' então é 'normalizado', caso contrário é '0,00'
    '''
    ''' exemplo:
    '''
    ''' Get_Str2StrFormatedCurrency("12", 2) => 0,12
    ''' Get_Str2StrFormatedCurrency("123", 2) => 1,23
    ''' Get_Str2StrFormatedCurrency("12", 3) => 0,012
    ''' Get_Str2StrFormatedCurrency("123", 3) => 0,123
    '''
    ''' </remarks>
    Public Function get_Str2StrFormatedCurrency(ByVal strValue As String, ByVal DecimalPlaces As Integer) As String

        ' Only the digits of strValue are kept and read as a count of the smallest unit, e.g.
        ' "1.234,56" with 2 places gives 123456 and then 1234.56. Signs and separators are
        ' dropped, so "-5" is treated as 5.
        Dim strRet As String = ""
        Dim pos As Integer = 1

        ' Blank input becomes "0", which formats as zero with the requested places.
        If Trim(strValue) = "" Then strValue = "0"

        Try
            'String.Length função que retorna o tamanho da string
            For pos = 1 To strValue.Length

                'pecorre todos os caracteres e selecciona os numéricos
                If IsNumeric(Mid(strValue, pos, 1)) Then
                    strRet = strRet + Mid(strValue, pos, 1)
                End If

                ' DoEvents runs once per character, so pending UI messages, and any handlers
                ' they trigger, run before this returns.
                Application.DoEvents()
            Next pos

#Region "Formatação - [resultante em formato de moeda 'fixa']"

            'o Formato redefinido aceita apenas o número de casas decimais
            If DecimalPlaces > 0 Then
                ' With no digits at all strRet is "", IsNumeric fails, and "" is returned
                ' rather than a zero amount.
                If IsNumeric(strRet) Then
                    ' Val of "1" followed by DecimalPlaces zeros is 10^DecimalPlaces, so "123"
                    ' with 2 places is 123 / 100 = 1.23, shown with exactly two decimals. The
                    ' separator shown follows the current culture. Digit strings longer than
                    ' about 15 digits lose precision as a Double.
                    strRet = Format((Val(strRet) / (1.0# * Val("1" & New String("0"c, DecimalPlaces)))), "#0." & New String("0"c, DecimalPlaces))
                End If

            Else
                ' With zero or negative places the digits come back as a plain number. Leading
                ' zeros go ("007" gives "7"), and no digits gives "0".
                strRet = CStr(Val(strRet))

            End If
#End Region

        Catch ex As Exception
        End Try

        Return strRet

    End Function

#End Region

#Region "Get_Str2StrValueDotSeparator"

    ''' <summary>
    ''' Get_Str2StrValueDotSeparator - Retorna o Double num formato '.' como separador
    ''' </summary>
    ''' <param name="strValue">String - Valor a formatar</param>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public Function Get_Str2StrValueDotSeparator(ByVal strValue As String) As String

        Dim strRet As String = CStr(0)

        Try
            Dim strTemp As String
            strTemp = Trim(strValue)
            If strTemp = "" Then strTemp = "0"

            ' Only commas are swapped for dots. Nothing checks that the result is a number, so
            ' "1.234,5" becomes "1.234.5". Blank input returns "0".
            strTemp = Replace(strTemp, ",", ".")

            strRet = strTemp

        Catch ex As Exception
        End Try

        Return strRet

    End Function

#End Region

#Region "Get_Str2StrFormatedHour"

    ''' <summary>
    ''' Get_Str2StrFormatedHour - Retorna o Double num formato de hora 'fixo'
    ''' </summary>
    ''' <param name="strValue">String - Valor de entrada possível: (00:00) ou 0000</param>
    ''' <returns>String</returns>
    ''' <remarks>
    ''' se o valor passado tiver mais do que o número de digitos da 'Hora' (00:00)
    ''' então é 'normalizado', caso contrário é '0:00'
    '''
    ''' exemplo:
    '''
    ''' Get_Str2StrFormatedHour("1200") => 12:00
    ''' Get_Str2StrFormatedHour("0000") => 0:00
    ''' Get_Str2StrFormatedHour("12:00") => 12:00
    ''' Get_Str2StrFormatedHour("00:00") => 0:00
    '''
    ''' </remarks>
    Public Function get_Str2StrFormatedHour(ByVal strValue As String) As String

        Dim strRet As String = ""
        Dim pos As Integer = 1

        ' Blank input falls through as "00:00", which formats as "0:00".
        If Trim(strValue) = "" Then strValue = "00:00"

        Try
            'String.Length função que retorna o tamanho da string
            For pos = 1 To strValue.Length

                'pecorre todos os caracteres e selecciona os numéricos
                If IsNumeric(Mid(strValue, pos, 1)) Then
                    strRet = strRet + Mid(strValue, pos, 1)
                End If

                Application.DoEvents()
            Next pos

#Region "Formatação - [resultante em formato de hora '00:00']"

            'o Formato redefinido aceita apenas 2 digitos (00)
            If IsNumeric(strRet) Then

                ' In the numeric format ':' is a literal, so the last two digits go after it
                ' and the rest before it. "1230" and "12:30" give "12:30", and "930" gives
                ' "9:30". Neither part is range-checked, and input with no digits returns "".
                strRet = Format(Val(strRet), "#0:" & New String("0"c, 2))

            End If
#End Region

        Catch ex As Exception
        End Try

        Return strRet

    End Function

#End Region

#End Region

#Region "Get_FileInfoDictionaryFormat - Retorna os parametros configurados num ficheiro de texto"

    ''' <summary>
    ''' Get_FileInfoDictionaryFormat - Parse do ficheiro de configuração dos parametros 
    '''                                de funcionamento e retorno
    '''                                
    '''                                Os parametros de configuração do programa são
    '''                                guardados num ficheiro de texto formatado.
    ''' </summary>
    ''' <param name="PathFile">String - Caminho e nome do ficheiro</param>
    ''' <param name="Sep">String</param>
    ''' <returns></returns>
    ''' <remarks>
    ''' Function utilizada para 
    ''' Carregar os parametros do ficheiro
    ''' de configuração, parse(CncPath.ini)
    ''' </remarks>
    Public Function Get_FileInfoDictionaryFormat(ByVal PathFile As String, ByVal Sep As String) As Dictionary(Of String, String)

        Dim dicReturn As New Dictionary(Of String, String)
        Dim strAllFile() As String
        Dim linha As String
        Dim stemp As String
        Dim posSep As Integer
        Dim value As String

        ' The result stays Nothing unless every line is read. A missing file or any exception,
        ' such as a repeated key, returns Nothing rather than a partial dictionary.
        Get_FileInfoDictionaryFormat = Nothing

        Try

            ' Lines are decoded with code page 1252 only, so non-ASCII text saved as UTF-8
            ' decodes into different characters.
            If System.IO.File.Exists(PathFile) Then

                'le o ficheiro de configuração
                'usando a codificação (UTF16 - chcp 1200) - (65001 UTF8 / 1252 ANSI)
                strAllFile = System.IO.File.ReadAllLines(PathFile, Text.Encoding.GetEncoding(1252))

                'Retrieve from file a line formated as 
                'cmd=value
                'separator '='
                For i As Integer = 0 To strAllFile.Length - 1

                    ' Empty lines are skipped here. Lines of only spaces, or without Sep, are
                    ' dropped by the search below.
                    If strAllFile(i).Length > 0 Then

                        ' The split is at the first Sep, matched without case, so "a=b=c"
                        ' gives key "A" and value "b=c". Keys are trimmed and upper-cased, so
                        ' keys differing only in case or spacing collide and lookups must use
                        ' upper case. A line like "=x" yields the empty key.
                        linha = strAllFile(i)
                        stemp = ""

                        'Separar pelo separador 'sep'
                        '[Equal to Search('=') (sep)
                        posSep = InStr(linha, Sep, CompareMethod.Text)
                        'positive? FOUND IN STRING
                        If posSep > 0 Then

                            'left=position-1 would be the param field
                            'right=after position the value field
                            'uppercase to avoid case sensitive

                            'Command
                            stemp = UCase(Trim(Mid$(linha, 1, posSep - 1)))
                            'value
                            value = Trim(Mid$(linha, posSep + 1))

                            'Dictionary Object
                            dicReturn.Add(stemp, value)

                        End If

                    End If

                    ' DoEvents per line lets UI messages run while a long file is parsed.
                    Application.DoEvents()

                Next

                Get_FileInfoDictionaryFormat = dicReturn

            End If

        Catch ex As Exception
        End Try
    End Function

#End Region

#Region "Get_Param_Valor - Função que selecciona um elemento de uma string RS232"


    Public Function Get_PartString(ByVal FullStr As String, ByVal pos As Integer, ByVal len As Integer) As String

        Dim strRet As String = ""

        Try

            ' Mid is 1-based, so Mid("ABCDEF", 2, 3) gives "BCD". A start past the end gives
            ' "". A start below 1 or a negative length raises, shows the message box and
            ' returns "".
            strRet = Mid(FullStr, pos, len)

        Catch ex As Exception
            MsgBox(ex.ToString(), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Atenção")
        End Try

        Return strRet

    End Function


#End Region

End Class
