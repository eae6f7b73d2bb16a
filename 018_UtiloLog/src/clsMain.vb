Imports System.IO

''' <summary>
''' Writes one log record to the dated file under _FilePath (yyyy\MM\_FileName) and, as
''' _RegShowLogInfo asks, shows it in frmLogInfo. Settings live in modVars.
''' </summary>
Public Class clsMain

#Region "---PROP"

    ''' <summary>
    ''' Written as numbers into the TipoLog column. The callers spell the error type several ways:
    ''' each spelling is the same value.
    ''' </summary>
    Public Enum eLogtype
        ''' <summary>
        ''' Indefinido is the constructor's default, so a record written without setting _LogType
        ''' shows 0 in the TipoLog column.
        ''' </summary>
        Indefinido = 0
        App = 1
        SQL = 2
        Remover = 3
        Alterar = 4
        Adicionar = 5
        Erro = 6
        ''' <summary>
        ''' The brackets let the keyword Error serve as a member name; like every alias set to 6, it
        ''' writes the same number through CInt in Go_WriteLog.
        ''' </summary>
        [Error] = 6
        ErrorMsg = 6
        ErrorLog = 6
        Erros = 6
        LogType_Error = 6
        lt_Error = 6
        ERR = 6
        Warning = 7
        Report = 8
        TraceData = 9
        Normal = 10
    End Enum

    ''' <summary>
    ''' RegInFile only writes the file, ShowInScreen only shows the window, RegInFileShowInScreen
    ''' does both; the other names are the callers' spellings of these.
    ''' </summary>
    Public Enum eRegShowLogInfo
        ''' <summary>
        ''' RegInFile is the constructor's default, and Go_WriteLog compares against it, so every
        ''' alias equal to 0 writes the file without opening the window.
        ''' </summary>
        RegInFile = 0
        OnlyLog = 0
        NoShow = 0
        None = 0
        No = 0
        NoRegistryAccess = 0
        ''' <summary>
        ''' ShowInScreen is the only value that skips the file.
        ''' </summary>
        ShowInScreen = 1
        ''' <summary>
        ''' Every alias equal to 2 both writes the file and opens the window.
        ''' </summary>
        RegInFileShowInScreen = 2
        LogAndShow = 2
        MsgBox = 2
        MessageBox = 2
        Yes = 2
    End Enum

    ''' <summary>
    ''' The setter stores the path as given; Go_WriteLog appends a missing trailing backslash to the
    ''' stored value itself, so a later read returns it with the backslash.
    ''' </summary>
    Public Property _FilePath As String
        Get
            Return pv_FilePath
        End Get
        Set(ByVal value As String)
            pv_FilePath = value
        End Set
    End Property

    ''' <summary>
    ''' The default name carries the day the instance was built, while Go_WriteLog picks the yyyy\MM
    ''' folder from the date of each write.
    ''' </summary>
    Public Property _FileName As String
        Get
            Return pv_FileName
        End Get
        Set(ByVal value As String)
            pv_FileName = value
        End Set
    End Property

    Public Property _AppName As String
        Get
            Return pv_AppName
        End Get
        Set(ByVal value As String)
            pv_AppName = value
        End Set
    End Property

    Public Property _AppVersion As String
        Get
            Return pv_AppVersion
        End Get
        Set(ByVal value As String)
            pv_AppVersion = value
        End Set
    End Property

    Public Property _LogType As eLogtype
        Get
            Return pv_logType
        End Get
        Set(ByVal value As eLogtype)
            pv_logType = value
        End Set
    End Property

    ''' <summary>
    ''' Written to the UserId column; _UserName goes to the UserDesc column.
    ''' </summary>
    Public Property _pv_AppUser As String
        Get
            Return pv_AppUser
        End Get
        Set(ByVal value As String)
            pv_AppUser = value
        End Set
    End Property

    Public Property _IPAddress As String
        Get
            Return pv_IPAddress
        End Get
        Set(ByVal value As String)
            pv_IPAddress = value
        End Set
    End Property

    Public Property _HostName As String
        Get
            Return pv_HostName
        End Get
        Set(ByVal value As String)
            pv_HostName = value
        End Set
    End Property

    Public Property _UserName As String
        Get
            Return pv_UserName
        End Get
        Set(ByVal value As String)
            pv_UserName = value
        End Set
    End Property

    ''' <summary>
    ''' Written last, in the Texto column, as it stands, so a tab or line break inside it adds
    ''' columns or lines to the record.
    ''' </summary>
    Public Property _LogDesc As String
        Get
            Return pv_LogDesc
        End Get
        Set(ByVal value As String)
            pv_LogDesc = value
        End Set
    End Property

    Public Property _RegShowLogInfo As eRegShowLogInfo
        Get
            Return pv_RegShowLogInfo
        End Get
        Set(ByVal value As eRegShowLogInfo)
            pv_RegShowLogInfo = value
        End Set
    End Property

#End Region

#Region "---METHODS"

    Public Sub New()
        ' The base folder is the LOG subfolder beside the assembly that holds clsMain.
        pv_FilePath = Path.GetDirectoryName(GetType(clsMain).Assembly.Location) & "\LOG\"
        ' An eight-digit yyyyMMdd name plus .log gives one file per day.
        pv_FileName = Format(Now, "yyyyMMdd") & ".log"
        pv_AppName = ""
        pv_AppVersion = ""
        pv_logType = eLogtype.Indefinido
        pv_AppUser = ""
        pv_IPAddress = ""
        pv_HostName = ""
        pv_UserName = ""
        pv_LogDesc = ""
        pv_RegShowLogInfo = eRegShowLogInfo.RegInFile
    End Sub

    ''' <summary>
    ''' Any value but ShowInScreen writes the file; any value but RegInFile shows the window.
    ''' </summary>
    Public Function Go_WriteLog() As Boolean
        Dim frm As frmLogInfo = Nothing
        ' Stays False unless every step below completes; the Catch leaves it False.
        Go_WriteLog = False
        Try
            ' The header has the same tab-separated column order as strLine, so both line up under
            ' each other in the file and in the window.
            Dim strHeader As String = "Data" & ControlChars.Tab & "Aplicação" & ControlChars.Tab & "Versão" & ControlChars.Tab & _
                "TipoLog" & ControlChars.Tab & "UserId" & ControlChars.Tab & "UserDesc" & ControlChars.Tab & _
                "IPMaquina" & ControlChars.Tab & "HostName" & ControlChars.Tab & "Texto"
            ' CInt writes the enum as its number. The time stamp comes from Now, while the folder
            ' below comes from Today.
            Dim strLine As String = Format(Now, "yyyy.MM.dd HH:mm:ss") & ControlChars.Tab & pv_AppName & ControlChars.Tab & _
                pv_AppVersion & ControlChars.Tab & CInt(pv_logType) & ControlChars.Tab & pv_AppUser & ControlChars.Tab & _
                pv_UserName & ControlChars.Tab & pv_IPAddress & ControlChars.Tab & pv_HostName & ControlChars.Tab & pv_LogDesc

            If pv_RegShowLogInfo <> eRegShowLogInfo.ShowInScreen Then
                ' Ensures the separator, so "C:\App\LOG" and "C:\App\LOG\" lead to the same
                ' folder.
                If Right(pv_FilePath, 1) <> "\" Then pv_FilePath &= "\"
                ' For example, "C:\App\LOG\" becomes "C:\App\LOG\<year>\<month>\", with a
                ' two-digit month.
                Dim strPath As String = pv_FilePath & Format(Today, "yyyy") & "\" & Format(Today, "MM") & "\"
                ' CreateDirectory makes every missing level, so the year and month folders appear
                ' in one call.
                If Not Directory.Exists(strPath) Then Directory.CreateDirectory(strPath)
                ' AppendAllText creates the file, so the header is written only at creation and
                ' each file starts with one header line.
                If Not File.Exists(strPath & pv_FileName) Then
                    File.AppendAllText(strPath & pv_FileName, strHeader & ControlChars.NewLine)
                End If
                ' Each call opens, appends and closes the file, so no handle stays open between
                ' records.
                File.AppendAllText(strPath & pv_FileName, strLine & ControlChars.NewLine)
            End If

            If pv_RegShowLogInfo <> eRegShowLogInfo.RegInFile Then
                frm = New frmLogInfo
                ' The window shows the header and this one record, not the file's contents.
                frm.txtLog.Text = strHeader & ControlChars.NewLine & strLine
                ' ShowDialog blocks, so Go_WriteLog returns only after the user closes the window.
                frm.ShowDialog()
            End If
            Go_WriteLog = True
        Catch ex As Exception
            ' Any failure in the folder, the file or the window ends here with a critical message
            ' box, and the function returns False.
            Microsoft.VisualBasic.MsgBox("Erro (Go_WriteLog) : " & ex.ToString, MsgBoxStyle.Critical, "Atenção")
        Finally
            frm = Nothing
        End Try
    End Function

#End Region

End Class
