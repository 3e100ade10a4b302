/*
 * Lets the user choose which of nine serial interfaces to edit, shows which devices are connected,
 * and saves one interface's port settings and reopens its port. mainForm_Load fills the combos
 * from folders and settings, creates gameTelemetry, then runs checkDevices once with model loading
 * and starts the getDevices polling loop. Each checkDevices pass creates any missing
 * SerialInterface for a fully configured slot and records a device for that slot through
 * setEnableDevice. devicesIndexInInterface is the shared state: one entry per interface, -1 when
 * the slot holds no device. saveInterfaceData writes the form fields back and restarts, frees or
 * creates the port object for the slot that was edited.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;
using GameEngine.Properties;
using System.Net.Http;
using System.Net.NetworkInformation;

namespace GameEngine {
    public partial class mainForm : Form {
       
        /// <summary>
        /// Marks button 4 as selected, greys the other eight buttons, and opens the interface at
        /// Inters.fifth. Buttons 5 and 6 below follow the same pattern and open Inters.sixth and
        /// Inters.seventh.
        /// </summary>
        private void interface4Button_Click(object sender, EventArgs e) {
            interface4Button.BackColor = selectedColor;
            interface0Button.BackColor = interface1Button.BackColor = interface3Button.BackColor = interface2Button.BackColor = interface5Button.BackColor =
            interface6Button.BackColor = interface7Button.BackColor = interface8Button.BackColor = Color.Gainsboro;
            // Clears the preset selection so that no preset name stays shown against an interface
            // that was just picked by hand.
            presetsCombo.SelectedIndex = -1;
            selectInterface((int)Inters.fifth, null);
        }

        private void interface5Button_Click(object sender, EventArgs e) {
            interface5Button.BackColor = selectedColor;
            interface0Button.BackColor = interface1Button.BackColor = interface3Button.BackColor = interface4Button.BackColor = interface2Button.BackColor =
            interface6Button.BackColor = interface7Button.BackColor = interface8Button.BackColor = Color.Gainsboro;
            presetsCombo.SelectedIndex = -1;
            selectInterface((int)Inters.sixth, null);
        }

        private void interface6Button_Click(object sender, EventArgs e) {
            interface6Button.BackColor = selectedColor;
            interface0Button.BackColor = interface1Button.BackColor = interface3Button.BackColor = interface4Button.BackColor = interface5Button.BackColor =
            interface2Button.BackColor = interface7Button.BackColor = interface8Button.BackColor = Color.Gainsboro;
            presetsCombo.SelectedIndex = -1;
            selectInterface((int)Inters.seventh, null);
        }

        /// <summary>
        /// Adds each file in SetUp\InterfacePresets beside the executable to presetsCombo as its
        /// file name with extension, in the order Directory.GetFiles returns them. Items are
        /// appended without clearing, so a second call lists every file twice, and
        /// Directory.GetFiles throws if the folder does not exist.
        /// </summary>
        private void loadInterfacePresetsToCombo() {
            string pathPresets = Path.GetDirectoryName(Application.ExecutablePath) + @"\SetUp\InterfacePresets";
            string[] files = Directory.GetFiles(pathPresets);
            foreach (var filename in files)
                presetsCombo.Items.Add(Path.GetFileName(filename));
        }

        // FORM LOAD
        private async void mainForm_Load(object sender, EventArgs e) {
            // Nine slots, indexes 0 to 8, start at -1 meaning no device. This must come before
            // checkDevices, because setEnableDevice only claims a slot that still holds -1.
            for (int i = 0; i <= 8; i++)
                devicesIndexInInterface[i] = -1;

            dev1Label.ForeColor = dev3Label.ForeColor = dev4Label.ForeColor = dev5Label.ForeColor = dev6Label.ForeColor = dev2Label.ForeColor = Color.FromArgb(74, 80, 96);
            dev2ImageButton.FlatAppearance.MouseOverBackColor = dev2ImageButton.FlatAppearance.MouseDownBackColor = Color.FromArgb(42, 42, 42);
            dev5ImageButton.FlatAppearance.MouseOverBackColor = dev5ImageButton.FlatAppearance.MouseDownBackColor = Color.FromArgb(42, 42, 42);
            dev6ImageButton.FlatAppearance.MouseOverBackColor = dev6ImageButton.FlatAppearance.MouseDownBackColor = Color.FromArgb(42, 42, 42);
            dev3ImageButton.FlatAppearance.MouseOverBackColor = dev3ImageButton.FlatAppearance.MouseDownBackColor = Color.FromArgb(42, 42, 42);
            dev4ImageButton.FlatAppearance.MouseOverBackColor = dev4ImageButton.FlatAppearance.MouseDownBackColor = dev1ImageButton.FlatAppearance.MouseOverBackColor =
            dev1ImageButton.FlatAppearance.MouseDownBackColor = Color.FromArgb(42, 42, 42);

            // Stays true while the startup values below are pushed into controls, and is cleared
            // only after the first checkDevices pass.
            loadStartData = true;
            gameCombo.DrawMode = DrawMode.OwnerDrawFixed;
            label70.Visible = axisPresetCombo.Visible = true;
            // The box is ticked when a shortcut with this name exists in the user's Startup
            // folder.
            startWithWindowsCheck.Checked = File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.Startup) + @"\2DOF Center.lnk");
            gamePortText.AutoSize = false;
            gamePortText.Height = 21;

            // Language names are the file names in SetUp\Languages without their extension, so
            // langCombo.Text can later be matched against Settings.language.lang.
            Visible = false;
            string pathLang = Path.GetDirectoryName(Application.ExecutablePath) + @"\SetUp\Languages";
            string[] files = Directory.GetFiles(pathLang);
            foreach (var filename in files)
                langCombo.Items.Add(Path.GetFileNameWithoutExtension(filename));

            // Shrinks the tab headers to one pixel high, so pages are switched from code rather
            // than by clicking tabs.
            tabControl1.ItemSize = new Size(0, 1);

            loadInterfacePresetsToCombo();
            // Settings must be loaded before anything below reads Settings.windFromGame, the track
            // values, plugins or interfaces.
            await Settings.Load();
            Settings.LoadGameSettings();
            createIconMenuStructure();

            if (Settings.windFromGame) {
                windFromGamePanelCheck.Checked = true;
                setEnabledWindFromGame();
            }
            if (Settings.windConst) {
                windConstPanelCheck.Checked = true;
                setEnabledWindConst();
            }

            windCoefTrack.Value = Settings.windCoefValue;
            windPorogTrack.Value = Settings.windPorog;
            windCoefAlwaysTrack.Value = Settings.windCoefAlwaysValue;

            windCoefTrack.Invalidate();
            windCoefAlwaysTrack.Invalidate();
            windPorogTrack.Invalidate();

            langCombo.Text = Settings.language.lang;
            shutdownCentNumeric.Value = Settings.shutdownValue;
            redirectPortText.Text = Settings.redirectPort.ToString();
            listenLocalCheck.Checked = Settings.listenLocalPackets;
            logCheck.Checked = Settings.logging;

            // The first two entries are "-" and "Default", so plugin entries start at index 2, and
            // comboIndex follows each plugin's position in the combo.
            int comboIndex = 2;
            gameCombo.Items.Add("-");
            gameCombo.Items.Add("Default");
            // Plugins are listed by gameName. A game whose axis 0 data has a nonzero windProc gets
            // a star after its name, and a plugin with an empty path has its combo index kept in
            // redIndexesGameCombo. For example, with three plugins where the second has no path,
            // index 3 is recorded and then drawn in red.
            foreach (Plugin pl in Settings.plugins.OrderBy(x => x.gameName)) {
                AxisGameData gameData = Settings.gameDatas.Find(x => x.gameName == pl.gameName && x.AxisIndex == 0);
                if (gameData.windProc != 0)
                    gameCombo.Items.Add(pl.gameName + "✱");
                else gameCombo.Items.Add(pl.gameName);
                if (pl.path == "")
                    redIndexesGameCombo.Add(comboIndex);
                comboIndex++;
            }

            gameCombo.SetRedColors(redIndexesGameCombo);
            gameCombo.SelectedIndex = 0;
            // gameTelemetry must exist before checkDevices, because each SerialInterface built
            // there takes it in its constructor.
            gameTelemetry = new GameTelemetry();
            gameTelemetry.StartGame += new GameTelemetry.StartGameEventHandler(GameTelemetry_StartGame);

            // Any exception from setting the first mode, including one thrown by the combo's
            // change handler, is ignored.
            try {
                modeCombo.SelectedIndex = 0;
            } catch { }

            // The first pass passes true, so a stored model from 0 to 4 has its data loaded. The
            // polling loop passes false later.
            checkDevices(true);
            loadStartData = false;
            await checkNewVersion();
            // getDevices is async void and loops until terminated. It hands control back here at
            // its first await that does not finish at once, so isLoaded is set while polling
            // carries on.
            getDevices();
            isLoaded = true;
        }

        /// <summary>
        /// Runs once from load and then about once a second from getDevices. The nine blocks below
        /// are the same check for Inters.main through Inters.ninth. A slot counts as configured
        /// only when interfaceData is not empty, its period is nonzero, and the port, data bits,
        /// speed and stop bits are each neither "-" nor empty.
        /// </summary>
        private void checkDevices(bool LoadDataFromSelectedModel = true) {

            if (Settings.interfaces[(int)Inters.main].interfaceData != "" && Settings.interfaces[(int)Inters.main].interfaceData_msec != 0 &&
                Settings.interfaces[(int)Inters.main].comPort != "-" && Settings.interfaces[(int)Inters.main].comPort != "" &&
                Settings.interfaces[(int)Inters.main].dataBits != "-" && Settings.interfaces[(int)Inters.main].dataBits != "" &&
                Settings.interfaces[(int)Inters.main].bitsPerSec != "-" && Settings.interfaces[(int)Inters.main].bitsPerSec != "" &&
                Settings.interfaces[(int)Inters.main].stopBits != "-" && Settings.interfaces[(int)Inters.main].stopBits != "") {

                // Created only once per slot. Later polls reuse the object, and only
                // saveInterfaceData frees it or swaps it.
                if (serialInterface0 == null)
                    serialInterface0 = new SerialInterface(Settings.interfaces[(int)Inters.main], gameTelemetry, (int)Inters.main);

                // The slot gets the stored dev_index. If the slot already holds a device,
                // setEnableDevice returns at once, so repeated polls change nothing. A negative
                // dev_index clears the slot instead.
                setEnableDevice(Settings.interfaces[(int)Inters.main].dev_index, (int)Inters.main);
            }

            if (Settings.interfaces[(int)Inters.second].interfaceData != "" && Settings.interfaces[(int)Inters.second].interfaceData_msec != 0 &&
                Settings.interfaces[(int)Inters.second].comPort != "-" && Settings.interfaces[(int)Inters.second].comPort != "" &&
                Settings.interfaces[(int)Inters.second].dataBits != "-" && Settings.interfaces[(int)Inters.second].dataBits != "" &&
                Settings.interfaces[(int)Inters.second].bitsPerSec != "-" && Settings.interfaces[(int)Inters.second].bitsPerSec != "" &&
                Settings.interfaces[(int)Inters.second].stopBits != "-" && Settings.interfaces[(int)Inters.second].stopBits != "") {

                if (serialInterface1 == null)
                    serialInterface1 = new SerialInterface(Settings.interfaces[(int)Inters.second], gameTelemetry, (int)Inters.second);

                setEnableDevice(Settings.interfaces[(int)Inters.second].dev_index, (int)Inters.second);
            }

            if (Settings.interfaces[(int)Inters.third].interfaceData != "" && Settings.interfaces[(int)Inters.third].interfaceData_msec != 0 &&
                Settings.interfaces[(int)Inters.third].comPort != "-" && Settings.interfaces[(int)Inters.third].comPort != "" &&
                Settings.interfaces[(int)Inters.third].dataBits != "-" && Settings.interfaces[(int)Inters.third].dataBits != "" &&
                Settings.interfaces[(int)Inters.third].bitsPerSec != "-" && Settings.interfaces[(int)Inters.third].bitsPerSec != "" &&
                Settings.interfaces[(int)Inters.third].stopBits != "-" && Settings.interfaces[(int)Inters.third].stopBits != "") {

                if (serialInterface2 == null)
                    serialInterface2 = new SerialInterface(Settings.interfaces[(int)Inters.third], gameTelemetry, (int)Inters.third);

                setEnableDevice(Settings.interfaces[(int)Inters.third].dev_index, (int)Inters.third);
            }

            if (Settings.interfaces[(int)Inters.fourth].interfaceData != "" && Settings.interfaces[(int)Inters.fourth].interfaceData_msec != 0 &&
                Settings.interfaces[(int)Inters.fourth].comPort != "-" && Settings.interfaces[(int)Inters.fourth].comPort != "" &&
                Settings.interfaces[(int)Inters.fourth].dataBits != "-" && Settings.interfaces[(int)Inters.fourth].dataBits != "" &&
                Settings.interfaces[(int)Inters.fourth].bitsPerSec != "-" && Settings.interfaces[(int)Inters.fourth].bitsPerSec != "" &&
                Settings.interfaces[(int)Inters.fourth].stopBits != "-" && Settings.interfaces[(int)Inters.fourth].stopBits != "") {

                if (serialInterface3 == null)
                    serialInterface3 = new SerialInterface(Settings.interfaces[(int)Inters.fourth], gameTelemetry, (int)Inters.fourth);

                setEnableDevice(Settings.interfaces[(int)Inters.fourth].dev_index, (int)Inters.fourth);
            }

            if (Settings.interfaces[(int)Inters.fifth].interfaceData != "" && Settings.interfaces[(int)Inters.fifth].interfaceData_msec != 0 &&
               Settings.interfaces[(int)Inters.fifth].comPort != "-" && Settings.interfaces[(int)Inters.fifth].comPort != "" &&
               Settings.interfaces[(int)Inters.fifth].dataBits != "-" && Settings.interfaces[(int)Inters.fifth].dataBits != "" &&
               Settings.interfaces[(int)Inters.fifth].bitsPerSec != "-" && Settings.interfaces[(int)Inters.fifth].bitsPerSec != "" &&
               Settings.interfaces[(int)Inters.fifth].stopBits != "-" && Settings.interfaces[(int)Inters.fifth].stopBits != "") {

                if (serialInterface4 == null)
                    serialInterface4 = new SerialInterface(Settings.interfaces[(int)Inters.fifth], gameTelemetry, (int)Inters.fifth);

                setEnableDevice(Settings.interfaces[(int)Inters.fifth].dev_index, (int)Inters.fifth);
            }

            if (Settings.interfaces[(int)Inters.sixth].interfaceData != "" && Settings.interfaces[(int)Inters.sixth].interfaceData_msec != 0 &&
               Settings.interfaces[(int)Inters.sixth].comPort != "-" && Settings.interfaces[(int)Inters.sixth].comPort != "" &&
               Settings.interfaces[(int)Inters.sixth].dataBits != "-" && Settings.interfaces[(int)Inters.sixth].dataBits != "" &&
               Settings.interfaces[(int)Inters.sixth].bitsPerSec != "-" && Settings.interfaces[(int)Inters.sixth].bitsPerSec != "" &&
               Settings.interfaces[(int)Inters.sixth].stopBits != "-" && Settings.interfaces[(int)Inters.sixth].stopBits != "") {

                if (serialInterface5 == null)
                    serialInterface5 = new SerialInterface(Settings.interfaces[(int)Inters.sixth], gameTelemetry, (int)Inters.sixth);

                setEnableDevice(Settings.interfaces[(int)Inters.sixth].dev_index, (int)Inters.sixth);
            }

            if (Settings.interfaces[(int)Inters.seventh].interfaceData != "" && Settings.interfaces[(int)Inters.seventh].interfaceData_msec != 0 &&
                Settings.interfaces[(int)Inters.seventh].comPort != "-" && Settings.interfaces[(int)Inters.seventh].comPort != "" &&
                Settings.interfaces[(int)Inters.seventh].dataBits != "-" && Settings.interfaces[(int)Inters.seventh].dataBits != "" &&
                Settings.interfaces[(int)Inters.seventh].bitsPerSec != "-" && Settings.interfaces[(int)Inters.seventh].bitsPerSec != "" &&
                Settings.interfaces[(int)Inters.seventh].stopBits != "-" && Settings.interfaces[(int)Inters.seventh].stopBits != "") {

                if (serialInterface6 == null)
                    serialInterface6 = new SerialInterface(Settings.interfaces[(int)Inters.seventh], gameTelemetry, (int)Inters.seventh);

                setEnableDevice(Settings.interfaces[(int)Inters.seventh].dev_index, (int)Inters.seventh);
            }

            if (Settings.interfaces[(int)Inters.eighth].interfaceData != "" && Settings.interfaces[(int)Inters.eighth].interfaceData_msec != 0 &&
                Settings.interfaces[(int)Inters.eighth].comPort != "-" && Settings.interfaces[(int)Inters.eighth].comPort != "" &&
                Settings.interfaces[(int)Inters.eighth].dataBits != "-" && Settings.interfaces[(int)Inters.eighth].dataBits != "" &&
                Settings.interfaces[(int)Inters.eighth].bitsPerSec != "-" && Settings.interfaces[(int)Inters.eighth].bitsPerSec != "" &&
                Settings.interfaces[(int)Inters.eighth].stopBits != "-" && Settings.interfaces[(int)Inters.eighth].stopBits != "") {

                if (serialInterface7 == null) serialInterface7 = new SerialInterface(Settings.interfaces[(int)Inters.eighth], gameTelemetry, (int)Inters.eighth);
                setEnableDevice(Settings.interfaces[(int)Inters.eighth].dev_index, (int)Inters.eighth);
            }

            if (Settings.interfaces[(int)Inters.ninth].interfaceData != "" && Settings.interfaces[(int)Inters.ninth].interfaceData_msec != 0 &&
                Settings.interfaces[(int)Inters.ninth].comPort != "-" && Settings.interfaces[(int)Inters.ninth].comPort != "" &&
                Settings.interfaces[(int)Inters.ninth].dataBits != "-" && Settings.interfaces[(int)Inters.ninth].dataBits != "" &&
                Settings.interfaces[(int)Inters.ninth].bitsPerSec != "-" && Settings.interfaces[(int)Inters.ninth].bitsPerSec != "" &&
                Settings.interfaces[(int)Inters.ninth].stopBits != "-" && Settings.interfaces[(int)Inters.ninth].stopBits != "") {

                if (serialInterface8 == null) serialInterface8 = new SerialInterface(Settings.interfaces[(int)Inters.ninth], gameTelemetry, (int)Inters.ninth);
                setEnableDevice(Settings.interfaces[(int)Inters.ninth].dev_index, (int)Inters.ninth);
            }

            // Loads the stored model's data only when the caller asks for it and the model is in 0
            // to 4, so the once-a-second polls do not reload it.
            if (Settings.modelPlatform >= 0 && Settings.modelPlatform <= 4 && LoadDataFromSelectedModel)
                Settings.LoadDataFromSelectedModel();

            // Runs only when no 6DOF device has been seen and the device serial is not taken from
            // the null interface. It decides whether the main COM port is among the ports that
            // Settings reports for the null interface.
            if (!is6DofConnected && !Settings.deviceSerialInNullInterface) {
                string mainComPort = Settings.interfaces[(int)Inters.main].comPort;
                bool nullCovered = Settings.comPortsForNullInterface.Contains(mainComPort);
                if (serialInterface0 != null) {
                    int indDevice = -1;
                    if (Settings.modelPlatform >= 0 && Settings.modelPlatform <= 4) {
                        // modelPlatform maps to a device slot. Models 0 and 1 both use the
                        // ELVODEX main tile, and any other model from 2 to 4 uses modelPlatform -
                        // 1 (e.g. model 3 gives device index 2). Models outside 0..4 leave the
                        // slot untouched.
                        if (Settings.modelPlatform == (int)ModPl.plM2 || Settings.modelPlatform == (int)ModPl.plM2M4) indDevice = (int)Devs.D2main;
                        else indDevice = Settings.modelPlatform - 1;
                        // With the main port among those ports, the model's tile is lit for
                        // Inters.main; otherwise -1 releases the main slot. False keeps
                        // modelPlatform as it is. For example, modelPlatform 3 gives device index
                        // 2 unless 3 is one of the two plM2 values.
                        setEnableDevice((nullCovered ? indDevice : -1), (int)Inters.main, false);
                    }
                }
                // The warning label is shown only when the main port is not among the reported
                // ports and neither the wind device nor the belts device is marked connected.
                label77.Visible = !nullCovered && !veter && !remni;
                // button4 shows when the manual panel is open, or when ports were found but the
                // main port is not one of them.
                button4.Visible = manualDevicesPanel.Visible || (!nullCovered && !Settings.comPortsForNullInterface.Contains(mainComPort) && Settings.comPortsForNullInterface.Count > 0);
                // The user port combo is rebuilt only when the number of found ports changes. A
                // list with the same count but different ports keeps the old items.
                if (lastComPortsForNullInterface.Count != Settings.comPortsForNullInterface.Count) {
                    comUserCombo.Items.Clear();
                    foreach (string com in Settings.comPortsForNullInterface)
                        comUserCombo.Items.Add(com);
                    // The configured main port is added even if it was not found, so the combo can
                    // still show it, unless it is "-" or empty.
                    if (!comUserCombo.Items.Contains(mainComPort) && mainComPort != "-" && mainComPort != "")
                        comUserCombo.Items.Add(mainComPort);
                    comUserCombo.Text = mainComPort;
                    // A copy is stored, so later changes to Settings.comPortsForNullInterface show
                    // up as a count difference on the next poll.
                    lastComPortsForNullInterface = new List<string>(Settings.comPortsForNullInterface);
                }
                // Writes the found ports, or the not-found text, into label77 with the main
                // interface's caption.
                generateComPortString(label77, Settings.comPortsForNullInterface, (int)Inters.main);
            } else {
                label77.Visible = false;
            }
            setCheckDeviceSettings();
        }

        /// <summary>
        /// Polls about once a second until terminated is set. Device loading and checking are
        /// skipped while a game runs, but the delay still applies. Started from the UI thread in
        /// mainForm_Load, its awaits resume on that thread, so checkDevices can touch controls
        /// directly.
        /// </summary>
        public async void getDevices() {
            while (!terminated) {
                if (!gameRunning) {
                    await Settings.LoadConnectedDevices();
                    checkDevices(false);
                }
                await Task.Delay(1000);
            }
        }

        /// <summary>
        /// Records devIndex for interfaceIndex and lights that device's tile. A negative devIndex
        /// releases the slot and greys its tile again. With setModelPlatform true, lighting a
        /// platform tile also sets Settings.modelPlatform to the matching model. Belts and wind set
        /// or clear remni and veter, which checkDevices reads for label77.
        /// </summary>
        private void setEnableDevice(int devIndex, int interfaceIndex, bool setModelPlatform = true) {
            if (devIndex >= 0) {
                // A slot keeps the first device it gets until it is released with a negative
                // devIndex. A different device for an occupied slot is ignored.
                if (devicesIndexInInterface[interfaceIndex] != -1) return;
                devicesIndexInInterface[interfaceIndex] = devIndex;
                if (devIndex == (int)Devs.D2main) {
                    if (setModelPlatform)
                        Settings.modelPlatform = (int)ModPl.plM2;
                    dev1Picture.BackgroundImage = Resources.p_enabled;
                    dev1Label.ForeColor = Color.White;
                    dev1ImageButton.ForeColor = Color.FromArgb(64, 156, 250);
                }
                if (devIndex == (int)Devs.D3DOF) {
                    if (setModelPlatform)
                        Settings.modelPlatform = (int)ModPl.plM3;
                    dev2Picture.BackgroundImage = Resources.p_enabled;
                    dev2Label.ForeColor = Color.White;
                    dev2ImageButton.ForeColor = Color.FromArgb(64, 156, 250);
                }
                if (devIndex == (int)Devs.D4DOF) {
                    if (setModelPlatform)
                        Settings.modelPlatform = (int)ModPl.plM4;
                    dev3Picture.BackgroundImage = Resources.p_enabled;
                    dev3Label.ForeColor = Color.White;
                    dev3ImageButton.ForeColor = Color.FromArgb(64, 156, 250);
                }
                // is6DofConnected is set by the first slot that reports D6DOF. The tile and the
                // plM6 model come only once slots second to seventh all hold D6DOF, so the call
                // that fills the last of those six slots lights it.
                if (devIndex == (int)Devs.D6DOF) {
                    is6DofConnected = true;
                    if (devicesIndexInInterface[((int)Inters.second)] == ((int)Devs.D6DOF) && devicesIndexInInterface[((int)Inters.third)] == ((int)Devs.D6DOF) &&
                        devicesIndexInInterface[((int)Inters.fourth)] == ((int)Devs.D6DOF) && devicesIndexInInterface[(int)Inters.fifth] == ((int)Devs.D6DOF) &&
                        devicesIndexInInterface[(int)Inters.sixth] == ((int)Devs.D6DOF) && devicesIndexInInterface[(int)Inters.seventh] == ((int)Devs.D6DOF)) {
                        if (setModelPlatform)
                            Settings.modelPlatform = (int)ModPl.plM6;
                        dev4Picture.BackgroundImage = Resources.p_enabled;
                        dev4Label.ForeColor = Color.White;
                        dev4ImageButton.ForeColor = Color.FromArgb(64, 156, 250);
                    }
                }
                if (devIndex == (int)Devs.Dbelts) {
                    remni = true;
                    dev5Picture.BackgroundImage = Resources.r_enabled;
                    dev5Label.ForeColor = Color.White;
                    dev5ImageButton.ForeColor = Color.FromArgb(64, 156, 250);
                }
                if (devIndex == (int)Devs.Dwind) {
                    veter = true;
                    dev6Picture.BackgroundImage = Resources.v_enabled;
                    dev6Label.ForeColor = Color.White;
                    dev6ImageButton.ForeColor = Color.FromArgb(64, 156, 250);
                }
            } else {
                // Releasing an empty slot does nothing. Otherwise the device that was in the slot
                // decides which tile is greyed.
                if (devicesIndexInInterface[interfaceIndex] == -1) return;
                int dev = devicesIndexInInterface[interfaceIndex];
                devicesIndexInInterface[interfaceIndex] = -1;
                if (dev == (int)Devs.D2main) {
                    dev1Picture.BackgroundImage = Resources.p_notenabled;
                    dev1Label.ForeColor = Color.FromArgb(74, 80, 96);
                    dev1ImageButton.ForeColor = Color.FromArgb(66, 73, 97);
                }
                if (dev == (int)Devs.D3DOF) {
                    dev2Picture.BackgroundImage = Resources.p_notenabled;
                    dev2Label.ForeColor = Color.FromArgb(74, 80, 96);
                    dev2ImageButton.ForeColor = Color.FromArgb(66, 73, 97);
                }
                if (dev == (int)Devs.D4DOF) {
                    dev3Picture.BackgroundImage = Resources.p_notenabled;
                    dev3Label.ForeColor = Color.FromArgb(74, 80, 96);
                    dev3ImageButton.ForeColor = Color.FromArgb(66, 73, 97);
                }
                if (dev == (int)Devs.D6DOF) {
                    dev4Picture.BackgroundImage = Resources.p_notenabled;
                    dev4Label.ForeColor = Color.FromArgb(74, 80, 96);
                    dev4ImageButton.ForeColor = Color.FromArgb(66, 73, 97);
                }
                if (dev == (int)Devs.Dbelts) {
                    remni = false;
                    dev5Picture.BackgroundImage = Resources.r_notenabled;
                    dev5Label.ForeColor = Color.FromArgb(74, 80, 96);
                    dev5ImageButton.ForeColor = Color.FromArgb(66, 73, 97);
                }
                if (dev == (int)Devs.Dwind) {
                    veter = false;
                    dev6Picture.BackgroundImage = Resources.v_notenabled;
                    dev6Label.ForeColor = Color.FromArgb(74, 80, 96);
                    dev6ImageButton.ForeColor = Color.FromArgb(66, 73, 97);
                }
            }
        }

        /// <summary>
        /// Ticks the model checkbox that matches Settings.modelPlatform. It never unticks a box,
        /// and a value that matches none of the five models leaves every box as it is.
        /// </summary>
        private void setCheckDeviceSettings() {
            if (Settings.modelPlatform == (int)ModPl.plM2 && !model2DofCheck.Checked)
                model2DofCheck.Checked = true;
            if (Settings.modelPlatform == (int)ModPl.plM2M4 && !model2DoftlCheck.Checked)
                model2DoftlCheck.Checked = true;
            if (Settings.modelPlatform == (int)ModPl.plM3 && !model3DofCheck.Checked)
                model3DofCheck.Checked = true;
            if (Settings.modelPlatform == (int)ModPl.plM4 && !model4DofCheck.Checked)
                model4DofCheck.Checked = true;
            if (Settings.modelPlatform == (int)ModPl.plM6 && !model6DofCheck.Checked)
                model6DofCheck.Checked = true;
        }

        private void checkBox1_CheckedChanged(object sender, EventArgs e) {

        }

        /// <summary>
        /// With no object passed, the fields go into Settings.interfaces[index], settings are
        /// saved, and that slot's serial port is restarted, freed or created. With an object
        /// passed, the form is only copied into it, with no save and no port change.
        /// </summary>
        private void saveInterfaceData(int index, InterfaceSerialData interfaceSerialData = null) {
            bool mainSave = false;
            if (interfaceSerialData == null) {
                interfaceSerialData = Settings.interfaces[index];
                mainSave = true;
            }
            interfaceSerialData.comPort = comCombo.Text;
            interfaceSerialData.bitsPerSec = bitsCombo.Text;
            interfaceSerialData.dataBits = dataCombo.Text;
            interfaceSerialData.stopBits = stopCombo.Text;
            interfaceSerialData.startUp = startupText.Text;
            interfaceSerialData.interfaceData = interfaceText.Text;
            interfaceSerialData.shutDown = shutdownText.Text;

            // HID
            interfaceSerialData.Vid1 = vidText.Text.Trim();
            // The HID identifiers and serial number are trimmed so that stray spaces typed in the
            // text boxes are not stored.
            interfaceSerialData.Vid2 = vidText2.Text.Trim();
            interfaceSerialData.Vid3 = vidText3.Text.Trim();
            interfaceSerialData.Pid1 = pidText.Text.Trim();
            interfaceSerialData.Pid2 = pidText2.Text.Trim();
            interfaceSerialData.Pid3 = pidText3.Text.Trim();
            interfaceSerialData.SerialNumber = serNumberText.Text.Trim();

            // "-" in either period combo is stored as 0, which checkDevices treats as not
            // configured. Any other text must be a whole number, or Convert.ToInt32 throws.
            interfaceSerialData.interfaceData_msec = interfaceMsCombo.Text == "-" ? 0 : Convert.ToInt32(interfaceMsCombo.Text);
            interfaceSerialData.shutDown_msec = shutdownMsCombo.Text == "-" ? 0 : Convert.ToInt32(shutdownMsCombo.Text);
            if (mainSave) {
                // Choosing "-" as the port resets the model to none before Settings.Save, so the
                // reset is saved too.
                if (comCombo.Text == "-")
                    Settings.modelPlatform = (int)ModPl.plNone;
                Settings.Save();
                if (index == (int)Inters.main) {
                    if (serialInterface0 != null) {
                        serialInterface0.stopComPort();
                        // Sleeps 50 ms on the calling thread between closing the port and freeing
                        // or reopening it.
                        Thread.Sleep(50);
                        // If any serial field is "-", the interface is freed and set to null so
                        // that checkDevices or the next save can rebuild it. Otherwise it restarts
                        // with the new values. Interfaces 1-8 below do the same.
                        if (comCombo.Text == "-" || bitsCombo.Text == "-" || dataCombo.Text == "-" || stopCombo.Text == "-") {
                            serialInterface0.Free(); serialInterface0 = null;
                        } else serialInterface0.startComPort(true, true);
                    } else if (comCombo.Text != "-" && bitsCombo.Text != "-" && dataCombo.Text != "-" && stopCombo.Text != "-")
                        serialInterface0 = new SerialInterface(Settings.interfaces[(int)Inters.main], gameTelemetry, (int)Inters.main);

                    // After the main port is reopened, the model's device tile is lit without
                    // changing modelPlatform. This uses the same mapping as in checkDevices, where
                    // plM2 and plM2M4 both go to the ELVODEX main tile.
                    if (!Settings.deviceSerialInNullInterface) {
                        if (serialInterface0 != null && serialInterface0.isComPortWasOpened()) {
                            int indDevice = -1;
                            if (Settings.modelPlatform >= 0 && Settings.modelPlatform <= 4) {
                                if (Settings.modelPlatform == (int)ModPl.plM2 || Settings.modelPlatform == (int)ModPl.plM2M4) indDevice = (int)Devs.D2main;
                                else indDevice = Settings.modelPlatform - 1;
                                setEnableDevice(indDevice, (int)Inters.main, false);
                            }
                        }
                    }
                }
                // Interfaces second to ninth repeat the main logic without lighting a device tile.
                // checkDevices lights their tiles on its next poll.
                if (index == (int)Inters.second) {
                    if (serialInterface1 != null) {
                        serialInterface1.stopComPort();
                        Thread.Sleep(50);
                        if (comCombo.Text == "-" || bitsCombo.Text == "-" || dataCombo.Text == "-" || stopCombo.Text == "-")
                        { serialInterface1.Free(); serialInterface1 = null; }
                        else serialInterface1.startComPort(true, true);
                    } else if (comCombo.Text != "-" && bitsCombo.Text != "-" && dataCombo.Text != "-" && stopCombo.Text != "-")
                        serialInterface1 = new SerialInterface(Settings.interfaces[(int)Inters.second], gameTelemetry, (int)Inters.second);
                }
                if (index == (int)Inters.third) {
                    if (serialInterface2 != null) {
                        serialInterface2.stopComPort();
                        Thread.Sleep(50);
                        if (comCombo.Text == "-" || bitsCombo.Text == "-" || dataCombo.Text == "-" || stopCombo.Text == "-")
                        { serialInterface2.Free(); serialInterface2 = null; }
                        else serialInterface2.startComPort(true, true);
                    } else if (comCombo.Text != "-" && bitsCombo.Text != "-" && dataCombo.Text != "-" && stopCombo.Text != "-")
                        serialInterface2 = new SerialInterface(Settings.interfaces[(int)Inters.third], gameTelemetry, (int)Inters.third);
                }
                if (index == (int)Inters.fourth) {
                    if (serialInterface3 != null) {
                        serialInterface3.stopComPort();
                        Thread.Sleep(50);
                        if (comCombo.Text == "-" || bitsCombo.Text == "-" || dataCombo.Text == "-" || stopCombo.Text == "-")
                        { serialInterface3.Free(); serialInterface3 = null; }
                        else serialInterface3.startComPort(true, true);
                    } else if (comCombo.Text != "-" && bitsCombo.Text != "-" && dataCombo.Text != "-" && stopCombo.Text != "-")
                        serialInterface3 = new SerialInterface(Settings.interfaces[(int)Inters.fourth], gameTelemetry, (int)Inters.fourth);
                }
                if (index == (int)Inters.fifth) {
                    if (serialInterface4 != null) {
                        serialInterface4.stopComPort();
                        Thread.Sleep(50);
                        if (comCombo.Text == "-" || bitsCombo.Text == "-" || dataCombo.Text == "-" || stopCombo.Text == "-")
                        { serialInterface4.Free(); serialInterface4 = null; }
                        else serialInterface4.startComPort(true, true);
                    } else if (comCombo.Text != "-" && bitsCombo.Text != "-" && dataCombo.Text != "-" && stopCombo.Text != "-")
                        serialInterface4 = new SerialInterface(Settings.interfaces[(int)Inters.fifth], gameTelemetry, (int)Inters.fifth);
                }
                if (index == (int)Inters.sixth) {
                    if (serialInterface5 != null) {
                        serialInterface5.stopComPort();
                        Thread.Sleep(50);
                        if (comCombo.Text == "-" || bitsCombo.Text == "-" || dataCombo.Text == "-" || stopCombo.Text == "-")
                        { serialInterface5.Free(); serialInterface5 = null; }
                        else serialInterface5.startComPort(true, true);
                    } else if (comCombo.Text != "-" && bitsCombo.Text != "-" && dataCombo.Text != "-" && stopCombo.Text != "-")
                        serialInterface5 = new SerialInterface(Settings.interfaces[(int)Inters.sixth], gameTelemetry, (int)Inters.sixth);
                }
                if (index == (int)Inters.seventh) {
                    if (serialInterface6 != null) {
                        serialInterface6.stopComPort();
                        Thread.Sleep(50);
                        if (comCombo.Text == "-" || bitsCombo.Text == "-" || dataCombo.Text == "-" || stopCombo.Text == "-")
                        { serialInterface6.Free(); serialInterface6 = null; }
                        else serialInterface6.startComPort(true, true);
                    } else if (comCombo.Text != "-" && bitsCombo.Text != "-" && dataCombo.Text != "-" && stopCombo.Text != "-")
                        serialInterface6 = new SerialInterface(Settings.interfaces[(int)Inters.seventh], gameTelemetry, (int)Inters.seventh);
                }
                if (index == (int)Inters.eighth) {
                    if (serialInterface7 != null) {
                        serialInterface7.stopComPort();
                        Thread.Sleep(50);
                        if (comCombo.Text == "-" || bitsCombo.Text == "-" || dataCombo.Text == "-" || stopCombo.Text == "-")
                        { serialInterface7.Free(); serialInterface7 = null; }
                        else serialInterface7.startComPort(true, true);
                    } else if (comCombo.Text != "-" && bitsCombo.Text != "-" && dataCombo.Text != "-" && stopCombo.Text != "-")
                        serialInterface7 = new SerialInterface(Settings.interfaces[(int)Inters.eighth], gameTelemetry, (int)Inters.eighth);
                }
                if (index == (int)Inters.ninth) {
                    if (serialInterface8 != null) {
                        serialInterface8.stopComPort();
                        Thread.Sleep(50);
                        if (comCombo.Text == "-" || bitsCombo.Text == "-" || dataCombo.Text == "-" || stopCombo.Text == "-")
                        { serialInterface8.Free(); serialInterface8 = null; }
                        else serialInterface8.startComPort(true, true);
                    } else if (comCombo.Text != "-" && bitsCombo.Text != "-" && dataCombo.Text != "-" && stopCombo.Text != "-")
                        serialInterface8 = new SerialInterface(Settings.interfaces[(int)Inters.ninth], gameTelemetry, (int)Inters.ninth);
                }
            }
        }

        /// <summary>
        /// Joins the port names with "COM" removed, split by " / ", and shows them in green after
        /// the interface's caption. For example ["COM3", "COM12"] with index 0 gives
        /// comDeviceLab[0] + " - 3 / 12". An empty list shows the not-found text in red.
        /// </summary>
        private void generateComPortString(Label lab, List<string> portNames, int index) {
            if (portNames.Count > 0) {
                string portNumbers = portNames[0].Replace("COM", "");
                for (int i = 1; i < portNames.Count; i++)
                    portNumbers += (" / " + portNames[i].Replace("COM", ""));
                lab.ForeColor = Color.LimeGreen;
                // The ninth interface uses the caption of the eighth.
                if (index == (int)Inters.ninth)
                    index = (int)Inters.eighth;
                lab.Text = Settings.language.comDeviceLab[index] + " - " + portNumbers;
            } else {
                lab.ForeColor = Color.Red;
                lab.Text = Settings.language.notFoundDevice;
            }
        }

    }
}
