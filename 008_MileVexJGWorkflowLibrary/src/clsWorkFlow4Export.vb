' Exports a joined list of case numbers, tribunal numbers and lawyer names from the database to a
' CSV file under the remote path. Go_ExportProcessos decides when an export runs by comparing an
' hour-stamp key with the shared LastProcessed value. It forces a run when Get_ExportedFileOK
' finds the existing file missing or empty. Go_ExportInfoProc runs the query, truncates the file
' and appends escaped rows in batches. Errors are logged through M_Log.ProcessError under a fixed
' application name and are not rethrown.
Imports System.Data.SqlClient

Imports MileVex.JGWFLib
Imports MileVex.JGWFLib.M_Main
Imports MileVex.JGWFLib.M_DatabaseIO
Imports MileVex.JGWFLib.M_GetDBInfo

Public Class clsWorkFlow4Export


    Sub Go_ExportProcessos()
        Try

            ' Hour-stamp key: runs at 11:05 and 11:40 give the same value, so the later run fails
            ' the greater-than test below and exports nothing. Format returns a string, which is
            ' converted to Integer here.
            Dim theLastProcessed As Integer = Format(Now, "yyyyMMddHH")
            Dim theExportStep As Boolean = False

            ' These are the scheduled export hours; outside them an export happens only when
            ' LastProcessed is 0.
            theExportStep = (Now.Hour = 6 Or Now.Hour = 11 Or Now.Hour = 14 Or Now.Hour = 16)

            ' A missing or empty output file resets LastProcessed, so the next check forces a
            ' re-export whatever the hour.
            If Not Get_ExportedFileOK() Then LastProcessed = 0

            ' Both conditions must hold: a forced or scheduled run, and a key newer than the last
            ' export. This allows at most one export per hour.
            If (LastProcessed = 0 Or theExportStep) AndAlso theLastProcessed > LastProcessed Then
                Go_ExportInfoProc()

                ' The key is recorded even if Go_ExportInfoProc logged an error, because that
                ' method catches its own exceptions.
                LastProcessed = theLastProcessed
            End If

        Catch ex As Exception
            ProcessError("codeActivityReportExport_ExecuteCode", Err.Number, Err.Description, ex.ToString, "JalvoRa.Workflow4ReportingExport")
        End Try
    End Sub
    ''' <summary>
    ''' Returns True only when the file can be read and has content. A missing file raises an
    ''' exception that is logged, so the result stays False.
    ''' </summary>
    Private Function Get_ExportedFileOK() As Boolean
        Dim theFileName As String
        Dim theFilePath As String

        theFileName = "ProcResult.csv"
        theFilePath = MileVex.JGWFLib.M_Main.PP.RemotePath & "EXPORTAR\PROCResult\"

        Get_ExportedFileOK = False
        Try
            If System.IO.File.ReadAllText(theFilePath & theFileName) <> "" Then
                Get_ExportedFileOK = True
            End If
        Catch ex As Exception
            M_Log.ProcessError("Get_ExportedFileOK", Err.Number, Err.Description, ex.ToString, "JalvoRa.Workflow4ReportingExport")
        End Try
    End Function

    Private Sub Go_ExportInfoProc()
        Dim theExportFileContent As String
        Dim DR As SqlDataReader
        Dim theSQLConnection As New cSQL
        Dim SQL As String
        Dim theCount As Integer
        Dim theFileName As String
        Dim theFilePath As String

        theFileName = "ProcResult.csv"
        theFilePath = MileVex.JGWFLib.M_Main.PP.RemotePath & "EXPORTAR\PROCResult\"
        Try
            theExportFileContent = ""

            ' Creates the export folder if it does not exist and does nothing if it already does.
            System.IO.Directory.CreateDirectory(theFilePath)

            theSQLConnection.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)

            ' The left joins keep every PROC row even when it has no tribunal number or lawyer.
            ' Coalesce turns missing values into empty strings, so Trim and Replace below never
            ' receive DBNull. A case with several lawyers yields one row per lawyer.
            SQL = "SELECT rtrim([PROC].numero) PROC_NUMERO, " & _
                  "rtrim(coalesce(proctrib.numtrib,'')) PROC_NUMTRIB, " & _
                  "rtrim(coalesce(pessoas.nome,'')) ADV_NOME, " & _
                  "rtrim(coalesce(adv.nomeprofissional,'')) ADV_NOMEPROFISSIONAL, " & _
                  "rtrim(coalesce(adv.INICIAIS,'')) ADV_INICIAIS " & _
                  "FROM [PROC] left outer join pro" & _
                  "ctrib on [proc].id_proc = proctrib.id_proc " & _
                  "left outer join adv_sub on [proc].id_proc = adv_sub.id_proc " & _
                  "left outer join adv on adv_sub.id_adv = adv.id_adv " & _
                  "left outer join pessoas on adv.id_pessoa = pessoas.id_pessoa " & _
                  ""

            DR = theSQLConnection.JExecuteSQL(SQL, True, False)

            ' Query failures are reported through ErrorNumber rather than as an exception. The
            ' Else branch logs them with the SQL text in place of an exception description.
            If theSQLConnection.ErrorNumber = 0 Then
                ' With no rows, the existing file is left untouched and no header is written.
                If DR.HasRows Then

                    ' The header uses the same format as the data rows: each field is wrapped in
                    ' double quotes, commas inside it become semicolons, CR and LF are removed,
                    ' and fields are separated by commas.
                    theExportFileContent &= ControlChars.Quote
                    theExportFileContent &= Replace(Replace(Replace(Trim("Proc Numero"), ",", ";"), vbLf, ""), vbCr, "")
                    theExportFileContent &= ControlChars.Quote & ","

                    theExportFileContent &= ControlChars.Quote
                    theExportFileContent &= Replace(Replace(Replace(Trim("Proc Numero Tribunal"), ",", ";"), vbLf, ""), vbCr, "")
                    theExportFileContent &= ControlChars.Quote & ","

                    theExportFileContent &= ControlChars.Quote
                    theExportFileContent &= Replace(Replace(Replace(Trim("Adv Nome"), ",", ";"), vbLf, ""), vbCr, "")
                    theExportFileContent &= ControlChars.Quote & ","

                    theExportFileContent &= ControlChars.Quote
                    theExportFileContent &= Replace(Replace(Replace(Trim("Adv Nome Profissional"), ",", ";"), vbLf, ""), vbCr, "")
                    theExportFileContent &= ControlChars.Quote & ","

                    theExportFileContent &= ControlChars.Quote
                    theExportFileContent &= Replace(Replace(Replace(Trim("Adv Iniciais"), ",", ";"), vbLf, ""), vbCr, "")
                    theExportFileContent &= ControlChars.Quote
                    theExportFileContent &= vbCrLf

                    ' Empties the file before appending. The header stays in the buffer and is
                    ' written out with the first batch.
                    IO.File.WriteAllText(theFilePath & theFileName, "", System.Text.Encoding.UTF8)

                    While DR.Read

                        theExportFileContent &= ControlChars.Quote
                        theExportFileContent &= Replace(Replace(Replace(Trim(DR.Item("PROC_NUMERO")), ",", ";"), vbLf, ""), vbCr, "")
                        theExportFileContent &= ControlChars.Quote & ","

                        theExportFileContent &= ControlChars.Quote
                        theExportFileContent &= Replace(Replace(Replace(Trim(DR.Item("PROC_NUMTRIB")), ",", ";"), vbLf, ""), vbCr, "")
                        theExportFileContent &= ControlChars.Quote & ","

                        theExportFileContent &= ControlChars.Quote
                        ' Unlike the other columns, the name column is passed through
                        ' M_Cifrar.Cifrar with False before escaping.
                        theExportFileContent &= Replace(Replace(Replace(Trim(M_Cifrar.Cifrar(DR.Item("ADV_NOME"), False)), ",", ";"), vbLf, ""), vbCr, "")
                        theExportFileContent &= ControlChars.Quote & ","

                        theExportFileContent &= ControlChars.Quote
                        theExportFileContent &= Replace(Replace(Replace(Trim(DR.Item("ADV_NOMEPROFISSIONAL")), ",", ";"), vbLf, ""), vbCr, "")
                        theExportFileContent &= ControlChars.Quote & ","

                        theExportFileContent &= ControlChars.Quote
                        theExportFileContent &= Replace(Replace(Replace(Trim(DR.Item("ADV_INICIAIS")), ",", ";"), vbLf, ""), vbCr, "")
                        theExportFileContent &= ControlChars.Quote
                        theExportFileContent &= vbCrLf

                        theCount += 1

                        ' Flushes every 100 rows to keep the buffer small. The first flush also
                        ' carries the header, so it holds 101 lines.
                        If theCount >= 100 Then
                            If theExportFileContent <> "" Then
                                IO.File.AppendAllText(theFilePath & theFileName, theExportFileContent)

                                theExportFileContent = ""
                                theCount = 0
                            End If
                        End If
                    End While

                    ' Writes the remaining rows: with 250 rows, two batches of 100 are flushed
                    ' inside the loop and the last 50 here.
                    If theExportFileContent <> "" Then
                        IO.File.AppendAllText(theFilePath & theFileName, theExportFileContent, System.Text.Encoding.UTF8)

                        theExportFileContent = ""
                        theCount = 0
                    End If

                End If

            Else
                M_Log.ProcessError("Go_ExportPr4ocessos", theSQLConnection.ErrorNumber, theSQLConnection.ErrorDescription, SQL, "JalvoRa.Workflow4ReportingExport")
            End If

        Catch ex As Exception
            M_Log.ProcessError("Go_ExportPr4ocessos", Err.Number, Err.Description, ex.ToString, "JalvoRa.Workflow4ReportingExport")
        Finally
            ' Runs on both success and failure. The reader is closed before the connection it
            ' reads from.
            If DR IsNot Nothing AndAlso Not DR.IsClosed Then DR.Close()
            theSQLConnection.SqlCloseConnection()
            theSQLConnection = Nothing
            DR = Nothing
        End Try
    End Sub

End Class
