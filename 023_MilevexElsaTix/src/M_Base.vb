''' <summary>
''' Holds the program's shared global state: connection and path strings, the export data, the lists
''' of export warnings and errors, and a table of validation rules per field. Fill_InfoValidator
''' writes fixed rules into InfoValidator. Go_ValidateInfo then checks one text value against one
''' sDimValidate rule. Fill_InfoValidator must run before InfoValidator's rules are passed to
''' Go_ValidateInfo. Until then every rule has default values: Datatype edt_String and MinVal =
''' MaxVal = 0, so any non-empty value fails the length check. Both functions catch their own
''' exceptions and pass the routine name and exception text to ProcessError.
''' </summary>
Module M_Base
    ' Constantes conexão BD
    Public _ConnectionString As String
    Public _LogPath As String
    Public _RemotePath As String
    Public _DocPath As String
    Public _SaveAsPath As String
    Public _InjuncoesExportPath As String

    ' Estrutura de dados para exportação
    Public Data2Export As MileVex.Injuncoes2XML.clsInjuncoesMemStruct.sInjuncoesExport
    ''' <summary>
    ''' Both arrays are declared without bounds, so they are Nothing until dimensioned, and any code
    ''' that reads them must handle that.
    ''' </summary>
    Public aListaWarningsExportacao() As tListaWarningsErrorsExportacao
    Public aListaErrorsExportacao() As tListaWarningsErrorsExportacao
    Public TagReferenciaWarning As String

    ''' <summary>
    ''' Holds one rule per field, written by Fill_InfoValidator. Fill_InfoValidator assigns a
    ''' Datatype and MandatoryField to every member of sInfoValidator.
    ''' </summary>
    Public InfoValidator As sInfoValidator
    Public idutilizador_corrente As Long

    Public Enum eTipoEntidade
        ete_Indefinido
        ete_Requerente
        ete_Requerido
        ete_Mandatario
        ete_Solicitador
    End Enum

    Public Enum eWarningErrorTipo
        ewet_Error
        ewet_Warning
    End Enum

    Public Enum eTipoErrorProcess
        ShowMessage
        WriteLog
    End Enum

    ''' <summary>
    ''' Selects the branch taken in Go_ValidateInfo. edt_String is the first member (value 0), so it
    ''' is the default for any rule that was never filled.
    ''' </summary>
    Public Enum eDataType
        edt_String
        edt_Numeric
        edt_Date
        edt_Boolean
    End Enum

    ''' <summary>
    ''' The meaning of MinVal and MaxVal depends on Datatype. For numbers they bound the value given
    ''' by Val, for strings they bound the length, and for dates and booleans they are ignored.
    ''' MinNumericLenght applies only to numbers, with 0 turning it off. AllowSpaces applies only to
    ''' numbers and strings.
    ''' </summary>
    Public Structure sDimValidate
        Dim MinVal As Long
        Dim MaxVal As Long
        Dim Datatype As eDataType
        Dim MandatoryField As Boolean
        Dim MinNumericLenght As Integer
        Dim AllowSpaces As Boolean
    End Structure
    Public Structure sInfoValidator
        ' Parte 1
        Dim NIF As sDimValidate
        Dim BI As sDimValidate
        Dim NOME As sDimValidate
        Dim MORADA As sDimValidate
        Dim MORADACOMPLEMENTO As sDimValidate
        Dim CP4 As sDimValidate
        Dim CP3 As sDimValidate
        Dim CPLOCALIDADE As sDimValidate
        Dim TELEFONE As sDimValidate
        Dim FAX As sDimValidate
        Dim EMAIL As sDimValidate
        Dim CEDULAMandatario As sDimValidate
        Dim CEDULASolicitador As sDimValidate
        Dim distribCodTrib As sDimValidate
        Dim enumCausaPedir As sDimValidate
        Dim NumSeq As sDimValidate
        Dim nReferencia As sDimValidate
        Dim Capital As sDimValidate
        Dim Juros As sDimValidate
        Dim JurosTaxa As sDimValidate
        Dim JurosData As sDimValidate
        Dim OutroValor As sDimValidate
        Dim TaxaJustica As sDimValidate
        Dim ContratoData As sDimValidate
        Dim ContratoDataInicio As sDimValidate
        Dim ContratoDataFim As sDimValidate
        Dim NotifEmail As sDimValidate
        Dim TipoTransaccaoComercial As sDimValidate
        Dim Distribuicao As sDimValidate
        Dim ComplementoCausaPedir As sDimValidate
        Dim TaxaValor As sDimValidate
        Dim TaxaQuantidade As sDimValidate
        Dim domicilioConvencionado As sDimValidate

        ' Parte 3 e 4
        Dim NIB As sDimValidate
        Dim CelContrato As sDimValidate
    End Structure

    ''' <summary>
    ''' One entry in the warning or error lists. It also holds a Windows Forms TreeNode, so an entry
    ''' can be tied to a node in a tree view.
    ''' </summary>
    Public Structure tListaWarningsErrorsExportacao
        Dim Referencia As String
        Dim PreInfo As String
        Dim Info As String
        Dim WarningErro As String
        Dim WarningErrorNode As System.Windows.Forms.TreeNode
    End Structure

    ''' <summary>
    ''' Starts from True and sets False on the first failed check. An empty string passes for every
    ''' type unless MandatoryField is set. If an exception is caught, ProcessError is called and the
    ''' value reached so far is returned.
    ''' </summary>
    Public Function Go_ValidateInfo(ByVal Info2Validate As String, ByVal ValidatorInfo As sDimValidate) As Boolean
        Dim ReturnValue As Boolean = True

        Try
            With ValidatorInfo
                Select Case .Datatype
                    Case eDataType.edt_Numeric
                        If Info2Validate <> "" Then
                            ' Or evaluates all three tests. Val reads only the leading numeric
                            ' part, while IsNumeric checks the whole string. For example, "12a"
                            ' gives Val 12, which is inside most ranges, but IsNumeric rejects it.
                            ' For CP4, "0999" gives Val 999, which is below 1000, so it fails.
                            If Val(Info2Validate) < .MinVal Or Val(Info2Validate) > .MaxVal Or Not (IsNumeric(Info2Validate)) Then
                                ReturnValue = False
                            ElseIf (.MinNumericLenght > 0 And (Len(Info2Validate) < .MinNumericLenght)) Then
                                ReturnValue = False
                            ElseIf Not (.AllowSpaces) Then
                                ' InStr returns the 1-based position or 0, and any non-zero result
                                ' converts to True, so a space anywhere rejects the value.
                                If InStr(Info2Validate, " ", CompareMethod.Text) Then
                                    ReturnValue = False
                                End If
                            End If
                        Else
                            If .MandatoryField Then
                                ReturnValue = False
                            End If
                        End If
                    Case eDataType.edt_String
                        If Info2Validate <> "" Then
                            ' Here MinVal and MaxVal bound the string length. For NOME (5..80),
                            ' "Ana" has length 3 and fails.
                            If (Len(Info2Validate) < .MinVal) Or (Len(Info2Validate) > .MaxVal) Then
                                ReturnValue = False
                            ElseIf Not (.AllowSpaces) Then
                                If InStr(Info2Validate, " ", CompareMethod.Text) Then
                                    ReturnValue = False
                                End If
                            End If
                        Else
                            If .MandatoryField Then
                                ReturnValue = False
                            End If
                        End If
                    Case eDataType.edt_Date
                        If Info2Validate <> "" Then
                            ' IsDate accepts any text convertible to a date under the current
                            ' culture. No range is checked, and the rule's MinVal and MaxVal play
                            ' no part.
                            If Not (IsDate(Info2Validate)) Then
                                ReturnValue = False
                            End If
                        Else
                            If .MandatoryField Then
                                ReturnValue = False
                            End If
                        End If
                    Case eDataType.edt_Boolean
                        If Info2Validate <> "" Then
                            ' Compared with <>, so the result follows the Option Compare setting
                            ' in effect. Under binary comparison, "True" or "TRUE" fails.
                            If Info2Validate <> "true" And Info2Validate <> "false" Then
                                ReturnValue = False
                            End If
                        Else
                            If .MandatoryField Then
                                ReturnValue = False
                            End If
                        End If
                End Select
            End With
        Catch ex As Exception
            ProcessError("Go_ValidateInfo", ex.ToString)
        End Try
        ' Returns by assigning to the function name. This runs after the Try block, so the value
        ' is returned on both the success and the caught-exception paths.
        Go_ValidateInfo = ReturnValue
    End Function
    ''' <summary>
    ''' Overwrites the InfoValidator members in place through With. Fields a rule does not set, such
    ''' as MinNumericLenght for most fields, keep their previous values. Returns True only if every
    ''' assignment completed.
    ''' </summary>
    Public Function Fill_InfoValidator() As Boolean
        Dim ReturnValue As Boolean = False
        Try
            With InfoValidator
                ' Parte 1 - Informações de contrato
                ' Dividas
                .BI.Datatype = eDataType.edt_String
                ' Optional. When present, BI must be 5 to 10 characters long, and spaces are
                ' allowed.
                .BI.MinVal = 5
                .BI.MaxVal = 10
                .BI.MandatoryField = False
                .BI.AllowSpaces = True

                ' CEDULAMandatario
                .CEDULAMandatario.Datatype = eDataType.edt_String
                .CEDULAMandatario.MinVal = 1
                .CEDULAMandatario.MaxVal = 10
                .CEDULAMandatario.MandatoryField = True
                .CEDULAMandatario.AllowSpaces = True

                ' CEDULASolicitador
                .CEDULASolicitador.Datatype = eDataType.edt_Numeric
                ' Numeric from 1 to 99999. No minimum length is set, so "7" passes, but an empty
                ' value fails because the field is mandatory.
                .CEDULASolicitador.MinVal = 1
                .CEDULASolicitador.MaxVal = 99999
                .CEDULASolicitador.MandatoryField = True
                .CEDULASolicitador.AllowSpaces = False

                ' CP3
                .CP3.Datatype = eDataType.edt_Numeric
                ' MinVal 0 together with MinNumericLenght 3 accepts "000" while rejecting "0" or
                ' "12".
                .CP3.MinVal = 0
                .CP3.MaxVal = 999
                .CP3.MandatoryField = True
                .CP3.MinNumericLenght = 3
                .CP3.AllowSpaces = False

                ' CP4
                .CP4.Datatype = eDataType.edt_Numeric
                ' The range 1000..9999 alone limits the value to four digits, so no
                ' MinNumericLenght is needed here.
                .CP4.MinVal = 1000
                .CP4.MaxVal = 9999
                .CP4.MandatoryField = True
                .CP4.AllowSpaces = False

                ' CPLOCALIDADE
                .CPLOCALIDADE.Datatype = eDataType.edt_String
                .CPLOCALIDADE.MinVal = 1
                .CPLOCALIDADE.MaxVal = 60
                .CPLOCALIDADE.MandatoryField = True
                .CPLOCALIDADE.AllowSpaces = True

                ' EMAIL
                .EMAIL.Datatype = eDataType.edt_String
                .EMAIL.MinVal = 5
                .EMAIL.MaxVal = 80
                .EMAIL.MandatoryField = False
                .EMAIL.AllowSpaces = False

                ' TELEFONE
                .TELEFONE.Datatype = eDataType.edt_Numeric
                ' The range and the 9-character minimum together require nine digits with a
                ' non-zero first digit. "912345678" passes. "12345678" fails both tests, and "912
                ' 345 678" fails IsNumeric or the space check.
                .TELEFONE.MinVal = 100000000
                .TELEFONE.MaxVal = 999999999
                .TELEFONE.MandatoryField = False
                .TELEFONE.MinNumericLenght = 9
                .TELEFONE.AllowSpaces = False

                ' FAX
                .FAX.Datatype = eDataType.edt_Numeric
                ' Same rule as TELEFONE: optional, but when present it must be nine digits without
                ' spaces.
                .FAX.MinVal = 100000000
                .FAX.MaxVal = 999999999
                .FAX.MandatoryField = False
                .FAX.MinNumericLenght = 9
                .FAX.AllowSpaces = False


                ' MORADA
                .MORADA.Datatype = eDataType.edt_String
                .MORADA.MinVal = 1
                .MORADA.MaxVal = 60
                .MORADA.MandatoryField = True
                .MORADA.AllowSpaces = True

                ' MORADACOMPLEMENTO
                .MORADACOMPLEMENTO.Datatype = eDataType.edt_String
                .MORADACOMPLEMENTO.MinVal = 1
                .MORADACOMPLEMENTO.MaxVal = 60
                .MORADACOMPLEMENTO.MandatoryField = False
                .MORADACOMPLEMENTO.AllowSpaces = True

                ' NIF
                .NIF.Datatype = eDataType.edt_String
                ' Checked as a string of 6 to 25 characters without spaces. It is not checked as a
                ' number.
                .NIF.MinVal = 6
                .NIF.MaxVal = 25
                .NIF.MandatoryField = True
                .NIF.AllowSpaces = False

                ' NOME
                .NOME.Datatype = eDataType.edt_String
                .NOME.MinVal = 5
                .NOME.MaxVal = 80
                .NOME.MandatoryField = True
                .NOME.AllowSpaces = True

                ' NIB 
                .NIB.Datatype = eDataType.edt_String
                .NIB.AllowSpaces = False
                .NIB.MandatoryField = False
                ' Optional string of 15 to 34 characters with no spaces.
                .NIB.MaxVal = 34
                .NIB.MinVal = 15

                ' ComplementoCausaPedir
                .ComplementoCausaPedir.Datatype = eDataType.edt_String
                .ComplementoCausaPedir.MinVal = 1
                .ComplementoCausaPedir.MaxVal = 12000
                .ComplementoCausaPedir.MandatoryField = False
                .ComplementoCausaPedir.AllowSpaces = True

                ' NumSeq
                .NumSeq.Datatype = eDataType.edt_Numeric
                .NumSeq.MinVal = 1
                .NumSeq.MaxVal = 9998
                .NumSeq.MandatoryField = True
                .NumSeq.AllowSpaces = False

                ' nReferencia
                .nReferencia.Datatype = eDataType.edt_String
                ' MinVal 0 means any non-empty value up to 100 characters without spaces passes,
                ' and since the field is optional, empty also passes.
                .nReferencia.MinVal = 0
                .nReferencia.MaxVal = 100
                .nReferencia.MandatoryField = False
                .nReferencia.AllowSpaces = False

                ' Capital
                .Capital.Datatype = eDataType.edt_Numeric
                .Capital.MinVal = 0
                .Capital.MaxVal = 999999999
                .Capital.MandatoryField = True
                .Capital.AllowSpaces = False

                ' Juros
                .Juros.Datatype = eDataType.edt_Numeric
                .Juros.MinVal = 0
                .Juros.MaxVal = 999999999
                .Juros.MandatoryField = False
                .Juros.AllowSpaces = False

                ' JurosTaxa
                .JurosTaxa.Datatype = eDataType.edt_Numeric
                .JurosTaxa.MinVal = 0
                .JurosTaxa.MaxVal = 999999999
                .JurosTaxa.MandatoryField = False
                .JurosTaxa.AllowSpaces = False

                ' JurosData
                .JurosData.Datatype = eDataType.edt_Date
                ' Date rules leave MinVal and MaxVal unset. The date branch of Go_ValidateInfo
                ' ignores them and only calls IsDate.
                .JurosData.MandatoryField = False
                .JurosData.AllowSpaces = False

                ' OutroValor
                .OutroValor.Datatype = eDataType.edt_Numeric
                .OutroValor.MinVal = 0
                .OutroValor.MaxVal = 999999999
                .OutroValor.MandatoryField = False
                .OutroValor.AllowSpaces = False

                ' TaxaJustica
                .TaxaJustica.Datatype = eDataType.edt_Numeric
                .TaxaJustica.MinVal = 0
                .TaxaJustica.MaxVal = 999999999
                .TaxaJustica.MandatoryField = True
                .TaxaJustica.AllowSpaces = False

                ' enumCausaPedir
                .enumCausaPedir.Datatype = eDataType.edt_Numeric
                .enumCausaPedir.MinVal = 1
                ' Numeric, accepting values 1 through 14 only.
                .enumCausaPedir.MaxVal = 14
                .enumCausaPedir.MandatoryField = True
                .enumCausaPedir.AllowSpaces = False

                ' ContratoData
                .ContratoData.Datatype = eDataType.edt_Date
                .ContratoData.MandatoryField = True
                .ContratoData.AllowSpaces = False

                ' ContratoDataInicio
                .ContratoDataInicio.Datatype = eDataType.edt_Date
                .ContratoDataInicio.MandatoryField = False
                .ContratoDataInicio.AllowSpaces = False

                ' ContratoDataFim
                .ContratoDataFim.Datatype = eDataType.edt_Date
                .ContratoDataFim.MandatoryField = False
                .ContratoDataFim.AllowSpaces = False

                ' NotifEmail
                .NotifEmail.Datatype = eDataType.edt_Boolean
                ' Mandatory boolean, so an empty value fails. Otherwise only the texts "true" or
                ' "false" are accepted.
                .NotifEmail.MandatoryField = True
                .NotifEmail.AllowSpaces = False

                ' TipoTransaccaoComercial
                .TipoTransaccaoComercial.Datatype = eDataType.edt_Numeric
                .TipoTransaccaoComercial.MandatoryField = True
                .TipoTransaccaoComercial.AllowSpaces = False
                ' The range 0..2 lets "0" pass because it is not empty. An empty value fails
                ' because the rule is mandatory.
                .TipoTransaccaoComercial.MinVal = 0
                .TipoTransaccaoComercial.MaxVal = 2

                ' CelContrato
                .CelContrato.Datatype = eDataType.edt_Numeric
                .CelContrato.MandatoryField = True
                .CelContrato.AllowSpaces = False
                ' Accepts only values 1, 2 or 3. IsNumeric also lets decimals such as "1.5"
                ' through when Val keeps them within range.
                .CelContrato.MinVal = 1
                .CelContrato.MaxVal = 3

                ' Distribuicao
                .Distribuicao.Datatype = eDataType.edt_Boolean
                .Distribuicao.MandatoryField = True
                .Distribuicao.AllowSpaces = False

                ' distribCodTrib
                .distribCodTrib.Datatype = eDataType.edt_Numeric
                ' Mandatory numeric code from 1 to 9999. There is no minimum length, so "5" is
                ' accepted.
                .distribCodTrib.MinVal = 1
                .distribCodTrib.MaxVal = 9999
                .distribCodTrib.MandatoryField = True
                .distribCodTrib.AllowSpaces = False

                ' TaxaValor
                .TaxaValor.Datatype = eDataType.edt_Numeric
                .TaxaValor.MinVal = 0
                .TaxaValor.MaxVal = 999999999
                .TaxaValor.MandatoryField = True
                .TaxaValor.AllowSpaces = False

                ' TaxaQuantidade
                .TaxaQuantidade.Datatype = eDataType.edt_Numeric
                ' Same bounds as NumSeq: 1 to 9998, mandatory, no spaces.
                .TaxaQuantidade.MinVal = 1
                .TaxaQuantidade.MaxVal = 9998
                .TaxaQuantidade.MandatoryField = True
                .TaxaQuantidade.AllowSpaces = False

                ' domicilioConvencionado
                .domicilioConvencionado.Datatype = eDataType.edt_Boolean
                .domicilioConvencionado.MandatoryField = True
                .domicilioConvencionado.AllowSpaces = False
            End With
            ' Set only after the whole With block finishes, so a caught exception leaves the
            ' result False.
            ReturnValue = True
        Catch ex As Exception
            ProcessError("Fill_InfoValidator", ex.ToString)
        End Try
        Fill_InfoValidator = ReturnValue
    End Function
End Module
