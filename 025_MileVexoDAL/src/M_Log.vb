Imports Util.o.Log

''' <summary>The three log calls of the DAL classes, handed on to Util.o.Log.</summary>
Friend Module M_Log

    ''' <summary>
    ''' This two-argument form always logs as an error and never shows the entry on screen.
    ''' </summary>
    Friend Sub WriteLog(ByVal Logpath As String, ByVal InfoText As String)
        Util.o.Log.M_Log.WriteLog(Logpath, InfoText, clsMain.eLogtype.Erro, False)
    End Sub

    Friend Sub WriteLog(ByVal Logpath As String, ByVal InfoText As String, ByVal IsError As Boolean, ByVal ShowInScreen As Boolean)
        ' IsError chooses only between Erro and Warning; no other log type can be reached through
        ' this overload.
        Util.o.Log.M_Log.WriteLog(Logpath, InfoText, IIf(IsError, clsMain.eLogtype.Erro, clsMain.eLogtype.Warning), ShowInScreen)
    End Sub

    ''' <summary>
    ''' The arguments are reordered for the same target call, and LogType passes through unchanged.
    ''' </summary>
    Friend Sub WriteLog(ByVal InfoText As String, ByVal LogType As clsMain.eLogtype, ByVal ShowInScreen As Boolean, ByVal Logpath As String)
        Util.o.Log.M_Log.WriteLog(Logpath, InfoText, LogType, ShowInScreen)
    End Sub

End Module
