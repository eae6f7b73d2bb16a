Public Class clsClientes_VO
    ''' <summary>Text searched in the client's name or number ("" = all).</summary>
    Class clsClientesFind_VO
        Public Property orDes As String
    End Class
End Class
