/*
 * Builds the whole dialog in code with no designer layout: a centred white label above an OK
 * button and, unless type is 1, a Cancel button, each closing the dialog with its DialogResult.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace GameEngine
{
    /// <summary>
    /// A message box in the window's colours. Type 1 shows only the OK button; any other type also
    /// shows Cancel. ShowDialog returns OK or Cancel.
    /// </summary>
    public class messageBoxForm : Form
    {
        public Label label1;
        public Button button1;
        public Button button2;

        public messageBoxForm(int type, string okText, string cancelText, string text)
        {
            Text = "";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterScreen;
            MaximizeBox = MinimizeBox = ShowInTaskbar = false;
            BackColor = Color.FromArgb(47, 52, 70);
            ClientSize = new Size(360, 130);
            label1 = new Label { Text = text, ForeColor = Color.White, Location = new Point(12, 12), Size = new Size(336, 70), TextAlign = ContentAlignment.MiddleCenter };
            button1 = new Button { Text = okText, DialogResult = DialogResult.OK, BackColor = Color.Gainsboro, FlatStyle = FlatStyle.Flat, Size = new Size(100, 28) };
            button2 = new Button { Text = cancelText, DialogResult = DialogResult.Cancel, BackColor = Color.Gainsboro, FlatStyle = FlatStyle.Flat, Size = new Size(100, 28), Visible = type != 1 };
            // With type 1 the lone OK button is centred (130 + 100/2 = 180, half the 360 width);
            // otherwise OK at 70 and Cancel at 190 span 70 to 290 as a centred pair.
            button1.Location = new Point(type == 1 ? 130 : 70, 90);
            button2.Location = new Point(190, 90);
            Controls.AddRange(new Control[] { label1, button1, button2 });
            AcceptButton = button1;
            // When Cancel is hidden, Escape also maps to OK, so a type 1 box never returns Cancel.
            CancelButton = type == 1 ? button1 : button2;
        }
    }
}
