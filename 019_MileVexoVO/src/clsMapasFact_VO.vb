Public Class clsMapasFact_VO
    ''' <summary>Filter of the billing maps: client (0 = all), period, and which documents.</summary>
    Class clsMapasFactFind_VO
        Public Property Id_Cliente As Long
        Public Property DataInicio As String
        Public Property DataFim As String
        Public Property DocFact As Boolean
        Public Property DocProforma As Boolean
    End Class
End Class
