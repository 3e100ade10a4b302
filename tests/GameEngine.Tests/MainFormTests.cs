using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using GameEngine;
using Xunit;

/// <summary>
/// The main window as Program.Main and mainForm build it: admin mode, language, axis grid, output
/// test and interfaces on the serial controller stand-in (stubs/controller; the test exe runs with
/// LD_PRELOAD=.../libptyioctl.so), and the single copy.
/// </summary>
[Collection("GameEngine")]
public class MainFormTests : IClassFixture<MainWindow>
{
    const BindingFlags All = BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance;
    static readonly string dir = Path.GetDirectoryName(Application.ExecutablePath);
    readonly MainWindow w;

    public MainFormTests(MainWindow w)
    {
        this.w = w;
    }

    /// <summary>The user picks a game on the axis page (a game session leaves the tools page shown); wind games carry a ✱.</summary>
    void Choose(string game) => w.Ui(() =>
    {
        Invoke(w.Main, "axisButton_Click");
        w.Main.gameCombo.SelectedIndex = w.Main.gameCombo.Items.Cast<object>().ToList().FindIndex(x => x.ToString().Replace("✱", "") == game);
    });

    static string Caption(string lang, string key) =>
        File.ReadAllLines(Path.Combine(dir, "SetUp", "Languages", lang + ".ini")).First(x => x.Contains(key)).Split('=')[1].Trim();

    /// <summary>The password window once it shows, answered with the form's own password.</summary>
    void AnswerPassword(string field)
    {
        interPasswordForm password = w.Dialog<interPasswordForm>();
        w.Ui(() =>
        {
            password.passwordText.Text = (string)w.Field(field);
            password.button1.PerformClick();
        });
    }

    [Fact]
    public void FiveQuickClicksOnTheLogoOpenThePasswordWindowAndItsPasswordTurnsAdminModeOn()
    {
        mainForm m = w.Main;
        Control logo = (Control)w.Field("pictureBox1");
        Func<bool> asked = () => w.Ui(() => Application.OpenForms.OfType<interPasswordForm>().Any());
        for (int i = 0; i < 5; i++)
        {
            m.BeginInvoke((Action)(() => logo.UserClick()));
            Thread.Sleep(1100);
        }
        Assert.False(asked());

        try
        {
            for (int i = 0; i < 5; i++)
                m.BeginInvoke((Action)(() => logo.UserClick()));
            AnswerPassword("str");
            MainWindow.Until(() => (bool)w.Field("adminMode"));
            Assert.True(w.Ui(() => m.contextMenu1.MenuItems[1].Visible && m.contextMenu1.MenuItems[3].Visible));

            // Expert mode from the tray asks its own password before it shows the advanced grid.
            m.BeginInvoke((Action)(() => m.contextMenu1.MenuItems[3].PerformClick()));
            AnswerPassword("str2");
            MainWindow.Until(() => w.Ui(() => ((Panel)w.Field("advancedModePanel")).Visible));
        }
        finally
        {
            w.Ui(() => m.modeCombo.SelectedIndex = 0);
            typeof(mainForm).GetField("adminMode", All).SetValue(m, false);
            typeof(mainForm).GetField("enExpertMode", All).SetValue(m, false);
        }
    }

    [Fact]
    public void ChoosingALanguageRelabelsTheWindowAndIsKeptForTheNextStart()
    {
        ComboBox langCombo = (ComboBox)w.Field("langCombo");
        try
        {
            w.Ui(() => langCombo.Text = "Русский");
            Assert.Equal(Caption("Русский", "$Axis_Assignments"), w.Ui(() => w.Main.axisButton.Text));
            Assert.Equal(Caption("Русский", "$Menu_Exit"), w.Ui(() => w.Main.contextMenu1.MenuItems[4].Text));
            Settings.language.SetLanguage("");
            Settings.ReadFileLangSettings();
            Assert.Equal("Русский", Settings.language.lang);
        }
        finally
        {
            w.Ui(() => langCombo.Text = "English");
        }
        Assert.Equal(Caption("English", "$Axis_Assignments"), w.Ui(() => w.Main.axisButton.Text));
    }

    [Fact]
    public void SavedAxisGridComesBackWhenTheGameIsChosenAgainAndResetClearsIt()
    {
        mainForm m = w.Main;
        string game = Settings.plugins[0].gameName;
        Func<object> cell = () => w.Ui(() => new { proc = m.procAxis2aDof3Combo.Text, force = m.forceAxis2aDof3Combo.Text, dir = ((Panel)w.Field("dirAxis2aDof3Panel")).BackColor });
        AxisDofData stored = Settings.gameAxes.Where(x => x.gameName == game && x.AxisIndex == 0).ElementAt(8);
        var old = new { stored.Proc, stored.Force, stored.Dir };
        Choose(game);
        try
        {
            w.Ui(() =>
            {
                m.forceAxis2aDof3Combo.Text = "Wind";
                m.procAxis2aDof3Combo.Text = "250";
                ((Panel)w.Field("dirAxis2aDof3Panel")).UserClick();
            });
            w.Start("saveAxisButton_Click");
            w.Acknowledge();
            Choose("-");
            Assert.Equal("-", w.Ui(() => m.procAxis2aDof3Combo.Text));
            Choose(game);
            Assert.Equal(new { proc = "250", force = "Wind", dir = System.Drawing.Color.DodgerBlue }.ToString(), cell().ToString());

            w.Ui(() => Invoke(m, "resetButton_Click"));
            Assert.Equal(new { proc = "-", force = "-", dir = System.Drawing.Color.White }.ToString(), cell().ToString());
        }
        finally
        {
            stored.Proc = old.Proc;
            stored.Force = old.Force;
            stored.Dir = old.Dir;
            Settings.Save();
        }
    }

    static void Invoke(mainForm m, string handler) => typeof(mainForm).GetMethod(handler, All).Invoke(m, new object[] { null, EventArgs.Empty });

    internal static string LastFrame(string log)
    {
        string line = File.ReadAllLines(log).LastOrDefault(x => x.Contains("[")) ?? "";
        return line.Substring(line.LastIndexOf('[') + 1);
    }

    /// <summary>The controller stand-in on COM3 beside the test exe, its frames logged to log.</summary>
    static Process StartController(string log)
    {
        Assert.Contains("libptyioctl.so", Environment.GetEnvironmentVariable("LD_PRELOAD") ?? "");
        File.Delete(log);
        Process controller = Process.Start(new ProcessStartInfo("python3", Path.Combine(dir, "../../../../../stubs/controller/controller.py") + " " + dir + " --log " + log)
            { UseShellExecute = false, RedirectStandardOutput = true });
        controller.StandardOutput.ReadLine();
        return controller;
    }

    static void Stop(Process controller)
    {
        Process.Start("kill", controller.Id.ToString()).WaitForExit();
        controller.WaitForExit();
    }

    static InterfaceSerialData Copy(InterfaceSerialData data) => (InterfaceSerialData)typeof(object).GetMethod("MemberwiseClone", All).Invoke(data, null);

    /// <summary>An interface set up on port 3 in the window as an admin does it; the save is started.</summary>
    void SetInterface(int index, string frame) => w.Ui(() =>
    {
        Invoke(w.Main, "interface" + index + "Button_Click");
        w.Main.comCombo.Text = "3";
        ((TextBox)w.Field("interfaceText")).Text = frame;
        ((ComboBox)w.Field("interfaceMsCombo")).Text = "20";
    });

    [Fact]
    public void OutputTestWritesFramesToTheControllerAndTurnOffEasesToCentre()
    {
        string log = Path.Combine(dir, "COM3.window.log");
        Process controller = StartController(log);
        mainForm m = w.Main;
        InterfaceSerialData main = Settings.interfaces[(int)Inters.main], saved = Copy(main);
        AxisGameData defaults = Settings.gameDatas.Find(x => x.gameName == "Default" && x.AxisIndex == 0);
        int model = Settings.modelPlatform, windProc = defaults.windProc;
        try
        {
            // Constant wind at 50 % on motor 9 (three decimal places); motors 1 and 2 in two hex places.
            Settings.windConst = true;
            Settings.windCoefAlwaysValue = 50;
            defaults.windProc = 100;
            SetInterface(0, "[<Motor1a><Motor2a><Motor9a>]");
            w.Start("saveInterfaceButton_Click");
            w.Acknowledge();
            Assert.Equal("3", main.comPort);
            w.Ui(() => Invoke(m, "turnOnTestButton_Click"));
            Thread.Sleep(500);
            Assert.Equal("7F7F499]", LastFrame(log));
            w.Ui(() => ((CustomTrackBar)w.Field("rollTestTrack")).Value = 200);
            Thread.Sleep(500);
            string moved = LastFrame(log);
            Assert.Equal("7FFE499]", moved);

            w.Ui(() => Invoke(m, "turnOnTestButton_Click"));
            MainWindow.Until(() => !m.serialInterface0.isComPortOpened());
            Assert.Equal("7F7F000]", LastFrame(log));
            // Eased back step by step, not sent to the centre at once.
            Assert.True(File.ReadAllLines(log).SkipWhile(x => !x.EndsWith(moved)).Select(x => x.Substring(x.LastIndexOf('['))).Distinct().Count() > 10);
        }
        finally
        {
            w.Ui(() => m.serialInterface0?.Free());
            m.serialInterface0 = null;
            Settings.interfaces[(int)Inters.main] = saved;
            Settings.modelPlatform = model;
            Settings.windConst = false;
            defaults.windProc = windProc;
            Settings.Save();
            Stop(controller);
        }
    }

    [Fact]
    public void SavedInterface1WritesFramesWithoutARestart()
    {
        string log = Path.Combine(dir, "COM3.window.log");
        Process controller = StartController(log);
        mainForm m = w.Main;
        InterfaceSerialData saved = Copy(Settings.interfaces[(int)Inters.second]);
        SerialInterface opened = null;
        try
        {
            SetInterface(1, "[<Motor1a>]");
            // Read inside the save's message box, before the device poll could open it.
            w.Ui(() =>
            {
                m.BeginInvoke((Action)(() => Invoke(m, "saveInterfaceButton_Click")));
                m.BeginInvoke((Action)(() => opened = m.serialInterface1));
            });
            w.Acknowledge();
            Assert.NotNull(opened);
            w.Ui(() => Invoke(m, "turnOnTestButton_Click"));
            Thread.Sleep(500);
            Assert.Equal("7F]", LastFrame(log));
            w.Ui(() => Invoke(m, "turnOnTestButton_Click"));
            MainWindow.Until(() => !m.serialInterface1.isComPortOpened());

            // Freed by a save with port "-", it is built again by the next save with a port.
            SetInterface(1, "[<Motor1a>]");
            w.Ui(() => m.comCombo.Text = "-");
            w.Start("saveInterfaceButton_Click");
            w.Acknowledge();
            SetInterface(1, "[<Motor1a>]");
            w.Start("saveInterfaceButton_Click");
            w.Acknowledge();
            int frames = File.ReadAllLines(log).Length;
            w.Ui(() => Invoke(m, "turnOnTestButton_Click"));
            Thread.Sleep(500);
            Assert.True(File.ReadAllLines(log).Length > frames + 5);
            w.Ui(() => Invoke(m, "turnOnTestButton_Click"));
            MainWindow.Until(() => !m.serialInterface1.isComPortOpened());
        }
        finally
        {
            w.Ui(() => m.serialInterface1?.Free());
            m.serialInterface1 = null;
            Settings.interfaces[(int)Inters.second] = saved;
            Settings.Save();
            Stop(controller);
        }
    }

    [Fact]
    public void PatchButtonPatchesAGameWithoutAFolderAndAnAllowedUserUnpatchesIt()
    {
        const string game = "MFS2020";
        mainForm m = w.Main;
        Directory.CreateDirectory("SetUp/Plugins");
        File.Copy(Path.Combine(dir, "../../../../../GameEngine/src/bin/Debug/net48/SetUp/Plugins", game + "_GamePlugin.dll"), "SetUp/Plugins/" + game + "_GamePlugin.dll", true);
        Func<Plugin> plugin = () => Settings.plugins.Find(p => p.gameName == game);
        Func<string> saved = () => { Settings.Load().Wait(); return plugin().path + "|" + plugin().processName; };
        Func<object[]> button = () => w.Ui(() => new object[] { m.patchGameButton.Text, m.patchGameButton.Visible, ((List<int>)w.Field("redIndexesGameCombo")).Contains(m.gameCombo.SelectedIndex) });
        var old = new { plugin().path, plugin().processName };
        plugin().path = "";
        try
        {
            Choose("-");
            Choose(game);
            w.Ui(() => m.patchGameButton.UserClick());
            Assert.Equal(" |FlightSimulator", saved());
            Assert.Equal(new object[] { "Удалить", false, false }, button());

            // The admin lets users unpatch it; the user comes back to the game.
            w.Ui(() => ((CheckBox)w.Field("mayDeletePatchCheck")).Checked = true);
            Choose("-");
            Choose(game);
            Assert.Equal(new object[] { "Удалить", true, false }, button());
            w.Ui(() => m.patchGameButton.UserClick());
            Assert.Equal("|", saved());
            Assert.Equal(new object[] { "Настроить", true, true }, button());
        }
        finally
        {
            Settings.mayDeletePatchGames.Remove(game);
            plugin().path = old.path;
            plugin().processName = old.processName;
            Settings.Save();
        }
    }

    [Fact]
    public void ChoosingAPlatformModelChecksOnlyItsBoxAndIsSaved()
    {
        mainForm m = w.Main;
        CustomCheckBox[] boxes = { m.model2DofCheck, m.model2DoftlCheck, m.model3DofCheck, m.model4DofCheck, m.model6DofCheck };
        int model = Settings.modelPlatform;
        try
        {
            w.Ui(() => m.model3DofCheck.UserClick());
            Assert.Equal(new[] { false, false, true, false, false }, w.Ui(() => boxes.Select(c => c.Checked).ToArray()));
            Settings.modelPlatform = (int)ModPl.plM2;
            Settings.Load().Wait();
            Assert.Equal((int)ModPl.plM3, Settings.modelPlatform);
        }
        finally
        {
            if (model < boxes.Length)
                w.Ui(() => boxes[model].UserClick());
            Settings.modelPlatform = model;
            Settings.Save();
        }
    }

    [Fact]
    public void OptionsChangeTheSettingsAndAreSaved()
    {
        mainForm m = w.Main;
        object[] old = { Settings.shutdownValue, Settings.listenLocalPackets, Settings.logging, Settings.redirectPort }, changed = { 30, !Settings.listenLocalPackets, !Settings.logging, 4455 };
        Action<object[]> set = v => w.Ui(() =>
        {
            m.shutdownCentNumeric.Value = (int)v[0];
            m.listenLocalCheck.Checked = (bool)v[1];
            m.logCheck.Checked = (bool)v[2];
            ((TextBox)w.Field("redirectPortText")).Text = v[3].ToString();
        });
        try
        {
            set(changed);
            Settings.Load().Wait();
            Assert.Equal(changed, new object[] { Settings.shutdownValue, Settings.listenLocalPackets, Settings.logging, Settings.redirectPort });
        }
        finally
        {
            set(old);
        }
    }

    [Fact]
    public void GameDescriptionShowsThePictureOfEachButton()
    {
        mainForm m = w.Main;
        string second = Path.Combine(dir, "SetUp", "Helps", "Images", "RBR", "2.jpg"), mfs = Path.Combine(dir, "SetUp", "Helps", "Images", "MFS2020", "1.jpg"), away = Path.Combine(dir, "MFS2020.jpg");
        new System.Drawing.Bitmap(40, 20).Save(second, System.Drawing.Imaging.ImageFormat.Jpeg);
        Func<System.Drawing.Size> shown = () => w.Ui(() => ((PictureBox)w.Field("helpGamePicture")).BackgroundImage.Size);
        try
        {
            Choose("RBR");
            w.Ui(() => m.button6.UserClick());
            Assert.Equal(new System.Drawing.Size(546, 296), shown());
            Assert.True(w.Ui(() => m.descGameButton2.Visible && !m.descGameButton3.Visible));
            w.Ui(() => m.descGameButton2.UserClick());
            Assert.Equal(new System.Drawing.Size(40, 20), shown());

            // A game whose picture folder is empty shows no picture and no picture buttons.
            File.Move(mfs, away);
            Choose("MFS2020");
            w.Ui(() => m.button6.UserClick());
            Assert.True(w.Ui(() => !m.descGameButton2.Visible && ((PictureBox)w.Field("helpGamePicture")).BackgroundImage == null));
        }
        finally
        {
            if (File.Exists(away))
                File.Move(away, mfs);
            File.Delete(second);
            Choose("-");
        }
    }
}

/// <summary>
/// Program.Main as the program starts, and a second copy in the same process (named mutexes are
/// per process under Mono). Mono resumes every await of a process on the first UI thread it had,
/// so this test runs in a process of its own: this test exe, filtered to it.
/// </summary>
[Collection("GameEngine")]
public class StartTests
{
    [Fact]
    public void ProgramOpensTheWindowRefusesASecondCopyAndExitsFromTheTray()
    {
        const string name = "StartTests.ProgramOpensTheWindowRefusesASecondCopyAndExitsFromTheTray";
        if (Environment.GetEnvironmentVariable("START_TEST") == null)
        {
            var psi = new ProcessStartInfo("mono", Path.GetFileName(Application.ExecutablePath) + " -method " + name) { UseShellExecute = false, RedirectStandardOutput = true };
            psi.EnvironmentVariables["START_TEST"] = "1";
            Process child = Process.Start(psi);
            string output = child.StandardOutput.ReadToEnd();
            child.WaitForExit();
            Assert.True(child.ExitCode == 0 && output.Contains("Total: 1, Errors: 0, Failed: 0"), output);
            return;
        }
        MethodInfo main = typeof(mainForm).Assembly.GetType("GameEngine.Program").GetMethod("Main", BindingFlags.NonPublic | BindingFlags.Static);
        Thread first = new Thread(() => main.Invoke(null, null)), second = new Thread(() => main.Invoke(null, null));
        first.SetApartmentState(ApartmentState.STA);
        // A culture that writes a decimal comma and groups thousands with a point.
        first.CurrentCulture = new System.Globalization.CultureInfo("de-DE");
        first.Start();
        mainForm m = null;
        Func<Func<object>, object> ui = f => m.Invoke(f);
        MainWindow.Until(() => (m = loadingForm.form?.mainForm) != null && m.IsHandleCreated && (bool)ui(() => typeof(mainForm).GetField("isLoaded", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(m)));
        Assert.True((bool)ui(() => m.Visible && !loadingForm.form.Visible));
        Assert.False(Settings.pointSeparator);
        Assert.Equal(File.ReadAllLines(Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "SetUp", "Languages", "English.ini")).First(x => x.Contains("$Tools")).Split('=')[1].Trim(), ui(() => m.toolsButton.Text));

        second.Start();
        Form box = null;
        MainWindow.Until(() => (box = Application.OpenForms.Cast<Form>().FirstOrDefault(x => x.Text == "2DOF Center")) != null);
        Assert.Contains("already", (string)box.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(box));
        box.Invoke((Action)box.Close);
        Assert.True(second.Join(5000));

        // Closing the window only hides it; Exit in the tray menu ends the program.
        ui(() => { m.Close(); return null; });
        Assert.False((bool)ui(() => m.Visible));
        ui(() => { m.contextMenu1.MenuItems[4].PerformClick(); return null; });
        Assert.True(first.Join(10000));
    }
}

static class PanelClick
{
    /// <summary>A user's click on a panel or box (OnClick is protected).</summary>
    public static void UserClick(this Control c) => typeof(Control).GetMethod("OnClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(c, new object[] { EventArgs.Empty });
}
