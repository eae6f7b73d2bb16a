Public Class clsPastas_VO
    ''' <summary>Filter of the folder list: client, lawyer, archived ones too, free SQL, number or description.</summary>
    Class clsPastasFind_VO
        Public Property Id_Cliente As Long
        Public Property Id_Adv As Long
        Public Property Historico As Boolean
        Public Property freeFilter As String
        Public Property orNumero As String
        Public Property orDes As String
    End Class
End Class
