/*
 * Puts the form's axis grid back to fixed starting values: a grid of eight axes by six DOF rows,
 * where each cell has an flt button, a dir panel, a force combo and a proc combo. One handler does
 * all of it, together with the single procWindText box. It only writes control properties and
 * never reads them, so the result does not depend on what the grid held before. The only value it
 * takes from the form is uncheckColor, which every dir panel receives. All other values are
 * literals.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace GameEngine
{
    public partial class mainForm : Form
    {
        /// <summary>
        /// Runs as a click handler and does not use sender or e. Every control gets a constant, so
        /// a second click leaves the grid exactly as the first one did. In WinForms, setting Text
        /// or a color to a new value raises that control's change event. Any TextChanged or
        /// color-change handlers attached to these controls therefore run during the reset, one
        /// control at a time and in the order written.
        /// </summary>
        private void resetButton_Click(object sender, EventArgs e)
        {
            //Reset form
            procWindText.Text = "0";



            //DOF 1
            fltAxis1aDof1Button.ForeColor = fltAxis2aDof1Button.ForeColor = fltAxis3aDof1Button.ForeColor = fltAxis4aDof1Button.ForeColor = fltAxis5aDof1Button.ForeColor = fltAxis6aDof1Button.ForeColor = fltAxis7aDof1Button.ForeColor = fltAxis8aDof1Button.ForeColor = System.Drawing.Color.Black;
            // DOF 2 row of flt buttons. C# evaluates a chained assignment from right to left, so
            // Color.Black is assigned to the axis 8 button first and axis 1 last. Each property
            // still receives Black itself, not a value read back from its neighbour.
            fltAxis1aDof2Button.ForeColor = fltAxis2aDof2Button.ForeColor = fltAxis3aDof2Button.ForeColor = fltAxis4aDof2Button.ForeColor = fltAxis5aDof2Button.ForeColor = fltAxis6aDof2Button.ForeColor = fltAxis7aDof2Button.ForeColor = fltAxis8aDof2Button.ForeColor = System.Drawing.Color.Black;
            // DOF 3 row. Color is a struct, so each button stores its own copy of Black, and
            // changing one button's color later does not affect the others.
            fltAxis1aDof3Button.ForeColor = fltAxis2aDof3Button.ForeColor = fltAxis3aDof3Button.ForeColor = fltAxis4aDof3Button.ForeColor = fltAxis5aDof3Button.ForeColor = fltAxis6aDof3Button.ForeColor = fltAxis7aDof3Button.ForeColor = fltAxis8aDof3Button.ForeColor = System.Drawing.Color.Black;
            // DOF 4 row. The black fore color is reset apart from the "✱" text further down, so a
            // button whose color was changed is returned to black even if its text was never
            // changed.
            fltAxis1aDof4Button.ForeColor = fltAxis2aDof4Button.ForeColor = fltAxis3aDof4Button.ForeColor = fltAxis4aDof4Button.ForeColor = fltAxis5aDof4Button.ForeColor = fltAxis6aDof4Button.ForeColor = fltAxis7aDof4Button.ForeColor = fltAxis8aDof4Button.ForeColor = System.Drawing.Color.Black;
            // DOF 5 row of flt buttons, all eight axes, returned to the black fore color.
            fltAxis1aDof5Button.ForeColor = fltAxis2aDof5Button.ForeColor = fltAxis3aDof5Button.ForeColor = fltAxis4aDof5Button.ForeColor = fltAxis5aDof5Button.ForeColor = fltAxis6aDof5Button.ForeColor = fltAxis7aDof5Button.ForeColor = fltAxis8aDof5Button.ForeColor = System.Drawing.Color.Black;
            // DOF 6 row, the last one. Six rows of eight buttons come to 48 flt buttons reset to
            // black, and the same 48 buttons get "✱" as their text in the block below.
            fltAxis1aDof6Button.ForeColor = fltAxis2aDof6Button.ForeColor = fltAxis3aDof6Button.ForeColor = fltAxis4aDof6Button.ForeColor = fltAxis5aDof6Button.ForeColor = fltAxis6aDof6Button.ForeColor = fltAxis7aDof6Button.ForeColor = fltAxis8aDof6Button.ForeColor = System.Drawing.Color.Black;



            //DOF 1
            fltAxis1aDof1Button.Text = fltAxis2aDof1Button.Text = fltAxis3aDof1Button.Text = fltAxis4aDof1Button.Text = fltAxis5aDof1Button.Text = fltAxis6aDof1Button.Text = fltAxis7aDof1Button.Text = fltAxis8aDof1Button.Text = "✱";
            //DOF 2
            fltAxis1aDof2Button.Text = fltAxis2aDof2Button.Text = fltAxis3aDof2Button.Text = fltAxis4aDof2Button.Text = fltAxis5aDof2Button.Text = fltAxis6aDof2Button.Text = fltAxis7aDof2Button.Text = fltAxis8aDof2Button.Text = "✱";
            //DOF 3
            fltAxis1aDof3Button.Text = fltAxis2aDof3Button.Text = fltAxis3aDof3Button.Text = fltAxis4aDof3Button.Text = fltAxis5aDof3Button.Text = fltAxis6aDof3Button.Text = fltAxis7aDof3Button.Text = fltAxis8aDof3Button.Text = "✱";
            //DOF 4
            fltAxis1aDof4Button.Text = fltAxis2aDof4Button.Text = fltAxis3aDof4Button.Text = fltAxis4aDof4Button.Text = fltAxis5aDof4Button.Text = fltAxis6aDof4Button.Text = fltAxis7aDof4Button.Text = fltAxis8aDof4Button.Text = "✱";
            //DOF 5
            fltAxis1aDof5Button.Text = fltAxis2aDof5Button.Text = fltAxis3aDof5Button.Text = fltAxis4aDof5Button.Text = fltAxis5aDof5Button.Text = fltAxis6aDof5Button.Text = fltAxis7aDof5Button.Text = fltAxis8aDof5Button.Text = "✱";
            //DOF 6
            fltAxis1aDof6Button.Text = fltAxis2aDof6Button.Text = fltAxis3aDof6Button.Text = fltAxis4aDof6Button.Text = fltAxis5aDof6Button.Text = fltAxis6aDof6Button.Text = fltAxis7aDof6Button.Text = fltAxis8aDof6Button.Text = "✱";



            //DOF 1
            dirAxis1aDof1Panel.BackColor = dirAxis2aDof1Panel.BackColor = dirAxis3aDof1Panel.BackColor = dirAxis4aDof1Panel.BackColor = dirAxis5aDof1Panel.BackColor = dirAxis6aDof1Panel.BackColor = dirAxis7aDof1Panel.BackColor = dirAxis8aDof1Panel.BackColor = uncheckColor;
            // DOF 2 row of dir panels. Each panel's back color is set to the form's uncheckColor
            // value, so any panel showing another color goes back to the unchecked look.
            dirAxis1aDof2Panel.BackColor = dirAxis2aDof2Panel.BackColor = dirAxis3aDof2Panel.BackColor = dirAxis4aDof2Panel.BackColor = dirAxis5aDof2Panel.BackColor = dirAxis6aDof2Panel.BackColor = dirAxis7aDof2Panel.BackColor = dirAxis8aDof2Panel.BackColor = uncheckColor;
            // DOF 3 row. All eight panels in the row share one uncheckColor value, so changing
            // that field changes what every reset panel looks like.
            dirAxis1aDof3Panel.BackColor = dirAxis2aDof3Panel.BackColor = dirAxis3aDof3Panel.BackColor = dirAxis4aDof3Panel.BackColor = dirAxis5aDof3Panel.BackColor = dirAxis6aDof3Panel.BackColor = dirAxis7aDof3Panel.BackColor = dirAxis8aDof3Panel.BackColor = uncheckColor;
            // DOF 4 row of dir panels. Only BackColor is reset here; any other panel property
            // keeps whatever value it had.
            dirAxis1aDof4Panel.BackColor = dirAxis2aDof4Panel.BackColor = dirAxis3aDof4Panel.BackColor = dirAxis4aDof4Panel.BackColor = dirAxis5aDof4Panel.BackColor = dirAxis6aDof4Panel.BackColor = dirAxis7aDof4Panel.BackColor = dirAxis8aDof4Panel.BackColor = uncheckColor;
            // DOF 5 row, all eight axes, set to uncheckColor.
            dirAxis1aDof5Panel.BackColor = dirAxis2aDof5Panel.BackColor = dirAxis3aDof5Panel.BackColor = dirAxis4aDof5Panel.BackColor = dirAxis5aDof5Panel.BackColor = dirAxis6aDof5Panel.BackColor = dirAxis7aDof5Panel.BackColor = dirAxis8aDof5Panel.BackColor = uncheckColor;
            // DOF 6 row, the last one. With it, all 48 dir panels (eight axes times six rows) show
            // uncheckColor. The force and proc combos that follow are then set to "-" through the
            // same chained pattern.
            dirAxis1aDof6Panel.BackColor = dirAxis2aDof6Panel.BackColor = dirAxis3aDof6Panel.BackColor = dirAxis4aDof6Panel.BackColor = dirAxis5aDof6Panel.BackColor = dirAxis6aDof6Panel.BackColor = dirAxis7aDof6Panel.BackColor = dirAxis8aDof6Panel.BackColor = uncheckColor;



            //DOF 1
            forceAxis1aDof1Combo.Text = forceAxis2aDof1Combo.Text = forceAxis3aDof1Combo.Text = forceAxis4aDof1Combo.Text = forceAxis5aDof1Combo.Text = forceAxis6aDof1Combo.Text = forceAxis7aDof1Combo.Text = forceAxis8aDof1Combo.Text = "-";
            //DOF 2
            forceAxis1aDof2Combo.Text = forceAxis2aDof2Combo.Text = forceAxis3aDof2Combo.Text = forceAxis4aDof2Combo.Text = forceAxis5aDof2Combo.Text = forceAxis6aDof2Combo.Text = forceAxis7aDof2Combo.Text = forceAxis8aDof2Combo.Text = "-";
            //DOF 3
            forceAxis1aDof3Combo.Text = forceAxis2aDof3Combo.Text = forceAxis3aDof3Combo.Text = forceAxis4aDof3Combo.Text = forceAxis5aDof3Combo.Text = forceAxis6aDof3Combo.Text = forceAxis7aDof3Combo.Text = forceAxis8aDof3Combo.Text = "-";
            //DOF 4
            forceAxis1aDof4Combo.Text = forceAxis2aDof4Combo.Text = forceAxis3aDof4Combo.Text = forceAxis4aDof4Combo.Text = forceAxis5aDof4Combo.Text = forceAxis6aDof4Combo.Text = forceAxis7aDof4Combo.Text = forceAxis8aDof4Combo.Text = "-";
            //DOF 5
            forceAxis1aDof5Combo.Text = forceAxis2aDof5Combo.Text = forceAxis3aDof5Combo.Text = forceAxis4aDof5Combo.Text = forceAxis5aDof5Combo.Text = forceAxis6aDof5Combo.Text = forceAxis7aDof5Combo.Text = forceAxis8aDof5Combo.Text = "-";
            //DOF 6
            forceAxis1aDof6Combo.Text = forceAxis2aDof6Combo.Text = forceAxis3aDof6Combo.Text = forceAxis4aDof6Combo.Text = forceAxis5aDof6Combo.Text = forceAxis6aDof6Combo.Text = forceAxis7aDof6Combo.Text = forceAxis8aDof6Combo.Text = "-";



            //DOF 1
            procAxis1aDof1Combo.Text = procAxis2aDof1Combo.Text = procAxis3aDof1Combo.Text = procAxis4aDof1Combo.Text = procAxis5aDof1Combo.Text = procAxis6aDof1Combo.Text = procAxis7aDof1Combo.Text = procAxis8aDof1Combo.Text = "-";
            //DOF 2
            procAxis1aDof2Combo.Text = procAxis2aDof2Combo.Text = procAxis3aDof2Combo.Text = procAxis4aDof2Combo.Text = procAxis5aDof2Combo.Text = procAxis6aDof2Combo.Text = procAxis7aDof2Combo.Text = procAxis8aDof2Combo.Text = "-";
            //DOF 3
            procAxis1aDof3Combo.Text = procAxis2aDof3Combo.Text = procAxis3aDof3Combo.Text = procAxis4aDof3Combo.Text = procAxis5aDof3Combo.Text = procAxis6aDof3Combo.Text = procAxis7aDof3Combo.Text = procAxis8aDof3Combo.Text = "-";
            //DOF 4
            procAxis1aDof4Combo.Text = procAxis2aDof4Combo.Text = procAxis3aDof4Combo.Text = procAxis4aDof4Combo.Text = procAxis5aDof4Combo.Text = procAxis6aDof4Combo.Text = procAxis7aDof4Combo.Text = procAxis8aDof4Combo.Text = "-";
            //DOF 5
            procAxis1aDof5Combo.Text = procAxis2aDof5Combo.Text = procAxis3aDof5Combo.Text = procAxis4aDof5Combo.Text = procAxis5aDof5Combo.Text = procAxis6aDof5Combo.Text = procAxis7aDof5Combo.Text = procAxis8aDof5Combo.Text = "-";
            //DOF 6
            procAxis1aDof6Combo.Text = procAxis2aDof6Combo.Text = procAxis3aDof6Combo.Text = procAxis4aDof6Combo.Text = procAxis5aDof6Combo.Text = procAxis6aDof6Combo.Text = procAxis7aDof6Combo.Text = procAxis8aDof6Combo.Text = "-";
        }
    }
}
