using System;
using System.Drawing;
using System.Net;
using System.Windows.Forms;

namespace GameEngine
{
    /// <summary>
    /// Asks a redirect target. OK closes it only for an IPv4 address and a port 1-65535, the
    /// values GameTelemetry can send to.
    /// </summary>
    public class ipForm : Form
    {
        public Label label1, label2;
        public TextBox ipBox, portBox;
        public Button button1, button2;

        public ipForm()
        {
            label1 = new Label { Bounds = new Rectangle(10, 15, 80, 20) };
            ipBox = new TextBox { Bounds = new Rectangle(95, 12, 140, 20), Text = "127.0.0.1" };
            label2 = new Label { Bounds = new Rectangle(10, 45, 80, 20) };
            portBox = new TextBox { Bounds = new Rectangle(95, 42, 70, 20) };
            button1 = new Button { Bounds = new Rectangle(45, 80, 90, 28) };
            button2 = new Button { Bounds = new Rectangle(145, 80, 90, 28), DialogResult = DialogResult.Cancel };
            button1.Click += button1_Click;
            Controls.AddRange(new Control[] { label1, ipBox, label2, portBox, button1, button2 });

            AcceptButton = button1;
            CancelButton = button2;
            ClientSize = new Size(245, 118);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = MinimizeBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
        }

        private void button1_Click(object sender, EventArgs e)
        {
            IPAddress ip;
            int port;
            if (IPAddress.TryParse(ipBox.Text.Trim(), out ip) && ip.AddressFamily == System.Net.Sockets.AddressFamily.InterNetwork
                && int.TryParse(portBox.Text.Trim(), out port) && port > 0 && port < 65536)
                DialogResult = DialogResult.OK;
        }
    }
}
