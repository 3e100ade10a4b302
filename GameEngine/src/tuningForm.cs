/*
 * Shows live telemetry and lets an administrator record and store per-game axis limits. A
 * background thread started on Load has refreshValues run on the UI thread every 100 ms, reading
 * the shared GameTelemetry object and the main window's serial interfaces. Choosing a game reloads
 * its limits, capture fills the boxes from running extremes, and saving writes the boxes into
 * Settings.gameSettings through property names built from channels.
 */
using System;
using System.Drawing;
using System.Linq;
using System.Text;
using System.Threading;
using System.Windows.Forms;

namespace GameEngine
{
    /// <summary>
    /// Tuning centre: the nine telemetry values and wind as the game sends them, the raw packet,
    /// each interface's last frame, and the game's limits (Settings.gameSettings; "-" stands for
    /// "Default"). CaptureButton starts or stops recording the largest and smallest values seen
    /// into the max/min boxes, SaveButton stores the boxes for the game. A background loop
    /// refreshes the values until terminated is set.
    /// </summary>
    public class tuningForm : Form
    {
        public ComboBox gameCombo;
        public bool terminated = false;
        public Button SaveButton, CaptureButton;
        public GroupBox groupBox1, groupBox2, groupBox3, groupBox4;
        public Label label1, label2, label3, label4, label5, label6, label7, label8, label9, label10, label11, label12, label13, label14, label15, label16,
            label17, label18, label19, label20, label21, label22, label23, label45, label46, label47, label48, label49, label50, label51, label52, label53;
        public TextBox rollMaxText, rollMinText, pitchMaxText, pitchMinText, yawMaxText, yawMinText, surgeMaxText, surgeMinText, swayMaxText, swayMinText,
            heaveMaxText, heaveMinText, extra1MaxText, extra1MinText, extra2MaxText, extra2MinText, extra3MaxText, extra3MinText;

        /// <summary>
        /// Channel order of the arrays below; the names are those of GameSettingsData's min/max
        /// properties.
        /// </summary>
        static readonly string[] channels = { "Roll", "Pitch", "Yaw", "Surge", "Sway", "Heave", "Extra1", "Extra2", "Extra3" };

        GameTelemetry gameTelemetry;
        Func<double>[] telemetry;
        /// <summary>
        /// Ten labels: the nine channels in channels order, then wind at index 9, matching the ten
        /// getters in telemetry.
        /// </summary>
        Label[] values = new Label[10];
        /// <summary>
        /// Only frames is created here, one box per serial interface 0 to 8; maxTexts and minTexts
        /// are created in InitializeComponent.
        /// </summary>
        TextBox[] maxTexts, minTexts, frames = new TextBox[9];
        TextBox rawText, hexText;
        bool capturing = false;
        double[] maxSeen = new double[9], minSeen = new double[9];

        public tuningForm(GameTelemetry gameTelemetry, bool admin)
        {
            this.gameTelemetry = gameTelemetry;
            telemetry = new Func<double>[] { () => gameTelemetry.Roll, () => gameTelemetry.Pitch, () => gameTelemetry.Yaw, () => gameTelemetry.Surge, () => gameTelemetry.Sway,
                () => gameTelemetry.Heave, () => gameTelemetry.Extra1, () => gameTelemetry.Extra2, () => gameTelemetry.Extra3, () => gameTelemetry.Wind };
            InitializeComponent();

            foreach (object item in Settings.mainForm.gameCombo.Items)
                if (item.ToString() != "Default")
                    gameCombo.Items.Add(item);
            // The main window's game; its "Default" is no item here and leaves "-".
            gameCombo.Text = "-";
            gameCombo.Text = Settings.mainForm.gameCombo.Text;
            showLimits();

            SaveButton.Visible = groupBox3.Visible = groupBox4.Visible = admin;
            foreach (TextBox text in maxTexts.Concat(minTexts))
                text.Enabled = admin;
            // The admin height shows the raw-data and interface group boxes that start at y 350;
            // 390 stops just below the limits group.
            Height = admin ? 639 : 390;
        }

        private void InitializeComponent()
        {
            label12 = new Label { Bounds = new Rectangle(10, 13, 120, 20) };
            // Editable: mainForm sets the running game's name (without ✱), which a list refuses.
            gameCombo = new ComboBox { Bounds = new Rectangle(135, 10, 220, 21) };
            gameCombo.TextChanged += (s, e) => showLimits();
            Controls.AddRange(new Control[] { label12, gameCombo });

            groupBox2 = new GroupBox { Bounds = new Rectangle(10, 40, 280, 300) };
            Label[] captions = { label9 = new Label(), label8 = new Label(), label6 = new Label(), label4 = new Label(), label5 = new Label(), label7 = new Label(),
                label3 = new Label(), label2 = new Label(), label1 = new Label(), label22 = new Label() };
            for (int i = 0; i < captions.Length; i++)
            {
                captions[i].Bounds = new Rectangle(10, 22 + i * 27, 120, 20);
                values[i] = new Label { Bounds = new Rectangle(135, 22 + i * 27, 135, 20), Text = "0" };
                groupBox2.Controls.AddRange(new Control[] { captions[i], values[i] });
            }

            groupBox1 = new GroupBox { Bounds = new Rectangle(300, 40, 570, 300) };
            label10 = new Label { Bounds = new Rectangle(140, 18, 100, 20) };
            label11 = new Label { Bounds = new Rectangle(250, 18, 100, 20) };
            CaptureButton = new Button { Bounds = new Rectangle(370, 38, 185, 30) };
            SaveButton = new Button { Bounds = new Rectangle(370, 76, 185, 30) };
            CaptureButton.Click += CaptureButton_Click;
            SaveButton.Click += SaveButton_Click;
            groupBox1.Controls.AddRange(new Control[] { label10, label11, CaptureButton, SaveButton });
            Label[] limitCaptions = { label45 = new Label(), label46 = new Label(), label50 = new Label(), label48 = new Label(), label49 = new Label(), label47 = new Label(),
                label53 = new Label(), label52 = new Label(), label51 = new Label() };
            maxTexts = new TextBox[] { rollMaxText = new TextBox(), pitchMaxText = new TextBox(), yawMaxText = new TextBox(), surgeMaxText = new TextBox(), swayMaxText = new TextBox(),
                heaveMaxText = new TextBox(), extra1MaxText = new TextBox(), extra2MaxText = new TextBox(), extra3MaxText = new TextBox() };
            minTexts = new TextBox[] { rollMinText = new TextBox(), pitchMinText = new TextBox(), yawMinText = new TextBox(), surgeMinText = new TextBox(), swayMinText = new TextBox(),
                heaveMinText = new TextBox(), extra1MinText = new TextBox(), extra2MinText = new TextBox(), extra3MinText = new TextBox() };
            for (int i = 0; i < channels.Length; i++)
            {
                limitCaptions[i].Bounds = new Rectangle(10, 41 + i * 27, 125, 20);
                maxTexts[i].Bounds = new Rectangle(140, 38 + i * 27, 100, 20);
                minTexts[i].Bounds = new Rectangle(250, 38 + i * 27, 100, 20);
                groupBox1.Controls.AddRange(new Control[] { limitCaptions[i], maxTexts[i], minTexts[i] });
            }

            groupBox3 = new GroupBox { Bounds = new Rectangle(10, 350, 420, 240) };
            rawText = new TextBox { Bounds = new Rectangle(10, 20, 400, 95), Multiline = true, ReadOnly = true };
            label21 = new Label { Bounds = new Rectangle(10, 120, 120, 20) };
            hexText = new TextBox { Bounds = new Rectangle(10, 142, 400, 88), Multiline = true, ReadOnly = true, ScrollBars = ScrollBars.Vertical };
            groupBox3.Controls.AddRange(new Control[] { rawText, label21, hexText });

            groupBox4 = new GroupBox { Bounds = new Rectangle(440, 350, 430, 240) };
            Label[] interfaces = { label23 = new Label(), label13 = new Label(), label16 = new Label(), label18 = new Label(), label20 = new Label(),
                label14 = new Label(), label15 = new Label(), label17 = new Label(), label19 = new Label() };
            for (int i = 0; i < interfaces.Length; i++)
            {
                interfaces[i].Bounds = new Rectangle(10, 22 + i * 24, 105, 20);
                frames[i] = new TextBox { Bounds = new Rectangle(120, 19 + i * 24, 300, 20), ReadOnly = true };
                groupBox4.Controls.AddRange(new Control[] { interfaces[i], frames[i] });
            }

            Controls.AddRange(new Control[] { groupBox2, groupBox1, groupBox3, groupBox4 });
            ClientSize = new Size(880, 600);
            FormBorderStyle = FormBorderStyle.FixedSingle;
            MaximizeBox = false;
            StartPosition = FormStartPosition.CenterScreen;
            Load += (s, e) => new Thread(refreshLoop) { IsBackground = true }.Start();
            FormClosed += (s, e) => terminated = true;
        }

        /// <summary>
        /// Rounds the window's corners to its current size.
        /// </summary>
        public void makeArround()
        {
            Region = new Region(mainForm.RoundedRect(new Rectangle(0, 0, Width, Height), 10));
        }

        string gameName()
        {
            // Maps the box text back to a settings key: "-" becomes "Default", and the ✱ marker is
            // stripped, so "Rally✱" and "Rally" share one entry.
            return gameCombo.Text == "-" ? "Default" : gameCombo.Text.Replace("✱", "");
        }

        /// <summary>
        /// Shows the chosen game's saved limits (0 where it has none) and ends a capture.
        /// </summary>
        void showLimits()
        {
            // Switching games stops a capture so extremes seen in one game are not written into
            // another game's boxes.
            capturing = false;
            CaptureButton.BackColor = SystemColors.Control;
            GameSettingsData gsd = Settings.gameSettings.Find(x => x.gameName == gameName());
            for (int i = 0; i < channels.Length; i++)
            {
                // Reads properties such as maxRoll by name; each channels entry must match a
                // double property of GameSettingsData, because the value is unboxed to double.
                maxTexts[i].Text = (gsd == null ? 0 : (double)typeof(GameSettingsData).GetProperty("max" + channels[i]).GetValue(gsd)).ToString();
                minTexts[i].Text = (gsd == null ? 0 : (double)typeof(GameSettingsData).GetProperty("min" + channels[i]).GetValue(gsd)).ToString();
            }
        }

        void refreshLoop()
        {
            while (!terminated)
            {
                Thread.Sleep(100);
                try
                {
                    // Controls may only be touched on the UI thread, hence Invoke. Any exception,
                    // including one from Invoke while the form is closing before terminated is
                    // seen, is swallowed and the loop continues.
                    Invoke((MethodInvoker)refreshValues);
                }
                catch
                {
                }
            }
        }

        void refreshValues()
        {
            for (int i = 0; i < values.Length; i++)
                values[i].Text = telemetry[i]().ToString("0.000");

            string raw = gameTelemetry.sRawData ?? "";
            // Characters below space are shown as dots, so "A\tB" appears as "A.B".
            rawText.Text = new string(raw.Select(c => c < ' ' ? '.' : c).ToArray());
            // Shows the bytes in the system default encoding as hex pairs: BitConverter gives
            // "41-09-42", which is shown as "41 09 42".
            hexText.Text = BitConverter.ToString(Encoding.Default.GetBytes(raw)).Replace("-", " ");

            mainForm m = Settings.mainForm;
            SerialInterface[] serialInterfaces = { m.serialInterface0, m.serialInterface1, m.serialInterface2, m.serialInterface3, m.serialInterface4,
                m.serialInterface5, m.serialInterface6, m.serialInterface7, m.serialInterface8 };
            // Box i shows the last frame of serialInterface i; an interface that is null leaves
            // its box empty.
            for (int i = 0; i < frames.Length; i++)
                frames[i].Text = serialInterfaces[i] != null ? serialInterfaces[i].sData : "";

            if (capturing)
                for (int i = 0; i < channels.Length; i++)
                {
                    // Example: a capture started at Roll 2.0 that later reads -1.5 and 3.2 ends
                    // with min -1.5 and max 3.2. Each tick overwrites the boxes, so manual edits
                    // are lost while capturing.
                    maxSeen[i] = Math.Max(maxSeen[i], telemetry[i]());
                    minSeen[i] = Math.Min(minSeen[i], telemetry[i]());
                    maxTexts[i].Text = maxSeen[i].ToString();
                    minTexts[i].Text = minSeen[i].ToString();
                }
        }

        private void CaptureButton_Click(object sender, EventArgs e)
        {
            capturing = !capturing;
            CaptureButton.BackColor = capturing ? Color.OrangeRed : SystemColors.Control;
            // Both starting and stopping reset the extremes to the current values; after stopping,
            // the boxes keep what they last showed.
            for (int i = 0; i < channels.Length; i++)
                maxSeen[i] = minSeen[i] = telemetry[i]();
        }

        private void SaveButton_Click(object sender, EventArgs e)
        {
            GameSettingsData gsd = Settings.gameSettings.Find(x => x.gameName == gameName());
            // A game without settings gets a new entry, so saving while "-" is chosen creates or
            // updates "Default".
            if (gsd == null)
                Settings.gameSettings.Add(gsd = new GameSettingsData(gameName()));
            double v;
            for (int i = 0; i < channels.Length; i++)
            {
                // Text that does not parse as a number in the current culture leaves that stored
                // limit unchanged.
                if (double.TryParse(maxTexts[i].Text, out v))
                    typeof(GameSettingsData).GetProperty("max" + channels[i]).SetValue(gsd, v);
                if (double.TryParse(minTexts[i].Text, out v))
                    typeof(GameSettingsData).GetProperty("min" + channels[i]).SetValue(gsd, v);
            }
            Settings.Save();
            mainForm.MessageBoxShow(Settings.language.dataSaved);
        }
    }
}
