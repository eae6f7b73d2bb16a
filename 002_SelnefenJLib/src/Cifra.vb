''' <summary>
''' Cifrar passes a string to the private JCifrar, which appends two spaces and hands it by
''' reference to the native JCifraJG in JLIB2000. The routine rewrites the buffer and returns a
''' length, which truncates the result. Empty input or any exception yields "".
''' </summary>
Public Class Cifra
    Declare Function JCifraJG Lib "JLIB2000" (ByRef theStr As String) As Integer

    Public Function Cifrar(ByVal theStr As String) As String
        Try
            Return JCifrar(theStr)
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Private Function JCifrar(ByVal Palavra As String) As String
        Try

            If Len(Palavra) = 0 Then JCifrar = "" : Exit Function

            Palavra = Palavra + "  "

            Dim TamOld As Long = Len(Palavra)
            Dim TamNew As Long = JCifraJG(Palavra)
            JCifrar = Left(Palavra, TamNew)

        Catch ex As Exception
            Return ""
        End Try
    End Function
End Class
