''' <summary>
''' Exposes the logging settings as shared properties over the module fields, so a value set through
''' one instance or through the class is seen by all of them. Each new instance resets all four
''' settings to their defaults: empty prefixes, the executing assembly's folder with a trailing
''' backslash, and file-only mode. Settings changed before a later New are therefore lost.
''' Go_LogInfo stores the message in ul_StrLog, then picks outputs from ProcessLogInfoType:
''' RegInFile (0) and RegInFileShowInScreen (2) append it to the file through Go_WriteLog2File,
''' while ShowInScreen (1) and 2 open a new frmMain. That form's title is "LogInfo v" plus the
''' assembly's major.minor.build version, and its text box holds a line built the same way as a file
''' entry. The form opens modally, so Go_LogInfo does not return until it is closed, and it is
''' disposed afterwards. Exceptions end in a message box rather than propagating.
''' </summary>
Public Class ClsMain

    Public Shared Property PrefStrLog As String
        Get
            Return ul_PrefStrLog
        End Get
        Set(value As String)
            ul_PrefStrLog = value
        End Set
    End Property

    Public Shared Property PrefFileName As String
        Get
            Return ul_PrefFileName
        End Get
        Set(value As String)
            ul_PrefFileName = value
        End Set
    End Property

    Public Shared Property LogPath As String
        Get
            Return ul_LogPath
        End Get
        Set(value As String)
            ul_LogPath = value
        End Set
    End Property

    Public Shared Property ProcessLogInfoType As eProcessLogInfoType
        Get
            Return ul_ProcessLogInfoType
        End Get
        Set(value As eProcessLogInfoType)
            ul_ProcessLogInfoType = value
        End Set
    End Property

    Public Enum eProcessLogInfoType
        RegInFile = 0
        ShowInScreen = 1
        RegInFileShowInScreen = 2
    End Enum

    Dim fMain As frmMain


    Public Sub Go_LogInfo(StrLog As String)
        Dim sSTR As String

        Try

            ul_StrLog = StrLog

            If (ul_ProcessLogInfoType = eProcessLogInfoType.RegInFile Or ul_ProcessLogInfoType = eProcessLogInfoType.RegInFileShowInScreen) Then
                Go_WriteLog2File()
            End If

            If (ul_ProcessLogInfoType = eProcessLogInfoType.ShowInScreen Or ul_ProcessLogInfoType = eProcessLogInfoType.RegInFileShowInScreen) Then
                fMain = New frmMain
                fMain.Text = "LogInfo v" & System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.Major & "." & System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.Minor & "." & System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.Build
                '///////////////////////////////
                'Cabeçalho + Menssagem
                '///////////////////////////////
                sSTR = ""
                Dim dNow As Date = Date.Now
                sSTR = sSTR & Format(dNow.Year, "0000") & "."
                sSTR = sSTR & Format(dNow.Month, "00") & "."
                sSTR = sSTR & Format(dNow.Day, "00") & " "
                sSTR = sSTR & Format(dNow.Hour, "00") & ":"
                sSTR = sSTR & Format(dNow.Minute, "00") & ":"
                sSTR = sSTR & Format(dNow.Second, "00")
                fMain.txtLog.Text = sSTR & vbTab & ul_PrefStrLog & vbTab & ul_StrLog & vbNewLine
                fMain.ShowDialog()
                fMain.Dispose()
            End If
        Catch ex As Exception
            MsgBox("Erro : " & ex.ToString, vbCritical, "Atenção")
        End Try

    End Sub


    Public Sub New()
        Try
            PrefStrLog = ""
            PrefFileName = ""
            LogPath = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\"
            ProcessLogInfoType = eProcessLogInfoType.RegInFile
        Catch ex As Exception
            MsgBox("Erro : " & ex.ToString, vbCritical, "Atenção")
        End Try
    End Sub

End Class
