/*
 * Event handlers of the main window's axis grid and the controls around it. Much of the grid state
 * lives in the controls themselves: a filter button's text holds eight filter values, a direction
 * panel's back color is its checked flag, and the on/off button's main color is the run state. The
 * preset buttons read a saved preset for the current game, side and platform model, and fill the
 * grid through selectGameAxis. They then store the choice as axisMode, which
 * Settings.LoadDataFromSelectedModel reads, and save through saveGameAxis.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace GameEngine
{
    partial class mainForm
    {
        /// <summary>
        /// Puts every serial option combo back to "-" and empties interfaceText.
        /// </summary>
        private void resetPresetButton_Click(object sender, EventArgs e)
        {
            comCombo.Text = bitsCombo.Text = dataCombo.Text = stopCombo.Text = interfaceMsCombo.Text = "-";

            interfaceText.Text = "";
        }

        /// <summary>
        /// The other eight interface buttons go back to Gainsboro and this one takes selectedColor,
        /// so only this one of the nine is highlighted. selectInterface then gets this interface's
        /// index with null data.
        /// </summary>
        private void interface7Button_Click(object sender, EventArgs e)
        {
            interface0Button.BackColor = interface8Button.BackColor = interface6Button.BackColor = interface1Button.BackColor = interface2Button.BackColor = interface3Button.BackColor
                = interface4Button.BackColor = interface5Button.BackColor = System.Drawing.Color.Gainsboro;
            interface7Button.BackColor = selectedColor;
            // Clears the preset choice, so the list no longer names a preset for the newly chosen
            // interface.
            presetsCombo.SelectedIndex = -1;

            // An index with null data selects an interface. presetsCombo_SelectedIndexChanged uses
            // the other form: -1 together with loaded data.
            selectInterface((int)Inters.eighth, null);
        }

        /// <summary>
        /// Same as interface7Button_Click, for Inters.ninth.
        /// </summary>
        private void interface8Button_Click(object sender, EventArgs e)
        {
            interface0Button.BackColor = interface7Button.BackColor = interface6Button.BackColor = interface1Button.BackColor = interface2Button.BackColor = interface3Button.BackColor
                = interface4Button.BackColor = interface5Button.BackColor = System.Drawing.Color.Gainsboro;
            interface8Button.BackColor = selectedColor;
            presetsCombo.SelectedIndex = -1;

            selectInterface((int)Inters.ninth, null);
        }

        /// <summary>
        /// The presets window is created once, for the game shown at that moment (with the "✱"
        /// marker removed), and its language texts are loaded at that time. Later clicks show the
        /// same instance, which keeps that first game name.
        /// </summary>
        private void presetsButton_Click(object sender, EventArgs e)
        {
            if (presetsForm == null)
            {
                presetsForm = new presetsForm(gameCombo.Text.Replace("✱", ""));
                Settings.language.LoadLanguageToPresetsForm(presetsForm);
            }

            presetsForm.Show();
        }

        /// <summary>
        /// Loads the interface preset named by the list's text from SetUp\InterfacePresets. If no
        /// such file exists, nothing happens.
        /// </summary>
        private void presetsCombo_SelectedIndexChanged(object sender, EventArgs e)
        {
            string filename = System.IO.Path.GetDirectoryName(Application.ExecutablePath) + @"\SetUp\InterfacePresets\" + presetsCombo.Text;

            if (System.IO.File.Exists(filename))
            {
                using (System.IO.Stream stream = System.IO.File.Open(filename, System.IO.FileMode.Open))
                {
                    // The file holds one InterfaceSerialData, read with PresetBinder as the
                    // formatter's binder.
                    System.Runtime.Serialization.Formatters.Binary.BinaryFormatter formatter = new System.Runtime.Serialization.Formatters.Binary.BinaryFormatter() { Binder = new PresetBinder() };
                    InterfaceSerialData data = (InterfaceSerialData)formatter.Deserialize(stream);
                    // -1 together with data tells selectInterface to apply the loaded values
                    // instead of choosing an interface by index. The message is shown only after
                    // this succeeds.
                    selectInterface(-1, data);
                    MessageBoxShow(presetsCombo.Text + " " + Settings.language.interfacePresetLoaded);
                }
            }
        }

        /// <summary>
        /// On close, game telemetry is freed and each serial interface object that exists is freed.
        /// An open tuning form is flagged as terminated. Any exception from setting that flag is
        /// swallowed, so closing continues.
        /// </summary>
        private void mainForm_FormClosed(object sender, FormClosedEventArgs e)
        {
            gameTelemetry.Free();
            for (int i = 0; i < 6; i++)
            {
                if (serialInterface0 != null) serialInterface0.Free();
                if (serialInterface1 != null) serialInterface1.Free();
                if (serialInterface2 != null) serialInterface2.Free();
                if (serialInterface3 != null) serialInterface3.Free();
                if (serialInterface4 != null) serialInterface4.Free();
                if (serialInterface5 != null) serialInterface5.Free();
                if (serialInterface6 != null) serialInterface6.Free();
                if (serialInterface7 != null) serialInterface7.Free();
                if (serialInterface8 != null) serialInterface8.Free();
            }

            try
            {
                if (tuningForm != null) tuningForm.terminated = true;
            }
            catch { }
        }

        private void panel2_Paint(object sender, PaintEventArgs e)
        {

        }

        /// <summary>
        /// Only stores the value. Saving waits for the mouse-up handler below, so dragging the
        /// track does not write the settings file at every step.
        /// </summary>
        private void windCoefAlwaysTrack_ValueChanged(object sender, EventArgs e)
        {
            Settings.windCoefAlwaysValue = windCoefAlwaysTrack.Value;
        }

        /// <summary>
        /// Writes the whole settings set once, when the track is released.
        /// </summary>
        private void windCoefAlwaysTrack_SaveOnMouseUp(object sender, MouseEventArgs e)
        {
            Settings.Save();
        }

        /// <summary>
        /// The button's MainColor is the on/off state, and nothing else records it. Red (248, 0,
        /// 60) switches to green and green (100, 194, 67) switches to red, each with matching hover
        /// and pressed colors. A button in any other color ignores the click, so the colors set
        /// here must stay exactly the ones compared.
        /// </summary>
        private void onOffButton_Click(object sender, EventArgs e)
        {
            if (onOffButton.MainColor == System.Drawing.Color.FromArgb(248, 0, 60))
            {
                // From red, each existing interface gets SetGame with an empty game name and false
                // as its second argument. The interface controls are then enabled.
                if (serialInterface0 != null) serialInterface0.SetGame("", false, true, true);
                if (serialInterface1 != null) serialInterface1.SetGame("", false, true, true);
                if (serialInterface2 != null) serialInterface2.SetGame("", false, true, true);
                if (serialInterface3 != null) serialInterface3.SetGame("", false, true, true);
                if (serialInterface4 != null) serialInterface4.SetGame("", false, true, true);
                if (serialInterface5 != null) serialInterface5.SetGame("", false, true, true);
                if (serialInterface6 != null) serialInterface6.SetGame("", false, true, true);
                if (serialInterface7 != null) serialInterface7.SetGame("", false, true, true);
                if (serialInterface8 != null) serialInterface8.SetGame("", false, true, true);

                onOffButton.MainColor = System.Drawing.Color.FromArgb(100, 194, 67);
                onOffButton.HoverColor = System.Drawing.Color.FromArgb(86, 180, 53);
                onOffButton.MouseDownColor = System.Drawing.Color.FromArgb(115, 209, 82);

                enableInterface(true);
            }
            else if (onOffButton.MainColor == System.Drawing.Color.FromArgb(100, 194, 67))
            {
                // From green it is the reverse: second argument true, then the interface controls
                // are disabled.
                if (serialInterface0 != null) serialInterface0.SetGame("", true, true, true);
                if (serialInterface1 != null) serialInterface1.SetGame("", true, true, true);
                if (serialInterface2 != null) serialInterface2.SetGame("", true, true, true);
                if (serialInterface3 != null) serialInterface3.SetGame("", true, true, true);
                if (serialInterface4 != null) serialInterface4.SetGame("", true, true, true);
                if (serialInterface5 != null) serialInterface5.SetGame("", true, true, true);
                if (serialInterface6 != null) serialInterface6.SetGame("", true, true, true);
                if (serialInterface7 != null) serialInterface7.SetGame("", true, true, true);
                if (serialInterface8 != null) serialInterface8.SetGame("", true, true, true);

                onOffButton.MainColor = System.Drawing.Color.FromArgb(248, 0, 60);
                onOffButton.HoverColor = System.Drawing.Color.FromArgb(231, 0, 43);
                onOffButton.MouseDownColor = System.Drawing.Color.FromArgb(255, 9, 69);

                enableInterface(false);
            }
        }

        /// <summary>
        /// Shared click handler of the filter buttons. A set button reads "✱", two spaces, then
        /// smoothing, non-linear, dead zone, anti-roll, to-zero level, smoothing sim, to-zero time
        /// and to-zero interval, separated by single spaces. The double space yields an empty part,
        /// so a set text splits into 10 parts with the values at indexes 2–9. Any other count, such
        /// as a button still showing a plain label, opens the form with all zeros.
        /// </summary>
        private void fltAxis1aDof1Button_Click(object sender, EventArgs e)
        {
            Button btn = (Button)sender;
            string smoothing = "0";
            string smoothingSim = "0";
            string nonlinear = "0";
            string deathzone = "0";
            string antiroll = "0";
            string deathtozero = "0";
            string deathtozeroTime = "0";
            string deathtozeroInterval = "0";
            string[] parts = btn.Text.Split(' ');

            // Example: "✱  20 2 3 0 10 5 200 50" splits into "✱", "", "20", "2", "3", "0", "10",
            // "5", "200", "50". That gives smoothing 20, non-linear 2, dead zone 3, anti-roll 0,
            // level 10, sim 5, time 200 and interval 50.
            if (parts.Length == 10)
            {
                smoothingSim = parts[7];
                smoothing = parts[2];
                nonlinear = parts[3];
                deathzone = parts[4];
                deathtozero = parts[6];
                deathtozeroTime = parts[8];
                deathtozeroInterval = parts[9];
                antiroll = parts[5];
            }

            filterForm form = new filterForm();
            Settings.language.LoadLanguageToFilterForm(form);
            form.smoothingText.Text = smoothing;
            form.nonlinearText.Text = nonlinear;
            form.deathzoneText.Text = deathzone;
            form.deathToZero.Text = deathtozero;
            form.deathToZeroTime.Text = deathtozeroTime;
            form.deathToZeroInterval.Text = deathtozeroInterval;
            form.antirollText.Text = antiroll;
            form.smoothingSimText.Text = smoothingSim;

            // Each track is capped at its maximum (100, or 5000 for to-zero time and interval),
            // while its text box keeps the full number. For example, a time of 7000 shows 7000 in
            // the box and sets the track to 5000.
            form.smoothingTrack.Value = System.Convert.ToInt32(smoothing) > form.smoothingTrack.Maximum ? form.smoothingTrack.Maximum : System.Convert.ToInt32(smoothing);
            form.nonlinearTrack.Value = System.Convert.ToInt32(nonlinear) > form.nonlinearTrack.Maximum ? form.nonlinearTrack.Maximum : System.Convert.ToInt32(nonlinear);
            form.deathzoneTrack.Value = System.Convert.ToInt32(deathzone) > form.deathzoneTrack.Maximum ? form.deathzoneTrack.Maximum : System.Convert.ToInt32(deathzone);
            form.deathToZeroTrack.Value = System.Convert.ToInt32(deathtozero) > form.deathToZeroTrack.Maximum ? form.deathToZeroTrack.Maximum : System.Convert.ToInt32(deathtozero);
            form.deathToZeroTimeTrack.Value = System.Convert.ToInt32(deathtozeroTime) > form.deathToZeroTimeTrack.Maximum ? form.deathToZeroTimeTrack.Maximum : System.Convert.ToInt32(deathtozeroTime);
            form.deathToZeroIntervalTrack.Value = System.Convert.ToInt32(deathtozeroInterval) > form.deathToZeroIntervalTrack.Maximum ? form.deathToZeroIntervalTrack.Maximum : System.Convert.ToInt32(deathtozeroInterval);
            form.antirollTrack.Value = System.Convert.ToInt32(antiroll) > form.antirollTrack.Maximum ? form.antirollTrack.Maximum : System.Convert.ToInt32(antiroll);
            form.smoothingSimTrack.Value = System.Convert.ToInt32(smoothingSim) > form.smoothingSimTrack.Maximum ? form.smoothingSimTrack.Maximum : System.Convert.ToInt32(smoothingSim);

            if (form.ShowDialog() == DialogResult.OK)
            {
                btn.Text = "✱  " + form.smoothingText.Text + " " + System.Convert.ToDouble(form.nonlinearText.Text).ToString() + " " + System.Convert.ToDouble(form.deathzoneText.Text).ToString() +
                    " " + form.antirollText.Text + " " + form.deathToZero.Text + " " + form.smoothingSimText.Text + " " + form.deathToZeroTime.Text + " " + form.deathToZeroInterval.Text;

                // OrangeRed marks a cell with any value other than "0", and black means all eight
                // are "0". The comparison is on text, so "00" counts as set.
                if (form.smoothingSimText.Text != "0" || form.smoothingText.Text != "0" || form.nonlinearText.Text != "0" || form.deathzoneText.Text != "0" || form.deathToZeroInterval.Text != "0" || form.deathToZeroTime.Text != "0" || form.deathToZero.Text != "0" || form.antirollText.Text != "0")
                    btn.ForeColor = System.Drawing.Color.OrangeRed;
                else
                    btn.ForeColor = System.Drawing.Color.Black;
            }
        }

        private void panel1_Paint_1(object sender, PaintEventArgs e)
        {
        }

        /// <summary>
        /// Rebuilds a cell's percent list after its force changes: "-", then 1–100, or 1–300 when
        /// the force is "Wind". The old percent is read before Items.Clear empties the list. It is
        /// restored unless it was "-" or empty, or it is above 100 and the new force is not Wind.
        /// Example: 250 under Wind becomes "-" after switching to another force, while 80 stays 80.
        /// </summary>
        private void forceAxisDofCombo_SelectedIndexChanged(ComboBox procAxisDofCombo, ComboBox forceAxisDofCombo)
        {
            int previousProc = procAxisDofCombo.Text == "-" || procAxisDofCombo.Text == "" ? -1 : System.Convert.ToInt32(procAxisDofCombo.Text);
            procAxisDofCombo.Items.Clear();
            procAxisDofCombo.Items.Add("-");

            for (int i = 1; i <= (forceAxisDofCombo.Text == "Wind" ? 300 : 100); i++)
                procAxisDofCombo.Items.Add(i.ToString());

            if (previousProc != -1)
            {
                if (previousProc > 100 && forceAxisDofCombo.Text != "Wind")
                    procAxisDofCombo.Text = "-";
                else
                    procAxisDofCombo.Text = previousProc.ToString();
            }
            else
                procAxisDofCombo.Text = "-";
        }

        /// <summary>
        /// Each handler below passes one cell's pair, procAxisNaDofM and forceAxisNaDofM, to
        /// forceAxisDofCombo_SelectedIndexChanged.
        /// </summary>
        private void forceAxis1aDof1Combo_SelectedIndexChanged(object sender, EventArgs e)
        {
            forceAxisDofCombo_SelectedIndexChanged(procAxis1aDof1Combo, forceAxis1aDof1Combo);
        }

        private void forceAxis1aDof2Combo_SelectedIndexChanged(object sender, EventArgs e)
        {
            forceAxisDofCombo_SelectedIndexChanged(procAxis1aDof2Combo, forceAxis1aDof2Combo);
        }

        private void forceAxis1aDof3Combo_SelectedIndexChanged(object sender, EventArgs e)
        {
            forceAxisDofCombo_SelectedIndexChanged(procAxis1aDof3Combo, forceAxis1aDof3Combo);
        }

        private void forceAxis1aDof4Combo_SelectedIndexChanged(object sender, EventArgs e)
        {
            forceAxisDofCombo_SelectedIndexChanged(procAxis1aDof4Combo, forceAxis1aDof4Combo);
        }

        private void forceAxis1aDof5Combo_SelectedIndexChanged(object sender, EventArgs e)
        {
            forceAxisDofCombo_SelectedIndexChanged(procAxis1aDof5Combo, forceAxis1aDof5Combo);
        }

        private void forceAxis1aDof6Combo_SelectedIndexChanged(object sender, EventArgs e)
        {
            forceAxisDofCombo_SelectedIndexChanged(procAxis1aDof6Combo, forceAxis1aDof6Combo);
        }

        private void forceAxis2aDof1Combo_SelectedIndexChanged(object sender, EventArgs e)
        {
            forceAxisDofCombo_SelectedIndexChanged(procAxis2aDof1Combo, forceAxis2aDof1Combo);
        }

        private void forceAxis2aDof2Combo_SelectedIndexChanged(object sender, EventArgs e)
        {
            forceAxisDofCombo_SelectedIndexChanged(procAxis2aDof2Combo, forceAxis2aDof2Combo);
        }

        private void forceAxis2aDof3Combo_SelectedIndexChanged(object sender, EventArgs e)
        {
            forceAxisDofCombo_SelectedIndexChanged(procAxis2aDof3Combo, forceAxis2aDof3Combo);
        }

        private void forceAxis2aDof4Combo_SelectedIndexChanged(object sender, EventArgs e)
        {
            forceAxisDofCombo_SelectedIndexChanged(procAxis2aDof4Combo, forceAxis2aDof4Combo);
        }

        private void forceAxis2aDof5Combo_SelectedIndexChanged(object sender, EventArgs e)
        {
            forceAxisDofCombo_SelectedIndexChanged(procAxis2aDof5Combo, forceAxis2aDof5Combo);
        }

        private void forceAxis2aDof6Combo_SelectedIndexChanged(object sender, EventArgs e)
        {
            forceAxisDofCombo_SelectedIndexChanged(procAxis2aDof6Combo, forceAxis2aDof6Combo);
        }

        private void forceAxis3aDof1Combo_SelectedIndexChanged(object sender, EventArgs e)
        {
            forceAxisDofCombo_SelectedIndexChanged(procAxis3aDof1Combo, forceAxis3aDof1Combo);
        }

        private void forceAxis3aDof2Combo_SelectedIndexChanged(object sender, EventArgs e)
        {
            forceAxisDofCombo_SelectedIndexChanged(procAxis3aDof2Combo, forceAxis3aDof2Combo);
        }

        private void forceAxis3aDof3Combo_SelectedIndexChanged(object sender, EventArgs e)
        {
            forceAxisDofCombo_SelectedIndexChanged(procAxis3aDof3Combo, forceAxis3aDof3Combo);
        }

        private void forceAxis3aDof4Combo_SelectedIndexChanged(object sender, EventArgs e)
        {
            forceAxisDofCombo_SelectedIndexChanged(procAxis3aDof4Combo, forceAxis3aDof4Combo);
        }

        private void forceAxis3aDof5Combo_SelectedIndexChanged(object sender, EventArgs e)
        {
            forceAxisDofCombo_SelectedIndexChanged(procAxis3aDof5Combo, forceAxis3aDof5Combo);
        }

        private void forceAxis3aDof6Combo_SelectedIndexChanged(object sender, EventArgs e)
        {
            forceAxisDofCombo_SelectedIndexChanged(procAxis3aDof6Combo, forceAxis3aDof6Combo);
        }

        private void forceAxis4aDof1Combo_SelectedIndexChanged(object sender, EventArgs e)
        {
            forceAxisDofCombo_SelectedIndexChanged(procAxis4aDof1Combo, forceAxis4aDof1Combo);
        }

        private void forceAxis4aDof2Combo_SelectedIndexChanged(object sender, EventArgs e)
        {
            forceAxisDofCombo_SelectedIndexChanged(procAxis4aDof2Combo, forceAxis4aDof2Combo);
        }

        private void forceAxis4aDof3Combo_SelectedIndexChanged(object sender, EventArgs e)
        {
            forceAxisDofCombo_SelectedIndexChanged(procAxis4aDof3Combo, forceAxis4aDof3Combo);
        }

        private void forceAxis4aDof4Combo_SelectedIndexChanged(object sender, EventArgs e)
        {
            forceAxisDofCombo_SelectedIndexChanged(procAxis4aDof4Combo, forceAxis4aDof4Combo);
        }

        private void forceAxis4aDof5Combo_SelectedIndexChanged(object sender, EventArgs e)
        {
            forceAxisDofCombo_SelectedIndexChanged(procAxis4aDof5Combo, forceAxis4aDof5Combo);
        }

        private void forceAxis4aDof6Combo_SelectedIndexChanged(object sender, EventArgs e)
        {
            forceAxisDofCombo_SelectedIndexChanged(procAxis4aDof6Combo, forceAxis4aDof6Combo);
        }

        private void forceAxis5aDof1Combo_SelectedIndexChanged(object sender, EventArgs e)
        {
            forceAxisDofCombo_SelectedIndexChanged(procAxis5aDof1Combo, forceAxis5aDof1Combo);
        }

        private void forceAxis5aDof2Combo_SelectedIndexChanged(object sender, EventArgs e)
        {
            forceAxisDofCombo_SelectedIndexChanged(procAxis5aDof2Combo, forceAxis5aDof2Combo);
        }

        private void forceAxis5aDof3Combo_SelectedIndexChanged(object sender, EventArgs e)
        {
            forceAxisDofCombo_SelectedIndexChanged(procAxis5aDof3Combo, forceAxis5aDof3Combo);
        }

        private void forceAxis5aDof4Combo_SelectedIndexChanged(object sender, EventArgs e)
        {
            forceAxisDofCombo_SelectedIndexChanged(procAxis5aDof4Combo, forceAxis5aDof4Combo);
        }

        private void forceAxis5aDof5Combo_SelectedIndexChanged(object sender, EventArgs e)
        {
            forceAxisDofCombo_SelectedIndexChanged(procAxis5aDof5Combo, forceAxis5aDof5Combo);
        }

        private void forceAxis5aDof6Combo_SelectedIndexChanged(object sender, EventArgs e)
        {
            forceAxisDofCombo_SelectedIndexChanged(procAxis5aDof6Combo, forceAxis5aDof6Combo);
        }

        private void forceAxis6aDof1Combo_SelectedIndexChanged(object sender, EventArgs e)
        {
            forceAxisDofCombo_SelectedIndexChanged(procAxis6aDof1Combo, forceAxis6aDof1Combo);
        }

        private void forceAxis6aDof2Combo_SelectedIndexChanged(object sender, EventArgs e)
        {
            forceAxisDofCombo_SelectedIndexChanged(procAxis6aDof2Combo, forceAxis6aDof2Combo);
        }

        private void forceAxis6aDof3Combo_SelectedIndexChanged(object sender, EventArgs e)
        {
            forceAxisDofCombo_SelectedIndexChanged(procAxis6aDof3Combo, forceAxis6aDof3Combo);
        }

        private void forceAxis6aDof4Combo_SelectedIndexChanged(object sender, EventArgs e)
        {
            forceAxisDofCombo_SelectedIndexChanged(procAxis6aDof4Combo, forceAxis6aDof4Combo);
        }

        private void forceAxis6aDof5Combo_SelectedIndexChanged(object sender, EventArgs e)
        {
            forceAxisDofCombo_SelectedIndexChanged(procAxis6aDof5Combo, forceAxis6aDof5Combo);
        }

        private void forceAxis6aDof6Combo_SelectedIndexChanged(object sender, EventArgs e)
        {
            forceAxisDofCombo_SelectedIndexChanged(procAxis6aDof6Combo, forceAxis6aDof6Combo);
        }

        private void forceAxis7aDof1Combo_SelectedIndexChanged(object sender, EventArgs e)
        {
            forceAxisDofCombo_SelectedIndexChanged(procAxis7aDof1Combo, forceAxis7aDof1Combo);
        }

        private void forceAxis7aDof2Combo_SelectedIndexChanged(object sender, EventArgs e)
        {
            forceAxisDofCombo_SelectedIndexChanged(procAxis7aDof2Combo, forceAxis7aDof2Combo);
        }

        private void forceAxis7aDof3Combo_SelectedIndexChanged(object sender, EventArgs e)
        {
            forceAxisDofCombo_SelectedIndexChanged(procAxis7aDof3Combo, forceAxis7aDof3Combo);
        }

        private void forceAxis7aDof4Combo_SelectedIndexChanged(object sender, EventArgs e)
        {
            forceAxisDofCombo_SelectedIndexChanged(procAxis7aDof4Combo, forceAxis7aDof4Combo);
        }

        private void forceAxis7aDof5Combo_SelectedIndexChanged(object sender, EventArgs e)
        {
            forceAxisDofCombo_SelectedIndexChanged(procAxis7aDof5Combo, forceAxis7aDof5Combo);
        }

        private void forceAxis7aDof6Combo_SelectedIndexChanged(object sender, EventArgs e)
        {
            forceAxisDofCombo_SelectedIndexChanged(procAxis7aDof6Combo, forceAxis7aDof6Combo);
        }

        private void forceAxis8aDof1Combo_SelectedIndexChanged(object sender, EventArgs e)
        {
            forceAxisDofCombo_SelectedIndexChanged(procAxis8aDof1Combo, forceAxis8aDof1Combo);
        }

        private void forceAxis8aDof2Combo_SelectedIndexChanged(object sender, EventArgs e)
        {
            forceAxisDofCombo_SelectedIndexChanged(procAxis8aDof2Combo, forceAxis8aDof2Combo);
        }

        private void forceAxis8aDof3Combo_SelectedIndexChanged(object sender, EventArgs e)
        {
            forceAxisDofCombo_SelectedIndexChanged(procAxis8aDof3Combo, forceAxis8aDof3Combo);
        }

        private void forceAxis8aDof4Combo_SelectedIndexChanged(object sender, EventArgs e)
        {
            forceAxisDofCombo_SelectedIndexChanged(procAxis8aDof4Combo, forceAxis8aDof4Combo);
        }

        private void forceAxis8aDof5Combo_SelectedIndexChanged(object sender, EventArgs e)
        {
            forceAxisDofCombo_SelectedIndexChanged(procAxis8aDof5Combo, forceAxis8aDof5Combo);
        }

        private void forceAxis8aDof6Combo_SelectedIndexChanged(object sender, EventArgs e)
        {
            forceAxisDofCombo_SelectedIndexChanged(procAxis8aDof6Combo, forceAxis8aDof6Combo);
        }

        /// <summary>
        /// Shared by the direction panels, where the back color is the checked flag. uncheckColor
        /// becomes checkColor, and any other color becomes uncheckColor.
        /// </summary>
        private void dirAxis1aDof1Panel_Click(object sender, EventArgs e)
        {
            Panel panel = (Panel)sender;
            panel.BackColor = (panel.BackColor == uncheckColor) ? checkColor : uncheckColor;
        }

        /// <summary>
        /// Switches the language, then relabels the main window and context menu items 0–4 (open,
        /// tuning, admin, expert, exit, in menu order).
        /// </summary>
        private void langCombo_SelectedIndexChanged(object sender, EventArgs e)
        {
            Settings.language.SetLanguage(langCombo.Text);
            // The games' help texts are read again in the new language.
            Settings.LoadGameSettings();
            Settings.language.LoadLanguageToMainForm(this);
            contextMenu1.MenuItems[0].Text = Settings.language.Menu_Open_GameEngine;
            contextMenu1.MenuItems[1].Text = Settings.language.Menu_Tuning_center;
            contextMenu1.MenuItems[2].Text = Settings.language.Menu_Admin_mode;
            contextMenu1.MenuItems[3].Text = Settings.language.Menu_Expert_mode;
            contextMenu1.MenuItems[4].Text = Settings.language.Menu_Exit;
            // While loadStartData is true, the language changes only in memory and SetUp\lang
            // keeps its old value until a later Save.
            if (!loadStartData) Settings.Save();
            this.Refresh();

            // After loading, the game selection handler runs again so the current game's view is
            // rebuilt in the new language.
            if (isLoaded) gameCombo_SelectedValueChanged(null, null);
        }

        /// <summary>
        /// Opens the web page through the shell's default handler.
        /// </summary>
        private void label59_Click(object sender, EventArgs e)
        {
            System.Diagnostics.Process.Start("https://motion-vendor.example/");
        }

        private void button2_Click(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// A preset file holds two objects written one after the other: the cell list, then an
        /// AxisGameData. They must be read from the same stream in that order. Both go to
        /// selectGameAxis to fill the grid, and a missing file does nothing.
        /// </summary>
        private void readGameAxisFromModel(string filename)
        {
            if (System.IO.File.Exists(filename))
            {
                using (System.IO.Stream stream = System.IO.File.Open(filename, System.IO.FileMode.Open))
                {
                    System.Runtime.Serialization.Formatters.Binary.BinaryFormatter formatter = new System.Runtime.Serialization.Formatters.Binary.BinaryFormatter() { Binder = new PresetBinder() };
                    List<AxisDofData> axisDofList = (List<AxisDofData>)formatter.Deserialize(stream);
                    AxisGameData axisGameData = (AxisGameData)formatter.Deserialize(stream);

                    Settings.mainForm.selectGameAxis("", 0, axisDofList.ToArray(), axisGameData);
                }
            }
        }

        /// <summary>
        /// Loads the Min preset for the current game, for the side shown (A when axisAButton is
        /// active, otherwise B) and for the chosen platform model. It then marks Min as active,
        /// stores axisMode 0 for that game and side, and saves the grid.
        /// </summary>
        private void minPresetButton_Click(object sender, EventArgs e)
        {
            string filename = "";
            string letter = "";

            if (axisAButton.active)
                letter = "A";
            else
                letter = "B";

            // plM2 and plM2M4 use the 2Dof folder, plM3 and plM4 the 4Dof folder, and plM6 the
            // 6Dof folder. Any other model leaves the name empty, File.Exists("") is false, and
            // the click does nothing.
            if (Settings.modelPlatform == (int)ModPl.plM2 || Settings.modelPlatform == (int)ModPl.plM2M4)
                filename = System.IO.Path.GetDirectoryName(Application.ExecutablePath) + @"\SetUp\AxisAssignmentsPresets\" + gameCombo.Text.Replace("✱", "") + @"\" + letter + @"\2Dof\Min\min_preset";

            if (Settings.modelPlatform == (int)ModPl.plM3 || Settings.modelPlatform == (int)ModPl.plM4)
                filename = System.IO.Path.GetDirectoryName(Application.ExecutablePath) + @"\SetUp\AxisAssignmentsPresets\" + gameCombo.Text.Replace("✱", "") + @"\" + letter + @"\4Dof\Min\min_preset";

            if (Settings.modelPlatform == (int)ModPl.plM6)
                filename = System.IO.Path.GetDirectoryName(Application.ExecutablePath) + @"\SetUp\AxisAssignmentsPresets\" + gameCombo.Text.Replace("✱", "") + @"\" + letter + @"\6Dof\Min\min_preset";

            if (System.IO.File.Exists(filename))
            {
                readGameAxisFromModel(filename);
                minPresetButton.SetActive(true);
                standartPresetButton.SetActive(false);
                maxPresetButton.SetActive(false);

                // Every gameDatas entry is checked, and only the one matching this game name and
                // side gets axisMode 0. LoadDataFromSelectedModel reads this mode to reload the
                // same preset later.
                for (int i = 0; i < Settings.gameDatas.Count; i++)
                {
                    if (Settings.gameDatas[i].gameName == gameCombo.Text.Replace("✱", "") && Settings.gameDatas[i].AxisIndex == ((letter == "A") ? 0 : 1))
                        Settings.gameDatas[i].axisMode = 0;
                }

                // Writes the cells just loaded back for this game and side.
                saveGameAxis(gameCombo.Text.Replace("✱", ""), (axisAButton.active) ? 0 : 1, true, null, null);
            }
        }

        /// <summary>
        /// Same as minPresetButton_Click, with the Standart folder and axisMode 1. A missing file
        /// leaves the buttons and the mode unchanged.
        /// </summary>
        private void standartPresetButton_Click(object sender, EventArgs e)
        {
            string filename = "";
            string letter = "";

            if (axisAButton.active)
                letter = "A";
            else
                letter = "B";

            if (Settings.modelPlatform == (int)ModPl.plM2 || Settings.modelPlatform == (int)ModPl.plM2M4)
                filename = System.IO.Path.GetDirectoryName(Application.ExecutablePath) + @"\SetUp\AxisAssignmentsPresets\" + gameCombo.Text.Replace("✱", "") + @"\" + letter + @"\2Dof\Standart\standart_preset";

            if (Settings.modelPlatform == (int)ModPl.plM3 || Settings.modelPlatform == (int)ModPl.plM4)
                filename = System.IO.Path.GetDirectoryName(Application.ExecutablePath) + @"\SetUp\AxisAssignmentsPresets\" + gameCombo.Text.Replace("✱", "") + @"\" + letter + @"\4Dof\Standart\standart_preset";

            if (Settings.modelPlatform == (int)ModPl.plM6)
                filename = System.IO.Path.GetDirectoryName(Application.ExecutablePath) + @"\SetUp\AxisAssignmentsPresets\" + gameCombo.Text.Replace("✱", "") + @"\" + letter + @"\6Dof\Standart\standart_preset";

            if (System.IO.File.Exists(filename))
            {
                readGameAxisFromModel(filename);
                minPresetButton.SetActive(false);
                standartPresetButton.SetActive(true);
                maxPresetButton.SetActive(false);

                for (int i = 0; i < Settings.gameDatas.Count; i++)
                {
                    if (Settings.gameDatas[i].gameName == gameCombo.Text.Replace("✱", "") && Settings.gameDatas[i].AxisIndex == ((letter == "A") ? 0 : 1))
                        Settings.gameDatas[i].axisMode = 1;
                }

                saveGameAxis(gameCombo.Text.Replace("✱", ""), (axisAButton.active) ? 0 : 1, true, null, null);
            }
        }

        /// <summary>
        /// Same as minPresetButton_Click, with the Max folder and axisMode 2.
        /// </summary>
        private void maxPresetButton_Click(object sender, EventArgs e)
        {
            string filename = "";
            string letter = "";

            if (axisAButton.active)
                letter = "A";
            else
                letter = "B";

            if (Settings.modelPlatform == (int)ModPl.plM2 || Settings.modelPlatform == (int)ModPl.plM2M4)
                filename = System.IO.Path.GetDirectoryName(Application.ExecutablePath) + @"\SetUp\AxisAssignmentsPresets\" + gameCombo.Text.Replace("✱", "") + @"\" + letter + @"\2Dof\Max\max_preset";

            if (Settings.modelPlatform == (int)ModPl.plM3 || Settings.modelPlatform == (int)ModPl.plM4)
                filename = System.IO.Path.GetDirectoryName(Application.ExecutablePath) + @"\SetUp\AxisAssignmentsPresets\" + gameCombo.Text.Replace("✱", "") + @"\" + letter + @"\4Dof\Max\max_preset";

            if (Settings.modelPlatform == (int)ModPl.plM6)
                filename = System.IO.Path.GetDirectoryName(Application.ExecutablePath) + @"\SetUp\AxisAssignmentsPresets\" + gameCombo.Text.Replace("✱", "") + @"\" + letter + @"\6Dof\Max\max_preset";

            if (System.IO.File.Exists(filename))
            {
                readGameAxisFromModel(filename);
                minPresetButton.SetActive(false);
                standartPresetButton.SetActive(false);
                maxPresetButton.SetActive(true);

                for (int i = 0; i < Settings.gameDatas.Count; i++)
                {
                    if (Settings.gameDatas[i].gameName == gameCombo.Text.Replace("✱", "") && Settings.gameDatas[i].AxisIndex == ((letter == "A") ? 0 : 1))
                        Settings.gameDatas[i].axisMode = 2;
                }

                saveGameAxis(gameCombo.Text.Replace("✱", ""), (axisAButton.active) ? 0 : 1, true, null, null);
            }
        }
    }
}
