' Drives a SAF-T PT export from a form. The user picks a fiscal start and end period, a schema
' version and a folder, and the export button hands off to a routine for that version. Each
' routine resets the shared SafTPtBase totals and period and works out the date range. It then
' fills the in-memory SAF-T structure, has a ClsSAFTPT2XML class write the XML file, keeps a copy
' in a SAFT folder beside the executable and records the run through Gravar_SAFT_Export. The start
' month and export folder are saved through the MileVex property store and restored on load.
' Option Compare Text makes every string comparison here ignore case, including the period check
' that compares year-month text.
Option Compare Text
Imports Util.o.Generic
Imports MileVex.SAFTPT2XML
Imports MileVex.JPM
Imports System
Imports System.Data.OleDb
Imports System.IO
Imports System.Data.SqlClient
Imports System.Security.Cryptography


Public Class Form_Main

    ''' <summary>
    ''' Exports under schema 1.03. The steps must run in this order: period and totals are set on
    ''' SafTPtBase before Fill_SAFTPT runs, and the XML is written before the file is copied and
    ''' read back for the export record.
    ''' </summary>
    Private Sub Go_ExportSaft_103()
        Dim myClsSAFTPT2XML As New ClsSAFTPT2XML_103
        Try
            SafTPtBase.AnoFiscal = cmbAnoFiscal.SelectedItem
            SafTPtBase.MesFiscal = cmbMesFiscal.SelectedItem
            SafTPtBase.AnoFiscalFim = cmbAnoFiscalFim.SelectedItem
            ' These four totals are reset because SafTPtBase is shared state that
            ' Gravar_SAFT_Export reads after the fill. SAFTPT_103 is cleared so no structure from
            ' an earlier run is passed on.
            SafTPtBase.TotalSemIVA = 0
            SafTPtBase.TotalIVA = 0
            SafTPtBase.TotalComIVA = 0
            SafTPtBase.TotalDocs = 0
            SAFTPT_103 = Nothing
            PP.SAFTVersion = "1.03"
            ' An unselected combo returns Nothing, which VB treats as equal to an empty string, so
            ' this also catches no selection.
            If cmbMesFiscalFim.SelectedItem = "" Then
                MsgBox("Por favor, indique o mês final", MsgBoxStyle.Information)
                Exit Sub
            Else
                SafTPtBase.MesfiscalFim = cmbMesFiscalFim.SelectedItem
            End If
            SafTPtBase.DataInicio = DateSerial(SafTPtBase.AnoFiscal, SafTPtBase.MesFiscal, 1)
            SafTPtBase.DataFim = DateSerial(SafTPtBase.AnoFiscalFim, SafTPtBase.MesfiscalFim, 1)
            ' DataFim becomes the last day of the end month: the first of the end month, plus one
            ' month, minus one day. For end month 02 of a leap year that gives the 29th. For 12 it
            ' rolls into January of the next year and back to 31 December.
            SafTPtBase.DataFim = DateAdd(DateInterval.Month, 1, SafTPtBase.DataFim)
            SafTPtBase.DataFim = DateAdd(DateInterval.Day, -1, SafTPtBase.DataFim)
            ' Compared as text, which works because years are four digits and months come from the
            ' combo as two digits. The limit is two years past the current year-month: with
            ' current month 05 of year Y, a start of (Y+2)-05 passes and (Y+2)-06 is refused. Only
            ' the start period is checked.
            If (SafTPtBase.AnoFiscal & "-" & SafTPtBase.MesFiscal) <= (Format(Now.Year + 2, "0000") & "-" & Format(Now.Month, "00")) Then
                ' Saved before the export, so the load handler restores this start month next time
                ' even if the export then fails.
                Set_MileVexProperty("SAFTPT_MesFiscal", False, SafTPtBase.MesFiscal)
                Dim myDir As String
                ' Mid starting at the length returns the last character, so a backslash is added
                ' only when missing. An empty path gives start 0, which makes Mid throw and lands
                ' in the outer Catch.
                If Mid(txtExportPath.Text, txtExportPath.Text.Length) = "\" Then
                    myDir = txtExportPath.Text
                Else
                    myDir = txtExportPath.Text & "\"
                End If
                ' The prefix is the timestamp taken at form load, to the second, so repeated
                ' exports from the same open form reuse one name.
                Dim myFileName As String = LabNomePref.Text & txtFileName.Text & LabFileNameExt.Text
                If Fill_SAFTPT(ProgressBar2Memory) = True Then

                    ' Go_SAFTPT2XML signals failure with an empty string; any other result is
                    ' treated as success.
                    If myClsSAFTPT2XML.Go_SAFTPT2XML(SAFTPT_103, myDir, myFileName, PP.SAFTVersion) <> "" Then

                        Try
                            ' Keeps an archive copy in a SAFT folder next to the executable. A
                            ' file of the same name already there is left as it is.
                            If Dir(My.Application.Info.DirectoryPath & "\SAFT", vbDirectory) = "" Then
                                MkDir(My.Application.Info.DirectoryPath & "\SAFT")
                            End If

                            If Dir(My.Application.Info.DirectoryPath & "\SAFT\" & myFileName, vbArchive) = "" Then
                                FileCopy(myDir & myFileName, My.Application.Info.DirectoryPath & "\SAFT\" & myFileName)
                            End If


                            ' The two calls differ only in the flag after TotalComIVA: 1 when
                            ' myConfidentiality is set, else 0. Under 1.03 the working-document
                            ' count and totals are passed as zeros. The last argument is the whole
                            ' exported file read back as Windows-1252.
                            If myConfidentiality = True Then
                                Gravar_SAFT_Export(PP.ID_Utilizador,
                                        Format(Now.Date, "yyyy-MM-dd"),
                                       Format(Now.Hour, "00") & ":" & Format(Now.Minute, "00"),
                                       Format(SafTPtBase.DataInicio, "yyyy-MM-dd"),
                                       Format(SafTPtBase.DataFim, "yyyy-MM-dd"),
                                       myFileName, SafTPtBase.TotalDocs, SafTPtBase.TotalDebit,
                                       SafTPtBase.TotalCredit, SafTPtBase.TotalSemIVA,
                                       SafTPtBase.TotalIVA, SafTPtBase.TotalComIVA, 1, 0, 0.0, 0.0, 0.0,
                                       File.ReadAllText(myDir & myFileName, System.Text.Encoding.GetEncoding(1252)))
                               Else
                                Gravar_SAFT_Export(PP.ID_Utilizador,
                                       Format(Now.Date, "yyyy-MM-dd"),
                                      Format(Now.Hour, "00") & ":" & Format(Now.Minute, "00"),
                                      Format(SafTPtBase.DataInicio, "yyyy-MM-dd"),
                                      Format(SafTPtBase.DataFim, "yyyy-MM-dd"),
                                      myFileName, SafTPtBase.TotalDocs, SafTPtBase.TotalDebit,
                                      SafTPtBase.TotalCredit, SafTPtBase.TotalSemIVA,
                                      SafTPtBase.TotalIVA, SafTPtBase.TotalComIVA, 0, 0, 0.0, 0.0, 0.0,
                                      File.ReadAllText(myDir & myFileName, System.Text.Encoding.GetEncoding(1252)))
                            End If
                        Catch ex As Exception
                        End Try

                        ' Reached whether or not the archive copy and record succeeded, since the
                        ' Catch above discards their errors.
                        MsgBox("Exportação dos dados para SAF-T PT concluída!", MsgBoxStyle.Information, "Atenção")
                        ' Opens Windows Explorer on the export folder.
                        Shell("explorer " & myDir, AppWinStyle.NormalFocus)

                    Else
                        MsgBox("Ocorreu um erro na exportação dos dados para SAF-T PT!", MsgBoxStyle.Information, "Atenção")
                    End If

                Else

                    MsgBox("Erro na recolha dos dados para a exportação do ficheiro SAF-T PT!", MsgBoxStyle.Critical, "Atenção")

                End If
            Else
                MsgBox("Não é possível continuar com a exportação." & vbCrLf &
                    "Data selecionada «" & SafTPtBase.AnoFiscal & "-" & SafTPtBase.MesFiscal &
                   "» superior à data corrente «" & Format(Now.Year, "0000") & "-" & Format(Now.Month, "00") & "»", MsgBoxStyle.Exclamation, "Atenção")
            End If
        Catch ex As Exception
            ' Any exception is only logged, and the user sees no message.
            WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.Error, False)
        Finally
            myClsSAFTPT2XML = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as Go_ExportSaft_103 but under schema 1.04. It differs in the fill routine, the
    ''' two properties set on the writer, the working-document figures in the export record, the
    ''' logging of archive errors and the final folder step.
    ''' </summary>
    Private Sub Go_ExportSaft_104()
        Dim myClsSAFTPT2XML As New ClsSAFTPT2XML_104
        Try
            SafTPtBase.AnoFiscal = cmbAnoFiscal.SelectedItem
            SafTPtBase.MesFiscal = cmbMesFiscal.SelectedItem
            SafTPtBase.AnoFiscalFim = cmbAnoFiscalFim.SelectedItem
            SafTPtBase.TotalSemIVA = 0
            SafTPtBase.TotalIVA = 0
            SafTPtBase.TotalComIVA = 0
            SafTPtBase.TotalDocs = 0
            SAFTPT_104 = Nothing
            PP.SAFTVersion = "1.04"
            If cmbMesFiscalFim.SelectedItem = "" Then
                MsgBox("Por favor, indique o mês final", MsgBoxStyle.Information)
                Exit Sub
            Else
                SafTPtBase.MesfiscalFim = cmbMesFiscalFim.SelectedItem
            End If
            SafTPtBase.DataInicio = DateSerial(SafTPtBase.AnoFiscal, SafTPtBase.MesFiscal, 1)
            SafTPtBase.DataFim = DateSerial(SafTPtBase.AnoFiscalFim, SafTPtBase.MesfiscalFim, 1)
            SafTPtBase.DataFim = DateAdd(DateInterval.Month, 1, SafTPtBase.DataFim)
            SafTPtBase.DataFim = DateAdd(DateInterval.Day, -1, SafTPtBase.DataFim)
            ' Same text comparison as the 1.03 routine. The & concatenations bind before <=, so
            ' each side is built in full before comparing.
            If SafTPtBase.AnoFiscal & "-" & SafTPtBase.MesFiscal <= Format(Now.Year + 2, "0000") & "-" & Format(Now.Month, "00") Then
                Set_MileVexProperty("SAFTPT_MesFiscal", False, SafTPtBase.MesFiscal)

                Dim myDir As String
                If Mid(txtExportPath.Text, txtExportPath.Text.Length) = "\" Then
                    myDir = txtExportPath.Text
                Else
                    myDir = txtExportPath.Text & "\"
                End If

                Dim myFileName As String = LabNomePref.Text & txtFileName.Text & LabFileNameExt.Text

                If Fill_SAFTPT_104(ProgressBar2Memory) = True Then
                    ' The user id and remote path are set on the writer before Go_SAFTPT2XML runs,
                    ' so they are in place when it writes.
                    myClsSAFTPT2XML.JIdUtiliza = PP.ID_Utilizador
                    myClsSAFTPT2XML.JRemotePath = PP.RemotePath
                    If myClsSAFTPT2XML.Go_SAFTPT2XML(SAFTPT_104, myDir, myFileName, PP.SAFTVersion) <> "" Then

                        Try
                            If Dir(My.Application.Info.DirectoryPath & "\SAFT", vbDirectory) = "" Then
                                MkDir(My.Application.Info.DirectoryPath & "\SAFT")
                            End If

                            If Dir(My.Application.Info.DirectoryPath & "\SAFT\" & myFileName, vbArchive) = "" Then
                                FileCopy(myDir & myFileName, My.Application.Info.DirectoryPath & "\SAFT\" & myFileName)
                            End If
                            ' Unlike 1.03, the record carries the WorkingDocuments entry count and
                            ' TotalIVA from SAFTPT_104 and the auxTot working-document debit and
                            ' credit. These must already have been filled by Fill_SAFTPT_104.
                            If myConfidentiality = True Then
                                Gravar_SAFT_Export(PP.ID_Utilizador,
                                       Format(Now.Date, "yyyy-MM-dd"),
                                      Format(Now.Hour, "00") & ":" & Format(Now.Minute, "00"),
                                      Format(SafTPtBase.DataInicio, "yyyy-MM-dd"),
                                      Format(SafTPtBase.DataFim, "yyyy-MM-dd"),
                                      myFileName, SafTPtBase.TotalDocs, SafTPtBase.TotalDebit,
                                      SafTPtBase.TotalCredit, SafTPtBase.TotalSemIVA,
                                      SafTPtBase.TotalIVA, SafTPtBase.TotalComIVA, 1, SAFTPT_104.WorkingDocuments.NumberOfEntries,
                                      auxTotDEBITO_WorkingDocuments, auxTotCREDITO_WorkingDocuments,
                                      SAFTPT_104.WorkingDocuments.TotalIVA,
                                      File.ReadAllText(myDir & myFileName, System.Text.Encoding.GetEncoding(1252)))
                            Else
                                Gravar_SAFT_Export(PP.ID_Utilizador,
                                       Format(Now.Date, "yyyy-MM-dd"),
                                      Format(Now.Hour, "00") & ":" & Format(Now.Minute, "00"),
                                      Format(SafTPtBase.DataInicio, "yyyy-MM-dd"),
                                      Format(SafTPtBase.DataFim, "yyyy-MM-dd"),
                                      myFileName, SafTPtBase.TotalDocs, SafTPtBase.TotalDebit,
                                      SafTPtBase.TotalCredit, SafTPtBase.TotalSemIVA,
                                      SafTPtBase.TotalIVA, SafTPtBase.TotalComIVA, 0, SAFTPT_104.WorkingDocuments.NumberOfEntries,
                                      auxTotDEBITO_WorkingDocuments, auxTotCREDITO_WorkingDocuments,
                                      SAFTPT_104.WorkingDocuments.TotalIVA,
                                      File.ReadAllText(myDir & myFileName, System.Text.Encoding.GetEncoding(1252)))
                            End If
                        Catch ex As Exception
                            ' Archive and record failures are logged here but still fall through
                            ' to the success message.
                            WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.Error, False)
                        End Try

                        MsgBox("Exportação dos dados para SAF-T PT concluída!", MsgBoxStyle.Information, "Atenção")
                        ' Explorer is opened only when PP.SaveAsPath is empty; otherwise the user
                        ' is just told to check the folder.
                        If PP.SaveAsPath = "" Then
                            Shell("explorer " & myDir, AppWinStyle.NormalFocus)
                        Else
                            MsgBox("Verifique a directoria!", MsgBoxStyle.Information, "Atenção")
                        End If
                    Else
                        MsgBox("Ocorreu um erro na exportação dos dados para SAF-T PT!", MsgBoxStyle.Information, "Atenção")
                    End If
                Else
                    MsgBox("Erro na recolha dos dados para a exportação do ficheiro SAF-T PT!", MsgBoxStyle.Critical, "Atenção")

                End If
            Else
                MsgBox("Não é possível continuar com a exportação." & vbCrLf &
                      "Data selecionada «" & SafTPtBase.AnoFiscal & "-" & SafTPtBase.MesFiscal &
                     "» superior à data corrente «" & Format(Now.Year, "0000") & "-" & Format(Now.Month, "00") & "»", MsgBoxStyle.Exclamation, "Atenção")
            End If
        Catch ex As Exception
            WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.Error, False)
        Finally
            myClsSAFTPT2XML = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Fills the program properties and the form: the fiscal years up to the current one, the
    ''' months (two digits, as the period queries need), the last start month and export folder
    ''' saved (else the current month and the default folder), the newest SAF-T version and a file
    ''' name prefixed with the date and time.
    ''' </summary>
    Private Sub Form_Main_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Fill_ProgramProperties()
            SafTPtBase.VersaoMilevex = My.Application.Info.Version.ToString
            ' Eleven years, from ten years back to the current one, are added to both lists in the
            ' same order so their indexes match.
            For Ano As Integer = Now.Year - 10 To Now.Year
                cmbAnoFiscal.Items.Add(CStr(Ano))
                cmbAnoFiscalFim.Items.Add(CStr(Ano))
            Next
            For Mes As Integer = 1 To 12
                cmbMesFiscal.Items.Add(Format(Mes, "00"))
                cmbMesFiscalFim.Items.Add(Format(Mes, "00"))
            Next
            Dim MesFiscal As String = Get_MileVexProperty("SAFTPT_MesFiscal", False)
            ' A missing or unknown stored month falls back to the current month.
            If Not cmbMesFiscal.Items.Contains(MesFiscal) Then MesFiscal = Format(Now.Month, "00")
            cmbMesFiscal.SelectedItem = MesFiscal
            cmbMesFiscalFim.SelectedItem = MesFiscal
            ' Months are selected before the year because setting cmbAnoFiscal fires
            ' cmbAnoFiscal_SelectedIndexChanged. That handler copies the year to the end list and
            ' compares the two month indexes. The end year is set only through that handler.
            cmbAnoFiscal.SelectedItem = CStr(Now.Year)
            cmbSAFTVersion.SelectedItem = "1.04"
            LabNomePref.Text = Format(Now, "yyyyMMddHHmmss") & "_"
            txtFileName.Text = "SAFT-PT"
            SafTPtBase.ExportPath = Get_MileVexProperty("SAFTPT_ExportPath", False)
            If SafTPtBase.ExportPath = "" Then SafTPtBase.ExportPath = PP.SAFTPT_DefaultExportPath
            txtExportPath.Text = SafTPtBase.ExportPath
        Catch ex As Exception
            WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.Error, False)
        End Try
    End Sub

    ''' <summary>
    ''' Routes by the exact version text, so any other selection does nothing. Exceptions reaching
    ''' here are discarded, though each routine also catches its own.
    ''' </summary>
    Private Sub ButGoExportar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButGoExportar.Click
        Try
            If cmbSAFTVersion.SelectedItem = "1.03" Then
                Call Go_ExportSaft_103()
            ElseIf cmbSAFTVersion.SelectedItem = "1.04" Then
                Call Go_ExportSaft_104()
            End If
        Catch ex As Exception
        End Try

    End Sub

    Private Sub ButSelectFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButSelectFolder.Click
        Try
            FolderBrowserDialog1.Description = "Selecionar pasta para exportação"
            FolderBrowserDialog1.ShowNewFolderButton = True
            ' The dialog is preset with the current path, so on Cancel SelectedPath keeps it and
            ' the same folder is saved again. The dialog result is not checked.
            FolderBrowserDialog1.SelectedPath = txtExportPath.Text
            FolderBrowserDialog1.ShowDialog()
            If FolderBrowserDialog1.SelectedPath <> "" Then

                ' Stored with a trailing backslash so the export routines can append the file name
                ' directly. A path without one gets it added.
                If Mid(FolderBrowserDialog1.SelectedPath, FolderBrowserDialog1.SelectedPath.Length) = "\" Then
                    SafTPtBase.ExportPath = FolderBrowserDialog1.SelectedPath
                Else
                    SafTPtBase.ExportPath = FolderBrowserDialog1.SelectedPath & "\"
                End If
                txtExportPath.Text = SafTPtBase.ExportPath

                ' Persisted so Form_Main_Load shows this folder on the next start.
                Set_MileVexProperty("SAFTPT_ExportPath", False, SafTPtBase.ExportPath)

            End If
        Catch ex As Exception
            WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.Error, False)
        End Try
    End Sub

    Private Sub ButSair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButSair.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Both year lists hold the same range in the same order, so equal indexes mean equal years.
    ''' The end month only ever moves forward: start 07 with end 03 becomes end 07, while start 03
    ''' with end 07 is left alone. Changing a month alone does not run this.
    ''' </summary>
    Private Sub cmbAnoFiscal_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbAnoFiscal.SelectedIndexChanged
        If cmbAnoFiscal.SelectedIndex >= 0 Then
            cmbAnoFiscalFim.SelectedIndex = cmbAnoFiscal.SelectedIndex
            If cmbMesFiscal.SelectedIndex > cmbMesFiscalFim.SelectedIndex Then
                cmbMesFiscalFim.SelectedIndex = cmbMesFiscal.SelectedIndex
            End If
        End If
    End Sub

    Private Sub ProgressBar2Memory_Click(sender As Object, e As EventArgs) Handles ProgressBar2Memory.Click

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles cmdHLP.Click
        ' A failure to open the help topic is ignored.
        On Error Resume Next
        M_Generic.Go_JHLP("EXPORT_SAFT")
    End Sub
End Class
