' Exposes application data read through the data layer's clsApplication: a count of saved
' recordings, the stored activation code, server and connection counters, and values checked or
' extracted from that activation code. Each public method creates its own data-layer object and
' gives it the SQLConnectionString held here. It makes one read, logs any exception with an empty
' path argument and returns a default value instead of throwing. SQLConnectionString must
' therefore be set before any method is called. Get_CAOriginal, Get_CAMaxUsers and Get_CANrCliente
' each re-read the activation code and repeat the same positional decoding, so a change to the
' field layout has to be made in all three.
Imports MileVex.o.DAL.clsApplication
Imports Util.o.Log
Imports System.Math

''' <summary>
''' Holds no state other than the connection string; every public call goes back to the database,
''' and nothing is kept between calls.
''' </summary>
Public Class clsApplication_BLL

#Region "Properties"
    ''' <summary>
    ''' Copied into each data-layer object just before its read; it is Nothing until the property is
    ''' set.
    ''' </summary>
    Private _SQLConnectionString As String    'Ligação à Base de Dados

    ''' <summary>
    ''' Ligação à Base de Dados
    ''' </summary>
    ''' <value>Ligação à Base de Dados</value>
    ''' <returns>Ligação à Base de Dados</returns>
    Public Property SQLConnectionString() As String
        Get
            Return _SQLConnectionString
        End Get
        Set(ByVal Value As String)
            _SQLConnectionString = Value
        End Set
    End Property

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Obter o número de gravações efectuadas
    ''' </summary>
    ''' <returns>Número de gravações efectuadas</returns>
    Public Function Get_GravacoesEfectuadas() As Long
        ' A new data-layer object is made for every call, so calls share nothing except the
        ' connection string.
        Dim oJG As New MileVex.o.DAL.clsApplication
        ' If the read throws, this -1 is what the caller receives; otherwise the value comes
        ' straight from the data layer.
        Dim lRetVal As Long = -1

        Try
            With oJG
                .SQLConnectionString = _SQLConnectionString
                lRetVal = .Read_GravacoesEfectuadas()
            End With
        Catch ex As Exception
            'Falha a ler o número de gravações efectuadas
            WriteLog("", ex.ToString(), clsMain.eLogtype.Error, False)
        Finally
            oJG = Nothing
        End Try
        Return lRetVal
    End Function

    ''' <summary>
    ''' Obter o código de activação
    ''' </summary>
    ''' <returns>Obter o código de activação</returns>
    Public Function Get_CodigoActivacao() As String
        Dim oJG As New MileVex.o.DAL.clsApplication
        ' The integer -1 is converted implicitly to the string "-1", so callers receive "-1" when
        ' the read fails rather than Nothing.
        Dim lRetVal As String = -1

        Try
            With oJG
                .SQLConnectionString = _SQLConnectionString
                lRetVal = .Read_CodigoActivacao()
            End With
        Catch ex As Exception
            'Falha a ler o código de activação
            WriteLog("", ex.ToString(), clsMain.eLogtype.Error, False)
        Finally
            oJG = Nothing
        End Try
        Return lRetVal
    End Function

    ''' <summary>
    ''' Existe código de activação original (CA) ?
    ''' </summary>
    ''' <returns>True, sim - False, não</returns>
    Public Function Get_CAOriginal() As Boolean
        ' Stays False unless every check below passes on the non-359 path; each Exit Try jumps to
        ' Finally and leaves this default in place.
        Dim lRetVal As Boolean = False
        Dim _cCA As String                    'Código de Activação
        Dim _nCA_Instituicao As Double        'Instituição      0,00
        Dim _nCA_Produto As Double            'Produto          0,xx
        Dim _nAmortORIGINAL As Double         'Amortização      02,55
        Dim _nOriginal As Double              'Tipo de CA       03,xx
        Dim _nCA_Versao As Double             'Versão (360/999) 05,xxx
        Dim _nAmortApp As Double              'Amortização App
        Dim _nTemp As Double
        Dim _lMagicNumber As Long
        Dim _lRand2 As Long, _lTotalUsers As Long
        Dim oJG As New MileVex.o.DAL.clsApplication

        Try
            With oJG
                .SQLConnectionString = _SQLConnectionString
                ' The code is read again on every call. A Nothing or shorter value is rejected by
                ' the length check that follows, because Len returns 0 for Nothing. That check
                ' also keeps every Mid position used below, up to 77, inside the string.
                _cCA = .Read_CodigoActivacao()
            End With

            'Validar se o Código de activação é válido
            If Len(_cCA) < 80 Then Exit Try

            '########################################################################
            '############### Instituição
            '########################################################################
            _nCA_Instituicao = 0.0#

            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            '0,00
            _nTemp = (Asc(Mid(_cCA, 23, 1)) - 199) * 100
            ' Every field is built the same way. The Asc code of a chosen character, minus a fixed
            ' offset, is multiplied by a place weight and added to the running total. The
            ' positions inside one field need not be adjacent. Asc uses the current code page, so
            ' characters above 127 decode according to the system's ANSI code page.
            _nCA_Instituicao += _nTemp
            _nTemp = (Asc(Mid(_cCA, 25, 1)) - 221) * 10
            ' The three terms use weights 100, 10 and 1. The total must be 650, 793 or 359 to
            ' continue, and later it also chooses which verification path runs.
            _nCA_Instituicao += _nTemp
            _nTemp = (Asc(Mid(_cCA, 27, 1)) - 175)
            _nCA_Instituicao += _nTemp

            'Obter o número certo da instituição
            If _nCA_Instituicao <> 650 And _nCA_Instituicao <> 793 And _nCA_Instituicao <> 359 Then Exit Try

            '########################################################################
            '############### Produto
            '########################################################################
            _nCA_Produto = 0.0#

            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            '00,xx - Produto
            _nTemp = (Asc(Mid(_cCA, 51, 1)) - 172) * 100000
            _nCA_Produto += _nTemp
            _nTemp = (Asc(Mid(_cCA, 53, 1)) - 211) * 10000
            _nCA_Produto += _nTemp
            _nTemp = (Asc(Mid(_cCA, 54, 1)) - 232) * 1000
            _nCA_Produto += _nTemp
            _nTemp = (Asc(Mid(_cCA, 57, 1)) - 134) * 100
            _nCA_Produto += _nTemp
            _nTemp = (Asc(Mid(_cCA, 59, 1)) - 143) * 10
            _nCA_Produto += _nTemp
            _nTemp = (Asc(Mid(_cCA, 60, 1)) - 202)
            _nCA_Produto += _nTemp

            ' A product total of zero ends validation, leaving False.
            If _nCA_Produto = 0 Then Exit Try

            '########################################################################
            '############### Amortização Original
            '########################################################################
            _nAmortORIGINAL = 0.0#

            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            '00,40 - Amortização Original
            _nTemp = (Asc(Mid(_cCA, 61, 1)) - 217) * 100000
            ' Same scheme with six weights from 100000 down to 1, so this field holds up to six
            ' decimal places.
            _nAmortORIGINAL += _nTemp
            _nTemp = (Asc(Mid(_cCA, 62, 1)) - 217) * 10000
            _nAmortORIGINAL += _nTemp
            _nTemp = (Asc(Mid(_cCA, 63, 1)) - 217) * 1000
            _nAmortORIGINAL += _nTemp
            _nTemp = (Asc(Mid(_cCA, 64, 1)) - 198) * 100
            _nAmortORIGINAL += _nTemp
            _nTemp = (Asc(Mid(_cCA, 65, 1)) - 187) * 10
            _nAmortORIGINAL += _nTemp
            _nTemp = (Asc(Mid(_cCA, 66, 1)) - 203)
            _nAmortORIGINAL += _nTemp

            If _nAmortORIGINAL = 0 Then Exit Try

            '########################################################################
            '############### Versão - Original
            '########################################################################
            _nOriginal = 0.0#

            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            '00,04 - Tipo de versão
            _nTemp = (Asc(Mid(_cCA, 68, 1)) - 217) * 100000
            ' This value is compared right after it is built with the integer part of half of
            ' institution plus product plus original amortization plus 69. For example, a sum of
            ' 1001 gives Int(500.5) = 500, and any mismatch exits with False.
            _nOriginal += _nTemp
            _nTemp = (Asc(Mid(_cCA, 69, 1)) - 217) * 10000
            _nOriginal += _nTemp
            _nTemp = (Asc(Mid(_cCA, 71, 1)) - 198) * 1000
            _nOriginal += _nTemp
            _nTemp = (Asc(Mid(_cCA, 73, 1)) - 187) * 100
            _nOriginal += _nTemp
            _nTemp = (Asc(Mid(_cCA, 75, 1)) - 203) * 10
            _nOriginal += _nTemp
            _nTemp = (Asc(Mid(_cCA, 77, 1)) - 198)
            _nOriginal += _nTemp

            'Verify
            If Int((_nCA_Instituicao + _nCA_Produto + _nAmortORIGINAL + 69) / 2) <> _nOriginal Then Exit Try

            '########################################################################
            '############### Amortização Alteração
            '########################################################################
            _nAmortApp = 0.0#

            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            '00,xx - Amortização App
            _nTemp = (Asc(Mid(_cCA, 31, 1)) - 172) * 100000
            ' Read from positions 31 to 40 and split below into two three-digit halves that drive
            ' the final check.
            _nAmortApp += _nTemp
            _nTemp = (Asc(Mid(_cCA, 33, 1)) - 211) * 10000
            _nAmortApp += _nTemp
            _nTemp = (Asc(Mid(_cCA, 34, 1)) - 232) * 1000
            _nAmortApp += _nTemp
            _nTemp = (Asc(Mid(_cCA, 37, 1)) - 134) * 100
            _nAmortApp += _nTemp
            _nTemp = (Asc(Mid(_cCA, 39, 1)) - 143) * 10
            _nAmortApp += _nTemp
            _nTemp = (Asc(Mid(_cCA, 40, 1)) - 202)
            _nAmortApp += _nTemp

            ' _nMod568 and _lRand1 are the first and last three digits of _nAmortApp padded to six
            ' places. For example, 123045 formats as "123045" and gives 123 and 45; a value of 45
            ' formats as "000045" and gives 0 and 45.
            Dim _nMod568 As Double
            Dim _nOriginalAmort As Double
            Dim _lRand1 As Long

            _nMod568 = Val(Left(Trim(Format(_nAmortApp, "000000")), 3))
            _lRand1 = Val(Right(Trim(Format(_nAmortApp, "000000")), 3))
            ' For institutions other than 359, _nOriginal is divided by 5 plus _lRand1 and
            ' truncated. The last three digits of that quotient must equal _nMod568. With _lRand1
            ' = 45 and _nOriginal = 123456, the quotient is 2469.12, Int gives 2469, Str gives "
            ' 2469", and Trim and Right leave "469", so _nMod568 must be 469. Because _lRand1 is
            ' at least 0, the divisor is at least 5.
            If _nCA_Instituicao <> 359 Then
                ' A zero amortization total fails even if the digit comparison would match; VB's
                ' Or evaluates both sides before deciding.
                If _nAmortApp = 0 Or _
                    _nMod568 <> Val(Right(Trim(Str(Int(_nOriginal / (5 + _lRand1)))), 3)) Then
                    Exit Try
                End If
                ' The only place in the method that sets True.
                lRetVal = True
            Else
                'Metodo antigo de verificação
                _nCA_Versao = 0.0#
                _nTemp = (Asc(Mid(_cCA, 11, 1)) - 172) * 100000
                _nCA_Versao += _nTemp
                _nTemp = (Asc(Mid(_cCA, 14, 1)) - 211) * 10000
                _nCA_Versao += _nTemp
                _nTemp = (Asc(Mid(_cCA, 16, 1)) - 232) * 1000
                _nCA_Versao += _nTemp
                _nTemp = (Asc(Mid(_cCA, 17, 1)) - 134) * 100
                _nCA_Versao += _nTemp
                _nTemp = (Asc(Mid(_cCA, 19, 1)) - 143) * 10
                _nCA_Versao += _nTemp
                _nTemp = (Asc(Mid(_cCA, 20, 1)) - 202)
                _nCA_Versao += _nTemp

                _nOriginalAmort = 0.0#
                _nTemp = (Asc(Mid(_cCA, 1, 1)) - 172) * 100000
                _nOriginalAmort += _nTemp
                _nTemp = (Asc(Mid(_cCA, 3, 1)) - 211) * 10000
                _nOriginalAmort += _nTemp
                _nTemp = (Asc(Mid(_cCA, 4, 1)) - 232) * 1000
                _nOriginalAmort += _nTemp
                _nTemp = (Asc(Mid(_cCA, 7, 1)) - 134) * 100
                _nOriginalAmort += _nTemp
                _nTemp = (Asc(Mid(_cCA, 9, 1)) - 143) * 10
                _nOriginalAmort += _nTemp
                _nTemp = (Asc(Mid(_cCA, 10, 1)) - 202)
                _nOriginalAmort += _nTemp

                _lMagicNumber = Get_MagicNumber(Val(Right(Trim(Str(_nCA_Versao)), 2)))
                _lRand2 = Val(_nCA_Instituicao) + Val(_nCA_Produto) + Val(_nCA_Versao) + Val(_lMagicNumber)
                If _lRand2 > 999999 Then
                    _lRand2 = _lRand2 Mod 999999
                End If
            End If
        Catch ex As Exception
            ' Exceptions from the data read or from the string and number conversions are logged,
            ' and the result stays at its default.
            WriteLog("", ex.ToString(), clsMain.eLogtype.Error, False)
        Finally
            oJG = Nothing
        End Try

        Return lRetVal
    End Function

    ''' <summary>
    ''' Verificar o número máximo de utilizadores
    ''' </summary>
    ''' <returns>Número máximo de utilizadores (CA original)</returns>
    Public Function Get_CAMaxUsers() As Integer
        ' Returned as 0 when the code fails validation and also for institution 359, because that
        ' case assigns nothing below.
        Dim lRetVal As Integer = 0
        Dim _cCA As String                    'Código de Activação
        Dim _nCA_Instituicao As Double        'Instituição          0,00
        Dim _nCA_Produto As Double            'Produto              0,xx
        Dim _nAmortORIGINAL As Double         'Amortização          02,55
        Dim _nOriginal As Double              'Tipo de CA           03,xx
        Dim _nCA_Versao As Double             'Versão (360/999)     05,xxx
        Dim _nAmortApp As Double              'Amortização App
        Dim _nTemp As Double
        Dim _nMod568 As Double
        Dim _lRand1 As Long
        ' The decoding and checks repeat Get_CAOriginal step for step, so the same codes pass
        ' both; a layout change made in one method has to be mirrored in the other.
        Dim oJG As New MileVex.o.DAL.clsApplication

        Try
            With oJG
                .SQLConnectionString = _SQLConnectionString
                ' Read independently of Get_CAOriginal, so a code changed between the two calls is
                ' judged on its new value.
                _cCA = .Read_CodigoActivacao()
            End With

            'Validar se o Código de activação é válido
            If Len(_cCA) < 80 Then Exit Try

            '########################################################################
            '############### Instituição
            '########################################################################
            _nCA_Instituicao = 0.0#

            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            '0,00
            _nTemp = (Asc(Mid(_cCA, 23, 1)) - 199) * 100
            _nCA_Instituicao += _nTemp
            _nTemp = (Asc(Mid(_cCA, 25, 1)) - 221) * 10
            _nCA_Instituicao += _nTemp
            _nTemp = (Asc(Mid(_cCA, 27, 1)) - 175)
            _nCA_Instituicao += _nTemp

            'Obter o número certo da instituição
            If _nCA_Instituicao <> 650 And _nCA_Instituicao <> 793 And _nCA_Instituicao <> 359 Then Exit Try

            '########################################################################
            '############### Produto
            '########################################################################
            _nCA_Produto = 0.0#

            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            '00,xx - Produto
            _nTemp = (Asc(Mid(_cCA, 51, 1)) - 172) * 100000
            _nCA_Produto += _nTemp
            _nTemp = (Asc(Mid(_cCA, 53, 1)) - 211) * 10000
            _nCA_Produto += _nTemp
            _nTemp = (Asc(Mid(_cCA, 54, 1)) - 232) * 1000
            _nCA_Produto += _nTemp
            _nTemp = (Asc(Mid(_cCA, 57, 1)) - 134) * 100
            _nCA_Produto += _nTemp
            _nTemp = (Asc(Mid(_cCA, 59, 1)) - 143) * 10
            _nCA_Produto += _nTemp
            _nTemp = (Asc(Mid(_cCA, 60, 1)) - 202)
            _nCA_Produto += _nTemp

            ' Each failed check exits with the limit still 0, which matches the False result
            ' Get_CAOriginal gives for the same code.
            If _nCA_Produto = 0 Then Exit Try

            '########################################################################
            '############### Amortização Original
            '########################################################################
            _nAmortORIGINAL = 0.0#

            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            '00,40 - Amortização Original
            _nTemp = (Asc(Mid(_cCA, 61, 1)) - 217) * 100000
            _nAmortORIGINAL += _nTemp
            _nTemp = (Asc(Mid(_cCA, 62, 1)) - 217) * 10000
            _nAmortORIGINAL += _nTemp
            _nTemp = (Asc(Mid(_cCA, 63, 1)) - 217) * 1000
            _nAmortORIGINAL += _nTemp
            _nTemp = (Asc(Mid(_cCA, 64, 1)) - 198) * 100
            _nAmortORIGINAL += _nTemp
            _nTemp = (Asc(Mid(_cCA, 65, 1)) - 187) * 10
            _nAmortORIGINAL += _nTemp
            _nTemp = (Asc(Mid(_cCA, 66, 1)) - 203)
            _nAmortORIGINAL += _nTemp

            If _nAmortORIGINAL = 0 Then Exit Try

            '########################################################################
            '############### Versão - Original
            '########################################################################
            _nOriginal = 0.0#

            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            '00,04 - Tipo de versão
            _nTemp = (Asc(Mid(_cCA, 68, 1)) - 217) * 100000
            _nOriginal += _nTemp
            _nTemp = (Asc(Mid(_cCA, 69, 1)) - 217) * 10000
            _nOriginal += _nTemp
            _nTemp = (Asc(Mid(_cCA, 71, 1)) - 198) * 1000
            _nOriginal += _nTemp
            _nTemp = (Asc(Mid(_cCA, 73, 1)) - 187) * 100
            _nOriginal += _nTemp
            _nTemp = (Asc(Mid(_cCA, 75, 1)) - 203) * 10
            _nOriginal += _nTemp
            _nTemp = (Asc(Mid(_cCA, 77, 1)) - 198)
            _nOriginal += _nTemp

            'Verify
            If Int((_nCA_Instituicao + _nCA_Produto + _nAmortORIGINAL + 69) / 2) <> _nOriginal Then Exit Try

            '########################################################################
            '############### Amortização Alteração
            '########################################################################
            _nAmortApp = 0.0#

            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            '00,xx - Amortização App
            _nTemp = (Asc(Mid(_cCA, 31, 1)) - 172) * 100000
            _nAmortApp += _nTemp
            _nTemp = (Asc(Mid(_cCA, 33, 1)) - 211) * 10000
            _nAmortApp += _nTemp
            _nTemp = (Asc(Mid(_cCA, 34, 1)) - 232) * 1000
            _nAmortApp += _nTemp
            _nTemp = (Asc(Mid(_cCA, 37, 1)) - 134) * 100
            _nAmortApp += _nTemp
            _nTemp = (Asc(Mid(_cCA, 39, 1)) - 143) * 10
            _nAmortApp += _nTemp
            _nTemp = (Asc(Mid(_cCA, 40, 1)) - 202)
            _nAmortApp += _nTemp

            ' As in Get_CAOriginal, Format pads to six digits, so Left and Right always cut three
            ' characters each; 7045 becomes "007045", giving 7 and 45.
            _nMod568 = Val(Left(Trim(Format(_nAmortApp, "000000")), 3))
            _lRand1 = Val(Right(Trim(Format(_nAmortApp, "000000")), 3))

            ' Institution 359 codes skip this block entirely, so the limit stays 0 for them.
            If _nCA_Instituicao <> 359 Then
                If _nAmortApp = 0 Or _
                    _nMod568 <> Val(Right(Trim(Str(Int(_nOriginal / (5 + _lRand1)))), 3)) Then
                    Exit Try
                End If
                ' The limit is _lRand1, the last three digits of the amortization field, so it
                ' lies between 0 and 999; for 123045 it is 45. The Long is narrowed to Integer on
                ' assignment.
                lRetVal = _lRand1
            End If
        Catch ex As Exception
            WriteLog("", ex.ToString(), clsMain.eLogtype.Error, False)
        Finally
            oJG = Nothing
        End Try

        Return lRetVal
    End Function

    ''' <summary>
    ''' Retornar o número da encomenda do cliente
    ''' </summary>
    ''' <returns>Número da encomenda do cliente</returns>
    Public Function Get_CANrCliente() As String
        ' The empty string is returned when the code is too short, the institution is not
        ' accepted, the product is zero, or an exception occurs.
        Dim lRetVal As String = ""
        Dim _cCA As String                    'Código de Activação
        Dim _nCA_Instituicao As Double        'Instituição          0,00
        Dim _nCA_Produto As Double            'Produto              0,xx
        Dim _nAmortORIGINAL As Double         'Amortização          02,55
        Dim _nOriginal As Double              'Tipo de CA           03,xx
        Dim _nCA_Versao As Double             'Versão (360/999)     05,xxx
        Dim _nTemp As Double
        Dim _nMod568 As Double
        Dim _lRand1 As Long
        Dim oJG As New MileVex.o.DAL.clsApplication

        Try
            With oJG
                .SQLConnectionString = _SQLConnectionString
                ' Uses the same stored code and the same position layout as the other activation
                ' methods.
                _cCA = .Read_CodigoActivacao()
            End With

            'Validar se o Código de activação é válido
            If Len(_cCA) < 80 Then Exit Try

            '########################################################################
            '############### Instituição
            '########################################################################
            _nCA_Instituicao = 0.0#

            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            '0,00
            _nTemp = (Asc(Mid(_cCA, 23, 1)) - 199) * 100
            _nCA_Instituicao += _nTemp
            _nTemp = (Asc(Mid(_cCA, 25, 1)) - 221) * 10
            _nCA_Instituicao += _nTemp
            _nTemp = (Asc(Mid(_cCA, 27, 1)) - 175)
            ' Same institution total as the other methods; only 650, 793 and 359 get past the
            ' check that follows.
            _nCA_Instituicao += _nTemp

            'Obter o número certo da instituição
            If _nCA_Instituicao <> 650 And _nCA_Instituicao <> 793 And _nCA_Instituicao <> 359 Then Exit Try

            '########################################################################
            '############### Produto
            '########################################################################
            _nCA_Produto = 0.0#

            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            '00,xx - Produto
            _nTemp = (Asc(Mid(_cCA, 51, 1)) - 172) * 100000
            _nCA_Produto += _nTemp
            _nTemp = (Asc(Mid(_cCA, 53, 1)) - 211) * 10000
            _nCA_Produto += _nTemp
            _nTemp = (Asc(Mid(_cCA, 54, 1)) - 232) * 1000
            _nCA_Produto += _nTemp
            _nTemp = (Asc(Mid(_cCA, 57, 1)) - 134) * 100
            _nCA_Produto += _nTemp
            _nTemp = (Asc(Mid(_cCA, 59, 1)) - 143) * 10
            _nCA_Produto += _nTemp
            _nTemp = (Asc(Mid(_cCA, 60, 1)) - 202)
            _nCA_Produto += _nTemp

            ' Only the institution and product checks run here, with no checksum or amortization
            ' test, so a value can be returned for a code that Get_CAOriginal rejects.
            If _nCA_Produto = 0 Then Exit Try
            ' The Double product total is converted implicitly to text without leading zeros; for
            ' example, 1234 becomes "1234" and 7 becomes "7".
            lRetVal = _nCA_Produto
        Catch ex As Exception
            WriteLog("", ex.ToString(), clsMain.eLogtype.Error, False)
        Finally
            oJG = Nothing
        End Try

        Return lRetVal
    End Function

    ''' <summary>
    ''' Retornar se o servidor JG está activo
    ''' </summary>
    ''' <returns>True, Activo - Falso, Não está activo</returns>
    Public Function Get_JGServerState() As Boolean
        Dim oJG As New MileVex.o.DAL.clsApplication
        Dim lRetVal As Boolean = False

        Try
            With oJG
                .SQLConnectionString = _SQLConnectionString
                ' Any positive count of connected servers means active; zero, a negative count or
                ' an exception gives False.
                lRetVal = .Read_JGServersConnected() > 0
            End With
        Catch ex As Exception
            'erro
            WriteLog("", ex.ToString(), clsMain.eLogtype.Error, False)
        Finally
            oJG = Nothing
        End Try
        Return lRetVal
    End Function

    ''' <summary>
    ''' Retornar o número de MileVexs Conectados
    ''' </summary>
    ''' <returns>Número de utilizadores Conectados</returns>
    Public Function Get_MileVexsConnectedCtr() As Int32
        Dim oJG As New MileVex.o.DAL.clsApplication
        ' -1 remains only when the read throws, so callers can tell a failed read from a count
        ' returned by the data layer.
        Dim lRetVal As Int32 = -1

        Try
            With oJG
                .SQLConnectionString = _SQLConnectionString
                lRetVal = .Read_MilevexsConnectedCtr()
            End With
        Catch ex As Exception
            'erro
            WriteLog("", ex.ToString(), clsMain.eLogtype.Error, False)
        Finally
            oJG = Nothing
        End Try
        Return lRetVal
    End Function

#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Obtem o número mágico
    ''' </summary>
    ''' <param name="cMonth">Mês da pesquisa</param>
    ''' <returns>Número Mágico</returns>
    Private Function Get_MagicNumber(ByVal cMonth As String) As String
        ' The strings "1" to "12" map to fixed six-character patterns, and any other text leaves
        ' the empty string. Comparison is on exact text, so "01" or " 7" do not match.
        Dim cRetVal As String = ""
        Try
            ' A numeric argument arrives already converted to text by the String parameter; for
            ' example, the number 7 is received as "7" and selects "077777".
            If cMonth = "1" Then
                cRetVal = "011111"
            ElseIf cMonth = "2" Then
                cRetVal = "022222"
            ElseIf cMonth = "3" Then
                cRetVal = "033333"
            ElseIf cMonth = "4" Then
                cRetVal = "044444"
            ElseIf cMonth = "5" Then
                cRetVal = "055555"
            ElseIf cMonth = "6" Then
                cRetVal = "066666"
            ElseIf cMonth = "7" Then
                cRetVal = "077777"
            ElseIf cMonth = "8" Then
                cRetVal = "088888"
            ElseIf cMonth = "9" Then
                cRetVal = "099999"
            ElseIf cMonth = "10" Then
                cRetVal = "101010"
            ElseIf cMonth = "11" Then
                cRetVal = "111111"
            ElseIf cMonth = "12" Then
                cRetVal = "121212"
            End If

        Catch ex As Exception
            WriteLog("", ex.ToString(), clsMain.eLogtype.Error, False)
        End Try

        ' Returned as a String. When a caller stores it in a Long, "011111" converts to 11111, but
        ' the empty string cannot be converted to a number and raises an exception in that caller.
        Return cRetVal
    End Function
#End Region

#Region "Constructor"

    ''' <summary>
    ''' Construtor para a classe de Aplicação
    ''' </summary>
    Public Sub New()

    End Sub
#End Region

End Class
