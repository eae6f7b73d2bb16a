' Holds the program-wide settings and SAF-T run totals, and records each finished export in the
' SAFT_EXPORT table. PP must already carry the database connection fields before
' Gravar_SAFT_Export runs, because it opens its cSQL connection from them. That function takes two
' steps on one cSQL object. First it reads the current highest ID_FICHEIRO and hands the reader
' back. Then it inserts a row numbered one above it, holding the run's dates, file name, totals
' and full file content.
Imports MileVex.SAFTPT2XML
Imports Util.o.Log

Public Module M_GenericSAFTPT
    '============================================================
    'Module		 : M_GenericSAFTPT
    'Description : Module with global functions and variables to be used in this project.
    '============================================================

#Region "Declarations"

    Public Const RSA_DGCI_SERIAL As String = "0743"
    Public Const RSA_CERTIFICATE_VERSION As String = "1"

    Public Const RSA_DGCI_SERIAL_GERAL As String = "0000"
    Public Const RSA_CERTIFICATE_VERSION_GERAL As String = "1"

    ''' <summary>
    ''' Gravar_SAFT_Export reads only DataSource, Database, UserName, Password and
    ''' IntegratedSecurity from these shared settings.
    ''' </summary>
    Public PP As ProgramProperties

    '20150918
    Public SAFTPT_103 As ClsSAFTPT2XML_103.tSAFTPT
    Public SAFTPT_104 As ClsSAFTPT2XML_104.tSAFTPT

    '200090818
    Public SafTPtBase As sSafTPtBase

    Public Structure ProgramProperties
        Dim AppPath As String
        Dim LogPath As String
        Dim RemotePath As String
        Dim Database As String
        Dim DataSource As String
        Dim UserName As String
        Dim Password As String
        Dim IntegratedSecurity As Boolean
        Dim SAFTPT_DefaultExportPath As String
        '20160802
        Dim ErrorProcess As eTipoErrorProcess
        Dim ID_Utilizador As Long
        Dim SAFTVersion As String
        Dim SaveAsPath As String

    End Structure

    '20160802
    Public Enum eTipoErrorProcess
        ShowMessage = 0
        WriteLog = 1
    End Enum

    ''' <summary>
    ''' Per-run totals, kept as three groups of the same six figures: the main documents, Payments
    ''' and WorkingDocuments. Nothing in this module reads them.
    ''' </summary>
    Public Structure sSafTPtBase
        Dim VersaoMilevex As String
        Dim AnoFiscal As String
        Dim MesFiscal As String
        Dim DataInicio As Date
        Dim DataFim As Date

        Dim AnoFiscalFim As String
        Dim MesfiscalFim As String

        Dim PrefixoFileName As String
        Dim BaseFileName As String
        Dim ExtFileName As String
        Dim ExportPath As String


        Dim TotalDocs As Long
        Dim TotalDebit As Double
        Dim TotalCredit As Double
        Dim TotalSemIVA As Double
        Dim TotalIVA As Double
        Dim TotalComIVA As Double

        'PAYMENTS
        Dim PaymentsTotalDocs As Long
        Dim PaymentsTotalDebit As Double
        Dim PaymentsTotalCredit As Double
        Dim PaymentsTotalSemIVA As Double
        Dim PaymentsTotalIVA As Double
        Dim PaymentsTotalComIVA As Double

        'WORKINGDOCUMENTS
        Dim WorkingDocumentsTotalDocs As Long
        Dim WorkingDocumentsTotalDebit As Double
        Dim WorkingDocumentsTotalCredit As Double
        Dim WorkingDocumentsTotalSemIVA As Double
        Dim WorkingDocumentsTotalIVA As Double
        Dim WorkingDocumentsTotalComIVA As Double

    End Structure

#End Region

    ''' <summary>
    ''' Stores one export run in SAFT_EXPORT with ID_FICHEIRO set to the current maximum plus
    ''' one. Exceptions are logged, not rethrown. The return value is True only when the ID
    ''' lookup and the INSERT both succeeded.
    ''' </summary>
    Public Function Gravar_SAFT_Export(ByVal theID_UTILIZA As Long, _
                                   ByVal theDATA As String, _
                                   ByVal theHORA As String, _
                                   ByVal theDATAINICIO As String, _
                                   ByVal theDATAFIM As String, _
                                   ByVal theFILENAME As String, _
                                   ByVal theTOTALDOCS As Long, _
                                   ByVal theTOTALDEBIT As Double, _
                                   ByVal theTOTALCREDIT As Double, _
                                   ByVal theTOTALSEMIVA As Double, _
                                   ByVal theTOTALIVA As Double, _
                                   ByVal theTOTALCOMIVA As Double, _
                                   ByVal theConfidencial As Integer, _
                                   ByVal theTOTALDOCS_WD As Long, _
                                   ByVal theTOTALDEBIT_WD As Double, _
                                   ByVal theTOTALCREDIT_WD As Double, _
                                   ByVal theTOTALIVA_WD As Double, _
                                   ByVal FileContent As String) As Boolean

        Dim tsSQL As String
        Dim rsResults As SqlClient.SqlDataReader
        Dim cSQL1 As New cSQL
        Try

            ' This is set first so that the early exit after a failed lookup returns False.
            Gravar_SAFT_Export = False

            ' MAX over an empty table gives NULL, so numF stays 0 and the first export gets ID 1.
            ' With 41 as the current maximum, the new row gets 42.
            Dim numF As Long = 0

            cSQL1.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

            tsSQL = "SELECT MAX(ID_FICHEIRO) AS ID FROM SAFT_EXPORT"

            rsResults = cSQL1.JExecuteSQL(tsSQL, True, False)
            If cSQL1.ErrorNumber = 0 Then
                ' If there is no row to read, numF also stays at 0.
                If rsResults.HasRows Then
                    If rsResults.Read() Then
                        If Not IsDBNull(rsResults("ID")) Then
                            numF = rsResults("ID")
                        Else
                            numF = 0
                        End If
                    End If

                End If
            Else
                ' The function stops here and returns False without inserting.
                MsgBox("Erro na gravação da exportação SAFT em base de dados (SAFT_EXPORT)!", MsgBoxStyle.Critical, "Atenção")
                M_Log.WriteLog("Erro na gravação da exportação SAFT em base de dados (SAFT_EXPORT)!", clsMain.eLogtype.ErrorLog, False)
                cSQL1.SqlCloseConnection()
                Exit Function
            End If

            ' The reader is handed back to cSQL1 before the same object runs the INSERT.
            cSQL1.JEndExecuteSQL(rsResults)

            ' The 19 column names match the VALUES list by position, so a new column needs its
            ' value at the same place. Text goes through PrepareStringToSQL inside single quotes,
            ' and amounts go through PrepareDoubleToSQL. Trim(Str(...)) removes the leading space
            ' that Str puts before positive numbers. theFILENAME is stored in the NOME column.
            tsSQL = "INSERT INTO SAFT_EXPORT(ID_FICHEIRO, ID_UTILIZA, DATA, HORA, DATAINICIO, DATAFIM, NOME, TOTALDOCS, TOTALDEBIT, TOTALCREDIT, TOTALSEMIVA, TOTALIVA, TOTALCOMIVA, CONFIDENCIAL," & _
            "TOTALDOCS_WD, TOTALDEBIT_WD, TOTALCREDIT_WD, TOTALIVA_WD, CONTENT) VALUES " & _
            "(" & Trim(Str(numF + 1)) & ", " & theID_UTILIZA.ToString.Trim & ", '" & cSQL1.PrepareStringToSQL(theDATA) & "', '" & cSQL1.PrepareStringToSQL(theHORA) & "', '" & cSQL1.PrepareStringToSQL(theDATAINICIO) & "', '" & cSQL1.PrepareStringToSQL(theDATAFIM) & "', '" & cSQL1.PrepareStringToSQL(theFILENAME) & "', " & _
             theTOTALDOCS.ToString.Trim & ", " & cSQL1.PrepareDoubleToSQL(theTOTALDEBIT.ToString.Trim) & ", " & cSQL1.PrepareDoubleToSQL(theTOTALCREDIT.ToString.Trim) & ", " & cSQL1.PrepareDoubleToSQL(theTOTALSEMIVA.ToString.Trim) & ", " & cSQL1.PrepareDoubleToSQL(theTOTALIVA.ToString.Trim) & ", " & cSQL1.PrepareDoubleToSQL(theTOTALCOMIVA.ToString.Trim) & ", " & theConfidencial & ", " & _
             cSQL1.PrepareDoubleToSQL(theTOTALDOCS_WD.ToString.Trim) & ", " & cSQL1.PrepareDoubleToSQL(theTOTALDEBIT_WD.ToString.Trim) & ", " & cSQL1.PrepareDoubleToSQL(theTOTALCREDIT_WD.ToString.Trim) & ", " & cSQL1.PrepareDoubleToSQL(theTOTALIVA_WD.ToString.Trim) & ", '" & cSQL1.PrepareStringToSQL(FileContent) & "')"

            cSQL1.JExecuteSQL(tsSQL, True)
            ' The result reflects only the INSERT, since a failed lookup has already exited.
            Gravar_SAFT_Export = (cSQL1.ErrorNumber = 0)

            cSQL1.SqlCloseConnection()


        Catch ex As Exception
            ' The return value keeps whatever was last assigned, which is False unless the INSERT
            ' had already succeeded.
            M_Log.WriteLog(ex.ToString, clsMain.eLogtype.ErrorLog, False)
        Finally
            ' Both references are released whether or not an exception occurred.
            cSQL1 = Nothing
            rsResults = Nothing
        End Try
    End Function


End Module
