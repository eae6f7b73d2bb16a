''' <summary>
''' Reports an error message in one of two ways, chosen by LogProcessType: a critical message box,
''' or a line added to a log file through M_Log.Write_LogFile. The three properties are plain stored
''' values, so set LogFilePath, LogFileName and LogProcessType before calling Go_ProcessLog. Any
''' exception raised while reporting is caught and shown in a message box rather than passed to the
''' caller.
''' </summary>
Public Class ClsJLog

    Private m_LogFilePath As String
    Private m_LogFileName As String
    Private m_LogProcessType As eTipoErrorProcess

    Enum eLogType
        Undefined_ = 0
        Error_ = 1
        Info_ = 2
    End Enum

    Enum eTipoErrorProcess
        ShowMessage = 0
        WriteLog = 1
    End Enum


    Public Property LogFilePath()

        Get
            Return m_LogFilePath
        End Get
        Set(value)
            m_LogFilePath = value
        End Set

    End Property


    Public Property LogFileName()

        Get
            Return m_LogFileName
        End Get
        Set(value)
            m_LogFileName = value
        End Set

    End Property


    Public Property LogProcessType()

        Get
            Return m_LogProcessType
        End Get
        Set(value)
            m_LogProcessType = value
        End Set

    End Property

    Public Function Go_ProcessLog(ByVal FunctionName As String, ByVal ErrorNumber As Long, ByVal ErrorDescription As String, ByVal ExceptionDescription As String) As Boolean

        Try

            ' When LogProcessType holds neither enum value, neither branch runs and nothing is
            ' reported.
            If Me.LogProcessType = eTipoErrorProcess.ShowMessage Then

                MsgBox("Erro (" & FunctionName & ") : " & ErrorNumber & " - " & ErrorDescription & vbCrLf & _
                                                                            vbCrLf & _
                                                                            ExceptionDescription, vbCritical, "Atenção")

            ElseIf Me.LogProcessType = eTipoErrorProcess.WriteLog Then

                ' Write_LogFile adds the timestamp and the dated file name, and this text has no
                ' blank line between the description and the exception text.
                M_Log.Write_LogFile(Me.LogFilePath, Me.LogFileName, "Erro (" & FunctionName & ") : " & ErrorNumber & " - " & ErrorDescription & vbCrLf & _
                                                                            ExceptionDescription)
            End If

        Catch theException As Exception
            MsgBox("Erro (Go_ProcessLog) : " & Err.Number & " - " & Err.Description & vbCrLf & _
                                vbCrLf & _
                                theException.ToString, vbCritical, "Atenção")
        End Try

    End Function

End Class
