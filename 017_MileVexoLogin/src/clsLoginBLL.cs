/*
 * Runs the desktop login and returns the ID of the user who logged in. It gathers login settings
 * into a clsLoginVO. It then picks one of three paths: a silent domain login, a login dialog
 * prefilled with domain details, or a plain user/password dialog. The dialog receives both the VO
 * and this instance, and Go_Login reads the user ID from that VO once the dialog closes. Every
 * database and log call uses the connection string and log path kept statically in modMain. Each
 * method logs its exceptions and swallows them, so failure shows only in the return value.
 */
using System;
using System.Windows.Forms;

namespace MileVex.o.Login
{
    /// <summary>
    /// Business Logic Layer - Classe responsavel por executar todo o codigo 
    /// relacionado com "Login" que nao tem ligacao directa com a base de  dados.
    /// </summary>
    public class clsLoginBLL
    {
        #region _BLL Properties

        /// <summary>
        /// Reads and writes the static modMain field, so a value set here is seen by every instance
        /// and by each method below that copies it into its DAL object.
        /// </summary>
        public string SQLConnectionString
        {
            get { return modMain._SQLConnectionString; }
            set { modMain._SQLConnectionString = value; }
        }

        /// <summary>
        /// Obter ou atribuir o path do log da aplicacao
        /// </summary>
        public string LogPath
        {
            // Shared in the same way: this is the path that every catch block in this class passes
            // to modLog.WriteLog.
            get { return modMain._LogPath; }
            set { modMain._LogPath = value; }
        }

        /// <summary>
        /// Obter ou atribuir o path do Remoting
        /// </summary>
        public string RemotePath_
        {
            get { return modMain._RemotePath; }
            set { modMain._RemotePath = value; }
        }

        #endregion

        #region Contrusctor

        public clsLoginBLL()
        {
        }
        #endregion
	
	
        /// <summary>
        /// Builds a fresh VO holding the default login, the server settings flag array and the
        /// current session's user name and domain from clsAD. The result is assigned only after
        /// every step succeeds, so any exception is logged and null is returned.
        /// </summary>
        public clsLoginVO Get_LoginProperties()
        {
            clsLoginVO cLoginVO = null;
            BLL.clsProgProp_BLL ocprog_BLL = new BLL.clsProgProp_BLL();
            Util.o.GenericLib.clsAD cAD = null;
            try
            {
                DAL.clsRegistry_DAL oRegDal = new DAL.clsRegistry_DAL();
                cAD = new Util.o.GenericLib.clsAD();
                clsLoginVO cNovoLoginVO = new clsLoginVO();

                cNovoLoginVO.DefaultLogin = modJPM.Get_MileVexProperty("Login", false);

                // The settings reader gets the shared connection string and log path before it is
                // queried.
                ocprog_BLL.SQLConnectionString = modMain._SQLConnectionString;
                ocprog_BLL.LogPath = modMain._LogPath;

                cNovoLoginVO.DefGeraisSrv = ocprog_BLL.Get_DefinicoesGeraisSrv();
                cNovoLoginVO.UserDomain = cAD.Get_UserDomain();
                cNovoLoginVO.UserLogin = cAD.Get_UserLogin();

                // UseAD is true when flag 49 or flag 74 of the settings array is set, so 49 false
                // and 74 true still gives true. The array needs at least 75 entries, otherwise the
                // index throws and the method returns null.
                cNovoLoginVO.UseAD = false;
                if (cNovoLoginVO.DefGeraisSrv[49] == true || cNovoLoginVO.DefGeraisSrv[74] == true)
                    cNovoLoginVO.UseAD = true;

                cLoginVO = cNovoLoginVO;
            }
            catch (Exception e)
            {
                modLog.WriteLog(e.ToString(), Util.o.Log.clsMain.eLogtype.ErrorMsg, false, modMain._LogPath);
            }
            finally
            {
                cAD = null;
                ocprog_BLL = null;
            }
            return cLoginVO;
        }


        /// <summary>
        /// Set registery value
        /// 
        /// </summary>
        /// <param name="Value"></param>
        /// <returns></returns>
        public bool Set_DefaultLogin( string Value )
        {
            // Returns true only when Set_RegValue completes without throwing; any exception is
            // logged and false is returned.
            bool bok = false;
            MileVex.o.DAL.clsRegistry_DAL oRegDal = new MileVex.o.DAL.clsRegistry_DAL();
            try
            {
                oRegDal.LogPath = modMain._LogPath;
                oRegDal.Set_RegValue("Login", Value );
                bok = true; 
            }
            catch (Exception e)
            {
                modLog.WriteLog(e.ToString(), Util.o.Log.clsMain.eLogtype.ErrorMsg, false, modMain._LogPath);
            }
            finally
            {
                oRegDal = null;
            }
            return bok;
        }
	
	
	
        public Int64 Go_Login()
        {
            // Starts at -1, which is what the caller gets if the settings cannot be read or a
            // dialog throws before its result is read.
            Int64 ID_Utilizador = -1;
            try
            {
                // Runs before Get_LoginProperties, which reads the Login property through
                // modJPM.Get_MileVexProperty.
                modJPM.Read_Get_Prop_From_File();
                frmLogin frmProp = null;

                clsLoginVO cLoginVO = new clsLoginVO();
                // If this returns null, the DefGeraisSrv access below throws, the outer catch logs
                // it, and -1 is returned.
                cLoginVO = Get_LoginProperties();

                //autoad
                if (cLoginVO.DefGeraisSrv[49] == true)
                {
                    // Flag 49 selects the domain modes. Within them, flag 74 adds a silent attempt
                    // that matches the session login and domain against the stored user before any
                    // dialog appears. With 49 off, the plain dialog is used.
                    if (cLoginVO.DefGeraisSrv[74] == true)
                    {
                        ID_Utilizador = Go_ValidateLoginAutoAD(cLoginVO.UserLogin, cLoginVO.UserDomain);
                        // A result of 0 or less (login not found, different stored domain, or an
                        // error) falls back to the dialog below, prefilled with the session
                        // values.
                        if (ID_Utilizador <= 0)
                        {
                            try
                            {
                                frmProp = new frmLogin();
                                // The dialog gets the same VO and this instance, so the ID read
                                // after ShowDialog is whatever the dialog stored in Id_Utilizador.
                                // If nothing was stored it is 0, because Get_LoginProperties never
                                // assigns it.
                                frmProp._cLoginVO = cLoginVO;
                                frmProp._cLoginBLL = this;

                                frmProp.txtUserName.Text = cLoginVO.UserLogin;

                                // Prefers the domain stored for this login in the database.
                                // Get_LoginAD returns "" when none is stored or the lookup fails,
                                // and then the session domain is used.
                                frmProp.txtDominio.Text = Get_LoginAD(cLoginVO.UserLogin);
                                if (frmProp.txtDominio.Text == "")
                                    frmProp.txtDominio.Text = cLoginVO.UserDomain;

                                frmProp.Text = "Segurança " + System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Major.ToString() + "." +
                                              System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Minor.ToString() + "." +
                                              System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Build.ToString();

                                frmProp.ShowDialog();
                                ID_Utilizador = cLoginVO.Id_Utilizador;
                            }
                            catch (Exception e)
                            {
                                modLog.WriteLog(e.ToString(), Util.o.Log.clsMain.eLogtype.ErrorMsg, false, modMain._LogPath);
                            }
                            finally
                            {
                                // Disposed in finally, so the form's resources are released even
                                // when prefilling or ShowDialog throws.
                                if (frmProp != null)
                                    frmProp.Dispose();
                                frmProp = null;
                            }
                        }
                    }
                    else
                    {
                        try
                        {
                            // Same setup as the fallback dialog above, used when flag 49 is set
                            // and flag 74 is not, so there is no silent attempt first.
                            frmProp = new frmLogin();
                            frmProp._cLoginVO = cLoginVO;
                            frmProp._cLoginBLL = this;

                            frmProp.txtUserName.Text = cLoginVO.UserLogin;

                            frmProp.txtDominio.Text = Get_LoginAD(cLoginVO.UserLogin);
                            if (frmProp.txtDominio.Text == "")
                                frmProp.txtDominio.Text = cLoginVO.UserDomain;

                            frmProp.Text = "Segurança " + System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Major.ToString() + "." +
                                          System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Minor.ToString() + "." +
                                          System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Build.ToString();

                            frmProp.ShowDialog();
                            ID_Utilizador = cLoginVO.Id_Utilizador;
                        }
                        catch (Exception e)
                        {
                            modLog.WriteLog(e.ToString(), Util.o.Log.clsMain.eLogtype.ErrorMsg, false, modMain._LogPath);
                        }
                        finally
                        {
                            if (frmProp != null)
                                frmProp.Dispose();
                            frmProp = null;
                        }
                    }
                }
                else
                {
                    try
                    {
                        // Non-domain mode clears and disables the domain box, prefills the user
                        // name with the default login from the properties and blanks the password.
                        frmProp = new frmLogin();
                        frmProp._cLoginVO = cLoginVO;
                        frmProp._cLoginBLL = this;

                        frmProp.txtDominio.Text = "";
                        frmProp.txtDominio.Enabled = false;

                        frmProp.txtUserName.Text = cLoginVO.DefaultLogin;
                        frmProp.txtPassword.Text = "";
                        frmProp.ShowDialog();
                        ID_Utilizador = cLoginVO.Id_Utilizador;
                    }
                    catch (Exception e)
                        {
                            modLog.WriteLog(e.ToString(), Util.o.Log.clsMain.eLogtype.ErrorMsg, false, modMain._LogPath);
                        }
                        finally
                        {
                            if (frmProp != null)
                                frmProp.Dispose();
                            frmProp = null;
                        }
                }
            }
            catch (Exception e)
            {
                modLog.WriteLog(e.ToString(), Util.o.Log.clsMain.eLogtype.ErrorMsg, false, modMain._LogPath);
            }
            return ID_Utilizador;
        }

        /// <summary>
        /// funcao para validar user e pws
        /// </summary>
        /// <param name="Login"></param>
        /// <param name="psw"></param>
        /// <returns></returns>
        public Int64 Go_ValidateLogin(String Login, String psw)
        {
            // Returns the stored ID when the login exists and the password matches, and 0 on a
            // mismatch or an exception.
            Int64 ID_Utilizador = 0;
            DAL.clsUsers_DAL tDAL = new DAL.clsUsers_DAL();
            try
            {
                tDAL.SQLConnectionString = modMain._SQLConnectionString;
                tDAL.logPath = modMain._LogPath;
                ID_Utilizador = tDAL.Read_IdUtilizaFromLogin(Login);
                // The stored password is read only when the ID is positive, because &&
                // short-circuits. It goes through modCifrar.Cifrar with false and is trimmed. It
                // is then compared with the entered text with both sides upper-cased, so "abc" and
                // "ABC" match.
                if ((ID_Utilizador > 0) && (modCifrar.Cifrar(tDAL.Read_PasswordFromIdUtiliza(ID_Utilizador), false).Trim().ToUpper() != psw.ToUpper()))
                {
                    //cPassword nao correspondente
                    ID_Utilizador = 0;
                }
            }
            catch (Exception e)
            {
                modLog.WriteLog(e.ToString(), Util.o.Log.clsMain.eLogtype.ErrorMsg, false, modMain._LogPath);
                ID_Utilizador = 0;
            }
            return ID_Utilizador;
        }

        /// <summary>
        /// funcao para validar user e pws usando AD
        /// </summary>
        /// <param name="Login"></param>
        /// <param name="psw"></param>
        /// <param name="Domain"></param>
        /// <returns></returns>
        public Int64 Go_ValidateLoginAD(String Login, String psw, String Domain)
        {
            // ID_Lido holds the lookup result, and ID_Utilizador takes that value only after a
            // credential check passes. An unknown login, a domain mismatch, failed checks or an
            // exception therefore all return 0.
            Int64 ID_Utilizador = 0;
            Int64 ID_Lido = 0;
            DAL.clsUsers_DAL tDAL = new DAL.clsUsers_DAL();
            string CurrUserDomain = "";   //domain of current windows user sessions
            try
            {
                tDAL.SQLConnectionString = modMain._SQLConnectionString;
                tDAL.logPath = modMain._LogPath;
                ID_Lido = tDAL.Read_IdUtilizaFromLogin(Login);
                // The stored domain is compared with the given one ignoring case, so stored "corp"
                // and entered "CORP" pass.
                if ((ID_Lido > 0) && (tDAL.Read_DomainFromLogin(Login).ToUpper() == Domain.ToUpper()))
                {
                    Util.o.GenericLib.clsAD cAD = new Util.o.GenericLib.clsAD();

                    // Up to three checks run in order: ValidateLoginAD, then IsNTPasswordValid on
                    // the given domain, then IsNTPasswordValid on the session domain. Each failure
                    // logs clsAD's LogInfo code, description and numeric type before the next
                    // attempt.
                    if (cAD.ValidateLoginAD(Domain, Login, psw) == true)
                        ID_Utilizador = ID_Lido;
                    else
                    {
                        modLog.WriteLog("ValidateLoginAD - " + cAD.LogInfo.LogCode.ToString() + " - " + cAD.LogInfo.LogDesc + " - " + ((int)cAD.LogInfo.LogType).ToString(), Util.o.Log.clsMain.eLogtype.ErrorMsg, false, modMain._LogPath);
                        if (cAD.IsNTPasswordValid(Login, psw, Domain) == true)
                            ID_Utilizador = ID_Lido;   //NT validation OK
                        else
                        {
                            modLog.WriteLog("IsNTPasswordValid - " + cAD.LogInfo.LogCode.ToString() + " - " + cAD.LogInfo.LogDesc + " - " + ((int)cAD.LogInfo.LogType).ToString(), Util.o.Log.clsMain.eLogtype.ErrorMsg, false, modMain._LogPath);
                            CurrUserDomain = cAD.Get_UserDomain();
                            // The third attempt runs only when the session domain differs,
                            // ignoring case, from the one already tried.
                            if (CurrUserDomain.ToUpper() != Domain.ToUpper())
                            {
                                if (cAD.IsNTPasswordValid(Login, psw, CurrUserDomain.ToUpper()) == true)
                                    ID_Utilizador = ID_Lido;
                                else
                                {
                                    modLog.WriteLog("IsNTPasswordValid - " + cAD.LogInfo.LogCode.ToString() + " - " + cAD.LogInfo.LogDesc + " - " + ((int)cAD.LogInfo.LogType).ToString(), Util.o.Log.clsMain.eLogtype.ErrorMsg, false, modMain._LogPath);
                                    ID_Utilizador = 0;
                                }
                            }
                            else
                                ID_Utilizador = 0;
                        }
                    }
                }
            }
            catch (Exception e)
            {
                modLog.WriteLog(e.ToString(), Util.o.Log.clsMain.eLogtype.ErrorMsg, false, modMain._LogPath);
            }
            return ID_Utilizador;
        }

        /// <summary>
        /// Get if user account is using AD
        /// </summary>
        /// <param name="Login"></param>
        /// <returns></returns>
        public bool Get_LoginIsAD(String Login)
        {
            // True when a non-blank domain is stored for the login; whitespace alone counts as
            // none, and an exception gives false.
            bool bFlag = false;
            DAL.clsUsers_DAL tDAL = new DAL.clsUsers_DAL();
            try
            {
                tDAL.SQLConnectionString = modMain._SQLConnectionString;
                tDAL.logPath = modMain._LogPath;
                bFlag = tDAL.Read_DomainFromLogin(Login).Trim() != "";
            }
            catch (Exception e)
            {
                modLog.WriteLog(e.ToString(), Util.o.Log.clsMain.eLogtype.ErrorMsg, false, modMain._LogPath);
            }
            return bFlag;
        }

        /// <summary>
        /// Get login AD Domain
        /// </summary>
        /// <param name="Login"></param>
        /// <returns></returns>
        public String Get_LoginAD(String Login)
        {
            // Returns the trimmed stored domain, or "" on an exception; Go_Login treats "" as no
            // stored domain.
            String Val = "";
            DAL.clsUsers_DAL tDAL = new DAL.clsUsers_DAL();
            try
            {
                tDAL.SQLConnectionString = modMain._SQLConnectionString;
                tDAL.logPath = modMain._LogPath;
                Val = tDAL.Read_DomainFromLogin(Login).Trim();
            }
            catch (Exception e)
            {
                modLog.WriteLog(e.ToString(), Util.o.Log.clsMain.eLogtype.ErrorMsg, false, modMain._LogPath);
            }
            return Val;
        }

        /// <summary>
        /// funcao para validar login de utilizador em modo automatico sem pedir o login/password
        /// </summary>
        /// <param name="Login"></param>
        /// <param name="Domain"></param>
        /// <returns></returns>
        public Int64 Go_ValidateLoginAutoAD(string Login, string Domain)
        {
            // Checks no password. It returns the stored ID when the stored domain equals the given
            // one ignoring case, and 0 on a mismatch or an exception. A non-positive result from
            // Read_IdUtilizaFromLogin passes through unchanged.
            Int64 ID_Utilizador = -1;
            DAL.clsUsers_DAL tDAL = new DAL.clsUsers_DAL();
            try
            {
                tDAL.SQLConnectionString = modMain._SQLConnectionString;
                tDAL.logPath = modMain._LogPath;
                ID_Utilizador = tDAL.Read_IdUtilizaFromLogin(Login);
                if ((ID_Utilizador > 0) && (tDAL.Read_DomainFromLogin(Login).ToUpper() != Domain.ToUpper()))
                    ID_Utilizador = 0;
            }
            catch (Exception e)
            {
                modLog.WriteLog(e.ToString(), Util.o.Log.clsMain.eLogtype.ErrorMsg, false, modMain._LogPath);
                ID_Utilizador = 0;
            }
            finally
            {
                tDAL = null;
            }
            return ID_Utilizador;
        }
    }
}
