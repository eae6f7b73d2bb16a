''' <summary>
''' The batch of injunctions in memory, as M_Export2XML writes it and 023 fills it. Arrays are used
''' from index 1. Values are kept as the text the XML takes (decimals with ".", dates yyyy-MM-dd,
''' true/false).
''' </summary>
Public Class clsInjuncoesMemStruct

    ''' <summary>How a requerido is notified; 0 (none of these) writes no notification.</summary>
    Public Enum eTipoNotificacao
        notifTribunal = 1
        notifMandatario = 2
        notifSolicitador = 3
    End Enum

    Public Structure sDadosEntidade
        Dim NIF As String
        Dim BI As String
        Dim Nome As String
        Dim Morada As String
        Dim MoradaComplemento As String
        Dim CP4 As String
        Dim CP3 As String
        Dim CPLocalidade As String
        Dim Telefone As String
        Dim Fax As String
        Dim Email As String
    End Structure

    ''' <summary>A lawyer (mandatário) or an enforcement agent (solicitador), with the professional licence.</summary>
    Public Structure sDadosProfissional
        Dim DadosEntidade As sDadosEntidade
        Dim Cedula As String
    End Structure

    Public Structure sRequerente
        Dim DadosEntidade As sDadosEntidade
        Dim DadosMandatario As sDadosProfissional
    End Structure

    Public Structure sRequerido
        Dim NIF As String
        Dim BI As String
        Dim Nome As String
        Dim Morada As String
        Dim MoradaComplemento As String
        Dim CP4 As String
        Dim CP3 As String
        Dim CPLocalidade As String
        Dim Telefone As String
        Dim Fax As String
        Dim Email As String
        Dim domicilioConvencionado As String
        Dim TipoNotificacao As eTipoNotificacao
        Dim SolicitadorExecucao As sDadosProfissional
        ''' <summary>The person's id in the database (023).</summary>
        Dim Id As Long
        Dim isCliente As Boolean
        Dim isIntervPasta As Boolean
    End Structure

    Public Structure sInjuncao
        Dim NumSeq As String
        Dim nReferencia As String
        Dim Capital As String
        Dim Juros As String
        Dim JurosTaxa As String
        Dim JurosData As String
        Dim OutroValor As String
        Dim TaxaJustica As String
        Dim CausaPedir As String
        Dim ContratoData As String
        Dim ContratoDataInicio As String
        Dim ContratoDataFim As String
        Dim NotifEmail As String
        Dim TipoTransaccaoComercial As String
        Dim Distribuicao As String
        Dim DistribCodTrib As String
        Dim ComplementoCausaPedir As String
        ''' <summary>1: contract not made with a consumer; 2: consumer contract with general clauses; other: consumer contract without.</summary>
        Dim CelContrato As Integer
        Dim Requeridos() As sRequerido
        ''' <summary>The case ([PROC].ID_PROC) the injunction comes from (023).</summary>
        Dim Id_Proc As Long
    End Structure

    Public Structure sResumoTaxa
        Dim TaxaQuantidade As String
        Dim TaxaValor As String
    End Structure

    Public Structure sInjuncoesExport
        Dim Requerente As sRequerente
        Dim Injuncoes() As sInjuncao
        Dim ResumoTaxas() As sResumoTaxa
    End Structure

End Class
