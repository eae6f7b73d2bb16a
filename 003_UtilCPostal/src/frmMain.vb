' A postal-code lookup form that filters the shared table dtCodigosPostais, lists the matching
' rows, and hands the chosen one back through the pv_ values. The district and concelho combos and
' the free-text box are combined into one DataTable.Select filter. The search runs under a splash
' screen that can be stopped mid-list. OK splits the selected line into four pv_ fields, and
' Cancel blanks them. Files dropped on the caption label are validated and imported into
' pv_FilesDBPath.
Option Explicit On

Imports Util.Log.ModLog
Imports Util.CPostal.ModMain
Imports System.Data
Imports System.Data.OleDb
Imports System.Threading

Public Class frmMain

    ''' <summary>
    ''' Leaving the district combo refills the concelho combo from the chosen district, so the
    ''' concelho choices match before a search reads them.
    ''' </summary>
    Private Sub cmbDistritos_LostFocus(sender As Object, e As System.EventArgs) Handles cmbDistritos.LostFocus

        Try

            Go_FillCmbConcelhosFromDistritos(cmbConcelhos, cmbDistritos)

        Catch ex As Exception
            Writelog_AA(ex.ToString, Util.Log.clsMain.eLogtype.__Erro, Util.Log.clsMain.eRegShowLogInfo.__Log)
        End Try
    End Sub

    Private Sub ButFindCP_Click(sender As System.Object, e As System.EventArgs) Handles ButFindCP.Click
        Try

            Prep_Go_FindRecords()

        Catch ex As Exception
            Writelog_AA(ex.ToString, Util.Log.clsMain.eLogtype.__Erro, Util.Log.clsMain.eRegShowLogInfo.__Log)
        End Try
    End Sub

    ''' <summary>
    ''' Shows a splash screen locked to this form with its main bar at 2 of 3, then runs the search
    ''' with it. The Finally block disposes the splash even when the search throws.
    ''' </summary>
    Public Sub Prep_Go_FindRecords()

        Dim ClsSplash As New Util.SplashScreen.ClsMain

        Try
            With ClsSplash
                .StopProcess = False
                .AllowStopProcess = True

                .LockForm = Me
                .Caption = ""
                .LabTitle = "A processar informação"
                .LabSubTitle = "Aguarde um momento..."
                .ProgBarMax_Main = 3
                .ProgBarVal_Main = 3 - 1
                .Go_SplashScreen()
            End With

            Me.Go_FindRecords(ClsSplash)

        Catch ex As Exception
            Writelog_AA(ex.ToString, Util.Log.clsMain.eLogtype.__Erro, Util.Log.clsMain.eRegShowLogInfo.__Log)
        Finally
            ClsSplash.Dispose()
            ClsSplash = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Returns the number of lines put in the list, or -1 if an exception is logged first.
    ''' ClsSplash is taken as Object, so its members are late-bound.
    ''' </summary>
    Public Function Go_FindRecords(ByRef ClsSplash As Object) As Integer

        Dim ItemCMB As New clsItem
        Dim Lret As Integer = -1
        Dim Filter As String, FilterE As String

        Try

            lstCodigosPostais.Items.Clear()

            Filter = "" : Dim IDD As String = "", ICC As String = ""

            ' Only indexes above 0 add a restriction, so the first entry of each combo means no
            ' filter on that field.
            If Me.cmbDistritos.SelectedIndex > 0 Then
                IDD = CType(Me.cmbDistritos.SelectedItem, clsItem).ItemData
            End If
            If Me.cmbConcelhos.SelectedIndex > 0 Then
                ICC = CType(Me.cmbConcelhos.SelectedItem, clsItem).ItemData
            End If

            ' With district 11 and concelho 06 chosen, the filter is "CC='06' AND DD='11'"; with
            ' neither chosen, it stays empty.
            If IDD <> "" And ICC <> "" Then
                Filter = "CC='" & ICC & "' AND DD='" & IDD & "'"
            ElseIf IDD <> "" Then
                Filter = "DD='" & IDD & "'"
            ElseIf ICC <> "" Then
                Filter = "CC='" & ICC & "'"
            End If

            If Me.txtFiltro.Text <> "" Then
                ' Quotes are doubled before wildcards are bracketed, so O'Neil 50% becomes O''Neil
                ' 50[%] inside the LIKE literal.
                Dim FiltroTxt As String = EscapeLike(Replace(Me.txtFiltro.Text, "'", "''"))
                If Filter <> "" Then
                    Filter = Filter & " AND "
                Else
                    Filter = Filter & " "
                End If
                ' The text may match anywhere in four expressions: the formatted code "CP4-CP3
                ' CPALF", the street address, CLIENTE or LOCALIDADE. Each trim in the address
                ' chain drops the separator space left when the parts before it are empty.
                Filter = Filter & " ((CP4 + '-' + CP3 +  ' ' +  CPALF like '%" & FiltroTxt & "%') or " & _
                        "(trim(trim(trim(trim(trim(trim(trim(trim(ART_TIPO) + ' ' + PRI_PREP) + ' ' + ART_TITULO) + ' ' + SEG_PREP) + ' ' + ART_DESIG) + ' ' + ART_LOCAL) + ' ' + TROÇO) + ' ' + PORTA) like '%" & FiltroTxt & "%') or " & _
                        "(CLIENTE like '%" & FiltroTxt & "%') or " & _
                        "(LOCALIDADE like '%" & FiltroTxt & "%') )"
            End If

            ' An empty filter selects every row; no sort order is given.
            Dim Results As DataRow() = dtCodigosPostais.Select(Filter, "")

            If 1 = 1 Then

                With ClsSplash
                    ' The sub-bar maximum is the row count. With no rows, GetUpperBound gives -1,
                    ' so the maximum is 0 and the loop body never runs.
                    .ProgBarMax_SubMain = Results.GetUpperBound(0) + 1
                    .LabSubTitle = "Aguarde um momento... (" & .ProgBarMax_SubMain & ")"
                    .Go_RefreshForm()
                End With

                For a As Integer = 0 To Results.GetUpperBound(0)

                    ' Refreshes about every twentieth of the rows: 400 rows give a step of 20, so
                    ' it refreshes at rows 20, 40 and so on. Int truncates, so with fewer than 20
                    ' rows, where the step is below 1, it refreshes on nearly every row.
                    If Int(((a + 1) Mod (ClsSplash.ProgBarMax_SubMain / 20))) = 0 Then
                        With ClsSplash
                            .ProgBarVal_SubMain = a + 1
                            .Go_RefreshForm()
                        End With
                    End If

                    ' Builds "address|client|locality". With the " | " added below, each list line
                    ' has exactly three pipes, which the OK handler relies on to split it into
                    ' four fields.
                    FilterE = Trim(CStr(Results(a).Item("ART_TIPO"))) & " " & Trim(CStr(Results(a).Item("PRI_PREP"))) & " " & Trim(CStr(Results(a).Item("ART_TITULO"))) & " " & Trim(CStr(Results(a).Item("SEG_PREP"))) & " " & Trim(CStr(Results(a).Item("ART_DESIG"))) & " " & Trim(CStr(Results(a).Item("ART_LOCAL"))) & " " & Trim(CStr(Results(a).Item("TROÇO"))) & " " & Trim(CStr(Results(a).Item("PORTA"))) & "|" & Trim(CStr(Results(a).Item("CLIENTE"))) & "|" & Trim(CStr(Results(a).Item("LOCALIDADE")))

                    ' Each pass turns a run of n spaces into about n/2, so ten passes collapse
                    ' runs of up to 1024 spaces (left by empty address parts) into one.
                    FilterE = Replace(FilterE, "  ", " ")
                    FilterE = Replace(FilterE, "  ", " ")
                    FilterE = Replace(FilterE, "  ", " ")
                    FilterE = Replace(FilterE, "  ", " ")
                    FilterE = Replace(FilterE, "  ", " ")
                    FilterE = Replace(FilterE, "  ", " ")
                    FilterE = Replace(FilterE, "  ", " ")
                    FilterE = Replace(FilterE, "  ", " ")
                    FilterE = Replace(FilterE, "  ", " ")
                    FilterE = Replace(FilterE, "  ", " ")

                    lstCodigosPostais.Items.Add(Results(a).Item("CP4") & "-" & Results(a).Item("CP3") & " " & Results(a).Item("CPALF") & " | " & FilterE)

                    ' DoEvents keeps the form and the splash responsive, so the splash can set
                    ' StopProcess, which the check below reads to end the loop early.
                    Thread.Sleep(0)
                    System.Windows.Forms.Application.DoEvents()

                    If ClsSplash.StopProcess Then Exit For
                Next

                ' The count comes from the list, not from Results, so a stopped search returns
                ' only the lines actually added.
                Lret = lstCodigosPostais.Items.Count
                LabCtr.Text = CStr(lstCodigosPostais.Items.Count)

            End If

        Catch ex As Exception
            Writelog_AA(ex.ToString, Util.Log.clsMain.eLogtype.__Erro, Util.Log.clsMain.eRegShowLogInfo.__Log)
        End Try

        Return Lret
    End Function

    ' Wraps the LIKE wildcard and bracket characters in brackets so they match literally.
    Private Function EscapeLike(ByVal Txt As String) As String
        Dim sb As New System.Text.StringBuilder
        For Each c As Char In Txt
            If c = "*"c Or c = "%"c Or c = "["c Or c = "]"c Then
                sb.Append("[").Append(c).Append("]")
            Else
                sb.Append(c)
            End If
        Next
        Return sb.ToString
    End Function

    Private Sub txtFiltro_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtFiltro.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                Prep_Go_FindRecords()
                txtFiltro.Focus()
            End If
        Catch ex As Exception
            Writelog_AA(ex.ToString, Util.Log.clsMain.eLogtype.__Erro, Util.Log.clsMain.eRegShowLogInfo.__Log)
        End Try
    End Sub

    ''' <summary>
    ''' With no selection nothing happens and the form stays open. After the split, the code field
    ''' keeps a trailing space and the address field a leading one.
    ''' </summary>
    Private Sub cmdPesquisar_Click(sender As System.Object, e As System.EventArgs) Handles butOK.Click
        Try
            If lstCodigosPostais.SelectedIndex >= 0 Then
                Dim a As String() = Split(lstCodigosPostais.Items(lstCodigosPostais.SelectedIndex).ToString, "|")
                pv_CODPOSTAL = a(0) : pv_MORADA = a(1) : pv_CLIENTE = a(2) : pv_LOCALIDADE = a(3)
                Me.Close()

            End If
        Catch ex As Exception
            Writelog_AA(ex.ToString, Util.Log.clsMain.eLogtype.__Erro, Util.Log.clsMain.eRegShowLogInfo.__Log)
        End Try
    End Sub

    ''' <summary>
    ''' Cancel blanks all four result values, so the caller receives empty strings rather than an
    ''' earlier choice.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles butKO.Click
        Try
            pv_CODPOSTAL = "" : pv_MORADA = "" : pv_CLIENTE = "" : pv_LOCALIDADE = ""
            Me.Close()
        Catch ex As Exception
            Writelog_AA(ex.ToString, Util.Log.clsMain.eLogtype.__Erro, Util.Log.clsMain.eRegShowLogInfo.__Log)
        End Try
    End Sub


    ''' <summary>
    ''' Each dropped file is validated first, and only a return of 0 lets it be imported. The final
    ''' message counts only the imports that returned 0; every other failure gets its own message.
    ''' </summary>
    Private Sub LabCaption_DragDrop(sender As Object, e As DragEventArgs) Handles LabCaption.DragDrop
        Try


            If 1 = 1 Then
                Dim filePaths As String() = DirectCast(e.Data.GetData(DataFormats.FileDrop), String())

                Dim a As Integer, filePath As String
                For Each filePath In filePaths
                    If Go_ValidateFile(filePath) <> 0 Then
                        MsgBox("O ficheiro a importar" & vbNewLine & "«" & filePath & "»" & vbNewLine & "não foi validado para importação!", MsgBoxStyle.Critical, "Atenção")
                    Else
                        If Go_ImportFile(filePath, pv_FilesDBPath) = 0 Then
                            a += 1

                        Else
                            MsgBox("Erro na importação do ficheiro" & vbNewLine & "«" & filePath & "»", MsgBoxStyle.Critical, "Atenção")
                        End If
                    End If
                Next

                If a > 0 Then
                    MsgBox("Foram processados correctamente " & a & " ficheiro(s).", MsgBoxStyle.Information, "Atenção")
                End If
            End If

        Catch ex As Exception
            Writelog_AA(ex.ToString, Util.Log.clsMain.eLogtype.__Erro, Util.Log.clsMain.eRegShowLogInfo.__Log)
        End Try
    End Sub

    ''' <summary>
    ''' Setting the Copy effect only for file drops is what lets DragDrop fire with a list of file
    ''' paths.
    ''' </summary>
    Private Sub LabCaption_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles LabCaption.DragEnter
        Try

            If 1 = 1 Then
                If e.Data.GetDataPresent(DataFormats.FileDrop) Then
                    e.Effect = DragDropEffects.Copy
                End If
            End If

        Catch ex As Exception
            Writelog_AA(ex.ToString, Util.Log.clsMain.eLogtype.__Erro, Util.Log.clsMain.eRegShowLogInfo.__Log)
        End Try
    End Sub

    Private Sub cmbDistritos_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbDistritos.SelectedIndexChanged

    End Sub

    Private Sub txtFiltro_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtFiltro.TextChanged

    End Sub

    Private Sub cmdHLP_Click(sender As Object, e As EventArgs) Handles cmdHLP.Click
        ' Any error raised while opening help is ignored.
        On Error Resume Next
        Go_JHLP("CODIGOSPOSTAIS")
    End Sub

End Class
