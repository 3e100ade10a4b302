/*
 * Translates the WinForms user interface by reading a per-language key file from the
 * SetUp\Languages folder beside the executable and writing its values into captions, tooltips and
 * combo items on several forms. SetLanguage only records the chosen name, and nothing on screen
 * changes until one of the LoadLanguageTo... methods is called with a form. Each of those methods
 * reads the whole file from disk again. LoadLanguageToMainForm also fills the public string fields
 * and the comDeviceLab array with messages that other code reads later, so these keep their empty
 * defaults until that method has run once. Every lookup takes the first line that contains a key
 * and keeps the text after that line's first '='.
 */
using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;

namespace GameEngine
{
    /// <summary>
    /// Holds the current language name and the translated strings that LoadLanguageToMainForm
    /// keeps. To switch language at runtime, the same instance can take a new SetLanguage call
    /// followed by the loaders again.
    /// </summary>
    public class Language
    {
        /// <summary>
        /// Serves two purposes. It is the base name of the key file (lang + ".ini"), and in
        /// LoadLanguageToMainForm it also picks the help file: exactly "English" selects the
        /// English help, and any other value selects the other help file.
        /// </summary>
        public string lang = "English";
        /// <summary>
        /// Messages and captions filled by LoadLanguageToMainForm and read by code outside this
        /// class; each holds an empty string until that call. The twelve DOF labels are kept here,
        /// not only written to controls, so all of them remain available after the call even though
        /// only six are shown at a time.
        /// </summary>
        public string okText = "", cancelText = "", notFoundDevice="", gamePort_ToolTip = "", addRedirectPort_ToolTip="", removeRedirectPort_ToolTip="", openDescriptionGameToolTip = "",
            openInterfaceSettingToolTip = "", closeInterfaceSettingToolTip = "", closeDescriptionGameToolTip = "", patchToolTip="", deletePatchToolTip="", axisAHelp="", axisBHelp="", axisPresetNotLoaded="", selAxisPreset="",
            noGameSelect = "", errorComPort="", dof1Lab = "", dof2Lab = "", dof3Lab = "", dof4Lab = "", dof5Lab = "", dof6Lab = "", dof7Lab = "", dof8Lab = "", dof9Lab = "", dof10Lab = "", dof11Lab = "", dof12Lab = "", interfacePresetLoaded = "", presetCreated = "",
            axisAssigmentPresetLoaded = "", turnOn = "", turnOff = "", dataSaved = "", invalidPassword = "",
            Menu_Open_GameEngine = "", Menu_Tuning_center = "", Menu_Admin_mode = "",
            Menu_Expert_mode = "",
            Menu_No_Expert_mode = "",
            Menu_Exit = "";
        /// <summary>
        /// LoadLanguageToMainForm assigns indices 0 to 7 from the keys $Com_Device1 to
        /// $Com_Device8. Index 8 is never assigned in this class and stays null.
        /// </summary>
        public string[] comDeviceLab = new string[9];

        /// <summary>
        /// The paths are built from the executable's folder with backslash separators, so they do
        /// not depend on the process's current working directory.
        /// </summary>
        string langPath = System.IO.Path.GetDirectoryName(Application.ExecutablePath) + "\\SetUp\\Languages";
        /// <summary>
        /// The choice between this help file and the next one depends only on whether lang equals
        /// "English".
        /// </summary>
        string testingHelpEngFile = System.IO.Path.GetDirectoryName(Application.ExecutablePath) + "\\SetUp\\Helps\\Testing_Help_Eng.cfg";
        string testingHelpRusFile = System.IO.Path.GetDirectoryName(Application.ExecutablePath) + "\\SetUp\\Helps\\Testing_Help_Rus.cfg";

        public Language()
        {
            
        }

        /// <summary>
        /// Stores the name only: it reads no file, updates no form and does not check that a
        /// matching .ini file exists. A wrong name shows up later, when File.ReadAllLines in a
        /// loader throws.
        /// </summary>
        public void SetLanguage(string lang)
        {
            this.lang = lang;
        }

        /// <summary>
        /// Applies the language to the main form and fills the shared message fields. Each lookup
        /// uses Enumerable.First, so a key missing from the file throws InvalidOperationException.
        /// When that happens, every control handled before that key is already updated and the rest
        /// are not. Split('=')[1] returns the text between the first and second '=', so a value
        /// containing '=' is cut at that point, and a matched line with no '=' throws
        /// IndexOutOfRangeException.
        /// </summary>
        public void LoadLanguageToMainForm(mainForm mainForm)
        {
            string[] help = null;
            // A missing help file throws here, before any control has been changed.
            if (lang == "English") help = System.IO.File.ReadAllLines(testingHelpEngFile);
            else help = System.IO.File.ReadAllLines(testingHelpRusFile);
            string helpText = "";
            // Each line is appended with Environment.NewLine, so a file with lines a and b becomes
            // "a", newline, "b", newline, and the label text ends with a line break.
            foreach (string x in help) helpText += (x + Environment.NewLine);
            mainForm.testingHelpLabel.Text = helpText;
            // Keys are matched with Contains, not equality, and the match covers the whole line
            // including its value, so line order in the file matters. A key that is a prefix of
            // another, such as "$Save" and "$Save_New_Settings", resolves to whichever line comes
            // first.
            string[] lines = System.IO.File.ReadAllLines(langPath + "\\" + lang + ".ini");
            mainForm.axisButton.Text = lines.First(x => x.Contains("$Axis_Assignments")).Split('=')[1].Trim();
            mainForm.interfaceButton.Text = lines.First(x => x.Contains("$Interface_Settings")).Split('=')[1].Trim();
            mainForm.outputButton.Text = lines.First(x => x.Contains("$Output_Testing")).Split('=')[1].Trim();
            mainForm.toolsButton.Text = lines.First(x => x.Contains("$Tools")).Split('=')[1].Trim();
            mainForm.axisAButton.Text = lines.First(x => x.Contains("$(a)Axis_Assignments")).Split('=')[1].Trim();
            mainForm.axisBButton.Text = lines.First(x => x.Contains("$(b)Axis_Assignments")).Split('=')[1].Trim();
            mainForm.interface1Button.Text = lines.First(x => x.Contains("$Interface1")).Split('=')[1].Trim();
            mainForm.interface2Button.Text = lines.First(x => x.Contains("$Interface2")).Split('=')[1].Trim();
            mainForm.interface3Button.Text = lines.First(x => x.Contains("$Interface3")).Split('=')[1].Trim();
            mainForm.interface4Button.Text = lines.First(x => x.Contains("$Interface4")).Split('=')[1].Trim();
            mainForm.interface5Button.Text = lines.First(x => x.Contains("$Interface5")).Split('=')[1].Trim();
            mainForm.interface6Button.Text = lines.First(x => x.Contains("$Interface6")).Split('=')[1].Trim();
            mainForm.interface7Button.Text = lines.First(x => x.Contains("$Interface7")).Split('=')[1].Trim();
            mainForm.interface8Button.Text = lines.First(x => x.Contains("$Interface8")).Split('=')[1].Trim();
            mainForm.label8.Text = lines.First(x => x.Contains("$Game_List")).Split('=')[1].Trim();
            mainForm.resetButton.Text = lines.First(x => x.Contains("$Reset")).Split('=')[1].Trim();
            mainForm.presetsButton.Text = lines.First(x => x.Contains("$Presets")).Split('=')[1].Trim();
            // "$Wind" is also contained in $WindFromGame, $WindConst, $WindCoef and $WindThreshold
            // lines, so this label gets the first of those lines in the file.
            mainForm.label56.Text = lines.First(x => x.Contains("$Wind")).Split('=')[1].Trim();
            mainForm.label57.Text = lines.First(x => x.Contains("$Port")).Split('=')[1].Trim();
            mainForm.saveAxisButton.Text = lines.First(x => x.Contains("$Save")).Split('=')[1].Trim();
            // These values are not trimmed, so any spaces after '=' reach the labels unchanged.
            // "$DOF1" is also contained in the $DOF10 to $DOF12 lines, so dof1Lab gets its own
            // entry only if the $DOF1 line comes before them.
            dof1Lab = lines.First(x => x.Contains("$DOF1")).Split('=')[1];
            dof2Lab = lines.First(x => x.Contains("$DOF2")).Split('=')[1];
            dof3Lab = lines.First(x => x.Contains("$DOF3")).Split('=')[1];
            dof4Lab = lines.First(x => x.Contains("$DOF4")).Split('=')[1];
            dof5Lab = lines.First(x => x.Contains("$DOF5")).Split('=')[1];
            dof6Lab = lines.First(x => x.Contains("$DOF6")).Split('=')[1];
            dof7Lab = lines.First(x => x.Contains("$DOF7")).Split('=')[1];
            dof8Lab = lines.First(x => x.Contains("$DOF8")).Split('=')[1];
            dof9Lab = lines.First(x => x.Contains("$DOF9")).Split('=')[1];
            dof10Lab = lines.First(x => x.Contains("$DOF10")).Split('=')[1];
            dof11Lab = lines.First(x => x.Contains("$DOF11")).Split('=')[1];
            dof12Lab = lines.First(x => x.Contains("$DOF12")).Split('=')[1];
            // button3's back color decides which bank of six is written to the shared labels
            // label15 to label44: DOF1–6 when it is Gainsboro, DOF7–12 for any other color.
            if (mainForm.button3.BackColor == Color.Gainsboro)
            {
                mainForm.label15.Text = dof1Lab;
                mainForm.label20.Text = dof2Lab;
                mainForm.label29.Text = dof3Lab;
                mainForm.label34.Text = dof4Lab;
                mainForm.label39.Text = dof5Lab;
                mainForm.label44.Text = dof6Lab;
            }
            else
            {
                mainForm.label15.Text = dof7Lab;
                mainForm.label20.Text = dof8Lab;
                mainForm.label29.Text = dof9Lab;
                mainForm.label34.Text = dof10Lab;
                mainForm.label39.Text = dof11Lab;
                mainForm.label44.Text = dof12Lab;
            }
            // One lookup fills six labels through chained assignment, which works because a C#
            // assignment expression yields the assigned value.
            mainForm.label43.Text = mainForm.label38.Text = mainForm.label33.Text = mainForm.label28.Text = mainForm.label19.Text = mainForm.label21.Text = lines.First(x => x.Contains("$Dir")).Split('=')[1].Trim();
            mainForm.label42.Text = mainForm.label37.Text = mainForm.label32.Text = mainForm.label27.Text = mainForm.label18.Text = mainForm.label22.Text = lines.First(x => x.Contains("$Force")).Split('=')[1].Trim();
            mainForm.label40.Text = mainForm.label35.Text = mainForm.label30.Text = mainForm.label25.Text = mainForm.label16.Text = mainForm.label24.Text = lines.First(x => x.Contains("$Flt")).Split('=')[1].Trim();
            mainForm.createPresetButton.Text = lines.First(x => x.Contains("$Create_Preset_Interface")).Split('=')[1].Trim();
            mainForm.resetPresetButton.Text = lines.First(x => x.Contains("$Reset_Interface")).Split('=')[1].Trim();
            mainForm.groupBox1.Text = lines.First(x => x.Contains("$Serial_Output")).Split('=')[1].Trim();
            mainForm.saveInterfaceButton.Text = mainForm.saveInterfaceUserButton.Text = mainForm.saveInterfaceUserWindButton.Text = lines.First(x => x.Contains("$Save")).Split('=')[1].Trim();
            mainForm.label85.Text = mainForm.label87.Text = mainForm.label1.Text = lines.First(x => x.Contains("$ComPort")).Split('=')[1].Trim();
            mainForm.label2.Text = lines.First(x => x.Contains("$BitsPerSec")).Split('=')[1].Trim();
            mainForm.label3.Text = lines.First(x => x.Contains("$DataBits")).Split('=')[1].Trim();
            mainForm.label4.Text = lines.First(x => x.Contains("$StopBits")).Split('=')[1].Trim();
            mainForm.label5.Text = lines.First(x => x.Contains("$Startup_Output")).Split('=')[1].Trim();
            mainForm.label6.Text = lines.First(x => x.Contains("$Interface_Output")).Split('=')[1].Trim();
            // turnOn captions the test button now and is also stored; turnOff is only stored.
            mainForm.turnOnTestButton.Text = turnOn = lines.First(x => x.Contains("$Turn_On")).Split('=')[1].Trim();
            turnOff = lines.First(x => x.Contains("$Turn_Off")).Split('=')[1].Trim();
            mainForm.label45.Text = lines.First(x => x.Contains("$Roll")).Split('=')[1].Trim();
            mainForm.label46.Text = lines.First(x => x.Contains("$Pitch")).Split('=')[1].Trim();
            mainForm.label47.Text = lines.First(x => x.Contains("$Heave")).Split('=')[1].Trim();
            mainForm.label50.Text = lines.First(x => x.Contains("$Yaw")).Split('=')[1].Trim();
            mainForm.label49.Text = lines.First(x => x.Contains("$Sway")).Split('=')[1].Trim();
            mainForm.label48.Text = lines.First(x => x.Contains("$Surge")).Split('=')[1].Trim();
            mainForm.startWithWindowsLab.Text = lines.First(x => x.Contains("$Start_with_windows")).Split('=')[1].Trim();
            mainForm.onOffButton.Text = lines.First(x => x.Contains("$OnOff")).Split('=')[1].Trim();
            mainForm.label58.Text = lines.First(x => x.Contains("$Language")).Split('=')[1].Trim();
            mainForm.groupBox2.Text = lines.First(x => x.Contains("$MaxMin_settings")).Split('=')[1].Trim();
            mainForm.button1.Text = lines.First(x => x.Contains("$Tuning_Center")).Split('=')[1].Trim();
            mainForm.label86.Text = lines.First(x => x.Contains("$ShutdownCentering")).Split('=')[1].Trim();
            mainForm.label58.Text = lines.First(x => x.Contains("$Language")).Split('=')[1].Trim();
            mainForm.label61.Text = lines.First(x => x.Contains("$Axis_Mode")).Split('=')[1].Trim();
            mainForm.minPresetButton.Text = lines.First(x => x.Contains("$Axis_Min")).Split('=')[1].Trim();
            mainForm.standartPresetButton.Text = lines.First(x => x.Contains("$Axis_Standart")).Split('=')[1].Trim();
            mainForm.maxPresetButton.Text = lines.First(x => x.Contains("$Axis_Max")).Split('=')[1].Trim();
            // Clearing the items first stops repeated language loads from adding duplicate items.
            // Setting SelectedIndex to 0 puts the combo back on its first item every time the
            // language is applied, and it raises SelectedIndexChanged if the index actually
            // changes.
            mainForm.modeCombo.Items.Clear();
            mainForm.modeCombo.Items.Add(lines.First(x => x.Contains("$Axis_Normal_Mode")).Split('=')[1].Trim());
            mainForm.modeCombo.Items.Add(lines.First(x => x.Contains("$Axis_Expert_Mode")).Split('=')[1].Trim());
            mainForm.modeCombo.SelectedIndex = 0;
            mainForm.groupBox4Lab.Text = mainForm.groupBox5Lab.Text = lines.First(x => x.Contains("$Description")).Split('=')[1].Trim();
            mainForm.label92.Text = lines.First(x => x.Contains("$Model")).Split('=')[1].Trim();
            mainForm.mainRedirectButton.Text = mainForm.redirectButton.Text = mainForm.label65.Text = lines.First(x => x.Contains("$Redirects")).Split('=')[1].Trim();
            dataSaved = lines.First(x => x.Contains("$Data_saved")).Split('=')[1].Trim();
            Menu_Open_GameEngine = lines.First(x => x.Contains("$Menu_Open_GameEngine")).Split('=')[1].Trim();
            Menu_Tuning_center = lines.First(x => x.Contains("$Menu_Tuning_center")).Split('=')[1].Trim();
            Menu_Admin_mode = lines.First(x => x.Contains("$Menu_Admin_mode")).Split('=')[1].Trim();
            Menu_Expert_mode = lines.First(x => x.Contains("$Menu_Expert_mode")).Split('=')[1].Trim();
            Menu_Exit = lines.First(x => x.Contains("$Menu_Exit")).Split('=')[1].Trim();
            invalidPassword = lines.First(x => x.Contains("$Invalid_password")).Split('=')[1].Trim();
            presetCreated = lines.First(x => x.Contains("$Preset_Created")).Split('=')[1].Trim();
            axisAssigmentPresetLoaded = lines.First(x => x.Contains("$Axis_Assigment_Preset_Loaded")).Split('=')[1].Trim();
            interfacePresetLoaded = lines.First(x => x.Contains("$Interface_Preset_Loaded")).Split('=')[1].Trim();
            // The key text includes " = " with spaces, so it matches "$WindFromGame = ..." but not
            // the "$WindFromGame_ToolTip" line. A file that writes the entry without spaces around
            // '=' makes First throw.
            mainForm.label68.Text = lines.First(x => x.Contains("$WindFromGame = ")).Split('=')[1].Trim();
            mainForm.label69.Text = lines.First(x => x.Contains("$WindConst = ")).Split('=')[1].Trim();
            mainForm.groupBox8Lab.Text = lines.First(x => x.Contains("$Disable_game")).Split('=')[1].Trim();
            mainForm.label70.Text = lines.First(x => x.Contains("$Select_preset")).Split('=')[1].Trim();
            // Only these eight assignments write to comDeviceLab, in key order Com_Device1 to
            // Com_Device8.
            comDeviceLab[0] = lines.First(x => x.Contains("$Com_Device1")).Split('=')[1].Trim();
            comDeviceLab[1] = lines.First(x => x.Contains("$Com_Device2")).Split('=')[1].Trim();
            comDeviceLab[2] = lines.First(x => x.Contains("$Com_Device3")).Split('=')[1].Trim();
            comDeviceLab[3] = lines.First(x => x.Contains("$Com_Device4")).Split('=')[1].Trim();
            comDeviceLab[4] = lines.First(x => x.Contains("$Com_Device5")).Split('=')[1].Trim();
            comDeviceLab[5] = lines.First(x => x.Contains("$Com_Device6")).Split('=')[1].Trim();
            comDeviceLab[6] = lines.First(x => x.Contains("$Com_Device7")).Split('=')[1].Trim();
            comDeviceLab[7] = lines.First(x => x.Contains("$Com_Device8")).Split('=')[1].Trim();
            // toolTips is indexed by position. One ToolTip component can hold text for several
            // controls, and SetToolTip replaces any earlier text for that control, so calling this
            // method again simply overwrites the old language.
            mainForm.toolTips[0].SetToolTip(mainForm.startWithWindowsCheck, lines.First(x => x.Contains("$Autostart_ToolTip")).Split('=')[1].Trim());
            mainForm.toolTips[1].SetToolTip(mainForm.pictureBox2, lines.First(x => x.Contains("$ListenLocal_ToolTip")).Split('=')[1].Trim());
            mainForm.toolTips[2].SetToolTip(mainForm.listenLocalCheck, lines.First(x => x.Contains("$ListenLocal_ToolTip")).Split('=')[1].Trim());
            mainForm.toolTips[3].SetToolTip(mainForm.onOffButton, lines.First(x => x.Contains("$OnOff_ToolTip")).Split('=')[1].Trim());
            mainForm.toolTips[4].SetToolTip(mainForm.shutdownCentNumeric, lines.First(x => x.Contains("$Shutdown_ToolTip")).Split('=')[1].Trim());
            mainForm.toolTips[5].SetToolTip(mainForm.windCoefTrack, lines.First(x => x.Contains("$WindCoef_ToolTip")).Split('=')[1].Trim());
            mainForm.toolTips[6].SetToolTip(mainForm.windFromGamePanelCheck, lines.First(x => x.Contains("$WindFromGame_ToolTip")).Split('=')[1].Trim());
            mainForm.toolTips[7].SetToolTip(mainForm.windConstPanelCheck, lines.First(x => x.Contains("$WindAlways_ToolTip")).Split('=')[1].Trim());
            errorComPort = lines.First(x => x.Contains("$Error_ComPort")).Split('=')[1].Trim();
            // The "Ver. " prefix is fixed in code and not taken from the file. The key includes "
            // =", so only a line with a space before '=' qualifies.
            mainForm.label60.Text = "Ver. "+lines.First(x => x.Contains("$Version =")).Split('=')[1].Trim();
            noGameSelect = lines.First(x => x.Contains("$No_Game_Select")).Split('=')[1].Trim();
            mainForm.toolTips[8].SetToolTip(mainForm.gameCombo, lines.First(x => x.Contains("$GameList_ToolTip")).Split('=')[1].Trim());
            axisAHelp = lines.First(x => x.Contains("$AxisA_Description")).Split('=')[1].Trim();
            axisBHelp = lines.First(x => x.Contains("$AxisB_Description")).Split('=')[1].Trim();
            selAxisPreset = lines.First(x => x.Contains("$SelAxisPreset_Description")).Split('=')[1].Trim();
            axisPresetNotLoaded = lines.First(x => x.Contains("$AxisPreset_NotLoaded")).Split('=')[1].Trim();
            mainForm.toolTips[9].SetToolTip(mainForm.axisPresetCombo, lines.First(x => x.Contains("$AxisPresets_ToolTip")).Split('=')[1].Trim());
            mainForm.toolTips[10].SetToolTip(mainForm.comCombo, lines.First(x => x.Contains("$ComPort_ToolTip")).Split('=')[1].Trim());
            openInterfaceSettingToolTip = lines.First(x => x.Contains("$Settings_Interface_ToolTip")).Split('=')[1].Trim();
            closeInterfaceSettingToolTip = lines.First(x => x.Contains("$CloseSettings_Interface_ToolTip")).Split('=')[1].Trim();
            mainForm.toolTips[11].SetToolTip(mainForm.button4, lines.First(x => x.Contains("$Settings_Interface_ToolTip")).Split('=')[1].Trim());
            mainForm.toolTips[12].SetToolTip(mainForm.interfaceSettingsButton, lines.First(x => x.Contains("$Settings_Interface_ToolTip")).Split('=')[1].Trim());
            mainForm.toolTips[13].SetToolTip(mainForm.mainRedirectButton, lines.First(x => x.Contains("$RedirectButton_ToolTip")).Split('=')[1].Trim());
            mainForm.label76.Text = lines.First(x => x.Contains("$Serial_Device")).Split('=')[1].Trim();
            Menu_No_Expert_mode = lines.First(x => x.Contains("$Menu_No_Expert_mode")).Split('=')[1].Trim();
            patchToolTip = lines.First(x => x.Contains("$Patch_ToolTip")).Split('=')[1].Trim();
            deletePatchToolTip = lines.First(x => x.Contains("$Delete_Patch_ToolTip")).Split('=')[1].Trim();
            // The patch button's tooltip depends on its current caption. When the caption equals
            // the fixed literal compared here, the button gets patchToolTip; any other caption
            // gets deletePatchToolTip. The comparison uses that literal, not a value from the
            // language file.
            if (mainForm.patchGameButton.Text == "Настроить") mainForm.toolTipPatch.SetToolTip(mainForm.patchGameButton, patchToolTip); else mainForm.toolTipPatch.SetToolTip(mainForm.patchGameButton, deletePatchToolTip);
            openDescriptionGameToolTip = lines.First(x => x.Contains("$OpenDescriptionGame_ToolTip")).Split('=')[1].Trim();
            closeDescriptionGameToolTip = lines.First(x => x.Contains("$CloseDescriptionGame_ToolTip")).Split('=')[1].Trim();
            // Picks the open or close tooltip from the info panel's current visibility, so after a
            // language switch the tooltip matches the panel's state.
            if (mainForm.gameInfoPanel.Visible == false) mainForm.toolTipDescGame.SetToolTip(mainForm.button6, openDescriptionGameToolTip); else mainForm.toolTipDescGame.SetToolTip(mainForm.button6, closeDescriptionGameToolTip);
            notFoundDevice = lines.First(x => x.Contains("$Device_Not_found")).Split('=')[1].Trim();
            mainForm.groupBox11.Text = lines.First(x => x.Contains("$Serial_Wind")).Split('=')[1].Trim();
            mainForm.toolTips[14].SetToolTip(mainForm.windCoefAlwaysTrack, lines.First(x => x.Contains("$WindCoef_Always_ToolTip")).Split('=')[1].Trim());
            mainForm.groupBox12Lab.Text = lines.First(x => x.Contains("$Instruction")).Split('=')[1].Trim();
            mainForm.toolTips[15].SetToolTip(mainForm.instructionButton, lines.First(x => x.Contains("$Instruction_ToolTip")).Split('=')[1].Trim());
            mainForm.instructionButton.Text = lines.First(x => x.Contains("$Open_Manual")).Split('=')[1].Trim();
            okText = lines.First(x => x.Contains("$OK")).Split('=')[1].Trim();
            cancelText = lines.First(x => x.Contains("$Cancel")).Split('=')[1].Trim();
            gamePort_ToolTip = lines.First(x => x.Contains("$GamePort_ToolTip")).Split('=')[1].Trim();
            addRedirectPort_ToolTip = lines.First(x => x.Contains("$AddRedirectPort_ToolTip")).Split('=')[1].Trim();
            removeRedirectPort_ToolTip = lines.First(x => x.Contains("$RemoveRedirectPort_ToolTip")).Split('=')[1].Trim();
            mainForm.label82.Text = lines.First(x => x.Contains("$PlatformTest")).Split('=')[1].Trim();
            mainForm.label83.Text = lines.First(x => x.Contains("$BeltTest")).Split('=')[1].Trim();
            mainForm.toolTips[18].SetToolTip(mainForm.platformTestCheck, lines.First(x => x.Contains("$PlatformTest_ToolTip")).Split('=')[1].Trim());
            mainForm.toolTips[19].SetToolTip(mainForm.remniTestCheck, lines.First(x => x.Contains("$BeltTest_ToolTip")).Split('=')[1].Trim());
            // Reuses ToolTip components 18 and 19 for the labels beside the two test checkboxes,
            // so hovering either the checkbox or its label shows the same text.
            mainForm.toolTips[18].SetToolTip(mainForm.label82, lines.First(x => x.Contains("$PlatformTest_ToolTip")).Split('=')[1].Trim());
            mainForm.toolTips[19].SetToolTip(mainForm.label83, lines.First(x => x.Contains("$BeltTest_ToolTip")).Split('=')[1].Trim());
            mainForm.toolTips[20].SetToolTip(mainForm.windPorogTrack, lines.First(x => x.Contains("$WindThreshold_ToolTip")).Split('=')[1].Trim());
            // The " =" in the key excludes the $WindCoef_ToolTip and $WindCoef_Always_ToolTip
            // lines, which would otherwise also contain "$WindCoef".
            mainForm.label95.Text = lines.First(x => x.Contains("$WindCoef =")).Split('=')[1].Trim();
            // "$WindThreshold" is also contained in the $WindThreshold_ToolTip line, so this label
            // gets whichever of the two lines comes first in the file.
            mainForm.label96.Text = lines.First(x => x.Contains("$WindThreshold")).Split('=')[1].Trim();
        }

        /// <summary>
        /// Translates the tuning form from a fresh read of the same key file. It fails the same
        /// ways as the main-form loader: it throws on a missing file, missing key or missing '=',
        /// and leaves the earlier controls already updated.
        /// </summary>
        public void LoadLanguageToTuningForm(tuningForm tuningForm)
        {
            string[] lines = System.IO.File.ReadAllLines(langPath + "\\" + lang + ".ini");
            tuningForm.Text = lines.First(x => x.Contains("$TuningForm")).Split('=')[1].Trim();
            tuningForm.groupBox2.Text = lines.First(x => x.Contains("$Tuning_Center")).Split('=')[1].Trim();
            // Each axis name goes to two labels on this form, both filled from the same keys the
            // main form uses.
            tuningForm.label9.Text = tuningForm.label45.Text = lines.First(x => x.Contains("$Roll")).Split('=')[1].Trim();
            tuningForm.label8.Text = tuningForm.label46.Text = lines.First(x => x.Contains("$Pitch")).Split('=')[1].Trim();
            tuningForm.label7.Text = tuningForm.label47.Text = lines.First(x => x.Contains("$Heave")).Split('=')[1].Trim();
            tuningForm.label6.Text = tuningForm.label50.Text = lines.First(x => x.Contains("$Yaw")).Split('=')[1].Trim();
            tuningForm.label5.Text = tuningForm.label49.Text = lines.First(x => x.Contains("$Sway")).Split('=')[1].Trim();
            tuningForm.label4.Text = tuningForm.label48.Text = lines.First(x => x.Contains("$Surge")).Split('=')[1].Trim();
            // $Extra1 to $Extra3 are read only by this method.
            tuningForm.label3.Text = tuningForm.label53.Text = lines.First(x => x.Contains("$Extra1")).Split('=')[1].Trim();
            tuningForm.label2.Text = tuningForm.label52.Text = lines.First(x => x.Contains("$Extra2")).Split('=')[1].Trim();
            tuningForm.label1.Text = tuningForm.label51.Text = lines.First(x => x.Contains("$Extra3")).Split('=')[1].Trim();
            tuningForm.label22.Text = lines.First(x => x.Contains("$Wind")).Split('=')[1].Trim();
            tuningForm.groupBox1.Text = lines.First(x => x.Contains("$GameLimits_MaxMin")).Split('=')[1].Trim();
            tuningForm.label10.Text = lines.First(x => x.Contains("$Game_Max")).Split('=')[1].Trim();
            tuningForm.label11.Text = lines.First(x => x.Contains("$Game_Min")).Split('=')[1].Trim();
            tuningForm.groupBox3.Text = lines.First(x => x.Contains("$Game_DataRaw")).Split('=')[1].Trim();
            tuningForm.label21.Text = lines.First(x => x.Contains("$Hex")).Split('=')[1].Trim();
            tuningForm.groupBox4.Text = lines.First(x => x.Contains("$Output_data")).Split('=')[1].Trim();
            // $Interface0 is read only here; $Interface1 to $Interface8 also caption the main
            // form's interface buttons.
            tuningForm.label23.Text = lines.First(x => x.Contains("$Interface0")).Split('=')[1].Trim();
            tuningForm.label13.Text = lines.First(x => x.Contains("$Interface1")).Split('=')[1].Trim();
            tuningForm.label16.Text = lines.First(x => x.Contains("$Interface2")).Split('=')[1].Trim();
            tuningForm.label18.Text = lines.First(x => x.Contains("$Interface3")).Split('=')[1].Trim();
            tuningForm.label20.Text = lines.First(x => x.Contains("$Interface4")).Split('=')[1].Trim();
            tuningForm.label14.Text = lines.First(x => x.Contains("$Interface5")).Split('=')[1].Trim();
            tuningForm.label15.Text = lines.First(x => x.Contains("$Interface6")).Split('=')[1].Trim();
            tuningForm.label17.Text = lines.First(x => x.Contains("$Interface7")).Split('=')[1].Trim();
            tuningForm.label19.Text = lines.First(x => x.Contains("$Interface8")).Split('=')[1].Trim();
            tuningForm.label12.Text = lines.First(x => x.Contains("$Game_Selected")).Split('=')[1].Trim();
            tuningForm.CaptureButton.Text = lines.First(x => x.Contains("$Capture_MaxMin")).Split('=')[1].Trim();
            tuningForm.SaveButton.Text = lines.First(x => x.Contains("$Save_New_Settings")).Split('=')[1].Trim();
        }

        /// <summary>
        /// Translates the preset-name dialog: its title, prompt and the OK and Cancel captions
        /// shared with other forms.
        /// </summary>
        public void LoadLanguageToCreatePresetsForm(createPresetsForm createPresetsForm)
        {
            string[] lines = System.IO.File.ReadAllLines(langPath + "\\" + lang + ".ini");
            createPresetsForm.Text = lines.First(x => x.Contains("$CreatePresetsForm")).Split('=')[1].Trim();
            createPresetsForm.label1.Text = lines.First(x => x.Contains("$Enter_preset_name")).Split('=')[1].Trim();
            createPresetsForm.button1.Text = lines.First(x => x.Contains("$OK")).Split('=')[1].Trim();
            createPresetsForm.button2.Text = lines.First(x => x.Contains("$Cancel")).Split('=')[1].Trim();
        }

        /// <summary>
        /// Translates the version-info dialog's title and its two button captions.
        /// </summary>
        public void LoadLanguageToVersionInfoForm(versionInfoForm versionInfoForm)
        {
            string[] lines = System.IO.File.ReadAllLines(langPath + "\\" + lang + ".ini");
            versionInfoForm.Text = lines.First(x => x.Contains("$VersionInfo_Form")).Split('=')[1].Trim();
            versionInfoForm.button1.Text = lines.First(x => x.Contains("$Download")).Split('=')[1].Trim();
            versionInfoForm.button2.Text = lines.First(x => x.Contains("$Cancel")).Split('=')[1].Trim();
        }

        /// <summary>
        /// Translates the filter form. The lookups follow the same first-match rules, so related
        /// key names must appear in a suitable order in the file.
        /// </summary>
        public void LoadLanguageToFilterForm(filterForm filterForm)
        {
            string[] lines = System.IO.File.ReadAllLines(langPath + "\\" + lang + ".ini");
            filterForm.Text = lines.First(x => x.Contains("$FilterForm")).Split('=')[1].Trim();
            filterForm.label45.Text = lines.First(x => x.Contains("$Smoothing")).Split('=')[1].Trim();
            // The previous lookup for "$Smoothing" is also satisfied by the $Smoothing_Sim line.
            // label45 and label5 therefore get different texts only if the $Smoothing line comes
            // before $Smoothing_Sim in the file.
            filterForm.label5.Text = lines.First(x => x.Contains("$Smoothing_Sim")).Split('=')[1].Trim();
            filterForm.label1.Text = lines.First(x => x.Contains("$Non_linear")).Split('=')[1].Trim();
            filterForm.label2.Text = lines.First(x => x.Contains("$Death_zone")).Split('=')[1].Trim();
            filterForm.label3.Text = lines.First(x => x.Contains("$Anti_roll")).Split('=')[1].Trim();
            filterForm.label4.Text = lines.First(x => x.Contains("$ToZero")).Split('=')[1].Trim();
            filterForm.button1.Text = lines.First(x => x.Contains("$OK")).Split('=')[1].Trim();
            filterForm.button2.Text = lines.First(x => x.Contains("$Cancel")).Split('=')[1].Trim();
            // Eight clear buttons share one lookup through chained assignment.
            filterForm.button7.Text = filterForm.button8.Text = filterForm.clearSimSmoothingButton.Text = filterForm.button6.Text = filterForm.button3.Text = filterForm.button4.Text = filterForm.button5.Text = filterForm.clearSmoothingButton.Text = lines.First(x => x.Contains("$Clear")).Split('=')[1].Trim();
        }

        /// <summary>
        /// String.Contains is case-sensitive, so the "$Password" lookup below does not match the
        /// "$Enter_password" line used for the title.
        /// </summary>
        public void LoadLanguageToEnterPasswordForm(interPasswordForm interPasswordForm)
        {
            string[] lines = System.IO.File.ReadAllLines(langPath + "\\" + lang + ".ini");
            interPasswordForm.Text = lines.First(x => x.Contains("$Enter_password")).Split('=')[1].Trim();
            interPasswordForm.label45.Text = lines.First(x => x.Contains("$Password")).Split('=')[1].Trim();
            interPasswordForm.button1.Text = lines.First(x => x.Contains("$OK")).Split('=')[1].Trim();
        }

        /// <summary>
        /// Uses the same "$Select_preset" key as the main form's label70, so both show the same
        /// prompt text.
        /// </summary>
        public void LoadLanguageToPresetsForm(presetsForm presetsForm)
        {
            string[] lines = System.IO.File.ReadAllLines(langPath + "\\" + lang + ".ini");
            presetsForm.Text = lines.First(x => x.Contains("$PresetsForm")).Split('=')[1].Trim();
            presetsForm.label1.Text = lines.First(x => x.Contains("$Select_preset")).Split('=')[1].Trim();
            presetsForm.button1.Text = lines.First(x => x.Contains("$Create_preset")).Split('=')[1].Trim();
        }

        /// <summary>
        /// Besides the title and OK caption, this method stores two plain strings on the redirect
        /// form rather than setting control captions.
        /// </summary>
        public void LoadLanguageToRedirectForm(redirectForm redirectForm)
        {
            string[] lines = System.IO.File.ReadAllLines(langPath + "\\" + lang + ".ini");
            // The key ends with a space, so the file must have a space between "$Redirect_Form"
            // and '=' for this lookup to match.
            redirectForm.Text = lines.First(x => x.Contains("$Redirect_Form ")).Split('=')[1].Trim();
            redirectForm.button3.Text = lines.First(x => x.Contains("$OK")).Split('=')[1].Trim();
            // ipText and portText are string members of redirectForm, not control captions; the
            // form's own code decides where they appear.
            redirectForm.ipText = lines.First(x => x.Contains("$Ip_Redirect")).Split('=')[1].Trim();
            redirectForm.portText = lines.First(x => x.Contains("$Port_Redirect")).Split('=')[1].Trim();
        }

        /// <summary>
        /// Translates the address dialog using the same Ip and Port redirect keys as the redirect
        /// form, plus the shared OK and Cancel captions.
        /// </summary>
        public void LoadLanguageToIpForm(ipForm ipForm)
        {
            string[] lines = System.IO.File.ReadAllLines(langPath + "\\" + lang + ".ini");
            // As with the redirect form title, the trailing space in the key means the file must
            // have a space before '=' on this line.
            ipForm.Text = lines.First(x => x.Contains("$Ip_Form ")).Split('=')[1].Trim();
            ipForm.label1.Text = lines.First(x => x.Contains("$Ip_Redirect")).Split('=')[1].Trim();
            ipForm.label2.Text = lines.First(x => x.Contains("$Port_Redirect")).Split('=')[1].Trim();
            ipForm.button1.Text = lines.First(x => x.Contains("$OK")).Split('=')[1].Trim();
            ipForm.button2.Text = lines.First(x => x.Contains("$Cancel")).Split('=')[1].Trim();
        }
    }
}
