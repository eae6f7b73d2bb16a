namespace MileVex.o.Login
{
    /// <summary>The login's log call, handed on to Util.o.Log.</summary>
    public static class modLog
    {
        public static void WriteLog(string InfoText, Util.o.Log.clsMain.eLogtype LogType, bool ShowInScreen, string LogPath)
        {
            Util.o.Log.M_Log.WriteLog(LogPath, InfoText, LogType, ShowInScreen);
        }
    }
}
