using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using GameEngine;
using Xunit;

/// <summary>
/// The program's main window on its own UI thread, loaded the way Program.Main loads it, with the
/// update server stand-in (stubs/update-server) serving a version that differs from the window's.
/// One window serves every test class of the process (Mono's WinForms takes no second UI thread).
/// Dialogs are driven from the test thread while the UI thread runs them modally.
/// </summary>
public sealed class MainWindow
{
    /// <summary>
    /// Static, so every MainWindow fixture instance shares one window; once it is set, the
    /// constructor returns at once.
    /// </summary>
    static mainForm main;
    public mainForm Main => main;
    public readonly string UpdateFolder = Path.GetFullPath("update-server");

    public MainWindow()
    {
        // The lock keeps two fixtures built at the same time from starting two servers and two UI
        // threads.
        lock (typeof(MainWindow))
        {
            if (main != null)
                return;
            Directory.CreateDirectory(UpdateFolder);
            // This version differs from the window's, which is what
            // VersionCheckShowsTheLinkWhenTheServerVersionDiffers expects.
            File.WriteAllText(Path.Combine(UpdateFolder, "version.ini"), "0.0.1-other");
            // The stand-in ends when this process closes its stdin.
            Process server = Process.Start(new ProcessStartInfo("python3", "../../../../../stubs/update-server/serve.py " + UpdateFolder)
                { UseShellExecute = false, RedirectStandardOutput = true, RedirectStandardInput = true });
            versionInfoForm.updateServer = server.StandardOutput.ReadLine();

            Settings.ReadFileLangSettings();
            ManualResetEvent shown = new ManualResetEvent(false);
            // The window is built on the thread that runs its message loop; shown is set before
            // Application.Run, so the constructor resumes once the form exists and has been shown.
            Thread ui = new Thread(() =>
            {
                main = new mainForm();
                main.Show();
                shown.Set();
                Application.Run();
            }) { IsBackground = true };
            ui.SetApartmentState(ApartmentState.STA);
            ui.Start();
            // Until main is set, Field and Ui would fail on a null window.
            shown.WaitOne();
            // Reads the private isLoaded flag by reflection and waits up to about 15 seconds for
            // it.
            Until(() => (bool)Field("isLoaded"));
            Ui(() => main.Show());
        }
    }

    /// <summary>
    /// Closes the window as the tray's Exit does, which ends the telemetry watcher and the
    /// interfaces' threads.
    /// </summary>
    public static void Close()
    {
        if (main == null)
            return;
        mainForm.terminated = true;
        main.Invoke((Action)(() => main.Close()));
    }

    /// <summary>
    /// Invoke blocks the test thread until the delegate returns. It still runs while a modal dialog
    /// is open, because the modal loop keeps pumping messages.
    /// </summary>
    public T Ui<T>(Func<T> f) => (T)Main.Invoke(f);
    public void Ui(Action a) => Main.Invoke(a);
    /// <summary>
    /// A misspelled name yields a null FieldInfo, and the test fails with a NullReferenceException.
    /// </summary>
    public object Field(string name) => Ui(() => typeof(mainForm).GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(Main));

    /// <summary>Starts a handler of the main window without waiting for the dialog it opens.</summary>
    public void Start(string handler, object sender = null) =>
        Main.BeginInvoke((Action)(() => typeof(mainForm).GetMethod(handler, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(Main, new[] { sender, EventArgs.Empty })));

    public static void Until(Func<bool> done)
    {
        // Polls up to 150 times at 100 ms, then asserts once more, so a condition that never holds
        // fails the test instead of hanging it.
        for (int i = 0; i < 150 && !done(); i++)
            Thread.Sleep(100);
        Assert.True(done());
    }

    /// <summary>The dialog of type F once it shows.</summary>
    public F Dialog<F>() where F : Form
    {
        F form = null;
        // Only visible forms count, so a form that is built but not yet shown, or hidden after
        // closing, is skipped.
        Until(() => (form = Ui(() => Application.OpenForms.OfType<F>().FirstOrDefault(x => x.Visible))) != null);
        return form;
    }

    /// <summary>Acknowledges the message box that the action shows.</summary>
    public string Acknowledge()
    {
        messageBoxForm box = Dialog<messageBoxForm>();
        // The click and the text read happen in one UI call, so the label is read while the box is
        // still in hand.
        return Ui(() => { box.button1.PerformClick(); return box.label1.Text; });
    }
}

/// <summary>Closes the shared main window after the last test class of the collection.</summary>
[CollectionDefinition("GameEngine")]
public class GameEngineCollection : ICollectionFixture<GameEngineCollection.End>
{
    public sealed class End : IDisposable
    {
        public void Dispose() => MainWindow.Close();
    }
}

[Collection("GameEngine")]
public class DialogTests : IClassFixture<MainWindow>
{
    readonly MainWindow w;
    // A UDP game (SetUp\Games.txt).
    const string game = "RBR";

    public DialogTests(MainWindow w)
    {
        this.w = w;
        // Items are matched on their text with the "✱" marker removed; if no item matches,
        // FindIndex gives -1 and nothing is selected.
        w.Ui(() => w.Main.gameCombo.SelectedIndex = w.Main.gameCombo.Items.Cast<object>().ToList().FindIndex(x => x.ToString().Replace("✱", "") == game));
    }

    [Fact]
    public void FilterValuesRoundTripThroughTheFltButtonText()
    {
        Button flt = w.Main.fltAxis1aDof1Button;
        w.Start("fltAxis1aDof1Button_Click", flt);
        filterForm form = w.Dialog<filterForm>();
        w.Ui(() =>
        {
            form.smoothingTrack.Value = 5;
            form.nonlinearText.Text = "7";
            form.deathToZeroTime.Text = "6000";
            form.button1.PerformClick();
        });
        // The handler writes the text once the modal loop has returned.
        MainWindow.Until(() => w.Ui(() => flt.Text) == "✱  5 7 0 0 0 0 6000 0");

        w.Start("fltAxis1aDof1Button_Click", flt);
        form = w.Dialog<filterForm>();
        var shown = w.Ui(() => new { form.smoothingText.Text, form.nonlinearTrack.Value, time = form.deathToZeroTime.Text, timeTrack = form.deathToZeroTimeTrack.Value });
        // On reopening, the values are parsed back from the button text, and a 6000 time puts the
        // track at its Maximum.
        Assert.Equal(new { Text = "5", Value = 7, time = "6000", timeTrack = form.deathToZeroTimeTrack.Maximum }, shown);
        w.Ui(() =>
        {
            form.clearSmoothingButton.PerformClick();
            form.button2.PerformClick();
        });
        // Clearing smoothing and then leaving with button2 must keep the earlier text.
        Assert.Equal("✱  5 7 0 0 0 0 6000 0", w.Ui(() => flt.Text));
    }

    [Fact]
    public void PresetCreatedForAGameIsListedAndLoadsTheSameGridBack()
    {
        string name = "dialogtest";
        // 42 serves as a marker, so the tests can see whether loading a preset brings the grid
        // value back.
        w.Ui(() => w.Main.procAxis1aDof1Combo.Text = "42");
        w.Start("presetsButton_Click");
        presetsForm presets = w.Dialog<presetsForm>();
        // The inner BeginInvoke is needed because button1 opens createPresetsForm modally; a plain
        // Invoke would not return until that dialog closed.
        w.Ui(() => presets.BeginInvoke((Action)(() => presets.button1.PerformClick())));
        createPresetsForm create = w.Dialog<createPresetsForm>();
        w.Ui(() =>
        {
            create.presetNameText.Text = name;
            create.button1.PerformClick();
        });
        w.Acknowledge();
        // The preset must appear both on disk, through getAxisPresets, and in the combo of the
        // presets window that is already open.
        Assert.Contains(name, presetsForm.getAxisPresets(game));
        Assert.Contains(name, w.Ui(() => presets.comboBox1.Items.Cast<string>().ToList()));

        // The user picks it in the main window's combo.
        w.Ui(() => w.Main.procAxis1aDof1Combo.Text = "-");
        // Selecting the preset shows a message box modally, so the selection is queued rather than
        // invoked.
        w.Main.BeginInvoke((Action)(() => w.Main.axisPresetCombo.SelectedItem = name));
        Assert.StartsWith(name, w.Acknowledge());
        Assert.Equal("42", w.Ui(() => w.Main.procAxis1aDof1Combo.Text));

        // And in the presets window.
        w.Ui(() => w.Main.procAxis1aDof1Combo.Text = "-");
        w.Main.BeginInvoke((Action)(() => presets.comboBox1.SelectedItem = name));
        w.Acknowledge();
        Assert.Equal("42", w.Ui(() => w.Main.procAxis1aDof1Combo.Text));
        w.Ui(() => presets.Close());
        // The preset file sits at presetsPath(game) followed by its name.
        File.Delete(presetsForm.presetsPath(game) + name);
    }

    [Fact]
    public void ChosenUserPresetComesBackAfterSaveAndTheNextStart()
    {
        string name = "restarttest";
        mainForm m = w.Main;
        try
        {
            w.Ui(() => m.procAxis1aDof1Combo.Text = "42");
            // saveAxisPreset and the save button each show a message box that has to be
            // acknowledged before the next step.
            m.BeginInvoke((Action)(() => m.saveAxisPreset(name)));
            w.Acknowledge();
            w.Ui(() => m.procAxis1aDof1Combo.Text = "-");
            m.BeginInvoke((Action)(() => m.axisPresetCombo.SelectedItem = name));
            w.Acknowledge();
            w.Start("saveAxisButton_Click");
            w.Acknowledge();

            // The next start reads the settings and loads each game's chosen model preset.
            Settings.Load().Wait();
            Settings.LoadGameSettings();
            Settings.LoadDataFromSelectedModel();
            // Switching to another game and back raises the selection change that reloads the
            // game's values into the grid.
            w.Ui(() => m.gameCombo.SelectedIndex = 0);
            w.Ui(() => m.gameCombo.SelectedIndex = m.gameCombo.Items.Cast<object>().ToList().FindIndex(x => x.ToString().Replace("✱", "") == game));
            Assert.Equal(new[] { "42", name }, w.Ui(() => new[] { m.procAxis1aDof1Combo.Text, m.axisPresetCombo.Text }));
        }
        finally
        {
            File.Delete(presetsForm.presetsPath(game) + name);
            // Removes the chosen preset, puts axis 0 of the game back on axisMode 1 and reloads,
            // so the saved settings no longer name the deleted preset.
            Settings.gameAxisPresets.Remove(game);
            Settings.gameDatas.Find(x => x.gameName == game && x.AxisIndex == 0).axisMode = 1;
            Settings.LoadDataFromSelectedModel();
            Settings.Save();
        }
    }

    [Fact]
    public void UserRedirectOfAGameReceivesThePacketsGameTelemetryGets()
    {
        // Port 0 lets the system choose a free loopback port, which is read back below.
        using (UdpClient target = new UdpClient(new IPEndPoint(IPAddress.Loopback, 0)))
        {
            int port = ((IPEndPoint)target.Client.LocalEndPoint).Port;
            w.Start("mainRedirectButton_Click");
            redirectForm redirect = w.Dialog<redirectForm>();
            // button1 opens ipForm modally, so the click is queued inside the redirect dialog.
            w.Ui(() => redirect.BeginInvoke((Action)(() => redirect.button1.PerformClick())));
            ipForm ip = w.Dialog<ipForm>();
            w.Ui(() =>
            {
                ip.ipBox.Text = "127.0.0.1";
                ip.portBox.Text = port.ToString();
                ip.button1.PerformClick();
            });
            // The new target must be listed before button3 is pressed.
            MainWindow.Until(() => w.Ui(() => redirect.listBox1.Items.Count) == 1);
            w.Ui(() => redirect.button3.PerformClick());
            // A mistyped target before it is left out; the session and the good target go on.
            Settings.userRedirectDatas.Insert(0, new RedirectData("127.0.0.l", port, game));

            // The game runs (its plug-in, a process under its name) and sends to its UDP port.
            Directory.CreateDirectory("SetUp/Plugins");
            File.Copy("../../../../../GameEngine/src/bin/Debug/net48/SetUp/Plugins/RBR_GamePlugin.dll", "SetUp/Plugins/RBR_GamePlugin.dll", true);
            Plugin plugin = Settings.plugins.Find(p => p.gameName == game);
            // The watcher finds the game by process name, so /bin/sleep is copied under that name
            // and runs for 30 seconds.
            plugin.processName = "dlgtestgame";
            string exe = Path.Combine(Path.GetTempPath(), plugin.processName);
            File.Copy("/bin/sleep", exe, true);
            Process running = Process.Start(exe, "30");
            try
            {
                MainWindow.Until(() => (bool)w.Field("gameRunning"));
                // Packets go to the game port stored for axis 0 of the game.
                int gamePort = Settings.gameDatas.Find(x => x.gameName == game && x.AxisIndex == 0).gamePort;
                // The start is announced before the game's socket is bound: send until one arrives.
                target.Client.ReceiveTimeout = 300;
                IPEndPoint from = null;
                byte[] packet = { 1, 2, 3, 4, 5, 6, 7 }, received = null;
                // Up to 30 sends, each followed by a receive with a 300 ms timeout, give roughly 9
                // seconds for the redirect to start.
                using (UdpClient gameSender = new UdpClient())
                    for (int i = 0; i < 30 && received == null; i++)
                    {
                        gameSender.Send(packet, packet.Length, "127.0.0.1", gamePort);
                        try
                        {
                            received = target.Receive(ref from);
                        }
                        catch (SocketException)
                        {
                        }
                    }
                Assert.Equal(packet, received);
            }
            finally
            {
                // The session ends once the watcher has also zeroed the values.
                running.Kill();
                GameTelemetry telemetry = (GameTelemetry)w.Field("gameTelemetry");
                // isAnyGameRunning is private and read by reflection; the cleanup waits for it to
                // drop before the shared settings are reset.
                MainWindow.Until(() => !(bool)typeof(GameTelemetry).GetField("isAnyGameRunning", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(telemetry));
                plugin.processName = "";
                Settings.userRedirectDatas.RemoveAll(x => x.gameName == game);
                Settings.Save();
            }
        }
    }

    [Fact]
    public void AGameWithoutItsPlugInAndAPacketThePlugInCannotReadStopNoSession()
    {
        GameTelemetry telemetry = (GameTelemetry)w.Field("gameTelemetry");
        Func<bool> running = () => (bool)typeof(GameTelemetry).GetField("isAnyGameRunning", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(telemetry);
        Plugin ac = Settings.plugins.Find(p => p.gameName == "AssettoCorsa"), mfs = Settings.plugins.Find(p => p.gameName == "MFS2020");
        Directory.CreateDirectory("SetUp/Plugins");
        // The Assetto Corsa plug-in file is deleted so its game runs with no reader.
        File.Delete("SetUp/Plugins/AssettoCorsa_GamePlugin.dll");
        File.Copy("../../../../../GameEngine/src/bin/Debug/net48/SetUp/Plugins/MFS2020_GamePlugin.dll", "SetUp/Plugins/MFS2020_GamePlugin.dll", true);
        Func<string, Process> start = name =>
        {
            File.Copy("/bin/sleep", Path.Combine(Path.GetTempPath(), name), true);
            return Process.Start(Path.Combine(Path.GetTempPath(), name), "30");
        };
        ac.processName = "dlgtestac";
        mfs.processName = "dlgtestmfs";
        try
        {
            // A memory-map game whose plug-in is missing starts and ends without a reader.
            Process game = start(ac.processName);
            MainWindow.Until(running);
            game.Kill();
            MainWindow.Until(() => !running());

            // The next game is still found; a packet its plug-in cannot parse is skipped.
            game = start(mfs.processName);
            MainWindow.Until(running);
            // Both packets have 29 fields between "S:" and ":E". The "x" fields cannot be parsed,
            // while the "0.5" fields set Pitch to 0.5.
            byte[] bad = Encoding.ASCII.GetBytes("S:" + string.Join(":", Enumerable.Repeat("x", 29)) + ":E"),
                good = Encoding.ASCII.GetBytes("S:" + string.Join(":", Enumerable.Repeat("0.5", 29)) + ":E");
            // The pair is resent every 300 ms, up to 30 times, until Pitch shows that the good
            // packet was read after the bad one.
            using (UdpClient sender = new UdpClient())
                for (int i = 0; i < 30 && telemetry.Pitch != 0.5; i++)
                {
                    sender.Send(bad, bad.Length, "127.0.0.1", 20778);
                    sender.Send(good, good.Length, "127.0.0.1", 20778);
                    Thread.Sleep(300);
                }
            Assert.Equal(0.5, telemetry.Pitch);
            game.Kill();
            MainWindow.Until(() => !running());
        }
        finally
        {
            // Clearing the names stops the watcher from taking later processes as these games.
            ac.processName = mfs.processName = "";
        }
    }

    [Fact]
    public void CaptureThenSaveStoresTheLimitsTelemetryShowed()
    {
        GameSettingsData saved = Settings.gameSettings.Find(x => x.gameName == game);
        // Every double property is saved so the captured limits can be written back at the end.
        PropertyInfo[] limits = typeof(GameSettingsData).GetProperties().Where(p => p.PropertyType == typeof(double)).ToArray();
        object[] before = limits.Select(p => p.GetValue(saved)).ToArray();
        GameTelemetry telemetry = (GameTelemetry)w.Field("gameTelemetry");
        w.Start("button1_Click");
        tuningForm tuning = w.Dialog<tuningForm>();
        Assert.Equal(w.Ui(() => w.Main.gameCombo.Text), w.Ui(() => tuning.gameCombo.Text));
        // The telemetry values are set directly, so the capture sees them without a running game.
        telemetry.Roll = 0.5;
        telemetry.Heave = -0.25;
        w.Ui(() => tuning.CaptureButton.PerformClick());
        telemetry.Roll = 0.75;
        // Tracing the capture: Roll goes 0.5, then 0.75, then -0.5, giving max 0.75 and min -0.5.
        // Heave stays at -0.25, so its max and min are both -0.25. The expected text is built with
        // ToString in the current culture to match the boxes.
        MainWindow.Until(() => w.Ui(() => tuning.rollMaxText.Text) == 0.75.ToString());
        telemetry.Roll = -0.5;
        MainWindow.Until(() => w.Ui(() => tuning.rollMinText.Text) == (-0.5).ToString());
        // Save shows a message box, so the click is queued and acknowledged from the test thread.
        w.Main.BeginInvoke((Action)(() => tuning.SaveButton.PerformClick()));
        w.Acknowledge();
        Assert.Equal(new[] { 0.75, -0.5, -0.25, -0.25 }, new[] { saved.maxRoll, saved.minRoll, saved.maxHeave, saved.minHeave });
        w.Ui(() => tuning.Close());
        // Writes the earlier values back and saves, so the stored limits do not carry the test's
        // captures.
        for (int i = 0; i < limits.Length; i++)
            limits[i].SetValue(saved, before[i]);
        Settings.Save();
    }

    [Fact]
    public void VersionCheckShowsTheLinkWhenTheServerVersionDiffers()
    {
        // label75 is expected to be visible because the server reports 0.0.1-other, which differs
        // from the window's version.
        Assert.True(w.Ui(() => w.Main.label75.Visible));
    }
}
