''' <summary>
''' Provides two text scramblers that can be run a second time to get the text back, and both follow
''' the same trailing "@@" marker rule. Cifrar XORs each character with the next character of the
''' CHAVE key string. CifrarMini instead swaps each character through the cifrarMiniCHR table, which
''' mirrors codes inside fixed ranges. Both drop trailing spaces and strip a trailing "@@" before
''' transforming, then append "@@" only when the input lacked it, so the marker flips on each pass.
''' With isReading set, the marker is forced onto the input and removed from the output.
''' </summary>
Public Module M_Cifrar
    Const CHAVE = "CHAVE_PLACEHOLDER"
    ''' <summary>
    ''' Substitution table for CifrarMini, filled lazily by InitCifrarMini: the index is the input
    ''' character code and the entry is the output code.
    ''' </summary>
    Private cifrarMiniCHR(0 To 255) As Byte
    Public Declare Function JCifraJG Lib "JLIB2000" Alias "JCifraJG" (ByVal theStr As String) As Integer

    Public Function Cifrar(ByVal Palavra As String, Optional ByVal isReading As Boolean = False) As String
        Dim CaraSalva As String
        Dim CaraChave As String
        Dim Char1, Char2 As String
        Dim Contador As Long
        Dim addBarplus2 As Boolean
        Dim Ch As Byte
        Dim Len1, Len2 As Long
        Dim Letra1, Letra2 As Integer
        Dim Xchars As Long
        ' Any runtime error jumps to Finalizar, so the caller gets the output built so far instead
        ' of an exception.
        On Error GoTo Finalizar
        CaraSalva = ""
        CaraChave = ""
        Char1 = ""
        Char2 = ""
        Contador = 0

        Palavra = Microsoft.VisualBasic.RTrim(Palavra)
        Len1 = Len(Palavra)
        If Len1 = 0 Then
            Return ""
        End If

        ' In reading mode "@" is added at most twice until the text ends in "@@", so the marker
        ' test below strips it and addBarplus2 stays False.
        If isReading Then
            If Right(Palavra, 2) <> "@@" Then
                Palavra = Palavra & "@"
            End If
            If Right(Palavra, 2) <> "@@" Then
                Palavra = Palavra & "@"
            End If

        End If
        ' addBarplus2 records whether "@@" is appended after the loop.
        If Right(Palavra, 2) = "@@" And Len1 - 1 > 0 Then
            Palavra = Left(Palavra, CInt(Len1 - 2))
            addBarplus2 = False
        Else
            addBarplus2 = True
        End If
        If Len1 > 0 And Len(CHAVE) > 0 Then

        Else
            Cifrar = "-1"
        End If
        Xchars = Len1
        CaraSalva = Palavra

        CaraChave = CHAVE
        ' Each pass consumes one character of the text and one of the key. When the key is used up
        ' it is reloaded from CHAVE, and that pass reuses the previous key character still held in
        ' Char2.
        For Contador = 1 To Xchars
            Char1 = Left(CaraSalva, 1)
            CaraSalva = Right(CaraSalva, Len(CaraSalva) - 1)
            Len2 = Len(CaraChave)
            If Len2 <> 0 Then
                Char2 = Left(CaraChave, 1)
                CaraChave = Right(CaraChave, CInt(Len2 - 1))
            Else
                CaraChave = CHAVE
            End If
            Letra1 = Asc(Char1)
            Letra2 = Asc(Char2)
            ' Equal characters would XOR to zero, so the plain character is kept. XOR is its own
            ' inverse: 'a' (97) with key 'b' (98) gives 3, and 3 Xor 98 gives 97 back.
            If Not Letra1 = Letra2 Then Ch = CByte(Letra1 Xor Letra2) Else Ch = CByte(Letra1)
            Cifrar = Cifrar & Chr(Ch)
        Next
        If addBarplus2 = True Then
            Cifrar = Cifrar & "@@"
        End If
Finalizar:
        ' Reading mode removes the output marker, and a result that is exactly "@@" becomes empty.
        If isReading Then
            If Right(Cifrar, 2) = "@@" Then
                Dim Len3 As Long
                Len3 = Len(Cifrar)
                If Len3 > 2 Then
                    Cifrar = Left(Cifrar, CInt(Len3 - 2))
                Else
                    Cifrar = ""
                End If
            End If
        End If
    End Function

#Region "Cifrar Mini Letra Inversa"
    Public Function CifrarMini(ByVal Frase As String, Optional ByVal isReading As Boolean = False) As String
        Dim CarSalva As String
        Dim Char1 As String
        Dim Contador As Long
        Dim add As Boolean
        Dim Ch As Byte
        Dim Letra1, Letra2 As Long
        Dim Xchars As Long
        CarSalva = ""
        Char1 = ""
        Contador = 0
        add = False

        ' After InitCifrarMini runs, entry 33 holds 64, so a zero there means the table has not
        ' been filled yet.
        If cifrarMiniCHR(33) = 0 Then
            InitCifrarMini()
        End If
        ' This is set after initialisation, so from here on errors, such as a character code
        ' outside the table's 0 to 255 range, land in Finalizar with the partial result.
        On Error GoTo Finalizar
        Frase = Microsoft.VisualBasic.RTrim(Frase)
        If Len(Frase) = 0 Then
            CifrarMini = ""
            Exit Function
        End If
        If isReading Then
            If Right(Frase, 2) <> "@@" Then
                Frase = Frase & "@"
            End If
            If Right(Frase, 2) <> "@@" Then
                Frase = Frase & "@"
            End If
        End If
        ' The InStr test matches when the first "@@" starts at the second-to-last position, which
        ' is the same as the text ending with it.
        If Right(Frase, 2) = "@@" Or (InStr(1, Frase, "@@", vbTextCompare) = Len(Frase) - 1 And Len(Frase) - 1 > 0) Then
            Frase = Left(Frase, Len(Frase) - 2)
            add = False
        Else
            add = True
        End If
        If Not Len(Frase) > 0 Then CifrarMini = "-1"
        Xchars = Len(Frase)
        CarSalva = Frase
        For Contador = 1 To Xchars
            Char1 = Left(CarSalva, 1)
            CarSalva = Microsoft.VisualBasic.Right$(CarSalva, Len(CarSalva) - 1)
            Letra1 = Asc(Char1)
            ' The table is its own inverse, so running CifrarMini twice restores the characters.
            Ch = cifrarMiniCHR(CInt(Letra1))
            CifrarMini = CifrarMini & Chr(Ch)
        Next
        If add = True Then
            CifrarMini = CifrarMini & "@@"
        End If
Finalizar:
        If isReading Then
            If Right(CifrarMini, 2) = "@@" Then
                If Len(CifrarMini) > 2 Then
                    CifrarMini = Microsoft.VisualBasic.Left$(CifrarMini, Len(CifrarMini) - 2)
                Else
                    CifrarMini = ""
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Each code range is reversed end to end: 33-64, 65-90, 91-96, 97-122 and 123-128. Every other
    ''' code maps to itself. For example, 40 maps to 64 - 7 = 57 and 57 maps back to 40, while 'A'
    ''' (65) maps to 'Z' (90).
    ''' </summary>
    Private Sub InitCifrarMini()
        Dim xc As Long
        For xc = 0 To 255
            If xc >= 33 And xc <= 64 Then
                cifrarMiniCHR(CInt(xc)) = CByte(64 - (xc - 33))
            ElseIf xc >= 65 And xc <= 90 Then
                cifrarMiniCHR(CInt(xc)) = CByte(90 - (xc - 65))
            ElseIf xc >= 91 And xc <= 96 Then
                cifrarMiniCHR(CInt(xc)) = CByte(96 - (xc - 91))
            ElseIf xc >= 97 And xc <= 122 Then
                cifrarMiniCHR(CInt(xc)) = CByte(122 - (xc - 97))
            ElseIf xc >= 123 And xc <= 128 Then
                cifrarMiniCHR(CInt(xc)) = CByte(128 - (xc - 123))

            Else
                cifrarMiniCHR(CInt(xc)) = CByte(xc)
            End If
        Next
    End Sub
#End Region

End Module
