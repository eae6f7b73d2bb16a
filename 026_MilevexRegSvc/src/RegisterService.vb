' Runs as a Windows service that, when started, fills its settings, writes them to the log and
' starts a repeating timer. Each tick runs three processing steps in a fixed order on file paths
' taken from those settings. The shared mvTimer field links start-up to the tick handler, which
' pauses the timer while the work runs.
Imports System.ServiceProcess
Imports System.ComponentModel

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class RegisterService
    Inherits ServiceProcess.ServiceBase

    ''' <summary>
    ''' Nothing until OnStart creates it; after that both OnStart and the tick handler switch it on
    ''' and off.
    ''' </summary>
    Dim mvTimer As Timers.Timer

#Region " Component Designer generated code "

    Public Sub New()
        MyBase.New()

        ' This call is required by the Component Designer.
        InitializeComponent()

    End Sub

    'UserService overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ' The main entry point for the process
    <MTAThread()> _
    <System.Diagnostics.DebuggerNonUserCode()> _
    Shared Sub Main()
        Dim ServicesToRun() As System.ServiceProcess.ServiceBase

        ' One service instance is hosted, and Run hands control to the service control manager
        ' until the service stops.
        ServicesToRun = New System.ServiceProcess.ServiceBase() {New RegisterService}

        System.ServiceProcess.ServiceBase.Run(ServicesToRun)
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Component Designer
    ' It can be modified using the Component Designer.  Do not modify it
    ' using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ServiceName = "Milevex RegSvc"
    End Sub

#End Region

    Private Sub mvTimer_Elapsed(ByVal pSender As Object, ByVal pArgs As System.Timers.ElapsedEventArgs)

        ' With AutoReset on, the timer would keep firing during slow work, so it is stopped first
        ' to keep runs from overlapping.
        mvTimer.Enabled = False
        mvTimer.Stop()
        ' The raw-file step runs before the two DLL specification steps, and each one is passed
        ' its own path from the settings.
        Call Go_ProcessCommands(PP.Files2Process.RawFile)
        Call Go_ProcessSpecifyFiles(PP.Files2Process.FileSpecifyDll)
        Call Go_ProcessSpecifyFiles4JurDir(PP.Files2Process.FileSpecifyDll4JurDir)

        ' The interval restarts here, so the next run begins ten seconds after this one finishes.
        mvTimer.Enabled = True
        mvTimer.Start()
    End Sub

    Protected Overrides Sub OnStart(ByVal args() As String)

        ' This runs before any of the values below are read and logged.
        Call Fill_ProgramProperties()


        Dim mStr As String = ""
        mStr = mStr & "LogFilePath : " & PP.LogFile.LogFilePath & vbCrLf
        mStr = mStr & "LogFileName : " & PP.LogFile.LogFileName & vbCrLf
        mStr = mStr & "LocalDirPath : " & PP.LocalDirectoryPath & vbCrLf

        mStr = mStr & "RemoteDirPath : " & PP.RemoteDirectoryPath & vbCrLf
        mStr = mStr & "FrameWork Installation Path: " & PP.FrameworkInstallPath & vbCrLf
        mStr = mStr & "FrameWork (v2.0.50727) Installation Path: " & PP.FrameworkInstallPath_v2_0_50727 & vbCrLf
        mStr = mStr & "FrameWork (v4.0.30319) Installation Path: " & PP.FrameworkInstallPath_v4_0_30319 & vbCrLf
        mStr = mStr & "RawFile: " & PP.Files2Process.RawFile & vbCrLf
        mStr = mStr & "FileSpecifyDll: " & PP.Files2Process.FileSpecifyDll & vbCrLf
        mStr = mStr & "FileSpecifyDll4JurDir: " & PP.Files2Process.FileSpecifyDll4JurDir & vbCrLf


        Call WriteLog(mStr)

        ' Timers.Timer takes its interval in milliseconds, so 10000 gives ten seconds despite the
        ' variable name.
        Dim intSeconds As Integer = 10000

        mvTimer = New System.Timers.Timer(intSeconds)
        ' The handler is attached before the timer is enabled, so no tick can fire without it.
        AddHandler mvTimer.Elapsed, AddressOf mvTimer_Elapsed
        mvTimer.AutoReset = True
        mvTimer.Enabled = True
        mvTimer.Start()

    End Sub

    Protected Overrides Sub OnStop()
        ' Only a log line is written here.
        Call WriteLog("Service ends now...")

    End Sub

End Class
