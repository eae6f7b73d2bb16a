Imports MileVex.o.VO.clsMapasFact_VO
Imports Util.o.SQLT.clsSQLT
Imports Util.o.Log.clsMain

Public Class clsMapasFact_DAL
    Property SQLConnectionString As String
    Property logPath As String

    Property ErrNumber As Long
    Property ErrDescriprion As String

    ''' <summary>
    ''' Builds one SQL text from the filter object and returns the rows as a DataTable, or Nothing
    ''' on any failure. DocFact adds five invoiced-document blocks and DocProforma adds three more.
    ''' If both are set, the two groups are joined by UNION ALL. Every block returns the same 13
    ''' columns in the same order (ID, DATA, TIPODOC, SERIE, NRDOC, VALOR, INCIDENCIA, Taxa,
    ''' ValorImpostoC, ValorImpostoD, ANULADO, NRCLIENTE, CLIENTEs_NOME), which UNION ALL needs.
    ''' Changing the column list in one block means changing it in all of them.
    ''' </summary>
    Public Function Read_LstImpostoSobreConsumo(ByVal cImpostoConsumo As clsMapasFactFind_VO) As DataTable

        Dim oDataTable As New DataTable
        Dim oSQLT As New Util.o.SQLT.clsSQLT
        Dim DR As SqlClient.SqlDataReader
        Dim cSQL As String
        Dim cDataInicio As String
        Dim cDataFim As String

        ' The default result is Nothing, so every path that logs an error and stops without
        ' loading returns Nothing to the caller.
        Read_LstImpostoSobreConsumo = Nothing

        Try

            ' The dates go inside quoted SQL literals, so single quotes are doubled. The text must
            ' be in a form SQL Server can convert for comparison with the DATA columns.
            cDataInicio = Replace(cImpostoConsumo.DataInicio, "'", "''")
            cDataFim = Replace(cImpostoConsumo.DataFim, "'", "''")

            cSQL = ""
            ' This branch has five blocks: expense and fee notes with an invoice, provision or
            ' advance invoices, receipts (PAGA), and NCREDITO rows with TIPO 1 and with TIPO 2.
            If cImpostoConsumo.DocFact Then

                ' cSQL is still empty here, so the IIf gives "". The same guard in the DocProforma
                ' branch is what puts UNION ALL between the two groups.
                cSQL = IIf(cSQL <> "", cSQL & " UNION ALL ", "")

                ' INCIDENCIA adds the three movement totals (ID_T_MOV 1, 2, 3), each multiplied by
                ' its HONOR factor (ddic, dndic, HONic), then subtracts provisions times their IC.
                ' Example: DD 100 with ddic 1, DnD 50 with dndic 0, HON 200 with HONic 1, no
                ' provisions: 100 + 0 + 200 = 300. coalesce turns a missing category into 0.
                cSQL = cSQL & "SELECT FACTURAS.ID_FACTURA as ID, FACTURAS.DATA as DATA, 'Factuas de Nota de Despesas e Honorários' as TIPODOC, FACTURAs.SERIE as SERIE, FACTURAs.NRDOC as NRDOC,HONOR.VALOR as VALOR, ((coalesce(VALORESCOBRAR_DD.valoresacobrar,0) * coalesce(honor.ddic,0)) + (coalesce(VALORESCOBRAR_DnD.valoresacobrar,0) * coalesce(honor.dndic,0)) + (coalesce(VALORESCOBRAR_HON.valoresacobrar,0) * coalesce(honor.HONic,0))) - (coalesce(valoresprovisoes.valor,0) * coalesce(valoresprovisoes.IC,0) ) as INCIDENCIA, HONOR.IC as Taxa, (   "
                ' The tax multiplies each category total by (factor * honor.ic) / 100. Example:
                ' HON 200, HONic 1, ic 23 gives 200 * 23 / 100 = 46. honor.ic is not wrapped in
                ' coalesce, so a NULL ic makes these terms, and so ValorImpostoC, NULL.
                cSQL = cSQL & " (coalesce(VALORESCOBRAR_DD.valoresacobrar,0) * (   (coalesce(honor.ddic,0) * honor.ic) / 100 )   ) +   "
                cSQL = cSQL & " (coalesce(VALORESCOBRAR_DnD.valoresacobrar,0) * ( ( coalesce(honor.dndic,0) * honor.ic) / 100 )   ) +   "
                cSQL = cSQL & " (coalesce(VALORESCOBRAR_HON.valoresacobrar,0)  * (  ( coalesce(honor.HONic,0) * honor.ic) / 100 )    )   "
                ' In this block all tax goes to ValorImpostoC; ValorImpostoD is fixed at 0. A
                ' matching FACTNULA row has a non-null DATA, which marks the line 'ANULADO'. With
                ' no row, the left join gives NULL, which coalesce turns into ''.
                cSQL = cSQL & ")  - ((coalesce(valoresprovisoes.valor,0) * coalesce(valoresprovisoes.IC,0)) / 100 ) as ValorImpostoC , 0 as ValorImpostoD , case rtrim(cast(coalesce(FACTNULA.DATA,'') as varchar(50) )) WHEN '' THEN '' ELSE 'ANULADO' END  as ANULADO, CLIENTES.NUMERO as NRCLIENTE, PESSOAS.NOME as CLIENTEs_NOME "
                ' This inner join keeps only HONOR rows that have at least one 'D' link in
                ' R_MOV_HO. The GROUP BY leaves one row per id_honor, so the join does not
                ' multiply HONOR rows.
                cSQL = cSQL & "FROM HONOR (NOLOCK) INNER JOIN FACTURAS ON HONOR.ID_FACTURA = FACTURAS.ID_FACTURA left outer join factnula on facturas.id_factura = factnula.id_factura inner join  (select r_mov_ho.id_honor from r_mov_ho where r_mov_ho.MOVDEBITO = 'D' group by r_mov_ho.id_honor) as MOVNDH on honor.ID_HONOR = MOVNDH.id_honor   "
                cSQL = cSQL & " inner join CLIENTES (NOLOCK) ON HONOR.ID_CLIENTE = CLIENTES.ID_CLIENTE INNER JOIN PESSOAS (NOLOCK) ON CLIENTES.ID_PESSOA = PESSOAS.ID_PESSOA "
                ' Each VALORESCOBRAR subquery gives one summed row per honor, so its left join
                ' adds no rows. VALORESPROVISOES groups by honor together with IVA, IRS and IC. An
                ' honor whose provisions carry several distinct rate combinations therefore
                ' appears once per combination.
                cSQL = cSQL & "    left outer join     (select coalesce(sum(mov.valor),0) as VALORESACOBRAR, R_MOV_HO.id_honor from mov inner join r_mov_ho on mov.id_mov = r_mov_ho.id_mov where r_mov_ho.MOVDEBITO = 'D' and mov.ID_T_MOV = 1 group by r_mov_ho.ID_HONOR ) as VALORESCOBRAR_DD on honor.ID_HONOR = VALORESCOBRAR_DD.id_honor left outer join     (select coalesce(sum(mov.valor),0) as VALORESACOBRAR, R_MOV_HO.id_honor from mov inner join r_mov_ho on mov.id_mov = r_mov_ho.id_mov where r_mov_ho.MOVDEBITO = 'D' and mov.ID_T_MOV = 2 group by r_mov_ho.ID_HONOR ) as VALORESCOBRAR_DND on honor.ID_HONOR = VALORESCOBRAR_DND.id_honor   left outer join     (select coalesce(sum(mov.valor),0) as VALORESACOBRAR, R_MOV_HO.id_honor from mov inner join r_mov_ho on mov.id_mov = r_mov_ho.id_mov where r_mov_ho.MOVDEBITO = 'D' and mov.ID_T_MOV = 3 group by r_mov_ho.ID_HONOR ) as VALORESCOBRAR_HON on honor.ID_HONOR = VALORESCOBRAR_HON.id_honor   left outer join     (select coalesce(sum(r_mov_ho.VALOR ),0) as VALOR, coalesce((mov.IVA),0) as IVA, coalesce((mov.IRS),0) as IRS, coalesce((mov.IC),0) as IC, R_MOV_HO.id_honor from mov inner join r_mov_ho on mov.id_mov = r_mov_ho.id_mov inner join honor on r_mov_ho.ID_HONOR = honor.ID_HONOR where (r_mov_ho.MOVDEBITO= 'P' or r_mov_ho.MOVDEBITO= 'A') and (r_mov_ho.ID_TIPO= 2) and honor.tipo_regula = 0 group by r_mov_ho.ID_HONOR,mov.IVA,mov.IRS,mov.IC ) as VALORESPROVISOES on honor.ID_HONOR = VALORESPROVISOES.id_honor  "
                ' Both bounds are inclusive.
                cSQL = cSQL & " WHERE FACTURAS.DATA>= '" & cDataInicio & "' AND FACTURAS.DATA <= '" & cDataFim & "'"
                ' An Id_Cliente of zero or less means no client filter. The value is a number and
                ' is concatenated without quotes.
                If cImpostoConsumo.Id_Cliente > 0 Then
                    cSQL = cSQL & " AND CLIENTES.ID_CLIENTE = " & cImpostoConsumo.Id_Cliente
                End If


                ' UNION ALL keeps duplicate rows, so identical lines from different blocks are all
                ' reported.
                cSQL = cSQL & " UNION ALL "

                cSQL = cSQL & "SELECT FACTURAS.ID_FACTURA as ID, FACTURAS.DATA as DATA, 'Factuas de Provisões/Adiantamentos' as TIPODOC, FACTURAs.SERIE as SERIE, FACTURAs.NRDOC as NRDOC,VALORESPROVISOES.VALOR as VALOR, coalesce(VALORESPROVISOES.VALOR,0) as INCIDENCIA, VALORESPROVISOES.IC as Taxa, ( "
                cSQL = cSQL & "  coalesce(VALORESPROVISOES.VALOR,0) * (coalesce(VALORESPROVISOES.IC,0) / 100)   "
                cSQL = cSQL & " )   as ValorImpostoC , 0 as ValorImpostoD , case rtrim(cast(coalesce(FACTNULA.DATA,'') as varchar(50))) WHEN '' THEN '' ELSE 'ANULADO' end as ANULADO, CLIENTES.NUMERO as NRCLIENTE, PESSOAS.NOME as CLIENTEs_NOME "
                cSQL = cSQL & "FROM HONOR (NOLOCK) INNER JOIN FACTURAS ON HONOR.ID_FACTURA = FACTURAS.ID_FACTURA left outer join factnula on facturas.id_factura = factnula.id_factura inner join  (select coalesce(sum(mov.VALOR ),0) as VALOR, coalesce((mov.IVA),0) as IVA, coalesce((mov.IRS),0) as IRS,coalesce((mov.IC),0) as IC, R_MOV_HO.id_honor from mov inner join r_mov_ho on mov.id_mov = r_mov_ho.id_mov where (r_mov_ho.MOVDEBITO= 'C' or r_mov_ho.MOVDEBITO= 'P' or r_mov_ho.MOVDEBITO= 'A') and (r_mov_ho.ID_TIPO= 3) group by r_mov_ho.ID_HONOR,mov.IVA,mov.IRS,mov.ic ) as VALORESPROVISOES on honor.ID_HONOR = VALORESPROVISOES.id_honor "
                cSQL = cSQL & " inner join CLIENTES (NOLOCK) ON HONOR.ID_CLIENTE = CLIENTES.ID_CLIENTE INNER JOIN PESSOAS (NOLOCK) ON CLIENTES.ID_PESSOA = PESSOAS.ID_PESSOA "
                cSQL = cSQL & "left outer join (select r_mov_ho.id_honor from r_mov_ho where r_mov_ho.MOVDEBITO = 'D' group by r_mov_ho.id_honor) as MOVNDH on honor.ID_HONOR = MOVNDH.id_honor   "
                cSQL = cSQL & " left outer join     (select coalesce(sum(mov.valor),0) as VALORESACOBRAR, R_MOV_HO.id_honor from mov inner join r_mov_ho on mov.id_mov = r_mov_ho.id_mov where r_mov_ho.MOVDEBITO = 'D' and mov.ID_T_MOV = 1 group by r_mov_ho.ID_HONOR ) as VALORESCOBRAR_DD on honor.ID_HONOR = VALORESCOBRAR_DD.id_honor left outer join     (select coalesce(sum(mov.valor),0) as VALORESACOBRAR, R_MOV_HO.id_honor from mov inner join r_mov_ho on mov.id_mov = r_mov_ho.id_mov where r_mov_ho.MOVDEBITO = 'D' and mov.ID_T_MOV = 2 group by r_mov_ho.ID_HONOR ) as VALORESCOBRAR_DND on honor.ID_HONOR = VALORESCOBRAR_DND.id_honor   left outer join     (select coalesce(sum(mov.valor),0) as VALORESACOBRAR, R_MOV_HO.id_honor from mov inner join r_mov_ho on mov.id_mov = r_mov_ho.id_mov where r_mov_ho.MOVDEBITO = 'D' and mov.ID_T_MOV = 3 group by r_mov_ho.ID_HONOR ) as VALORESCOBRAR_HON on honor.ID_HONOR = VALORESCOBRAR_HON.id_honor   " & ""
                cSQL = cSQL & " WHERE FACTURAS.DATA>= '" & cDataInicio & "' AND FACTURAs.DATA <= '" & cDataFim & "'"
                If cImpostoConsumo.Id_Cliente > 0 Then
                    cSQL = cSQL & " AND CLIENTES.ID_CLIENTE = " & cImpostoConsumo.Id_Cliente
                End If

                cSQL = cSQL & " UNION ALL "

                ' Receipt figures are read already computed from PAGA. TXIC is multiplied by 100
                ' so Taxa matches the percentage scale of the other blocks; for example, 0.04
                ' becomes 4. A non-empty DATA_ANULA marks the row 'ANULADO'.
                cSQL = cSQL & "SELECT PAGA.ID_PAGA as ID, PAGA.DATA as DATA, 'Recibo' as TIPODOC, PAGA.SERIE as SERIE, PAGA.NRDOC as NRDOC,PAGA.VALOR as VALOR, PAGA.INCIDENCIAIC as INCIDENCIA, PAGA.TXIC * 100 as Taxa, PAGA.VALORIC as ValorImpostoC, 0 as ValorImpostoD , case rtrim(cast(coalesce(PAGA.DATA_ANULA,'') as varchar(50))) WHEN '' THEN '' ELSE 'ANULADO' end  as ANULADO , CLIENTES.NUMERO as NRCLIENTE, PESSOAS.NOME as CLIENTEs_NOME FROM PAGA INNER JOIN CLIENTES ON PAGA.ID_CLIENTE = CLIENTES.ID_CLIENTE INNER JOIN PESSOAS ON CLIENTES.ID_PESSOA = PESSOAS.ID_PESSOA  "
                cSQL = cSQL & " WHERE PAGA.DATA>= '" & cDataInicio & "' AND PAGA.DATA <= '" & cDataFim & "'"
                If cImpostoConsumo.Id_Cliente > 0 Then
                    cSQL = cSQL & " AND CLIENTES.ID_CLIENTE = " & cImpostoConsumo.Id_Cliente
                End If

                cSQL = cSQL & " UNION ALL "

                ' Credit notes are the NCREDITO rows with TIPO 1. Their tax total goes to
                ' ValorImpostoC, and any non-empty ANULADA value marks them 'ANULADO'.
                cSQL = cSQL & "SELECT NCREDITO.ID_NCRED as ID, NCREDITO.DATA as DATA, 'Nota de Crédito' as TIPODOC, NCREDITO.SERIE as SERIE, NCREDITO.NRDOC as NRDOC,NCREDITO.VALORTOTAL as VALOR, NCREDITO.VALOR as INCIDENCIA, NCREDITO.TIC as Taxa, NCREDITO.ICTOTAL as ValorImpostoC, 0 as ValorImpostoD , case rtrim(cast(coalesce(NCREDITO.ANULADA,'') as varchar(50))) WHEN '' THEN '' ELSE 'ANULADO' end  as ANULADO , CLIENTES.NUMERO as NRCLIENTE, PESSOAS.NOME as CLIENTEs_NOME FROM NCREDITO INNER JOIN CLIENTES ON NCREDITO.ID_CLIENTE = CLIENTES.ID_CLIENTE INNER JOIN PESSOAS ON CLIENTES.ID_PESSOA = PESSOAS.ID_PESSOA  "
                cSQL = cSQL & " WHERE NCREDITO.TIPO = 1 AND NCREDITO.DATA>= '" & cDataInicio & "' AND NCREDITO.DATA <= '" & cDataFim & "'"
                If cImpostoConsumo.Id_Cliente > 0 Then
                    cSQL = cSQL & " AND CLIENTES.ID_CLIENTE = " & cImpostoConsumo.Id_Cliente
                End If

                cSQL = cSQL & " UNION ALL "

                ' Debit notes are NCREDITO rows with TIPO 2, and they are the only block that
                ' fills ValorImpostoD. Here a NULL ANULADO or a stored '0' both count as not
                ' cancelled.
                cSQL = cSQL & "SELECT NCREDITO.ID_NCRED as ID, NCREDITO.DATA as DATA, 'Nota de Débito' as TIPODOC, NCREDITO.SERIE as SERIE, NCREDITO.NRDOC as NRDOC,NCREDITO.VALORTOTAL as VALOR, NCREDITO.VALOR as INCIDENCIA, NCREDITO.TIC as Taxa, 0 as ValorImpostoC, NCREDITO.ICTOTAL as ValorImpostoD , case rtrim(cast(coalesce(NCREDITO.ANULADA,'0') as varchar(50))) WHEN '0' THEN '' ELSE 'ANULADO' end as ANULADO , CLIENTES.NUMERO as NRCLIENTE, PESSOAS.NOME as CLIENTEs_NOME FROM NCREDITO INNER JOIN CLIENTES ON NCREDITO.ID_CLIENTE = CLIENTES.ID_CLIENTE INNER JOIN PESSOAS ON CLIENTES.ID_PESSOA = PESSOAS.ID_PESSOA  "
                cSQL = cSQL & " WHERE NCREDITO.TIPO = 2 AND NCREDITO.DATA>= '" & cDataInicio & "' AND NCREDITO.DATA <= '" & cDataFim & "'"
                If cImpostoConsumo.Id_Cliente > 0 Then
                    cSQL = cSQL & " AND CLIENTES.ID_CLIENTE = " & cImpostoConsumo.Id_Cliente
                End If

            End If

            ' This branch covers expense and fee notes filtered by their own HONOR.DATA, then
            ' advances and provisions taken from MOV.
            If cImpostoConsumo.DocProforma Then

                cSQL = IIf(cSQL <> "", cSQL & " UNION ALL ", "")

                ' Uses the same INCIDENCIA and tax formulas as the invoiced block, with no
                ' FACTURAS join. ANULADO comes from HONOR.ARQUIVADO: NULL or 'N' gives '', and any
                ' other value gives 'ANULADO'.
                cSQL = cSQL & "SELECT HONOR.ID_HONOR as ID, HONOR.DATA as DATA, 'Nota de Despesas e Honorários' as TIPODOC, HONOR.SERIE as SERIE, HONOR.NRDOC as NRDOC,HONOR.VALOR as VALOR, ((coalesce(VALORESCOBRAR_DD.valoresacobrar,0) * coalesce(honor.ddic,0)) + (coalesce(VALORESCOBRAR_DnD.valoresacobrar,0) * coalesce(honor.dndic,0)) + (coalesce(VALORESCOBRAR_HON.valoresacobrar,0) * coalesce(honor.HONic,0))) - (coalesce(valoresprovisoes.valor,0) * coalesce(valoresprovisoes.IC,0) ) as INCIDENCIA, HONOR.IC as Taxa, (   "
                cSQL = cSQL & " (coalesce(VALORESCOBRAR_DD.valoresacobrar,0) * (   (coalesce(honor.ddic,0) * honor.ic) / 100 )   ) +   "
                cSQL = cSQL & " (coalesce(VALORESCOBRAR_DnD.valoresacobrar,0) * ( ( coalesce(honor.dndic,0) * honor.ic) / 100 )   ) +   "
                cSQL = cSQL & " (coalesce(VALORESCOBRAR_HON.valoresacobrar,0)  * (  ( coalesce(honor.HONic,0) * honor.ic) / 100 )    )   "
                cSQL = cSQL & ")  - ((coalesce(valoresprovisoes.valor,0) * coalesce(valoresprovisoes.IC,0)) / 100 ) as ValorImpostoC , 0 as ValorImpostoD , case rtrim(cast(coalesce(HONOR.ARQUIVADO,'N') as varchar(50))) WHEN 'N' THEN '' ELSE 'ANULADO' end as ANULADO , CLIENTES.NUMERO as NRCLIENTE, PESSOAS.NOME as CLIENTEs_NOME "
                cSQL = cSQL & "FROM HONOR (NOLOCK) inner join  (select r_mov_ho.id_honor from r_mov_ho where r_mov_ho.MOVDEBITO = 'D' group by r_mov_ho.id_honor) as MOVNDH on honor.ID_HONOR = MOVNDH.id_honor   "
                cSQL = cSQL & " inner join CLIENTES (NOLOCK) ON HONOR.ID_CLIENTE = CLIENTES.ID_CLIENTE INNER JOIN PESSOAS (NOLOCK) ON CLIENTES.ID_PESSOA = PESSOAS.ID_PESSOA "
                cSQL = cSQL & "    left outer join     (select coalesce(sum(mov.valor),0) as VALORESACOBRAR, R_MOV_HO.id_honor from mov inner join r_mov_ho on mov.id_mov = r_mov_ho.id_mov where r_mov_ho.MOVDEBITO = 'D' and mov.ID_T_MOV = 1 group by r_mov_ho.ID_HONOR ) as VALORESCOBRAR_DD on honor.ID_HONOR = VALORESCOBRAR_DD.id_honor left outer join     (select coalesce(sum(mov.valor),0) as VALORESACOBRAR, R_MOV_HO.id_honor from mov inner join r_mov_ho on mov.id_mov = r_mov_ho.id_mov where r_mov_ho.MOVDEBITO = 'D' and mov.ID_T_MOV = 2 group by r_mov_ho.ID_HONOR ) as VALORESCOBRAR_DND on honor.ID_HONOR = VALORESCOBRAR_DND.id_honor   left outer join     (select coalesce(sum(mov.valor),0) as VALORESACOBRAR, R_MOV_HO.id_honor from mov inner join r_mov_ho on mov.id_mov = r_mov_ho.id_mov where r_mov_ho.MOVDEBITO = 'D' and mov.ID_T_MOV = 3 group by r_mov_ho.ID_HONOR ) as VALORESCOBRAR_HON on honor.ID_HONOR = VALORESCOBRAR_HON.id_honor   left outer join     (select coalesce(sum(r_mov_ho.VALOR ),0) as VALOR, coalesce((mov.IVA),0) as IVA, coalesce((mov.IRS),0) as IRS, coalesce((mov.IC),0) as IC, R_MOV_HO.id_honor from mov inner join r_mov_ho on mov.id_mov = r_mov_ho.id_mov inner join honor on r_mov_ho.ID_HONOR = honor.ID_HONOR where (r_mov_ho.MOVDEBITO= 'P' or r_mov_ho.MOVDEBITO= 'A') and (r_mov_ho.ID_TIPO= 2) and honor.tipo_regula = 0 group by r_mov_ho.ID_HONOR,mov.IVA,mov.IRS,mov.IC ) as VALORESPROVISOES on honor.ID_HONOR = VALORESPROVISOES.id_honor  "
                cSQL = cSQL & " WHERE HONOR.DATA>= '" & cDataInicio & "' AND HONOR.DATA <= '" & cDataFim & "'"
                If cImpostoConsumo.Id_Cliente > 0 Then
                    cSQL = cSQL & " AND CLIENTES.ID_CLIENTE = " & cImpostoConsumo.Id_Cliente
                End If

                cSQL = cSQL & " UNION ALL "

                ' Advances are MOV rows with DEBITO 'A' reached through PROV. The tax is VALOR *
                ' IC / 100, and ANULADO is always ''.
                cSQL = cSQL & "SELECT PROV.ID_PROV as ID, MOV.DATA as DATA, 'Adiantamento' as TIPODOC, PROV.SERIE as SERIE, PROV.NRDOC as NRDOC,MOV.VALOR as VALOR, MOV.VALOR as INCIDENCIA, MOV.IC as Taxa, MOV.VALOR * (MOV.IC/100) as ValorImpostoC, 0 as ValorImpostoD , '' as ANULADO , CLIENTES.NUMERO as NRCLIENTE, PESSOAS.NOME as CLIENTEs_NOME FROM PROV INNER JOIN MOV ON PROV.ID_MOV = MOV.ID_MOV INNER JOIN CLIENTES ON MOV.ID_CLIENTE = CLIENTES.ID_CLIENTE INNER JOIN PESSOAS ON CLIENTES.ID_PESSOA = PESSOAS.ID_PESSOA  "
                cSQL = cSQL & " WHERE MOV.DEBITO = 'A' AND MOV.DATA>= '" & cDataInicio & "' AND MOV.DATA <= '" & cDataFim & "'"
                If cImpostoConsumo.Id_Cliente > 0 Then
                    cSQL = cSQL & " AND CLIENTES.ID_CLIENTE = " & cImpostoConsumo.Id_Cliente
                End If

                cSQL = cSQL & " UNION ALL "

                ' Same as the advance block, but for MOV rows with DEBITO 'P'.
                cSQL = cSQL & "SELECT PROV.ID_PROV as ID, MOV.DATA as DATA, 'Provisões' as TIPODOC, PROV.SERIE as SERIE, PROV.NRDOC as NRDOC,MOV.VALOR as VALOR, MOV.VALOR as INCIDENCIA, MOV.IC as Taxa, MOV.VALOR * (MOV.IC/100) as ValorImpostoC, 0 as ValorImpostoD , '' as ANULADO , CLIENTES.NUMERO as NRCLIENTE, PESSOAS.NOME as CLIENTEs_NOME FROM PROV INNER JOIN MOV ON PROV.ID_MOV = MOV.ID_MOV INNER JOIN CLIENTES ON MOV.ID_CLIENTE = CLIENTES.ID_CLIENTE INNER JOIN PESSOAS ON CLIENTES.ID_PESSOA = PESSOAS.ID_PESSOA  "
                cSQL = cSQL & " WHERE MOV.DEBITO = 'P' AND MOV.DATA>= '" & cDataInicio & "' AND MOV.DATA <= '" & cDataFim & "'"
                If cImpostoConsumo.Id_Cliente > 0 Then
                    cSQL = cSQL & " AND CLIENTES.ID_CLIENTE = " & cImpostoConsumo.Id_Cliente
                End If

            End If

            ' The steps run in a fixed order: open the connection, confirm it is Open, create the
            ' command, run the reader, load, then close the command and the connection. Each
            ' failed step writes the helper's error to the log and leaves the result Nothing.
            With oSQLT

                .Go_SqlOpenConnection(_SQLConnectionString)
                If .dbConnection.State = ConnectionState.Open Then

                    If .Go_SqlCreateCommand(False, 240) Then

                        DR = .Go_ExecuteCommand(cSQL, sExecuteType.ExecuteReader)

                        If .ErrorNumber = 0 Then
                            ' DataTable.Load reads the whole reader before it is closed, so the
                            ' table stays usable after the connection closes.
                            oDataTable.Load(DR)
                            Read_LstImpostoSobreConsumo = oDataTable
                            DR.Close()
                        Else
                            WriteLog(_logPath, .ErrorNumber & " - " & .ErrorDescription, True, False)
                        End If

                        .Go_SqlCloseCommand(False)
                    Else
                        WriteLog(_logPath, .ErrorNumber & " - " & .ErrorDescription, True, False)
                    End If

                    .Go_SqlCloseConnection()
                Else
                    WriteLog(_logPath, .ErrorNumber & " - " & .ErrorDescription, True, False)
                End If

            End With


        Catch ex As Exception
            ' Exceptions are logged and not rethrown, so the caller only sees a Nothing result.
            WriteLog(_logPath, ex.ToString(), True, False)

        Finally
            ' The Finally block runs on every path, so the command and connection are also closed
            ' when an exception skipped the closes inside the With block.
            oSQLT.Go_SqlCloseCommand(False)
            oSQLT.Go_SqlCloseConnection()
            oSQLT = Nothing
        End Try

    End Function


    ''' <summary>
    ''' All four properties start empty or zero. The caller must set SQLConnectionString and logPath
    ''' before reading, because the query and the logging use them.
    ''' </summary>
    Sub New()
        On Error Resume Next

        _SQLConnectionString = ""
        _logPath = ""
        _ErrNumber = 0
        _ErrDescriprion = ""
    End Sub

End Class
