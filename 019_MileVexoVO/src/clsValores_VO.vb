''' <summary>
''' Groups the objects used to look up, calculate and store cost and charge values. Two find classes
''' carry client, folder, process and detail ids; clsMetodoCalculoValorFind_VO adds the user, the
''' method and tier flags. In clsValoresData_VO, every Custo field has a Cobrar twin of the same
''' type, so both sides hold their own movement flag and id, value, VAT, totals, and
''' converted-currency fields. clsCalculoValorTotal_VO and clsValoresCobrarPadrao both split
''' duration into DD, HH and MM. They differ in type, since Duracao is Integer versus String and
''' Valor is Double versus Decimal, so moving data between them needs explicit conversion. The
''' nested clsDelete_VO has the same name as the top-level class.
''' </summary>
Public Class clsValores_VO
    Class clsMetodoCalculoValorFind_VO
        Public Property IdDet As Long
        Public Property MetodoCalculo As Long
        Public Property IsValorPasta As Boolean
        Public Property IdCliente As Long
        Public Property IdPasta As Long
        Public Property IdProc As Long
        Public Property IdUtiliza As Long
        Public Property UseEscaloes As Boolean
    End Class
    Class clsValoresFind_VO
        Public Property IdDet As Long
        Public Property IdCliente As Long
        Public Property IdPasta As Long
        Public Property IdProc As Long
    End Class
    Class clsValoresData_VO
        Public Property IdDet As Long
        Public Property IdCusto As Long
        Public Property IdTempo As Long
        Public Property IdPasta As Long
        Public Property IdCliente As Long
        Public Property Data As String
        Public Property IdTMov As Long
        Public Property Des As String
        Public Property AuxFacturado As Integer
        Public Property AuxExecutado As Integer
        Public Property CustoGerarMovimento As Boolean
        Public Property CustoIdMov As Long
        ''' <summary>
        ''' A price with cents, such as 12.5, is kept as it is.
        ''' </summary>
        Private _CustoValor As Double
        Public Property CustoValor As Double
            Get
                Return _CustoValor
            End Get
            Set(value As Double)
                _CustoValor = value
            End Set
        End Property
        Public Property CustoFixo As Long
        Public Property CustoIVA As Double
        Public Property CustoDuracaoTotal As Long
        Public Property CustoValorTotal As Double
        Public Property CustoDataHora As Long
        Public Property CustoAuxQT As Integer
        Public Property CustoAuxTotal As Integer
        Public Property CustoAuxDataHora As Double
        Public Property CustoExtValorFinal As Double
        Public Property CustoExtIdDefRegMon As Long
        Public Property CustoExtValorConversao As Double
        Public Property CustoExtValorTotal As Double
        Public Property CobrarGerarMovimento As Boolean
        Public Property CobrarIdMov As Long
        ''' <summary>
        ''' Same rule as CustoValor: 12.5 reads back as 12.5.
        ''' </summary>
        Private _CobrarValor As Double
        Public Property CobrarValor As Double
            Get
                Return _CobrarValor
            End Get
            Set(value As Double)
                _CobrarValor = value
            End Set
        End Property
        Public Property CobrarFixo As Long
        Public Property CobrarIVA As Double
        Public Property CobrarDuracaoTotal As Long
        Public Property CobrarValorTotal As Double
        Public Property CobrarDataHora As Long
        Public Property CobrarAuxQT As Integer
        Public Property CobrarAuxTotal As Integer
        Public Property CobrarAuxDataHora As Double
        Public Property CobrarExtValorFinal As Double
        Public Property CobrarExtIdDefRegMon As Long
        Public Property CobrarExtValorConversao As Double
        Public Property CobrarExtValorTotal As Double
    End Class
    Class clsCalculoValorTotal_VO
        Public Property Valor As Double
        Public Property MetodoCalculo As Integer
        Public Property QT As Integer
        Public Property Duracao As Integer
        Public Property DD As Integer
        Public Property HH As Integer
        Public Property MM As Integer
        Public Property DifTempo As Integer
    End Class
    Class clsDelete_VO
        Property IdCusto As Long
        Property SafeDelete As Boolean
    End Class
    Class clsValoresCobrarPadrao
        Public Property Duracao As String
        Public Property MM As Integer
        Public Property HH As Integer
        Public Property DD As Integer
        Public Property QT As Integer
        Public Property Tipo As Integer
        Public Property Calculo As Integer
        Public Property Valor As Decimal
    End Class
End Class
