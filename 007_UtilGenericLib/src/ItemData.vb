''' <summary>
''' Pairs a value with display text. ToString returns Descricao so list controls show the text while
''' Valor stays with the item.
''' </summary>
Public Class ItemData
	'CLASSES E TIPOS DECLARADOS
	Public	Valor 	   As Object
	Public	Descricao   As String
	
	'CONSTRUTOR DA CLASSE
	Public Sub New(NovoValor As Object,NovaDescricao As String)
		Valor = NovoValor
		Descricao = NovaDescricao
	End Sub
	
	'SOBRECARGA DO MÉTODO ToString
	Overrides Function ToString() As String
		Return Descricao
	End Function


End Class
