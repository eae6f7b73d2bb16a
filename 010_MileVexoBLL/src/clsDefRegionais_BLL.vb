''' <summary>
''' Holds a SQL connection string in a property; the class has no other members.
''' </summary>
Public Class clsDefRegionais_BLL
    Private _SQLConnectionString As String

    Public Property SQLConnectionString() As String
        Get
            Return _SQLConnectionString
        End Get
        Set(ByVal value As String)
            _SQLConnectionString = value
        End Set
    End Property

End Class
