''' <summary>
''' A combo item: the text shown (Desc) and its id. Id and IdValue give the same id (the code reads
''' both); Id and Desc are properties so that data binding (ValueMember/DisplayMember) finds them.
''' </summary>
Public Class cItemData

    Public Property Desc As String
    Public Property Id As Long

    Public Sub New(ByVal theDesc As String, ByVal theId As Object)
        Desc = theDesc
        Id = CLng(Val(CStr(If(IsDBNull(theId) OrElse theId Is Nothing, 0, theId))))
    End Sub

    Public ReadOnly Property IdValue As Long
        Get
            Return Id
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return Desc
    End Function

End Class
