''' <summary>
''' Pairs any value with a caption; ToString returns the caption, so lists display the text.
''' </summary>
Public Class cItemData
    Public Valor
    Public Descricao As String

    Public Sub New(ByVal NovoValor As Object, ByVal NovaDescricao As String)
        Valor = NovoValor
        Descricao = NovaDescricao
    End Sub

    Public Overrides Function ToString() As String
        Return Descricao
    End Function
End Class
