using System;
using System.Drawing;
using System.Windows.Forms;

namespace GameEngine
{
    /// <summary>
    /// The form Program.Main runs. It shows a small "loading" box, opens mainForm and then hides
    /// itself; it keeps the message loop alive until menuItemExit_Click closes it.
    /// </summary>
    public class loadingForm : Form
    {
        public static loadingForm form = null;

        public mainForm mainForm = null;

        public loadingForm()
        {
            form = this;
            FormBorderStyle = FormBorderStyle.None;
            StartPosition = FormStartPosition.CenterScreen;
            ShowInTaskbar = false;
            Size = new Size(300, 80);
            BackColor = Color.FromArgb(47, 52, 70);
            Controls.Add(new Label { Text = "Loading...", ForeColor = Color.White, Dock = DockStyle.Fill, TextAlign = ContentAlignment.MiddleCenter });
            Shown += loadingForm_Shown;
        }

        private void loadingForm_Shown(object sender, EventArgs e)
        {
            Refresh();
            mainForm = new mainForm();
            mainForm.Show();
            Visible = false;
        }
    }
}
