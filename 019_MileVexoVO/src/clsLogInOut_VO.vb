''' <summary>
''' Enumerates login, logout and server start or stop events, each with a fixed integer code
''' starting at 1.
''' </summary>
Public Class clsLogInOut_VO

    '-----------------------------------------------------
    'ENUM
    '-----------------------------------------------------
    Public Enum eREPORT_LOGINS_T_REPORT
        Login = 1
        LogOut = 2
        ServerStarted = 3
        ServerStoped = 4
        ''' <summary>
        ''' Forced and expired logouts have codes separate from an ordinary LogOut (2).
        ''' </summary>
        LogOut_Forced = 5
        LogOut_Expired = 6
    End Enum
End Class
