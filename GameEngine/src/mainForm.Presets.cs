using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.Serialization.Formatters.Binary;
using System.Windows.Forms;

namespace GameEngine
{
    public partial class mainForm : Form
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
            // Unlit, Save records no model preset (axisMode -1) to load over this one at the next start.
            minPresetButton.SetActive(false);
            standartPresetButton.SetActive(false);
            maxPresetButton.SetActive(false);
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
