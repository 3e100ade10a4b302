/*
 * A borderless, always-on-top progress window centred on screen, holding one bar and no other
 * controls.
 */
using System.Drawing;
using System.Windows.Forms;

namespace GameEngine
{
    /// <summary>
    /// Shown while the installer downloads; mainForm moves progressBar1 from 0 to 1000.
    /// </summary>
    public class waitingForm : Form
    {
        public ProgressBar progressBar1;

        public waitingForm()
        {
            // Maximum 1000 gives tenth-of-a-percent steps; e.g. Value 250 fills a quarter of the
            // bar.
            progressBar1 = new ProgressBar { Bounds = new Rectangle(10, 10, 300, 24), Maximum = 1000 };
            Controls.Add(progressBar1);
            ClientSize = new Size(320, 44);
            FormBorderStyle = FormBorderStyle.None;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterScreen;
            TopMost = true;
        }
    }
}
