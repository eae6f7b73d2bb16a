/*
 * Loads three semicolon-delimited text files (districts, municipalities and postal codes) from one
 * folder into DataTables, optionally driving a splash screen's progress bar through late binding,
 * and logs any failure. The properties of clsUtilCPostalDAL read and write static fields of
 * modVars, so every instance shares one database folder, log folder, user id and user name, and
 * DBPath must be set before a loader is called. Each loader reads the whole file, adds one string
 * column per field, keeps only lines whose field count matches, and returns the table, or null if
 * anything throws. Errors go to modLog.Writelog_AA, which fills a Util.Log.clsMain from modVars
 * plus the host name and an IPv4 address and asks it to process the entry.
 */
namespace Util.CPostal.DAL {
    using System;
    using Microsoft.VisualBasic;
    using Microsoft.VisualBasic.CompilerServices;
    using System.Diagnostics.CodeAnalysis;

    public class clsUtilCPostalDAL
    {
        
        /// <summary>
        /// Folder holding the text files; the loaders append a backslash and a file name, so with
        /// the constructor's empty default they read a path such as \distritos.txt, rooted at the
        /// current drive.
        /// </summary>
        public string DBPath
        {
            get
            {
                return global::Util.CPostal.DAL.modVars.pv_DBPath;
            }
            set
            {
                global::Util.CPostal.DAL.modVars.pv_DBPath = value;
            }
        }
        
        /// <summary>
        /// Handed to the logger as its folder; the file name inside it is built per call from the
        /// local date.
        /// </summary>
        public string LogFilePath
        {
            get
            {
                return global::Util.CPostal.DAL.modVars.pv_LogFilePath;
            }
            set
            {
                global::Util.CPostal.DAL.modVars.pv_LogFilePath = value;
            }
        }
        
        /// <summary>
        /// Copied into every log entry written by Writelog_AA, as is UserName.
        /// </summary>
        public long IdUser
        {
            get
            {
                return global::Util.CPostal.DAL.modVars.pv_IdUser;
            }
            set
            {
                global::Util.CPostal.DAL.modVars.pv_IdUser = value;
            }
        }
        
        public string UserName
        {
            get
            {
                return global::Util.CPostal.DAL.modVars.pv_UserName;
            }
            set
            {
                global::Util.CPostal.DAL.modVars.pv_UserName = value;
            }
        }
        
        /// <summary>
        /// DBPath writes a static field, so constructing a new instance only initialises the
        /// database path shared by every instance when it has not been set yet.
        /// </summary>
        public clsUtilCPostalDAL()
        {
            try
            {
                // Only null is replaced, so a value set earlier through any instance survives
                // creating another one.
                if (DBPath is null)
                {
                    DBPath = "";
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception exc = ex;
                global::Util.CPostal.DAL.modLog.Writelog_AA(exc.ToString(), global::Util.CPostal.DAL.modVars.eLogtype.ErrorApp, global::Util.CPostal.DAL.modVars.eRegShowLogInfo.RegInFileShowInScreen);
                ProjectData.ClearProjectError();
            }
        }
        
        /// <summary>
        /// Returns a table with columns DD and DESIG, one row per line with exactly two fields;
        /// ClsSplash may be null to skip progress updates, and the ref parameter is never
        /// reassigned.
        /// </summary>
        public global::System.Data.DataTable Get_DB2DataTable_Distritos(ref global::System.Object ClsSplash)
        {
            global::System.Data.DataTable Get_DB2DataTable_DistritosR = default;
            global::System.Data.DataTable DT =  default;
            try
            {
                string[] A =  default;
                string[] arrLinha =  default;
                int I =  default;
                try
                {
                    // Code page 1252 is the Windows Western European encoding; the whole file is
                    // held in memory before parsing, and a missing file throws here and ends in a
                    // null result.
                    A = global::System.IO.File.ReadAllLines(global::Util.CPostal.DAL.modVars.pv_DBPath + @"\distritos.txt", global::System.Text.Encoding.GetEncoding(1252));
                    DT = new global::System.Data.DataTable();
                    DT.Columns.Add("DD", typeof(string));
                    DT.Columns.Add("DESIG", typeof(string));
                    // Members are resolved by name at run time, so any object exposing
                    // ProgBarMax_SubMain, ProgBarVal_SubMain and Go_RefreshForm works; a missing
                    // member throws and is caught below, losing the whole load.
                    if (ClsSplash is object)
                    {
                        NewLateBinding.LateSet(ClsSplash, null, "ProgBarMax_SubMain", new object[] { A.Length }, null, null);
                    }

                    // For an empty file loopTo is -1, the loop never runs and an empty table with
                    // its columns is returned.
                    int loopTo = checked(A.Length - 1);
                    for (I = 0; I <= loopTo; I++)
                    {
                        // Fires when the remainder of (I + 1) divided by a twentieth of the line
                        // count floors to 0, that is, when it is below 1; with 100 lines the step
                        // is 5 and updates come at 5, 10, …, 100, while with fewer than 20 lines
                        // the step is below 1 and every line updates.
                        if (ClsSplash is object && Conversion.Int(checked(I + 1) % (A.Length / 20d)) == 0)
                        {
                            NewLateBinding.LateSet(ClsSplash, null, "ProgBarVal_SubMain", new object[] { checked(I + 1) }, null, null);
                            NewLateBinding.LateCall(ClsSplash, null, "Go_RefreshForm", new object[] {}, null, null, null, true);
                        }

                        // A limit of -1 keeps every field; a blank line yields one field and a
                        // value containing an extra semicolon yields one field too many, so both
                        // fall through the count check below and are silently dropped.
                        arrLinha = Strings.Split(A[I], ";", -1, Constants.vbBinaryCompare);
                        if (arrLinha.Length == 2)
                        {
                            DT.Rows.Add(arrLinha[0], arrLinha[1]);
                        }

                        // Runs on the caller's thread once per line, letting pending window
                        // messages, including the splash repaint, be processed during a long load.
                        System.Windows.Forms.Application.DoEvents();
                        // DoEvents somewaht mandatory
                    }

                    // Assigned only after every line is processed, so an exception midway yields
                    // null rather than a partial table.
                    Get_DB2DataTable_DistritosR = DT;
                }
                catch (Exception ex)
                {
                    // The ProjectData calls keep the VB Err object in step; the full exception
                    // text is logged as ErrorApp and flagged for both file and screen.
                    ProjectData.SetProjectError(ex);
                    Exception exc = ex;
                    global::Util.CPostal.DAL.modLog.Writelog_AA(exc.ToString(), global::Util.CPostal.DAL.modVars.eLogtype.ErrorApp, global::Util.CPostal.DAL.modVars.eRegShowLogInfo.RegInFileShowInScreen);
                    ProjectData.ClearProjectError();
                }
            }
            finally
            {
                // Clears only the local; the table reference was already copied into the result
                // variable, so the return value is unaffected.
                DT = null;
            }

            return Get_DB2DataTable_DistritosR;
        }
        
        /// <summary>
        /// Same flow as the district loader, over concelhos.txt, with columns DD, CC and DESIG; the
        /// DD column name matches the district table's.
        /// </summary>
        public global::System.Data.DataTable Get_DB2DataTable_Concelhos(ref global::System.Object ClsSplash)
        {
            global::System.Data.DataTable Get_DB2DataTable_ConcelhosR = default;
            global::System.Data.DataTable DT =  default;
            try
            {
                string[] A =  default;
                string[] arrLinha =  default;
                int I =  default;
                try
                {
                    A = global::System.IO.File.ReadAllLines(global::Util.CPostal.DAL.modVars.pv_DBPath + @"\concelhos.txt", global::System.Text.Encoding.GetEncoding(1252));
                    DT = new global::System.Data.DataTable();
                    DT.Columns.Add("DD", typeof(string));
                    DT.Columns.Add("CC", typeof(string));
                    DT.Columns.Add("DESIG", typeof(string));
                    if (ClsSplash is object)
                    {
                        NewLateBinding.LateSet(ClsSplash, null, "ProgBarMax_SubMain", new object[] { A.Length }, null, null);
                    }

                    int loopTo = checked(A.Length - 1);
                    for (I = 0; I <= loopTo; I++)
                    {
                        if (ClsSplash is object && Conversion.Int(checked(I + 1) % (A.Length / 20d)) == 0)
                        {
                            NewLateBinding.LateSet(ClsSplash, null, "ProgBarVal_SubMain", new object[] { checked(I + 1) }, null, null);
                            NewLateBinding.LateCall(ClsSplash, null, "Go_RefreshForm", new object[] {}, null, null, null, true);
                        }

                        arrLinha = Strings.Split(A[I], ";", -1, Constants.vbBinaryCompare);
                        // Lines need exactly three fields; others are skipped without logging.
                        if (arrLinha.Length == 3)
                        {
                            DT.Rows.Add(arrLinha[0], arrLinha[1], arrLinha[2]);
                        }

                        System.Windows.Forms.Application.DoEvents();
                        // DoEvents somewaht mandatory
                    }

                    Get_DB2DataTable_ConcelhosR = DT;
                }
                catch (Exception ex)
                {
                    ProjectData.SetProjectError(ex);
                    Exception exc = ex;
                    global::Util.CPostal.DAL.modLog.Writelog_AA(exc.ToString(), global::Util.CPostal.DAL.modVars.eLogtype.ErrorApp, global::Util.CPostal.DAL.modVars.eRegShowLogInfo.RegInFileShowInScreen);
                    ProjectData.ClearProjectError();
                }
            }
            finally
            {
                DT = null;
            }

            return Get_DB2DataTable_ConcelhosR;
        }
        
        public global::System.Data.DataTable Get_DB2DataTable_CodigosPostais(ref global::System.Object ClsSplash)
        {
            global::System.Data.DataTable Get_DB2DataTable_CodigosPostaisR = default;
            global::System.Data.DataTable DT =  default;
            try
            {
                string[] A =  default;
                string[] arrLinha =  default;
                int I =  default;
                try
                {
                    A = global::System.IO.File.ReadAllLines(global::Util.CPostal.DAL.modVars.pv_DBPath + @"\todos_CP.txt", global::System.Text.Encoding.GetEncoding(1252));
                    DT = new global::System.Data.DataTable();
                    DT.Columns.Add("DD", typeof(string));
                    DT.Columns.Add("CC", typeof(string));
                    DT.Columns.Add("LLLL", typeof(string));
                    DT.Columns.Add("LOCALIDADE", typeof(string));
                    DT.Columns.Add("ART_COD", typeof(string));
                    DT.Columns.Add("ART_TIPO", typeof(string));
                    DT.Columns.Add("PRI_PREP", typeof(string));
                    DT.Columns.Add("ART_TITULO", typeof(string));
                    DT.Columns.Add("SEG_PREP", typeof(string));
                    DT.Columns.Add("ART_DESIG", typeof(string));
                    DT.Columns.Add("ART_LOCAL", typeof(string));
                    DT.Columns.Add("TROÇO", typeof(string));
                    DT.Columns.Add("PORTA", typeof(string));
                    DT.Columns.Add("CLIENTE", typeof(string));
                    DT.Columns.Add("CP4", typeof(string));
                    DT.Columns.Add("CP3", typeof(string));
                    DT.Columns.Add("CPALF", typeof(string));
                    if (ClsSplash is object)
                    {
                        NewLateBinding.LateSet(ClsSplash, null, "ProgBarMax_SubMain", new object[] { A.Length }, null, null);
                    }

                    int loopTo = checked(A.Length - 1);
                    for (I = 0; I <= loopTo; I++)
                    {
                        if (ClsSplash is object && Conversion.Int(checked(I + 1) % (A.Length / 20d)) == 0)
                        {
                            NewLateBinding.LateSet(ClsSplash, null, "ProgBarVal_SubMain", new object[] { checked(I + 1) }, null, null);
                            NewLateBinding.LateCall(ClsSplash, null, "Go_RefreshForm", new object[] {}, null, null, null, true);
                        }

                        arrLinha = Strings.Split(A[I], ";", -1, Constants.vbBinaryCompare);
                        // Exactly seventeen fields are required, so a line with sixteen or
                        // eighteen is dropped whole.
                        if (arrLinha.Length == 17)
                        {
                            // Values map by position to the columns in the order they were added
                            // above, so reordering a Columns.Add line shifts every later field.
                            DT.Rows.Add(arrLinha[0], arrLinha[1], arrLinha[2], arrLinha[3], arrLinha[4], arrLinha[5], arrLinha[6], arrLinha[7], arrLinha[8], arrLinha[9], arrLinha[10], arrLinha[11], arrLinha[12], arrLinha[13], arrLinha[14], arrLinha[15], arrLinha[16]);
                        }

                        System.Windows.Forms.Application.DoEvents();
                        // DoEvents somewaht mandatory
                    }

                    Get_DB2DataTable_CodigosPostaisR = DT;
                }
                catch (Exception ex)
                {
                    ProjectData.SetProjectError(ex);
                    Exception exc = ex;
                    global::Util.CPostal.DAL.modLog.Writelog_AA(exc.ToString(), global::Util.CPostal.DAL.modVars.eLogtype.ErrorApp, global::Util.CPostal.DAL.modVars.eRegShowLogInfo.RegInFileShowInScreen);
                    ProjectData.ClearProjectError();
                }
            }
            finally
            {
                DT = null;
            }

            return Get_DB2DataTable_CodigosPostaisR;
        }
    }
}

namespace Util.CPostal.DAL {
    using System;
    using Microsoft.VisualBasic;
    using Microsoft.VisualBasic.CompilerServices;
    using Microsoft.VisualBasic.FileIO;
    using System.Windows.Forms;
    using System.Reflection;
    using System.Net;
    using System.Net.Sockets;

    /// <summary>
    /// Builds and sends one log entry per call, using the shared state in modVars for the folder
    /// and user details.
    /// </summary>
    [StandardModule()]
    sealed class modLog
    {
        
        /// <summary>
        /// The loop does not stop at the first match, so the last IPv4 address in the host's list
        /// wins; the empty string comes back when there is none, and a DNS failure throws to the
        /// caller.
        /// </summary>
        private static string GetIPv4Address()
        {
            string result = string.Empty;

            string strHostName = Dns.GetHostName();
            IPHostEntry ipHostInfo = Dns.GetHostEntry(strHostName);

            foreach (IPAddress ipaddress in ipHostInfo.AddressList)
            {
                if (ipaddress.AddressFamily == AddressFamily.InterNetwork)
                {
                    result = ipaddress.ToString();
                }
            }

            return result;
        }
        
        /// <summary>
        /// Returns true only when Go_ProcessLog returned without throwing; with no type or show
        /// mode given, the entry is Indefinido and written to file only.
        /// </summary>
        public static bool Writelog_AA(string InfoText, global::Util.CPostal.DAL.modVars.eLogtype LogType = global::Util.CPostal.DAL.modVars.eLogtype.Indefinido, global::Util.CPostal.DAL.modVars.eRegShowLogInfo ShowLogInfo = global::Util.CPostal.DAL.modVars.eRegShowLogInfo.RegInFile)
        {
            global::Util.Log.clsMain clsL =  default;
            bool Writelog_AAR = default;
            try
            {
                try
                {
                    clsL = new global::Util.Log.clsMain();
                    clsL._AppName = Assembly.GetExecutingAssembly().GetName().Name;
                    clsL._AppVersion = Conversions.ToString(Assembly.GetExecutingAssembly().GetName().Version.Major) + "." + Conversions.ToString(Assembly.GetExecutingAssembly().GetName().Version.Minor) + "." + Conversions.ToString(Assembly.GetExecutingAssembly().GetName().Version.Build);
                    // One file per local calendar day, named by the yyyyMMdd pattern plus .log, so
                    // all calls on the same day share a file.
                    clsL._FileName = Strings.Format(DateAndTime.Now, "yyyyMMdd") + ".log";
                    clsL._FilePath = global::Util.CPostal.DAL.modVars.pv_LogFilePath;
                    clsL._HostName = Dns.GetHostName();
                    clsL._IdUser = global::Util.CPostal.DAL.modVars.pv_IdUser;
                    clsL._IPAddress = GetIPv4Address();
                    clsL._LoginUser = global::Util.CPostal.DAL.modVars.pv_UserName;
                    // Both enum casts convert by numeric value, so the modVars enums and the
                    // Util.Log ones must keep the same numbers for each meaning.
                    clsL._LogType = (global::Util.Log.clsMain.eLogtype)LogType;
                    clsL._LogDesc = InfoText;
                    clsL._RegShoeLogInfo = (global::Util.Log.clsMain.eRegShowLogInfo)ShowLogInfo;
                    clsL.Go_ProcessLog();

                    Writelog_AAR = true;
                }
                catch (Exception ex)
                {
                    ProjectData.SetProjectError(ex);
                    Exception exc = ex;
                    // A failure in the logger itself is shown in a critical message box titled
                    // "Atenção" and the method returns false; nothing is written to file for it.
                    Interaction.MsgBox(exc.ToString(), MsgBoxStyle.Critical, "Atenção");
                    ProjectData.ClearProjectError();
                }
            }
            finally
            {
                clsL = null;
            }

            return Writelog_AAR;
        }
    }
}

namespace Util.CPostal.DAL {
    using Microsoft.VisualBasic.CompilerServices;

    /// <summary>
    /// Process-wide state shared by every clsUtilCPostalDAL instance and by the logger; the strings
    /// are null and IdUser is 0 until something assigns them.
    /// </summary>
    [StandardModule()]
    sealed class modVars
    {
        
        public static string pv_DBPath;
        public static string pv_LogFilePath;
        public static long pv_IdUser;
        public static string pv_UserName;
        
        /// <summary>
        /// Numbered 0 to 6 in declaration order; Writelog_AA passes the value across to Util.Log as
        /// that number.
        /// </summary>
        public enum eLogtype
        {
            Indefinido = 0,
            App,
            SQL,
            Remover,
            Alterar,
            Adicionar,
            ErrorApp
        }
        
        /// <summary>
        /// Numbered 0 to 2; the loaders' error path uses the last value, which asks for both file
        /// and screen output.
        /// </summary>
        public enum eRegShowLogInfo
        {
            RegInFile = 0,
            ShowInScreen,
            RegInFileShowInScreen
        }
    }
}
