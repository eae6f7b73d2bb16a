Partial Public Module Principal

    Public Function SmartStringCompare(ByVal String1 As String, ByVal String2 As String, ByVal CompareLevel As ECompareLevel) As Long
        ' Any runtime error jumps to Erro, and the function returns whatever Result held at
        ' that moment. Levels 0 to 6 return 1 or 0. Levels 7 to 9 return a count of matched
        ' words.
        On Error GoTo Erro

        Dim Result As Long = 0
        Dim i As Long
        Dim j As Long

        Select Case CompareLevel
            Case ECompareLevel.Level_0
                If String1 = String2 Then
                    Result = 1
                End If
            Case ECompareLevel.Level_1
                ' Only case and outer spaces are ignored; inner spacing must match exactly.
                If UCase(Trim(String1)) = UCase(Trim(String2)) Then
                    Result = 1
                End If
            Case ECompareLevel.Level_2
                String1 = Replace_CaracteresAcentuados(String1)
                String2 = Replace_CaracteresAcentuados(String2)
                If UCase(Trim(String1)) = UCase(Trim(String2)) Then
                    Result = 1
                End If
            Case ECompareLevel.Level_3
                ' Punctuation and accented letters become spaces, but runs of spaces are not
                ' collapsed. So "A.B" matches "A B" while "A. B" does not.
                String1 = Replace_NotAllowedCharFor(String1, 1, " ")
                String2 = Replace_NotAllowedCharFor(String2, 1, " ")
                If UCase(Trim(String1)) = UCase(Trim(String2)) Then
                    Result = 1
                End If
            Case ECompareLevel.Level_4
                String1 = Replace_CaracteresAcentuados(String1)
                String2 = Replace_CaracteresAcentuados(String2)
                String1 = Replace_NotAllowedCharFor(String1, 1, " ")
                String2 = Replace_NotAllowedCharFor(String2, 1, " ")
                If UCase(Trim(String1)) = UCase(Trim(String2)) Then
                    Result = 1
                End If
            Case ECompareLevel.Level_5
                'verificar coicidência do nome e caracteres em sequência numérico ou isolados
                String1 = Trim(Replace_CaracteresAcentuados(String1))
                String2 = Trim(Replace_CaracteresAcentuados(String2))
                '
                Dim AuxStr As String
                Dim [Char] As Integer
                Dim StrNum As String
                '
                'retirar caracteres desnecessários 
                AuxStr = ""
                StrNum = ""
                For i = 1 To Len(String1)
                    [Char] = Asc(Mid(String1, i, 1))
                    ' Only ASCII letters and digits are kept. Any other character, including
                    ' punctuation, is dropped without a break, so "A-B" joins into "AB".
                    ' Accents were replaced just above, so accented letters survive as plain
                    ' letters.
                    If [Char] >= 65 And [Char] <= 90 Or [Char] >= 97 And [Char] <= 122 Or _
                    [Char] >= 48 And [Char] <= 57 Then
                        'é um caracter válido
                        StrNum = StrNum & Mid(String1, i, 1)
                    ElseIf [Char] = 32 Then
                        'elemento sem significancia, retirar
                        If Len(StrNum) > 2 Or IsNumeric(StrNum) Then
                            'guardar numero considerado
                            AuxStr = AuxStr & " " & StrNum
                        End If
                        'limpar cacheStr
                        StrNum = ""
                    End If
                Next i

                'guardar o ultimo numero/palavra (adicionar-lhe o espaço final (32) para confirmar o seu registo
                'buscar ultima ocorrencia
                If AuxStr = "" Then
                    ' The last token is kept whatever its length, because the length filter
                    ' only runs at a space. Example: "Av. da Boa Vista 12" becomes "Boa Vista
                    ' 12", and "Rua Nova B" keeps the B.
                    AuxStr = StrNum
                ElseIf StrNum <> "" Then
                    AuxStr = AuxStr & " " & StrNum
                End If
                String1 = AuxStr

                AuxStr = ""
                StrNum = ""
                For i = 1 To Len(String2)
                    [Char] = Asc(Mid(String2, i, 1))
                    If [Char] >= 65 And [Char] <= 90 Or [Char] >= 97 And [Char] <= 122 Or _
                    [Char] >= 48 And [Char] <= 57 Then
                        'é um caracter válido
                        StrNum = StrNum & Mid(String2, i, 1)
                    ElseIf [Char] = 32 Then
                        'elemento sem significancia, retirar
                        If Len(StrNum) > 2 Or IsNumeric(StrNum) Then
                            'guardar numero considerado valido (maior que 2 digitos)
                            AuxStr = AuxStr & " " & StrNum
                        End If
                        'limpar cacheStr
                        StrNum = ""
                    End If
                Next i
                'guardar o ultimo numero/palavra (adicionar-lhe o espaço final (32) para confirmar o seu registo
                'buscar ultima ocorrencia
                If AuxStr = "" Then
                    AuxStr = StrNum
                ElseIf StrNum <> "" Then
                    AuxStr = AuxStr & " " & StrNum
                End If
                String2 = AuxStr

                If UCase(Trim(String1)) = UCase(Trim(String2)) Then
                    Result = 1
                End If
            Case ECompareLevel.Level_6
                ' Accents are replaced before the character filter, which turns everything
                ' outside A-Z, a-z, 0-9 and space into a space. This way an accented letter
                ' survives as its plain letter.
                String1 = Replace_CaracteresAcentuados(String1)
                String2 = Replace_CaracteresAcentuados(String2)
                String1 = Replace_NotAllowedCharFor(String1, 1, " ")
                String2 = Replace_NotAllowedCharFor(String2, 1, " ")

                String1 = Trim(String1)
                ' One Replace pass only shortens each run of spaces, so the loop repeats until
                ' no double space remains. The word split below relies on single spaces.
                Do While InStr(1, Trim(String1), "  ", CompareMethod.Text) > 0
                    String1 = Replace(Trim(String1), "  ", " ")
                Loop
                String2 = Trim(String2)
                Do While InStr(1, Trim(String2), "  ", CompareMethod.Text) > 0
                    String2 = Replace(Trim(String2), "  ", " ")
                Loop
                String1 = UCase(String1)
                String2 = UCase(String2)

                ' If either text is empty after cleanup, the result is 0, even when both are
                ' empty.
                If Len(String1) > 0 And Len(String2) > 0 Then

                    'search String2 in String1
                    Dim ArrayWord1() As String
                    Dim ArrayIsEqual1() As Boolean

                    Dim s As String
                    Dim cont1 As Long

                    cont1 = 0
                    ReDim Preserve ArrayWord1(cont1)
                    ReDim Preserve ArrayIsEqual1(cont1)
                    ' Each space opens a new entry. Trim(s) adds nothing for the space itself,
                    ' so with single spaces no entry is empty.
                    For i = 1 To Len(String1)
                        s = Mid(String1, i, 1)
                        If s = " " Then
                            cont1 = cont1 + 1
                            ReDim Preserve ArrayWord1(cont1)
                            ReDim Preserve ArrayIsEqual1(cont1)
                        End If
                        ArrayWord1(cont1) = ArrayWord1(cont1) & Trim(s)
                        ArrayIsEqual1(cont1) = False
                    Next i

                    'search String 1 in string2
                    Dim ArrayWord2() As String
                    Dim cont2 As Long
                    cont2 = 0
                    ReDim Preserve ArrayWord2(cont2)
                    For i = 1 To Len(String2)
                        s = Mid(String2, i, 1)
                        If s = " " Then
                            cont2 = cont2 + 1
                            ReDim Preserve ArrayWord2(cont2)
                        End If
                        ArrayWord2(cont2) = ArrayWord2(cont2) & Trim(s)
                    Next i

                    'já existem 2 arrays
                    'comparar se tamanho é igual
                    If UBound(ArrayWord1) <> UBound(ArrayWord2) Then
                        'normalmente os dois têm de estar bem apuradas e compostos pelo mesmo numero
                        Result = False
                        ' Different word counts give 0, since False converts to 0 in a Long.
                        Exit Function
                    End If

                    'dimensionar como referencia
                    For i = 0 To UBound(ArrayWord1)
                        ' Words match in any order and repeats are not paired off, so "A A B"
                        ' matches "A B B".
                        For j = 0 To UBound(ArrayWord2)
                            If UCase(ArrayWord1(i)) = UCase(ArrayWord2(j)) Then
                                ArrayIsEqual1(i) = True
                            End If
                        Next j
                    Next i

                    'verificar ultimo array
                    For i = 0 To UBound(ArrayIsEqual1)
                        If ArrayIsEqual1(i) = True Then
                            Result = 1
                        Else
                            Result = 0
                            Exit Function
                        End If
                    Next i

                End If

            Case ECompareLevel.Level_7, ECompareLevel.Level_8
                'Strings tem de ser identicas
                'String1 não pode conter mais numeros que String2

                String1 = Replace_CaracteresAcentuados(String1)
                String2 = Replace_CaracteresAcentuados(String2)
                String1 = Replace_NotAllowedCharFor(String1, 1, " ")
                String2 = Replace_NotAllowedCharFor(String2, 1, " ")

                String1 = Trim(String1)
                Do While InStr(1, Trim(String1), "  ", CompareMethod.Text) > 0
                    String1 = Replace(Trim(String1), "  ", " ")
                Loop
                String2 = Trim(String2)
                Do While InStr(1, Trim(String2), "  ", CompareMethod.Text) > 0
                    String2 = Replace(Trim(String2), "  ", " ")
                Loop
                String1 = UCase(String1)
                String2 = UCase(String2)

                If Len(String1) > 0 And Len(String2) > 0 Then

                    'search String2 in String1
                    Dim ArrayWord1() As String
                    Dim ArrayIsEqual1() As Boolean

                    Dim s As String
                    Dim cont1 As Long

                    cont1 = 0
                    ReDim Preserve ArrayWord1(cont1)
                    ReDim Preserve ArrayIsEqual1(cont1)
                    ' The added space makes the last word go through the same length check at
                    ' its closing space. It also leaves one empty entry at the end of each
                    ' array, and that entry matches the empty entry of the other array.
                    String1 = String1 & " "
                    For i = 1 To Len(String1)
                        s = Mid(String1, i, 1)
                        If s = " " Then
                            ' At each space, a word of one or two characters is cleared and
                            ' its slot reused, unless it is numeric. Short particles therefore
                            ' do not count, but a number like 12 does. Example: "RUA DA PAZ
                            ' 12" keeps RUA, PAZ and 12.
                            If Len(ArrayWord1(cont1)) > 2 Or IsNumeric(ArrayWord1(cont1)) Then
                                cont1 = cont1 + 1 'se contiver numero ou tiver comprimento
                            Else
                                ArrayWord1(cont1) = ""  'anular o numero considerado
                            End If
                            ReDim Preserve ArrayWord1(cont1)
                            ReDim Preserve ArrayIsEqual1(cont1)
                        End If
                        ArrayWord1(cont1) = ArrayWord1(cont1) & Trim(s)
                        ArrayIsEqual1(cont1) = False
                    Next i

                    If cont1 > 0 Then
                        cont1 = cont1 - 1 'retirar que o ultimo é adicionado dos espaços vazios
                        If ArrayWord1(cont1) = "" Then
                            'se foi retirado o ultimo, ArrayWord1(cont1) estará vasio , tb se identifica a ultima posicão do array como vazio
                            ReDim Preserve ArrayWord1(cont1)
                            ReDim Preserve ArrayIsEqual1(cont1)
                        End If
                    End If

                    'search String 1 in string2
                    Dim ArrayWord2() As String
                    Dim cont2 As Long
                    cont2 = 0
                    ReDim Preserve ArrayWord2(cont2)
                    String2 = String2 & " "
                    For i = 1 To Len(String2)
                        s = Mid(String2, i, 1)
                        If s = " " Then
                            If Len(ArrayWord2(cont2)) > 2 Or IsNumeric(ArrayWord2(cont2)) Then
                                cont2 = cont2 + 1 'se o numero é maior de 2 ou númerico, avançar numeros consideramos
                            Else
                                ArrayWord2(cont2) = "" 'senao apagar o número
                            End If
                            ReDim Preserve ArrayWord2(cont2)
                        End If
                        ArrayWord2(cont2) = ArrayWord2(cont2) & Trim(s)
                    Next i

                    If cont2 > 0 Then
                        cont2 = cont2 - 1 'retirar que o ultimo é adicionado dos espaços vazios
                        If ArrayWord2(cont2) = "" Then
                            'se foi retirado o ultimo cont2 e ArrayWord2(cont2) estará vasio, apagar ultima posicão
                            ReDim Preserve ArrayWord2(cont2)
                        End If
                    End If

                    'já existem 2 arrays, tal como o array 1 tem de ser igual ou menor que o array 2
                    'comparar se tamanho é igual
                    i = UBound(ArrayWord1)
                    ' If every word of String1 was dropped, only the empty slot is left and
                    ' the upper bound is 0, so the result is 0. String1 may hold fewer kept
                    ' words than String2 but never more.
                    If UBound(ArrayWord1) > UBound(ArrayWord2) Or UBound(ArrayWord1) <= 0 Then
                        'não pode ser maior nem vazio
                        Result = False
                        Exit Function
                    End If

                    'se contem ao menos um elemento e tem todos os membros de A encontrados em B
                    'dimensionar como referencia
                    For i = 0 To UBound(ArrayWord1)
                        For j = 0 To UBound(ArrayWord2)
                            If UCase(ArrayWord1(i)) = UCase(ArrayWord2(j)) Then
                                ArrayIsEqual1(i) = True
                                ' One match is enough to mark the word, so the search stops at
                                ' the first one.
                                Exit For
                            End If
                        Next j
                    Next i

                    'verificar ultimo array
                    For i = 0 To UBound(ArrayIsEqual1)
                        If ArrayIsEqual1(i) = True Then
                            Result = Result + 1
                        ElseIf CompareLevel = ECompareLevel.Level_7 Then
                            Result = 0
                            Exit Function
                        End If
                    Next i

                End If

            Case ECompareLevel.Level_9
                'Strings não tem de ser identicas
                'String1 pode conter mais números que String2

                String1 = Replace_CaracteresAcentuados(String1)
                String2 = Replace_CaracteresAcentuados(String2)
                String1 = Replace_NotAllowedCharFor(String1, 1, " ")
                String2 = Replace_NotAllowedCharFor(String2, 1, " ")

                String1 = Trim(String1)
                Do While InStr(1, Trim(String1), "  ", CompareMethod.Text) > 0
                    String1 = Replace(Trim(String1), "  ", " ")
                Loop
                String2 = Trim(String2)
                Do While InStr(1, Trim(String2), "  ", CompareMethod.Text) > 0
                    String2 = Replace(Trim(String2), "  ", " ")
                Loop
                String1 = UCase(String1)
                String2 = UCase(String2)

                If Len(String1) > 0 And Len(String2) > 0 Then

                    'search String2 in String1
                    'ArrayWord1 - palavras da String1
                    Dim ArrayWord1() As String
                    'ArrayIsEqual - para cada palvarar de ArrayWord1 se foi consequente
                    Dim ArrayIsEqual1() As Boolean
                    'para cada caracter obtido guardar uma string que vai buscando caracter a caracter
                    Dim s As String
                    'numero de menbros adicionados ao array
                    Dim cont1 As Long

                    'inicializar primeira posicao com 0
                    cont1 = 0
                    ReDim Preserve ArrayWord1(cont1)
                    ReDim Preserve ArrayIsEqual1(cont1)
                    'adicionar um caracter " " a string1 para garantir que faz a comparação com espaços na adição do caracter na ultima palavra
                    String1 = String1 & " "
                    For i = 1 To Len(String1)
                        s = Mid(String1, i, 1)
                        'se o caracter for um espaço (32)
                        If s = " " Then
                            If Len(ArrayWord1(cont1)) > 2 Or IsNumeric(ArrayWord1(cont1)) Then
                                cont1 = cont1 + 1 'se contiver numero ou tiver comprimento
                            Else
                                ArrayWord1(cont1) = ""  'anular o numero considerado
                            End If
                            'criar nova linha do array
                            ReDim Preserve ArrayWord1(cont1)
                            ReDim Preserve ArrayIsEqual1(cont1)
                        End If
                        'limpar posicao atual e adicionar letra
                        ArrayWord1(cont1) = ArrayWord1(cont1) & Trim(s)
                        ArrayIsEqual1(cont1) = False 'a Pos: cont1 não foi consequente
                    Next i

                    'se tem um/varios ' ' na ultima posicao
                    If cont1 > 0 Then
                        cont1 = cont1 - 1 'diminuir o numero 
                        If ArrayWord1(cont1) = "" Then
                            ReDim Preserve ArrayWord1(cont1)
                            ReDim Preserve ArrayIsEqual1(cont1)
                        End If
                    End If

                    'search String 1 in string2
                    Dim ArrayWord2() As String
                    Dim cont2 As Long
                    cont2 = 0
                    ReDim Preserve ArrayWord2(cont2)
                    String2 = String2 & " "
                    For i = 1 To Len(String2)
                        s = Mid(String2, i, 1)
                        If s = " " Then
                            If Len(ArrayWord2(cont2)) > 2 Or IsNumeric(ArrayWord2(cont2)) Then
                                cont2 = cont2 + 1 'se o numero é maior de 2 ou númerico, avançar numeros consideramos
                            Else
                                ArrayWord2(cont2) = "" 'senao apagar o número
                            End If
                            ReDim Preserve ArrayWord2(cont2)
                        End If
                        ArrayWord2(cont2) = ArrayWord2(cont2) & Trim(s)
                    Next i

                    'se tem um/varios ' ' na ultima posicao
                    If cont2 > 0 Then
                        cont2 = cont2 - 1 'diminuir o numero 
                        If ArrayWord2(cont2) = "" Then
                            ReDim Preserve ArrayWord2(cont2)
                        End If
                    End If

                    'já existem 2 arrays
                    'comparar se tamanho é igual
                    i = UBound(ArrayWord1)
                    ' Level 9 needs the same number of kept entries on both sides. After that,
                    ' every word of String1 must appear somewhere in String2. The result is
                    ' the count of matched entries, or 0.
                    If UBound(ArrayWord1) <> UBound(ArrayWord2) Then
                        'normalmente os dois têm de estar bem apuradas e compostos pelo mesmo numero
                        Result = False
                        Exit Function
                    End If

                    'verificar se cada array contem ao menos um elemento e se todos os membros de 1 existem em 2, senao não são os mesmos
                    'dimensionar como referencia
                    For i = 0 To UBound(ArrayWord1)
                        For j = 0 To UBound(ArrayWord2)
                            If UCase(ArrayWord1(i)) = UCase(ArrayWord2(j)) Then
                                ArrayIsEqual1(i) = True 'cada elemento de A, fica a true se é identico a B
                                Exit For 'como proximo i é igual
                            End If
                        Next j
                    Next i

                    'verificar ultimo array
                    For i = 0 To UBound(ArrayIsEqual1)
                        If ArrayIsEqual1(i) = True Then
                            Result = Result + 1
                        Else
                            Result = 0
                            Exit Function
                        End If
                    Next i

                End If

        End Select

Sai:
        SmartStringCompare = Result
        Exit Function

Erro:
        Resume Sai
    End Function

    'aux procedure
    Private Function Replace_CaracteresAcentuados(ByVal str As String) As String
        ' On error, the text converted up to that point is returned.
        On Error GoTo errExit

        Dim Res As String = str
        Dim i As Long
        Dim acode As Integer
        Dim s As String = Nothing

        For i = 1 To Len(str)
            acode = Asc(Mid(str, i, 1))
            ' Only characters outside printable ASCII are looked at. Asc uses the system ANSI
            ' code page, so the mapping of codes 192 to 255 to plain letters depends on it.
            ' Codes not listed stay as they are.
            If acode < 32 Or acode > 126 Then
                Dim IsOK As Boolean = True
                Select Case acode
                    Case 192 To 198 : s = "A"
                    Case 199 : s = "C"
                    Case 200 To 203 : s = "E"
                    Case 204 To 207 : s = "I"
                    Case 209 : s = "N"
                    Case 210 To 214 : s = "O"
                    Case 217 To 220 : s = "U"
                    Case 221 : s = "Y"
                    Case 224 To 230 : s = "a"
                    Case 231 : s = "c"
                    Case 232 To 235 : s = "e"
                    Case 236 To 239 : s = "i"
                    Case 241 : s = "n"
                    Case 242 To 246 : s = "o"
                    Case 249 To 252 : s = "u"
                    Case 253, 255 : s = "y"
                    Case 32 : s = s
                    Case Else : IsOK = False
                End Select
                ' Replace changes every occurrence of that character at once, so later repeats
                ' of it in the loop change nothing.
                If IsOK Then Res = Replace(Res, Chr(acode), s)
            End If
        Next

errExit:
        ' - Return the value into the Function's name
        Replace_CaracteresAcentuados = Res
        Exit Function
    End Function

    Private Function Replace_NotAllowedCharFor(ByVal Str2Process As String, ByVal AlphaNumericCharForSpace As Integer, ByVal ReplacementChar As String) As String
        On Error GoTo Erro

        'AlphaNumericCharForSpace 
        '1 - Para Todas as Strings
        '2 - Para Campo Letras
        '3 - Para Campo Numeros
        '......................................................................

        Dim newSearch As String
        Dim newSearchAsc As String
        Dim newSearchAccepted As String
        Dim LenSearch As Long
        Dim i As Long

        ' The input is kept unchanged so the error path can return it.
        newSearch = Str2Process
        Replace_NotAllowedCharFor = ""

        LenSearch = Len(Str2Process)
        For i = 1 To LenSearch

            newSearchAsc = Asc(Mid(Str2Process, i, 1))
            newSearchAccepted = False
            ' Mode 1 keeps letters, digits and spaces, mode 2 letters and spaces, mode 3
            ' digits and spaces. Any other mode accepts nothing, so every character is
            ' replaced.
            Select Case AlphaNumericCharForSpace
                'Para Campo Letras
                Case 2
                    If (newSearchAsc >= 65 And newSearchAsc <= 90) Or (newSearchAsc >= 97 And newSearchAsc <= 122) Or (newSearchAsc = 32) Then newSearchAccepted = True
                Case 3
                    If (newSearchAsc >= 48 And newSearchAsc <= 57) Or (newSearchAsc = 32) Then newSearchAccepted = True
                Case 1
                    If (newSearchAsc >= 65 And newSearchAsc <= 90) Or (newSearchAsc >= 97 And newSearchAsc <= 122) Or (newSearchAsc >= 48 And newSearchAsc <= 57) Or (newSearchAsc = 32) Then newSearchAccepted = True
            End Select

            ' Each rejected character becomes ReplacementChar, so with a one-character
            ' replacement the output keeps the input length. Example: "RUA,NORTE" becomes "RUA
            ' NORTE".
            If newSearchAccepted Then
                'aceitar cada caracter 
                Replace_NotAllowedCharFor = Replace_NotAllowedCharFor & Mid(Str2Process, i, 1)
            Else
                'substituir cada caracter invalido pela replacementChar
                Replace_NotAllowedCharFor = Replace_NotAllowedCharFor & ReplacementChar
            End If
        Next
        Exit Function

Sai:
        Replace_NotAllowedCharFor = newSearch
        Exit Function

' This is reached only on a runtime error. A message box is shown and the unprocessed input is
' returned through Sai.
Erro:
        MsgBox("Erro (Replace_NotAllowedCharFor) : " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Atenção")
        Resume Sai

    End Function

End Module
