/*
 * Moves the axis grid of the main form into the settings model: for one game name and axisIndex it
 * fills 48 AxisDofData rows and one AxisGameData record. saveGameAxis first settles which rows and
 * record to write. These are either the caller's own, as when saveAxisPreset passes 48 fresh rows
 * and a new record built from the stored one, or the entries it looks up in Settings. It then
 * records or drops the chosen preset name, and reads the window percentage and the min, standard
 * and max buttons into the record. After that it walks the grid twice, first for direction, force
 * source and percentage, then for the eight filter numbers held in each filter button's caption.
 * Each step writes its result at once, so an exception from any parse stops the walk part-way, and
 * Settings.Save runs last, only when saveToSettings is true.
 */
using System;
using System.CodeDom.Compiler;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Media;
using System.Windows.Forms;
using Game_PluginAPI;
using Microsoft.CSharp;
using Microsoft.Win32;
namespace GameEngine {
    public partial class mainForm : System.Windows.Forms.Form {
        #region Save Functions

        /// <summary>
        /// Copies one game's axis setup from the form into the settings objects, and optionally
        /// saves them. Each of the 48 direction, force and percentage rows, and each filter button,
        /// is written to a fixed position in axisDofs. That array must therefore hold at least 48
        /// entries in form order. Form axis A, input D lands at index (A - 1) * 6 + (D - 1); for
        /// example, axis 3 input 2 goes to index 13. The preset state is applied before any
        /// per-input value is parsed, so an exception from a parse leaves the earlier changes in
        /// memory and skips the save.
        /// </summary>
        public void saveGameAxis(string gameName, int axisIndex, bool saveToSettings,
               AxisDofData[] axisDofs = null, AxisGameData gameData = null) {
            // When the caller supplies nothing, both the input list and the game data are looked
            // up here. The lookup matches on gameName and axisIndex. A caller that passes its own
            // axisDofs must also pass gameData, because only this branch fills gameData and the
            // windProc line below writes to it.
            if (axisDofs == null) {
                // The colour of button3 picks which of two input lists is edited. Gainsboro
                // selects gameAxes, and any other colour selects gameAxes2. The game data always
                // comes from gameDatas, whichever list is chosen.
                if (button3.BackColor == Color.Gainsboro)
                    axisDofs = Settings.gameAxes
                        .Where(x => x.gameName == gameName && x.AxisIndex == axisIndex).ToArray();
                else
                    axisDofs = Settings.gameAxes2
                        .Where(x => x.gameName == gameName && x.AxisIndex == axisIndex).ToArray();
                // List.Find returns null when nothing matches, so an entry for this game and axis
                // must already exist in gameDatas before saving.
                gameData = Settings.gameDatas.Find(x => x.gameName == gameName && x.AxisIndex == axisIndex);
            }
            // Index 0 of the preset combo means no preset. Any higher index records the preset
            // name under the game name. Choosing index 0 removes the game's entry, if there is
            // one.
            if (axisPresetCombo.SelectedIndex > 0) {
                // The dictionary indexer adds the key or replaces the existing value, so saving
                // twice with different presets keeps only the last one.
                Settings.gameAxisPresets[gameName] = axisPresetCombo.Text;
                // This loop matches on the game combo's text with every "✱" removed, not on the
                // gameName argument. For example, "Track✱" is compared as "Track". Only the first
                // matching entry is changed; any later duplicates are left alone.
                for (int i = 0; i < Settings.gameDatas.Count; i++)
                    if (Settings.gameDatas[i].gameName == gameCombo.Text.Replace("✱", "") &&
                        Settings.gameDatas[i].AxisIndex == axisIndex) {
                        // axisMode is set to -1 here, before the min, standard and max buttons are
                        // checked below. If one of those buttons is active, its value replaces the
                        // -1 on the gameData object, but only when that object is the same one
                        // that matched here.
                        Settings.gameDatas[i].axisMode = -1;
                        // If no entry in gameDatas matches the trimmed combo text and axisIndex,
                        // the loop ends without setting any axisMode, yet the preset name above is
                        // still recorded. This branch always works on Settings.gameAxisPresets and
                        // Settings.gameDatas, even when the caller passed its own gameData. So a
                        // save from saveAxisPreset can change the shared preset map and a shared
                        // axisMode while the passed record is left out of the -1 step.
                        break;
                    }
            } else if (Settings.gameAxisPresets.ContainsKey(gameName)) Settings.gameAxisPresets.Remove(gameName);
            // Convert.ToInt32 throws FormatException for empty or non-numeric text, and
            // OverflowException for values outside the Int32 range. If it throws, the preset
            // changes above have already been made and nothing below runs.
            gameData.windProc = Convert.ToInt32(procWindText.Text);

            // The three checks run in order, and each one overwrites the last. If several buttons
            // report active, max beats standard, which beats min. If none is active, axisMode
            // keeps whatever value it had.
            if (minPresetButton.active) gameData.axisMode = 0;
            // Traced with the preset loop having matched this same record: it holds -1 here, an
            // active standard button turns it into 1, and with no button active it stays -1 until
            // the save. When the caller passed its own record, the -1 went to the Settings entry
            // instead, and this record starts from whatever axisMode it was built with.
            if (standartPresetButton.active) gameData.axisMode = 1;
            // After this line axisMode is 0, 1 or 2 if any of the three buttons is active.
            // Otherwise it holds the -1 from the loop, when that loop changed this same record, or
            // the record's earlier value. No other line in this method writes axisMode.
            if (maxPresetButton.active) gameData.axisMode = 2;

            // Direction is true only when the panel colour equals checkColor. System.Drawing.Color
            // equality also compares whether the colour is a named or known colour. A panel set to
            // the same ARGB value by a different route therefore reads as false.
            axisDofs[0].Dir = dirAxis1aDof1Panel.BackColor == checkColor;
            // "-" in the force combo means no source and is stored as an empty string. Any other
            // text is stored exactly as shown.
            axisDofs[0].Force = forceAxis1aDof1Combo.Text == "-" ? "" : forceAxis1aDof1Combo.Text;
            // "-" in the percentage combo is stored as 0. Any other text must be integer text, or
            // Convert.ToInt32 throws and the inputs after this one are not written.
            axisDofs[0].Proc = procAxis1aDof1Combo.Text == "-" ? 0 : Convert.ToInt32(procAxis1aDof1Combo.Text);
            // The same three fields are filled for inputs 2 to 6 of form axis 1, at indices 1 to
            // 5.
            axisDofs[1].Dir = dirAxis1aDof2Panel.BackColor == checkColor;
            // The form axis number in the index formula runs from 1 to 8 and is separate from the
            // axisIndex argument. saveAxisPreset passes 0 or 1 as axisIndex, and all 48 rows
            // belong to that single axisIndex. Here input 2 of form axis 1 gives (1 - 1) * 6 + 1 =
            // 1.
            axisDofs[1].Force = forceAxis1aDof2Combo.Text == "-" ? "" : forceAxis1aDof2Combo.Text;
            // Convert.ToInt32 on a string parses with the current culture and allows a leading
            // sign and white space at either end. So " 40" stores 40 and "-20" stores -20, while
            // "40%" or "4.5" throws FormatException. No range is enforced, so "250" stores 250.
            axisDofs[1].Proc = procAxis1aDof2Combo.Text == "-" ? 0 : Convert.ToInt32(procAxis1aDof2Combo.Text);
            // Dir is written on every save with no case that leaves it unchanged. A row that held
            // true becomes false once its panel colour no longer equals checkColor, whatever
            // changed the colour.
            axisDofs[2].Dir = dirAxis1aDof3Panel.BackColor == checkColor;
            // The test against "-" is an exact ordinal string match. Text such as " -" with a
            // leading space, or a different dash character, is not the placeholder and is stored
            // as it stands.
            axisDofs[2].Force = forceAxis1aDof3Combo.Text == "-" ? "" : forceAxis1aDof3Combo.Text;
            // Within each row the fields are written in the order Dir, Force, Proc. If this parse
            // throws, index 2 already has its new Dir and Force but keeps its old Proc. Indices 3
            // to 47 keep every value they held, and no row gets new filter values in this call.
            axisDofs[2].Proc = procAxis1aDof3Combo.Text == "-" ? 0 : Convert.ToInt32(procAxis1aDof3Combo.Text);
            axisDofs[3].Dir = dirAxis1aDof4Panel.BackColor == checkColor;
            // A combo showing "-" yields an empty Force, and a combo whose Text is already empty
            // yields the same empty string, so the two cases cannot be told apart afterwards.
            axisDofs[3].Force = forceAxis1aDof4Combo.Text == "-" ? "" : forceAxis1aDof4Combo.Text;
            // Numbers outside the Int32 range, such as "3000000000", raise OverflowException
            // rather than FormatException. Either exception ends the method at this row, before
            // Settings.Save can run.
            axisDofs[3].Proc = procAxis1aDof4Combo.Text == "-" ? 0 : Convert.ToInt32(procAxis1aDof4Combo.Text);
            axisDofs[4].Dir = dirAxis1aDof5Panel.BackColor == checkColor;
            axisDofs[4].Force = forceAxis1aDof5Combo.Text == "-" ? "" : forceAxis1aDof5Combo.Text;
            // A typed "0" and the placeholder "-" both store 0 at index 4, so a saved row cannot
            // show whether zero was chosen or the percentage was left unset.
            axisDofs[4].Proc = procAxis1aDof5Combo.Text == "-" ? 0 : Convert.ToInt32(procAxis1aDof5Combo.Text);
            axisDofs[5].Dir = dirAxis1aDof6Panel.BackColor == checkColor;
            // Force is stored without trimming or any change of case, so "abc " with a trailing
            // space and "abc" become two different stored values.
            axisDofs[5].Force = forceAxis1aDof6Combo.Text == "-" ? "" : forceAxis1aDof6Combo.Text;
            // Index 5 closes form axis 1. Each later group starts at a multiple of 6 (6, 12, 18,
            // 24, 30, 36, 42), the same stride the filter section follows further down.
            axisDofs[5].Proc = procAxis1aDof6Combo.Text == "-" ? 0 : Convert.ToInt32(procAxis1aDof6Combo.Text);


            // Form axis 2 fills indices 6 to 11, which is (2 - 1) * 6 plus the input number minus
            // one.
            axisDofs[6].Dir = dirAxis2aDof1Panel.BackColor == checkColor;
            // The slot comes from the fixed position of this line, and the control names have no
            // effect on it. Moving a line to another index changes which row that control feeds.
            axisDofs[6].Force = forceAxis2aDof1Combo.Text == "-" ? "" : forceAxis2aDof1Combo.Text;
            // When this runs, all six rows of form axis 1 are complete. A throw here leaves axis 1
            // fully updated, index 6 with new Dir and Force, and indices 7 to 47 unchanged.
            // Example: "60" stores 60 at index 6.
            axisDofs[6].Proc = procAxis2aDof1Combo.Text == "-" ? 0 : Convert.ToInt32(procAxis2aDof1Combo.Text);
            axisDofs[7].Dir = dirAxis2aDof2Panel.BackColor == checkColor;
            axisDofs[7].Force = forceAxis2aDof2Combo.Text == "-" ? "" : forceAxis2aDof2Combo.Text;
            // Leading zeros are accepted, so "007" stores 7. A group separator, as in "1,000", is
            // rejected with FormatException, because only a sign and white space may surround the
            // digits.
            axisDofs[7].Proc = procAxis2aDof2Combo.Text == "-" ? 0 : Convert.ToInt32(procAxis2aDof2Combo.Text);
            axisDofs[8].Dir = dirAxis2aDof3Panel.BackColor == checkColor;
            axisDofs[8].Force = forceAxis2aDof3Combo.Text == "-" ? "" : forceAxis2aDof3Combo.Text;
            // Proc is read from Text rather than from the selected list item. If the combo accepts
            // typing, a typed value counts the same as one picked from the list, provided it
            // parses.
            axisDofs[8].Proc = procAxis2aDof3Combo.Text == "-" ? 0 : Convert.ToInt32(procAxis2aDof3Combo.Text);
            // Index 9 is input 4 of form axis 2: (2 - 1) * 6 + 3 = 9.
            axisDofs[9].Dir = dirAxis2aDof4Panel.BackColor == checkColor;
            axisDofs[9].Force = forceAxis2aDof4Combo.Text == "-" ? "" : forceAxis2aDof4Combo.Text;
            axisDofs[9].Proc = procAxis2aDof4Combo.Text == "-" ? 0 : Convert.ToInt32(procAxis2aDof4Combo.Text);
            axisDofs[10].Dir = dirAxis2aDof5Panel.BackColor == checkColor;
            axisDofs[10].Force = forceAxis2aDof5Combo.Text == "-" ? "" : forceAxis2aDof5Combo.Text;
            // Negative text such as "-10" is not the placeholder, because it is longer than "-",
            // so it is parsed and stored as -10. Only the single character "-" maps to 0.
            axisDofs[10].Proc = procAxis2aDof5Combo.Text == "-" ? 0 : Convert.ToInt32(procAxis2aDof5Combo.Text);
            // With an array of exactly 11 entries, this is the first write that throws
            // IndexOutOfRangeException. In general, the first line to fail is the Dir write of the
            // first index the array lacks, and all lower indices are already updated by then.
            axisDofs[11].Dir = dirAxis2aDof6Panel.BackColor == checkColor;
            axisDofs[11].Force = forceAxis2aDof6Combo.Text == "-" ? "" : forceAxis2aDof6Combo.Text;
            axisDofs[11].Proc = procAxis2aDof6Combo.Text == "-" ? 0 : Convert.ToInt32(procAxis2aDof6Combo.Text);


            // Form axis 3 fills indices 12 to 17.
            axisDofs[12].Dir = dirAxis3aDof1Panel.BackColor == checkColor;
            // Where and ToArray keep the list order, so index 12 is the thirteenth entry for this
            // game and axis in whichever of gameAxes or gameAxes2 button3 selected.
            axisDofs[12].Force = forceAxis3aDof1Combo.Text == "-" ? "" : forceAxis3aDof1Combo.Text;
            // The conditional operator evaluates only the branch it picks, so "-" never reaches
            // Convert.ToInt32; the parser runs only on text that differs from the placeholder.
            axisDofs[12].Proc = procAxis3aDof1Combo.Text == "-" ? 0 : Convert.ToInt32(procAxis3aDof1Combo.Text);
            axisDofs[13].Dir = dirAxis3aDof2Panel.BackColor == checkColor;
            axisDofs[13].Force = forceAxis3aDof2Combo.Text == "-" ? "" : forceAxis3aDof2Combo.Text;
            axisDofs[13].Proc = procAxis3aDof2Combo.Text == "-" ? 0 : Convert.ToInt32(procAxis3aDof2Combo.Text);
            axisDofs[14].Dir = dirAxis3aDof3Panel.BackColor == checkColor;
            axisDofs[14].Force = forceAxis3aDof3Combo.Text == "-" ? "" : forceAxis3aDof3Combo.Text;
            // Example for index 14: a proc text of "+15" is accepted as 15, since the parse allows
            // a leading plus sign.
            axisDofs[14].Proc = procAxis3aDof3Combo.Text == "-" ? 0 : Convert.ToInt32(procAxis3aDof3Combo.Text);
            axisDofs[15].Dir = dirAxis3aDof4Panel.BackColor == checkColor;
            axisDofs[15].Force = forceAxis3aDof4Combo.Text == "-" ? "" : forceAxis3aDof4Combo.Text;
            // A value written here stays in the row even if a later row throws. Nothing in the
            // method rolls back, so each completed row keeps its new Dir, Force and Proc.
            axisDofs[15].Proc = procAxis3aDof4Combo.Text == "-" ? 0 : Convert.ToInt32(procAxis3aDof4Combo.Text);
            axisDofs[16].Dir = dirAxis3aDof5Panel.BackColor == checkColor;
            axisDofs[16].Force = forceAxis3aDof5Combo.Text == "-" ? "" : forceAxis3aDof5Combo.Text;
            // Trailing white space parses, so "35 " stores 35 at index 16, just as "35" does.
            axisDofs[16].Proc = procAxis3aDof5Combo.Text == "-" ? 0 : Convert.ToInt32(procAxis3aDof5Combo.Text);
            axisDofs[17].Dir = dirAxis3aDof6Panel.BackColor == checkColor;
            axisDofs[17].Force = forceAxis3aDof6Combo.Text == "-" ? "" : forceAxis3aDof6Combo.Text;
            // Index 17 ends form axis 3, and 18 rows are now written.
            axisDofs[17].Proc = procAxis3aDof6Combo.Text == "-" ? 0 : Convert.ToInt32(procAxis3aDof6Combo.Text);


            // Form axis 4 fills indices 18 to 23.
            axisDofs[18].Dir = dirAxis4aDof1Panel.BackColor == checkColor;
            // Index 18 = (4 - 1) * 6 + 0 opens form axis 4; the three axes before it used slots 0
            // to 17.
            axisDofs[18].Force = forceAxis4aDof1Combo.Text == "-" ? "" : forceAxis4aDof1Combo.Text;
            // The accepted sign characters come from the current culture's number format, so the
            // minus sign that parses follows the system's regional settings.
            axisDofs[18].Proc = procAxis4aDof1Combo.Text == "-" ? 0 : Convert.ToInt32(procAxis4aDof1Combo.Text);
            axisDofs[19].Dir = dirAxis4aDof2Panel.BackColor == checkColor;
            axisDofs[19].Force = forceAxis4aDof2Combo.Text == "-" ? "" : forceAxis4aDof2Combo.Text;
            // Example for index 19: with the panel colour equal to checkColor and both combos
            // showing "-", the row ends with Dir true, Force empty and Proc 0.
            axisDofs[19].Proc = procAxis4aDof2Combo.Text == "-" ? 0 : Convert.ToInt32(procAxis4aDof2Combo.Text);
            axisDofs[20].Dir = dirAxis4aDof3Panel.BackColor == checkColor;
            axisDofs[20].Force = forceAxis4aDof3Combo.Text == "-" ? "" : forceAxis4aDof3Combo.Text;
            // Index 20 is input 3 of form axis 4. A proc combo with empty Text is not "-", so
            // Convert.ToInt32 throws FormatException on it.
            axisDofs[20].Proc = procAxis4aDof3Combo.Text == "-" ? 0 : Convert.ToInt32(procAxis4aDof3Combo.Text);
            axisDofs[21].Dir = dirAxis4aDof4Panel.BackColor == checkColor;
            axisDofs[21].Force = forceAxis4aDof4Combo.Text == "-" ? "" : forceAxis4aDof4Combo.Text;
            // Hex or exponent forms such as "0x10" or "1e2" are rejected; only plain decimal
            // digits with an optional sign parse.
            axisDofs[21].Proc = procAxis4aDof4Combo.Text == "-" ? 0 : Convert.ToInt32(procAxis4aDof4Combo.Text);
            axisDofs[22].Dir = dirAxis4aDof5Panel.BackColor == checkColor;
            axisDofs[22].Force = forceAxis4aDof5Combo.Text == "-" ? "" : forceAxis4aDof5Combo.Text;
            axisDofs[22].Proc = procAxis4aDof5Combo.Text == "-" ? 0 : Convert.ToInt32(procAxis4aDof5Combo.Text);
            axisDofs[23].Dir = dirAxis4aDof6Panel.BackColor == checkColor;
            axisDofs[23].Force = forceAxis4aDof6Combo.Text == "-" ? "" : forceAxis4aDof6Combo.Text;
            // Index 23 ends form axis 4, the midpoint: once this line completes, 24 of the 48 rows
            // hold new Dir, Force and Proc.
            axisDofs[23].Proc = procAxis4aDof6Combo.Text == "-" ? 0 : Convert.ToInt32(procAxis4aDof6Combo.Text);


            // Form axis 5 fills indices 24 to 29.
            axisDofs[24].Dir = dirAxis5aDof1Panel.BackColor == checkColor;
            // Index 24 = (5 - 1) * 6 + 0 begins form axis 5, the first row of the second half of
            // the 48 slots.
            axisDofs[24].Force = forceAxis5aDof1Combo.Text == "-" ? "" : forceAxis5aDof1Combo.Text;
            axisDofs[24].Proc = procAxis5aDof1Combo.Text == "-" ? 0 : Convert.ToInt32(procAxis5aDof1Combo.Text);
            axisDofs[25].Dir = dirAxis5aDof2Panel.BackColor == checkColor;
            axisDofs[25].Force = forceAxis5aDof2Combo.Text == "-" ? "" : forceAxis5aDof2Combo.Text;
            // In the preset path these rows were just created by saveAxisPreset, so these
            // assignments give them their only grid values. A throw here propagates out before
            // that method creates its directory or writes its file.
            axisDofs[25].Proc = procAxis5aDof2Combo.Text == "-" ? 0 : Convert.ToInt32(procAxis5aDof2Combo.Text);
            axisDofs[26].Dir = dirAxis5aDof3Panel.BackColor == checkColor;
            axisDofs[26].Force = forceAxis5aDof3Combo.Text == "-" ? "" : forceAxis5aDof3Combo.Text;
            axisDofs[26].Proc = procAxis5aDof3Combo.Text == "-" ? 0 : Convert.ToInt32(procAxis5aDof3Combo.Text);
            axisDofs[27].Dir = dirAxis5aDof4Panel.BackColor == checkColor;
            axisDofs[27].Force = forceAxis5aDof4Combo.Text == "-" ? "" : forceAxis5aDof4Combo.Text;
            // Values are stored as plain ints with no scaling, so "25" means 25 in Proc, not 0.25.
            axisDofs[27].Proc = procAxis5aDof4Combo.Text == "-" ? 0 : Convert.ToInt32(procAxis5aDof4Combo.Text);
            axisDofs[28].Dir = dirAxis5aDof5Panel.BackColor == checkColor;
            axisDofs[28].Force = forceAxis5aDof5Combo.Text == "-" ? "" : forceAxis5aDof5Combo.Text;
            axisDofs[28].Proc = procAxis5aDof5Combo.Text == "-" ? 0 : Convert.ToInt32(procAxis5aDof5Combo.Text);
            axisDofs[29].Dir = dirAxis5aDof6Panel.BackColor == checkColor;
            axisDofs[29].Force = forceAxis5aDof6Combo.Text == "-" ? "" : forceAxis5aDof6Combo.Text;
            // Index 29 ends form axis 5, and 30 rows are now written.
            axisDofs[29].Proc = procAxis5aDof6Combo.Text == "-" ? 0 : Convert.ToInt32(procAxis5aDof6Combo.Text);


            // Form axis 6 fills indices 30 to 35.
            axisDofs[30].Dir = dirAxis6aDof1Panel.BackColor == checkColor;
            // Index 30 = (6 - 1) * 6 + 0 starts form axis 6; the source controls differ from those
            // of axis 5 only in the number within their names.
            axisDofs[30].Force = forceAxis6aDof1Combo.Text == "-" ? "" : forceAxis6aDof1Combo.Text;
            axisDofs[30].Proc = procAxis6aDof1Combo.Text == "-" ? 0 : Convert.ToInt32(procAxis6aDof1Combo.Text);
            axisDofs[31].Dir = dirAxis6aDof2Panel.BackColor == checkColor;
            // Index 31's Force takes whatever the combo shows, even text that is not among its
            // list items, because Text is read directly.
            axisDofs[31].Force = forceAxis6aDof2Combo.Text == "-" ? "" : forceAxis6aDof2Combo.Text;
            axisDofs[31].Proc = procAxis6aDof2Combo.Text == "-" ? 0 : Convert.ToInt32(procAxis6aDof2Combo.Text);
            axisDofs[32].Dir = dirAxis6aDof3Panel.BackColor == checkColor;
            axisDofs[32].Force = forceAxis6aDof3Combo.Text == "-" ? "" : forceAxis6aDof3Combo.Text;
            axisDofs[32].Proc = procAxis6aDof3Combo.Text == "-" ? 0 : Convert.ToInt32(procAxis6aDof3Combo.Text);
            axisDofs[33].Dir = dirAxis6aDof4Panel.BackColor == checkColor;
            axisDofs[33].Force = forceAxis6aDof4Combo.Text == "-" ? "" : forceAxis6aDof4Combo.Text;
            // Index 33: "12" stores 12, "-" stores 0, and "twelve" throws FormatException, leaving
            // indices 34 to 47 without new values.
            axisDofs[33].Proc = procAxis6aDof4Combo.Text == "-" ? 0 : Convert.ToInt32(procAxis6aDof4Combo.Text);
            axisDofs[34].Dir = dirAxis6aDof5Panel.BackColor == checkColor;
            axisDofs[34].Force = forceAxis6aDof5Combo.Text == "-" ? "" : forceAxis6aDof5Combo.Text;
            axisDofs[34].Proc = procAxis6aDof5Combo.Text == "-" ? 0 : Convert.ToInt32(procAxis6aDof5Combo.Text);
            axisDofs[35].Dir = dirAxis6aDof6Panel.BackColor == checkColor;
            axisDofs[35].Force = forceAxis6aDof6Combo.Text == "-" ? "" : forceAxis6aDof6Combo.Text;
            // Index 35 ends form axis 6, leaving 12 rows for form axes 7 and 8.
            axisDofs[35].Proc = procAxis6aDof6Combo.Text == "-" ? 0 : Convert.ToInt32(procAxis6aDof6Combo.Text);


            // Form axis 7 fills indices 36 to 41.
            axisDofs[36].Dir = dirAxis7aDof1Panel.BackColor == checkColor;
            // Index 36 = (7 - 1) * 6 + 0 begins form axis 7.
            axisDofs[36].Force = forceAxis7aDof1Combo.Text == "-" ? "" : forceAxis7aDof1Combo.Text;
            axisDofs[36].Proc = procAxis7aDof1Combo.Text == "-" ? 0 : Convert.ToInt32(procAxis7aDof1Combo.Text);
            axisDofs[37].Dir = dirAxis7aDof2Panel.BackColor == checkColor;
            axisDofs[37].Force = forceAxis7aDof2Combo.Text == "-" ? "" : forceAxis7aDof2Combo.Text;
            // Each percentage is stored on its own. Nothing checks that the six percentages of one
            // form axis add up to any total.
            axisDofs[37].Proc = procAxis7aDof2Combo.Text == "-" ? 0 : Convert.ToInt32(procAxis7aDof2Combo.Text);
            axisDofs[38].Dir = dirAxis7aDof3Panel.BackColor == checkColor;
            axisDofs[38].Force = forceAxis7aDof3Combo.Text == "-" ? "" : forceAxis7aDof3Combo.Text;
            axisDofs[38].Proc = procAxis7aDof3Combo.Text == "-" ? 0 : Convert.ToInt32(procAxis7aDof3Combo.Text);
            axisDofs[39].Dir = dirAxis7aDof4Panel.BackColor == checkColor;
            axisDofs[39].Force = forceAxis7aDof4Combo.Text == "-" ? "" : forceAxis7aDof4Combo.Text;
            axisDofs[39].Proc = procAxis7aDof4Combo.Text == "-" ? 0 : Convert.ToInt32(procAxis7aDof4Combo.Text);
            axisDofs[40].Dir = dirAxis7aDof5Panel.BackColor == checkColor;
            axisDofs[40].Force = forceAxis7aDof5Combo.Text == "-" ? "" : forceAxis7aDof5Combo.Text;
            axisDofs[40].Proc = procAxis7aDof5Combo.Text == "-" ? 0 : Convert.ToInt32(procAxis7aDof5Combo.Text);
            axisDofs[41].Dir = dirAxis7aDof6Panel.BackColor == checkColor;
            axisDofs[41].Force = forceAxis7aDof6Combo.Text == "-" ? "" : forceAxis7aDof6Combo.Text;
            // Index 41 ends form axis 7.
            axisDofs[41].Proc = procAxis7aDof6Combo.Text == "-" ? 0 : Convert.ToInt32(procAxis7aDof6Combo.Text);


            // Form axis 8 fills indices 42 to 47, the last slots the array must have.
            axisDofs[42].Dir = dirAxis8aDof1Panel.BackColor == checkColor;
            // Index 42 = (8 - 1) * 6 + 0 begins the last form axis; 42 rows are complete before
            // this line.
            axisDofs[42].Force = forceAxis8aDof1Combo.Text == "-" ? "" : forceAxis8aDof1Combo.Text;
            axisDofs[42].Proc = procAxis8aDof1Combo.Text == "-" ? 0 : Convert.ToInt32(procAxis8aDof1Combo.Text);
            axisDofs[43].Dir = dirAxis8aDof2Panel.BackColor == checkColor;
            axisDofs[43].Force = forceAxis8aDof2Combo.Text == "-" ? "" : forceAxis8aDof2Combo.Text;
            axisDofs[43].Proc = procAxis8aDof2Combo.Text == "-" ? 0 : Convert.ToInt32(procAxis8aDof2Combo.Text);
            axisDofs[44].Dir = dirAxis8aDof3Panel.BackColor == checkColor;
            axisDofs[44].Force = forceAxis8aDof3Combo.Text == "-" ? "" : forceAxis8aDof3Combo.Text;
            axisDofs[44].Proc = procAxis8aDof3Combo.Text == "-" ? 0 : Convert.ToInt32(procAxis8aDof3Combo.Text);
            axisDofs[45].Dir = dirAxis8aDof4Panel.BackColor == checkColor;
            axisDofs[45].Force = forceAxis8aDof4Combo.Text == "-" ? "" : forceAxis8aDof4Combo.Text;
            // Index 45 is input 4 of form axis 8: (8 - 1) * 6 + 3 = 45.
            axisDofs[45].Proc = procAxis8aDof4Combo.Text == "-" ? 0 : Convert.ToInt32(procAxis8aDof4Combo.Text);
            axisDofs[46].Dir = dirAxis8aDof5Panel.BackColor == checkColor;
            axisDofs[46].Force = forceAxis8aDof5Combo.Text == "-" ? "" : forceAxis8aDof5Combo.Text;
            // A failure at index 46 leaves only index 47 untouched in this first pass, and no row
            // has new filter values yet.
            axisDofs[46].Proc = procAxis8aDof5Combo.Text == "-" ? 0 : Convert.ToInt32(procAxis8aDof5Combo.Text);
            axisDofs[47].Dir = dirAxis8aDof6Panel.BackColor == checkColor;
            axisDofs[47].Force = forceAxis8aDof6Combo.Text == "-" ? "" : forceAxis8aDof6Combo.Text;
            // After this line all 48 rows have Dir, Force and Proc from the grid. The filter
            // fields of every row are still untouched and are written only by the caption blocks
            // below, so a filter parse error cannot undo this first pass.
            axisDofs[47].Proc = procAxis8aDof6Combo.Text == "-" ? 0 : Convert.ToInt32(procAxis8aDof6Combo.Text);

            // These eight strings carry the filter values from each filter button's caption to the
            // integer fields. "0" is the default that applies when a caption has too few words.
            var smoothing = "0";
            // The eight values stay as text until their Convert step. A non-numeric word is copied
            // without complaint and only fails when its own row's conversions run.
            var nonlinear = "0";
            var deathzone = "0";
            var antiroll = "0";
            var deathtozero = "0";
            var smoothingsim = "0";
            var deathtozerotime = "0";
            var deathtozerointerval = "0";

            // Before each filter button is read, the eight strings go back to "0". Without this
            // reset, an input whose caption is too short would take the previous input's values
            // instead of zeros.
            smoothingsim = "0";
            smoothing = "0";
            nonlinear = "0";
            deathzone = "0";
            antiroll = "0";
            deathtozero = "0";
            deathtozerotime = "0";
            deathtozerointerval = "0";

            {
                // The caption is split on single spaces, with no trimming. A double space
                // therefore produces an empty word, which moves every later field one place and
                // makes Convert.ToInt32 throw on the empty word.
                var split = fltAxis1aDof1Button.Text.Split(' ');
                // Captions of fewer than ten words leave all eight values at zero. Words 0 and 1
                // are never read as numbers.
                if (split.Length >= 10) {
                    // Fields are read by position, from words 2 to 9. SmoothingSim is word 7,
                    // after DeathToZero, even though it is declared first above. For example, "x y
                    // 5 0 3 0 1 2 100 50" gives Smoothing 5, Nonlinear 0, Deathzone 3, Antiroll 0,
                    // DeathToZero 1, SmoothingSim 2, DeathToZeroTime 100 and DeathToZeroInterval
                    // 50.
                    smoothing = split[2];
                    // A caption of exactly ten words fills all eight values, and a longer one
                    // ignores words from index 10 on; for example, "x y 1 2 3 4 5 6 7 8 z" stores
                    // 1 to 8 and drops "z". A trailing space adds an empty word after the last
                    // one, which is ignored the same way.
                    nonlinear = split[3];
                    deathzone = split[4];
                    antiroll = split[5];
                    deathtozero = split[6];
                    smoothingsim = split[7];
                    deathtozerotime = split[8];
                    deathtozerointerval = split[9];
                }
            }
            // Each word must be integer text. Something like "1.5" or "on" throws FormatException,
            // and the inputs after this one keep their old filter values.
            axisDofs[0].Smoothing = Convert.ToInt32(smoothing);
            // For one row, all eight values come either from the caption or from the "0" defaults,
            // never a mix, because the length test admits words 2 to 9 together or none of them.
            axisDofs[0].Nonlinear = Convert.ToInt32(nonlinear);
            axisDofs[0].Deathzone = Convert.ToInt32(deathzone);
            axisDofs[0].Antiroll = Convert.ToInt32(antiroll);
            // DeathToZero is stored as any integer its word holds. "1" and "7" both pass
            // unchanged, and nothing limits it to 0 or 1.
            axisDofs[0].DeathToZero = Convert.ToInt32(deathtozero);
            axisDofs[0].SmoothingSim = Convert.ToInt32(smoothingsim);
            // If this conversion throws, index 0 already holds its new Smoothing through
            // SmoothingSim but keeps its old DeathToZeroTime and DeathToZeroInterval, and rows 1
            // to 47 get no new filter values.
            axisDofs[0].DeathToZeroTime = Convert.ToInt32(deathtozerotime);
            axisDofs[0].DeathToZeroInterval = Convert.ToInt32(deathtozerointerval);

            // Reset to zeros, so input 2 of form axis 1 does not inherit input 1's filter values.
            smoothingsim = "0";
            // The resets matter only for the zero path; when a caption passes the length test, all
            // eight strings are overwritten anyway.
            smoothing = "0";
            nonlinear = "0";
            deathzone = "0";
            antiroll = "0";
            deathtozero = "0";
            deathtozerotime = "0";
            deathtozerointerval = "0";

            {
                // Same caption layout as above. Words 2 to 9 go to index 1.
                var split = fltAxis1aDof2Button.Text.Split(' ');
                // Only the word count is tested, not the words themselves. "a b c d e f g h i j"
                // passes with ten words and then fails at the first conversion below, with
                // FormatException on "c".
                if (split.Length >= 10) {
                    smoothing = split[2];
                    nonlinear = split[3];
                    deathzone = split[4];
                    antiroll = split[5];
                    deathtozero = split[6];
                    smoothingsim = split[7];
                    deathtozerotime = split[8];
                    deathtozerointerval = split[9];
                }
            }
            // fltAxis1aDof2Button fills axisDofs[1], following the (A - 1) * 6 + (D - 1) layout.
            axisDofs[1].Smoothing = Convert.ToInt32(smoothing);
            // A short caption writes 0 into all eight filter fields of index 1, replacing whatever
            // values that row held before. The row is never left with its old filter settings.
            axisDofs[1].Nonlinear = Convert.ToInt32(nonlinear);
            axisDofs[1].Deathzone = Convert.ToInt32(deathzone);
            axisDofs[1].Antiroll = Convert.ToInt32(antiroll);
            axisDofs[1].DeathToZero = Convert.ToInt32(deathtozero);
            axisDofs[1].SmoothingSim = Convert.ToInt32(smoothingsim);
            axisDofs[1].DeathToZeroTime = Convert.ToInt32(deathtozerotime);
            axisDofs[1].DeathToZeroInterval = Convert.ToInt32(deathtozerointerval);

            // Reset before input 3 of form axis 1.
            smoothingsim = "0";
            smoothing = "0";
            nonlinear = "0";
            deathzone = "0";
            antiroll = "0";
            deathtozero = "0";
            deathtozerotime = "0";
            deathtozerointerval = "0";

            {
                // Declared inside its own brace block, split is scoped to this block only, which
                // lets all 48 blocks use the same name within one method.
                var split = fltAxis1aDof3Button.Text.Split(' ');
                if (split.Length >= 10) {
                    // A leading space in the caption adds an empty word at index 0 and shifts the
                    // rest right by one, so the word meant for index 1 is read as Smoothing.
                    // Unless that word is integer text, the conversion below throws.
                    smoothing = split[2];
                    nonlinear = split[3];
                    deathzone = split[4];
                    antiroll = split[5];
                    deathtozero = split[6];
                    smoothingsim = split[7];
                    deathtozerotime = split[8];
                    deathtozerointerval = split[9];
                }
            }
            // fltAxis1aDof3Button fills axisDofs[2].
            axisDofs[2].Smoothing = Convert.ToInt32(smoothing);
            axisDofs[2].Nonlinear = Convert.ToInt32(nonlinear);
            axisDofs[2].Deathzone = Convert.ToInt32(deathzone);
            // Example caption "F 2 4 0 6 1 0 3 200 10": index 2 gets Smoothing 4, Nonlinear 0,
            // Deathzone 6, Antiroll 1, DeathToZero 0, SmoothingSim 3, DeathToZeroTime 200 and
            // DeathToZeroInterval 10, and the "2" in word 1 is skipped.
            axisDofs[2].Antiroll = Convert.ToInt32(antiroll);
            axisDofs[2].DeathToZero = Convert.ToInt32(deathtozero);
            axisDofs[2].SmoothingSim = Convert.ToInt32(smoothingsim);
            axisDofs[2].DeathToZeroTime = Convert.ToInt32(deathtozerotime);
            axisDofs[2].DeathToZeroInterval = Convert.ToInt32(deathtozerointerval);

            // Reset before input 4 of form axis 1.
            smoothingsim = "0";
            smoothing = "0";
            nonlinear = "0";
            deathzone = "0";
            antiroll = "0";
            deathtozero = "0";
            deathtozerotime = "0";
            deathtozerointerval = "0";

            {
                // Split(' ') breaks only on the plain space character. A tab or non-breaking space
                // stays inside a word, so a word holding two numbers joined by a tab makes its
                // conversion throw.
                var split = fltAxis1aDof4Button.Text.Split(' ');
                if (split.Length >= 10) {
                    smoothing = split[2];
                    nonlinear = split[3];
                    deathzone = split[4];
                    antiroll = split[5];
                    deathtozero = split[6];
                    smoothingsim = split[7];
                    deathtozerotime = split[8];
                    deathtozerointerval = split[9];
                }
            }
            // fltAxis1aDof4Button fills axisDofs[3].
            axisDofs[3].Smoothing = Convert.ToInt32(smoothing);
            // Unlike the percentage combos, these words have no "-" placeholder, so a "-" in any
            // of words 2 to 9 throws FormatException.
            axisDofs[3].Nonlinear = Convert.ToInt32(nonlinear);
            axisDofs[3].Deathzone = Convert.ToInt32(deathzone);
            axisDofs[3].Antiroll = Convert.ToInt32(antiroll);
            axisDofs[3].DeathToZero = Convert.ToInt32(deathtozero);
            axisDofs[3].SmoothingSim = Convert.ToInt32(smoothingsim);
            axisDofs[3].DeathToZeroTime = Convert.ToInt32(deathtozerotime);
            axisDofs[3].DeathToZeroInterval = Convert.ToInt32(deathtozerointerval);

            // Reset before input 5 of form axis 1.
            smoothingsim = "0";
            smoothing = "0";
            nonlinear = "0";
            deathzone = "0";
            antiroll = "0";
            deathtozero = "0";
            deathtozerotime = "0";
            deathtozerointerval = "0";

            {
                var split = fltAxis1aDof5Button.Text.Split(' ');
                // With nine words, for example "a 1 2 3 4 5 6 7 8", the test fails and all eight
                // values stay "0", even though eight numbers are present, because only words from
                // index 2 on are read.
                if (split.Length >= 10) {
                    smoothing = split[2];
                    nonlinear = split[3];
                    deathzone = split[4];
                    antiroll = split[5];
                    deathtozero = split[6];
                    smoothingsim = split[7];
                    deathtozerotime = split[8];
                    deathtozerointerval = split[9];
                }
            }
            // fltAxis1aDof5Button fills axisDofs[4].
            axisDofs[4].Smoothing = Convert.ToInt32(smoothing);
            axisDofs[4].Nonlinear = Convert.ToInt32(nonlinear);
            axisDofs[4].Deathzone = Convert.ToInt32(deathzone);
            // Antiroll at index 4 takes word 5 of this button's caption; "-2" is accepted and
            // stored as -2.
            axisDofs[4].Antiroll = Convert.ToInt32(antiroll);
            axisDofs[4].DeathToZero = Convert.ToInt32(deathtozero);
            axisDofs[4].SmoothingSim = Convert.ToInt32(smoothingsim);
            axisDofs[4].DeathToZeroTime = Convert.ToInt32(deathtozerotime);
            axisDofs[4].DeathToZeroInterval = Convert.ToInt32(deathtozerointerval);

            // Reset before input 6 of form axis 1.
            smoothingsim = "0";
            smoothing = "0";
            nonlinear = "0";
            deathzone = "0";
            antiroll = "0";
            deathtozero = "0";
            deathtozerotime = "0";
            deathtozerointerval = "0";

            {
                // An empty caption splits into one empty word, so its length is 1 and index 5 gets
                // all zeros.
                var split = fltAxis1aDof6Button.Text.Split(' ');
                if (split.Length >= 10) {
                    smoothing = split[2];
                    nonlinear = split[3];
                    deathzone = split[4];
                    antiroll = split[5];
                    deathtozero = split[6];
                    smoothingsim = split[7];
                    deathtozerotime = split[8];
                    deathtozerointerval = split[9];
                }
            }
            // fltAxis1aDof6Button fills axisDofs[5], the last slot of form axis 1.
            axisDofs[5].Smoothing = Convert.ToInt32(smoothing);
            axisDofs[5].Nonlinear = Convert.ToInt32(nonlinear);
            axisDofs[5].Deathzone = Convert.ToInt32(deathzone);
            axisDofs[5].Antiroll = Convert.ToInt32(antiroll);
            axisDofs[5].DeathToZero = Convert.ToInt32(deathtozero);
            axisDofs[5].SmoothingSim = Convert.ToInt32(smoothingsim);
            axisDofs[5].DeathToZeroTime = Convert.ToInt32(deathtozerotime);
            // Once index 5 is written, form axis 1 has both passes complete, and rows 6 to 47
            // still await their filter values.
            axisDofs[5].DeathToZeroInterval = Convert.ToInt32(deathtozerointerval);

            // Reset before the first filter button of form axis 2.
            smoothingsim = "0";
            smoothing = "0";
            nonlinear = "0";
            deathzone = "0";
            antiroll = "0";
            deathtozero = "0";
            deathtozerotime = "0";
            deathtozerointerval = "0";

            {
                var split = fltAxis2aDof1Button.Text.Split(' ');
                if (split.Length >= 10) {
                    smoothing = split[2];
                    nonlinear = split[3];
                    deathzone = split[4];
                    antiroll = split[5];
                    deathtozero = split[6];
                    smoothingsim = split[7];
                    deathtozerotime = split[8];
                    deathtozerointerval = split[9];
                }
            }
            // fltAxis2aDof1Button fills axisDofs[6], which is (2 - 1) * 6 + 0.
            axisDofs[6].Smoothing = Convert.ToInt32(smoothing);
            // Worked example for index 6: caption "s t 10 20 30 40 1 50 500 100" gives Smoothing
            // 10, Nonlinear 20, Deathzone 30, Antiroll 40, DeathToZero 1, SmoothingSim 50,
            // DeathToZeroTime 500 and DeathToZeroInterval 100.
            axisDofs[6].Nonlinear = Convert.ToInt32(nonlinear);
            axisDofs[6].Deathzone = Convert.ToInt32(deathzone);
            axisDofs[6].Antiroll = Convert.ToInt32(antiroll);
            axisDofs[6].DeathToZero = Convert.ToInt32(deathtozero);
            axisDofs[6].SmoothingSim = Convert.ToInt32(smoothingsim);
            axisDofs[6].DeathToZeroTime = Convert.ToInt32(deathtozerotime);
            axisDofs[6].DeathToZeroInterval = Convert.ToInt32(deathtozerointerval);

            // Reset before input 2 of form axis 2.
            smoothingsim = "0";
            smoothing = "0";
            nonlinear = "0";
            deathzone = "0";
            antiroll = "0";
            deathtozero = "0";
            deathtozerotime = "0";
            deathtozerointerval = "0";

            {
                var split = fltAxis2aDof2Button.Text.Split(' ');
                if (split.Length >= 10) {
                    smoothing = split[2];
                    nonlinear = split[3];
                    deathzone = split[4];
                    antiroll = split[5];
                    deathtozero = split[6];
                    smoothingsim = split[7];
                    deathtozerotime = split[8];
                    deathtozerointerval = split[9];
                }
            }
            // fltAxis2aDof2Button fills axisDofs[7].
            axisDofs[7].Smoothing = Convert.ToInt32(smoothing);
            // The eight conversions for index 7 run in field order. An error in Deathzone leaves
            // new Smoothing and Nonlinear on this row, and old values from Deathzone onward.
            axisDofs[7].Nonlinear = Convert.ToInt32(nonlinear);
            axisDofs[7].Deathzone = Convert.ToInt32(deathzone);
            axisDofs[7].Antiroll = Convert.ToInt32(antiroll);
            axisDofs[7].DeathToZero = Convert.ToInt32(deathtozero);
            axisDofs[7].SmoothingSim = Convert.ToInt32(smoothingsim);
            axisDofs[7].DeathToZeroTime = Convert.ToInt32(deathtozerotime);
            axisDofs[7].DeathToZeroInterval = Convert.ToInt32(deathtozerointerval);

            // Reset before input 3 of form axis 2.
            smoothingsim = "0";
            smoothing = "0";
            nonlinear = "0";
            deathzone = "0";
            antiroll = "0";
            deathtozero = "0";
            deathtozerotime = "0";
            deathtozerointerval = "0";

            {
                var split = fltAxis2aDof3Button.Text.Split(' ');
                if (split.Length >= 10) {
                    smoothing = split[2];
                    nonlinear = split[3];
                    deathzone = split[4];
                    antiroll = split[5];
                    deathtozero = split[6];
                    smoothingsim = split[7];
                    deathtozerotime = split[8];
                    deathtozerointerval = split[9];
                }
            }
            // fltAxis2aDof3Button fills axisDofs[8].
            axisDofs[8].Smoothing = Convert.ToInt32(smoothing);
            // A caption word above Int32.MaxValue, such as "2147483648", raises OverflowException
            // at this row, after index 7 already has its full set of filter values.
            axisDofs[8].Nonlinear = Convert.ToInt32(nonlinear);
            axisDofs[8].Deathzone = Convert.ToInt32(deathzone);
            axisDofs[8].Antiroll = Convert.ToInt32(antiroll);
            axisDofs[8].DeathToZero = Convert.ToInt32(deathtozero);
            axisDofs[8].SmoothingSim = Convert.ToInt32(smoothingsim);
            axisDofs[8].DeathToZeroTime = Convert.ToInt32(deathtozerotime);
            axisDofs[8].DeathToZeroInterval = Convert.ToInt32(deathtozerointerval);

            // Reset before input 4 of form axis 2.
            smoothingsim = "0";
            smoothing = "0";
            nonlinear = "0";
            deathzone = "0";
            antiroll = "0";
            deathtozero = "0";
            deathtozerotime = "0";
            deathtozerointerval = "0";

            {
                var split = fltAxis2aDof4Button.Text.Split(' ');
                if (split.Length >= 10) {
                    smoothing = split[2];
                    nonlinear = split[3];
                    deathzone = split[4];
                    antiroll = split[5];
                    deathtozero = split[6];
                    smoothingsim = split[7];
                    deathtozerotime = split[8];
                    deathtozerointerval = split[9];
                }
            }
            // fltAxis2aDof4Button fills axisDofs[9].
            axisDofs[9].Smoothing = Convert.ToInt32(smoothing);
            // Leading zeros in a word parse normally, so "0050" stores 50 in Smoothing at index 9.
            axisDofs[9].Nonlinear = Convert.ToInt32(nonlinear);
            axisDofs[9].Deathzone = Convert.ToInt32(deathzone);
            axisDofs[9].Antiroll = Convert.ToInt32(antiroll);
            axisDofs[9].DeathToZero = Convert.ToInt32(deathtozero);
            axisDofs[9].SmoothingSim = Convert.ToInt32(smoothingsim);
            axisDofs[9].DeathToZeroTime = Convert.ToInt32(deathtozerotime);
            axisDofs[9].DeathToZeroInterval = Convert.ToInt32(deathtozerointerval);

            // Reset before input 5 of form axis 2.
            smoothingsim = "0";
            smoothing = "0";
            nonlinear = "0";
            deathzone = "0";
            antiroll = "0";
            deathtozero = "0";
            deathtozerotime = "0";
            deathtozerointerval = "0";

            {
                var split = fltAxis2aDof5Button.Text.Split(' ');
                if (split.Length >= 10) {
                    smoothing = split[2];
                    nonlinear = split[3];
                    deathzone = split[4];
                    antiroll = split[5];
                    deathtozero = split[6];
                    smoothingsim = split[7];
                    deathtozerotime = split[8];
                    deathtozerointerval = split[9];
                }
            }
            // fltAxis2aDof5Button fills axisDofs[10].
            axisDofs[10].Smoothing = Convert.ToInt32(smoothing);
            // The rows of form axis 2 are filled in input order 1 to 6, matching indices 6 to 11.
            // A failure at index 10 therefore leaves indices 6 to 9 with their new filter values.
            axisDofs[10].Nonlinear = Convert.ToInt32(nonlinear);
            axisDofs[10].Deathzone = Convert.ToInt32(deathzone);
            axisDofs[10].Antiroll = Convert.ToInt32(antiroll);
            axisDofs[10].DeathToZero = Convert.ToInt32(deathtozero);
            axisDofs[10].SmoothingSim = Convert.ToInt32(smoothingsim);
            axisDofs[10].DeathToZeroTime = Convert.ToInt32(deathtozerotime);
            axisDofs[10].DeathToZeroInterval = Convert.ToInt32(deathtozerointerval);

            // Reset before input 6 of form axis 2.
            smoothingsim = "0";
            smoothing = "0";
            nonlinear = "0";
            deathzone = "0";
            antiroll = "0";
            deathtozero = "0";
            deathtozerotime = "0";
            deathtozerointerval = "0";

            {
                var split = fltAxis2aDof6Button.Text.Split(' ');
                if (split.Length >= 10) {
                    smoothing = split[2];
                    nonlinear = split[3];
                    deathzone = split[4];
                    antiroll = split[5];
                    deathtozero = split[6];
                    smoothingsim = split[7];
                    deathtozerotime = split[8];
                    deathtozerointerval = split[9];
                }
            }
            // fltAxis2aDof6Button fills axisDofs[11].
            axisDofs[11].Smoothing = Convert.ToInt32(smoothing);
            axisDofs[11].Nonlinear = Convert.ToInt32(nonlinear);
            axisDofs[11].Deathzone = Convert.ToInt32(deathzone);
            axisDofs[11].Antiroll = Convert.ToInt32(antiroll);
            axisDofs[11].DeathToZero = Convert.ToInt32(deathtozero);
            axisDofs[11].SmoothingSim = Convert.ToInt32(smoothingsim);
            axisDofs[11].DeathToZeroTime = Convert.ToInt32(deathtozerotime);
            // With index 11 written, form axis 2's filter values are complete, and 12 of the 48
            // rows now have both passes.
            axisDofs[11].DeathToZeroInterval = Convert.ToInt32(deathtozerointerval);

            // Reset before the first filter button of form axis 3.
            smoothingsim = "0";
            smoothing = "0";
            nonlinear = "0";
            deathzone = "0";
            antiroll = "0";
            deathtozero = "0";
            deathtozerotime = "0";
            deathtozerointerval = "0";

            {
                var split = fltAxis3aDof1Button.Text.Split(' ');
                if (split.Length >= 10) {
                    smoothing = split[2];
                    nonlinear = split[3];
                    deathzone = split[4];
                    antiroll = split[5];
                    deathtozero = split[6];
                    smoothingsim = split[7];
                    deathtozerotime = split[8];
                    deathtozerointerval = split[9];
                }
            }
            // fltAxis3aDof1Button fills axisDofs[12], which is (3 - 1) * 6 + 0.
            axisDofs[12].Smoothing = Convert.ToInt32(smoothing);
            // Example for index 12: caption "p q 0 0 0 0 0 0 0 0" stores 0 in all eight fields,
            // the same result as a caption too short to pass the length test.
            axisDofs[12].Nonlinear = Convert.ToInt32(nonlinear);
            axisDofs[12].Deathzone = Convert.ToInt32(deathzone);
            axisDofs[12].Antiroll = Convert.ToInt32(antiroll);
            axisDofs[12].DeathToZero = Convert.ToInt32(deathtozero);
            axisDofs[12].SmoothingSim = Convert.ToInt32(smoothingsim);
            axisDofs[12].DeathToZeroTime = Convert.ToInt32(deathtozerotime);
            axisDofs[12].DeathToZeroInterval = Convert.ToInt32(deathtozerointerval);

            // Reset before input 2 of form axis 3.
            smoothingsim = "0";
            smoothing = "0";
            nonlinear = "0";
            deathzone = "0";
            antiroll = "0";
            deathtozero = "0";
            deathtozerotime = "0";
            deathtozerointerval = "0";

            {
                // For index 13, a caption whose Text is a single word splits into one element and
                // gives zeros for all eight fields.
                var split = fltAxis3aDof2Button.Text.Split(' ');
                if (split.Length >= 10) {
                    smoothing = split[2];
                    nonlinear = split[3];
                    deathzone = split[4];
                    antiroll = split[5];
                    deathtozero = split[6];
                    smoothingsim = split[7];
                    deathtozerotime = split[8];
                    deathtozerointerval = split[9];
                }
            }
            // fltAxis3aDof2Button fills axisDofs[13].
            axisDofs[13].Smoothing = Convert.ToInt32(smoothing);
            axisDofs[13].Nonlinear = Convert.ToInt32(nonlinear);
            axisDofs[13].Deathzone = Convert.ToInt32(deathzone);
            axisDofs[13].Antiroll = Convert.ToInt32(antiroll);
            axisDofs[13].DeathToZero = Convert.ToInt32(deathtozero);
            axisDofs[13].SmoothingSim = Convert.ToInt32(smoothingsim);
            axisDofs[13].DeathToZeroTime = Convert.ToInt32(deathtozerotime);
            axisDofs[13].DeathToZeroInterval = Convert.ToInt32(deathtozerointerval);

            // Reset before input 3 of form axis 3.
            smoothingsim = "0";
            smoothing = "0";
            nonlinear = "0";
            deathzone = "0";
            antiroll = "0";
            deathtozero = "0";
            deathtozerotime = "0";
            deathtozerointerval = "0";

            {
                var split = fltAxis3aDof3Button.Text.Split(' ');
                if (split.Length >= 10) {
                    smoothing = split[2];
                    nonlinear = split[3];
                    deathzone = split[4];
                    antiroll = split[5];
                    deathtozero = split[6];
                    smoothingsim = split[7];
                    deathtozerotime = split[8];
                    deathtozerointerval = split[9];
                }
            }
            // fltAxis3aDof3Button fills axisDofs[14].
            axisDofs[14].Smoothing = Convert.ToInt32(smoothing);
            // Example: "a b 3 1 0 0 0 2 0 0" at index 14 stores Smoothing 3, Nonlinear 1 and
            // SmoothingSim 2, with zeros in the other five fields.
            axisDofs[14].Nonlinear = Convert.ToInt32(nonlinear);
            axisDofs[14].Deathzone = Convert.ToInt32(deathzone);
            axisDofs[14].Antiroll = Convert.ToInt32(antiroll);
            axisDofs[14].DeathToZero = Convert.ToInt32(deathtozero);
            axisDofs[14].SmoothingSim = Convert.ToInt32(smoothingsim);
            axisDofs[14].DeathToZeroTime = Convert.ToInt32(deathtozerotime);
            axisDofs[14].DeathToZeroInterval = Convert.ToInt32(deathtozerointerval);

            // Reset before input 4 of form axis 3.
            smoothingsim = "0";
            smoothing = "0";
            nonlinear = "0";
            deathzone = "0";
            antiroll = "0";
            deathtozero = "0";
            deathtozerotime = "0";
            deathtozerointerval = "0";

            {
                var split = fltAxis3aDof4Button.Text.Split(' ');
                if (split.Length >= 10) {
                    smoothing = split[2];
                    nonlinear = split[3];
                    deathzone = split[4];
                    antiroll = split[5];
                    deathtozero = split[6];
                    smoothingsim = split[7];
                    deathtozerotime = split[8];
                    deathtozerointerval = split[9];
                }
            }
            // fltAxis3aDof4Button fills axisDofs[15].
            axisDofs[15].Smoothing = Convert.ToInt32(smoothing);
            axisDofs[15].Nonlinear = Convert.ToInt32(nonlinear);
            axisDofs[15].Deathzone = Convert.ToInt32(deathzone);
            axisDofs[15].Antiroll = Convert.ToInt32(antiroll);
            axisDofs[15].DeathToZero = Convert.ToInt32(deathtozero);
            axisDofs[15].SmoothingSim = Convert.ToInt32(smoothingsim);
            axisDofs[15].DeathToZeroTime = Convert.ToInt32(deathtozerotime);
            axisDofs[15].DeathToZeroInterval = Convert.ToInt32(deathtozerointerval);

            // Reset before input 5 of form axis 3.
            smoothingsim = "0";
            smoothing = "0";
            nonlinear = "0";
            deathzone = "0";
            antiroll = "0";
            deathtozero = "0";
            deathtozerotime = "0";
            deathtozerointerval = "0";

            {
                var split = fltAxis3aDof5Button.Text.Split(' ');
                if (split.Length >= 10) {
                    smoothing = split[2];
                    nonlinear = split[3];
                    deathzone = split[4];
                    antiroll = split[5];
                    deathtozero = split[6];
                    smoothingsim = split[7];
                    deathtozerotime = split[8];
                    deathtozerointerval = split[9];
                }
            }
            // fltAxis3aDof5Button fills axisDofs[16].
            axisDofs[16].Smoothing = Convert.ToInt32(smoothing);
            // If every word parses, index 16 gets eight fresh values. Each conversion reads only
            // its own word, so the value in one field does not affect how another is read or
            // stored.
            axisDofs[16].Nonlinear = Convert.ToInt32(nonlinear);
            axisDofs[16].Deathzone = Convert.ToInt32(deathzone);
            axisDofs[16].Antiroll = Convert.ToInt32(antiroll);
            axisDofs[16].DeathToZero = Convert.ToInt32(deathtozero);
            axisDofs[16].SmoothingSim = Convert.ToInt32(smoothingsim);
            axisDofs[16].DeathToZeroTime = Convert.ToInt32(deathtozerotime);
            axisDofs[16].DeathToZeroInterval = Convert.ToInt32(deathtozerointerval);

            // Reset before input 6 of form axis 3.
            smoothingsim = "0";
            smoothing = "0";
            nonlinear = "0";
            deathzone = "0";
            antiroll = "0";
            deathtozero = "0";
            deathtozerotime = "0";
            deathtozerointerval = "0";

            {
                var split = fltAxis3aDof6Button.Text.Split(' ');
                if (split.Length >= 10) {
                    smoothing = split[2];
                    nonlinear = split[3];
                    deathzone = split[4];
                    antiroll = split[5];
                    deathtozero = split[6];
                    smoothingsim = split[7];
                    deathtozerotime = split[8];
                    deathtozerointerval = split[9];
                }
            }
            // fltAxis3aDof6Button fills axisDofs[17].
            axisDofs[17].Smoothing = Convert.ToInt32(smoothing);
            axisDofs[17].Nonlinear = Convert.ToInt32(nonlinear);
            axisDofs[17].Deathzone = Convert.ToInt32(deathzone);
            axisDofs[17].Antiroll = Convert.ToInt32(antiroll);
            axisDofs[17].DeathToZero = Convert.ToInt32(deathtozero);
            axisDofs[17].SmoothingSim = Convert.ToInt32(smoothingsim);
            axisDofs[17].DeathToZeroTime = Convert.ToInt32(deathtozerotime);
            // After index 17, form axes 1 to 3 have both passes done. An error from this point on
            // leaves only rows 18 to 47 with their older filter values.
            axisDofs[17].DeathToZeroInterval = Convert.ToInt32(deathtozerointerval);

            // Reset before the first filter button of form axis 4.
            smoothingsim = "0";
            smoothing = "0";
            nonlinear = "0";
            deathzone = "0";
            antiroll = "0";
            deathtozero = "0";
            deathtozerotime = "0";
            deathtozerointerval = "0";

            {
                var split = fltAxis4aDof1Button.Text.Split(' ');
                if (split.Length >= 10) {
                    smoothing = split[2];
                    nonlinear = split[3];
                    deathzone = split[4];
                    antiroll = split[5];
                    deathtozero = split[6];
                    smoothingsim = split[7];
                    deathtozerotime = split[8];
                    deathtozerointerval = split[9];
                }
            }
            // fltAxis4aDof1Button fills axisDofs[18], which is (4 - 1) * 6 + 0.
            axisDofs[18].Smoothing = Convert.ToInt32(smoothing);
            // Example: "x y 1 0 5 0 1 0 3000 250" gives Smoothing 1, Deathzone 5, DeathToZero 1,
            // DeathToZeroTime 3000 and DeathToZeroInterval 250, with zeros for Nonlinear, Antiroll
            // and SmoothingSim.
            axisDofs[18].Nonlinear = Convert.ToInt32(nonlinear);
            axisDofs[18].Deathzone = Convert.ToInt32(deathzone);
            axisDofs[18].Antiroll = Convert.ToInt32(antiroll);
            axisDofs[18].DeathToZero = Convert.ToInt32(deathtozero);
            axisDofs[18].SmoothingSim = Convert.ToInt32(smoothingsim);
            axisDofs[18].DeathToZeroTime = Convert.ToInt32(deathtozerotime);
            axisDofs[18].DeathToZeroInterval = Convert.ToInt32(deathtozerointerval);

            // Reset before input 2 of form axis 4.
            smoothingsim = "0";
            smoothing = "0";
            nonlinear = "0";
            deathzone = "0";
            antiroll = "0";
            deathtozero = "0";
            deathtozerotime = "0";
            deathtozerointerval = "0";

            {
                // The split array goes out of scope at the end of this brace block, so only the
                // eight strings carry its words on to the conversions below.
                var split = fltAxis4aDof2Button.Text.Split(' ');
                if (split.Length >= 10) {
                    smoothing = split[2];
                    nonlinear = split[3];
                    deathzone = split[4];
                    antiroll = split[5];
                    deathtozero = split[6];
                    smoothingsim = split[7];
                    deathtozerotime = split[8];
                    deathtozerointerval = split[9];
                }
            }
            // fltAxis4aDof2Button fills axisDofs[19].
            axisDofs[19].Smoothing = Convert.ToInt32(smoothing);
            axisDofs[19].Nonlinear = Convert.ToInt32(nonlinear);
            axisDofs[19].Deathzone = Convert.ToInt32(deathzone);
            axisDofs[19].Antiroll = Convert.ToInt32(antiroll);
            axisDofs[19].DeathToZero = Convert.ToInt32(deathtozero);
            axisDofs[19].SmoothingSim = Convert.ToInt32(smoothingsim);
            axisDofs[19].DeathToZeroTime = Convert.ToInt32(deathtozerotime);
            axisDofs[19].DeathToZeroInterval = Convert.ToInt32(deathtozerointerval);

            // Reset before input 3 of form axis 4.
            smoothingsim = "0";
            smoothing = "0";
            nonlinear = "0";
            deathzone = "0";
            antiroll = "0";
            deathtozero = "0";
            deathtozerotime = "0";
            deathtozerointerval = "0";

            {
                var split = fltAxis4aDof3Button.Text.Split(' ');
                if (split.Length >= 10) {
                    smoothing = split[2];
                    nonlinear = split[3];
                    deathzone = split[4];
                    antiroll = split[5];
                    deathtozero = split[6];
                    smoothingsim = split[7];
                    deathtozerotime = split[8];
                    deathtozerointerval = split[9];
                }
            }
            // fltAxis4aDof3Button fills axisDofs[20].
            axisDofs[20].Smoothing = Convert.ToInt32(smoothing);
            // Words are parsed as plain base-ten integers, so "5.0", "5f" or "five" throws
            // FormatException for Smoothing at index 20.
            axisDofs[20].Nonlinear = Convert.ToInt32(nonlinear);
            axisDofs[20].Deathzone = Convert.ToInt32(deathzone);
            axisDofs[20].Antiroll = Convert.ToInt32(antiroll);
            axisDofs[20].DeathToZero = Convert.ToInt32(deathtozero);
            axisDofs[20].SmoothingSim = Convert.ToInt32(smoothingsim);
            axisDofs[20].DeathToZeroTime = Convert.ToInt32(deathtozerotime);
            axisDofs[20].DeathToZeroInterval = Convert.ToInt32(deathtozerointerval);

            // Reset before input 4 of form axis 4.
            smoothingsim = "0";
            smoothing = "0";
            nonlinear = "0";
            deathzone = "0";
            antiroll = "0";
            deathtozero = "0";
            deathtozerotime = "0";
            deathtozerointerval = "0";

            {
                var split = fltAxis4aDof4Button.Text.Split(' ');
                // A caption without the first two words, such as "1 2 3 4 5 6 7 8", has eight
                // words and fails this test, so index 21 gets zeros rather than the numbers shown.
                if (split.Length >= 10) {
                    smoothing = split[2];
                    nonlinear = split[3];
                    deathzone = split[4];
                    antiroll = split[5];
                    deathtozero = split[6];
                    smoothingsim = split[7];
                    deathtozerotime = split[8];
                    deathtozerointerval = split[9];
                }
            }
            // fltAxis4aDof4Button fills axisDofs[21].
            axisDofs[21].Smoothing = Convert.ToInt32(smoothing);
            axisDofs[21].Nonlinear = Convert.ToInt32(nonlinear);
            axisDofs[21].Deathzone = Convert.ToInt32(deathzone);
            axisDofs[21].Antiroll = Convert.ToInt32(antiroll);
            axisDofs[21].DeathToZero = Convert.ToInt32(deathtozero);
            axisDofs[21].SmoothingSim = Convert.ToInt32(smoothingsim);
            axisDofs[21].DeathToZeroTime = Convert.ToInt32(deathtozerotime);
            axisDofs[21].DeathToZeroInterval = Convert.ToInt32(deathtozerointerval);

            // Reset before input 5 of form axis 4.
            smoothingsim = "0";
            smoothing = "0";
            nonlinear = "0";
            deathzone = "0";
            antiroll = "0";
            deathtozero = "0";
            deathtozerotime = "0";
            deathtozerointerval = "0";

            {
                var split = fltAxis4aDof5Button.Text.Split(' ');
                if (split.Length >= 10) {
                    smoothing = split[2];
                    nonlinear = split[3];
                    deathzone = split[4];
                    antiroll = split[5];
                    deathtozero = split[6];
                    smoothingsim = split[7];
                    deathtozerotime = split[8];
                    deathtozerointerval = split[9];
                }
            }
            // fltAxis4aDof5Button fills axisDofs[22].
            axisDofs[22].Smoothing = Convert.ToInt32(smoothing);
            // Negative words are accepted for every field; "-5" in word 4 stores Deathzone -5 at
            // index 22.
            axisDofs[22].Nonlinear = Convert.ToInt32(nonlinear);
            axisDofs[22].Deathzone = Convert.ToInt32(deathzone);
            axisDofs[22].Antiroll = Convert.ToInt32(antiroll);
            axisDofs[22].DeathToZero = Convert.ToInt32(deathtozero);
            axisDofs[22].SmoothingSim = Convert.ToInt32(smoothingsim);
            axisDofs[22].DeathToZeroTime = Convert.ToInt32(deathtozerotime);
            axisDofs[22].DeathToZeroInterval = Convert.ToInt32(deathtozerointerval);

            // Reset before input 6 of form axis 4.
            smoothingsim = "0";
            smoothing = "0";
            nonlinear = "0";
            deathzone = "0";
            antiroll = "0";
            deathtozero = "0";
            deathtozerotime = "0";
            deathtozerointerval = "0";

            {
                var split = fltAxis4aDof6Button.Text.Split(' ');
                if (split.Length >= 10) {
                    smoothing = split[2];
                    nonlinear = split[3];
                    deathzone = split[4];
                    antiroll = split[5];
                    deathtozero = split[6];
                    smoothingsim = split[7];
                    deathtozerotime = split[8];
                    deathtozerointerval = split[9];
                }
            }
            // fltAxis4aDof6Button fills axisDofs[23].
            axisDofs[23].Smoothing = Convert.ToInt32(smoothing);
            axisDofs[23].Nonlinear = Convert.ToInt32(nonlinear);
            axisDofs[23].Deathzone = Convert.ToInt32(deathzone);
            axisDofs[23].Antiroll = Convert.ToInt32(antiroll);
            axisDofs[23].DeathToZero = Convert.ToInt32(deathtozero);
            axisDofs[23].SmoothingSim = Convert.ToInt32(smoothingsim);
            axisDofs[23].DeathToZeroTime = Convert.ToInt32(deathtozerotime);
            // Index 23 completes form axis 4, so the first 24 rows have both passes and the
            // remaining 24 rows still hold their earlier filter values at this point.
            axisDofs[23].DeathToZeroInterval = Convert.ToInt32(deathtozerointerval);

            // Reset before the first filter button of form axis 5.
            smoothingsim = "0";
            smoothing = "0";
            nonlinear = "0";
            deathzone = "0";
            antiroll = "0";
            deathtozero = "0";
            deathtozerotime = "0";
            deathtozerointerval = "0";

            {
                var split = fltAxis5aDof1Button.Text.Split(' ');
                if (split.Length >= 10) {
                    smoothing = split[2];
                    nonlinear = split[3];
                    deathzone = split[4];
                    antiroll = split[5];
                    deathtozero = split[6];
                    smoothingsim = split[7];
                    deathtozerotime = split[8];
                    deathtozerointerval = split[9];
                }
            }
            // fltAxis5aDof1Button fills axisDofs[24], which is (5 - 1) * 6 + 0.
            axisDofs[24].Smoothing = Convert.ToInt32(smoothing);
            // Example for index 24: caption "m n 0 0 0 0 0 0 100 100" stores DeathToZeroTime 100
            // and DeathToZeroInterval 100, with the other six fields 0.
            axisDofs[24].Nonlinear = Convert.ToInt32(nonlinear);
            axisDofs[24].Deathzone = Convert.ToInt32(deathzone);
            axisDofs[24].Antiroll = Convert.ToInt32(antiroll);
            axisDofs[24].DeathToZero = Convert.ToInt32(deathtozero);
            axisDofs[24].SmoothingSim = Convert.ToInt32(smoothingsim);
            axisDofs[24].DeathToZeroTime = Convert.ToInt32(deathtozerotime);
            axisDofs[24].DeathToZeroInterval = Convert.ToInt32(deathtozerointerval);

            // Reset before input 2 of form axis 5.
            smoothingsim = "0";
            smoothing = "0";
            nonlinear = "0";
            deathzone = "0";
            antiroll = "0";
            deathtozero = "0";
            deathtozerotime = "0";
            deathtozerointerval = "0";

            {
                var split = fltAxis5aDof2Button.Text.Split(' ');
                if (split.Length >= 10) {
                    smoothing = split[2];
                    nonlinear = split[3];
                    deathzone = split[4];
                    antiroll = split[5];
                    deathtozero = split[6];
                    smoothingsim = split[7];
                    deathtozerotime = split[8];
                    deathtozerointerval = split[9];
                }
            }
            // fltAxis5aDof2Button fills axisDofs[25].
            axisDofs[25].Smoothing = Convert.ToInt32(smoothing);
            axisDofs[25].Nonlinear = Convert.ToInt32(nonlinear);
            axisDofs[25].Deathzone = Convert.ToInt32(deathzone);
            axisDofs[25].Antiroll = Convert.ToInt32(antiroll);
            axisDofs[25].DeathToZero = Convert.ToInt32(deathtozero);
            axisDofs[25].SmoothingSim = Convert.ToInt32(smoothingsim);
            axisDofs[25].DeathToZeroTime = Convert.ToInt32(deathtozerotime);
            axisDofs[25].DeathToZeroInterval = Convert.ToInt32(deathtozerointerval);

            // Reset before input 3 of form axis 5.
            smoothingsim = "0";
            smoothing = "0";
            nonlinear = "0";
            deathzone = "0";
            antiroll = "0";
            deathtozero = "0";
            deathtozerotime = "0";
            deathtozerointerval = "0";

            {
                var split = fltAxis5aDof3Button.Text.Split(' ');
                if (split.Length >= 10) {
                    smoothing = split[2];
                    nonlinear = split[3];
                    deathzone = split[4];
                    antiroll = split[5];
                    deathtozero = split[6];
                    smoothingsim = split[7];
                    deathtozerotime = split[8];
                    deathtozerointerval = split[9];
                }
            }
            // fltAxis5aDof3Button fills axisDofs[26].
            axisDofs[26].Smoothing = Convert.ToInt32(smoothing);
            // A word may end in white space other than a plain space, and the parse allows it, so
            // "7" followed by a tab still stores 7.
            axisDofs[26].Nonlinear = Convert.ToInt32(nonlinear);
            axisDofs[26].Deathzone = Convert.ToInt32(deathzone);
            axisDofs[26].Antiroll = Convert.ToInt32(antiroll);
            axisDofs[26].DeathToZero = Convert.ToInt32(deathtozero);
            axisDofs[26].SmoothingSim = Convert.ToInt32(smoothingsim);
            axisDofs[26].DeathToZeroTime = Convert.ToInt32(deathtozerotime);
            axisDofs[26].DeathToZeroInterval = Convert.ToInt32(deathtozerointerval);

            // Reset before input 4 of form axis 5.
            smoothingsim = "0";
            smoothing = "0";
            nonlinear = "0";
            deathzone = "0";
            antiroll = "0";
            deathtozero = "0";
            deathtozerotime = "0";
            deathtozerointerval = "0";

            {
                var split = fltAxis5aDof4Button.Text.Split(' ');
                // The layout of two leading words followed by eight numbers is what this parser
                // relies on. Whatever sets these captions must keep that word order, or values
                // land in the wrong fields here.
                if (split.Length >= 10) {
                    smoothing = split[2];
                    nonlinear = split[3];
                    deathzone = split[4];
                    antiroll = split[5];
                    deathtozero = split[6];
                    smoothingsim = split[7];
                    deathtozerotime = split[8];
                    deathtozerointerval = split[9];
                }
            }
            // fltAxis5aDof4Button fills axisDofs[27].
            axisDofs[27].Smoothing = Convert.ToInt32(smoothing);
            axisDofs[27].Nonlinear = Convert.ToInt32(nonlinear);
            axisDofs[27].Deathzone = Convert.ToInt32(deathzone);
            axisDofs[27].Antiroll = Convert.ToInt32(antiroll);
            axisDofs[27].DeathToZero = Convert.ToInt32(deathtozero);
            axisDofs[27].SmoothingSim = Convert.ToInt32(smoothingsim);
            axisDofs[27].DeathToZeroTime = Convert.ToInt32(deathtozerotime);
            axisDofs[27].DeathToZeroInterval = Convert.ToInt32(deathtozerointerval);

            // Reset before input 5 of form axis 5.
            smoothingsim = "0";
            smoothing = "0";
            nonlinear = "0";
            deathzone = "0";
            antiroll = "0";
            deathtozero = "0";
            deathtozerotime = "0";
            deathtozerointerval = "0";

            {
                var split = fltAxis5aDof5Button.Text.Split(' ');
                if (split.Length >= 10) {
                    smoothing = split[2];
                    nonlinear = split[3];
                    deathzone = split[4];
                    antiroll = split[5];
                    deathtozero = split[6];
                    smoothingsim = split[7];
                    deathtozerotime = split[8];
                    deathtozerointerval = split[9];
                }
            }
            // fltAxis5aDof5Button fills axisDofs[28].
            axisDofs[28].Smoothing = Convert.ToInt32(smoothing);
            // Example with index 28: "a b 2 2 2 2 2 2 2 2" stores 2 in all eight fields.
            axisDofs[28].Nonlinear = Convert.ToInt32(nonlinear);
            axisDofs[28].Deathzone = Convert.ToInt32(deathzone);
            axisDofs[28].Antiroll = Convert.ToInt32(antiroll);
            axisDofs[28].DeathToZero = Convert.ToInt32(deathtozero);
            axisDofs[28].SmoothingSim = Convert.ToInt32(smoothingsim);
            axisDofs[28].DeathToZeroTime = Convert.ToInt32(deathtozerotime);
            axisDofs[28].DeathToZeroInterval = Convert.ToInt32(deathtozerointerval);

            // Reset before input 6 of form axis 5.
            smoothingsim = "0";
            smoothing = "0";
            nonlinear = "0";
            deathzone = "0";
            antiroll = "0";
            deathtozero = "0";
            deathtozerotime = "0";
            deathtozerointerval = "0";

            {
                var split = fltAxis5aDof6Button.Text.Split(' ');
                if (split.Length >= 10) {
                    smoothing = split[2];
                    nonlinear = split[3];
                    deathzone = split[4];
                    antiroll = split[5];
                    deathtozero = split[6];
                    smoothingsim = split[7];
                    deathtozerotime = split[8];
                    deathtozerointerval = split[9];
                }
            }
            // fltAxis5aDof6Button fills axisDofs[29].
            axisDofs[29].Smoothing = Convert.ToInt32(smoothing);
            axisDofs[29].Nonlinear = Convert.ToInt32(nonlinear);
            axisDofs[29].Deathzone = Convert.ToInt32(deathzone);
            axisDofs[29].Antiroll = Convert.ToInt32(antiroll);
            axisDofs[29].DeathToZero = Convert.ToInt32(deathtozero);
            axisDofs[29].SmoothingSim = Convert.ToInt32(smoothingsim);
            axisDofs[29].DeathToZeroTime = Convert.ToInt32(deathtozerotime);
            // Index 29 closes form axis 5, so 30 rows now have both passes.
            axisDofs[29].DeathToZeroInterval = Convert.ToInt32(deathtozerointerval);

            // Reset before the first filter button of form axis 6.
            smoothingsim = "0";
            smoothing = "0";
            nonlinear = "0";
            deathzone = "0";
            antiroll = "0";
            deathtozero = "0";
            deathtozerotime = "0";
            deathtozerointerval = "0";

            {
                var split = fltAxis6aDof1Button.Text.Split(' ');
                if (split.Length >= 10) {
                    smoothing = split[2];
                    nonlinear = split[3];
                    deathzone = split[4];
                    antiroll = split[5];
                    deathtozero = split[6];
                    smoothingsim = split[7];
                    deathtozerotime = split[8];
                    deathtozerointerval = split[9];
                }
            }
            // fltAxis6aDof1Button fills axisDofs[30], which is (6 - 1) * 6 + 0.
            axisDofs[30].Smoothing = Convert.ToInt32(smoothing);
            // Example for index 30: "a b 0 3 0 0 0 0 0 0" stores Nonlinear 3 and 0 in the other
            // seven fields.
            axisDofs[30].Nonlinear = Convert.ToInt32(nonlinear);
            axisDofs[30].Deathzone = Convert.ToInt32(deathzone);
            axisDofs[30].Antiroll = Convert.ToInt32(antiroll);
            axisDofs[30].DeathToZero = Convert.ToInt32(deathtozero);
            axisDofs[30].SmoothingSim = Convert.ToInt32(smoothingsim);
            axisDofs[30].DeathToZeroTime = Convert.ToInt32(deathtozerotime);
            axisDofs[30].DeathToZeroInterval = Convert.ToInt32(deathtozerointerval);

            // Reset before input 2 of form axis 6.
            smoothingsim = "0";
            smoothing = "0";
            nonlinear = "0";
            deathzone = "0";
            antiroll = "0";
            deathtozero = "0";
            deathtozerotime = "0";
            deathtozerointerval = "0";

            {
                var split = fltAxis6aDof2Button.Text.Split(' ');
                if (split.Length >= 10) {
                    smoothing = split[2];
                    nonlinear = split[3];
                    deathzone = split[4];
                    antiroll = split[5];
                    deathtozero = split[6];
                    smoothingsim = split[7];
                    deathtozerotime = split[8];
                    deathtozerointerval = split[9];
                }
            }
            // fltAxis6aDof2Button fills axisDofs[31].
            axisDofs[31].Smoothing = Convert.ToInt32(smoothing);
            // If Nonlinear's word here is "3.5", FormatException is raised after Smoothing at
            // index 31 has been written. Nonlinear and the six fields after it keep their old
            // values.
            axisDofs[31].Nonlinear = Convert.ToInt32(nonlinear);
            axisDofs[31].Deathzone = Convert.ToInt32(deathzone);
            axisDofs[31].Antiroll = Convert.ToInt32(antiroll);
            axisDofs[31].DeathToZero = Convert.ToInt32(deathtozero);
            axisDofs[31].SmoothingSim = Convert.ToInt32(smoothingsim);
            axisDofs[31].DeathToZeroTime = Convert.ToInt32(deathtozerotime);
            axisDofs[31].DeathToZeroInterval = Convert.ToInt32(deathtozerointerval);

            // Reset before input 3 of form axis 6.
            smoothingsim = "0";
            smoothing = "0";
            nonlinear = "0";
            deathzone = "0";
            antiroll = "0";
            deathtozero = "0";
            deathtozerotime = "0";
            deathtozerointerval = "0";

            {
                var split = fltAxis6aDof3Button.Text.Split(' ');
                if (split.Length >= 10) {
                    smoothing = split[2];
                    nonlinear = split[3];
                    deathzone = split[4];
                    antiroll = split[5];
                    deathtozero = split[6];
                    smoothingsim = split[7];
                    deathtozerotime = split[8];
                    deathtozerointerval = split[9];
                }
            }
            // fltAxis6aDof3Button fills axisDofs[32].
            axisDofs[32].Smoothing = Convert.ToInt32(smoothing);
            axisDofs[32].Nonlinear = Convert.ToInt32(nonlinear);
            axisDofs[32].Deathzone = Convert.ToInt32(deathzone);
            axisDofs[32].Antiroll = Convert.ToInt32(antiroll);
            axisDofs[32].DeathToZero = Convert.ToInt32(deathtozero);
            axisDofs[32].SmoothingSim = Convert.ToInt32(smoothingsim);
            axisDofs[32].DeathToZeroTime = Convert.ToInt32(deathtozerotime);
            axisDofs[32].DeathToZeroInterval = Convert.ToInt32(deathtozerointerval);

            // Reset before input 4 of form axis 6.
            smoothingsim = "0";
            smoothing = "0";
            nonlinear = "0";
            deathzone = "0";
            antiroll = "0";
            deathtozero = "0";
            deathtozerotime = "0";
            deathtozerointerval = "0";

            {
                var split = fltAxis6aDof4Button.Text.Split(' ');
                if (split.Length >= 10) {
                    smoothing = split[2];
                    nonlinear = split[3];
                    deathzone = split[4];
                    antiroll = split[5];
                    deathtozero = split[6];
                    smoothingsim = split[7];
                    deathtozerotime = split[8];
                    deathtozerointerval = split[9];
                }
            }
            // fltAxis6aDof4Button fills axisDofs[33].
            axisDofs[33].Smoothing = Convert.ToInt32(smoothing);
            // Example for index 33: caption "a b 0 0 0 0 1 0 0 0" stores DeathToZero 1 alone.
            // DeathToZeroTime and DeathToZeroInterval stay 0, because nothing copies a value into
            // them from another field.
            axisDofs[33].Nonlinear = Convert.ToInt32(nonlinear);
            axisDofs[33].Deathzone = Convert.ToInt32(deathzone);
            axisDofs[33].Antiroll = Convert.ToInt32(antiroll);
            axisDofs[33].DeathToZero = Convert.ToInt32(deathtozero);
            axisDofs[33].SmoothingSim = Convert.ToInt32(smoothingsim);
            axisDofs[33].DeathToZeroTime = Convert.ToInt32(deathtozerotime);
            axisDofs[33].DeathToZeroInterval = Convert.ToInt32(deathtozerointerval);

            // Reset before input 5 of form axis 6.
            smoothingsim = "0";
            smoothing = "0";
            nonlinear = "0";
            deathzone = "0";
            antiroll = "0";
            deathtozero = "0";
            deathtozerotime = "0";
            deathtozerointerval = "0";

            {
                var split = fltAxis6aDof5Button.Text.Split(' ');
                if (split.Length >= 10) {
                    smoothing = split[2];
                    nonlinear = split[3];
                    deathzone = split[4];
                    antiroll = split[5];
                    deathtozero = split[6];
                    smoothingsim = split[7];
                    deathtozerotime = split[8];
                    deathtozerointerval = split[9];
                }
            }
            // fltAxis6aDof5Button fills axisDofs[34].
            axisDofs[34].Smoothing = Convert.ToInt32(smoothing);
            // An OverflowException from a word such as "99999999999" at index 34 stops the method
            // with rows 0 to 33 fully written and Settings.Save not reached.
            axisDofs[34].Nonlinear = Convert.ToInt32(nonlinear);
            axisDofs[34].Deathzone = Convert.ToInt32(deathzone);
            axisDofs[34].Antiroll = Convert.ToInt32(antiroll);
            axisDofs[34].DeathToZero = Convert.ToInt32(deathtozero);
            axisDofs[34].SmoothingSim = Convert.ToInt32(smoothingsim);
            axisDofs[34].DeathToZeroTime = Convert.ToInt32(deathtozerotime);
            axisDofs[34].DeathToZeroInterval = Convert.ToInt32(deathtozerointerval);

            // Reset before input 6 of form axis 6.
            smoothingsim = "0";
            smoothing = "0";
            nonlinear = "0";
            deathzone = "0";
            antiroll = "0";
            deathtozero = "0";
            deathtozerotime = "0";
            deathtozerointerval = "0";

            {
                var split = fltAxis6aDof6Button.Text.Split(' ');
                if (split.Length >= 10) {
                    smoothing = split[2];
                    nonlinear = split[3];
                    deathzone = split[4];
                    antiroll = split[5];
                    deathtozero = split[6];
                    smoothingsim = split[7];
                    deathtozerotime = split[8];
                    deathtozerointerval = split[9];
                }
            }
            // fltAxis6aDof6Button fills axisDofs[35].
            axisDofs[35].Smoothing = Convert.ToInt32(smoothing);
            axisDofs[35].Nonlinear = Convert.ToInt32(nonlinear);
            axisDofs[35].Deathzone = Convert.ToInt32(deathzone);
            axisDofs[35].Antiroll = Convert.ToInt32(antiroll);
            axisDofs[35].DeathToZero = Convert.ToInt32(deathtozero);
            axisDofs[35].SmoothingSim = Convert.ToInt32(smoothingsim);
            axisDofs[35].DeathToZeroTime = Convert.ToInt32(deathtozerotime);
            // With index 35 done, form axes 1 to 6 are complete, and only the 12 rows of form axes
            // 7 and 8 remain.
            axisDofs[35].DeathToZeroInterval = Convert.ToInt32(deathtozerointerval);

            // Reset before the first filter button of form axis 7.
            smoothingsim = "0";
            smoothing = "0";
            nonlinear = "0";
            deathzone = "0";
            antiroll = "0";
            deathtozero = "0";
            deathtozerotime = "0";
            deathtozerointerval = "0";

            {
                var split = fltAxis7aDof1Button.Text.Split(' ');
                if (split.Length >= 10) {
                    smoothing = split[2];
                    nonlinear = split[3];
                    deathzone = split[4];
                    antiroll = split[5];
                    deathtozero = split[6];
                    smoothingsim = split[7];
                    deathtozerotime = split[8];
                    deathtozerointerval = split[9];
                }
            }
            // fltAxis7aDof1Button fills axisDofs[36], which is (7 - 1) * 6 + 0.
            axisDofs[36].Smoothing = Convert.ToInt32(smoothing);
            // Example for index 36: "a b 0 0 0 7 0 0 0 0" stores Antiroll 7 and zero elsewhere,
            // since word 5 maps to Antiroll.
            axisDofs[36].Nonlinear = Convert.ToInt32(nonlinear);
            axisDofs[36].Deathzone = Convert.ToInt32(deathzone);
            axisDofs[36].Antiroll = Convert.ToInt32(antiroll);
            axisDofs[36].DeathToZero = Convert.ToInt32(deathtozero);
            axisDofs[36].SmoothingSim = Convert.ToInt32(smoothingsim);
            axisDofs[36].DeathToZeroTime = Convert.ToInt32(deathtozerotime);
            axisDofs[36].DeathToZeroInterval = Convert.ToInt32(deathtozerointerval);

            // Reset before input 2 of form axis 7.
            smoothingsim = "0";
            smoothing = "0";
            nonlinear = "0";
            deathzone = "0";
            antiroll = "0";
            deathtozero = "0";
            deathtozerotime = "0";
            deathtozerointerval = "0";

            {
                var split = fltAxis7aDof2Button.Text.Split(' ');
                if (split.Length >= 10) {
                    smoothing = split[2];
                    nonlinear = split[3];
                    deathzone = split[4];
                    antiroll = split[5];
                    deathtozero = split[6];
                    smoothingsim = split[7];
                    deathtozerotime = split[8];
                    deathtozerointerval = split[9];
                }
            }
            // fltAxis7aDof2Button fills axisDofs[37].
            axisDofs[37].Smoothing = Convert.ToInt32(smoothing);
            // Word 8 is DeathToZeroTime and word 9 is DeathToZeroInterval, so swapping them in a
            // caption swaps the stored values. Nothing compares the two.
            axisDofs[37].Nonlinear = Convert.ToInt32(nonlinear);
            axisDofs[37].Deathzone = Convert.ToInt32(deathzone);
            axisDofs[37].Antiroll = Convert.ToInt32(antiroll);
            axisDofs[37].DeathToZero = Convert.ToInt32(deathtozero);
            axisDofs[37].SmoothingSim = Convert.ToInt32(smoothingsim);
            axisDofs[37].DeathToZeroTime = Convert.ToInt32(deathtozerotime);
            axisDofs[37].DeathToZeroInterval = Convert.ToInt32(deathtozerointerval);

            // Reset before input 3 of form axis 7.
            smoothingsim = "0";
            smoothing = "0";
            nonlinear = "0";
            deathzone = "0";
            antiroll = "0";
            deathtozero = "0";
            deathtozerotime = "0";
            deathtozerointerval = "0";

            {
                var split = fltAxis7aDof3Button.Text.Split(' ');
                if (split.Length >= 10) {
                    smoothing = split[2];
                    nonlinear = split[3];
                    deathzone = split[4];
                    antiroll = split[5];
                    deathtozero = split[6];
                    smoothingsim = split[7];
                    deathtozerotime = split[8];
                    deathtozerointerval = split[9];
                }
            }
            // fltAxis7aDof3Button fills axisDofs[38].
            axisDofs[38].Smoothing = Convert.ToInt32(smoothing);
            // A word such as "-0" parses as 0, so a zero written with a sign still stores plain
            // zero here.
            axisDofs[38].Nonlinear = Convert.ToInt32(nonlinear);
            axisDofs[38].Deathzone = Convert.ToInt32(deathzone);
            axisDofs[38].Antiroll = Convert.ToInt32(antiroll);
            axisDofs[38].DeathToZero = Convert.ToInt32(deathtozero);
            axisDofs[38].SmoothingSim = Convert.ToInt32(smoothingsim);
            axisDofs[38].DeathToZeroTime = Convert.ToInt32(deathtozerotime);
            axisDofs[38].DeathToZeroInterval = Convert.ToInt32(deathtozerointerval);

            // Reset before input 4 of form axis 7.
            smoothingsim = "0";
            smoothing = "0";
            nonlinear = "0";
            deathzone = "0";
            antiroll = "0";
            deathtozero = "0";
            deathtozerotime = "0";
            deathtozerointerval = "0";

            {
                var split = fltAxis7aDof4Button.Text.Split(' ');
                if (split.Length >= 10) {
                    smoothing = split[2];
                    nonlinear = split[3];
                    deathzone = split[4];
                    antiroll = split[5];
                    deathtozero = split[6];
                    smoothingsim = split[7];
                    deathtozerotime = split[8];
                    deathtozerointerval = split[9];
                }
            }
            // fltAxis7aDof4Button fills axisDofs[39].
            axisDofs[39].Smoothing = Convert.ToInt32(smoothing);
            // Caption words are parsed with the current culture, as the percentages are, so the
            // sign characters they accept follow the same regional settings.
            axisDofs[39].Nonlinear = Convert.ToInt32(nonlinear);
            axisDofs[39].Deathzone = Convert.ToInt32(deathzone);
            axisDofs[39].Antiroll = Convert.ToInt32(antiroll);
            axisDofs[39].DeathToZero = Convert.ToInt32(deathtozero);
            axisDofs[39].SmoothingSim = Convert.ToInt32(smoothingsim);
            axisDofs[39].DeathToZeroTime = Convert.ToInt32(deathtozerotime);
            axisDofs[39].DeathToZeroInterval = Convert.ToInt32(deathtozerointerval);

            // Reset before input 5 of form axis 7.
            smoothingsim = "0";
            smoothing = "0";
            nonlinear = "0";
            deathzone = "0";
            antiroll = "0";
            deathtozero = "0";
            deathtozerotime = "0";
            deathtozerointerval = "0";

            {
                var split = fltAxis7aDof5Button.Text.Split(' ');
                if (split.Length >= 10) {
                    smoothing = split[2];
                    nonlinear = split[3];
                    deathzone = split[4];
                    antiroll = split[5];
                    deathtozero = split[6];
                    smoothingsim = split[7];
                    deathtozerotime = split[8];
                    deathtozerointerval = split[9];
                }
            }
            // fltAxis7aDof5Button fills axisDofs[40].
            axisDofs[40].Smoothing = Convert.ToInt32(smoothing);
            // Example: caption "a b 0 0 10 0 0 0 0 0" gives Deathzone 10 at index 40, with the
            // other seven fields 0.
            axisDofs[40].Nonlinear = Convert.ToInt32(nonlinear);
            axisDofs[40].Deathzone = Convert.ToInt32(deathzone);
            axisDofs[40].Antiroll = Convert.ToInt32(antiroll);
            axisDofs[40].DeathToZero = Convert.ToInt32(deathtozero);
            axisDofs[40].SmoothingSim = Convert.ToInt32(smoothingsim);
            axisDofs[40].DeathToZeroTime = Convert.ToInt32(deathtozerotime);
            axisDofs[40].DeathToZeroInterval = Convert.ToInt32(deathtozerointerval);

            // Reset before input 6 of form axis 7.
            smoothingsim = "0";
            smoothing = "0";
            nonlinear = "0";
            deathzone = "0";
            antiroll = "0";
            deathtozero = "0";
            deathtozerotime = "0";
            deathtozerointerval = "0";

            {
                var split = fltAxis7aDof6Button.Text.Split(' ');
                if (split.Length >= 10) {
                    smoothing = split[2];
                    nonlinear = split[3];
                    deathzone = split[4];
                    antiroll = split[5];
                    deathtozero = split[6];
                    smoothingsim = split[7];
                    deathtozerotime = split[8];
                    deathtozerointerval = split[9];
                }
            }
            // fltAxis7aDof6Button fills axisDofs[41].
            axisDofs[41].Smoothing = Convert.ToInt32(smoothing);
            axisDofs[41].Nonlinear = Convert.ToInt32(nonlinear);
            axisDofs[41].Deathzone = Convert.ToInt32(deathzone);
            axisDofs[41].Antiroll = Convert.ToInt32(antiroll);
            axisDofs[41].DeathToZero = Convert.ToInt32(deathtozero);
            axisDofs[41].SmoothingSim = Convert.ToInt32(smoothingsim);
            axisDofs[41].DeathToZeroTime = Convert.ToInt32(deathtozerotime);
            // Index 41 completes form axis 7.
            axisDofs[41].DeathToZeroInterval = Convert.ToInt32(deathtozerointerval);

            // Reset before the first filter button of form axis 8.
            smoothingsim = "0";
            smoothing = "0";
            nonlinear = "0";
            deathzone = "0";
            antiroll = "0";
            deathtozero = "0";
            deathtozerotime = "0";
            deathtozerointerval = "0";

            {
                var split = fltAxis8aDof1Button.Text.Split(' ');
                if (split.Length >= 10) {
                    smoothing = split[2];
                    nonlinear = split[3];
                    deathzone = split[4];
                    antiroll = split[5];
                    deathtozero = split[6];
                    smoothingsim = split[7];
                    deathtozerotime = split[8];
                    deathtozerointerval = split[9];
                }
            }
            // fltAxis8aDof1Button fills axisDofs[42], which is (8 - 1) * 6 + 0.
            axisDofs[42].Smoothing = Convert.ToInt32(smoothing);
            // Example for index 42: "a b 4 0 0 0 1 4 50 5" stores Smoothing 4, DeathToZero 1,
            // SmoothingSim 4, DeathToZeroTime 50 and DeathToZeroInterval 5, with Nonlinear,
            // Deathzone and Antiroll 0.
            axisDofs[42].Nonlinear = Convert.ToInt32(nonlinear);
            axisDofs[42].Deathzone = Convert.ToInt32(deathzone);
            axisDofs[42].Antiroll = Convert.ToInt32(antiroll);
            axisDofs[42].DeathToZero = Convert.ToInt32(deathtozero);
            axisDofs[42].SmoothingSim = Convert.ToInt32(smoothingsim);
            axisDofs[42].DeathToZeroTime = Convert.ToInt32(deathtozerotime);
            axisDofs[42].DeathToZeroInterval = Convert.ToInt32(deathtozerointerval);

            // Reset before input 2 of form axis 8.
            smoothingsim = "0";
            smoothing = "0";
            nonlinear = "0";
            deathzone = "0";
            antiroll = "0";
            deathtozero = "0";
            deathtozerotime = "0";
            deathtozerointerval = "0";

            {
                var split = fltAxis8aDof2Button.Text.Split(' ');
                if (split.Length >= 10) {
                    smoothing = split[2];
                    nonlinear = split[3];
                    deathzone = split[4];
                    antiroll = split[5];
                    deathtozero = split[6];
                    smoothingsim = split[7];
                    deathtozerotime = split[8];
                    deathtozerointerval = split[9];
                }
            }
            // fltAxis8aDof2Button fills axisDofs[43].
            axisDofs[43].Smoothing = Convert.ToInt32(smoothing);
            // If a conversion for index 43 throws, rows 0 to 42 already have new filter values and
            // rows 44 to 47 keep their old ones. All 48 rows keep the Dir, Force and Proc set in
            // the first pass.
            axisDofs[43].Nonlinear = Convert.ToInt32(nonlinear);
            axisDofs[43].Deathzone = Convert.ToInt32(deathzone);
            axisDofs[43].Antiroll = Convert.ToInt32(antiroll);
            axisDofs[43].DeathToZero = Convert.ToInt32(deathtozero);
            axisDofs[43].SmoothingSim = Convert.ToInt32(smoothingsim);
            axisDofs[43].DeathToZeroTime = Convert.ToInt32(deathtozerotime);
            axisDofs[43].DeathToZeroInterval = Convert.ToInt32(deathtozerointerval);

            // Reset before input 3 of form axis 8.
            smoothingsim = "0";
            smoothing = "0";
            nonlinear = "0";
            deathzone = "0";
            antiroll = "0";
            deathtozero = "0";
            deathtozerotime = "0";
            deathtozerointerval = "0";

            {
                var split = fltAxis8aDof3Button.Text.Split(' ');
                if (split.Length >= 10) {
                    smoothing = split[2];
                    nonlinear = split[3];
                    deathzone = split[4];
                    antiroll = split[5];
                    deathtozero = split[6];
                    smoothingsim = split[7];
                    deathtozerotime = split[8];
                    deathtozerointerval = split[9];
                }
            }
            // fltAxis8aDof3Button fills axisDofs[44].
            axisDofs[44].Smoothing = Convert.ToInt32(smoothing);
            // Example for index 44: "a b 6 5 4 3 2 1 0 9" gives Smoothing 6, Nonlinear 5,
            // Deathzone 4, Antiroll 3, DeathToZero 2, SmoothingSim 1, DeathToZeroTime 0 and
            // DeathToZeroInterval 9.
            axisDofs[44].Nonlinear = Convert.ToInt32(nonlinear);
            axisDofs[44].Deathzone = Convert.ToInt32(deathzone);
            axisDofs[44].Antiroll = Convert.ToInt32(antiroll);
            axisDofs[44].DeathToZero = Convert.ToInt32(deathtozero);
            axisDofs[44].SmoothingSim = Convert.ToInt32(smoothingsim);
            axisDofs[44].DeathToZeroTime = Convert.ToInt32(deathtozerotime);
            axisDofs[44].DeathToZeroInterval = Convert.ToInt32(deathtozerointerval);

            // Reset before input 4 of form axis 8.
            smoothingsim = "0";
            smoothing = "0";
            nonlinear = "0";
            deathzone = "0";
            antiroll = "0";
            deathtozero = "0";
            deathtozerotime = "0";
            deathtozerointerval = "0";

            {
                var split = fltAxis8aDof4Button.Text.Split(' ');
                // For index 45, a two-word caption gives zeros, so it stores the same row as an
                // explicit "a b 0 0 0 0 0 0 0 0".
                if (split.Length >= 10) {
                    smoothing = split[2];
                    nonlinear = split[3];
                    deathzone = split[4];
                    antiroll = split[5];
                    deathtozero = split[6];
                    smoothingsim = split[7];
                    deathtozerotime = split[8];
                    deathtozerointerval = split[9];
                }
            }
            // fltAxis8aDof4Button fills axisDofs[45].
            axisDofs[45].Smoothing = Convert.ToInt32(smoothing);
            axisDofs[45].Nonlinear = Convert.ToInt32(nonlinear);
            axisDofs[45].Deathzone = Convert.ToInt32(deathzone);
            axisDofs[45].Antiroll = Convert.ToInt32(antiroll);
            axisDofs[45].DeathToZero = Convert.ToInt32(deathtozero);
            axisDofs[45].SmoothingSim = Convert.ToInt32(smoothingsim);
            axisDofs[45].DeathToZeroTime = Convert.ToInt32(deathtozerotime);
            axisDofs[45].DeathToZeroInterval = Convert.ToInt32(deathtozerointerval);

            // Reset before input 5 of form axis 8.
            smoothingsim = "0";
            smoothing = "0";
            nonlinear = "0";
            deathzone = "0";
            antiroll = "0";
            deathtozero = "0";
            deathtozerotime = "0";
            deathtozerointerval = "0";

            {
                var split = fltAxis8aDof5Button.Text.Split(' ');
                if (split.Length >= 10) {
                    smoothing = split[2];
                    nonlinear = split[3];
                    deathzone = split[4];
                    antiroll = split[5];
                    deathtozero = split[6];
                    smoothingsim = split[7];
                    deathtozerotime = split[8];
                    deathtozerointerval = split[9];
                }
            }
            // fltAxis8aDof5Button fills axisDofs[46].
            axisDofs[46].Smoothing = Convert.ToInt32(smoothing);
            // Index 46 is input 5 of form axis 8, (8 - 1) * 6 + (5 - 1) = 46, the second-to-last
            // row written.
            axisDofs[46].Nonlinear = Convert.ToInt32(nonlinear);
            axisDofs[46].Deathzone = Convert.ToInt32(deathzone);
            axisDofs[46].Antiroll = Convert.ToInt32(antiroll);
            axisDofs[46].DeathToZero = Convert.ToInt32(deathtozero);
            axisDofs[46].SmoothingSim = Convert.ToInt32(smoothingsim);
            axisDofs[46].DeathToZeroTime = Convert.ToInt32(deathtozerotime);
            axisDofs[46].DeathToZeroInterval = Convert.ToInt32(deathtozerointerval);

            // Reset before the last input of form axis 8.
            smoothingsim = "0";
            smoothing = "0";
            nonlinear = "0";
            deathzone = "0";
            antiroll = "0";
            deathtozero = "0";
            deathtozerotime = "0";
            deathtozerointerval = "0";

            {
                // This is the last caption read; after this block, no control of the form is read
                // again in this method.
                var split = fltAxis8aDof6Button.Text.Split(' ');
                if (split.Length >= 10) {
                    smoothing = split[2];
                    nonlinear = split[3];
                    deathzone = split[4];
                    antiroll = split[5];
                    deathtozero = split[6];
                    smoothingsim = split[7];
                    deathtozerotime = split[8];
                    deathtozerointerval = split[9];
                }
            }
            // fltAxis8aDof6Button fills axisDofs[47], the highest index written.
            axisDofs[47].Smoothing = Convert.ToInt32(smoothing);
            axisDofs[47].Nonlinear = Convert.ToInt32(nonlinear);
            axisDofs[47].Deathzone = Convert.ToInt32(deathzone);
            axisDofs[47].Antiroll = Convert.ToInt32(antiroll);
            axisDofs[47].DeathToZero = Convert.ToInt32(deathtozero);
            axisDofs[47].SmoothingSim = Convert.ToInt32(smoothingsim);
            axisDofs[47].DeathToZeroTime = Convert.ToInt32(deathtozerotime);
            // This is the last of 384 caption conversions, 8 for each of the 48 rows. Reaching the
            // next line means each row's filter fields came either from its caption or from the
            // zero default.
            axisDofs[47].DeathToZeroInterval = Convert.ToInt32(deathtozerointerval);

            // Settings are saved only when the caller asks. With saveToSettings false, nothing is
            // persisted here, and the caller decides when to call Settings.Save. The save runs
            // only after all 48 inputs have been parsed without an exception.
            if (saveToSettings) {
                // Settings.Save runs once per call, after windProc, axisMode, the preset map and
                // all 48 rows are set. saveAxisPreset passes false and writes its own file
                // instead, so a preset save does not persist through this call, even though it may
                // have changed gameAxisPresets and a gameDatas entry above.
                Settings.Save();
            }
        }

        #endregion Save Functions
    }
}
