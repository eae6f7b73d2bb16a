' Provides two character ciphers for strings and declares the external JLIB2000 function JCifraJG.
' Cifrar XORs each character with the next character of the constant key. CifrarMini substitutes
' each character through a 256-entry table that InitCifrarMini builds on first use. Both functions
' trim trailing spaces and treat a trailing "@@" as an end-of-line marker, appended on output and
' removed when isReading is True. Both use On Error, so a runtime error returns whatever output
' was built so far.
Imports System.Runtime.InteropServices

Module modCifrar

    ''' <summary>
    ''' Key characters are consumed one per input character, so changing this value makes previously
    ''' ciphered text read back differently.
    ''' </summary>
    Private Const CHAVE As String = "<CHAVE_CIFRA>"

    Public Declare Ansi Function JCifraJG Lib "JLIB2000" (<MarshalAs(UnmanagedType.AnsiBStr)> ByRef theStr As String) As Integer

    Public Function Cifrar(ByVal Palavra As String, Optional ByVal isReading As Boolean = False) As String

        On Error GoTo ErrorHandler

        Dim Caracter As String, Encritado As String, ChaveLeft As String
        Dim CaracterChave As String
        Dim IndChave As Long, NewChar As Byte
        Dim Indice As Long, ChaveNumAscII As Integer, EncritNumAscII As Integer
        Dim ImporteLeft As String, BB As Long
        Dim CC As Long
        Dim NoDOS As Boolean

        Palavra = RTrim(Palavra)
        BB = Len(Palavra)
        If BB = 0 Then
            Cifrar = ""
            Exit Function
        End If

        ' Reading forces the text to end in "@@" by appending one or two "@", e.g. "abc" becomes
        ' "abc@@" and "abc@" becomes "abc@@".
        If isReading Then

            If Right(Palavra, 2) <> "@@" Then
                Palavra = Palavra & "@"
            End If

            If Right(Palavra, 2) <> "@@" Then
                Palavra = Palavra & "@"
            End If

        End If

        ' Verificar se a cifragem é de fim de linha mas não guardar
        If Right(Palavra, 2) = "@@" And (BB - 1) > 0 Then
            Palavra = Left(Palavra, BB - 2)
            NoDOS = False
        Else
            NoDOS = True
        End If

        If BB <= 0 Or Len(CHAVE) <= 0 Then ChaveLeft = "-1"

        ImporteLeft = Palavra
        ChaveLeft = CHAVE

        For Indice = 1 To BB
            Caracter = Left(ImporteLeft, 1)
            ImporteLeft = Right(ImporteLeft, Len(ImporteLeft) - 1)
            ' When the key runs out, ChaveLeft is refilled but CaracterChave keeps its previous
            ' character for this position. For example, a key XY is applied as X, Y, Y, X, Y, Y.
            IndChave = Len(ChaveLeft)
            If IndChave <> 0 Then
                CaracterChave = Left(ChaveLeft, 1)
                ChaveLeft = Right(ChaveLeft, IndChave - 1)
            Else
                ChaveLeft = CHAVE
            End If
            EncritNumAscII = Asc(Caracter)
            ChaveNumAscII = Asc(CaracterChave)
            ' A character equal to its key character is kept as is, since XOR would give 0; e.g.
            ' 'A' (65) with key 'B' (66) gives Chr(3).
            If EncritNumAscII <> ChaveNumAscII Then
                NewChar = CByte(EncritNumAscII Xor ChaveNumAscII)
            Else
                NewChar = CByte(EncritNumAscII)
            End If
            Encritado = Encritado & Chr(NewChar)
        Next Indice

        If NoDOS Then
            Encritado = Encritado & "@@"  'Fim de linha
        End If

' Reached both after the loop finishes and after any error. When reading, the trailing marker is
' removed, e.g. "xyz@@" becomes "xyz" and "@@" alone becomes "".
ErrorHandler:

        'Se leitura e o último caracter é fim de linha, elimina
        If isReading AndAlso Right(Encritado, 2) = "@@" Then
            CC = Len(Encritado)
            If CC > 2 Then Encritado = Left(Encritado, CC - 2) Else Encritado = ""
        End If

        Cifrar = Encritado

    End Function

    ''' <summary>
    ''' Indexed by character code, holding the replacement code; it stays all zeros until
    ''' InitCifrarMini fills it.
    ''' </summary>
    Private cifrarMiniCHR(255) As Byte

    Private Sub InitCifrarMini()

        Dim aux As Long

        ' Each range is mirrored end to end, e.g. 65 'A' maps to 90 'Z' and 99 'c' maps to 120
        ' 'x'. Applying the table twice gives the original back, so one call both encodes and
        ' decodes. Codes outside 33–128 map to themselves.
        For aux = 0 To 255
            If aux >= 33 And aux <= 64 Then
                cifrarMiniCHR(aux) = 64 - (aux - 33)
            ElseIf aux >= 65 And aux <= 90 Then
                cifrarMiniCHR(aux) = 90 - (aux - 65)
            ElseIf aux >= 91 And aux <= 96 Then
                cifrarMiniCHR(aux) = 96 - (aux - 91)
            ElseIf aux >= 97 And aux <= 122 Then
                cifrarMiniCHR(aux) = 122 - (aux - 97)
            ElseIf aux >= 123 And aux <= 128 Then
                cifrarMiniCHR(aux) = 128 - (aux - 123)
            Else
                cifrarMiniCHR(aux) = aux
            End If
        Next aux

    End Sub

    Public Function CifrarMini(ByVal Frase As String, Optional ByVal isReading As Boolean = False) As String

        Dim Caracter As String, Encritado As String = "", ChaveLeft As String
        Dim NewChar As Byte
        Dim Indice As Long, EncritNumAscII As Long
        Dim ImporteLeft As String, BB As Long
        Dim NoDOS As Boolean

        ' Entry 33 becomes 64 once the table is built, so zero there means it is still empty and
        ' the build runs only once.
        If cifrarMiniCHR(33) = 0 Then InitCifrarMini()

        On Error GoTo ErrorHandler

        Frase = RTrim(Frase)

        If Len(Frase) = 0 Then
            CifrarMini = ""
            Exit Function
        End If

        If isReading Then

            If Right(Frase, 2) <> "@@" Then Frase = Frase & "@"
            If Right(Frase, 2) <> "@@" Then Frase = Frase & "@"

        End If

        ' Verificar se a cifragem é de fim de linha mas não guardar
        If Right(Frase, 2) = "@@" Or (InStr(1, Frase, "@@", CompareMethod.Text) = Len(Frase) - 1 And Len(Frase) - 1 > 0) Then
            Frase = Left(Frase, Len(Frase) - 2)
            NoDOS = False
        Else
            NoDOS = True
        End If

        If Len(Frase) <= 0 Then ChaveLeft = "-1"

        BB = Len(Frase)
        ImporteLeft = Frase

        For Indice = 1 To BB
            Caracter = Left(ImporteLeft, 1)
            ImporteLeft = Right(ImporteLeft, Len(ImporteLeft) - 1)
            EncritNumAscII = Asc(Caracter)
            ' The character's Asc code is used directly as the table index.
            NewChar = cifrarMiniCHR(EncritNumAscII)
            Encritado = Encritado & Chr(NewChar)
        Next Indice

        If NoDOS Then Encritado = Encritado & "@@"  'Fim de linha

ErrorHandler:

        'Se leitura e o último caracter é fim de linha, elimina
        If isReading AndAlso Right(Encritado, 2) = "@@" Then
            If Len(Encritado) > 2 Then
                Encritado = Left(Encritado, Len(Encritado) - 2)
            Else
                Encritado = ""
            End If
        End If


        CifrarMini = Encritado

    End Function

End Module
