/*
 * Reads one named setting of the suite, either through the JPM library from JCP.JCF (connection
 * settings) or JGP.JCF (generic settings) beside this assembly, or from the registry under HKLM,
 * trying the plain key and then its Wow6432Node twin. Read_Get_Prop_From_File must run first for
 * the file source to be chosen; until then the registry is used.
 */
using Microsoft.Win32;

namespace MileVex.o.Login
{
    /// <summary>
    /// The suite's settings: from the registry (SOFTWARE\SELNEFEN\MILEVEX, or its Wow6432Node
    /// twin), or from the JPM files JCP.JCF/JGP.JCF beside this library when a file named
    /// Get_Prop_From_File lies there.
    /// </summary>
    public static class modJPM
    {
        public static bool GET_PROP_FROM_FILE;

        private static string AppPath
        {
            // Ends with a backslash so that file names can be appended directly.
            get { return System.IO.Path.GetDirectoryName(typeof(modJPM).Assembly.Location) + "\\"; }
        }

        public static void Read_Get_Prop_From_File()
        {
            GET_PROP_FROM_FILE = System.IO.File.Exists(AppPath + "Get_Prop_From_File");
        }

        public static string Get_MileVexProperty(string PropName, bool IsCnnProp)
        {
            string Value = "";
            try
            {
                if (GET_PROP_FROM_FILE)
                {
                    MileVex.JPM.clsMain JPM = new MileVex.JPM.clsMain();
                    JPM.FilePropPath = AppPath;
                    JPM.FileCnnPropName = "JCP.JCF";
                    JPM.FileGenericPropName = "JGP.JCF";
                    JPM.LogPath = modMain._LogPath;
                    Value = IsCnnProp ? JPM.Get_CnnProp(PropName) : JPM.Get_GenericProp(PropName);
                }
                else
                {
                    Util.o.GenericLib.Registry Reg = new Util.o.GenericLib.Registry();
                    Value = Reg.Get_RegistryValue(RegistryHive.LocalMachine, "SOFTWARE\\SELNEFEN\\MILEVEX", PropName);
                    // An empty first result retries the Wow6432Node view.
                    if (Value == "")
                        Value = Reg.Get_RegistryValue(RegistryHive.LocalMachine, "SOFTWARE\\wow6432node\\SELNEFEN\\MILEVEX", PropName);
                }
            }
            catch (System.Exception e)
            {
                // Any failure is only logged; the method then returns whatever Value held, usually
                // empty.
                modLog.WriteLog(e.ToString(), Util.o.Log.clsMain.eLogtype.ErrorMsg, false, modMain._LogPath);
            }
            return (Value ?? "").Trim();
        }
    }
}
