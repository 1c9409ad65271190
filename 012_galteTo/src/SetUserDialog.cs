/*
 * Collects a user name and password in a fixed-size dialog. OK and Cancel carry DialogResult
 * values, so ShowDialog returns the chosen one and the caller reads UserName and Passwd
 * afterwards. Both properties read the text boxes directly rather than stored copies.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace galteTo
{
    /// <summary>
    /// Asks for the user name and password of the session; an empty user name connects anonymously.
    /// </summary>
    public class SetUserDialog : Form
    {
        private TextBox m_userName;
        private TextBox m_passwd;

        public SetUserDialog()
        {
            Text = "User";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            ShowInTaskbar = false;
            ClientSize = new Size(300, 110);

            m_userName = new TextBox { Location = new Point(100, 12), Size = new Size(188, 20) };
            // UseSystemPasswordChar only masks what is displayed, and Passwd still returns the
            // plain typed text.
            m_passwd = new TextBox { Location = new Point(100, 42), Size = new Size(188, 20), UseSystemPasswordChar = true };
            Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Location = new Point(132, 76), Size = new Size(75, 24) };
            Button cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new Point(213, 76), Size = new Size(75, 24) };

            Controls.Add(new Label { Text = "User name:", Location = new Point(12, 15), AutoSize = true });
            Controls.Add(new Label { Text = "Password:", Location = new Point(12, 45), AutoSize = true });
            Controls.AddRange(new Control[] { m_userName, m_passwd, ok, cancel });

            // Enter and Esc trigger these buttons and close the dialog with their DialogResult.
            AcceptButton = ok;
            CancelButton = cancel;
        }

        public string UserName
        {
            get { return m_userName.Text; }
        }

        /// <summary>
        /// Returns exactly what was typed, untrimmed, and an empty string if nothing was entered.
        /// </summary>
        public string Passwd
        {
            get { return m_passwd.Text; }
        }
    }
}
