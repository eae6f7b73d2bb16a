' Checks strings against format rules: e-mail syntax, a Portuguese postal code pattern, a
' Portuguese NIF check digit, and password character-class counts. Every method returns False on
' invalid or failing input instead of raising an error.
Imports System.Text.RegularExpressions

Public Class Validation

    Public Function Is_ValidEmailFormat(ByVal s As String) As Boolean

        ' If IsMatch throws, for example on Nothing, execution resumes and the function returns
        ' the Boolean default False.
        On Error Resume Next
        Return Regex.IsMatch(s, "^(?(\"")(\""[^\""]+?\""@)|(([0-9a-z]((\.(?!\.))|[-!#\$%&'\*\+/=\?\^`\{\}\|~\w])*)(?<=[0-9a-z])@))(?(\[)(\[(\d{1,3}\.){3}\d{1,3}\])|(([0-9a-z][-\w]*[0-9a-z]*\.)+[a-z0-9]{2,17}))$", RegexOptions.IgnoreCase)

    End Function

    Public Function Is_ValidCodigoPostal_PT(ByVal s As String) As Boolean

        Dim Mret As Boolean = False

        Try

            ' The pattern is unanchored, so "1234-567" matches anywhere inside a longer string.
            Mret = Regex.IsMatch(s, "\d{4}\-\d{3}", RegexOptions.IgnoreCase)

        Catch ex As Exception

        End Try

        Return Mret

    End Function

    Public Function Is_ValidNIF_PT(ByVal NIF As String) As Boolean
        Dim lret, a, b As Integer
        Dim mRet As Boolean = False
        Try
            If Len(NIF) = 0 Then Exit Function
            If Len(NIF) <> 9 Or IsNumeric(NIF) = False Then Exit Function
            ' Only NIFs starting with 1, 2, 5, 6, 8 or 9 are accepted.
            If InStr("125689", Mid(NIF, 1, 1)) = 0 Then Exit Function
            a = 0
            ' Digits 1 to 8 are weighted 9 down to 2. For "123456789": 9+16+21+24+25+24+21+16 =
            ' 156, and 156 Mod 11 = 2.
            For b = 1 To 8
                a = a + (CDbl(Mid(NIF, b, 1)) * (10 - b))
            Next b
            lret = a Mod 11
            ' A remainder of 0 or 1 gives check digit 0, otherwise 11 minus the remainder. In the
            ' example, 11-2 = 9 equals the last digit, so it is valid.
            Select Case lret
                Case 0, 1
                    lret = 0
                Case Else
                    lret = 11 - lret
            End Select
            If lret = CDbl(Right(NIF, 1)) Then mRet = True
        Catch Ex As Exception

        End Try

        Return mRet

    End Function

    Public Function Is_PasswordValidComplex(ByVal pwd As String, Optional ByVal minLength As Integer = 8, Optional ByVal numUpper As Integer = 2, Optional ByVal numLower As Integer = 2, Optional ByVal numNumbers As Integer = 2, Optional ByVal numSpecial As Integer = 2) As Boolean

        ' Each Matches count is compared to its minimum. Special characters include spaces and
        ' accented letters, since they match none of the ASCII classes.
        Dim upper As New Regex("[A-Z]")
        Dim lower As New Regex("[a-z]")
        Dim number As New Regex("[0-9]")
        ' Special is "none of the above"
        Dim special As New Regex("[^a-zA-Z0-9]")

        ' Check the length
        If Len(pwd) < minLength Then Return False

        ' Check for minimum number of occurrences
        If upper.Matches(pwd).Count < numUpper Then Return False
        If lower.Matches(pwd).Count < numLower Then Return False
        If number.Matches(pwd).Count < numNumbers Then Return False
        If special.Matches(pwd).Count < numSpecial Then Return False

        ' Passed all checks
        Return True

    End Function

End Class
