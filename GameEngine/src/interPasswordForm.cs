/*
 * Builds the password prompt in code: a label, a masked text box and a single OK button.
 */
using System.Drawing;
using System.Windows.Forms;

namespace GameEngine
{
    /// <summary>
    /// Asks the admin password; mainForm compares passwordText when ShowDialog returns OK.
    /// </summary>
    public class interPasswordForm : Form
    {
        public Label label45;
        public TextBox passwordText;
        public Button button1;

        public interPasswordForm()
        {
            label45 = new Label { Bounds = new Rectangle(10, 12, 240, 20) };
            // The typed characters are shown as the system password character.
            passwordText = new TextBox { Bounds = new Rectangle(10, 35, 240, 20), UseSystemPasswordChar = true };
            button1 = new Button { Bounds = new Rectangle(160, 68, 90, 28), DialogResult = DialogResult.OK };
            Controls.AddRange(new Control[] { label45, passwordText, button1 });

            // There is no Cancel button, so Escape does not close the prompt. Closing it with the
            // window's close box returns Cancel.
            AcceptButton = button1;
            ClientSize = new Size(260, 106);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = MinimizeBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterScreen;
        }
    }
}
