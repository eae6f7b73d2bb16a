Public Class clsDiligencias_VO
    ''' <summary>DET.TIPO: a task of a folder (a TAREFAS row) or an act of a case (an ACTOS row).</summary>
    Public Enum eTarefaActo
        TarefaNaoRegistada = 1
        ActoRegistado = 2
    End Enum
    ''' <summary>One time entry (a DET row); ID_PastaProcesso is the folder of a task or the case of an act.</summary>
    Class clsDiligenciasData_VO
        Public Property ID_DET As Long
        Public Property ID_T_DET As Long
        Public Property ID_PESSOA As Long
        Public Property ID_DET_T_T As Long
        Public Property TIPO As eTarefaActo
        Public Property Des As String
        Public Property Observacoes As String
        Public Property ID_TEMPO As Long
        Public Property DURACAOTOTAL As Double
        Public Property VALORTOTAL As Double
        Public Property T1DATAHORA As Double
        Public Property T2DATAHORA As Double
        Public Property T3DATAHORA As Double
        Public Property T4DATAHORA As Double
        Public Property DATAHORA As Double
        Public Property NOT_RELEVANT As Integer
        Public Property ID_PastaProcesso As Long
    End Class
End Class
