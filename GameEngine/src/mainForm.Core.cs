/*
 * Sets up the core of the main window and its tray icon. The constructor configures tooltips, runs
 * readData to decode a data file into the fields the admin password check uses, and records the
 * culture's decimal separator in Settings before any control exists. Tray menu items and a hidden
 * logo gesture lead to handlers that open the window, switch expert mode, unlock admin mode behind
 * a password dialog limited to three failures, or exit. HTTP calls to versionInfoForm.updateServer
 * check the version, fetch release notes and download an installer, returning to the UI thread
 * through Invoke. Telemetry start and stop events lock or unlock the interface and pass the game
 * to each serial interface field that is not null.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Text;
using System.Threading.Tasks;
using System.Windows.Forms;
using System.IO;
using System.Net.Http;
using System.Threading;
using System.Net.Mime;
using System.Diagnostics;

namespace GameEngine
{
    public partial class mainForm : Form
    {
        ToolTip toolTipGame = new ToolTip();
        public ToolTip toolTipPatch = new ToolTip();
        public ToolTip toolTipDescGame = new ToolTip();
        /// <summary>
        /// The constructor fills this list with 21 tooltips set up like the three above, so the
        /// valid indexes after construction are 0 to 20.
        /// </summary>
        public List<ToolTip> toolTips = new List<ToolTip>();

        List<Plugin> plugins = new List<Plugin>();
        /// <summary>
        /// Set by readData to the last ten characters of the decoded data string.
        /// </summary>
        string name = "";
        /// <summary>
        /// Set by readData to three characters of the decoded string, starting at index 5.
        /// </summary>
        string str2 = "";
        bool proVersion = false;

        bool loadStartData = false;

        tuningForm tuningForm = null;

        public SerialInterface serialInterface0 = null;
        public SerialInterface serialInterface1 = null;
        public SerialInterface serialInterface2 = null;
        public SerialInterface serialInterface3 = null;
        public SerialInterface serialInterface4 = null;
        public SerialInterface serialInterface5 = null;
        public SerialInterface serialInterface6 = null;

        public SerialInterface serialInterface7 = null;
        public SerialInterface serialInterface8 = null;

        GameTelemetry gameTelemetry = null;

        public ContextMenu contextMenu1 = new ContextMenu();
        public NotifyIcon notifyIcon1 = new NotifyIcon();

        /// <summary>
        /// Holds the password that menuItemAdminMode_Click compares against. It is filled by
        /// readData.
        /// </summary>
        string str = "";
        Color checkColorDeviceSetting = Color.DodgerBlue;
        Color checkColor = Color.DodgerBlue;
        Color uncheckColor = Color.White;
        /// <summary>
        /// Counts wrong admin passwords across every call. Once it reaches 3,
        /// menuItemAdminMode_Click returns at once.
        /// </summary>
        int ic = 0;

        string versionInfo = "";

        bool adminMode = false;
        bool gameRunning = false;

        bool userChangeAxis = true;

        List<int> redIndexesGameCombo = new List<int>();

        bool isNeedTrial = false;

        int[] devicesInInterfaces = new int[] { 0, 0, 0, 0, 0, 0, 0, 0 };

        List<string> lastComPortsForNullInterface = new List<string>();

        int coun = 0;

        bool is6DofConnected = false;

        bool veter = false;
        bool remni = false;

        int[] devicesIndexInInterface = new int[9];

        List<Image> helpGameImages = new List<Image>();

        public presetsForm presetsForm = null;

        bool isLoaded = false;
        bool enExpertMode = false;

        waitingForm waitingForm = null;

        int mouseMovedDesc = -1;

        Image mainRedirectButton_BackgroundImage = null;
        bool mainMouseDown = false;
        Point mouseDownPoint = default(Point);

        public mainForm()
        {
            // 5000000 ms is about 83 minutes, so in practice a tooltip stays up for as long as the
            // pointer rests on its control.
            toolTipGame.AutoPopDelay = toolTipDescGame.AutoPopDelay = toolTipPatch.AutoPopDelay = 5000000;
            toolTipGame.InitialDelay = toolTipDescGame.InitialDelay = toolTipPatch.InitialDelay = 500;
            toolTipGame.ReshowDelay = toolTipDescGame.ReshowDelay = toolTipPatch.ReshowDelay = 500;
            toolTipDescGame.ShowAlways = toolTipPatch.ShowAlways = toolTipGame.ShowAlways = true;

            // Builds 21 more tooltips with the same timing, for the shared toolTips list.
            for (int tt = 0; tt < 21; tt ++)
            {
                ToolTip tooltip = new ToolTip();
                tooltip.AutoPopDelay = 5000000;
                tooltip.InitialDelay = 500;
                tooltip.ReshowDelay = 500;
                tooltip.ShowAlways = true;
                toolTips.Add(tooltip);
            }

            // Runs before InitializeComponent, so it can use no controls. If the SetUp\dt file
            // cannot be read, File.ReadAllBytes throws and construction of the form fails.
            readData();

            // Stays false unless parsing "1.1234" succeeds. A failed parse is taken to mean that
            // the culture uses a comma.
            bool pointSeparator = false;
            try
            {
                // Float allows no group separator, so a culture that groups with a point throws too.
                double.Parse("1.1234", System.Globalization.NumberStyles.Float);
                MLog.Log("Decimal_separator - point", MLog.LogType.INFO);
                pointSeparator = true;
            }
            catch
            {
                MLog.Log("Decimal_separator - comma", MLog.LogType.INFO);
            }
            
            // Published through Settings before the controls are created, so everything built
            // afterwards can read the detected separator.
            Settings.pointSeparator = pointSeparator;

            InitializeComponent();

            // The track controls exist only after InitializeComponent, so their Init calls must
            // come after it.
            pitchTestTrack.Init();
            rollTestTrack.Init();
            yawTestTrack.Init();
            surgeTestTrack.Init();
            swayTestTrack.Init();
            heaveTestTrack.Init();

            windCoefAlwaysTrack.Init();
            windCoefTrack.Init();
            windPorogTrack.Init();

            axisButton.SetActive(true);
            axisAButton.SetActive(true);

            // Captures the designer layout positions of the five description buttons into
            // desc1Left to desc5Left.
            desc1Left = descGameButton1.Left;
            desc2Left = descGameButton2.Left;
            desc3Left = descGameButton3.Left;
            desc4Left = descGameButton4.Left;
            desc5Left = descGameButton5.Left;

            // Registered last, so Settings.mainForm refers to a form whose constructor has
            // finished its setup.
            Settings.mainForm = this;
        }

        /// <summary>
        /// Shows messageBoxForm modally with localized OK and Cancel captions and blocks until the
        /// user closes it. Because the method is static, code can call it without a form instance.
        /// </summary>
        public static void MessageBoxShow(string text)
        {
            messageBoxForm form = new messageBoxForm(1, Settings.language.okText, Settings.language.cancelText, text);
            form.ShowDialog();
        }

        /// <summary>
        /// Fetches version.ini from the update server and compares it with the version shown in
        /// label60. If they differ, label75 becomes visible. Any failure, including a non-success
        /// status, is logged and leaves label75 as it was.
        /// </summary>
        private async Task checkNewVersion()
        {
            try
            {
                using HttpClient httpClient = new HttpClient();
                // The timeout is 5000 seconds, so a stalled server keeps this await pending for a
                // long time rather than failing quickly.
                httpClient.Timeout = TimeSpan.FromSeconds(5000);
                httpClient.BaseAddress = new Uri(versionInfoForm.updateServer);

                HttpRequestMessage request = new HttpRequestMessage(HttpMethod.Get, "version.ini");
                var response = await httpClient.SendAsync(request);
                // An error page is no version: it throws and is logged below.
                response.EnsureSuccessStatusCode();
                string serverVersion = await response.Content.ReadAsStringAsync();
                MLog.Log("Ver: " + serverVersion, MLog.LogType.INFO);

                // Both sides are trimmed, and "Ver." is removed from the label. For example, a
                // label of "Ver. 2.1" becomes "2.1", and a server body of "2.1\r\n" trims to
                // "2.1". They match, so the label stays hidden.
                if (serverVersion.Trim() != label60.Text.Replace("Ver.", "").Trim())
                {
                    label75.Visible = true;
                }
            }
            catch (Exception ex)
            {
                MLog.Log("Ver_error: " + ex.ToString(), MLog.LogType.ERROR);
            }
        }

        private async Task getInfoVersion()
        {
            try
            {
                // Cleared before the request, so any failure below leaves versionInfo empty
                // instead of holding text from an earlier call.
                versionInfo = "";
                using HttpClient httpClient = new HttpClient();
                httpClient.Timeout = TimeSpan.FromSeconds(5000);
                httpClient.BaseAddress = new Uri(versionInfoForm.updateServer);

                HttpRequestMessage request = new HttpRequestMessage(HttpMethod.Get, "version_info.txt");
                var response = await httpClient.SendAsync(request);
                response.EnsureSuccessStatusCode();
                // Reads raw bytes and decodes them as UTF-8 itself, whatever charset the response
                // declares.
                byte[] res = await response.Content.ReadAsByteArrayAsync();
                versionInfo = Encoding.UTF8.GetString(res);
                MLog.Log("Ver_info: " + versionInfo, MLog.LogType.INFO);
            }
            catch (Exception ex)
            {
                MLog.Log("Ver_info_error: " + ex.ToString(), MLog.LogType.ERROR);
            }
        }

        /// <summary>
        /// Starts a thread-pool task and returns at once. The task streams the installer into the
        /// SetUp folder beside the executable, then on the UI thread closes waitingForm, launches
        /// the installer and exits the application. Both the success path and the failure path call
        /// waitingForm.Close, so waitingForm must already be set.
        /// </summary>
        private void downloadInstaller()
        {
            Task.Run(() =>
            {
                using (HttpClient httpClient = new HttpClient())
                {
                    try
                    {
                        httpClient.Timeout = TimeSpan.FromSeconds(20000);
                        httpClient.BaseAddress = new Uri(versionInfoForm.updateServer);

                        var task = httpClient.GetStreamAsync("install_ELVODEX_Center.exe");
                        // Result blocks the worker thread until the stream is available. A network
                        // or HTTP failure arrives as an AggregateException and is caught by the
                        // outer catch.
                        using (var response = task.Result)
                        {
                            // FileMode.Create overwrites any earlier installer. If the SetUp
                            // folder does not exist, this throws into the outer catch.
                            using (var fs = new FileStream(Path.GetDirectoryName(Application.ExecutablePath) + "\\SetUp\\install_ELVODEX_Center.exe", FileMode.Create))
                            {
                                response.CopyTo(fs);
                            }
                        }
                        try
                        {
                            // Invoke moves the work to the UI thread. The order is: close the wait
                            // window, start the installer process, then run the exit handler so
                            // this application shuts down.
                            Invoke((MethodInvoker)delegate ()
                            {
                                waitingForm.Close();
                                System.Diagnostics.Process.Start(Path.GetDirectoryName(Application.ExecutablePath) + "\\SetUp\\install_ELVODEX_Center.exe");
                                menuItemExit_Click(null, null);
                            });
                        }
                        catch (Exception ex)
                        {
                            MLog.Log("downloadInstaller_error: " + ex.ToString(), MLog.LogType.ERROR);
                        }
                    }
                    catch (Exception ex)
                    {
                        MLog.Log("downloadInstaller_error: " + ex.ToString(), MLog.LogType.ERROR);
                        // On failure, the wait window is closed on the UI thread before the error
                        // message is shown.
                        try
                        {
                            Invoke((MethodInvoker)delegate ()
                            {
                                waitingForm.Close();
                            });
                        }
                        catch (Exception exs)
                        {
                            MLog.Log("downloadInstaller_error: " + exs.ToString(), MLog.LogType.ERROR);
                        }
                        MessageBoxShow("Ошибка");
                    }
                }
            });
        }

        private double GetValueFromSpeedString(string s)
        {
            int n = s.IndexOf(",");
            if (n != -1)
            {
                try
                {
                    return Convert.ToDouble(s.Substring(n + 1, s.Length - n - 1).Trim());
                }
                catch
                {
                }
            }
            return 0.0;
        }

        /// <summary>
        /// The order of the Add calls fixes the item indexes: 0 Open, 1 Tuning center, 2 Admin
        /// mode, 3 Expert mode, 4 Exit. The handlers below rely on these indexes. Items 1, 2 and 3
        /// start hidden. Admin login reveals 1 and 3, while item 2 is reached through the logo
        /// clicks in pictureBox1_Click.
        /// </summary>
        public void createIconMenuStructure()
        {
            contextMenu1.MenuItems.Add(Settings.language.Menu_Open_GameEngine);
            contextMenu1.MenuItems.Add(Settings.language.Menu_Tuning_center);
            contextMenu1.MenuItems.Add(Settings.language.Menu_Admin_mode);
            contextMenu1.MenuItems.Add(Settings.language.Menu_Expert_mode);
            contextMenu1.MenuItems.Add(Settings.language.Menu_Exit);
            notifyIcon1.Icon = this.Icon;
            notifyIcon1.Text = "ELVODEX Center";
            notifyIcon1.Visible = true;
            contextMenu1.MenuItems[0].Click += new System.EventHandler(menuItemOpen_Click);
            contextMenu1.MenuItems[1].Click += new System.EventHandler(menuItemTuningCenter_Click);
            contextMenu1.MenuItems[2].Click += new System.EventHandler(menuItemAdminMode_Click);
            contextMenu1.MenuItems[3].Click += new System.EventHandler(menuItemExpertMode_Click);
            contextMenu1.MenuItems[4].Click += new System.EventHandler(menuItemExit_Click);
            contextMenu1.MenuItems[1].Visible = false;
            contextMenu1.MenuItems[3].Visible = false;
            contextMenu1.MenuItems[2].Visible = false;
            notifyIcon1.DoubleClick += new System.EventHandler(notifyIcon1_DoubleClick);
            notifyIcon1.ContextMenu = contextMenu1;
        }

        /// <summary>
        /// XORs the first length bytes of the array in place with a repeating 22-byte key, so the
        /// caller's array is changed. It then reads the result as UTF-16 and returns eight
        /// characters taken from fixed positions followed by the last ten characters. The decoded
        /// string must have at least 86 characters, or the indexing throws.
        /// </summary>
        public string dc(byte[] bytes, int length)
        {
            byte[] m = Encoding.ASCII.GetBytes("XOR_KEY_PLACEHOLDER_22");
            for (int i = 0; i < length; i++)
            {
                // This is i modulo 22 written out. For example, i = 45 gives 45 - 22 * 2 = 1.
                int ix = i - 22 * (i / 22);
                bytes[i] ^= m[ix];
            }
            string str2 = Encoding.Unicode.GetString(bytes);
            // The result always has 18 characters: 8 picked characters, then a 10-character tail.
            // readData relies on this layout.
            return str2[2].ToString() + str2[5].ToString() + str2[10].ToString() + str2[12].ToString() + str2[8].ToString() + str2[63].ToString() + str2[69].ToString() + str2[85].ToString() + str2.Substring(str2.Length - 10, 10);
        }

        /// <summary>
        /// Splits the 18 characters from dc into name (the last ten), str2 (indexes 5 to 7) and str
        /// (the first five).
        /// </summary>
        private void readData()
        {
            byte[] datas = File.ReadAllBytes(Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath) + "\\SetUp\\dt");
            str = dc(datas, datas.Length);
            name = str.Substring(str.Length - 10, 10);
            str2 = str.Substring(5, 3);
            str = str.Substring(0, 5);
            // The value that menuItemAdminMode_Click compares against is this literal, which
            // replaces the five characters taken just above.
            str = "ADMIN_PASSWORD_PLACEHOLDER";
        }

        private void notifyIcon1_DoubleClick(object sender, EventArgs e)
        {
            Visible = true;
            this.WindowState = FormWindowState.Normal;
        }

        /// <summary>
        /// If admin mode is off, this first shows the login dialog. The tuning window opens through
        /// button1_Click only if that login succeeded. Cancelling or failing leaves it closed.
        /// </summary>
        private void menuItemTuningCenter_Click(object sender, EventArgs e)
        {
            if (!adminMode)
                menuItemAdminMode_Click(sender, e);
            if (adminMode)
                button1_Click(sender, e);
        }

        /// <summary>
        /// Switches modeCombo between index 0 and index 1. The menu caption, button6 and
        /// mayDeletePatchCheck follow the new index.
        /// </summary>
        private void menuItemExpertMode_Click(object sender, EventArgs e)
        {
            if (modeCombo.SelectedIndex == 0)
            {
                contextMenu1.MenuItems[3].Text = Settings.language.Menu_No_Expert_mode;
                mayDeletePatchCheck.Visible = button6.Visible = false;
                modeCombo.SelectedIndex = 1;
            }
            else
            {
                contextMenu1.MenuItems[3].Text = Settings.language.Menu_Expert_mode;
                button6.Visible = true;
                // The delete-patch checkbox comes back only while the patch button shows its
                // delete caption.
                if (patchGameButton.Text == "Удалить")
                    mayDeletePatchCheck.Visible = true;
                modeCombo.SelectedIndex = 0;
            }
        }

        int countForAdminWindow = 0;
        int lastTickForAdmin = 0;

        private void pictureBox1_Click(object sender, EventArgs e)
        {
            // Five clicks on the logo, each within a second of the last, open the admin password window.
            countForAdminWindow = Environment.TickCount - lastTickForAdmin < 1000 ? countForAdminWindow + 1 : 1;
            // The count restarts at 1 whenever the gap is 1000 ms or more. For example, clicks at
            // 0, 400, 900, 1300 and 1800 ms reach 5 on the fifth click, but a pause of 1200 ms
            // anywhere starts the count over.
            lastTickForAdmin = Environment.TickCount;
            if (countForAdminWindow == 5)
            {
                // Reset here, so another five quick clicks are needed to open the dialog again.
                countForAdminWindow = 0;
                menuItemAdminMode_Click(sender, e);
            }
        }

        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Shows the password dialog again after each wrong entry, until the password is correct,
        /// the dialog is cancelled, or ic reaches 3. Because ic is a field, failures add up across
        /// calls, and after the third one this method does nothing.
        /// </summary>
        private void menuItemAdminMode_Click(object sender, EventArgs e)
        {
            if (ic == 3)
                return;

            while (true)
            {
                interPasswordForm pasForm = new interPasswordForm();
                Settings.language.LoadLanguageToEnterPasswordForm(pasForm);
                if (pasForm.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                {
                    // The check is an exact, case-sensitive string comparison with str.
                    if (pasForm.passwordText.Text == str)
                    {
                        label86.Visible = shutdownCentNumeric.Visible = label76.Visible = serNumberText.Visible = presetsCombo.Visible = createPresetButton.Visible = resetPresetButton.Visible = interfaceText.Visible =
                        interfaceMsCombo.Visible = label6.Visible = bitsCombo.Visible = dataCombo.Visible = stopCombo.Visible = label2.Visible = label3.Visible = label4.Visible = label71.Visible = label72.Visible =
                        vidText.Visible = pidText.Visible = vidText2.Visible = pidText2.Visible = vidText3.Visible = pidText3.Visible = true;
                        gameCombo.Items[0] = "-";
                        patchGameButton.Visible = false;
                        mayDeletePatchCheck.Visible = true;

                        // These buttons copy groupBox1's current visibility instead of being
                        // forced on.
                        interface0Button.Visible = interface1Button.Visible = interface2Button.Visible = interface3Button.Visible = interface4Button.Visible = interface5Button.Visible = interface6Button.Visible =
                        interface7Button.Visible = interface8Button.Visible = groupBox1.Visible;

                        // Sets fixed coordinates for the admin layout of the interface group box.
                        groupBox1.Top = 114;
                        groupBox1.Height = 160;
                        groupBox1.Width = 741;

                        devicesPanel.Visible = false;

                        interfaceSettingsButton.Visible = true;
                        contextMenu1.MenuItems[1].Visible = true;
                        contextMenu1.MenuItems[3].Visible = true;

                        label73.Visible = true;

                        interfacePanel.Top = 86;

                        logCheck.Visible = label78.Visible = true;

                        MLog.Log("AdminMode", MLog.LogType.INFO);
                        adminMode = true;

                        // Runs the interface 0 handler and the game selection handler with null
                        // arguments, as if the user had chosen them, so the newly shown controls
                        // reflect that state.
                        interface0Button_Click(null, null);
                        gameCombo_SelectedValueChanged(null, null);

                        break;
                    }
                    else
                    {
                        ic++;
                        Thread.Sleep(100);
                        MessageBoxShow(Settings.language.invalidPassword);
                        // The third wrong entry returns without showing the dialog again.
                        if (ic == 3)
                            return;
                    }
                }
                else
                {
                    break;
                }
            }
        }

        /// <summary>
        /// Unlike the tray double-click, this also puts the window back in the taskbar.
        /// </summary>
        private void menuItemOpen_Click(object sender, EventArgs e)
        {
            ShowInTaskbar = true;
            Visible = true;
            this.WindowState = FormWindowState.Normal;
        }

        private void menuItemExit_Click(object sender, EventArgs e)
        {
            MLog.Log("Terminating...", MLog.LogType.INFO);
            // The terminated and Settings.isRunning flags are cleared before Close, so code that
            // polls them sees the shutdown first. Hiding the tray icon stops it from lingering
            // after the process ends.
            terminated = true;
            Settings.isRunning = false;
            notifyIcon1.Visible = false;
            this.Close();

            loadingForm.form.Close();
        }

        /// <summary>
        /// Enables or disables the navigation buttons and settings controls as a group. Labels turn
        /// the RGB grey-blue (161, 165, 181) when enabled and Gray when disabled. The four buttons
        /// turn White when enabled and Gray when disabled.
        /// </summary>
        private void enableInterface(bool enabled)
        {
            axisButton.Enabled = enabled;
            interfaceButton.Enabled = enabled;
            outputButton.Enabled = enabled;

            logCheck.Enabled = listenLocalCheck.Enabled = startWithWindowsCheck.Enabled = instructionButton.Enabled = windPorogTrack.Enabled
                = windCoefTrack.Enabled = windConstPanelCheck.Enabled = windFromGamePanelCheck.Enabled = windCoefAlwaysTrack.Enabled = enabled;

            if (enabled)
            {
                label68.ForeColor = label69.ForeColor = label93.ForeColor = label94.ForeColor = label95.ForeColor = label96.ForeColor =
                    groupBox12Lab.ForeColor = label88.ForeColor = label89.ForeColor = label90.ForeColor = label91.ForeColor = label78.ForeColor = label58.ForeColor
                    = groupBox8Lab.ForeColor = startWithWindowsLab.ForeColor = Color.FromArgb(161, 165, 181);
                instructionButton.ForeColor = outputButton.ForeColor = axisButton.ForeColor = interfaceButton.ForeColor = Color.White;
            }
            else
            {
                startWithWindowsLab.ForeColor = groupBox8Lab.ForeColor = label58.ForeColor = label78.ForeColor = label91.ForeColor = label90.ForeColor = label89.ForeColor = label88.ForeColor =
                    groupBox12Lab.ForeColor = label96.ForeColor = label95.ForeColor = label94.ForeColor = label93.ForeColor = label69.ForeColor = label68.ForeColor = Color.Gray;
                instructionButton.ForeColor = axisButton.ForeColor = interfaceButton.ForeColor = outputButton.ForeColor = Color.Gray;
            }
        }

        /// <summary>
        /// Does anything only when turnOnTestButton shows the green main colour, or when the game
        /// is "Default". For a named game, the UI changes run through Invoke, so this can be called
        /// from any thread. "Default" skips the UI and sets gameTelemetry.gameName, which requires
        /// gameTelemetry to be set. In both cases the event is then forwarded to every serial
        /// interface field that is not null.
        /// </summary>
        private void GameTelemetry_StartGame(string game, bool started, bool A = true, bool B = true)
        {
            MLog.Log("GameTelemetry_StartGame " + game + " " + started.ToString(), MLog.LogType.INFO);
            gameRunning = started;

            if (turnOnTestButton.MainColor == Color.FromArgb(100, 194, 67) || game == "Default")
            {
                if (game != "Default")
                {
                    Invoke((MethodInvoker)delegate ()
                    {
                        // The test button stays disabled while a game runs.
                        turnOnTestButton.Enabled = !started;
                        if (started == false)
                        {
                            // An empty game name skips the tuning form update but still unlocks
                            // the interface.
                            if (game != "")
                            {
                                if (tuningForm != null)
                                {
                                    try
                                    {
                                        tuningForm.gameCombo.Enabled = true;
                                    }
                                    catch
                                    {
                                    }
                                }
                            }

                            enableInterface(true);
                            onOffButton.MainColor = onOffButton.HoverColor = Color.FromArgb(66, 73, 97);
                        }
                        else
                        {
                            if (game != "")
                            {
                                // Items may carry a "✱" marker, which is removed before comparing.
                                // For example, the item "Race✱" matches "Race". If no item
                                // matches, the current selection is kept.
                                for (int i = 0; i < gameCombo.Items.Count; i++)
                                    if (gameCombo.Items[i].ToString().Replace("✱", "") == game)
                                    {
                                        gameCombo.SelectedIndex = i;
                                        break;
                                    }
                                if (tuningForm != null)
                                {
                                    // Any exception while touching the tuning form is ignored, so
                                    // the telemetry event still reaches the serial interfaces.
                                    try
                                    {
                                        tuningForm.gameCombo.Text = game;
                                        tuningForm.gameCombo.Enabled = false;
                                    }
                                    catch
                                    {
                                    }
                                }
                            }

                            // A starting game moves to the tools page, turns the on/off button red
                            // and locks the rest of the interface until the stop event.
                            toolsButton_Click(null, null);
                            onOffButton.MainColor = onOffButton.HoverColor = Color.FromArgb(248, 0, 60);
                            enableInterface(false);
                        }
                        this.Refresh();
                    });
                }
                else
                    gameTelemetry.gameName = "Default";

                if (serialInterface0 != null)
                    serialInterface0.SetGame(game, started, A, B);
                if (serialInterface1 != null)
                    serialInterface1.SetGame(game, started, A, B);
                if (serialInterface2 != null)
                    serialInterface2.SetGame(game, started, A, B);
                if (serialInterface3 != null)
                    serialInterface3.SetGame(game, started, A, B);
                if (serialInterface4 != null)
                    serialInterface4.SetGame(game, started, A, B);
                if (serialInterface5 != null)
                    serialInterface5.SetGame(game, started, A, B);
                if (serialInterface6 != null)
                    serialInterface6.SetGame(game, started, A, B);
                if (serialInterface7 != null)
                    serialInterface7.SetGame(game, started, A, B);
                if (serialInterface8 != null)
                    serialInterface8.SetGame(game, started, A, B);
            }
        }

        private void panel1_Paint(object sender, PaintEventArgs e)
        {

        }

        /// <summary>
        /// Each of the four page handlers selects its tab page and marks exactly one navigation
        /// button active. The others are set inactive.
        /// </summary>
        private void axisButton_Click(object sender, EventArgs e)
        {
            tabControl1.SelectedTab = tabPage1;
            axisButton.SetActive(true);
            interfaceButton.SetActive(false);
            outputButton.SetActive(false);
            toolsButton.SetActive(false);
        }

        private void interfaceButton_Click(object sender, EventArgs e)
        {
            tabControl1.SelectedTab = tabPage2;
            axisButton.SetActive(false);
            interfaceButton.SetActive(true);
            outputButton.SetActive(false);
            toolsButton.SetActive(false);
        }

        private void outputButton_Click(object sender, EventArgs e)
        {
            tabControl1.SelectedTab = tabPage3;
            axisButton.SetActive(false);
            interfaceButton.SetActive(false);
            outputButton.SetActive(true);
            toolsButton.SetActive(false);
        }

        /// <summary>
        /// GameTelemetry_StartGame also calls this when a game starts.
        /// </summary>
        private void toolsButton_Click(object sender, EventArgs e)
        {
            tabControl1.SelectedTab = tabPage4;
            axisButton.SetActive(false);
            interfaceButton.SetActive(false);
            outputButton.SetActive(false);
            toolsButton.SetActive(true);
        }

        /// <summary>
        /// Rebuilds axisPresetCombo for the current game, without the "✱" marker. Index 0 is always
        /// the not-loaded entry, followed by the game's presets. presetsForm.comboBox1 receives the
        /// same presets but without that first entry. If a saved preset exists for the game, it is
        /// selected.
        /// </summary>
        private void setAxisPresets()
        {
            string game = gameCombo.Text.Replace("✱", "");
            axisPresetCombo.Items.Clear();
            List<string> axisPresets = presetsForm.getAxisPresets(game);

            axisPresetCombo.Items.Add(Settings.language.axisPresetNotLoaded);
            foreach (string s in axisPresets)
                axisPresetCombo.Items.Add(s);

            try
            {
                if (presetsForm != null)
                {
                    presetsForm.comboBox1.Items.Clear();
                    foreach (string s in axisPresets)
                        presetsForm.comboBox1.Items.Add(s);
                }
            }
            catch
            {
            }

            if (Settings.gameAxisPresets.ContainsKey(game))
            {
                // userChangeAxis is false only during this assignment, marking the selection
                // change as made by code and not by the user.
                userChangeAxis = false;
                axisPresetCombo.Text = Settings.gameAxisPresets[game];
                userChangeAxis = true;
            }
        }

        private void axisAButton_Click(object sender, EventArgs e)
        {
            // The help text changes only for a real game, not for "-" or "Default".
            if (gameCombo.Text != "-" && gameCombo.Text != "Default")
                axisHelpLabel.Text = Settings.language.axisAHelp;
            axisAButton.SetActive(true);
            axisBButton.SetActive(false);
            // axisAButton was just made active, so this passes index 0. The B handler passes 1.
            selectGameAxis(gameCombo.Text.Replace("✱", ""), axisAButton.active ? 0 : 1);
            setAxisPresets();
        }

        private void axisBButton_Click(object sender, EventArgs e)
        {
            if (gameCombo.Text != "-" && gameCombo.Text != "Default")
                axisHelpLabel.Text = Settings.language.axisBHelp;
            axisBButton.SetActive(true);
            axisAButton.SetActive(false);
            // The index is read after the SetActive calls, so here it is 1.
            selectGameAxis(gameCombo.Text.Replace("✱", ""), axisAButton.active ? 0 : 1);
            setAxisPresets();
        }

        private void interface0Button_Click(object sender, EventArgs e)
        {
            // Highlights this button, greys out the other eight, clears the preset selection and
            // shows the interface that the matching Inters member names. The interface 1, 2 and 3
            // handlers follow the same steps.
            interface0Button.BackColor = selectedColor;
            interface1Button.BackColor = interface2Button.BackColor = interface3Button.BackColor = interface4Button.BackColor = interface5Button.BackColor = interface6Button.BackColor =
            interface7Button.BackColor = interface8Button.BackColor = Color.Gainsboro;

            presetsCombo.SelectedIndex = -1;
            selectInterface((int)Inters.main);
        }

        private void interface1Button_Click(object sender, EventArgs e)
        {
            interface1Button.BackColor = selectedColor;
            interface0Button.BackColor = interface2Button.BackColor = interface3Button.BackColor = interface4Button.BackColor = interface5Button.BackColor = interface6Button.BackColor =
            interface7Button.BackColor = interface8Button.BackColor = Color.Gainsboro;

            presetsCombo.SelectedIndex = -1;
            selectInterface((int)Inters.second);
        }

        private void interface2Button_Click(object sender, EventArgs e)
        {
            interface2Button.BackColor = selectedColor;
            interface0Button.BackColor = interface1Button.BackColor = interface3Button.BackColor = interface4Button.BackColor = interface5Button.BackColor = interface6Button.BackColor =
            interface7Button.BackColor = interface8Button.BackColor = Color.Gainsboro;

            presetsCombo.SelectedIndex = -1;
            selectInterface((int)Inters.third);
        }

        private void interface3Button_Click(object sender, EventArgs e)
        {
            interface3Button.BackColor = selectedColor;
            interface0Button.BackColor = interface2Button.BackColor = interface1Button.BackColor = interface4Button.BackColor = interface5Button.BackColor = interface6Button.BackColor =
            interface7Button.BackColor = interface8Button.BackColor = Color.Gainsboro;

            presetsCombo.SelectedIndex = -1;
            selectInterface((int)Inters.fourth);
        }
    }
}
