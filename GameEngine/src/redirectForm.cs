/*
 * Edits the IP and port redirect targets of one game, which live inside a list shared by all games
 * in Settings. The list box shows only the entries whose gameName matches, and removal maps its
 * index back through that same filter. Additions and removals take effect in memory at once,
 * before anything is saved.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace GameEngine
{
    /// <summary>
    /// A game's redirect targets: the user's (Settings.userRedirectDatas, main window's redirect
    /// button, with the game's UDP port in gamePort) or the expert ones (Settings.redirectDatas).
    /// button1 adds a target through ipForm, button2 removes the selected one; both change the
    /// list in Settings at once, OK (button3) saves the settings.
    /// </summary>
    public class redirectForm : Form
    {
        public Label label1;
        public TextBox gamePort;
        public ListBox listBox1;
        public Button button1, button2, button3;

        /// <summary>
        /// Captions of the list lines, set by Language.LoadLanguageToRedirectForm.
        /// </summary>
        public string ipText = "IP", portText = "Port";

        string game;
        /// <summary>
        /// Holds the Settings list object itself, not a copy, so Add and Remove below change the
        /// settings in memory even if the window is then closed without OK.
        /// </summary>
        List<RedirectData> redirects;

        public redirectForm(string game, bool userRedirects)
        {
            this.game = game;
            redirects = userRedirects ? Settings.userRedirectDatas : Settings.redirectDatas;
            InitializeComponent();
            label1.Visible = gamePort.Visible = userRedirects;
        }

        private void InitializeComponent()
        {
            label1 = new Label { Bounds = new Rectangle(10, 15, 120, 20) };
            gamePort = new TextBox { Bounds = new Rectangle(135, 12, 70, 20) };
            listBox1 = new ListBox { Bounds = new Rectangle(10, 42, 300, 134) };
            button1 = new Button { Bounds = new Rectangle(10, 184, 35, 28), Text = "+" };
            button2 = new Button { Bounds = new Rectangle(50, 184, 35, 28), Text = "-" };
            button3 = new Button { Bounds = new Rectangle(220, 184, 90, 28) };
            button1.Click += button1_Click;
            button2.Click += button2_Click;
            button3.Click += button3_Click;
            Load += (s, e) =>
            {
                label1.Text = portText;
                fillList();
            };
            Controls.AddRange(new Control[] { label1, gamePort, listBox1, button1, button2, button3 });

            AcceptButton = button3;
            ClientSize = new Size(320, 222);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = MinimizeBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
        }

        /// <summary>
        /// Returns a filtered list in the shared list's order; fillList and button2_Click both rely
        /// on it giving the same order.
        /// </summary>
        List<RedirectData> gameRedirects()
        {
            return redirects.Where(x => x.gameName == game).ToList();
        }

        void fillList()
        {
            listBox1.Items.Clear();
            foreach (RedirectData r in gameRedirects())
                listBox1.Items.Add(ipText + " " + r.Ip + "    " + portText + " " + r.Port);
        }

        private void button1_Click(object sender, EventArgs e)
        {
            ipForm ipForm = new ipForm();
            Settings.language.LoadLanguageToIpForm(ipForm);
            if (ipForm.ShowDialog() == DialogResult.OK)
            {
                redirects.Add(new RedirectData(ipForm.ipBox.Text.Trim(), Convert.ToInt32(ipForm.portBox.Text.Trim()), game));
                fillList();
            }
        }

        private void button2_Click(object sender, EventArgs e)
        {
            if (listBox1.SelectedIndex >= 0)
            {
                // SelectedIndex counts only this game's lines, so it indexes the filtered list:
                // with entries A (this game), B (other game), C (this game), selecting the second
                // line removes C.
                redirects.Remove(gameRedirects()[listBox1.SelectedIndex]);
                fillList();
            }
        }

        private void button3_Click(object sender, EventArgs e)
        {
            Settings.Save();
            DialogResult = DialogResult.OK;
        }
    }
}
