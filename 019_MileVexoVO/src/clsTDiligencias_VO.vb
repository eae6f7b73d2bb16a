Public Class clsTDiligencias_VO
    ''' <summary>Filter of the task types (T_DET): description, reference and kind (PADRAO).</summary>
    Class clsTDiligenciasFind_VO
        Public Property Des As String
        Public Property REF As String
        Public Property TarefaActo As clsDiligencias_VO.eTarefaActo
    End Class
End Class
