using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace GameEngine
{
    /// <summary>
    /// A game's axis presets: choosing one in comboBox1 loads it into the main window's grid,
    /// button1 saves the grid as a new preset. mainForm keeps one instance and refills comboBox1
    /// when the game changes, so closing only hides it.
    /// </summary>
    public class presetsForm : Form
    {
        public Label label1;
        public ComboBox comboBox1;
        public Button button1;

        public presetsForm(string game)
        {
            InitializeComponent();
            foreach (string s in getAxisPresets(game))
                comboBox1.Items.Add(s);
        }

        private void InitializeComponent()
        {
            label1 = new Label { Bounds = new Rectangle(10, 15, 260, 20) };
            comboBox1 = new ComboBox { Bounds = new Rectangle(10, 40, 260, 21), DropDownStyle = ComboBoxStyle.DropDownList };
            button1 = new Button { Bounds = new Rectangle(10, 75, 260, 28) };
            comboBox1.SelectedIndexChanged += comboBox1_SelectedIndexChanged;
            button1.Click += button1_Click;
            Controls.AddRange(new Control[] { label1, comboBox1, button1 });

            ClientSize = new Size(280, 115);
            FormBorderStyle = FormBorderStyle.FixedToolWindow;
            StartPosition = FormStartPosition.CenterScreen;
            FormClosing += (s, e) =>
            {
                if (e.CloseReason == CloseReason.UserClosing)
                {
                    e.Cancel = true;
                    Hide();
                }
            };
        }

        /// <summary>
        /// A game's presets are the files directly in its folder of SetUp\AxisAssignmentsPresets
        /// (the model presets lie in the A and B folders below it).
        /// </summary>
        public static string presetsPath(string game)
        {
            return Path.GetDirectoryName(Application.ExecutablePath) + @"\SetUp\AxisAssignmentsPresets\" + game + @"\";
        }

        public static List<string> getAxisPresets(string game)
        {
            List<string> presets = new List<string>();
            if (Directory.Exists(presetsPath(game)))
                foreach (string file in Directory.GetFiles(presetsPath(game)))
                    presets.Add(Path.GetFileName(file));
            presets.Sort();
            return presets;
        }

        private void comboBox1_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (comboBox1.SelectedIndex >= 0)
                Settings.mainForm.loadAxisPreset(comboBox1.Text);
        }

        private void button1_Click(object sender, EventArgs e)
        {
            createPresetsForm createPresetsForm = new createPresetsForm();
            Settings.language.LoadLanguageToCreatePresetsForm(createPresetsForm);
            if (createPresetsForm.ShowDialog() == DialogResult.OK)
                Settings.mainForm.saveAxisPreset(createPresetsForm.presetNameText.Text.Trim());
        }
    }
}
