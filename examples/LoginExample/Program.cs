using System;
using System.Windows.Forms;

namespace LoginExample
{
    /// <summary>
    /// Example caller of 017 MileVex.o.Login: the login of a program of the suite (the login window,
    /// or the directory's automatic login when the server's settings ask for it), then the user id.
    ///   LoginExample.exe
    /// </summary>
    static class Program
    {
        [STAThread]
        static void Main()
        {
            Application.EnableVisualStyles();
            var login = new MileVex.o.Login.clsLoginBLL();
            login.SQLConnectionString = MileVex.o.Login.modJPM.Get_MileVexProperty("ConnectionString", true);
            long id = login.Go_Login();
            MessageBox.Show(id > 0 ? "Utilizador " + id : id == 0 ? "Palavra-passe errada" : "Cancelado", "Login");
        }
    }
}
