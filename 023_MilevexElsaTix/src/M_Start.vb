''' <summary>
''' Start of the injunction export: the connection string and RemotePath from the registry
''' (HKLM\SOFTWARE\[Wow6432Node\]SELNEFEN\MILEVEX, as the sibling programs read them), the
''' folders under RemotePath (DOC\, LOG\, DOC\INJUNCOES\), and the caller's choices from the
''' command line:
'''   MilevexElsaTix.exe [ID_UTILIZA] [ID_CLIENTE of the requerente] [list of PROC ids "1,2,3"]
''' Without a list of cases the user picks the requerente and the cases (self-select). Shows the
''' splash, then the wizard. The program ends when its last window closes, as a Visual Basic
''' program set to shut down after all its forms: a confirmed export opens the exported-batches
''' window and closes the wizard.
''' </summary>
Module M_Start

    Private Function Get_MilevexSetting(ByVal Name As String) As String
        Dim Value As Object = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\SELNEFEN\MILEVEX", Name, Nothing)
        If Value Is Nothing OrElse CStr(Value) = "" Then Value = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node\SELNEFEN\MILEVEX", Name, "")
        Return CStr(If(Value, ""))
    End Function

    Sub Main(ByVal args() As String)
        Application.EnableVisualStyles()

        M_Base._ConnectionString = Get_MilevexSetting("ConnectionString")
        M_Base._RemotePath = Get_MilevexSetting("RemotePath")
        If Right(M_Base._RemotePath, 1) <> "\" Then M_Base._RemotePath &= "\"
        M_Base._DocPath = M_Base._RemotePath & "DOC\"
        M_Base._LogPath = M_Base._RemotePath & "LOG\"
        M_Base._InjuncoesExportPath = M_Base._DocPath & "INJUNCOES\"
        If args.Length > 0 Then M_Base.idutilizador_corrente = CLng(Val(args(0)))

        Using splash As New frmSplash
            splash.Show()
            splash.Refresh()
            Threading.Thread.Sleep(1500)
        End Using

        Dim frm As New frmMain
        If args.Length > 1 Then frm.frmIdCliente = CLng(Val(args(1)))
        If args.Length > 2 Then frm.frmListaProcessos = args(2)
        frm.frmSelfSelect = (frm.frmListaProcessos = "")
        frm.Show()
        Dim lastWindowClosed As EventHandler = Sub()
                                                   If Not Application.OpenForms.Cast(Of Form).Any(Function(f) f.Visible) Then Application.ExitThread()
                                               End Sub
        AddHandler Application.Idle, lastWindowClosed
        Application.Run()
        RemoveHandler Application.Idle, lastWindowClosed
    End Sub

End Module
