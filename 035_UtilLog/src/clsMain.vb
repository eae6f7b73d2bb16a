' Writes one tab-separated log line per call to Go_ProcessLog into a per-day file under year and
' month folders, and can also show the same entry in a modal frmLogInfo window. The properties
' read and write fields of modVars rather than instance fields, so all instances share one set of
' values. A caller sets the properties it needs and then calls Go_ProcessLog. Creating a new
' instance resets those shared values.
Imports System.IO

Public Class clsMain

#Region "---PROP"

    ''' <summary>
    ''' The last name generated from the date. While _FileName still equals it, Go_ProcessLog treats
    ''' the name as automatic and renews it, and any other name stops that renewal.
    ''' </summary>
    Private pv_AutoFileName As String = ""

    ''' <summary>
    ''' Erro and __Erro share the value 6. Concatenation with &amp; turns the enum into its number,
    ''' so the file holds 6 rather than a name.
    ''' </summary>
    Public Enum eLogtype
        Indefinido = 0
        App = 1
        SQL = 2
        Remover = 3
        Alterar = 4
        Adicionar = 5
        Erro = 6
        __Erro = 6
    End Enum

    ''' <summary>
    ''' RegInFile, RegistarLog and __Log all equal 0, so the checks against RegInFile accept all
    ''' three as file-only.
    ''' </summary>
    Public Enum eRegShowLogInfo
        RegInFile = 0
        ShowInScreen = 1
        RegInFileShowInScreen = 2
        RegistarLog = 0
        __Log = 0
    End Enum

    Public Property _FilePath As String
        Get
            Return pv_FilePath
        End Get
        Set(ByVal value As String)
            pv_FilePath = value
        End Set
    End Property

    ''' <summary>
    ''' A name set here is used unchanged in every month folder, because only the generated name is
    ''' renewed.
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

    Public Property _IdUser As Long
        Get
            Return pv_IdUser
        End Get
        Set(ByVal value As Long)
            pv_IdUser = value
        End Set
    End Property

    Public Property _LoginUser As String
        Get
            Return pv_LoginUser
        End Get
        Set(ByVal value As String)
            pv_LoginUser = value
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

    Public Property _RegShoeLogInfo As eRegShowLogInfo
        Get
            Return pv_RegShoeLogInfo
        End Get
        Set(ByVal value As eRegShowLogInfo)
            pv_RegShoeLogInfo = value
        End Set
    End Property


    Public Property _LogDesc As String
        Get
            Return pv_LogDesc
        End Get
        Set(ByVal value As String)
            pv_LogDesc = value
        End Set
    End Property


#End Region


#Region "---METHODS"

    Public Sub New()
        Try
            ' Year and month subfolders are added below this base folder at write time.
            pv_FilePath = My.Application.Info.DirectoryPath & "\LOG\"
            ' The default name follows the current date at each write unless a name is set.
            pv_FileName = Format(Now, "yyyyMMdd") & ".log"
            pv_AutoFileName = pv_FileName
            pv_AppName = ""
            pv_AppVersion = ""
            pv_logType = eLogtype.Indefinido
            pv_IdUser = 0
            pv_LoginUser = ""
            pv_IPAddress = ""
            pv_HostName = ""
            pv_LogDesc = ""
            pv_RegShoeLogInfo = eRegShowLogInfo.RegInFile
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns True only after every step finishes. Any exception, such as a failed folder creation
    ''' or file write, is swallowed and leaves False.
    ''' </summary>
    Public Function Go_ProcessLog() As Boolean
        Go_ProcessLog = False

        Dim frm As frmLogInfo
        Try
            ' A process started before midnight therefore writes later entries into the next day's
            ' file.
            If pv_FileName = pv_AutoFileName Then
                pv_FileName = Format(Now, "yyyyMMdd") & ".log"
                pv_AutoFileName = pv_FileName
            End If
            ' Each part is zero-padded, so 9 hours, 7 minutes and 3 seconds become 09:07:03.
            Dim DateAndHourOfLogBFile As String = ""
            DateAndHourOfLogBFile = ""
            Dim dNow As Date = Date.Now
            DateAndHourOfLogBFile &= Format(dNow.Year, "0000") & "."
            DateAndHourOfLogBFile &= Format(dNow.Month, "00") & "."
            DateAndHourOfLogBFile &= Format(dNow.Day, "00") & " "
            DateAndHourOfLogBFile &= Format(dNow.Hour, "00") & ":"
            DateAndHourOfLogBFile &= Format(dNow.Minute, "00") & ":"
            DateAndHourOfLogBFile &= Format(dNow.Second, "00")
            ' VB converts the string "1" to the length 1. This keeps exactly one separator before
            ' the year folder, and the widened path is stored back in the shared field.
            If Right(pv_FilePath, "1") <> "\" Then pv_FilePath += "\"
            Dim strPath As String = ""
            ' The month is padded to two digits, so March gives the folder 03.
            strPath = pv_FilePath & Trim(Format(Today.Year, "0000")) & "\" & Trim(Format(Today.Month, "00")) & "\"

            If Not Directory.Exists(strPath) Then
                Directory.CreateDirectory(strPath)
            End If
            Dim strHeader As String = "Data" & ControlChars.Tab
            strHeader &= "Aplicação" & ControlChars.Tab
            strHeader &= "Versão" & ControlChars.Tab
            strHeader &= "TipoLog" & ControlChars.Tab
            strHeader &= "UserId" & ControlChars.Tab
            strHeader &= "UserDesc" & ControlChars.Tab
            strHeader &= "IPMaquina" & ControlChars.Tab
            strHeader &= "HostName" & ControlChars.Tab
            strHeader &= "Texto"

            ' The header is written only when the file is new, so each file starts with one header
            ' line.
            If (pv_RegShoeLogInfo = eRegShowLogInfo.RegInFile) Or (pv_RegShoeLogInfo = eRegShowLogInfo.RegInFileShowInScreen) Then
                If Not (File.Exists(strPath & pv_FileName)) Then
                    File.AppendAllText(strPath & pv_FileName, strHeader & ControlChars.NewLine)
                End If
                ' Values go in the header's column order without quoting. Each AppendAllText call
                ' opens, appends to and closes the file.
                File.AppendAllText(strPath & pv_FileName, DateAndHourOfLogBFile & ControlChars.Tab & _
                                   pv_AppName & ControlChars.Tab & _
                                   pv_AppVersion & ControlChars.Tab & _
                                   pv_logType & ControlChars.Tab & _
                                   pv_IdUser & ControlChars.Tab & _
                                   pv_LoginUser & ControlChars.Tab & _
                                   pv_IPAddress & ControlChars.Tab & _
                                   pv_HostName & ControlChars.Tab & _
                                   pv_LogDesc & ControlChars.NewLine)
            End If

            ' ShowDialog blocks, so Go_ProcessLog does not return until the user closes the
            ' window.
            If (pv_RegShoeLogInfo = eRegShowLogInfo.ShowInScreen) Or (pv_RegShoeLogInfo = eRegShowLogInfo.RegInFileShowInScreen) Then
                strHeader += ControlChars.NewLine & DateAndHourOfLogBFile & ControlChars.Tab & _
                pv_AppName & ControlChars.Tab & _
                pv_AppVersion & ControlChars.Tab & _
                pv_logType & ControlChars.Tab & _
                pv_IdUser & ControlChars.Tab & _
                pv_LoginUser & ControlChars.Tab & _
                pv_IPAddress & ControlChars.Tab & _
                pv_HostName & ControlChars.Tab & _
                pv_LogDesc
                frm = New frmLogInfo
                frm.txtLog.Text = strHeader
                frm.ShowDialog()
            End If
            Go_ProcessLog = True

        Catch ex As Exception

        Finally
            ' Runs on every path, including when the form throws. frm is still Nothing when no
            ' window was shown.
            If frm IsNot Nothing Then frm.Dispose()
            frm = Nothing
        End Try
    End Function

#End Region


End Class
