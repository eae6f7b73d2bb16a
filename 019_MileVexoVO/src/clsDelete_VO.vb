''' <summary>
''' Carries one SafeDelete flag, which is False until it is set.
''' </summary>
Public Class clsDelete_VO
    Property SafeDelete As Boolean
End Class
