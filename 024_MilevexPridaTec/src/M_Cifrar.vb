' Encodes strings in two separate ways. Cifrar pads the text and hands it to the external JCifraJG
' routine, keeping as many leading characters as that routine returns. CifrarMini instead swaps
' each character through a 256-entry table built on first use by InitCifrarMini. The table mirrors
' ASCII ranges onto themselves, so applying it twice gives back the original text. A trailing "@@"
' marks encoded text: it is added when writing and stripped when reading.
Option Compare Text

Module M_Cifrar

    Private Const CHAVE As String = "KEY_PLACEHOLDER"

    Declare Function JCifraJG Lib "JLIB2000" (ByVal theStr As String) As Integer


    Public Function Cifrar(ByVal Palavra As String, Optional ByVal isReading As Boolean = False) As String

        Dim lPalavraLen As Long

        ' Empty input returns an empty string without calling the library.
        If Len(Palavra) = 0 Then
            Cifrar = ""
            Exit Function
        Else
            Palavra = Palavra & "  "

            lPalavraLen = Len(Palavra)

            lPalavraLen = JCifraJG(Palavra)

            Cifrar = Left(Palavra, lPalavraLen)
        End If

    End Function

    ''' <summary>
    ''' Index 33 is 0 only until InitCifrarMini has run, which is the test CifrarMini uses to build
    ''' the table lazily.
    ''' </summary>
    Private cifrarMiniCHR(255) As Byte
    Private Sub InitCifrarMini()
        Dim count As Long
        Dim result As Long

        ' Each range is reflected, so 33 maps to 64 and back, and 65 ("A") maps to 90 ("Z"); codes
        ' outside 33 to 128 map to themselves.
        For count = 0 To 255
            If (count >= 33 And count <= 64) Then
                result = 64 + (33 - count)
            ElseIf (count >= 65 And count <= 90) Then
                result = 90 + (65 - count)
            ElseIf (count >= 91 And count <= 96) Then
                result = 96 + (91 - count)
            ElseIf (count >= 97 And count <= 122) Then
                result = 122 + (97 - count)
            ElseIf (count >= 123 And count <= 128) Then
                result = 128 + (123 - count)
            Else
                result = count
            End If
            cifrarMiniCHR(count) = result
        Next count
    End Sub

    Public Function CifrarMini(ByVal Frase As String, Optional ByVal isReading As Boolean = False) As String
        Dim result As String
        Dim FraseComp As String
        Dim Encr_Frase As String
        Dim Ctr As Long
        Dim X As Boolean

        Encr_Frase = ""

        If cifrarMiniCHR(33) = 0 Then
            InitCifrarMini()
        End If

        On Error GoTo CifrarMini_err

        Frase = RTrim(Frase)
        If Len(Frase) = 0 Then
            CifrarMini = ""
            Exit Function
        Else
            ' "@" is appended up to twice until the text ends in "@@", so the check below strips
            ' the marker and adds none.
            If isReading Then

                'gravar versao direita 12-jun-06
                If Right(Frase, 2) <> "@@" Then
                    Frase = Frase & "@"
                End If

                If Right(Frase, 2) <> "@@" Then
                    Frase = Frase & "@"
                End If

            End If
        End If

        ' Writing "AB" gives "ZY@@", and reading either "ZY@@" or "ZY" gives "AB".
        If Right(Frase, 2) = "@@" Or (InStr(1, Frase, "@@") = Len(Frase) - 1 And Len(Frase) - 1 > 0) Then
            If Len(Frase) > 1 Then
                Frase = Left(Frase, Len(Frase) - 2)
            End If
            X = False
        Else
            X = True
        End If
        If Len(Frase) <= 0 Then
            result = "-1"
        End If
        Dim i As Long
        Dim CH As Long
        Dim chrCode As Byte

        i = Len(Frase)
        FraseComp = Frase
        For Ctr = 1 To i
            Dim chrr As String

            chrr = Left(FraseComp, 1)
            FraseComp = Right(FraseComp, Len(FraseComp) - 1)
            ' A code outside 0 to 255 fails the table index and jumps to the handler, which
            ' returns what was encoded so far.
            CH = Asc(chrr)

            chrCode = cifrarMiniCHR(CH)

            Encr_Frase = Encr_Frase & Chr(chrCode)
        Next Ctr

        If X Then
            Encr_Frase = Encr_Frase & "@@"
        End If

' Normal flow also falls through this label, so the reading-mode trim runs in both cases.
CifrarMini_err:

        If isReading Then
            If Right(Encr_Frase, 2) = "@@" Then
                If Len(Encr_Frase) > 2 Then
                    Encr_Frase = Left(Encr_Frase, Len(Encr_Frase) - 2)
                Else
                    Encr_Frase = ""
                End If
            End If
        End If

        CifrarMini = Encr_Frase

        Exit Function

    End Function

End Module
