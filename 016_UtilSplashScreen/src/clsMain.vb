' Drives a progress splash screen. The caller sets titles and two progress-bar ranges through the
' properties, calls Go_SplashScreen to disable an optional owner form and show frmMain, calls
' Go_RefreshForm after each change, and ends with Go_EndSplash or Dispose. Every property reads
' and writes the Public fields of modMain, so all instances share one state and one splash form,
' and frmMain sets the stop flag through the same field. Each Go_ method swallows its exceptions,
' so a failing step silently skips the rest of that method.
Option Explicit On
Imports System
Public Class ClsMain
    Implements IDisposable

    Public Property Caption() As String
        Get
            Return _Caption
        End Get
        Set(ByVal value As String)
            _Caption = value
        End Set
    End Property
    Public Property LabTitle() As String
        Get
            Return _LabTitle
        End Get
        Set(ByVal Value As String)
            _LabTitle = Value
        End Set
    End Property
    Public Property LabSubTitle() As String
        Get
            Return _LabSubTitle
        End Get
        Set(ByVal Value As String)
            _LabSubTitle = Value
        End Set
    End Property
    Public Property ProgBarMax_Main() As Long
        Get
            Return _ProgBarMax_Main
        End Get
        Set(ByVal Value As Long)
            _ProgBarMax_Main = Value
        End Set
    End Property
    Public Property ProgBarVal_Main() As Long
        Get
            Return _ProgBarVal_Main
        End Get
        Set(ByVal Value As Long)
            _ProgBarVal_Main = Value
        End Set
    End Property
    Public Property ProgBarMax_SubMain() As Long
        Get
            Return _ProgBarMax_SubMain
        End Get
        Set(ByVal Value As Long)
            _ProgBarMax_SubMain = Value
        End Set
    End Property
    Public Property ProgBarVal_SubMain() As Long
        Get
            Return _ProgBarVal_SubMain
        End Get
        Set(ByVal Value As Long)
            _ProgBarVal_SubMain = Value
        End Set
    End Property
    ''' <summary>
    ''' The value must be a Form or Nothing, because it is stored in a Form-typed field and its
    ''' Enabled property is used.
    ''' </summary>
    Public Property LockForm() As System.Object
        Get
            Return _LockForm
        End Get
        Set(ByVal Value As System.Object)
            _LockForm = Value
        End Set
    End Property

    ''' <summary>
    ''' frmMain sets this to True when the user confirms cancelling, and it stays True until it is
    ''' reset here or by a new instance.
    ''' </summary>
    Public Property StopProcess() As Boolean
        Get
            Return _StopProcess
        End Get
        Set(ByVal Value As Boolean)
            _StopProcess = Value
        End Set
    End Property
    Public Property AllowStopProcess() As Boolean
        Get
            Return _AllowStopProcess
        End Get
        Set(ByVal Value As Boolean)
            _AllowStopProcess = Value
        End Set
    End Property

    ''' <summary>
    ''' Resetting the shared fields also clears the state seen by every other instance, while
    ''' _Caption is left as it was.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        _LabTitle = ""
        _LabSubTitle = ""
        _ProgBarMax_Main = 0
        _ProgBarVal_Main = 0
        _ProgBarMax_SubMain = 0
        _ProgBarVal_SubMain = 0
        _frmSplash = Nothing 'Default
        _LockForm = Nothing 'Default
        _StopProcess = False
        _AllowStopProcess = False
    End Sub
    Public Sub Go_SplashScreen()
        Try
            If _LockForm IsNot Nothing Then _LockForm.Enabled = False
            _frmSplash = New frmMain()
            If _Caption <> "" Then _frmSplash.Text = _Caption
            _frmSplash.LabTitle.Text = _LabTitle
            _frmSplash.LabSubTitle.Text = _LabSubTitle
            ' Maximum is assigned before Value because a Value above Maximum throws, and that
            ' caught exception would skip Show.
            _frmSplash.ProgBarMain.Maximum = _ProgBarMax_Main
            _frmSplash.ProgBarMain.Value = _ProgBarVal_Main
            _frmSplash.ProgBarSubMain.Maximum = _ProgBarMax_SubMain
            _frmSplash.ProgBarSubMain.Value = _ProgBarVal_SubMain
            ' A sub-bar maximum of 0 hides the second bar, leaving a single bar.
            _frmSplash.ProgBarSubMain.Visible = (_frmSplash.ProgBarSubMain.Maximum > 0)
            _frmSplash.Show()
            ' Refresh repaints at once so the form is drawn even while the calling thread keeps
            ' working without processing messages.
            _frmSplash.Refresh()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Go_SplashScreen must run first, because with no form the first access throws and nothing is
    ''' updated.
    ''' </summary>
    Public Sub Go_RefreshForm()
        Try
            If _Caption <> "" Then _frmSplash.Text = _Caption
            _frmSplash.LabTitle.Text = _LabTitle
            _frmSplash.LabSubTitle.Text = _LabSubTitle
            _frmSplash.ProgBarMain.Maximum = _ProgBarMax_Main
            _frmSplash.ProgBarMain.Value = _ProgBarVal_Main
            _frmSplash.ProgBarSubMain.Visible = (_ProgBarMax_SubMain > 0)
            ' While hidden, the sub bar keeps its previous maximum and value.
            If _frmSplash.ProgBarSubMain.Visible = True Then
                _frmSplash.ProgBarSubMain.Maximum = _ProgBarMax_SubMain
                _frmSplash.ProgBarSubMain.Value = _ProgBarVal_SubMain
            End If
            _frmSplash.Refresh()
            System.Threading.Thread.Sleep(0)
        Catch ex As Exception
        End Try

    End Sub
    Public Sub Go_EndSplash()
        Try
            _frmSplash.Visible = False
            _frmSplash.Close()
            _frmSplash.Dispose()
            _frmSplash = Nothing
            ' If no splash form exists, the first step throws and the owner form stays disabled.
            If _LockForm IsNot Nothing Then _LockForm.Enabled = True
            System.Threading.Thread.Sleep(0)
        Catch ex As Exception
        End Try
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            Call Go_EndSplash()
        End If
        ' The flag is set on every call, so Go_EndSplash runs at most once per instance through
        ' Dispose.
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
#End Region

End Class
