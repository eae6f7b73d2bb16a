Imports System.Text.RegularExpressions

''' <summary>
''' These are syntax checks only. Nothing here confirms that an address, postal code or tax
''' number is actually in use.
''' </summary>
Public Class Validation

#Region "Is_ValidEmailFormat"

    ''' <summary>
    ''' Is_ValidEmailFormat - valida se o endereço de email está no formato correcto
    '''                       (apenas verifica em termos de sintaxe, não testa se de facto
    '''                        o email existe ou não)
    ''' </summary>
    ''' <param name="s">Endereço de email em formato String</param>
    ''' <returns></returns>
    ''' <remarks>
    ''' código 'derivado' do original em: http://www.codeproject.com/Tips/492632/Email-Validation-in-CSharp
    ''' </remarks>
    Public Function Is_ValidEmailFormat(ByVal s As String) As Boolean

        ' If IsMatch raises, for example on a Nothing string, the error is skipped and the
        ' default False is returned.
        On Error Resume Next

        ' The local part is either a quoted string, or starts and ends with a letter or digit
        ' with no two dots in a row. The domain is either a bracketed four-number dotted form,
        ' or labels ending in a 2 to 17 character top-level part. IgnoreCase lets upper-case
        ' letters through.
        Return Regex.IsMatch(s, _
              "^(?("")(""[^""]+?""@)|(([0-9a-z]((\.(?!\.))|[-!#\$%&'\*\+/=\?\^`\{\}\|~\w])*)(?<=[0-9a-z])@))" + _
              "(?(\[)(\[(\d{1,3}\.){3}\d{1,3}\])|(([0-9a-z][-\w]*[0-9a-z]*\.)+[a-z0-9]{2,17}))$", _
              RegexOptions.IgnoreCase)

    End Function


#End Region

#Region "Is_ValidCodigoPostal_PT"

    ''' <summary>
    ''' Is_ValidCodigoPostal_PT - Valida se o código postal está no formato correcto
    ''' </summary>
    ''' <param name="s">string - Código postal em literal</param>
    ''' <returns>bool</returns>
    ''' <remarks></remarks>
    Public Function Is_ValidCodigoPostal_PT(ByVal s As String) As Boolean

        Try
            Is_ValidCodigoPostal_PT = False
            ' The accepted form is four digits, a hyphen and three digits, as in "1000-001"; a
            ' space or a missing hyphen fails. A Nothing string raises and is answered with
            ' False.
            Return Regex.IsMatch(s, "^\d{4}\-\d{3}$", RegexOptions.IgnoreCase)
        Catch ex As Exception
            Return False
        End Try

    End Function

#End Region

#Region "Is_ValidNIF_PT"

    ''' <summary>
    ''' Is_ValidNIF_PT - Valida se o NIF Português é válido
    ''' </summary>
    ''' <param name="NIF">String com o NIF a validar</param>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Public Function Is_ValidNIF_PT(ByVal NIF As String) As Boolean

        Dim IsValid As Boolean = False

        Try

            If Len(NIF) = 0 Then Exit Try
            ' IsNumeric accepts more than plain digits, such as a separator or surrounding
            ' spaces. Such characters make the digit arithmetic below raise, and the Catch
            ' returns False.
            If Not (Len(NIF) = 9) Or Not IsNumeric(NIF) Then Exit Try
            ' The first digit must be one of 1, 2, 3, 5, 6, 8 or 9; anything else is rejected
            ' before the checksum.
            If InStr("1235689", Mid(NIF, 1, 1)) = 0 Then Exit Try

            '2. Após os dois passos anteriores, podemos passar ao Processamento do cálculo:

            '        Multiplica-se a respectiva transposição, por exemplo:
            ' 			1º dígito x 9
            ' 			2º dígito x 8
            ' 			3º dígito x 7
            ' 			4º dígito x 6
            ' 			5º dígito x 5
            ' 			6º dígito x 4
            ' 			7º dígito x 3
            ' 			8º dígito x 2

            Dim sum As Integer = 0

            ' Weights run from 9 down to 2 over the first eight digits, each taken from Mid as
            ' a String and converted implicitly. For "123456789": 1x9 + 2x8 + 3x7 + 4x6 + 5x5
            ' + 6x4 + 7x3 + 8x2 = 156.
            For i As Integer = 1 To 8
                sum += (Mid(NIF, i, 1) * (10 - i))
            Next

            '        Depois de ter o total de todos os dígitos multiplicados, dividimos esse total por 11:

            'a)RESULTADO < 2 = a dígito de controlo é sempre 0 (ZERO);
            'b)RESULTADO > 1 = o dígito de controlo será sempre a sua subtracção até 11

            sum = sum Mod 11

            ' Remainders 0 and 1 give check digit 0, and 2 to 10 give 9 down to 1, so the
            ' result is always a single digit. For 156: 156 Mod 11 = 2 and the check is 9,
            ' which matches the last digit of "123456789".
            If sum <= 1 Then
                sum = 0
            Else : sum = 11 - sum
            End If

            '3.Finalmente validamos se o número corresponde:

            If sum = Right(NIF, 1) Then IsValid = True

        Catch ex As Exception

        End Try

        Return IsValid

    End Function

#End Region

#Region "Is_PasswordValidComplex"

    ''' <summary>
    ''' Is_PasswordValid - Validate password
    ''' </summary>
    ''' <param name="pwd">String - Password</param>
    ''' <param name="minLength">Numeric - Tamanho mínimo</param>
    ''' <param name="numUpper">Numeric - Número de caracteres em 'Uppercase'</param>
    ''' <param name="numLower">Numeric - Número de caracteres em 'Lowercase</param>
    ''' <param name="numNumbers">Numeric - Número de números</param>
    ''' <param name="numSpecial">Numeric - Número de caracteres especiais</param>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Public Function Is_PasswordValidComplex(ByVal pwd As String, _
                                            Optional ByVal minLength As Int32 = 8, _
                                            Optional ByVal numUpper As Int32 = 2, _
                                            Optional ByVal numLower As Int32 = 2, _
                                            Optional ByVal numNumbers As Int32 = 2, _
                                            Optional ByVal numSpecial As Int32 = 2) As Boolean

        'Define the criteria to satisfy.
        Dim upper As Regex = New Regex("[A-Z]")
        ' Only ASCII letters count as upper or lower case. Accented letters and every other
        ' non-ASCII character count as special.
        Dim lower As Regex = New Regex("[a-z]")
        ' Each check counts occurrences, not distinct characters. "Aa11!!Bb" has 2 upper, 2
        ' lower, 2 digits, 2 special and length 8, so it passes the defaults. A requirement of
        ' 0 always passes.
        Dim number As Regex = New Regex("[0-9]")

        'Special is "none of the above".
        Dim special As Regex = New Regex("[^a-zA-Z0-9]")

        'Enforce minimum length.
        If Len(pwd) < minLength Then Return False

        'Enforce minimum required number of uppercase characters.
        If upper.Matches(pwd).Count < numUpper Then Return False

        'Enforce minimum required number of lowercase characters.
        If lower.Matches(pwd).Count < numLower Then Return False

        'Enforce minimum required number of digit characters.
        If number.Matches(pwd).Count < numNumbers Then Return False

        'Enforce minimum required number of special characters.
        If special.Matches(pwd).Count < numSpecial Then Return False

        'Passwords that reach this point have passed all the validation requirements.
        'Minimum values of 0 effectively never enforce requiring "at least".
        Is_PasswordValidComplex = True

    End Function

#End Region

End Class
