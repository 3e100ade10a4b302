/*
 * Declares part of the program's main window as a partial WinForms form: a static flag shared by
 * all instances, two native function imports, a background thread field and the fields that hold
 * each control of the window. These declarations create no controls; each control field stays null
 * until it is assigned, so code that touches a control has to run after that assignment. The
 * largest block is a grid of aDof1 to aDof6 by axes 1 to 8, where every cell has a proc and a
 * force ComboBox, a dir CheckBox, a dir Panel and an flt Button. The public fields let other
 * classes read and change those controls directly, while the private ones are reachable only from
 * the form's own members.
 */
using System;
using System.Drawing.Text;
using System.Runtime.InteropServices;
using System.Threading;
using System.Windows.Forms;
using Microsoft.Win32;

namespace GameEngine
{
    public partial class mainForm : Form
    {
        /// <summary>
        /// Static, so one value is shared by every mainForm instance and can be read or set through
        /// the type name without a form reference. It starts false when the type is first used and
        /// keeps its value for the life of the process rather than of one window, so closing a form
        /// does not reset it.
        /// </summary>
        public static bool terminated = false;

        /// <summary>
        /// Imports the Win32 GDI function that builds a rectangle region with rounded corners and
        /// returns its handle as IntPtr, or IntPtr.Zero on failure. The right and bottom edges are
        /// exclusive, and the last two arguments size the corner ellipse: for example (0, 0, 300,
        /// 200, 20, 20) gives a 300 by 200 region whose corners follow circles of radius 10. The
        /// caller owns the returned handle and must release it with DeleteObject unless it is
        /// handed over to the system, such as through SetWindowRgn.
        /// </summary>
        [DllImport("Gdi32.dll", EntryPoint = "CreateRoundRectRgn")]
        private static extern IntPtr CreateRoundRectRgn
        (
            int nLeftRect,     // x-coordinate of upper-left corner
            int nTopRect,      // y-coordinate of upper-left corner
            int nRightRect,    // x-coordinate of lower-right corner
            int nBottomRect,   // y-coordinate of lower-right corner
            int nWidthEllipse, // width of ellipse
            int nHeightEllipse // height of ellipse
        );

        /// <summary>
        /// Five separate instance integers; C# gives each the default 0, so reading one before any
        /// assignment yields 0.
        /// </summary>
        int desc1Left, desc2Left, desc3Left, desc4Left, desc5Left;

        /// <summary>
        /// Null until a Thread is constructed and assigned. Code running on that thread must not
        /// touch the form's controls directly, because WinForms controls belong to the thread that
        /// created their handles; such work has to be marshalled with Invoke or BeginInvoke.
        /// </summary>
        Thread thSendData;

        /// <summary>
        /// The tab control and its four pages, tabPage1 to tabPage4, use the Custom types rather
        /// than the stock TabControl and TabPage, so their drawing and behaviour come from those
        /// classes.
        /// </summary>
        private CustomTabControl tabControl1;
        private CustomTabPage tabPage1;
        private CustomTabPage tabPage2;
        private Panel interfaceMenuPanel;
        private CustomTabPage tabPage3;
        private CustomTabPage tabPage4;
        private Panel interfacePanel;
        private Label label7;
        /// <summary>
        /// Shutdown, interface and startup each get one TextBox here and one Ms ComboBox just
        /// below; nothing in the declarations links a TextBox to its ComboBox, so readers must pair
        /// them by name.
        /// </summary>
        private TextBox shutdownText;
        private TextBox interfaceText;
        private TextBox startupText;
        private ComboBox shutdownMsCombo;
        private ComboBox interfaceMsCombo;
        private ComboBox startupMsCombo;
        /// <summary>
        /// For these plain ComboBoxes SelectedItem is null and SelectedIndex is -1 until an item is
        /// chosen or set, so any reader has to handle that case.
        /// </summary>
        private ComboBox stopCombo;
        private ComboBox dataCombo;
        private ComboBox bitsCombo;
        private ComboBox presetsCombo;
        private Panel axisMenuPanel;
        public CustomButton axisBButton;
        public CustomButton axisAButton;
        public CustomComboBox gameCombo;
        private Panel advancedModePanel;
        /// <summary>
        /// Start of the aDof6 row of the axis grid: for each of axes 1 to 6 there is a proc
        /// ComboBox, a force ComboBox, a dir CheckBox and an flt Button. Axes 7 and 8 of every row
        /// are declared further down, with the dir Panels after them. No array holds these
        /// controls, so code that walks the grid has to reach all forty-eight cells by their own
        /// field names.
        /// </summary>
        public ComboBox procAxis6aDof6Combo;
        public ComboBox forceAxis6aDof6Combo;
        public ComboBox procAxis5aDof6Combo;
        public ComboBox forceAxis5aDof6Combo;
        public ComboBox procAxis4aDof6Combo;
        public ComboBox forceAxis4aDof6Combo;
        public ComboBox procAxis3aDof6Combo;
        public ComboBox forceAxis3aDof6Combo;
        public ComboBox procAxis2aDof6Combo;
        public ComboBox forceAxis2aDof6Combo;
        public CheckBox dirAxis6aDof6Check;
        public Button fltAxis6aDof6Button;
        public CheckBox dirAxis5aDof6Check;
        public Button fltAxis5aDof6Button;
        public CheckBox dirAxis4aDof6Check;
        public Button fltAxis4aDof6Button;
        public CheckBox dirAxis3aDof6Check;
        public Button fltAxis3aDof6Button;
        public CheckBox dirAxis2aDof6Check;
        public Button fltAxis2aDof6Button;
        public CheckBox dirAxis1aDof6Check;
        public Button fltAxis1aDof6Button;
        public ComboBox procAxis1aDof6Combo;
        public ComboBox forceAxis1aDof6Combo;
        public Label label40;
        public Label label41;
        public Label label42;
        public Label label43;
        public Label label44;
        /// <summary>
        /// aDof5 row for axes 1 to 6, with the same four controls per axis as aDof6 above.
        /// </summary>
        public ComboBox procAxis6aDof5Combo;
        public ComboBox forceAxis6aDof5Combo;
        public ComboBox procAxis5aDof5Combo;
        public ComboBox forceAxis5aDof5Combo;
        public ComboBox procAxis4aDof5Combo;
        public ComboBox forceAxis4aDof5Combo;
        public ComboBox procAxis3aDof5Combo;
        public ComboBox forceAxis3aDof5Combo;
        public ComboBox procAxis2aDof5Combo;
        public ComboBox forceAxis2aDof5Combo;
        public CheckBox dirAxis6aDof5Check;
        public Button fltAxis6aDof5Button;
        public CheckBox dirAxis5aDof5Check;
        public Button fltAxis5aDof5Button;
        public CheckBox dirAxis4aDof5Check;
        public Button fltAxis4aDof5Button;
        public CheckBox dirAxis3aDof5Check;
        public Button fltAxis3aDof5Button;
        public CheckBox dirAxis2aDof5Check;
        public Button fltAxis2aDof5Button;
        public CheckBox dirAxis1aDof5Check;
        public Button fltAxis1aDof5Button;
        public ComboBox procAxis1aDof5Combo;
        public ComboBox forceAxis1aDof5Combo;
        public Label label35;
        public Label label36;
        public Label label37;
        public Label label38;
        public Label label39;
        /// <summary>
        /// aDof4 row for axes 1 to 6, same layout.
        /// </summary>
        public ComboBox procAxis6aDof4Combo;
        public ComboBox forceAxis6aDof4Combo;
        public ComboBox procAxis5aDof4Combo;
        public ComboBox forceAxis5aDof4Combo;
        public ComboBox procAxis4aDof4Combo;
        public ComboBox forceAxis4aDof4Combo;
        public ComboBox procAxis3aDof4Combo;
        public ComboBox forceAxis3aDof4Combo;
        public ComboBox procAxis2aDof4Combo;
        public ComboBox forceAxis2aDof4Combo;
        public CheckBox dirAxis6aDof4Check;
        public Button fltAxis6aDof4Button;
        public CheckBox dirAxis5aDof4Check;
        public Button fltAxis5aDof4Button;
        public CheckBox dirAxis4aDof4Check;
        public Button fltAxis4aDof4Button;
        public CheckBox dirAxis3aDof4Check;
        public Button fltAxis3aDof4Button;
        public CheckBox dirAxis2aDof4Check;
        public Button fltAxis2aDof4Button;
        public CheckBox dirAxis1aDof4Check;
        public Button fltAxis1aDof4Button;
        public ComboBox procAxis1aDof4Combo;
        public ComboBox forceAxis1aDof4Combo;
        public Label label30;
        public Label label31;
        public Label label32;
        public Label label33;
        public Label label34;
        /// <summary>
        /// aDof3 row for axes 1 to 6, same layout.
        /// </summary>
        public ComboBox procAxis6aDof3Combo;
        public ComboBox forceAxis6aDof3Combo;
        public ComboBox procAxis5aDof3Combo;
        public ComboBox forceAxis5aDof3Combo;
        public ComboBox procAxis4aDof3Combo;
        public ComboBox forceAxis4aDof3Combo;
        public ComboBox procAxis3aDof3Combo;
        public ComboBox forceAxis3aDof3Combo;
        public ComboBox procAxis2aDof3Combo;
        public ComboBox forceAxis2aDof3Combo;
        public CheckBox dirAxis6aDof3Check;
        public Button fltAxis6aDof3Button;
        public CheckBox dirAxis5aDof3Check;
        public Button fltAxis5aDof3Button;
        public CheckBox dirAxis4aDof3Check;
        public Button fltAxis4aDof3Button;
        public CheckBox dirAxis3aDof3Check;
        public Button fltAxis3aDof3Button;
        public CheckBox dirAxis2aDof3Check;
        public Button fltAxis2aDof3Button;
        public CheckBox dirAxis1aDof3Check;
        public Button fltAxis1aDof3Button;
        public ComboBox procAxis1aDof3Combo;
        public ComboBox forceAxis1aDof3Combo;
        public Label label25;
        public Label label26;
        public Label label27;
        public Label label28;
        public Label label29;
        /// <summary>
        /// aDof2 row for axes 1 to 6, same layout.
        /// </summary>
        public ComboBox procAxis6aDof2Combo;
        public ComboBox forceAxis6aDof2Combo;
        public ComboBox procAxis5aDof2Combo;
        public ComboBox forceAxis5aDof2Combo;
        public ComboBox procAxis4aDof2Combo;
        public ComboBox forceAxis4aDof2Combo;
        public ComboBox procAxis3aDof2Combo;
        public ComboBox forceAxis3aDof2Combo;
        public ComboBox procAxis2aDof2Combo;
        public ComboBox forceAxis2aDof2Combo;
        public CheckBox dirAxis6aDof2Check;
        public Button fltAxis6aDof2Button;
        public CheckBox dirAxis5aDof2Check;
        public Button fltAxis5aDof2Button;
        public CheckBox dirAxis4aDof2Check;
        public Button fltAxis4aDof2Button;
        public CheckBox dirAxis3aDof2Check;
        public Button fltAxis3aDof2Button;
        public CheckBox dirAxis2aDof2Check;
        public Button fltAxis2aDof2Button;
        public CheckBox dirAxis1aDof2Check;
        public Button fltAxis1aDof2Button;
        public ComboBox procAxis1aDof2Combo;
        public ComboBox forceAxis1aDof2Combo;
        public Label label16;
        public Label label17;
        public Label label18;
        public Label label19;
        public Label label20;
        /// <summary>
        /// aDof1 row for axes 1 to 6, same layout.
        /// </summary>
        public ComboBox procAxis6aDof1Combo;
        public ComboBox forceAxis6aDof1Combo;
        public ComboBox procAxis5aDof1Combo;
        public ComboBox forceAxis5aDof1Combo;
        public ComboBox procAxis4aDof1Combo;
        public ComboBox forceAxis4aDof1Combo;
        public ComboBox procAxis3aDof1Combo;
        public ComboBox forceAxis3aDof1Combo;
        public ComboBox procAxis2aDof1Combo;
        public ComboBox forceAxis2aDof1Combo;
        public CheckBox dirAxis6aDof1Check;
        public Button fltAxis6aDof1Button;
        public CheckBox dirAxis5aDof1Check;
        public Button fltAxis5aDof1Button;
        public CheckBox dirAxis4aDof1Check;
        public Button fltAxis4aDof1Button;
        public CheckBox dirAxis3aDof1Check;
        public Button fltAxis3aDof1Button;
        public CheckBox dirAxis2aDof1Check;
        public Button fltAxis2aDof1Button;
        public CheckBox dirAxis1aDof1Check;
        public Button fltAxis1aDof1Button;
        public ComboBox procAxis1aDof1Combo;
        public ComboBox forceAxis1aDof1Combo;
        public Label label24;
        public Label label23;
        public Label label22;
        public Label label15;
        /// <summary>
        /// From label14 down to label9 the Labels are private, unlike the public ones above, so
        /// other classes cannot reach them.
        /// </summary>
        private Label label14;
        private Label label13;
        private Label label12;
        private Label label11;
        private Label label10;
        private Label label9;
        /// <summary>
        /// Three extra test rows each pair a stock TrackBar with a TextBox and a clear Button. A
        /// TrackBar keeps Value within Minimum and Maximum, which default to 0 and 10, and setting
        /// Value outside them throws ArgumentOutOfRangeException.
        /// </summary>
        private Button clearExtra3TestButton;
        private TextBox extra3TestText;
        private TrackBar extra3TestTrack;
        private Label label51;
        private Button clearExtra2TestButton;
        private TextBox extra2TestText;
        private TrackBar extra2TestTrack;
        private Label label52;
        private Button clearExtra1TestButton;
        private TextBox extra1TestText;
        private TrackBar extra1TestTrack;
        private Label label53;
        /// <summary>
        /// Six test rows, surge, sway, yaw, heave, pitch and roll, each combine a clear Button, a
        /// TextBox and a CustomTrackBar. The three fields in a row are independent objects, so
        /// keeping the text and the track in step is the job of whatever code updates them.
        /// </summary>
        private Button clearSurgeTestButton;
        private TextBox surgeTestText;
        private CustomTrackBar surgeTestTrack;
        private Button clearSwayTestButton;
        private TextBox swayTestText;
        private CustomTrackBar swayTestTrack;
        private Button clearYawTestButton;
        private TextBox yawTestText;
        private CustomTrackBar yawTestTrack;
        private Button clearHeaveTestButton;
        private TextBox heaveTestText;
        private CustomTrackBar heaveTestTrack;
        private Button clearPitchTestButton;
        private TextBox pitchTestText;
        private CustomTrackBar pitchTestTrack;
        private Button clearRollTestButton;
        private TextBox rollTestText;
        private CustomTrackBar rollTestTrack;
        /// <summary>
        /// Axes 7 and 8 for every row from aDof6 down to aDof1, with the same four controls per
        /// axis as axes 1 to 6.
        /// </summary>
        public ComboBox procAxis8aDof6Combo;
        public ComboBox forceAxis8aDof6Combo;
        public ComboBox procAxis7aDof6Combo;
        public ComboBox forceAxis7aDof6Combo;
        public CheckBox dirAxis8aDof6Check;
        public Button fltAxis8aDof6Button;
        public CheckBox dirAxis7aDof6Check;
        public Button fltAxis7aDof6Button;
        public ComboBox procAxis8aDof5Combo;
        public ComboBox forceAxis8aDof5Combo;
        public ComboBox procAxis7aDof5Combo;
        public ComboBox forceAxis7aDof5Combo;
        public CheckBox dirAxis8aDof5Check;
        public Button fltAxis8aDof5Button;
        public CheckBox dirAxis7aDof5Check;
        public Button fltAxis7aDof5Button;
        /// <summary>
        /// The aDof4 part for axes 7 and 8 starts with the force ComboBox; its procAxis8aDof4Combo
        /// partner is declared lower, next to langCombo.
        /// </summary>
        public ComboBox forceAxis8aDof4Combo;
        public ComboBox procAxis7aDof4Combo;
        public ComboBox forceAxis7aDof4Combo;
        public CheckBox dirAxis8aDof4Check;
        public Button fltAxis8aDof4Button;
        public CheckBox dirAxis7aDof4Check;
        public Button fltAxis7aDof4Button;
        public ComboBox procAxis8aDof3Combo;
        public ComboBox forceAxis8aDof3Combo;
        public ComboBox procAxis7aDof3Combo;
        public ComboBox forceAxis7aDof3Combo;
        public CheckBox dirAxis8aDof3Check;
        public Button fltAxis8aDof3Button;
        public CheckBox dirAxis7aDof3Check;
        public Button fltAxis7aDof3Button;
        public ComboBox procAxis8aDof2Combo;
        public ComboBox forceAxis8aDof2Combo;
        public ComboBox procAxis7aDof2Combo;
        public ComboBox forceAxis7aDof2Combo;
        public CheckBox dirAxis8aDof2Check;
        public Button fltAxis8aDof2Button;
        public CheckBox dirAxis7aDof2Check;
        public Button fltAxis7aDof2Button;
        public ComboBox procAxis8aDof1Combo;
        public ComboBox forceAxis8aDof1Combo;
        public ComboBox procAxis7aDof1Combo;
        public ComboBox forceAxis7aDof1Combo;
        public CheckBox dirAxis8aDof1Check;
        public Button fltAxis8aDof1Button;
        public CheckBox dirAxis7aDof1Check;
        public Button fltAxis7aDof1Button;
        /// <summary>
        /// Next come the forty-eight dir Panels, one for each axis 1 to 8 in each of aDof1 to
        /// aDof6. They are declared in a mixed order rather than row by row, and each is private,
        /// unlike the public CheckBoxes whose names they share.
        /// </summary>
        private Label label54;
        private Label label55;
        private Panel dirAxis1aDof1Panel;
        private Panel dirAxis8aDof1Panel;
        private Panel dirAxis7aDof1Panel;
        private Panel dirAxis6aDof1Panel;
        private Panel dirAxis5aDof1Panel;
        private Panel dirAxis4aDof1Panel;
        private Panel dirAxis3aDof1Panel;
        private Panel dirAxis2aDof1Panel;
        private Panel dirAxis8aDof6Panel;
        private Panel dirAxis8aDof5Panel;
        private Panel dirAxis7aDof6Panel;
        private Panel dirAxis8aDof4Panel;
        private Panel dirAxis6aDof6Panel;
        private Panel dirAxis7aDof5Panel;
        private Panel dirAxis5aDof6Panel;
        private Panel dirAxis8aDof3Panel;
        private Panel dirAxis4aDof6Panel;
        private Panel dirAxis6aDof5Panel;
        private Panel dirAxis3aDof6Panel;
        private Panel dirAxis7aDof4Panel;
        private Panel dirAxis2aDof6Panel;
        private Panel dirAxis5aDof5Panel;
        private Panel dirAxis1aDof6Panel;
        private Panel dirAxis8aDof2Panel;
        private Panel dirAxis4aDof5Panel;
        private Panel dirAxis6aDof4Panel;
        private Panel dirAxis3aDof5Panel;
        private Panel dirAxis7aDof3Panel;
        private Panel dirAxis2aDof5Panel;
        private Panel dirAxis5aDof4Panel;
        private Panel dirAxis1aDof5Panel;
        private Panel dirAxis4aDof4Panel;
        private Panel dirAxis6aDof3Panel;
        private Panel dirAxis3aDof4Panel;
        private Panel dirAxis7aDof2Panel;
        private Panel dirAxis2aDof4Panel;
        private Panel dirAxis5aDof3Panel;
        private Panel dirAxis1aDof4Panel;
        private Panel dirAxis4aDof3Panel;
        private Panel dirAxis6aDof2Panel;
        private Panel dirAxis3aDof3Panel;
        private Panel dirAxis2aDof3Panel;
        private Panel dirAxis5aDof2Panel;
        private Panel dirAxis1aDof3Panel;
        private Panel dirAxis4aDof2Panel;
        private Panel dirAxis3aDof2Panel;
        private Panel dirAxis2aDof2Panel;
        private Panel dirAxis1aDof2Panel;
        /// <summary>
        /// The aDof4 axis 8 proc ComboBox, declared apart from the rest of its row.
        /// </summary>
        public ComboBox procAxis8aDof4Combo;
        private CustomComboBox langCombo;
        public CustomButton axisButton;
        public CustomButton interfaceButton;
        public CustomButton outputButton;
        public CustomButton toolsButton;
        /// <summary>
        /// The interfaceN Buttons are declared from 8 down to 1; interface0Button, a ninth, sits
        /// further down with the dev buttons.
        /// </summary>
        public Button interface8Button;
        public Button interface7Button;
        public Button interface6Button;
        public Button interface5Button;
        public Button interface4Button;
        public Button interface3Button;
        public Button interface2Button;
        public Button interface1Button;
        public Button presetsButton;
        public Button resetButton;
        public Label label8;
        public Label label56;
        public Label label57;
        public Label label21;
        public Label label6;
        public Label label5;
        public Label label4;
        public Label label3;
        public Label label2;
        public Label label1;
        public Button saveInterfaceButton;
        public Button resetPresetButton;
        public Button createPresetButton;
        public GroupBox groupBox1;
        public Label label48;
        public Label label49;
        public Label label50;
        public Label label47;
        public Label label46;
        public CustomButton turnOnTestButton;
        public Label label45;
        public GroupBox groupBox2;
        public Button button1;
        public CustomCheckBox startWithWindowsCheck;
        public Label label58;
        private PictureBox pictureBox1;
        private Label label59;
        /// <summary>
        /// Port values are held in TextBoxes, so they arrive as strings; turning one into a number
        /// needs parsing, and an empty or non-numeric entry has to be handled at that step.
        /// </summary>
        private TextBox gamePortText;
        private Panel baseModePanel;
        /// <summary>
        /// Three preset CustomButtons, max, standart and min, kept under those names.
        /// </summary>
        public CustomButton maxPresetButton;
        public CustomButton standartPresetButton;
        public CustomButton minPresetButton;
        public Label label61;
        public ComboBox modeCombo;
        public Panel groupBox4;
        private TextBox redirectPortText;
        public Label label65;
        private CustomPictureBox gamePicture;
        private TextBox procWindText;
        /// <summary>
        /// Fully qualified because System.Threading is also imported and defines its own Timer, so
        /// the bare name would be ambiguous. A WinForms Timer raises Tick on the UI thread, so
        /// unlike work on thSendData its handler can touch the controls directly.
        /// </summary>
        private System.Windows.Forms.Timer timer1;
        public Button button3;
        public Button button2;
        public CustomComboBox axisPresetCombo;
        public Label label70;
        public CustomCheckBox listenLocalCheck;
        public Label label72;
        /// <summary>
        /// pidText and vidText form the first of three pid and vid TextBox pairs; pidText2,
        /// vidText2, pidText3 and vidText3 are declared further down.
        /// </summary>
        private TextBox pidText;
        public Label label71;
        private TextBox vidText;
        public Label label73;
        public PictureBox pictureBox2;
        public Button redirectButton;
        /// <summary>
        /// ShowDialog returns DialogResult.OK only when the user picks a file, and FileName is
        /// meaningful only in that case.
        /// </summary>
        private OpenFileDialog openFileDialog1;
        public Label label60;
        public Label label75;
        public CustomButton patchGameButton;
        /// <summary>
        /// As with the file dialog, SelectedPath should be read only after ShowDialog returns
        /// DialogResult.OK.
        /// </summary>
        private FolderBrowserDialog folderBrowserDialog1;
        public ComboBox comCombo;
        public Label label76;
        private TextBox serNumberText;
        private CheckBox mayDeletePatchCheck;
        public Button interfaceSettingsButton;
        private TextBox pidText3;
        private TextBox vidText3;
        private TextBox pidText2;
        private TextBox vidText2;
        private Panel adminDevicesPanel;
        /// <summary>
        /// Six dev Buttons numbered 6 down to 1, grouped with adminDevicesPanel above them.
        /// </summary>
        public Button dev6Button;
        public Button dev5Button;
        public Button dev4Button;
        public Button dev3Button;
        public Button dev2Button;
        public Button dev1Button;
        public Button interface0Button;
        /// <summary>
        /// Six device slots follow, each a Label, a PictureBox and an image Button, declared in the
        /// order 2, 5, 6, 3, 4, 1. No collection groups them, so code that handles every slot must
        /// name each set.
        /// </summary>
        private Panel devicesPanel;
        private Label dev2Label;
        private PictureBox dev2Picture;
        private Button dev2ImageButton;
        private Label dev5Label;
        private PictureBox dev5Picture;
        private Button dev5ImageButton;
        private Label dev6Label;
        private PictureBox dev6Picture;
        private Button dev6ImageButton;
        private Label dev3Label;
        private PictureBox dev3Picture;
        private Button dev3ImageButton;
        private Label dev4Label;
        private PictureBox dev4Picture;
        private Button dev4ImageButton;
        private Label dev1Label;
        private PictureBox dev1Picture;
        private Button dev1ImageButton;
        public Label label77;
        public CustomButton button4;
        public CustomButton button6;
        private PictureBox helpGamePicture;
        public Panel gameInfoPanel;
        /// <summary>
        /// Five descGameButton CustomButtons numbered 5 down to 1.
        /// </summary>
        public CustomButton descGameButton5;
        public CustomButton descGameButton4;
        public CustomButton descGameButton3;
        public CustomButton descGameButton2;
        public CustomButton descGameButton1;
        public CustomButton mainRedirectButton;
        public GroupBox groupBox11;
        private Label label79;
        public Label label80;
        public Label label84;
        /// <summary>
        /// textBox3 to textBox5 and comboBox4 to comboBox6 are private, so only the form's own
        /// members can reach them.
        /// </summary>
        private TextBox textBox3;
        private TextBox textBox4;
        private TextBox textBox5;
        private ComboBox comboBox4;
        private ComboBox comboBox5;
        private ComboBox comboBox6;
        public Label label85;
        /// <summary>
        /// comUserWindCombo is a stock ComboBox, while its neighbour comUserCombo further down is a
        /// CustomComboBox, so the two do not share behaviour from a common custom type.
        /// </summary>
        public ComboBox comUserWindCombo;
        public Button saveInterfaceUserWindButton;
        public Label label86;
        /// <summary>
        /// NumericUpDown stores Value as a decimal bounded by Minimum and Maximum, 0 and 100 by
        /// default; setting Value outside that range throws ArgumentOutOfRangeException.
        /// </summary>
        public NumericUpDown shutdownCentNumeric;
        private CheckBox manualSetDeviceCheck;
        public Label axisHelpLabel;
        public Label groupBox4Lab;
        private PictureBox linePictureBox2;
        private PictureBox linePictureBox1;
        public CustomButton saveAxisButton;
        private PictureBox pictureBox4;
        private PictureBox pictureBox5;
        private Panel panel1;
        public Label groupBox5Lab;
        public Label testingHelpLabel;
        public CustomButton onOffButton;
        public Label groupBox8Lab;
        public Label label69;
        public Label label68;
        public Label label89;
        public Label label88;
        /// <summary>
        /// windCoefAlwaysTrack, windCoefTrack and windPorogTrack are CustomTrackBars declared among
        /// the windConstPanelCheck and windFromGamePanelCheck CustomCheckBoxes; their ranges are
        /// not set by these declarations.
        /// </summary>
        public CustomTrackBar windCoefAlwaysTrack;
        public CustomCheckBox windConstPanelCheck;
        public CustomCheckBox windFromGamePanelCheck;
        public Label label90;
        public Label label91;
        public CustomTrackBar windCoefTrack;
        public Label groupBox12Lab;
        public CustomButton instructionButton;
        private PictureBox pictureBox7;
        private PictureBox pictureBox6;
        private PictureBox pictureBox3;
        private PictureBox pictureBox8;
        public CustomButton closeButton;
        private Panel manualDevicesPanel;
        /// <summary>
        /// comUserCombo is a CustomComboBox, unlike the stock ComboBoxes comCombo and
        /// comUserWindCombo declared above.
        /// </summary>
        public CustomComboBox comUserCombo;
        public CustomButton saveInterfaceUserButton;
        public Label label74;
        private PictureBox pictureBox9;
        public Label label87;
        public Label label67;
        public Label label64;
        public Label label63;
        public Label label62;
        public Label label92;
        /// <summary>
        /// Five model CustomCheckBoxes, 6Dof, 4Dof, 3Dof, 2Doftl and 2Dof, with model6DofCheck
        /// declared apart from the other four.
        /// </summary>
        public CustomCheckBox model6DofCheck;
        public Label label66;
        public CustomCheckBox model4DofCheck;
        public CustomCheckBox model3DofCheck;
        public CustomCheckBox model2DoftlCheck;
        public CustomCheckBox model2DofCheck;
        public Label label81;
        private PictureBox pictureBox10;
        public Label startWithWindowsLab;
        public Label listenLocalLab;
        private PictureBox pictureBox11;
        private PictureBox pictureBox12;
        public CustomLabel helpGameLabel;
        public Button saveAxisExpertButton;
        public Label label78;
        /// <summary>
        /// logCheck, remniTestCheck and platformTestCheck are CustomCheckBoxes, each declared next
        /// to its own Label.
        /// </summary>
        public CustomCheckBox logCheck;
        public Label label83;
        public CustomCheckBox remniTestCheck;
        public Label label82;
        public CustomCheckBox platformTestCheck;
        public Label label96;
        public Label label95;
        public Label label93;
        public Label label94;
        public CustomTrackBar windPorogTrack;
        private PictureBox pictureBox13;
        public Label label97;

        #region Переход на новый Universal SDK
        /// <summary>
        /// CallingConvention.StdCall tells the marshaller that the callee clears its own arguments
        /// from the stack; it has to match how the export is built, or a 32-bit process unbalances
        /// its stack. AppName is marshalled as a null-terminated ANSI string, so characters outside
        /// the system code page are replaced. On success the new handle is written back through the
        /// ref hSimConnect argument and the return value is 0. Failure codes are HRESULTs with the
        /// high bit set, so as a uint they read as 2147483648 or more, and callers should test for
        /// zero rather than for a positive value.
        /// </summary>
        [DllImport("SimConnect.dll", EntryPoint = "SimConnect_Open", CharSet = CharSet.Ansi, CallingConvention = CallingConvention.StdCall)]
        public static extern uint SimConnect_Open(ref uint hSimConnect, string AppName, uint hWnd, uint UserEventWin32, uint hEventHandle, int ConfigIndex);
        #endregion
    }
}
