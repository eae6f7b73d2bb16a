Module M_OpcoesExportacao
    Public OpcoesExportacao As sOpcoesExportacao
    ''' <summary>
    ''' Module-level Boolean fields start as False, so every export option is off until something
    ''' sets it.
    ''' </summary>
    Public Structure sOpcoesExportacao
        ' Determina se a taxa de justiça é automaticamente calculada para todas as pessoas
        ' se foi encontrado o seguinte par <idpessoa,valor>  pessoa tem taxa calculada
        Dim CalcularTaxaJustica_Todas As Boolean

        ' Determina que a taxa de justiça é automaticamente calculada para todas as pessoas que não tenham valor preenchido.
        Dim CalcularTaxaJustica_ValoresNPreenchidos As Boolean

        ' Não incluir as taxas (ValorPagoTaxaJustica), para efeitos de validação mas não para casos de inclusão
        'ao serviço - a taxa tem que ser obrigatoriamente decalculada
        Dim ValidarTaxaJustica As Boolean

        ' Determina a exclusão de campos opcionais com valores inválidos. Esta exclusão apenas é efectuada quando o validador
        ' assim o permitir.
        Dim ExcluirCamposOpcionais_Todos As Boolean
        ' Determina a exclusão de campos com valores inválidos
        Dim ExcluirCamposOpcionais_ValoresInvalidos As Boolean
    End Structure
End Module
