Imports Microsoft.SqlServer.Server
Imports System.Data.SqlTypes

Public Class UserDefinedFunctions
    Const CHAVE As String = "CHAVE_SECRETA_AQUI"

    <SqlFunction()> _
    Public Shared Function Cifra(ByVal Palavra As String) As SqlString

        Dim Texto$, ChaveFixa$, ChaveVariavel$, TextoCodificado$, _
            CaracterAsc$, ChaveAsc$, II&, ChaveTam&, TextoTam&
        Dim CodigoSomado As Byte, retorno$
        Dim comArroba As Boolean

        On Error GoTo Saida

        retorno = ""

        ChaveVariavel = ""
        TextoCodificado = ""
        CaracterAsc = ""
        ChaveAsc = ""
        Palavra = RTrim(Palavra)
        If Len(Palavra) = 0 Then
            Cifra = ""
            Exit Function
        ElseIf InStr(1, Palavra, "@@") = Len(Palavra) - 1 And Len(Palavra) - 1 > 0 Then
            Palavra = Left(Palavra, Len(Palavra) - 2)
            comArroba = False
        Else
            comArroba = True
        End If
        If Len(Palavra) <= 0 Or Len(CHAVE) <= 0 Then Cifra = "-1"

        ChaveTam = Len(CHAVE)
        TextoTam = Len(Palavra)
        ChaveFixa = CHAVE
        Texto = Palavra

        For II = 1 To TextoTam
            ChaveAsc = Left(Texto, 1)
            Texto = Right(Texto, Len(Texto) - 1)
            If Len(ChaveFixa) <> 0 Then
                ChaveVariavel = Left(ChaveFixa, 1)
                ChaveFixa = Right(ChaveFixa, Len(ChaveFixa) - 1)
            Else
                ChaveFixa = CHAVE 'Se acabar a chave retorna ao inicio
            End If
            'AquI efetua a soma do caractere codigo com o da chave
            If Asc(ChaveAsc) <> Asc(ChaveVariavel) Then
                CodigoSomado = CByte(Asc(ChaveAsc)) Xor CByte(Asc(ChaveVariavel))
            Else
                CodigoSomado = Asc(ChaveAsc)
            End If
            TextoCodificado = TextoCodificado & Chr(CodigoSomado)
        Next

        If comArroba Then TextoCodificado = TextoCodificado & "@@"

Saida:
        retorno = TextoCodificado

        Return New SqlString(retorno)
    End Function

End Class
