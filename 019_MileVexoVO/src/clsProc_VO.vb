Public Class clsProc_VO
    ''' <summary>Filter of the case list: folder, lawyer, archived ones too, free SQL, number or description.</summary>
    Class clsProcFind_VO
        Public Property Id_Pasta As Long
        Public Property Id_Adv As Long
        Public Property Historico As Boolean
        Public Property freeFilter As String
        Public Property orNumero As String
        Public Property orDes As String
    End Class
End Class
