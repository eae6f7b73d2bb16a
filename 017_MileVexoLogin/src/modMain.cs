namespace MileVex.o.Login
{
    /// <summary>The login's settings, shared by clsLoginBLL and frmLogin.</summary>
    public static class modMain
    {
        public static string _SQLConnectionString = "";
        public static string _LogPath = "";
        public static string _RemotePath = "";
    }
}
