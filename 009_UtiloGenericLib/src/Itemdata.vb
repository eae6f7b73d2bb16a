''' <summary>
''' Pairs any value in Valor with a text in Descricao, and ToString returns Descricao, so the object
''' shows as that text while Valor stays readable.
''' </summary>
Public Class ItemData
    Public Valor As Object
    Public Descricao As String

    Public Sub New(ByVal NovoValor As Object, ByVal NovaDescricao As String)
        Valor = NovoValor
        Descricao = NovaDescricao
    End Sub

    Public Overrides Function ToString() As String
        Return Descricao
    End Function
End Class
