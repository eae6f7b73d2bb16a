''' <summary>
''' Pairs a display text with a separate data value, so a list or combo box shows the text through
''' ToString while code reads the stored value back through ItemData.
''' </summary>
Public Class clsItem
    '--declaração variaveis globais
    Private ItemText As String
    Private ItemID As String

    Public Property DisplayText() As String
        Get
            Return Me.ItemText
        End Get
        Set(ByVal value As String)
            Me.ItemText = value
        End Set
    End Property

    Public Property ItemData() As String
        Get
            Return Me.ItemID
        End Get
        Set(ByVal value As String)
            Me.ItemID = value
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return Me.ItemText
    End Function
End Class
