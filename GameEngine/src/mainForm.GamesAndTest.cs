/*
 * Runs the main window's game, interface, preset and test actions. Interface slots and presets are
 * stored through saveInterfaceData, with presets written to disk by BinaryFormatter. Choosing a
 * game loads its help text, help pictures, banner and axis settings, and lays out the controls for
 * either no game or a chosen game. The test area turns on a background thread that reads the
 * trackbars on the UI thread every 30 ms and writes scaled values into gameTelemetry until the
 * test is turned off or terminated is set. The shared terminated flag also decides whether closing
 * the form really closes it or only hides it.
 */
using Microsoft.Win32;
using System;
using System.Drawing;
using System.IO;
using System.Net.NetworkInformation;
using System.Resources;
using System.Runtime.Serialization.Formatters.Binary;
using System.Threading;
using System.Windows.Forms;

namespace GameEngine
{
    public partial class mainForm : Form
    {
        #region Interface Buttons

        /// <summary>
        /// Saves the interface slot whose button is highlighted. Slot 0 is tested on its own, and
        /// slots 1 to 8 form one else-if chain, so at most one of those is saved. The confirmation
        /// message appears even when no button carries selectedColor.
        /// </summary>
        private void saveInterfaceButton_Click(object sender, EventArgs e)
        {
            // A button counts as selected only when its BackColor equals selectedColor exactly.
            if (interface0Button.BackColor == selectedColor)
            {
                saveInterfaceData((int)Inters.main);
            }


            if (interface1Button.BackColor == selectedColor)
                saveInterfaceData((int)Inters.second);
            else if (interface2Button.BackColor == selectedColor)
                saveInterfaceData((int)Inters.third);
            else if (interface3Button.BackColor == selectedColor)
                saveInterfaceData((int)Inters.fourth);
            else if (interface4Button.BackColor == selectedColor)
                saveInterfaceData((int)Inters.fifth);
            else if (interface5Button.BackColor == selectedColor)
                saveInterfaceData((int)Inters.sixth);
            else if (interface6Button.BackColor == selectedColor)
                saveInterfaceData((int)Inters.seventh);
            else if (interface7Button.BackColor == selectedColor)
                saveInterfaceData((int)Inters.eighth);
            else if (interface8Button.BackColor == selectedColor)
                saveInterfaceData((int)Inters.ninth);
            MessageBoxShow(Settings.language.dataSaved);
        }

        #endregion

        /// <summary>
        /// Loads every file in the game's help picture folder as one page and shows one page button
        /// per picture for two to five pictures. If the folder is absent or a file is not a
        /// readable image, the exception is swallowed and the list keeps only the pictures loaded
        /// before the failure.
        /// </summary>
        private void LoadHelpImages(string game)
        {
            // Cleared first so that pictures of the previous game never remain when the new game
            // has none; they are disposed once the new picture is shown.
            Image[] oldImages = helpGameImages.ToArray();
            helpGameImages.Clear();
            string path;
            string[] files;
            try
            {
                // The folder is resolved next to the executable, so the help pictures for a game
                // named X are read from SetUp\Helps\Images\X.
                path = Path.GetDirectoryName(Application.ExecutablePath) + "\\SetUp\\Helps\\Images\\" + game;
                files = Directory.GetFiles(path);

                // Sorting by file name sets the page order, so pictures named 1.jpg, 2.jpg and
                // 3.jpg become pages one to three.
                Array.Sort(files);
                foreach (var file in files)
                {
                    // Loading from an in-memory copy leaves the file on disk unlocked. The
                    // MemoryStream is kept open because a GDI+ image needs its stream for as long
                    // as the image lives.
                    helpGameImages.Add(Image.FromStream(new MemoryStream(File.ReadAllBytes(file))));
                }
            }
            catch { }

            // All five buttons are hidden first. With zero, one or more than five pictures, none
            // of them is shown again.
            descGameButton1.Visible = descGameButton2.Visible = descGameButton3.Visible = descGameButton4.Visible = descGameButton5.Visible = false;

            if (helpGameImages.Count == 1)
            {

            }
            else if (helpGameImages.Count == 2)
            {
                descGameButton1.Visible = descGameButton2.Visible = true;
                // Two buttons sit at the midpoints of slots 2–3 and 3–4, so the pair is centred on
                // slot 3. For example, with desc2Left 100, desc3Left 140 and desc4Left 180, the
                // buttons land at 120 and 160.
                descGameButton1.Left = (desc2Left + desc3Left) / 2;
                descGameButton2.Left = (desc3Left + desc4Left) / 2;
            }
            else if (helpGameImages.Count == 3)
            {
                descGameButton1.Visible = descGameButton2.Visible = descGameButton3.Visible = true;
                // Three buttons take the three middle slots directly, so the middle one sits on
                // the centre slot.
                descGameButton1.Left = (desc2Left);
                descGameButton2.Left = (desc3Left);
                descGameButton3.Left = (desc4Left);
            }
            else if (helpGameImages.Count == 4)
            {
                descGameButton1.Visible = descGameButton2.Visible = descGameButton3.Visible = descGameButton4.Visible = true;
                // Four buttons sit at the four midpoints between the five slots, which keeps the
                // row centred.
                descGameButton1.Left = (desc1Left + desc2Left) / 2;
                descGameButton2.Left = (desc2Left + desc3Left) / 2;
                descGameButton3.Left = (desc3Left + desc4Left) / 2;
                descGameButton4.Left = (desc4Left + desc5Left) / 2;
            }
            else if (helpGameImages.Count == 5)
            {
                descGameButton1.Visible = descGameButton2.Visible = descGameButton3.Visible = descGameButton4.Visible = descGameButton5.Visible = true;
                // Five buttons fill all five slots.
                descGameButton1.Left = desc1Left;
                descGameButton2.Left = desc2Left;
                descGameButton3.Left = desc3Left;
                descGameButton4.Left = desc4Left;
                descGameButton5.Left = desc5Left;
            }

            // Shows the first page by running the first button's handler directly. This happens
            // even when that button is hidden.
            descGameButton1_Click(null, null);
            Array.ForEach(oldImages, x => x.Dispose());
        }
        /// <summary>
        /// Reacts to a new game choice. Names may carry a ✱ marker, which is stripped before every
        /// lookup, and the name "-" means no game is chosen. The steps are: help text, help
        /// pictures through the first page button, axis presets, layout, axis values, banner, and
        /// finally the tuning form's selection.
        /// </summary>
        private void gameCombo_SelectedValueChanged(object sender, EventArgs e)
        {
            // An open game info panel is closed through button6's handler before the contents
            // change.
            if (gameInfoPanel.Visible) button6_Click(null, null);
            try
            {
                // Any failure of the lookup, such as a game with no help entry, falls to the catch
                // and leaves the label empty.
                helpGameLabel.Text = Settings.gamesHelp[gameCombo.Text.Replace("✱","")];
            }
            catch
            {
                helpGameLabel.Text = "";
            }
            Refresh();
            descGameButton1_Click(null, null);
            setAxisPresets();
            // With no game chosen, every game-specific control is hidden. The settings group and
            // the picture are then moved to the top of the page.
            if (gameCombo.Text == "-")
            {
                modeCombo.Visible = advancedModePanel.Visible = mayDeletePatchCheck.Visible = saveAxisButton.Visible = label70.Visible = axisPresetCombo.Visible = procWindText.Visible = gamePortText.Visible = resetButton.Visible = presetsButton.Visible = label56.Visible = label57.Visible = label9.Visible = label10.Visible = label11.Visible = label12.Visible = label13.Visible = label14.Visible = label55.Visible = label54.Visible = label61.Visible = button6.Visible = patchGameButton.Visible = saveAxisExpertButton.Visible = redirectButton.Visible = mainRedirectButton.Visible = linePictureBox1.Visible = linePictureBox2.Visible = button2.Visible = button3.Visible = maxPresetButton.Visible = standartPresetButton.Visible = minPresetButton.Visible = false;
                axisHelpLabel.Text = Settings.language.noGameSelect;
                groupBox4.Left = 1;
                groupBox4.Top = 40;
                groupBox4.Width = 450;
                gamePicture.Left = 520;
                gamePicture.Top = 40;
                gamePicture.Width = 300;
                gamePicture.Height = 106;
            }
            else
            {

                // With a game chosen, the settings group moves right and down to make room for the
                // smaller banner on the left.
                groupBox4.Left = 348;
                groupBox4.Top = 110;
                groupBox4.Width = 560;

                gamePicture.Left = 6;
                gamePicture.Top = 38;
                gamePicture.Width = 324;
                gamePicture.Height = 106;
                // The help text follows whichever axis button is active, A or B.
                if (axisAButton.active)
                    axisHelpLabel.Text = Settings.language.axisAHelp;
                else
                    axisHelpLabel.Text = Settings.language.axisBHelp;
                maxPresetButton.Visible = gamePicture.Visible = minPresetButton.Visible = standartPresetButton.Visible = true;
                label9.Visible = label10.Visible = label11.Visible = label12.Visible = label13.Visible = label14.Visible = label55.Visible = label54.Visible = saveAxisButton.Visible = true;
                label70.Visible = axisPresetCombo.Visible = linePictureBox1.Visible = linePictureBox2.Visible = mainRedirectButton.Visible = button2.Visible = button3.Visible = true;
                // The redirect button is shown as active only when a user redirect entry exists
                // for this exact name, after the ✱ is stripped.
                if (Settings.userRedirectDatas.Find(x => x.gameName == gameCombo.Text.Replace("✱", "")) == null) mainRedirectButton.SetActive(false);
                else mainRedirectButton.SetActive(true);
                mainRedirectButton.Refresh();
                // The mode combo handler runs again with the current mode after the bulk
                // visibility changes above.
                modeCombo_SelectedIndexChanged(null, null);
            }

            gamePortText.Text = "";
            // The axis index is 0 for axis A and 1 for axis B, the same convention used when
            // saving.
            selectGameAxis(gameCombo.Text.Replace("✱", ""), axisAButton.active ? 0 : 1, null, null);

            try
            {
                string path = "";
                // The previous banner is disposed before a new one is loaded. If the file is
                // missing or loading fails, the picture stays blank.
                gamePicture.Image = null;
                gamePicture.BackgroundImage?.Dispose();
                gamePicture.BackgroundImage = null;

                // With no game chosen the generic main.jpg is shown. Otherwise <game>_Banner.jpg
                // is used, for example SetUp\Images\Rally_Banner.jpg for a game named Rally.
                if (gameCombo.Text == "-") path = Path.GetDirectoryName(Application.ExecutablePath) + "\\SetUp\\Images\\main.jpg";
                else path = Path.GetDirectoryName(Application.ExecutablePath) + "\\SetUp\\Images\\" + gameCombo.Text.Replace("✱", "") + "_Banner.jpg";

                if (File.Exists(path))
                {

                    gamePicture.BackgroundImage = Image.FromStream(new MemoryStream(File.ReadAllBytes(path)));
                }
            }
            catch { }


            try
            {
                if (tuningForm != null)
                {
                    // The tuning form uses "-" where this combo uses "Default". Every other name
                    // is passed on unchanged, including any ✱ marker.
                    if (gameCombo.Text == "Default")
                        tuningForm.gameCombo.Text = "-";
                    else tuningForm.gameCombo.Text = gameCombo.Text;
                }
            }
            catch { }
            patchGameButton.Invalidate();
            // Moving focus to the roll track takes it off the combo.
            rollTestTrack.Focus();

        }

        #region Axis


        /// <summary>
        /// Saves the current axis values for the chosen game, without the ✱ marker, for axis 0 (A)
        /// or 1 (B).
        /// </summary>
        private void saveAxisButton_Click(object sender, EventArgs e)
        {
            saveGameAxis(gameCombo.Text.Replace("✱", ""), axisAButton.active ? 0 : 1, true);
            MessageBoxShow(Settings.language.dataSaved);
        }
        #endregion

        #region Tuning

        /// <summary>
        /// Opens the tuning form. While an earlier instance is still visible, the click does
        /// nothing; otherwise a new form is built each time, bound to the shared gameTelemetry.
        /// </summary>
        private void button1_Click(object sender, EventArgs e)
        {
            try
            {
                if (tuningForm != null && tuningForm.Visible) return;
            }
            catch { }
            tuningForm = new tuningForm(gameTelemetry, adminMode);
            Settings.language.LoadLanguageToTuningForm(tuningForm);

            // All of the form's min/max boxes, its two group boxes and its save button are
            // switched on, so this entry point always opens the form in full editing mode.
            tuningForm.SaveButton.Visible = tuningForm.groupBox3.Visible = tuningForm.groupBox4.Visible = tuningForm.heaveMaxText.Enabled = tuningForm.heaveMinText.Enabled = tuningForm.rollMaxText.Enabled
                = tuningForm.rollMinText.Enabled = tuningForm.pitchMaxText.Enabled = tuningForm.pitchMinText.Enabled = tuningForm.yawMaxText.Enabled = tuningForm.yawMinText.Enabled = tuningForm.surgeMaxText.Enabled
                = tuningForm.surgeMinText.Enabled = tuningForm.swayMaxText.Enabled = tuningForm.swayMinText.Enabled = tuningForm.extra1MaxText.Enabled = tuningForm.extra1MinText.Enabled = tuningForm.extra2MaxText.Enabled
                = tuningForm.extra2MinText.Enabled = tuningForm.extra3MaxText.Enabled = tuningForm.extra3MinText.Enabled = true;
            tuningForm.Height = 639;

            // The form is arranged by makeArround before it is shown.
            tuningForm.makeArround();
            tuningForm.Show();
        }


        private void loadDefaultButton_Click(object sender, EventArgs e)
        {

        }

        #endregion

        #region Presets
        /// <summary>
        /// Creates a named preset. The current interface state is collected into a fresh
        /// InterfaceSerialData by passing -1 instead of a slot index, then serialized to
        /// SetUp\InterfacePresets\&lt;name&gt;.
        /// </summary>
        private void createPresetButton_Click(object sender, EventArgs e)
        {
            createPresetsForm createPresetsForm = new createPresetsForm();
            Settings.language.LoadLanguageToCreatePresetsForm(createPresetsForm);

            if (createPresetsForm.ShowDialog() == DialogResult.OK)
            {
                InterfaceSerialData serialData = new InterfaceSerialData();
                saveInterfaceData(-1, serialData);

                string file = Path.GetDirectoryName(Application.ExecutablePath) + "\\SetUp\\InterfacePresets\\" + createPresetsForm.presetNameText.Text;

                // FileMode.Create overwrites any existing preset file with the same name.
                using (Stream stream = File.Open(file, FileMode.Create))
                {
                    BinaryFormatter binaryFormatter = new BinaryFormatter();
                    binaryFormatter.Serialize(stream, serialData);
                }
                presetsCombo.Items.Add(createPresetsForm.presetNameText.Text);
                MessageBoxShow(createPresetsForm.presetNameText.Text + " " + Settings.language.presetCreated);
            }
        }
        #endregion

        /// <summary>
        /// While terminated is false, closing the window is cancelled and the window is minimized
        /// and hidden instead, so the program keeps running. Only once terminated is true does
        /// closing go ahead.
        /// </summary>
        private void mainForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (!terminated)
            {
                e.Cancel = true;
                WindowState = FormWindowState.Minimized;
                Visible = false;
            }
        }

        #region Test Area

        #region Clear Buttons
        /// <summary>
        /// A value of 100 is the neutral position: the test loop turns value minus 100 into a
        /// signed percentage, so 100 sends 0.
        /// </summary>
        private void clearRollTestButton_Click(object sender, EventArgs e)
        {
            rollTestTrack.Value = 100;
        }

        private void clearPitchTestButton_Click(object sender, EventArgs e)
        {
            pitchTestTrack.Value = 100;
        }

        private void clearHeaveTestButton_Click(object sender, EventArgs e)
        {
            heaveTestTrack.Value = 100;
        }

        private void clearYawTestButton_Click(object sender, EventArgs e)
        {
            yawTestTrack.Value = 100;
        }

        private void clearSwayTestButton_Click(object sender, EventArgs e)
        {
            swayTestTrack.Value = 100;
        }

        private void clearSurgeTestButton_Click(object sender, EventArgs e)
        {
            surgeTestTrack.Value = 100;
        }

        private void clearExtra1TestButton_Click(object sender, EventArgs e)
        {
            extra1TestTrack.Value = 100;
        }

        private void clearExtra2TestButton_Click(object sender, EventArgs e)
        {
            extra2TestTrack.Value = 100;
        }

        private void clearExtra3TestButton_Click(object sender, EventArgs e)
        {
            extra3TestTrack.Value = 100;
        }



        #endregion

        /// <summary>
        /// Scales value by a percentage, where proc may be negative. For example, value 20 with
        /// proc 50 gives 20 × 50 × 0.01 = 10, and proc -50 gives -10.
        /// </summary>
        private double getValue(double value, int proc)
        {
            return value * proc * 0.01;
        }

        #region Turn On
        /// <summary>
        /// Starts or stops the platform test. The button's main colour is the state: green means
        /// stopped, so a click while green starts the test and a click in any other colour stops
        /// it. Starting disables normal telemetry, locks the navigation buttons, enables the
        /// trackbars and starts thSendData. Stopping reverses these steps.
        /// </summary>
        private void turnOnTestButton_Click(object sender, EventArgs e)
        {
            // The colour compared here must match the colour set in the stop branch, or the toggle
            // stops switching back to start.
            if (turnOnTestButton.MainColor == Color.FromArgb(100, 194, 67))
            {
                double minRoll = 0;
                double maxRoll = 0;
                double minPitch = 0;
                double maxPitch = 0;
                double maxYaw = 0;
                double minYaw = 0;
                double maxHeave = 0;
                double minHeave = 0;
                double maxSurge = 0;
                double minSurge = 0;
                double maxSway = 0;
                double minSway = 0;
                double maxExtra1 = 0;
                double minExtra1 = 0;
                double maxExtra2 = 0;
                double minExtra2 = 0;
                double maxExtra3 = 0;
                double minExtra3 = 0;
                // The limits come only from the "Default" game entry. If there is none, defaultFound stays
                // false and the sender thread ends at once without writing any telemetry.
                bool defaultFound = false;
                // Normal telemetry is disabled before test values are written, and it is enabled
                // again in the stop branch.
                gameTelemetry.setDisabled(true);
                foreach (GameSettingsData gsd in Settings.gameSettings)
                {
                    if (gsd.gameName == "Default")
                    {
                        defaultFound = true;
                        minRoll = gsd.minRoll;
                        maxRoll = gsd.maxRoll;
                        minPitch = gsd.minPitch;
                        maxPitch = gsd.maxPitch;
                        maxYaw = gsd.maxYaw;
                        minYaw = gsd.minYaw;
                        maxHeave = gsd.maxHeave;
                        minHeave = gsd.minHeave;
                        maxSurge = gsd.maxSurge;
                        minSurge = gsd.minSurge;
                        maxSway = gsd.maxSway;
                        minSway = gsd.minSway;
                        maxExtra1 = gsd.maxExtra1;
                        minExtra1 = gsd.minExtra1;
                        maxExtra2 = gsd.maxExtra2;
                        minExtra2 = gsd.minExtra2;
                        maxExtra3 = gsd.maxExtra3;
                        minExtra3 = gsd.minExtra3;
                        break;
                    }
                }
                interfaceButton.Enabled = toolsButton.Enabled = axisButton.Enabled = false;
                // The two test checkboxes are passed through, so the test can drive the platform
                // and the second output separately.
                GameTelemetry_StartGame("Default", true, platformTestCheck.Checked, remniTestCheck.Checked);
                turnOnTestButton.Text = Settings.language.turnOff;
                turnOnTestButton.MainColor = Color.FromArgb(248, 0, 60);
                turnOnTestButton.HoverColor = Color.FromArgb(231, 0, 43);
                turnOnTestButton.MouseDownColor = Color.FromArgb(255, 9, 69);
                turnOnTestButton.Invalidate();

                rollTestTrack.Enabled = true;
                pitchTestTrack.Enabled = true;
                yawTestTrack.Enabled = true;
                heaveTestTrack.Enabled = true;
                swayTestTrack.Enabled = true;
                surgeTestTrack.Enabled = true;
                extra1TestTrack.Enabled = true;
                extra2TestTrack.Enabled = true;
                extra3TestTrack.Enabled = true;

                // The value boxes start at 0 to match the trackbars, which the stop branch leaves
                // at 100.
                rollTestText.Text = "0";
                pitchTestText.Text = "0";
                heaveTestText.Text = "0";
                yawTestText.Text = "0";
                swayTestText.Text = "0";
                surgeTestText.Text = "0";
                extra1TestText.Text = "0";
                extra2TestText.Text = "0";
                extra3TestText.Text = "0";

                // The worker thread owns the nine local axis values and loops until terminated
                // becomes true.
                thSendData = new Thread(() =>
                {
                    double pitch = 0;
                    double roll = 0;
                    double yaw = 0;
                    double surge = 0;
                    double sway = 0;
                    double heave = 0;
                    double extra1 = 0;
                    double extra2 = 0;
                    double extra3 = 0;
                    if (defaultFound)
                        while (!terminated)
                        {
                            // Trackbars may only be read on the UI thread, so Invoke blocks the
                            // worker until all nine values are computed there.
                            Invoke(new MethodInvoker(() =>
                            {
                                // Below centre, the minimum limit is used and the result negated.
                                // Above centre, the maximum limit is used. With maxRoll 20 and the
                                // track at 150, roll = 20 × 50 × 0.01 = 10. With minRoll -20 and
                                // the track at 50, getValue gives 10, and the negation makes roll
                                // -10.
                                if (rollTestTrack.Value - 100 < 0)
                                    roll = -getValue(minRoll, rollTestTrack.Value - 100);
                                else
                                    roll = getValue(maxRoll, rollTestTrack.Value - 100);

                                if (pitchTestTrack.Value - 100 < 0)
                                    pitch = -getValue(minPitch, pitchTestTrack.Value - 100);
                                else
                                    pitch = getValue(maxPitch, pitchTestTrack.Value - 100);

                                if (yawTestTrack.Value - 100 < 0)
                                    yaw = -getValue(minYaw, yawTestTrack.Value - 100);
                                else
                                    yaw = getValue(maxYaw, yawTestTrack.Value - 100);
                                if (heaveTestTrack.Value - 100 < 0)
                                    heave = -getValue(minHeave, heaveTestTrack.Value - 100);
                                else
                                    heave = getValue(maxHeave, heaveTestTrack.Value - 100);

                                if (surgeTestTrack.Value - 100 < 0)
                                    surge = -getValue(minSurge, surgeTestTrack.Value - 100);
                                else
                                    surge = getValue(maxSurge, surgeTestTrack.Value - 100);

                                if (swayTestTrack.Value - 100 < 0)
                                    sway = -getValue(minSway, swayTestTrack.Value - 100);
                                else
                                    sway = getValue(maxSway, swayTestTrack.Value - 100);

                                if (extra1TestTrack.Value - 100 < 0)
                                    extra1 = -getValue(minExtra1, extra1TestTrack.Value - 100);
                                else
                                    extra1 = getValue(maxExtra1, extra1TestTrack.Value - 100);

                                if (extra2TestTrack.Value - 100 < 0)
                                    extra2 = -getValue(minExtra2, extra2TestTrack.Value - 100);
                                else
                                    extra2 = getValue(maxExtra2, extra2TestTrack.Value - 100);

                                if (extra3TestTrack.Value - 100 < 0)
                                    extra3 = -getValue(minExtra3, extra3TestTrack.Value - 100);
                                else
                                    extra3 = getValue(maxExtra3, extra3TestTrack.Value - 100);
                            }));

                            // The values are written from the worker thread after Invoke returns,
                            // not inside the UI callback.
                            gameTelemetry.Pitch = pitch;
                            gameTelemetry.Roll = roll;
                            gameTelemetry.Yaw = yaw;
                            gameTelemetry.Heave = heave;
                            gameTelemetry.Surge = surge;
                            gameTelemetry.Sway = sway;
                            gameTelemetry.Extra1 = extra1;
                            gameTelemetry.Extra2 = extra2;
                            gameTelemetry.Extra3 = extra3;
                            // A 30 ms pause gives roughly 33 updates per second.
                            Thread.Sleep(30);
                        } 
                });
                thSendData.Start();
            }
            else
            {
                // Normal telemetry is enabled again, and the "Default" game is restarted with its
                // test flag false.
                gameTelemetry.setDisabled(false);
                GameTelemetry_StartGame("Default",false, true, true);
                interfaceButton.Enabled = toolsButton.Enabled = axisButton.Enabled = true;
                // The sender thread is stopped before the trackbars are reset, so the reset values
                // are not sent.
                thSendData.Abort();
                turnOnTestButton.Text = Settings.language.turnOn;
                turnOnTestButton.MainColor = Color.FromArgb(100, 194, 67);
                turnOnTestButton.HoverColor = Color.FromArgb(86, 180, 53);
                turnOnTestButton.MouseDownColor = Color.FromArgb(115, 209, 82);
                turnOnTestButton.Invalidate();
                // Resetting to 100 puts every axis back to neutral.
                rollTestTrack.Value = 100;
                pitchTestTrack.Value = 100;
                heaveTestTrack.Value = 100;
                yawTestTrack.Value = 100;
                swayTestTrack.Value = 100;
                surgeTestTrack.Value = 100;
                extra1TestTrack.Value = 100;
                extra2TestTrack.Value = 100;
                extra3TestTrack.Value = 100;

                rollTestTrack.Enabled = false;
                pitchTestTrack.Enabled = false;
                yawTestTrack.Enabled = false;
                heaveTestTrack.Enabled = false;
                swayTestTrack.Enabled = false;
                surgeTestTrack.Enabled = false;
                extra1TestTrack.Enabled = false;
                extra2TestTrack.Enabled = false;
                extra3TestTrack.Enabled = false;

                // The boxes are emptied after the values are reset, because a reset that changes a
                // value fires ValueChanged, which writes "0" into the extra boxes. Clearing
                // afterwards leaves them blank.
                rollTestText.Text = "";
                pitchTestText.Text = "";
                heaveTestText.Text = "";
                yawTestText.Text = "";
                swayTestText.Text = "";
                surgeTestText.Text = "";
                extra1TestText.Text = "";
                extra2TestText.Text = "";
                extra3TestText.Text = "";
            }
        }
        #endregion

        /// <summary>
        /// Shows the track's signed offset from centre, for example 130 becomes "30" and 70 becomes
        /// "-30".
        /// </summary>
        private void extra1TestTrack_ValueChanged(object sender, EventArgs e)
        {
            extra1TestText.Text = (extra1TestTrack.Value - 100).ToString();
        }

        /// <summary>
        /// Same offset display as extra 1, for the second extra axis.
        /// </summary>
        private void extra2TestTrack_ValueChanged(object sender, EventArgs e)
        {
            extra2TestText.Text = (extra2TestTrack.Value - 100).ToString();
        }

        /// <summary>
        /// Same offset display as extra 1, for the third extra axis.
        /// </summary>
        private void extra3TestTrack_ValueChanged(object sender, EventArgs e)
        {
            extra3TestText.Text = (extra3TestTrack.Value - 100).ToString();
        }

        #endregion


    }

}
