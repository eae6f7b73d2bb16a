/*
 * Carries the login settings and the result between clsLoginBLL.Get_LoginProperties, Go_Login and
 * the login dialog, as plain get/set properties with no validation.
 */
using System;

namespace MileVex.o.Login
{
    public class clsLoginVO
    {

        private bool _UseAD;
        public bool UseAD
        {
            get { return _UseAD; }
            set { _UseAD = value; }
        }

        /// <summary>
        /// Defaults to 0; Go_Login returns whatever this holds once the dialog closes.
        /// </summary>
        private Int64 _Id_Utilizador;
        public Int64 Id_Utilizador
        {
            get { return _Id_Utilizador; }
            set { _Id_Utilizador = value; }
        }

        private string _DefaultLogin;
        public string DefaultLogin
        {
            get { return _DefaultLogin; }
            set { _DefaultLogin = value; }
        }

        /// <summary>
        /// Server settings flags read by position; Go_Login reads entries 49 and 74. Null until
        /// assigned.
        /// </summary>
        private bool[] _DefGeraisSrv = null;
        public bool[] DefGeraisSrv
        {
            get { return _DefGeraisSrv; }
            set { _DefGeraisSrv = value; }
        }

        private string _UserDomain;
        public string UserDomain
        {
            get { return _UserDomain; }
            set { _UserDomain = value; }
        }

        private string _UserLogin;
        public string UserLogin
        {
            get { return _UserLogin; }
            set { _UserLogin = value; }
        }

    }

}
