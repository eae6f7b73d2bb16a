' Applies the rules for charged values. It covers lookups of calculation methods and value types,
' the hourly rate for a chosen calculation method, the total amount from rate and time or
' quantity, saving a new value across its tables, and reading the per-user default settings. Each
' call builds its own clsValores_DAL with the connection string from SQLConnectionString, so that
' property must be set first. Exceptions are caught and written with WriteLog, and callers get
' Nothing or 0 instead of an error.
Imports MileVex.o.VO
Imports MileVex.o.DAL
Imports Util.o.Log

Public Class clsValores_BLL

#Region "Properties"

    Private _SQLConnectionString As String
    Public Property SQLConnectionString() As String
        Get
            Return _SQLConnectionString
        End Get
        Set(ByVal value As String)
            _SQLConnectionString = value
        End Set
    End Property

#End Region

#Region "READ Transacional"

    ''' <summary>
    ''' Returns the same DAL read as Get_MetodosCalculo_lst.
    ''' </summary>
    Public Function Get_Lst_MetodosCalculo() As DataTable
        Dim MyDal As New clsValores_DAL
        Get_Lst_MetodosCalculo = Nothing
        Try
            MyDal.SQLConnectionString = _SQLConnectionString
            Get_Lst_MetodosCalculo = MyDal.Read_lst_MetodosCalculo
        Catch ex As Exception
            WriteLog("", ex.ToString, clsMain.eLogtype.Erro, False)
        Finally
            MyDal = Nothing
        End Try
    End Function

    Public Function Get_Lst_Valores(ByVal cValoresFind As clsValores_VO.clsValoresFind_VO) As DataTable
        Dim MyDal As New clsValores_DAL
        Get_Lst_Valores = Nothing
        Try
            MyDal.SQLConnectionString = _SQLConnectionString
            Get_Lst_Valores = MyDal.Read_lst_Valores(cValoresFind)
            Get_Lst_Valores.Columns.Add("DURACAOHHMM")
            ' SetOrdinal(5) places the new column at zero-based index 5 in column order instead of
            ' last.
            Get_Lst_Valores.Columns("DURACAOHHMM").SetOrdinal(5)
            For Each dr As DataRow In Get_Lst_Valores.Rows
                ' DURACAOTOTAL is in minutes. For 135, Fix(2.25) = 2 is formatted as 02 and 135
                ' Mod 60 = 15, so the column holds 02:15. Hours above 99 keep all their digits.
                dr("DURACAOHHMM") = Format(Fix(dr("DURACAOTOTAL") / 60), "##00") & ":" & Format(dr("DURACAOTOTAL") Mod 60, "00")
                dr("TIPO") = Cifrar(dr("TIPO"), False)
                dr("DES") = Cifrar(dr("DES"), False)
            Next
        Catch ex As Exception
            WriteLog("", ex.ToString, clsMain.eLogtype.Erro, False)
        Finally
            MyDal = Nothing
        End Try
    End Function

    Public Function Get_MetodosCalculo_lst() As DataTable
        Dim MyDal As New clsValores_DAL
        Get_MetodosCalculo_lst = Nothing
        Try
            MyDal.SQLConnectionString = _SQLConnectionString
            Get_MetodosCalculo_lst = MyDal.Read_lst_MetodosCalculo
        Catch ex As Exception
            WriteLog("", ex.ToString, clsMain.eLogtype.Erro, False)
        Finally
            MyDal = Nothing
        End Try
    End Function

    Public Function Get_TipoValores_lst() As DataTable
        Dim MyDal As New clsValores_DAL
        Get_TipoValores_lst = Nothing
        Try
            MyDal.SQLConnectionString = _SQLConnectionString
            Get_TipoValores_lst = MyDal.Read_TMOV_lst
            For Each dr As DataRow In Get_TipoValores_lst.Rows
                dr("DES") = Trim(Cifrar(dr("DES"), False))
            Next
        Catch ex As Exception
            WriteLog("", ex.ToString, clsMain.eLogtype.Erro, False)
        Finally
            MyDal = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Picks an hourly rate by method number, and method 4 or below gives 0. Method 5 reads the
    ''' rate for IdCliente and method 10 the rate for IdPasta, each only when that id is set.
    ''' Without UseEscaloes, methods 6 to 9 read the responsible-person rate for client, pasta or
    ''' process, or the executante rate. With UseEscaloes, the rate is looked up from three escalao
    ''' keys. Any case that matches nothing leaves 0.
    ''' </summary>
    Public Function Get_ValorFromMetodoCalculo(ByVal cValoresCFind As clsValores_VO.clsMetodoCalculoValorFind_VO) As Double
        Dim MyDal As New clsValores_DAL
        Get_ValorFromMetodoCalculo = 0
        Dim IdEscalaoResp As Long
        Dim IdEscalaoTaxaJustica As Long
        Dim IdEscalaoArea As Integer
        Try
            MyDal.SQLConnectionString = _SQLConnectionString
            If cValoresCFind.MetodoCalculo > 4 Then
                If cValoresCFind.MetodoCalculo = 5 And cValoresCFind.IdCliente > 0 Then
                    Get_ValorFromMetodoCalculo = MyDal.Read_ValorHoraCliente(cValoresCFind.IdCliente)
                ElseIf cValoresCFind.MetodoCalculo = 10 And cValoresCFind.IdPasta > 0 Then
                    Get_ValorFromMetodoCalculo = MyDal.Read_ValorHoraPasta(cValoresCFind.IdPasta)
                Else
                    If Not cValoresCFind.UseEscaloes Then
                        If cValoresCFind.MetodoCalculo = 6 And cValoresCFind.IdCliente > 0 Then
                            Get_ValorFromMetodoCalculo = MyDal.Read_ValorHoraRespCliente(cValoresCFind.IdCliente)
                        End If
                        If cValoresCFind.MetodoCalculo = 7 And cValoresCFind.IdPasta > 0 Then
                            Get_ValorFromMetodoCalculo = MyDal.Read_ValorHoraRespPasta(cValoresCFind.IdPasta)
                        End If
                        If cValoresCFind.MetodoCalculo = 8 And cValoresCFind.IdProc > 0 Then
                            Get_ValorFromMetodoCalculo = MyDal.Read_ValorHoraRespProcesso(cValoresCFind.IdProc)
                        End If
                        If cValoresCFind.MetodoCalculo = 9 And cValoresCFind.IdUtiliza > 0 Then
                            Get_ValorFromMetodoCalculo = MyDal.Read_ValorHoraExecutante(cValoresCFind.IdDet)
                        End If
                    Else
                        If cValoresCFind.MetodoCalculo = 6 And cValoresCFind.IdCliente > 0 Then
                            IdEscalaoResp = MyDal.Read_RespClienteEscalao(cValoresCFind.IdCliente)
                        End If
                        If cValoresCFind.MetodoCalculo = 7 And cValoresCFind.IdPasta > 0 Then
                            IdEscalaoResp = MyDal.Read_RespPastaEscalao(cValoresCFind.IdPasta)
                        End If
                        If cValoresCFind.MetodoCalculo = 8 And cValoresCFind.IdProc > 0 Then
                            IdEscalaoResp = MyDal.Read_RespProcEscalao(cValoresCFind.IdProc)
                        End If
                        If cValoresCFind.MetodoCalculo = 9 And cValoresCFind.IdUtiliza > 0 Then
                            IdEscalaoResp = MyDal.Read_UtilizaEscalao(cValoresCFind.IdUtiliza)
                        End If
                        ' The taxa escalao comes from the most specific id that yields a non-zero
                        ' value: process first, then pasta, then client.
                        If cValoresCFind.IdProc > 0 Then
                            IdEscalaoTaxaJustica = MyDal.Read_EscalaoTaxaProcesso(cValoresCFind.IdProc)
                        End If
                        If cValoresCFind.IdPasta > 0 And IdEscalaoTaxaJustica = 0 Then
                            IdEscalaoTaxaJustica = MyDal.Read_EscalaoTaxaPasta(cValoresCFind.IdPasta)
                        End If
                        If cValoresCFind.IdCliente > 0 And IdEscalaoTaxaJustica = 0 Then
                            IdEscalaoTaxaJustica = MyDal.Read_EscalaoTaxaCliente(cValoresCFind.IdCliente)
                        End If
                        If cValoresCFind.IdPasta > 0 Then
                            IdEscalaoArea = MyDal.Read_EscalaoAreaPasta(cValoresCFind.IdPasta)
                            ' Swaps the area codes 2 and 3 read for the pasta, while 1 and other
                            ' values pass through. After the swap, a value of 2 (the pasta
                            ' returned 3) with a client given makes the client's area escalao
                            ' replace it.
                            If IdEscalaoArea = 2 Then IdEscalaoArea = 3 Else If IdEscalaoArea = 3 Then IdEscalaoArea = 2
                        End If
                        If cValoresCFind.IdCliente > 0 And IdEscalaoArea = 2 Then
                            IdEscalaoArea = MyDal.Read_EscalaoAreaCliente(cValoresCFind.IdCliente)
                        End If
                        ' Area 1 reads Read_EscalaoValorServer with the two escaloes. Areas 2 and
                        ' 3 call Read_EscalaoValorPastaCliente, area 2 with the client id and area
                        ' 3 with the pasta id, and 0 in place of the other. Any other area,
                        ' including 0 when no IdPasta was given, leaves the result 0.
                        Select Case IdEscalaoArea
                            Case 1
                                Get_ValorFromMetodoCalculo = MyDal.Read_EscalaoValorServer(IdEscalaoTaxaJustica, IdEscalaoResp)
                            Case 2
                                Get_ValorFromMetodoCalculo = MyDal.Read_EscalaoValorPastaCliente(IdEscalaoTaxaJustica, IdEscalaoResp, 0, cValoresCFind.IdCliente)
                            Case 3
                                Get_ValorFromMetodoCalculo = MyDal.Read_EscalaoValorPastaCliente(IdEscalaoTaxaJustica, IdEscalaoResp, cValoresCFind.IdPasta, 0)
                        End Select
                    End If
                End If
            End If
        Catch ex As Exception
            WriteLog("", ex.ToString, clsMain.eLogtype.Erro, False)
        Finally
            MyDal = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Computes the amount from the rate Valor. Method 1 takes Valor as it is, method 3 multiplies
    ''' it by QT, and methods 2 and 4 to 10 charge Valor per hour of minutes, rounded to 2 decimals.
    ''' For example, Valor 40 and Duracao 90 give 40 * 90 / 60 = 60.00. Unknown methods return 0.
    ''' </summary>
    Public Function Get_ValorTotal(ByVal cValorTotalCalc As clsValores_VO.clsCalculoValorTotal_VO) As Double
        Get_ValorTotal = 0
        Dim ValorTotalCalc As Double
        Try
            Select Case cValorTotalCalc.MetodoCalculo
                Case 1
                    ValorTotalCalc = cValorTotalCalc.Valor
                Case 2
                    ' For method 2, DD, HH and MM only choose the branch. When they add up to more
                    ' than 0 minutes (DD 0, HH 1, MM 30 is 90) and DifTempo is positive, DifTempo
                    ' is the number of minutes charged. Otherwise Duracao is.
                    If (cValorTotalCalc.DD * 24 * 60 + cValorTotalCalc.HH * 60 + cValorTotalCalc.MM) > 0 Then
                        If cValorTotalCalc.DifTempo > 0 Then
                            ValorTotalCalc = Math.Round(cValorTotalCalc.Valor * cValorTotalCalc.DifTempo / 60, 2)
                        Else
                            ValorTotalCalc = Math.Round(cValorTotalCalc.Valor * cValorTotalCalc.Duracao / 60, 2) 'aqui ja há duracao
                        End If
                    Else
                        ValorTotalCalc = Math.Round(cValorTotalCalc.Valor * cValorTotalCalc.Duracao / 60, 2) 'aqui ja há duracao
                    End If
                Case 3
                    ValorTotalCalc = Math.Round(cValorTotalCalc.Valor * cValorTotalCalc.QT, 2)
                Case 4
                    ValorTotalCalc = Math.Round(cValorTotalCalc.Valor * cValorTotalCalc.Duracao / 60, 2)
                Case 5
                    ValorTotalCalc = Math.Round(cValorTotalCalc.Valor * cValorTotalCalc.Duracao / 60, 2)
                Case 6
                    ValorTotalCalc = Math.Round(cValorTotalCalc.Valor * cValorTotalCalc.Duracao / 60, 2)
                Case 7
                    ValorTotalCalc = Math.Round(cValorTotalCalc.Valor * cValorTotalCalc.Duracao / 60, 2)
                Case 8
                    ValorTotalCalc = Math.Round(cValorTotalCalc.Valor * cValorTotalCalc.Duracao / 60, 2)
                Case 9
                    ValorTotalCalc = Math.Round(cValorTotalCalc.Valor * cValorTotalCalc.Duracao / 60, 2)
                Case 10
                    ValorTotalCalc = Math.Round(cValorTotalCalc.Valor * cValorTotalCalc.Duracao / 60, 2)
            End Select
            Get_ValorTotal = ValorTotalCalc
        Catch ex As Exception
            WriteLog("", ex.ToString, clsMain.eLogtype.Erro, False)
        End Try
    End Function

    ''' <summary>
    ''' Saves a value across tables in a fixed order. The MOV row goes first and its returned id is
    ''' stored in CustoIdMov. CUSTOS comes next and its id is stored in IdCusto. CUSTOAUX,
    ''' CUSTOS_EXT and R_DET_CU follow with the same cValorData, and the caller's object keeps both
    ''' ids.
    ''' </summary>
    Public Function Set_Valores(ByVal cValorData As clsValores_VO.clsValoresData_VO) As Long
        Set_Valores = 0
        Try
            Dim MyDAL As New clsValores_DAL
            Set_Valores = 0
            Try
                MyDAL.SQLConnectionString = _SQLConnectionString
                Set_Valores = MyDAL.Write_MOV(cValorData)
                ' A negative MOV result skips the other writes and is returned unchanged.
                ' Otherwise each write overwrites the result, so the value returned is the one
                ' from Write_R_DET_CU. An exception makes it 0.
                If Set_Valores >= 0 Then
                    cValorData.CustoIdMov = Set_Valores
                    Set_Valores = MyDAL.Write_CUSTOS(cValorData)
                    cValorData.IdCusto = Set_Valores
                    Set_Valores = MyDAL.Write_CUSTOAUX(cValorData)
                    Set_Valores = MyDAL.Write_CUSTOS_EXT(cValorData)
                    Set_Valores = MyDAL.Write_R_DET_CU(cValorData)
                End If
            Catch ex As Exception
                Set_Valores = 0
                WriteLog("", ex.ToString, clsMain.eLogtype.Erro, False)
            Finally
                MyDAL = Nothing
            End Try
        Catch ex As Exception
            WriteLog("", ex.ToString, clsMain.eLogtype.Erro, False)
        End Try
    End Function

    ''' <summary>
    ''' Reads name/value rows and fills only the fields whose trimmed NOME is recognised. Other
    ''' names are ignored, and fields with no row keep the new object's defaults. Numeric fields use
    ''' Val, so 12abc becomes 12 and non-numeric text becomes 0. VALORES_VALOR uses CDec, which
    ''' throws on non-numeric text, and any exception makes the method return Nothing.
    ''' </summary>
    Public Function Get_ValorCobrarPadrao(ByVal IdUtiliza As Long) As clsValores_VO.clsValoresCobrarPadrao
        Dim MyDal As New clsValores_DAL
        Dim valorCP As New clsValores_VO.clsValoresCobrarPadrao
        Dim dsRet As DataTable
        Get_ValorCobrarPadrao = Nothing
        Try
            MyDal.SQLConnectionString = _SQLConnectionString
            dsRet = MyDal.Read_ValorCobrarPadrao(IdUtiliza)
            For Each dr As DataRow In dsRet.Rows
                Select Case Trim(dr("NOME"))
                    Case "VALORES_TIPO"
                        valorCP.Tipo = Val(dr("VALOR_STR"))
                    Case "VALORES_CALCULO"
                        valorCP.Calculo = Val(dr("VALOR_STR"))
                    Case "VALORES_VALOR"
                        valorCP.Valor = CDec(dr("VALOR_STR"))
                    Case "VALORES_QT"
                        valorCP.QT = Val(dr("VALOR_STR"))
                    Case "VALORES_DURACAO"
                        valorCP.Duracao = Trim(dr("VALOR_STR"))
                    Case "VALORES_DD"
                        valorCP.DD = Val(dr("VALOR_STR"))
                    Case "VALORES_HH"
                        valorCP.HH = Val(dr("VALOR_STR"))
                    Case "VALORES_MM"
                        valorCP.MM = Val(dr("VALOR_STR"))
                End Select
            Next
            Get_ValorCobrarPadrao = valorCP
        Catch ex As Exception
            WriteLog("", ex.ToString, clsMain.eLogtype.Erro, False)
        Finally
            MyDal = Nothing
        End Try
    End Function

#End Region

End Class
