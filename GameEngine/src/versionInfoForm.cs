using System.Configuration;
using System.Drawing;
using System.Windows.Forms;

namespace GameEngine
{
    /// <summary>
    /// Shows what the new version brings; Download (button1) returns OK, Cancel (button2) Cancel.
    /// </summary>
    public class versionInfoForm : Form
    {
        /// <summary>
        /// Where version.ini, version_info.txt and the installer are fetched: the "UpdateServer"
        /// entry of appSettings in GameEngine.exe.config, or the maker's address.
        /// </summary>
        public static string updateServer = ConfigurationManager.AppSettings["UpdateServer"] ?? "https://updates.example/soft/";

        public TextBox textBox1;
        public Button button1, button2;

        public versionInfoForm()
        {
            textBox1 = new TextBox { Bounds = new Rectangle(10, 10, 460, 260), Multiline = true, ReadOnly = true, ScrollBars = ScrollBars.Vertical };
            button1 = new Button { Bounds = new Rectangle(280, 280, 90, 28), DialogResult = DialogResult.OK };
            button2 = new Button { Bounds = new Rectangle(380, 280, 90, 28), DialogResult = DialogResult.Cancel };
            Controls.AddRange(new Control[] { textBox1, button1, button2 });

            ActiveControl = button1;
            CancelButton = button2;
            ClientSize = new Size(480, 318);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = MinimizeBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterScreen;
        }
    }
}
