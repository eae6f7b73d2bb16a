' Main window that runs document workflows held in the 1-based array lstWFs, whose entry n is
' shown in row n-1 of lstWorkflows. Load reads program properties, takes a baseline activity
' count, loads the workflows, starts those already flagged as started and turns on a two-minute
' timer. Each tick restarts every started workflow that is not busy, and RefreshStats then
' recounts active workflows and activities and raises a tray balloon when the activity total
' changes. Minimising hides the window to the tray, and a click on the tray icon or balloon brings
' it back.
Imports MileVex.JGWFLib

Public Class Form_Principal
    Dim restartWF1 As Boolean
    ''' <summary>
    ''' Zero-padded "year-month-day hour:minute" of the last start, or empty after a manual stop;
    ''' RefreshStats shows it.
    ''' </summary>
    Dim theWFDataHora As String
    ''' <summary>
    ''' Activity total at the last RefreshStats, used to count only the new ones for the balloon.
    ''' </summary>
    Dim docCount As Long
    ''' <summary>
    ''' Activity total at load; the balloon's running total is measured from it.
    ''' </summary>
    Dim initCount As Long
    ''' <summary>
    ''' Makes the duplicate-instance check run only on the first size change.
    ''' </summary>
    Dim StartCheked As Boolean
    ''' <summary>
    ''' Re-entrancy guard for Timer1_Tick, needed because DoEvents inside the tick can let another
    ''' tick be handled.
    ''' </summary>
    Private IsProcessingCicle As Boolean
    Private Sub Form_Principal_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

    End Sub

    Private Sub Form_Principal_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Under Mono, showing the window from the tray recreates it and raises Load again: the
        ' workflows already run once the timer is on.
        If Timer1.Enabled Then Exit Sub
        'Log
        Call Go_Log("Form_Principal_Load", "START", "JalvoRa_TESTE")

        'Get App Version:
        Me.Text = System.Reflection.Assembly.GetExecutingAssembly().GetName().Name & " v" & _
                    System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Major & "." & _
                    System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Minor & "." & _
                    System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Build

        theWFDataHora = ""

        'Get Program Properties
        If Fill_ProgramProperties() Then
            'Ok
            JGWFLib.M_GetDBInfo.INTEGRATEDSECURITY = JGWFLib.M_GetDBInfo.Get_IntegratedSecurity()

        End If

        ' Logs the resolved settings, masking the password.
        Call Go_Log("Form_Principal_Load", "AppPath:" & PP.AppPath & ";RemotePath: " & PP.RemotePath & "; Database: " & PP.Database & "; Datasource: " & PP.DataSource & "; Password: " & "****" & ";IntegratedSec: " & JGWFLib.M_GetDBInfo.INTEGRATEDSECURITY & ";DocPath: " & PP.Paths.Doc & ";DocPathPend: " & PP.Paths.DocPendentes & ";DocPathPreClass: " & PP.Paths.DocPreClassificados, "JalvoRa_TESTE")

        ' Both counters start at the same baseline, so the first RefreshStats shows a balloon only
        ' if the count moved while the workflows loaded.
        docCount = GetTotalActivities(True)
        initCount = docCount

        LoadWorkflows(Me)

        Call RefreshStats()
        ' 120000 ms, one tick every two minutes.
        Me.Timer1.Interval = 120000
        Me.Timer1.Enabled = True

        If lstWorkflows.Items.Count > 0 Then
            lstWorkflows.SelectedIndex = 0

            ' Runs after the first row is selected; the button state is then set again to match that row.
            Call Me.StartWF_lst()
            Call lstWorkflows_SelectedIndexChanged(lstWorkflows, EventArgs.Empty)

        End If

    End Sub

   

    Private Sub cmdStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStart.Click
        Call StartWF()
    End Sub
    ''' <summary>
    ''' With the default idx of -1 it starts each selected row, mapping row i to lstWFs(i + 1); with
    ''' an explicit idx it is the timer's restart path and starts the workflow only if it is still
    ''' flagged as started.
    ''' </summary>
    Public Sub StartWF(Optional ByVal idx As Integer = -1)
        theWFDataHora = (Format(Now.Year, "0000") & "-" & Format(Now.Month, "00") & "-" & Format(Now.Day, "00") & " " & Format(Now.Hour, "00") & ":" & Format(Now.Minute, "00"))

        Dim count As Long
        Dim totCount As Long
        ' The stamp above is set on both paths, so each timer restart also refreshes the shown
        ' time.
        If idx = -1 Then
            If lstWorkflows.SelectedItems.Count > 0 Then
                totCount = lstWorkflows.SelectedItems.Count
                For count = 1 To totCount
                    'Start
                    lstWFs(1 + lstWorkflows.SelectedIndices(count - 1)).started = True
                    lstWorkflows.Items(lstWorkflows.SelectedIndices(count - 1)) = lstWFs(1 + lstWorkflows.SelectedIndices(count - 1)).theName & " (iniciado)"
                    cmdStart.Enabled = False
                    cmdStop.Enabled = True
                    Call StartWorkflow(1 + lstWorkflows.SelectedIndices(count - 1), Me)
                    ' Keeps the window responsive between workflow starts.
                    Windows.Forms.Application.DoEvents()
                Next

            End If

            Call RefreshStats()

        Else
            'Start this guy working:
            If lstWFs(idx).started = True Then
                Call StartWorkflow(idx, Me)

            End If
            Call RefreshStats()

        End If

    End Sub

    ''' <summary>
    ''' Starts every workflow whose started flag is already set, labelling its row "(iniciado)";
    ''' rows without the flag are left alone.
    ''' </summary>
    Public Sub StartWF_lst()
        theWFDataHora = (Format(Now.Year, "0000") & "-" & Format(Now.Month, "00") & "-" & Format(Now.Day, "00") & " " & Format(Now.Hour, "00") & ":" & Format(Now.Minute, "00"))

        Dim count As Long
        Dim totCount As Long

        If lstWorkflows.Items.Count > 0 Then
            totCount = lstWorkflows.Items.Count
            For count = 1 To totCount
                'Start
                If lstWFs(count).started = True Then

                    lstWorkflows.Items(count - 1) = lstWFs(count).theName & " (iniciado)"
                    cmdStart.Enabled = False
                    cmdStop.Enabled = True
                    Call StartWorkflow(count, Me)

                End If
            Next

        End If

        Call RefreshStats()
 
    End Sub
    ''' <summary>
    ''' Sets the buttons from the started flag of the selected row; for example, row 2 reads
    ''' lstWFs(3).
    ''' </summary>
    Private Sub lstWorkflows_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstWorkflows.SelectedIndexChanged
        If lstWorkflows.SelectedItems.Count > 0 Then
            Dim n As Long
            n = CType(lstWorkflows.SelectedIndex, Long)

            If lstWFs(1 + n).started = True Then
                cmdStart.Enabled = False
                cmdStop.Enabled = True
            Else
                cmdStart.Enabled = True
                cmdStop.Enabled = False

            End If

        End If

    End Sub
    Private Sub cmdStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStop.Click
        Call StopWF()
    End Sub
    ''' <summary>
    ''' With no idx it stops each selected row, clears its started flag and removes "(iniciado)"
    ''' from its label; with an explicit idx it only calls StopWorkflow and leaves the flag set, so
    ''' the StartWF(x) that follows in the timer starts it again.
    ''' </summary>
    Private Sub StopWF(Optional ByVal idx As Integer = -1)
        If idx = -1 Then
            theWFDataHora = ("")

            Dim count As Long
            Dim totCount As Long
            If lstWorkflows.SelectedItems.Count > 0 Then
                totCount = lstWorkflows.SelectedItems.Count
                For count = 1 To totCount
                    Call StopWorkflow((1 + lstWorkflows.SelectedIndices(count - 1)), False)
                    lstWFs(1 + lstWorkflows.SelectedIndices(count - 1)).started = False
                    lstWorkflows.Items(lstWorkflows.SelectedIndices(count - 1)) = lstWFs(1 + lstWorkflows.SelectedIndices(count - 1)).theName
                    cmdStart.Enabled = True
                    cmdStop.Enabled = False
                Next

            End If

            Call RefreshStats()

        Else
            ' No RefreshStats here; the timer calls it once after its loop.
            Call StopWorkflow(idx, False)

        End If

    End Sub
    ''' <summary>
    ''' On disposal, every initialized workflow is stopped with True as StopWorkflow's second
    ''' argument, unlike the False used by StopWF.
    ''' </summary>
    Private Sub Form_Principal_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        Dim count As Long
        For count = 1 To totWFs
            If lstWFs(count).initialized = True Then
                Call StopWorkflow(count, True)

            End If
        Next
    End Sub
    ''' <summary>
    ''' Counts the workflows with the started flag and compares the fresh activity total with
    ''' docCount.
    ''' </summary>
    Private Sub RefreshStats()
        Dim count As Long
        Dim totActiveWFCount As Long
        totActiveWFCount = 0
        For count = 1 To totWFs
            If lstWFs(count).started = True Then
                totActiveWFCount += 1

            End If
        Next

        'Update all text.
        labelWFDatahora.Text = theWFDataHora
        labelTotWFs.Text = totActiveWFCount

        Dim newDocCount As Long
        newDocCount = GetTotalActivities(True)
        ' Example: initCount 10 and docCount 10, then a total of 13 gives "3 novos" and a running
        ' total of 3; a later 15 gives 2 and 5.
        If newDocCount <> docCount Then
            'Has pre-classified stuff in it.
            'Balloon:
            NotifyIcon1.BalloonTipIcon = ToolTipIcon.Info
            NotifyIcon1.BalloonTipText = "O JalvoRa pré-classificou " & newDocCount - docCount & " novos documentos." & vbCrLf & "Total de documentos pré-classificados neste workflow: " & newDocCount - initCount
            ' The balloon text is always updated on a change, but the balloon is only shown while
            ' the window is minimised.
            If WindowState = FormWindowState.Minimized Then
                NotifyIcon1.ShowBalloonTip(30000)
                NotifyIcon1.InitializeLifetimeService()

            End If

            ' Moving the baseline means each change is reported only once.
            docCount = newDocCount

        End If

        labelTotDocs.Text = newDocCount

    End Sub

    ''' <summary>
    ''' Stops the selected workflows through cmdStop's handler, hides the tray icon and ends the
    ''' process.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        cmdStop.PerformClick()
        ' Hiding the icon first keeps it from staying in the tray after End.
        NotifyIcon1.Visible = False
        End
    End Sub

    ''' <summary>
    ''' Each tick, every workflow that is started and has OnWork set to False is stopped and started
    ''' again; busy ones are skipped until a later tick.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If Not IsProcessingCicle Then
            IsProcessingCicle = True

            'Every 120.000 Milisecs (2min) or so:
            For x = 1 To lstWFs.Length - 1
                ' The loop starts at 1 because lstWFs is used as a 1-based array.
                If lstWFs(x).started = True And lstWFs(x).OnWork = False Then
                    Call StopWF(x)
                    Call StartWF(x)

                End If
                Windows.Forms.Application.DoEvents()
            Next
            Call RefreshStats()
            IsProcessingCicle = False

        End If


    End Sub

    Private Sub NotifyIcon1_BalloonTipClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NotifyIcon1.BalloonTipClicked
        ShowMe()
    End Sub

    Private Sub NotifyIcon1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NotifyIcon1.Click
        ShowMe()
    End Sub

    ''' <summary>
    ''' Undoes what the minimise branch of SizeChanged does: restores the window, shows it in the
    ''' taskbar and brings it to the front.
    ''' </summary>
    Public Sub ShowMe()
        WindowState = FormWindowState.Normal
        ShowInTaskbar = True
        Me.Visible = True

        Me.BringToFront()

    End Sub


    Private Sub Form_Principal_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        If Not StartCheked Then
            If IsProcessRunning(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name) Then
                ' The result 7 is MsgBoxResult.No, which ends the application; Yes goes on with a
                ' second instance.
                If MsgBox("Já existe uma instância da aplicação em execução." & vbCrLf & System.Reflection.Assembly.GetExecutingAssembly().GetName().Name & vbCrLf & "Continuar?", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, "Atenção") = 7 Then
                    End
                End If
            End If
            StartCheked = True

        End If

        ' When minimised the window leaves the taskbar and is hidden, so only the tray icon
        ' remains.
        If WindowState = FormWindowState.Minimized Then
            ShowInTaskbar = False
            Me.Hide()

        End If


    End Sub

    
    

    Private Sub cmdRegras_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRegras.Click
        Form_SeleRegras.ShowDialog()

    End Sub

    ''' <summary>
    ''' Counts the running processes whose name matches, ignoring case; since the current process
    ''' matches its own name, a count of two is needed before it returns True.
    ''' </summary>
    Function IsProcessRunning(ByVal name As String) As Boolean
        ' this checks if there is a running process that matches the name given.
        Try
            Dim p As String = name

            Dim ok As Integer = 0
            Dim ps() As Process = Process.GetProcesses()
            Dim p2 As Process
            For Each p2 In ps
                If UCase(p2.ProcessName) = UCase(p) Then
                    ok += 1
                    If ok > 1 Then
                        Return True
                    End If
                End If
            Next p2
            ' An exception falls through to the end with no return value, so the Boolean default
            ' of False is returned.
            Return False

        Catch ex As Exception


        End Try

    End Function

End Class
