''' <summary>
''' Offers two string transforms. Cifrar pads the word and passes it to the native JCifraJG routine,
''' keeping as many characters as the routine's return value. CifrarMini swaps characters through a
''' lazily built table that reverses fixed code ranges, so applying it twice restores the text. A
''' trailing "@@" marker tells CifrarMini which way the text is going.
''' </summary>
Module modCifrar
    Private Const CHAVE = "CHAVE_PLACEHOLDER"

    Declare Ansi Function JCifraJG Lib "JLIB2000" (ByVal theStr As String) As Integer

    Public Function Cifrar(Palavra As String, Optional isReading As Boolean = False) As String
        Dim l As Long
        If Len(Palavra) = 0 Then
            Cifrar = ""
            Exit Function
        End If
        ' 20030715 Colocou o problema que o último parameto (2,em espanhol) não era lido em 2004.01.00.00
        ' e como tínhamos as primeiras palavras com 3 espaço no fim, trancava
        ' por isso... decidimos adicionar 2 espaços ao fim de cada cifragem de palavras
        Palavra = Palavra & "  "
        l = Len(Palavra)
        l = JCifraJG(Palavra)
        ' Left returns the whole string if l exceeds its length.
        Cifrar = Left(Palavra, l)
    End Function

    Dim cifrarMiniCHR(255) As Byte
    Private Sub InitCifrarMini()
        Dim j, a As Long
        ' Each range is mirrored onto itself: 65 maps to 90 and 90 back to 65, and 97 maps to 122.
        ' Codes outside 33 to 128 stay unchanged.
        For j = 0 To 255
            Select Case j
                Case 33 To 64 : a = (64 - (j - 33))
                Case 65 To 90 : a = (90 - (j - 65))     '65=a a 90=z
                Case 91 To 96 : a = (96 - (j - 91))
                Case 97 To 122 : a = (122 - (j - 97))   '97=a a 122=z
                Case 123 To 128 : a = (128 - (j - 123))
                Case Else : a = j
            End Select
            cifrarMiniCHR(j) = a
        Next
    End Sub

    'Não cifra
    Public Function CifrarMini(Frase As String, Optional isReading As Boolean = False) As String
        Dim t As String, j As Long, i As Long
        Dim fim As Boolean
        Dim chrByte As Byte
        CifrarMini = ""
        ' ignora nulo e nothing
        If cifrarMiniCHR(Asc("!")) = 0 Then InitCifrarMini()
        On Error GoTo EL_ERRO
        Frase = RTrim(Frase)

        If Len(Frase) = 0 Then Exit Function

        If isReading Then
            ' In reading mode "@" is added until the text ends in "@@". For example, "zyx" becomes
            ' "zyx@@", so the marker is always stripped below.
            If Right(Frase, 2) <> "@@" Then Frase = Frase & "@"
            If Right(Frase, 2) <> "@@" Then Frase = Frase & "@"
        End If

        ' Input ending in "@@" has the marker removed and gets none back. Other input gets "@@"
        ' appended, so "abc" becomes "zyx@@" and "zyx@@" becomes "abc".
        If Right(Frase, 2) = "@@" Or (InStr(1, Frase, "@@", vbTextCompare) = Len(Frase) - 1) And (Len(Frase) - 1) > 0 Then
            Frase = Left(Frase, Len(Frase) - 2)
            fim = False
        Else
            fim = True
        End If

        ' Only an input of exactly "@@" reaches this point. The loop below does not run, so the
        ' result is "-1".
        If Len(Frase) <= 0 Then
            CifrarMini = "-1"
        End If
        For j = 1 To Len(Frase)
            t = Left(Frase, 1)
            Frase = Right(Frase, Len(Frase) - 1)
            i = Asc(t)
            ' Any error here jumps to EL_ERRO, which returns the characters converted so far.
            chrByte = CByte(cifrarMiniCHR(i))
            CifrarMini = CifrarMini & Chr(chrByte)
        Next
        If fim = True Then
            CifrarMini = CifrarMini & "@@"
        End If
EL_ERRO:
        ' The mapping can itself produce a trailing "@@", because "!" maps to "@". Reading mode
        ' strips it.
        If isReading Then
            If Right(CifrarMini, 2) = "@@" Then
                If Len(CifrarMini) > 2 Then
                    CifrarMini = Left(CifrarMini, Len(CifrarMini) - 2)
                Else
                    CifrarMini = ""
                End If
            End If
        End If
    End Function

End Module
