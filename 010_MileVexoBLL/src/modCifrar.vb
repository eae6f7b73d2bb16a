Imports MileVex.o.DAL
Module modCifrar

    ''' <summary>
    ''' Key that Cifrar consumes one character per input character; the same key both encrypts and
    ''' decrypts, because XOR undoes itself.
    ''' </summary>
    Private Const CHAVE As String = "CHAVE_PLACEHOLDER"

    Declare Function JCifraJG Lib "JLIB2000" (ByVal theStr As String) As Integer

    ''' <summary>
    ''' XOR cipher whose direction depends on a trailing "@@". Text without it is encrypted and gets
    ''' "@@" appended; text ending in "@@" has it stripped and is decrypted with no marker added. So
    ''' "AB" becomes two XOR'd characters plus "@@", and passing that back yields "AB". With
    ''' isReading the input is padded to end in "@@", forcing decryption.
    ''' </summary>
    Public Function Cifrar(ByVal Palavra As String, Optional ByVal isReading As Boolean = False) As String
        On Error GoTo ErrChifra

        Dim Letra As String, Resultado As String, LetChav As String, ChaveAux As String
        Dim Ind As Long, LenChav As Long
        Dim qtyCifra As Boolean
        Dim cif As Byte
        Dim Tot As Long

        Palavra = RTrim(Palavra)
        Tot = Len(Palavra)

        If Tot = 0 Then
            Cifrar = ""
            Exit Function
        End If

        ' se for leitura
        If isReading Then
            ' The two guarded appends make a value end in "@@" whether it had zero, one or two
            ' trailing "@".
            If Right(Palavra, 2) <> "@@" Then Palavra = Palavra & "@"
            If Right(Palavra, 2) <> "@@" Then Palavra = Palavra & "@"
        End If

        If Right(Palavra, 2) = "@@" And (Tot - 1) > 0 Then
            Palavra = Left(Palavra, Tot - 2)
            qtyCifra = False
        Else
            qtyCifra = True
        End If

        If Tot <= 0 Or Len(CHAVE) <= 0 Then
            Cifrar = "-1"
        End If

        ChaveAux = CHAVE

        For Ind = 1 To Tot
            Letra = Left$(Palavra, 1)
            Palavra = Right$(Palavra, Len(Palavra) - 1)

            LenChav = Len(ChaveAux)
            ' When the key runs out it is reloaded from CHAVE, and LetChav keeps the previous key
            ' character for this one position.
            If LenChav <> 0 Then
                LetChav = Left$(ChaveAux, 1)
                ChaveAux = Right$(ChaveAux, CInt(LenChav - 1))
            Else
                ChaveAux = CHAVE
            End If

            ' Equal characters would XOR to zero, so they pass through unchanged; this stays
            ' reversible because the result again equals the key character.
            If Asc(Letra) <> Asc(LetChav) Then
                cif = Asc(Letra) Xor Asc(LetChav)
            Else
                cif = Asc(Letra)
            End If

            Resultado = Resultado & Chr(cif)

        Next Ind

        If qtyCifra = True Then
            Resultado = Resultado & "@@"
        End If

' Errors jump here, so the caller gets whatever was built so far, still stripped of "@@" when
' reading.
ErrChifra:

        If isReading Then
            ' retirar @@
            If Right(Resultado, 2) = "@@" Then
                Dim i As Long
                i = Len(Resultado)

                If i > 2 Then
                    Resultado = Left(Resultado, i - 2)
                Else
                    Resultado = ""
                End If
            End If
        End If

        Cifrar = Resultado

    End Function



    ''' <summary>
    ''' Substitution table for CifrarMini, filled on first use by InitCifrarMini.
    ''' </summary>
    Dim cifrarMiniCHR(255) As Byte


    ''' <summary>
    ''' Mirrors each code range onto itself with upper - (i - lower): 'A' (65) maps to 90 'Z', 'b'
    ''' (98) to 121 'y', and '!' (33) to 64 '@'. Applying the table twice restores the original;
    ''' codes outside 33–128 map to themselves.
    ''' </summary>
    Private Sub InitCifrarMini()
        Dim i As Long
        Dim upper As Long
        Dim lower As Long

        For i = 0 To 255
            If i >= 33 And i <= 64 Then
                upper = 64
                lower = 33

                cifrarMiniCHR(i) = upper - (i - lower)
            ElseIf i >= 65 And i <= 90 Then
                upper = 90
                lower = 65

                cifrarMiniCHR(i) = upper - (i - lower)
            ElseIf i >= 91 And i <= 96 Then
                upper = 96
                lower = 91

                cifrarMiniCHR(i) = upper - (i - lower)
            ElseIf i >= 97 And i <= 122 Then
                upper = 122
                lower = 97

                cifrarMiniCHR(i) = upper - (i - lower)
            ElseIf i >= 123 And i <= 128 Then
                upper = 128
                lower = 123

                cifrarMiniCHR(i) = upper - (i - lower)
            Else
                cifrarMiniCHR(i) = i
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same "@@" marker and isReading handling as Cifrar, but each character goes through
    ''' cifrarMiniCHR instead of a keyed XOR, so encrypting and decrypting are the same lookup.
    ''' </summary>
    Public Function CifrarMini(ByVal Frase As String, Optional ByVal isReading As Boolean = False) As String
        Dim Letra As String, Resultado As String, qtyCifra As Boolean
        Dim Ind As Long, i As Long, Tot As Long, Codigo As Byte

        Resultado = ""

        ' A filled table holds 64 at index 33, so zero there means InitCifrarMini has not run yet.
        If cifrarMiniCHR(33) = 0 Then
            Call InitCifrarMini()
        End If

        On Error GoTo ErrChifra

        Frase = RTrim(Frase)

        If Len(Frase) = 0 Then
            CifrarMini = ""
            Exit Function
        End If

        ' se for leitura
        If isReading Then
            If Right(Frase, 2) <> "@@" Then Frase = Frase & "@"
            If Right(Frase, 2) <> "@@" Then Frase = Frase & "@"
        End If

        If Right(Frase, 2) = "@@" Or InStr(1, Frase, "@@", vbTextCompare) = Len(Frase) - 1 And (Len(Frase) - 1) > 0 Then
            Frase = Left(Frase, Len(Frase) - 2)
            qtyCifra = False
        Else
            qtyCifra = True
        End If

        If Len(Frase) <= 0 Then
            CifrarMini = "-1"
        End If

        Tot = Len(Frase)
        For Ind = 1 To Tot
            Letra = Left$(Frase, 1)
            Frase = Right$(Frase, Len(Frase) - 1)

            i = Asc(Letra)
            Codigo = cifrarMiniCHR(i)
            Resultado = Resultado & Chr(Codigo)
        Next Ind

        If qtyCifra = True Then
            Resultado = Resultado & "@@"
        End If

ErrChifra:

        If isReading Then
            ' retirar @@
            If Right(Resultado, 2) = "@@" Then
                If Len(Resultado) > 2 Then
                    Resultado = Left(Resultado, Len(Resultado) - 2)
                Else
                    Resultado = ""
                End If
            End If
        End If

        CifrarMini = Resultado
    End Function

End Module
