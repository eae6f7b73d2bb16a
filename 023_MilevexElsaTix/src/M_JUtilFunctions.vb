' Loads a table from an XML file under M_Base._RemotePath into the shared lstTaxaJusticaInj.
' Get_TaxaJustica then looks amounts up in that table. DB2Memory_TaxaJusticaInj must run first. A
' lookup returns ValorUnidadeConta times the ParteUC of the first entry whose Valor is at least
' the amount.
Imports System.Xml
Friend Module M_JUtilFunctions
      Public Structure tValoresUC
            Dim Valor As Double
            Dim ParteUC As Double
      End Structure
      Public Structure tTaxaJusticaInj
            Dim ValorUnidadeConta As Double
            Dim ValoresUC() As tValoresUC
      End Structure
      Public lstTaxaJusticaInj As tTaxaJusticaInj
      Public Function DB2Memory_TaxaJusticaInj() As Boolean
            Dim MyXMLDocument As XmlDocument
            MyXMLDocument = New XmlDocument
            Try
                  DB2Memory_TaxaJusticaInj = False
                  Dim i As Long
                  i = 0
                  ' The table is rebuilt with only slot 0, which stays unused, and entries start
                  ' at 1. A missing file leaves UBound at 0, so lookups return 0.
                  lstTaxaJusticaInj.ValoresUC = Nothing
                  ReDim lstTaxaJusticaInj.ValoresUC(i)
                  If System.IO.File.Exists(M_Base._RemotePath & "\MODELOS\XMLDB\TAXAJUSTICAINJUNCOES.XML") = True Then
                        MyXMLDocument.Load(M_Base._RemotePath & "\MODELOS\XMLDB\TAXAJUSTICAINJUNCOES.XML")
                        lstTaxaJusticaInj.ValorUnidadeConta = M_Generic.Get_DblFromStr(MyXMLDocument.DocumentElement.SelectSingleNode("UNIDADECONTA/VALOR").InnerText)
                        Dim cnt As Long
                        ' The loop runs over the child count of the first REGISTOS element. The
                        ' XPath index REGISTO[cnt] is 1-based, matching i.
                        For cnt = 1 To MyXMLDocument.GetElementsByTagName("REGISTOS").Item(0).ChildNodes.Count
                              i = i + 1
                              ReDim Preserve lstTaxaJusticaInj.ValoresUC(i)
                              lstTaxaJusticaInj.ValoresUC(i).Valor = M_Generic.Get_DblFromStr(MyXMLDocument.DocumentElement.SelectSingleNode("REGISTOS/REGISTO[" & Trim(Str(cnt)) & "]/VALOR").InnerText)
                              lstTaxaJusticaInj.ValoresUC(i).ParteUC = M_Generic.Get_DblFromStr(MyXMLDocument.DocumentElement.SelectSingleNode("REGISTOS/REGISTO[" & Trim(Str(cnt)) & "]/PARTEUC").InnerText)
                              ' DoEvents keeps the window message loop running while the loop
                              ' works.
                              System.Windows.Forms.Application.DoEvents()
                        Next
                        DB2Memory_TaxaJusticaInj = True
                  End If
            Catch ex As Exception
                  M_Log.ProcessError("DB2Memory_TaxaJusticaInj", ex.ToString())
            Finally
                  MyXMLDocument = Nothing
            End Try
      End Function
      Public Function Get_TaxaJustica(ByVal Valor As Double) As Double
            Try
                  Get_TaxaJustica = 0.0#

                  Dim i As Long
                  i = 0
                  If Valor > 0 Then
                        ' If the table was never loaded, the array is Nothing and UBound throws;
                        ' the error is logged and 0 returned. Amounts of zero or less also return
                        ' 0.
                        i = UBound(lstTaxaJusticaInj.ValoresUC)
                        If i > 0 Then
                              Get_TaxaJustica = 0.0#
                              Dim cnt As Long
                              For cnt = 1 To i
                                    ' Entries are checked in file order, so thresholds must
                                    ' ascend. Take ValorUnidadeConta 100 and entries (1000, 0.5),
                                    ' (5000, 1): an amount of 3000 matches the second entry and
                                    ' gives 100. An amount above every Valor returns 0.
                                    If Valor <= lstTaxaJusticaInj.ValoresUC(cnt).Valor Then
                                          Get_TaxaJustica = lstTaxaJusticaInj.ValorUnidadeConta * lstTaxaJusticaInj.ValoresUC(cnt).ParteUC
                                          Exit For
                                    End If
                                    System.Windows.Forms.Application.DoEvents()
                              Next
                        End If
                  End If
            Catch ex As Exception
                  M_Log.ProcessError("Get_TaxaJustica", ex.ToString())
            End Try
      End Function
End Module
