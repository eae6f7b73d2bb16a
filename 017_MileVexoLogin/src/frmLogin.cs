/*
 * Shows a fixed-size dialog for user, domain and password and, on OK, hands them to clsLoginBLL,
 * writing the resulting user id into the shared _cLoginVO for the caller to read after the dialog
 * closes. The caller must set _cLoginVO and _cLoginBLL before showing the form, since the Load
 * handler and both buttons write through them. Success, wrong password and cancel are told apart
 * only by that id, not by DialogResult.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace MileVex.o.Login
{
    /// <summary>
    /// The login window of Go_Login: user, domain (only for directory logins) and password. OK
    /// checks them (against the directory when a domain is given, else the user table) and leaves
    /// the user id in _cLoginVO, 0 for a wrong password; Cancel leaves -1. A good login becomes the
    /// next default login.
    /// </summary>
    public class frmLogin : Form
    {
        public clsLoginVO _cLoginVO;
        public clsLoginBLL _cLoginBLL;

        public TextBox txtUserName = new TextBox();
        public TextBox txtDominio = new TextBox();
        public TextBox txtPassword = new TextBox { UseSystemPasswordChar = true };
        public Button cmdOK = new Button { Text = "OK" };
        public Button cmdCancel = new Button { Text = "Cancelar" };

        public frmLogin()
        {
            Text = "Segurança";
            ClientSize = new Size(300, 150);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterScreen;
            MaximizeBox = false;
            MinimizeBox = false;
            AcceptButton = cmdOK;
            CancelButton = cmdCancel;
            string[] labels = { "Utilizador :", "Domínio :", "Palavra-passe :" };
            TextBox[] boxes = { txtUserName, txtDominio, txtPassword };
            for (int i = 0; i < 3; i++)
            {
                Controls.Add(new Label { Text = labels[i], Location = new Point(12, 15 + i * 30), AutoSize = true });
                // Row i sits 30 pixels below the row before it, so the password box (i = 2) lands
                // at y = 72 and its label three pixels lower, at 75.
                boxes[i].SetBounds(110, 12 + i * 30, 175, 21);
                Controls.Add(boxes[i]);
            }
            cmdOK.SetBounds(110, 110, 80, 26);
            cmdCancel.SetBounds(205, 110, 80, 26);
            Controls.Add(cmdOK);
            Controls.Add(cmdCancel);
            cmdOK.Click += cmdOK_Click;
            cmdCancel.Click += cmdCancel_Click;
            // Starting at -1 means that closing with the window's own close box, which clicks
            // neither button, still reads as cancelled.
            Load += (sender, e) => _cLoginVO.Id_Utilizador = -1;
        }

        private void cmdOK_Click(object sender, EventArgs e)
        {
            // A disabled or blank domain, including one of only spaces, falls back to the user
            // table.
            if (txtDominio.Enabled && txtDominio.Text.Trim() != "")
                _cLoginVO.Id_Utilizador = _cLoginBLL.Go_ValidateLoginAD(txtUserName.Text.Trim(), txtPassword.Text, txtDominio.Text.Trim());
            else
                _cLoginVO.Id_Utilizador = _cLoginBLL.Go_ValidateLogin(txtUserName.Text.Trim(), txtPassword.Text);
            if (_cLoginVO.Id_Utilizador > 0)
                _cLoginBLL.Set_DefaultLogin(txtUserName.Text.Trim());
            else
                MessageBox.Show("Utilizador ou palavra-passe inválidos!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            // The dialog closes with OK even after a refused login, so the caller must check the
            // id, which is 0 here.
            DialogResult = DialogResult.OK;
        }

        private void cmdCancel_Click(object sender, EventArgs e)
        {
            _cLoginVO.Id_Utilizador = -1;
            DialogResult = DialogResult.Cancel;
        }
    }
}
