/*
 * Seeds two users straight into the database named by the registry's ConnectionString, then checks
 * both password paths and the full dialog flow of Go_Login against them.
 */
using System.Data.SqlClient;
using System.Linq;
using System.Windows.Forms;
using NUnit.Framework;
using MileVex.o.Login;

// 017 MileVex.o.Login on the stand-in database and the directory stand-in, called as a program
// of the suite would: a user of the user table (rui, password stored enciphered) and a directory
// user (ana of ESCRITORIO).
[TestFixture]
public class LoginTests
{
    private static readonly string Cnn = new Util.o.GenericLib.Registry().Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\\SELNEFEN\\MILEVEX", "ConnectionString");

    private static void Exec(string sql)
    {
        using (var cn = new SqlConnection(Cnn))
        using (var cmd = new SqlCommand(sql, cn))
        {
            cn.Open();
            cmd.ExecuteNonQuery();
        }
    }

    [OneTimeSetUp]
    public void Seed()
    {
        // Single quotes in the enciphered password are doubled so that it stays one SQL string
        // literal; ana has no stored password, which leaves her check to the directory.
        Exec("INSERT INTO UTILIZA (ID_UTILIZA, LOGIN, PASSWORD, DOMINIO_AD, INACTIVO) VALUES (2701, 'rui', '" + modCifrar.Cifrar("Segredo2", false).Replace("'", "''") + "', '', 0), (2702, 'ana', '', 'ESCRITORIO', 0)");
    }

    private static clsLoginBLL Login()
    {
        return new clsLoginBLL { SQLConnectionString = Cnn };
    }

    [Test]
    public void ValidateLogin_AcceptsTheStoredPasswordInAnyCase_AndRefusesAnother()
    {
        // The lower-case password is expected to match the stored Segredo2, so the comparison is
        // expected to ignore case.
        Assert.AreEqual(2701, Login().Go_ValidateLogin("rui", "segredo2"));
        Assert.AreEqual(0, Login().Go_ValidateLogin("rui", "outra"));
        Assert.AreEqual(0, Login().Go_ValidateLogin("rui", null), "a check that fails lets no one in");
    }

    [Test]
    public void ValidateLoginAD_AcceptsTheDirectorysPassword_AndRefusesAnother()
    {
        Assert.AreEqual(2702, Login().Go_ValidateLoginAD("ana", "Segredo1", "ESCRITORIO"));
        Assert.AreEqual(0, Login().Go_ValidateLoginAD("ana", "errada", "ESCRITORIO"));
    }

    [Test]
    public void GoLogin_ShowsTheForm_ReturnsTheUser_AndRemembersTheLogin()
    {
        var timer = new Timer { Interval = 200 };
        // Go_Login shows the form modally on this thread, so the timer ticks inside that dialog's
        // message loop, waits until the form is visible, then fills it in and presses OK once.
        timer.Tick += (s, e) =>
        {
            var form = Application.OpenForms.OfType<frmLogin>().FirstOrDefault();
            if (form == null || !form.Visible) return;
            timer.Stop();
            form.txtUserName.Text = "rui";
            form.txtPassword.Text = "Segredo2";
            form.cmdOK.PerformClick();
        };
        timer.Start();
        Assert.AreEqual(2701, Login().Go_Login());
        // Expects the successful login to be stored as the generic Login setting.
        Assert.AreEqual("rui", modJPM.Get_MileVexProperty("Login", false));
    }
}
