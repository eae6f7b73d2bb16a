Imports System.ComponentModel
Imports System.Configuration.Install

Public Class ProjectInstaller

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        'Add initialization code after the call to InitializeComponent

    End Sub

    Private Sub ProjectInstaller_Committed(ByVal sender As System.Object, ByVal e As System.Configuration.Install.InstallEventArgs) Handles Me.Committed

        Shell("net start " + Chr(34) & Me.MilevexRegSvcInstaller.ServiceName & Chr(34), AppWinStyle.Hide)

    End Sub

End Class
