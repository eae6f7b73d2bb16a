Namespace Global.Util.ProgressSplash

    ''' <summary>
    ''' A progress splash (015's): this library's splash window, shown from creation until Close,
    ''' with its title line (Wait), subtitle and main progress bar (PGBar).
    ''' </summary>
    Public Class clsProgressSplash

        ''' <summary>
        ''' Each instance owns one window, made with the instance itself.
        ''' </summary>
        Private ReadOnly frmSplash As New Util.SplashScreen.frmMain

        Public Sub New()
            ' The second bar is hidden, and Refresh paints the window at once, before the caller's
            ' work keeps the thread busy.
            frmSplash.ProgBarSubMain.Visible = False
            frmSplash.Show()
            frmSplash.Refresh()
        End Sub

        Public Property ProgBar_Maximum As Integer
            Get
                Return frmSplash.ProgBarMain.Maximum
            End Get
            Set(value As Integer)
                frmSplash.ProgBarMain.Maximum = value
            End Set
        End Property

        ''' <summary>
        ''' The bar control itself is returned, so the caller sets Value and the other settings
        ''' directly.
        ''' </summary>
        Public ReadOnly Property PGBar As System.Windows.Forms.ProgressBar
            Get
                Return frmSplash.ProgBarMain
            End Get
        End Property

        Public ReadOnly Property SubTitle As System.Windows.Forms.Label
            Get
                Return frmSplash.LabSubTitle
            End Get
        End Property

        Public ReadOnly Property Wait As System.Windows.Forms.Label
            Get
                Return frmSplash.LabTitle
            End Get
        End Property

        ''' <summary>
        ''' Meant to be called inside the caller's long loop, so the window repaints and pending
        ''' messages are handled between steps.
        ''' </summary>
        Public Sub Go_DoEvents()
            frmSplash.Refresh()
            System.Windows.Forms.Application.DoEvents()
        End Sub

        ''' <summary>
        ''' The window is disposed as well as closed, so the instance cannot show it again.
        ''' </summary>
        Public Sub Close()
            frmSplash.Close()
            frmSplash.Dispose()
        End Sub

    End Class

End Namespace
