' Writes one line to a daily log file through the Util log class, filling in application name,
' version, host, user and IP details before the write. Line breaks in the text are flattened so
' each entry stays on a single line. Any failure while logging is shown in a message box rather
' than passed back to the caller. The private helper finds the machine's IPv4 address by looking
' up its own host name in DNS.
Imports Util.o.Log.clsMain.eLogtype
Imports Util.o.GenericLib

Public Module M_Log

    Sub WriteLog(ByVal Logpath As String, ByVal InfoText As String, ByVal LogType As Util.o.Log.clsMain.eLogtype, ByVal ShowInScreen As Boolean)
        Dim Log As Util.o.Log.clsMain
        Dim myGeneral As Util.o.GenericLib.General

        Log = New Util.o.Log.clsMain
        myGeneral = New Util.o.GenericLib.General
        Try
            '--
            InfoText = Replace(InfoText, vbNewLine, "|")    'elimina quebras de linha
            InfoText = Replace(InfoText, vbLf, "|")         'elimina quebras de linha
            InfoText = Replace(InfoText, vbCr, "|")         'elimina quebras de linha
            '--
            Log._AppName = Reflection.Assembly.GetExecutingAssembly.GetName.Name
            Log._AppVersion = Reflection.Assembly.GetExecutingAssembly.GetName.Version.Major & "." & _
            Reflection.Assembly.GetExecutingAssembly.GetName.Version.Minor & "." & _
            Reflection.Assembly.GetExecutingAssembly.GetName.Version.Build
            ' The Logpath argument is overwritten here, so entries go to a Log folder beside the
            ' running assembly whatever the caller passes.
            Logpath = System.IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location) & "\Log\"
            ' One file per calendar day, named from the year, month and day digits.
            Log._FileName = Strings.Format(Now(), "yyyyMMdd") & ".log"
            '
            If Logpath = "" Then Logpath = System.IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location) & "\Log\"
            Log._LogType = LogType
            Log._FilePath = Logpath
            Log._IPAddress = myGeneral.Get_IPv4Address
            Log._HostName = myGeneral.Get_HostName
            Log._UserName = myGeneral.Get_UserName
            Log._pv_AppUser = 0
            Log._RegShowLogInfo = IIf(ShowInScreen, Util.o.Log.clsMain.eRegShowLogInfo.Yes, Util.o.Log.clsMain.eRegShowLogInfo.No)
            ' Text that is empty or only whitespace skips the write entirely.
            If Trim(InfoText) <> "" Then
                Log._LogDesc = InfoText
                Log.Go_WriteLog()
            End If
            '--
        Catch ex As Exception
            MsgBox("Erro : " & ex.ToString, MsgBoxStyle.Critical, "Atenção")
        Finally
            Log = Nothing
            myGeneral = Nothing
        End Try
    End Sub


    ''' <summary>
    ''' Returns the last IPv4 address in the host's DNS list, because each match overwrites the
    ''' previous one, or an empty string when there is none.
    ''' </summary>
    Private Function GetIPv4Address() As String
        GetIPv4Address = String.Empty
        Dim strHostName As String = System.Net.Dns.GetHostName()
        Dim iphe As System.Net.IPHostEntry = System.Net.Dns.GetHostEntry(strHostName)

        For Each ipheal As Net.IPAddress In iphe.AddressList
            If ipheal.AddressFamily = Net.Sockets.AddressFamily.InterNetwork Then
                GetIPv4Address = ipheal.ToString()
            End If
        Next
    End Function

End Module
