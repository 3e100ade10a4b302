using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Runtime.Serialization.Formatters.Binary;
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

    public partial class mainForm
    {
        /// <summary>
        /// Loads a preset of the chosen game into the grid (the format readGameAxisFromModel
        /// reads) and shows its name in axisPresetCombo; Save then keeps both.
        /// </summary>
        public void loadAxisPreset(string name)
        {
            string file = presetsForm.presetsPath(gameCombo.Text.Replace("✱", "")) + name;
            if (!File.Exists(file))
                return;
            readGameAxisFromModel(file);
            userChangeAxis = false;
            axisPresetCombo.Text = name;
            userChangeAxis = true;
            MessageBoxShow(name + " " + Settings.language.axisAssigmentPresetLoaded);
        }

        /// <summary>
        /// Saves the grid of the chosen game and axis as a preset: the 48 rows, then the game data.
        /// </summary>
        public void saveAxisPreset(string name)
        {
            string game = gameCombo.Text.Replace("✱", "");
            int axis = axisAButton.active ? 0 : 1;
            AxisGameData gameData = Settings.gameDatas.Find(x => x.gameName == game && x.AxisIndex == axis);
            AxisGameData data = new AxisGameData(game, (byte)axis, gameData.gamePort, gameData.windProc, gameData.axisMode);
            List<AxisDofData> rows = new List<AxisDofData>();
            for (int i = 0; i < 48; i++)
                rows.Add(new AxisDofData(game, (byte)axis));
            saveGameAxis(game, axis, false, rows.ToArray(), data);

            Directory.CreateDirectory(presetsForm.presetsPath(game));
            using (Stream stream = File.Open(presetsForm.presetsPath(game) + name, FileMode.Create))
            {
                BinaryFormatter formatter = new BinaryFormatter();
                formatter.Serialize(stream, rows);
                formatter.Serialize(stream, data);
            }
            setAxisPresets();
            MessageBoxShow(name + " " + Settings.language.presetCreated);
        }

        private void axisPresetCombo_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Index 0 is "not loaded"; setAxisPresets clears userChangeAxis when it shows the
            // game's saved preset.
            if (userChangeAxis && axisPresetCombo.SelectedIndex > 0)
                loadAxisPreset(axisPresetCombo.Text);
        }
    }
}
