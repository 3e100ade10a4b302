/*
 * Fills the game-axis settings panel with one axis configuration for a chosen game, or resets the
 * form when the name is "-". The data comes either from the caller or from shared lists in
 * Settings, matched by game name and axis index. A button's background colour decides which of two
 * axis lists is read. Each entry of a 48-element array fills one cell of an 8-by-6 grid of
 * controls, where index = (axis − 1) × 6 + (dof − 1). There is one direction panel, one force
 * combo, one proc combo and one filter button per cell. All work happens inside selectGameAxis and
 * only writes to controls; the shown code changes nothing in Settings.
 */
using System.Linq;
using System.Windows.Forms;
using System.Drawing;

namespace GameEngine
{
    public partial class mainForm : Form
    {
        /// <summary>
        /// Shows the configuration for gameName and axisIndex on the form. There are two paths.
        /// When axisDofs is null, both the per-cell array and gameData are looked up in Settings,
        /// and the three preset buttons are updated from the looked-up axis mode. When axisDofs is
        /// supplied, those lookups and the preset-button step are skipped and the caller's objects
        /// are shown. In that case gameData must also be non-null, because its fields are read
        /// unconditionally afterwards. In both paths axisDofs must hold at least 48 entries, since
        /// indices 0 to 47 are read directly.
        /// </summary>
        public void selectGameAxis(string gameName, int axisIndex, AxisDofData[] axisDofs = null, AxisGameData gameData = null)
        {
            // The comparison with "-" is an exact, case-sensitive string match. "-" is the same
            // text this method shows in the force and proc combos for empty values, so a game
            // actually named "-" can never be displayed and always causes a reset instead.
            if (gameName == "-")
            {
                // Passes null for both the sender and the event arguments. On this path none of
                // the grid controls, text boxes or preset buttons below are written. Whatever the
                // form shows afterwards is what the reset handler leaves.
                resetButton_Click(null, null);
            }
            else
            {
                // Only axisDofs is checked here. A gameData argument passed together with a null
                // axisDofs is discarded, because it is overwritten by the lookup below. Callers
                // who want to show their own gameData must therefore supply axisDofs as well.
                if (axisDofs == null)
                {
                    // The background colour of button3 picks the source list. Exactly
                    // Color.Gainsboro reads Settings.gameAxes; any other colour reads
                    // Settings.gameAxes2. Where keeps the source order, so the order of matching
                    // entries in the settings list alone defines which entry lands in which grid
                    // cell. A duplicate or missing entry shifts every later cell. The colour is
                    // read once per call, so changing button3 does not refresh the grid until this
                    // method runs again.
                    if(button3.BackColor == Color.Gainsboro) axisDofs = Settings.gameAxes.Where(x => x.gameName == gameName && x.AxisIndex == axisIndex).ToArray();
                    else axisDofs = Settings.gameAxes2.Where(x => x.gameName == gameName && x.AxisIndex == axisIndex).ToArray();
                    // gameData always comes from Settings.gameDatas, whichever axis list was used
                    // above. Find returns the first matching entry, so a later duplicate for the
                    // same game and axis is ignored. By contrast, Where above keeps every matching
                    // entry. A matching entry must exist, because axisMode is read from the result
                    // on the next line with no null check.
                    gameData = Settings.gameDatas.Find(x => x.gameName == gameName && x.AxisIndex == axisIndex);
                    // axisMode selects which of the three preset buttons is marked. Values 0, 1
                    // and 2 each mark exactly one button and unmark the other two. Any other value
                    // hides all three buttons.
                    if (gameData.axisMode == 0)
                    {
                        // Mode 0 marks the min preset and unmarks the standard and max presets.
                        // All three SetActive calls are needed on every mode change, because the
                        // previously shown axis may have left a different button marked.
                        minPresetButton.SetActive(true);
                        standartPresetButton.SetActive(false);
                        maxPresetButton.SetActive(false);
                    }
                    else
                    if (gameData.axisMode == 1)
                    {
                        // Mode 1 marks only the standard preset button and clears the other two.
                        minPresetButton.SetActive(false);
                        standartPresetButton.SetActive(true);
                        maxPresetButton.SetActive(false);
                    }
                    else
                    if (gameData.axisMode == 2)
                    {
                        // Mode 2 marks only the max preset button and clears the other two.
                        minPresetButton.SetActive(false);
                        standartPresetButton.SetActive(false);
                        maxPresetButton.SetActive(true);
                    }
                    else
                    {
                        // This runs for any axisMode outside 0 to 2, for example 3 or −1. The
                        // chained assignment sets Visible to false on all three buttons in one
                        // statement. This branch does not call SetActive, so the buttons keep
                        // whatever marking they had before; they are only hidden.
                        minPresetButton.Visible = standartPresetButton.Visible = maxPresetButton.Visible = false;
                    }
                }
                // Runs on both paths, so gameData must be non-null here even when the caller
                // supplied axisDofs. The value is shown through its own ToString, with no
                // formatting or range check.
                procWindText.Text = gameData.windProc.ToString();
                // The port is shown with ToString and not validated. A zero value is written as
                // "0", unlike the per-cell proc combos below, which show "-" for zero.
                gamePortText.Text = gameData.gamePort.ToString();



                // The grid fill starts here. Each cell is filled from axisDofs[(axis − 1) × 6 +
                // (dof − 1)], so the DOF number changes fastest. Axis 1 DOF 1 is index 0, and Axis
                // 1 DOF 6 is index 5. For each cell the direction panel gets checkColor when Dir
                // is true and uncheckColor when it is false.
                dirAxis1aDof1Panel.BackColor = !axisDofs[0].Dir ? uncheckColor : checkColor;
                // An empty Force string is shown as "-". Any other value is copied into the combo
                // text unchanged, including values that may not be in the combo's item list.
                forceAxis1aDof1Combo.Text = axisDofs[0].Force != "" ? axisDofs[0].Force : "-";
                // A Proc of 0 is shown as "-", and any non-zero value as its ToString text. A
                // stored 0 and an unset value therefore look the same in the combo.
                procAxis1aDof1Combo.Text = axisDofs[0].Proc != 0 ? axisDofs[0].Proc.ToString() : "-";
                // This is the second cell of axis 1, at index 1. The same three steps repeat for
                // every cell: direction colour, force text with a "-" placeholder, and proc text
                // with a "-" placeholder for zero.
                dirAxis1aDof2Panel.BackColor = !axisDofs[1].Dir ? uncheckColor : checkColor;
                forceAxis1aDof2Combo.Text = axisDofs[1].Force != "" ? axisDofs[1].Force : "-";
                procAxis1aDof2Combo.Text = axisDofs[1].Proc != 0 ? axisDofs[1].Proc.ToString() : "-";
                dirAxis1aDof3Panel.BackColor = !axisDofs[2].Dir ? uncheckColor : checkColor;
                forceAxis1aDof3Combo.Text = axisDofs[2].Force != "" ? axisDofs[2].Force : "-";
                procAxis1aDof3Combo.Text = axisDofs[2].Proc != 0 ? axisDofs[2].Proc.ToString() : "-";
                // Index 3 is Axis 1 DOF 4: (1 − 1) × 6 + (4 − 1) = 3.
                dirAxis1aDof4Panel.BackColor = !axisDofs[3].Dir ? uncheckColor : checkColor;
                forceAxis1aDof4Combo.Text = axisDofs[3].Force != "" ? axisDofs[3].Force : "-";
                procAxis1aDof4Combo.Text = axisDofs[3].Proc != 0 ? axisDofs[3].Proc.ToString() : "-";
                dirAxis1aDof5Panel.BackColor = !axisDofs[4].Dir ? uncheckColor : checkColor;
                forceAxis1aDof5Combo.Text = axisDofs[4].Force != "" ? axisDofs[4].Force : "-";
                procAxis1aDof5Combo.Text = axisDofs[4].Proc != 0 ? axisDofs[4].Proc.ToString() : "-";
                dirAxis1aDof6Panel.BackColor = !axisDofs[5].Dir ? uncheckColor : checkColor;
                forceAxis1aDof6Combo.Text = axisDofs[5].Force != "" ? axisDofs[5].Force : "-";
                procAxis1aDof6Combo.Text = axisDofs[5].Proc != 0 ? axisDofs[5].Proc.ToString() : "-";
                // Axis 2 starts at index 6, because (2 − 1) × 6 + (1 − 1) = 6. Its six cells use
                // indices 6 to 11.
                dirAxis2aDof1Panel.BackColor = !axisDofs[6].Dir ? uncheckColor : checkColor;
                forceAxis2aDof1Combo.Text = axisDofs[6].Force != "" ? axisDofs[6].Force : "-";
                procAxis2aDof1Combo.Text = axisDofs[6].Proc != 0 ? axisDofs[6].Proc.ToString() : "-";
                dirAxis2aDof2Panel.BackColor = !axisDofs[7].Dir ? uncheckColor : checkColor;
                forceAxis2aDof2Combo.Text = axisDofs[7].Force != "" ? axisDofs[7].Force : "-";
                procAxis2aDof2Combo.Text = axisDofs[7].Proc != 0 ? axisDofs[7].Proc.ToString() : "-";
                dirAxis2aDof3Panel.BackColor = !axisDofs[8].Dir ? uncheckColor : checkColor;
                forceAxis2aDof3Combo.Text = axisDofs[8].Force != "" ? axisDofs[8].Force : "-";
                procAxis2aDof3Combo.Text = axisDofs[8].Proc != 0 ? axisDofs[8].Proc.ToString() : "-";
                // Index 9 is Axis 2 DOF 4: 6 + 3 = 9.
                dirAxis2aDof4Panel.BackColor = !axisDofs[9].Dir ? uncheckColor : checkColor;
                forceAxis2aDof4Combo.Text = axisDofs[9].Force != "" ? axisDofs[9].Force : "-";
                procAxis2aDof4Combo.Text = axisDofs[9].Proc != 0 ? axisDofs[9].Proc.ToString() : "-";
                dirAxis2aDof5Panel.BackColor = !axisDofs[10].Dir ? uncheckColor : checkColor;
                forceAxis2aDof5Combo.Text = axisDofs[10].Force != "" ? axisDofs[10].Force : "-";
                procAxis2aDof5Combo.Text = axisDofs[10].Proc != 0 ? axisDofs[10].Proc.ToString() : "-";
                dirAxis2aDof6Panel.BackColor = !axisDofs[11].Dir ? uncheckColor : checkColor;
                forceAxis2aDof6Combo.Text = axisDofs[11].Force != "" ? axisDofs[11].Force : "-";
                procAxis2aDof6Combo.Text = axisDofs[11].Proc != 0 ? axisDofs[11].Proc.ToString() : "-";
                // Axis 3 covers indices 12 to 17. For example, its DOF 1 is (3 − 1) × 6 + 0 = 12.
                dirAxis3aDof1Panel.BackColor = !axisDofs[12].Dir ? uncheckColor : checkColor;
                forceAxis3aDof1Combo.Text = axisDofs[12].Force != "" ? axisDofs[12].Force : "-";
                procAxis3aDof1Combo.Text = axisDofs[12].Proc != 0 ? axisDofs[12].Proc.ToString() : "-";
                dirAxis3aDof2Panel.BackColor = !axisDofs[13].Dir ? uncheckColor : checkColor;
                forceAxis3aDof2Combo.Text = axisDofs[13].Force != "" ? axisDofs[13].Force : "-";
                procAxis3aDof2Combo.Text = axisDofs[13].Proc != 0 ? axisDofs[13].Proc.ToString() : "-";
                dirAxis3aDof3Panel.BackColor = !axisDofs[14].Dir ? uncheckColor : checkColor;
                forceAxis3aDof3Combo.Text = axisDofs[14].Force != "" ? axisDofs[14].Force : "-";
                procAxis3aDof3Combo.Text = axisDofs[14].Proc != 0 ? axisDofs[14].Proc.ToString() : "-";
                dirAxis3aDof4Panel.BackColor = !axisDofs[15].Dir ? uncheckColor : checkColor;
                forceAxis3aDof4Combo.Text = axisDofs[15].Force != "" ? axisDofs[15].Force : "-";
                procAxis3aDof4Combo.Text = axisDofs[15].Proc != 0 ? axisDofs[15].Proc.ToString() : "-";
                dirAxis3aDof5Panel.BackColor = !axisDofs[16].Dir ? uncheckColor : checkColor;
                forceAxis3aDof5Combo.Text = axisDofs[16].Force != "" ? axisDofs[16].Force : "-";
                procAxis3aDof5Combo.Text = axisDofs[16].Proc != 0 ? axisDofs[16].Proc.ToString() : "-";
                // Index 17 is the last cell of axis 3: 12 + 5 = 17.
                dirAxis3aDof6Panel.BackColor = !axisDofs[17].Dir ? uncheckColor : checkColor;
                forceAxis3aDof6Combo.Text = axisDofs[17].Force != "" ? axisDofs[17].Force : "-";
                procAxis3aDof6Combo.Text = axisDofs[17].Proc != 0 ? axisDofs[17].Proc.ToString() : "-";
                // Axis 4 covers indices 18 to 23. For example, DOF 4 of axis 4 is (4 − 1) × 6 + 3
                // = 21, the direction panel three rows below.
                dirAxis4aDof1Panel.BackColor = !axisDofs[18].Dir ? uncheckColor : checkColor;
                forceAxis4aDof1Combo.Text = axisDofs[18].Force != "" ? axisDofs[18].Force : "-";
                procAxis4aDof1Combo.Text = axisDofs[18].Proc != 0 ? axisDofs[18].Proc.ToString() : "-";
                dirAxis4aDof2Panel.BackColor = !axisDofs[19].Dir ? uncheckColor : checkColor;
                forceAxis4aDof2Combo.Text = axisDofs[19].Force != "" ? axisDofs[19].Force : "-";
                procAxis4aDof2Combo.Text = axisDofs[19].Proc != 0 ? axisDofs[19].Proc.ToString() : "-";
                dirAxis4aDof3Panel.BackColor = !axisDofs[20].Dir ? uncheckColor : checkColor;
                forceAxis4aDof3Combo.Text = axisDofs[20].Force != "" ? axisDofs[20].Force : "-";
                procAxis4aDof3Combo.Text = axisDofs[20].Proc != 0 ? axisDofs[20].Proc.ToString() : "-";
                dirAxis4aDof4Panel.BackColor = !axisDofs[21].Dir ? uncheckColor : checkColor;
                forceAxis4aDof4Combo.Text = axisDofs[21].Force != "" ? axisDofs[21].Force : "-";
                procAxis4aDof4Combo.Text = axisDofs[21].Proc != 0 ? axisDofs[21].Proc.ToString() : "-";
                dirAxis4aDof5Panel.BackColor = !axisDofs[22].Dir ? uncheckColor : checkColor;
                forceAxis4aDof5Combo.Text = axisDofs[22].Force != "" ? axisDofs[22].Force : "-";
                procAxis4aDof5Combo.Text = axisDofs[22].Proc != 0 ? axisDofs[22].Proc.ToString() : "-";
                dirAxis4aDof6Panel.BackColor = !axisDofs[23].Dir ? uncheckColor : checkColor;
                forceAxis4aDof6Combo.Text = axisDofs[23].Force != "" ? axisDofs[23].Force : "-";
                procAxis4aDof6Combo.Text = axisDofs[23].Proc != 0 ? axisDofs[23].Proc.ToString() : "-";
                // Axis 5 covers indices 24 to 29: (5 − 1) × 6 = 24 for its first DOF.
                dirAxis5aDof1Panel.BackColor = !axisDofs[24].Dir ? uncheckColor : checkColor;
                forceAxis5aDof1Combo.Text = axisDofs[24].Force != "" ? axisDofs[24].Force : "-";
                procAxis5aDof1Combo.Text = axisDofs[24].Proc != 0 ? axisDofs[24].Proc.ToString() : "-";
                dirAxis5aDof2Panel.BackColor = !axisDofs[25].Dir ? uncheckColor : checkColor;
                forceAxis5aDof2Combo.Text = axisDofs[25].Force != "" ? axisDofs[25].Force : "-";
                procAxis5aDof2Combo.Text = axisDofs[25].Proc != 0 ? axisDofs[25].Proc.ToString() : "-";
                dirAxis5aDof3Panel.BackColor = !axisDofs[26].Dir ? uncheckColor : checkColor;
                forceAxis5aDof3Combo.Text = axisDofs[26].Force != "" ? axisDofs[26].Force : "-";
                procAxis5aDof3Combo.Text = axisDofs[26].Proc != 0 ? axisDofs[26].Proc.ToString() : "-";
                dirAxis5aDof4Panel.BackColor = !axisDofs[27].Dir ? uncheckColor : checkColor;
                forceAxis5aDof4Combo.Text = axisDofs[27].Force != "" ? axisDofs[27].Force : "-";
                procAxis5aDof4Combo.Text = axisDofs[27].Proc != 0 ? axisDofs[27].Proc.ToString() : "-";
                dirAxis5aDof5Panel.BackColor = !axisDofs[28].Dir ? uncheckColor : checkColor;
                forceAxis5aDof5Combo.Text = axisDofs[28].Force != "" ? axisDofs[28].Force : "-";
                procAxis5aDof5Combo.Text = axisDofs[28].Proc != 0 ? axisDofs[28].Proc.ToString() : "-";
                dirAxis5aDof6Panel.BackColor = !axisDofs[29].Dir ? uncheckColor : checkColor;
                forceAxis5aDof6Combo.Text = axisDofs[29].Force != "" ? axisDofs[29].Force : "-";
                procAxis5aDof6Combo.Text = axisDofs[29].Proc != 0 ? axisDofs[29].Proc.ToString() : "-";
                // Axis 6 covers indices 30 to 35: (6 − 1) × 6 = 30 for its first DOF.
                dirAxis6aDof1Panel.BackColor = !axisDofs[30].Dir ? uncheckColor : checkColor;
                forceAxis6aDof1Combo.Text = axisDofs[30].Force != "" ? axisDofs[30].Force : "-";
                procAxis6aDof1Combo.Text = axisDofs[30].Proc != 0 ? axisDofs[30].Proc.ToString() : "-";
                dirAxis6aDof2Panel.BackColor = !axisDofs[31].Dir ? uncheckColor : checkColor;
                forceAxis6aDof2Combo.Text = axisDofs[31].Force != "" ? axisDofs[31].Force : "-";
                procAxis6aDof2Combo.Text = axisDofs[31].Proc != 0 ? axisDofs[31].Proc.ToString() : "-";
                dirAxis6aDof3Panel.BackColor = !axisDofs[32].Dir ? uncheckColor : checkColor;
                forceAxis6aDof3Combo.Text = axisDofs[32].Force != "" ? axisDofs[32].Force : "-";
                procAxis6aDof3Combo.Text = axisDofs[32].Proc != 0 ? axisDofs[32].Proc.ToString() : "-";
                dirAxis6aDof4Panel.BackColor = !axisDofs[33].Dir ? uncheckColor : checkColor;
                forceAxis6aDof4Combo.Text = axisDofs[33].Force != "" ? axisDofs[33].Force : "-";
                procAxis6aDof4Combo.Text = axisDofs[33].Proc != 0 ? axisDofs[33].Proc.ToString() : "-";
                dirAxis6aDof5Panel.BackColor = !axisDofs[34].Dir ? uncheckColor : checkColor;
                forceAxis6aDof5Combo.Text = axisDofs[34].Force != "" ? axisDofs[34].Force : "-";
                procAxis6aDof5Combo.Text = axisDofs[34].Proc != 0 ? axisDofs[34].Proc.ToString() : "-";
                dirAxis6aDof6Panel.BackColor = !axisDofs[35].Dir ? uncheckColor : checkColor;
                forceAxis6aDof6Combo.Text = axisDofs[35].Force != "" ? axisDofs[35].Force : "-";
                procAxis6aDof6Combo.Text = axisDofs[35].Proc != 0 ? axisDofs[35].Proc.ToString() : "-";
                // Axis 7 covers indices 36 to 41: (7 − 1) × 6 = 36 for its first DOF.
                dirAxis7aDof1Panel.BackColor = !axisDofs[36].Dir ? uncheckColor : checkColor;
                forceAxis7aDof1Combo.Text = axisDofs[36].Force != "" ? axisDofs[36].Force : "-";
                procAxis7aDof1Combo.Text = axisDofs[36].Proc != 0 ? axisDofs[36].Proc.ToString() : "-";
                dirAxis7aDof2Panel.BackColor = !axisDofs[37].Dir ? uncheckColor : checkColor;
                forceAxis7aDof2Combo.Text = axisDofs[37].Force != "" ? axisDofs[37].Force : "-";
                procAxis7aDof2Combo.Text = axisDofs[37].Proc != 0 ? axisDofs[37].Proc.ToString() : "-";
                dirAxis7aDof3Panel.BackColor = !axisDofs[38].Dir ? uncheckColor : checkColor;
                forceAxis7aDof3Combo.Text = axisDofs[38].Force != "" ? axisDofs[38].Force : "-";
                procAxis7aDof3Combo.Text = axisDofs[38].Proc != 0 ? axisDofs[38].Proc.ToString() : "-";
                dirAxis7aDof4Panel.BackColor = !axisDofs[39].Dir ? uncheckColor : checkColor;
                forceAxis7aDof4Combo.Text = axisDofs[39].Force != "" ? axisDofs[39].Force : "-";
                procAxis7aDof4Combo.Text = axisDofs[39].Proc != 0 ? axisDofs[39].Proc.ToString() : "-";
                dirAxis7aDof5Panel.BackColor = !axisDofs[40].Dir ? uncheckColor : checkColor;
                forceAxis7aDof5Combo.Text = axisDofs[40].Force != "" ? axisDofs[40].Force : "-";
                procAxis7aDof5Combo.Text = axisDofs[40].Proc != 0 ? axisDofs[40].Proc.ToString() : "-";
                dirAxis7aDof6Panel.BackColor = !axisDofs[41].Dir ? uncheckColor : checkColor;
                forceAxis7aDof6Combo.Text = axisDofs[41].Force != "" ? axisDofs[41].Force : "-";
                procAxis7aDof6Combo.Text = axisDofs[41].Proc != 0 ? axisDofs[41].Proc.ToString() : "-";
                // Axis 8 covers indices 42 to 47. For example, its last DOF is (8 − 1) × 6 + 5 =
                // 47.
                dirAxis8aDof1Panel.BackColor = !axisDofs[42].Dir ? uncheckColor : checkColor;
                forceAxis8aDof1Combo.Text = axisDofs[42].Force != "" ? axisDofs[42].Force : "-";
                procAxis8aDof1Combo.Text = axisDofs[42].Proc != 0 ? axisDofs[42].Proc.ToString() : "-";
                dirAxis8aDof2Panel.BackColor = !axisDofs[43].Dir ? uncheckColor : checkColor;
                forceAxis8aDof2Combo.Text = axisDofs[43].Force != "" ? axisDofs[43].Force : "-";
                procAxis8aDof2Combo.Text = axisDofs[43].Proc != 0 ? axisDofs[43].Proc.ToString() : "-";
                dirAxis8aDof3Panel.BackColor = !axisDofs[44].Dir ? uncheckColor : checkColor;
                forceAxis8aDof3Combo.Text = axisDofs[44].Force != "" ? axisDofs[44].Force : "-";
                procAxis8aDof3Combo.Text = axisDofs[44].Proc != 0 ? axisDofs[44].Proc.ToString() : "-";
                dirAxis8aDof4Panel.BackColor = !axisDofs[45].Dir ? uncheckColor : checkColor;
                forceAxis8aDof4Combo.Text = axisDofs[45].Force != "" ? axisDofs[45].Force : "-";
                procAxis8aDof4Combo.Text = axisDofs[45].Proc != 0 ? axisDofs[45].Proc.ToString() : "-";
                dirAxis8aDof5Panel.BackColor = !axisDofs[46].Dir ? uncheckColor : checkColor;
                forceAxis8aDof5Combo.Text = axisDofs[46].Force != "" ? axisDofs[46].Force : "-";
                procAxis8aDof5Combo.Text = axisDofs[46].Proc != 0 ? axisDofs[46].Proc.ToString() : "-";
                // Index 47 is the highest index this method reads, so axisDofs needs at least 48
                // elements; a shorter array throws an IndexOutOfRangeException partway through.
                // Any entries after index 47 are never shown. The controls filled before the
                // failure keep their new values.
                dirAxis8aDof6Panel.BackColor = !axisDofs[47].Dir ? uncheckColor : checkColor;
                forceAxis8aDof6Combo.Text = axisDofs[47].Force != "" ? axisDofs[47].Force : "-";
                procAxis8aDof6Combo.Text = axisDofs[47].Proc != 0 ? axisDofs[47].Proc.ToString() : "-";

                //axisFilter
                fltAxis1aDof1Button.ForeColor = (axisDofs[0].Smoothing != 0 || axisDofs[0].SmoothingSim != 0 || axisDofs[0].Nonlinear != 0 || axisDofs[0].Deathzone != 0 || axisDofs[0].DeathToZero != 0 || axisDofs[0].DeathToZeroTime != 0 || axisDofs[0].DeathToZeroInterval != 0 || axisDofs[0].Antiroll != 0) ? Color.OrangeRed : Color.Black;
                // The button text is "✱" plus two spaces, then the eight values separated by
                // single spaces. The order is Smoothing, Nonlinear, Deathzone, Antiroll,
                // DeathToZero, SmoothingSim, DeathToZeroTime, DeathToZeroInterval, which differs
                // from the order tested for the colour. For example, Smoothing 5 with everything
                // else 0 gives "✱  5 0 0 0 0 0 0 0" in OrangeRed. Each value is formatted by its
                // own ToString during concatenation.
                fltAxis1aDof1Button.Text = "✱  " + axisDofs[0].Smoothing + " " + axisDofs[0].Nonlinear + " " + axisDofs[0].Deathzone + " " + axisDofs[0].Antiroll + " " + axisDofs[0].DeathToZero + " " + axisDofs[0].SmoothingSim + " " + axisDofs[0].DeathToZeroTime + " " + axisDofs[0].DeathToZeroInterval;
                // Axis 1 DOF 2 uses index 1, matching the grid pass. The colour test and the text
                // for this cell work exactly as for index 0.
                fltAxis1aDof2Button.ForeColor = (axisDofs[1].Smoothing != 0 || axisDofs[1].SmoothingSim != 0 || axisDofs[1].Nonlinear != 0 || axisDofs[1].Deathzone != 0 || axisDofs[1].DeathToZero != 0 || axisDofs[1].DeathToZeroTime != 0 || axisDofs[1].DeathToZeroInterval != 0 || axisDofs[1].Antiroll != 0) ? Color.OrangeRed : Color.Black;
                fltAxis1aDof2Button.Text = "✱  " + axisDofs[1].Smoothing + " " + axisDofs[1].Nonlinear + " " + axisDofs[1].Deathzone + " " + axisDofs[1].Antiroll + " " + axisDofs[1].DeathToZero + " " + axisDofs[1].SmoothingSim + " " + axisDofs[1].DeathToZeroTime + " " + axisDofs[1].DeathToZeroInterval;
                fltAxis1aDof3Button.ForeColor = (axisDofs[2].Smoothing != 0 || axisDofs[2].SmoothingSim != 0 || axisDofs[2].Nonlinear != 0 || axisDofs[2].Deathzone != 0 || axisDofs[2].DeathToZero != 0 || axisDofs[2].DeathToZeroTime != 0 || axisDofs[2].DeathToZeroInterval != 0 || axisDofs[2].Antiroll != 0) ? Color.OrangeRed : Color.Black;
                fltAxis1aDof3Button.Text = "✱  " + axisDofs[2].Smoothing + " " + axisDofs[2].Nonlinear + " " + axisDofs[2].Deathzone + " " + axisDofs[2].Antiroll + " " + axisDofs[2].DeathToZero + " " + axisDofs[2].SmoothingSim + " " + axisDofs[2].DeathToZeroTime + " " + axisDofs[2].DeathToZeroInterval;
                // Index 3 is Axis 1 DOF 4. This pair must stay on the same index as the grid row
                // for that cell, or the filter button would describe a different DOF than its
                // neighbours.
                fltAxis1aDof4Button.ForeColor = (axisDofs[3].Smoothing != 0 || axisDofs[3].SmoothingSim != 0 || axisDofs[3].Nonlinear != 0 || axisDofs[3].Deathzone != 0 || axisDofs[3].DeathToZero != 0 || axisDofs[3].DeathToZeroTime != 0 || axisDofs[3].DeathToZeroInterval != 0 || axisDofs[3].Antiroll != 0) ? Color.OrangeRed : Color.Black;
                fltAxis1aDof4Button.Text = "✱  " + axisDofs[3].Smoothing + " " + axisDofs[3].Nonlinear + " " + axisDofs[3].Deathzone + " " + axisDofs[3].Antiroll + " " + axisDofs[3].DeathToZero + " " + axisDofs[3].SmoothingSim + " " + axisDofs[3].DeathToZeroTime + " " + axisDofs[3].DeathToZeroInterval;
                fltAxis1aDof5Button.ForeColor = (axisDofs[4].Smoothing != 0 || axisDofs[4].SmoothingSim != 0 || axisDofs[4].Nonlinear != 0 || axisDofs[4].Deathzone != 0 || axisDofs[4].DeathToZero != 0 || axisDofs[4].DeathToZeroTime != 0 || axisDofs[4].DeathToZeroInterval != 0 || axisDofs[4].Antiroll != 0) ? Color.OrangeRed : Color.Black;
                fltAxis1aDof5Button.Text = "✱  " + axisDofs[4].Smoothing + " " + axisDofs[4].Nonlinear + " " + axisDofs[4].Deathzone + " " + axisDofs[4].Antiroll + " " + axisDofs[4].DeathToZero + " " + axisDofs[4].SmoothingSim + " " + axisDofs[4].DeathToZeroTime + " " + axisDofs[4].DeathToZeroInterval;
                fltAxis1aDof6Button.ForeColor = (axisDofs[5].Smoothing != 0 || axisDofs[5].SmoothingSim != 0 || axisDofs[5].Nonlinear != 0 || axisDofs[5].Deathzone != 0 || axisDofs[5].DeathToZero != 0 || axisDofs[5].DeathToZeroTime != 0 || axisDofs[5].DeathToZeroInterval != 0 || axisDofs[5].Antiroll != 0) ? Color.OrangeRed : Color.Black;
                fltAxis1aDof6Button.Text = "✱  " + axisDofs[5].Smoothing + " " + axisDofs[5].Nonlinear + " " + axisDofs[5].Deathzone + " " + axisDofs[5].Antiroll + " " + axisDofs[5].DeathToZero + " " + axisDofs[5].SmoothingSim + " " + axisDofs[5].DeathToZeroTime + " " + axisDofs[5].DeathToZeroInterval;
                // Filter buttons for axis 2 start at index 6. For example, a DeathToZeroInterval
                // of 2 alone on this cell gives "✱  0 0 0 0 0 0 0 2" in OrangeRed.
                fltAxis2aDof1Button.ForeColor = (axisDofs[6].Smoothing != 0 || axisDofs[6].SmoothingSim != 0 || axisDofs[6].Nonlinear != 0 || axisDofs[6].Deathzone != 0 || axisDofs[6].DeathToZero != 0 || axisDofs[6].DeathToZeroTime != 0 || axisDofs[6].DeathToZeroInterval != 0 || axisDofs[6].Antiroll != 0) ? Color.OrangeRed : Color.Black;
                fltAxis2aDof1Button.Text = "✱  " + axisDofs[6].Smoothing + " " + axisDofs[6].Nonlinear + " " + axisDofs[6].Deathzone + " " + axisDofs[6].Antiroll + " " + axisDofs[6].DeathToZero + " " + axisDofs[6].SmoothingSim + " " + axisDofs[6].DeathToZeroTime + " " + axisDofs[6].DeathToZeroInterval;
                fltAxis2aDof2Button.ForeColor = (axisDofs[7].Smoothing != 0 || axisDofs[7].SmoothingSim != 0 || axisDofs[7].Nonlinear != 0 || axisDofs[7].Deathzone != 0 || axisDofs[7].DeathToZero != 0 || axisDofs[7].DeathToZeroTime != 0 || axisDofs[7].DeathToZeroInterval != 0 || axisDofs[7].Antiroll != 0) ? Color.OrangeRed : Color.Black;
                fltAxis2aDof2Button.Text = "✱  " + axisDofs[7].Smoothing + " " + axisDofs[7].Nonlinear + " " + axisDofs[7].Deathzone + " " + axisDofs[7].Antiroll + " " + axisDofs[7].DeathToZero + " " + axisDofs[7].SmoothingSim + " " + axisDofs[7].DeathToZeroTime + " " + axisDofs[7].DeathToZeroInterval;
                fltAxis2aDof3Button.ForeColor = (axisDofs[8].Smoothing != 0 || axisDofs[8].SmoothingSim != 0 || axisDofs[8].Nonlinear != 0 || axisDofs[8].Deathzone != 0 || axisDofs[8].DeathToZero != 0 || axisDofs[8].DeathToZeroTime != 0 || axisDofs[8].DeathToZeroInterval != 0 || axisDofs[8].Antiroll != 0) ? Color.OrangeRed : Color.Black;
                fltAxis2aDof3Button.Text = "✱  " + axisDofs[8].Smoothing + " " + axisDofs[8].Nonlinear + " " + axisDofs[8].Deathzone + " " + axisDofs[8].Antiroll + " " + axisDofs[8].DeathToZero + " " + axisDofs[8].SmoothingSim + " " + axisDofs[8].DeathToZeroTime + " " + axisDofs[8].DeathToZeroInterval;
                // Index 9 is Axis 2 DOF 4, as in the grid pass.
                fltAxis2aDof4Button.ForeColor = (axisDofs[9].Smoothing != 0 || axisDofs[9].SmoothingSim != 0 || axisDofs[9].Nonlinear != 0 || axisDofs[9].Deathzone != 0 || axisDofs[9].DeathToZero != 0 || axisDofs[9].DeathToZeroTime != 0 || axisDofs[9].DeathToZeroInterval != 0 || axisDofs[9].Antiroll != 0) ? Color.OrangeRed : Color.Black;
                fltAxis2aDof4Button.Text = "✱  " + axisDofs[9].Smoothing + " " + axisDofs[9].Nonlinear + " " + axisDofs[9].Deathzone + " " + axisDofs[9].Antiroll + " " + axisDofs[9].DeathToZero + " " + axisDofs[9].SmoothingSim + " " + axisDofs[9].DeathToZeroTime + " " + axisDofs[9].DeathToZeroInterval;
                fltAxis2aDof5Button.ForeColor = (axisDofs[10].Smoothing != 0 || axisDofs[10].SmoothingSim != 0 || axisDofs[10].Nonlinear != 0 || axisDofs[10].Deathzone != 0 || axisDofs[10].DeathToZero != 0 || axisDofs[10].DeathToZeroTime != 0 || axisDofs[10].DeathToZeroInterval != 0 || axisDofs[10].Antiroll != 0) ? Color.OrangeRed : Color.Black;
                fltAxis2aDof5Button.Text = "✱  " + axisDofs[10].Smoothing + " " + axisDofs[10].Nonlinear + " " + axisDofs[10].Deathzone + " " + axisDofs[10].Antiroll + " " + axisDofs[10].DeathToZero + " " + axisDofs[10].SmoothingSim + " " + axisDofs[10].DeathToZeroTime + " " + axisDofs[10].DeathToZeroInterval;
                fltAxis2aDof6Button.ForeColor = (axisDofs[11].Smoothing != 0 || axisDofs[11].SmoothingSim != 0 || axisDofs[11].Nonlinear != 0 || axisDofs[11].Deathzone != 0 || axisDofs[11].DeathToZero != 0 || axisDofs[11].DeathToZeroTime != 0 || axisDofs[11].DeathToZeroInterval != 0 || axisDofs[11].Antiroll != 0) ? Color.OrangeRed : Color.Black;
                fltAxis2aDof6Button.Text = "✱  " + axisDofs[11].Smoothing + " " + axisDofs[11].Nonlinear + " " + axisDofs[11].Deathzone + " " + axisDofs[11].Antiroll + " " + axisDofs[11].DeathToZero + " " + axisDofs[11].SmoothingSim + " " + axisDofs[11].DeathToZeroTime + " " + axisDofs[11].DeathToZeroInterval;
                // Filter buttons for axis 3 use indices 12 to 17, the same entries as their
                // direction panels and combos.
                fltAxis3aDof1Button.ForeColor = (axisDofs[12].Smoothing != 0 || axisDofs[12].SmoothingSim != 0 || axisDofs[12].Nonlinear != 0 || axisDofs[12].Deathzone != 0 || axisDofs[12].DeathToZero != 0 || axisDofs[12].DeathToZeroTime != 0 || axisDofs[12].DeathToZeroInterval != 0 || axisDofs[12].Antiroll != 0) ? Color.OrangeRed : Color.Black;
                fltAxis3aDof1Button.Text = "✱  " + axisDofs[12].Smoothing + " " + axisDofs[12].Nonlinear + " " + axisDofs[12].Deathzone + " " + axisDofs[12].Antiroll + " " + axisDofs[12].DeathToZero + " " + axisDofs[12].SmoothingSim + " " + axisDofs[12].DeathToZeroTime + " " + axisDofs[12].DeathToZeroInterval;
                fltAxis3aDof2Button.ForeColor = (axisDofs[13].Smoothing != 0 || axisDofs[13].SmoothingSim != 0 || axisDofs[13].Nonlinear != 0 || axisDofs[13].Deathzone != 0 || axisDofs[13].DeathToZero != 0 || axisDofs[13].DeathToZeroTime != 0 || axisDofs[13].DeathToZeroInterval != 0 || axisDofs[13].Antiroll != 0) ? Color.OrangeRed : Color.Black;
                fltAxis3aDof2Button.Text = "✱  " + axisDofs[13].Smoothing + " " + axisDofs[13].Nonlinear + " " + axisDofs[13].Deathzone + " " + axisDofs[13].Antiroll + " " + axisDofs[13].DeathToZero + " " + axisDofs[13].SmoothingSim + " " + axisDofs[13].DeathToZeroTime + " " + axisDofs[13].DeathToZeroInterval;
                fltAxis3aDof3Button.ForeColor = (axisDofs[14].Smoothing != 0 || axisDofs[14].SmoothingSim != 0 || axisDofs[14].Nonlinear != 0 || axisDofs[14].Deathzone != 0 || axisDofs[14].DeathToZero != 0 || axisDofs[14].DeathToZeroTime != 0 || axisDofs[14].DeathToZeroInterval != 0 || axisDofs[14].Antiroll != 0) ? Color.OrangeRed : Color.Black;
                fltAxis3aDof3Button.Text = "✱  " + axisDofs[14].Smoothing + " " + axisDofs[14].Nonlinear + " " + axisDofs[14].Deathzone + " " + axisDofs[14].Antiroll + " " + axisDofs[14].DeathToZero + " " + axisDofs[14].SmoothingSim + " " + axisDofs[14].DeathToZeroTime + " " + axisDofs[14].DeathToZeroInterval;
                // Index 15 is Axis 3 DOF 4: 12 + 3 = 15.
                fltAxis3aDof4Button.ForeColor = (axisDofs[15].Smoothing != 0 || axisDofs[15].SmoothingSim != 0 || axisDofs[15].Nonlinear != 0 || axisDofs[15].Deathzone != 0 || axisDofs[15].DeathToZero != 0 || axisDofs[15].DeathToZeroTime != 0 || axisDofs[15].DeathToZeroInterval != 0 || axisDofs[15].Antiroll != 0) ? Color.OrangeRed : Color.Black;
                fltAxis3aDof4Button.Text = "✱  " + axisDofs[15].Smoothing + " " + axisDofs[15].Nonlinear + " " + axisDofs[15].Deathzone + " " + axisDofs[15].Antiroll + " " + axisDofs[15].DeathToZero + " " + axisDofs[15].SmoothingSim + " " + axisDofs[15].DeathToZeroTime + " " + axisDofs[15].DeathToZeroInterval;
                fltAxis3aDof5Button.ForeColor = (axisDofs[16].Smoothing != 0 || axisDofs[16].SmoothingSim != 0 || axisDofs[16].Nonlinear != 0 || axisDofs[16].Deathzone != 0 || axisDofs[16].DeathToZero != 0 || axisDofs[16].DeathToZeroTime != 0 || axisDofs[16].DeathToZeroInterval != 0 || axisDofs[16].Antiroll != 0) ? Color.OrangeRed : Color.Black;
                fltAxis3aDof5Button.Text = "✱  " + axisDofs[16].Smoothing + " " + axisDofs[16].Nonlinear + " " + axisDofs[16].Deathzone + " " + axisDofs[16].Antiroll + " " + axisDofs[16].DeathToZero + " " + axisDofs[16].SmoothingSim + " " + axisDofs[16].DeathToZeroTime + " " + axisDofs[16].DeathToZeroInterval;
                fltAxis3aDof6Button.ForeColor = (axisDofs[17].Smoothing != 0 || axisDofs[17].SmoothingSim != 0 || axisDofs[17].Nonlinear != 0 || axisDofs[17].Deathzone != 0 || axisDofs[17].DeathToZero != 0 || axisDofs[17].DeathToZeroTime != 0 || axisDofs[17].DeathToZeroInterval != 0 || axisDofs[17].Antiroll != 0) ? Color.OrangeRed : Color.Black;
                fltAxis3aDof6Button.Text = "✱  " + axisDofs[17].Smoothing + " " + axisDofs[17].Nonlinear + " " + axisDofs[17].Deathzone + " " + axisDofs[17].Antiroll + " " + axisDofs[17].DeathToZero + " " + axisDofs[17].SmoothingSim + " " + axisDofs[17].DeathToZeroTime + " " + axisDofs[17].DeathToZeroInterval;
                // Filter buttons for axis 4 use indices 18 to 23. If every filter value of an
                // entry is 0, the button turns Black and reads "✱  0 0 0 0 0 0 0 0".
                fltAxis4aDof1Button.ForeColor = (axisDofs[18].Smoothing != 0 || axisDofs[18].SmoothingSim != 0 || axisDofs[18].Nonlinear != 0 || axisDofs[18].Deathzone != 0 || axisDofs[18].DeathToZero != 0 || axisDofs[18].DeathToZeroTime != 0 || axisDofs[18].DeathToZeroInterval != 0 || axisDofs[18].Antiroll != 0) ? Color.OrangeRed : Color.Black;
                fltAxis4aDof1Button.Text = "✱  " + axisDofs[18].Smoothing + " " + axisDofs[18].Nonlinear + " " + axisDofs[18].Deathzone + " " + axisDofs[18].Antiroll + " " + axisDofs[18].DeathToZero + " " + axisDofs[18].SmoothingSim + " " + axisDofs[18].DeathToZeroTime + " " + axisDofs[18].DeathToZeroInterval;
                fltAxis4aDof2Button.ForeColor = (axisDofs[19].Smoothing != 0 || axisDofs[19].SmoothingSim != 0 || axisDofs[19].Nonlinear != 0 || axisDofs[19].Deathzone != 0 || axisDofs[19].DeathToZero != 0 || axisDofs[19].DeathToZeroTime != 0 || axisDofs[19].DeathToZeroInterval != 0 || axisDofs[19].Antiroll != 0) ? Color.OrangeRed : Color.Black;
                fltAxis4aDof2Button.Text = "✱  " + axisDofs[19].Smoothing + " " + axisDofs[19].Nonlinear + " " + axisDofs[19].Deathzone + " " + axisDofs[19].Antiroll + " " + axisDofs[19].DeathToZero + " " + axisDofs[19].SmoothingSim + " " + axisDofs[19].DeathToZeroTime + " " + axisDofs[19].DeathToZeroInterval;
                fltAxis4aDof3Button.ForeColor = (axisDofs[20].Smoothing != 0 || axisDofs[20].SmoothingSim != 0 || axisDofs[20].Nonlinear != 0 || axisDofs[20].Deathzone != 0 || axisDofs[20].DeathToZero != 0 || axisDofs[20].DeathToZeroTime != 0 || axisDofs[20].DeathToZeroInterval != 0 || axisDofs[20].Antiroll != 0) ? Color.OrangeRed : Color.Black;
                fltAxis4aDof3Button.Text = "✱  " + axisDofs[20].Smoothing + " " + axisDofs[20].Nonlinear + " " + axisDofs[20].Deathzone + " " + axisDofs[20].Antiroll + " " + axisDofs[20].DeathToZero + " " + axisDofs[20].SmoothingSim + " " + axisDofs[20].DeathToZeroTime + " " + axisDofs[20].DeathToZeroInterval;
                // Index 21 is Axis 4 DOF 4, the same entry as the force and proc combos of that
                // cell.
                fltAxis4aDof4Button.ForeColor = (axisDofs[21].Smoothing != 0 || axisDofs[21].SmoothingSim != 0 || axisDofs[21].Nonlinear != 0 || axisDofs[21].Deathzone != 0 || axisDofs[21].DeathToZero != 0 || axisDofs[21].DeathToZeroTime != 0 || axisDofs[21].DeathToZeroInterval != 0 || axisDofs[21].Antiroll != 0) ? Color.OrangeRed : Color.Black;
                fltAxis4aDof4Button.Text = "✱  " + axisDofs[21].Smoothing + " " + axisDofs[21].Nonlinear + " " + axisDofs[21].Deathzone + " " + axisDofs[21].Antiroll + " " + axisDofs[21].DeathToZero + " " + axisDofs[21].SmoothingSim + " " + axisDofs[21].DeathToZeroTime + " " + axisDofs[21].DeathToZeroInterval;
                fltAxis4aDof5Button.ForeColor = (axisDofs[22].Smoothing != 0 || axisDofs[22].SmoothingSim != 0 || axisDofs[22].Nonlinear != 0 || axisDofs[22].Deathzone != 0 || axisDofs[22].DeathToZero != 0 || axisDofs[22].DeathToZeroTime != 0 || axisDofs[22].DeathToZeroInterval != 0 || axisDofs[22].Antiroll != 0) ? Color.OrangeRed : Color.Black;
                fltAxis4aDof5Button.Text = "✱  " + axisDofs[22].Smoothing + " " + axisDofs[22].Nonlinear + " " + axisDofs[22].Deathzone + " " + axisDofs[22].Antiroll + " " + axisDofs[22].DeathToZero + " " + axisDofs[22].SmoothingSim + " " + axisDofs[22].DeathToZeroTime + " " + axisDofs[22].DeathToZeroInterval;
                fltAxis4aDof6Button.ForeColor = (axisDofs[23].Smoothing != 0 || axisDofs[23].SmoothingSim != 0 || axisDofs[23].Nonlinear != 0 || axisDofs[23].Deathzone != 0 || axisDofs[23].DeathToZero != 0 || axisDofs[23].DeathToZeroTime != 0 || axisDofs[23].DeathToZeroInterval != 0 || axisDofs[23].Antiroll != 0) ? Color.OrangeRed : Color.Black;
                fltAxis4aDof6Button.Text = "✱  " + axisDofs[23].Smoothing + " " + axisDofs[23].Nonlinear + " " + axisDofs[23].Deathzone + " " + axisDofs[23].Antiroll + " " + axisDofs[23].DeathToZero + " " + axisDofs[23].SmoothingSim + " " + axisDofs[23].DeathToZeroTime + " " + axisDofs[23].DeathToZeroInterval;
                // Filter buttons for axis 5 use indices 24 to 29.
                fltAxis5aDof1Button.ForeColor = (axisDofs[24].Smoothing != 0 || axisDofs[24].SmoothingSim != 0 || axisDofs[24].Nonlinear != 0 || axisDofs[24].Deathzone != 0 || axisDofs[24].DeathToZero != 0 || axisDofs[24].DeathToZeroTime != 0 || axisDofs[24].DeathToZeroInterval != 0 || axisDofs[24].Antiroll != 0) ? Color.OrangeRed : Color.Black;
                fltAxis5aDof1Button.Text = "✱  " + axisDofs[24].Smoothing + " " + axisDofs[24].Nonlinear + " " + axisDofs[24].Deathzone + " " + axisDofs[24].Antiroll + " " + axisDofs[24].DeathToZero + " " + axisDofs[24].SmoothingSim + " " + axisDofs[24].DeathToZeroTime + " " + axisDofs[24].DeathToZeroInterval;
                fltAxis5aDof2Button.ForeColor = (axisDofs[25].Smoothing != 0 || axisDofs[25].SmoothingSim != 0 || axisDofs[25].Nonlinear != 0 || axisDofs[25].Deathzone != 0 || axisDofs[25].DeathToZero != 0 || axisDofs[25].DeathToZeroTime != 0 || axisDofs[25].DeathToZeroInterval != 0 || axisDofs[25].Antiroll != 0) ? Color.OrangeRed : Color.Black;
                fltAxis5aDof2Button.Text = "✱  " + axisDofs[25].Smoothing + " " + axisDofs[25].Nonlinear + " " + axisDofs[25].Deathzone + " " + axisDofs[25].Antiroll + " " + axisDofs[25].DeathToZero + " " + axisDofs[25].SmoothingSim + " " + axisDofs[25].DeathToZeroTime + " " + axisDofs[25].DeathToZeroInterval;
                fltAxis5aDof3Button.ForeColor = (axisDofs[26].Smoothing != 0 || axisDofs[26].SmoothingSim != 0 || axisDofs[26].Nonlinear != 0 || axisDofs[26].Deathzone != 0 || axisDofs[26].DeathToZero != 0 || axisDofs[26].DeathToZeroTime != 0 || axisDofs[26].DeathToZeroInterval != 0 || axisDofs[26].Antiroll != 0) ? Color.OrangeRed : Color.Black;
                fltAxis5aDof3Button.Text = "✱  " + axisDofs[26].Smoothing + " " + axisDofs[26].Nonlinear + " " + axisDofs[26].Deathzone + " " + axisDofs[26].Antiroll + " " + axisDofs[26].DeathToZero + " " + axisDofs[26].SmoothingSim + " " + axisDofs[26].DeathToZeroTime + " " + axisDofs[26].DeathToZeroInterval;
                // Index 27 is Axis 5 DOF 4: 24 + 3 = 27.
                fltAxis5aDof4Button.ForeColor = (axisDofs[27].Smoothing != 0 || axisDofs[27].SmoothingSim != 0 || axisDofs[27].Nonlinear != 0 || axisDofs[27].Deathzone != 0 || axisDofs[27].DeathToZero != 0 || axisDofs[27].DeathToZeroTime != 0 || axisDofs[27].DeathToZeroInterval != 0 || axisDofs[27].Antiroll != 0) ? Color.OrangeRed : Color.Black;
                fltAxis5aDof4Button.Text = "✱  " + axisDofs[27].Smoothing + " " + axisDofs[27].Nonlinear + " " + axisDofs[27].Deathzone + " " + axisDofs[27].Antiroll + " " + axisDofs[27].DeathToZero + " " + axisDofs[27].SmoothingSim + " " + axisDofs[27].DeathToZeroTime + " " + axisDofs[27].DeathToZeroInterval;
                fltAxis5aDof5Button.ForeColor = (axisDofs[28].Smoothing != 0 || axisDofs[28].SmoothingSim != 0 || axisDofs[28].Nonlinear != 0 || axisDofs[28].Deathzone != 0 || axisDofs[28].DeathToZero != 0 || axisDofs[28].DeathToZeroTime != 0 || axisDofs[28].DeathToZeroInterval != 0 || axisDofs[28].Antiroll != 0) ? Color.OrangeRed : Color.Black;
                fltAxis5aDof5Button.Text = "✱  " + axisDofs[28].Smoothing + " " + axisDofs[28].Nonlinear + " " + axisDofs[28].Deathzone + " " + axisDofs[28].Antiroll + " " + axisDofs[28].DeathToZero + " " + axisDofs[28].SmoothingSim + " " + axisDofs[28].DeathToZeroTime + " " + axisDofs[28].DeathToZeroInterval;
                fltAxis5aDof6Button.ForeColor = (axisDofs[29].Smoothing != 0 || axisDofs[29].SmoothingSim != 0 || axisDofs[29].Nonlinear != 0 || axisDofs[29].Deathzone != 0 || axisDofs[29].DeathToZero != 0 || axisDofs[29].DeathToZeroTime != 0 || axisDofs[29].DeathToZeroInterval != 0 || axisDofs[29].Antiroll != 0) ? Color.OrangeRed : Color.Black;
                fltAxis5aDof6Button.Text = "✱  " + axisDofs[29].Smoothing + " " + axisDofs[29].Nonlinear + " " + axisDofs[29].Deathzone + " " + axisDofs[29].Antiroll + " " + axisDofs[29].DeathToZero + " " + axisDofs[29].SmoothingSim + " " + axisDofs[29].DeathToZeroTime + " " + axisDofs[29].DeathToZeroInterval;
                // Filter buttons for axis 6 use indices 30 to 35.
                fltAxis6aDof1Button.ForeColor = (axisDofs[30].Smoothing != 0 || axisDofs[30].SmoothingSim != 0 || axisDofs[30].Nonlinear != 0 || axisDofs[30].Deathzone != 0 || axisDofs[30].DeathToZero != 0 || axisDofs[30].DeathToZeroTime != 0 || axisDofs[30].DeathToZeroInterval != 0 || axisDofs[30].Antiroll != 0) ? Color.OrangeRed : Color.Black;
                fltAxis6aDof1Button.Text = "✱  " + axisDofs[30].Smoothing + " " + axisDofs[30].Nonlinear + " " + axisDofs[30].Deathzone + " " + axisDofs[30].Antiroll + " " + axisDofs[30].DeathToZero + " " + axisDofs[30].SmoothingSim + " " + axisDofs[30].DeathToZeroTime + " " + axisDofs[30].DeathToZeroInterval;
                fltAxis6aDof2Button.ForeColor = (axisDofs[31].Smoothing != 0 || axisDofs[31].SmoothingSim != 0 || axisDofs[31].Nonlinear != 0 || axisDofs[31].Deathzone != 0 || axisDofs[31].DeathToZero != 0 || axisDofs[31].DeathToZeroTime != 0 || axisDofs[31].DeathToZeroInterval != 0 || axisDofs[31].Antiroll != 0) ? Color.OrangeRed : Color.Black;
                fltAxis6aDof2Button.Text = "✱  " + axisDofs[31].Smoothing + " " + axisDofs[31].Nonlinear + " " + axisDofs[31].Deathzone + " " + axisDofs[31].Antiroll + " " + axisDofs[31].DeathToZero + " " + axisDofs[31].SmoothingSim + " " + axisDofs[31].DeathToZeroTime + " " + axisDofs[31].DeathToZeroInterval;
                fltAxis6aDof3Button.ForeColor = (axisDofs[32].Smoothing != 0 || axisDofs[32].SmoothingSim != 0 || axisDofs[32].Nonlinear != 0 || axisDofs[32].Deathzone != 0 || axisDofs[32].DeathToZero != 0 || axisDofs[32].DeathToZeroTime != 0 || axisDofs[32].DeathToZeroInterval != 0 || axisDofs[32].Antiroll != 0) ? Color.OrangeRed : Color.Black;
                fltAxis6aDof3Button.Text = "✱  " + axisDofs[32].Smoothing + " " + axisDofs[32].Nonlinear + " " + axisDofs[32].Deathzone + " " + axisDofs[32].Antiroll + " " + axisDofs[32].DeathToZero + " " + axisDofs[32].SmoothingSim + " " + axisDofs[32].DeathToZeroTime + " " + axisDofs[32].DeathToZeroInterval;
                // Index 33 is Axis 6 DOF 4: 30 + 3 = 33.
                fltAxis6aDof4Button.ForeColor = (axisDofs[33].Smoothing != 0 || axisDofs[33].SmoothingSim != 0 || axisDofs[33].Nonlinear != 0 || axisDofs[33].Deathzone != 0 || axisDofs[33].DeathToZero != 0 || axisDofs[33].DeathToZeroTime != 0 || axisDofs[33].DeathToZeroInterval != 0 || axisDofs[33].Antiroll != 0) ? Color.OrangeRed : Color.Black;
                fltAxis6aDof4Button.Text = "✱  " + axisDofs[33].Smoothing + " " + axisDofs[33].Nonlinear + " " + axisDofs[33].Deathzone + " " + axisDofs[33].Antiroll + " " + axisDofs[33].DeathToZero + " " + axisDofs[33].SmoothingSim + " " + axisDofs[33].DeathToZeroTime + " " + axisDofs[33].DeathToZeroInterval;
                fltAxis6aDof5Button.ForeColor = (axisDofs[34].Smoothing != 0 || axisDofs[34].SmoothingSim != 0 || axisDofs[34].Nonlinear != 0 || axisDofs[34].Deathzone != 0 || axisDofs[34].DeathToZero != 0 || axisDofs[34].DeathToZeroTime != 0 || axisDofs[34].DeathToZeroInterval != 0 || axisDofs[34].Antiroll != 0) ? Color.OrangeRed : Color.Black;
                fltAxis6aDof5Button.Text = "✱  " + axisDofs[34].Smoothing + " " + axisDofs[34].Nonlinear + " " + axisDofs[34].Deathzone + " " + axisDofs[34].Antiroll + " " + axisDofs[34].DeathToZero + " " + axisDofs[34].SmoothingSim + " " + axisDofs[34].DeathToZeroTime + " " + axisDofs[34].DeathToZeroInterval;
                fltAxis6aDof6Button.ForeColor = (axisDofs[35].Smoothing != 0 || axisDofs[35].SmoothingSim != 0 || axisDofs[35].Nonlinear != 0 || axisDofs[35].Deathzone != 0 || axisDofs[35].DeathToZero != 0 || axisDofs[35].DeathToZeroTime != 0 || axisDofs[35].DeathToZeroInterval != 0 || axisDofs[35].Antiroll != 0) ? Color.OrangeRed : Color.Black;
                fltAxis6aDof6Button.Text = "✱  " + axisDofs[35].Smoothing + " " + axisDofs[35].Nonlinear + " " + axisDofs[35].Deathzone + " " + axisDofs[35].Antiroll + " " + axisDofs[35].DeathToZero + " " + axisDofs[35].SmoothingSim + " " + axisDofs[35].DeathToZeroTime + " " + axisDofs[35].DeathToZeroInterval;
                // Filter buttons for axis 7 use indices 36 to 41.
                fltAxis7aDof1Button.ForeColor = (axisDofs[36].Smoothing != 0 || axisDofs[36].SmoothingSim != 0 || axisDofs[36].Nonlinear != 0 || axisDofs[36].Deathzone != 0 || axisDofs[36].DeathToZero != 0 || axisDofs[36].DeathToZeroTime != 0 || axisDofs[36].DeathToZeroInterval != 0 || axisDofs[36].Antiroll != 0) ? Color.OrangeRed : Color.Black;
                fltAxis7aDof1Button.Text = "✱  " + axisDofs[36].Smoothing + " " + axisDofs[36].Nonlinear + " " + axisDofs[36].Deathzone + " " + axisDofs[36].Antiroll + " " + axisDofs[36].DeathToZero + " " + axisDofs[36].SmoothingSim + " " + axisDofs[36].DeathToZeroTime + " " + axisDofs[36].DeathToZeroInterval;
                fltAxis7aDof2Button.ForeColor = (axisDofs[37].Smoothing != 0 || axisDofs[37].SmoothingSim != 0 || axisDofs[37].Nonlinear != 0 || axisDofs[37].Deathzone != 0 || axisDofs[37].DeathToZero != 0 || axisDofs[37].DeathToZeroTime != 0 || axisDofs[37].DeathToZeroInterval != 0 || axisDofs[37].Antiroll != 0) ? Color.OrangeRed : Color.Black;
                fltAxis7aDof2Button.Text = "✱  " + axisDofs[37].Smoothing + " " + axisDofs[37].Nonlinear + " " + axisDofs[37].Deathzone + " " + axisDofs[37].Antiroll + " " + axisDofs[37].DeathToZero + " " + axisDofs[37].SmoothingSim + " " + axisDofs[37].DeathToZeroTime + " " + axisDofs[37].DeathToZeroInterval;
                fltAxis7aDof3Button.ForeColor = (axisDofs[38].Smoothing != 0 || axisDofs[38].SmoothingSim != 0 || axisDofs[38].Nonlinear != 0 || axisDofs[38].Deathzone != 0 || axisDofs[38].DeathToZero != 0 || axisDofs[38].DeathToZeroTime != 0 || axisDofs[38].DeathToZeroInterval != 0 || axisDofs[38].Antiroll != 0) ? Color.OrangeRed : Color.Black;
                fltAxis7aDof3Button.Text = "✱  " + axisDofs[38].Smoothing + " " + axisDofs[38].Nonlinear + " " + axisDofs[38].Deathzone + " " + axisDofs[38].Antiroll + " " + axisDofs[38].DeathToZero + " " + axisDofs[38].SmoothingSim + " " + axisDofs[38].DeathToZeroTime + " " + axisDofs[38].DeathToZeroInterval;
                // Index 39 is Axis 7 DOF 4: 36 + 3 = 39.
                fltAxis7aDof4Button.ForeColor = (axisDofs[39].Smoothing != 0 || axisDofs[39].SmoothingSim != 0 || axisDofs[39].Nonlinear != 0 || axisDofs[39].Deathzone != 0 || axisDofs[39].DeathToZero != 0 || axisDofs[39].DeathToZeroTime != 0 || axisDofs[39].DeathToZeroInterval != 0 || axisDofs[39].Antiroll != 0) ? Color.OrangeRed : Color.Black;
                fltAxis7aDof4Button.Text = "✱  " + axisDofs[39].Smoothing + " " + axisDofs[39].Nonlinear + " " + axisDofs[39].Deathzone + " " + axisDofs[39].Antiroll + " " + axisDofs[39].DeathToZero + " " + axisDofs[39].SmoothingSim + " " + axisDofs[39].DeathToZeroTime + " " + axisDofs[39].DeathToZeroInterval;
                fltAxis7aDof5Button.ForeColor = (axisDofs[40].Smoothing != 0 || axisDofs[40].SmoothingSim != 0 || axisDofs[40].Nonlinear != 0 || axisDofs[40].Deathzone != 0 || axisDofs[40].DeathToZero != 0 || axisDofs[40].DeathToZeroTime != 0 || axisDofs[40].DeathToZeroInterval != 0 || axisDofs[40].Antiroll != 0) ? Color.OrangeRed : Color.Black;
                fltAxis7aDof5Button.Text = "✱  " + axisDofs[40].Smoothing + " " + axisDofs[40].Nonlinear + " " + axisDofs[40].Deathzone + " " + axisDofs[40].Antiroll + " " + axisDofs[40].DeathToZero + " " + axisDofs[40].SmoothingSim + " " + axisDofs[40].DeathToZeroTime + " " + axisDofs[40].DeathToZeroInterval;
                fltAxis7aDof6Button.ForeColor = (axisDofs[41].Smoothing != 0 || axisDofs[41].SmoothingSim != 0 || axisDofs[41].Nonlinear != 0 || axisDofs[41].Deathzone != 0 || axisDofs[41].DeathToZero != 0 || axisDofs[41].DeathToZeroTime != 0 || axisDofs[41].DeathToZeroInterval != 0 || axisDofs[41].Antiroll != 0) ? Color.OrangeRed : Color.Black;
                fltAxis7aDof6Button.Text = "✱  " + axisDofs[41].Smoothing + " " + axisDofs[41].Nonlinear + " " + axisDofs[41].Deathzone + " " + axisDofs[41].Antiroll + " " + axisDofs[41].DeathToZero + " " + axisDofs[41].SmoothingSim + " " + axisDofs[41].DeathToZeroTime + " " + axisDofs[41].DeathToZeroInterval;
                // Filter buttons for axis 8 use indices 42 to 47, the last six entries read.
                fltAxis8aDof1Button.ForeColor = (axisDofs[42].Smoothing != 0 || axisDofs[42].SmoothingSim != 0 || axisDofs[42].Nonlinear != 0 || axisDofs[42].Deathzone != 0 || axisDofs[42].DeathToZero != 0 || axisDofs[42].DeathToZeroTime != 0 || axisDofs[42].DeathToZeroInterval != 0 || axisDofs[42].Antiroll != 0) ? Color.OrangeRed : Color.Black;
                fltAxis8aDof1Button.Text = "✱  " + axisDofs[42].Smoothing + " " + axisDofs[42].Nonlinear + " " + axisDofs[42].Deathzone + " " + axisDofs[42].Antiroll + " " + axisDofs[42].DeathToZero + " " + axisDofs[42].SmoothingSim + " " + axisDofs[42].DeathToZeroTime + " " + axisDofs[42].DeathToZeroInterval;
                fltAxis8aDof2Button.ForeColor = (axisDofs[43].Smoothing != 0 || axisDofs[43].SmoothingSim != 0 || axisDofs[43].Nonlinear != 0 || axisDofs[43].Deathzone != 0 || axisDofs[43].DeathToZero != 0 || axisDofs[43].DeathToZeroTime != 0 || axisDofs[43].DeathToZeroInterval != 0 || axisDofs[43].Antiroll != 0) ? Color.OrangeRed : Color.Black;
                fltAxis8aDof2Button.Text = "✱  " + axisDofs[43].Smoothing + " " + axisDofs[43].Nonlinear + " " + axisDofs[43].Deathzone + " " + axisDofs[43].Antiroll + " " + axisDofs[43].DeathToZero + " " + axisDofs[43].SmoothingSim + " " + axisDofs[43].DeathToZeroTime + " " + axisDofs[43].DeathToZeroInterval;
                fltAxis8aDof3Button.ForeColor = (axisDofs[44].Smoothing != 0 || axisDofs[44].SmoothingSim != 0 || axisDofs[44].Nonlinear != 0 || axisDofs[44].Deathzone != 0 || axisDofs[44].DeathToZero != 0 || axisDofs[44].DeathToZeroTime != 0 || axisDofs[44].DeathToZeroInterval != 0 || axisDofs[44].Antiroll != 0) ? Color.OrangeRed : Color.Black;
                fltAxis8aDof3Button.Text = "✱  " + axisDofs[44].Smoothing + " " + axisDofs[44].Nonlinear + " " + axisDofs[44].Deathzone + " " + axisDofs[44].Antiroll + " " + axisDofs[44].DeathToZero + " " + axisDofs[44].SmoothingSim + " " + axisDofs[44].DeathToZeroTime + " " + axisDofs[44].DeathToZeroInterval;
                // Index 45 is Axis 8 DOF 4: 42 + 3 = 45.
                fltAxis8aDof4Button.ForeColor = (axisDofs[45].Smoothing != 0 || axisDofs[45].SmoothingSim != 0 || axisDofs[45].Nonlinear != 0 || axisDofs[45].Deathzone != 0 || axisDofs[45].DeathToZero != 0 || axisDofs[45].DeathToZeroTime != 0 || axisDofs[45].DeathToZeroInterval != 0 || axisDofs[45].Antiroll != 0) ? Color.OrangeRed : Color.Black;
                fltAxis8aDof4Button.Text = "✱  " + axisDofs[45].Smoothing + " " + axisDofs[45].Nonlinear + " " + axisDofs[45].Deathzone + " " + axisDofs[45].Antiroll + " " + axisDofs[45].DeathToZero + " " + axisDofs[45].SmoothingSim + " " + axisDofs[45].DeathToZeroTime + " " + axisDofs[45].DeathToZeroInterval;
                fltAxis8aDof5Button.ForeColor = (axisDofs[46].Smoothing != 0 || axisDofs[46].SmoothingSim != 0 || axisDofs[46].Nonlinear != 0 || axisDofs[46].Deathzone != 0 || axisDofs[46].DeathToZero != 0 || axisDofs[46].DeathToZeroTime != 0 || axisDofs[46].DeathToZeroInterval != 0 || axisDofs[46].Antiroll != 0) ? Color.OrangeRed : Color.Black;
                fltAxis8aDof5Button.Text = "✱  " + axisDofs[46].Smoothing + " " + axisDofs[46].Nonlinear + " " + axisDofs[46].Deathzone + " " + axisDofs[46].Antiroll + " " + axisDofs[46].DeathToZero + " " + axisDofs[46].SmoothingSim + " " + axisDofs[46].DeathToZeroTime + " " + axisDofs[46].DeathToZeroInterval;
                // This is the final cell, Axis 8 DOF 6 at index 47. As with every other cell, the
                // colour depends only on whether any of the eight values is non-zero, not on their
                // sizes or signs. A negative value also turns the button OrangeRed.
                fltAxis8aDof6Button.ForeColor = (axisDofs[47].Smoothing != 0 || axisDofs[47].SmoothingSim != 0 || axisDofs[47].Nonlinear != 0 || axisDofs[47].Deathzone != 0 || axisDofs[47].DeathToZero != 0 || axisDofs[47].DeathToZeroTime != 0 || axisDofs[47].DeathToZeroInterval != 0 || axisDofs[47].Antiroll != 0) ? Color.OrangeRed : Color.Black;
                // After this line every grid control reflects the chosen axis configuration.
                // Nothing is written back to Settings, so edits made later in these controls must
                // be saved by other code.
                fltAxis8aDof6Button.Text = "✱  " + axisDofs[47].Smoothing + " " + axisDofs[47].Nonlinear + " " + axisDofs[47].Deathzone + " " + axisDofs[47].Antiroll + " " + axisDofs[47].DeathToZero + " " + axisDofs[47].SmoothingSim + " " + axisDofs[47].DeathToZeroTime + " " + axisDofs[47].DeathToZeroInterval;
            }
        }
    }
}
