/*
 * Builds the preset-name dialog in code: a label, one text box and two buttons. The caller reads
 * presetNameText after ShowDialog returns.
 */
using System.Drawing;
using System.Windows.Forms;

namespace GameEngine
{
    /// <summary>
    /// Asks a preset's name (used as its file name).
    /// </summary>
    public class createPresetsForm : Form
    {
        public Label label1;
        public TextBox presetNameText;
        public Button button1, button2;

        public createPresetsForm()
        {
            label1 = new Label { Bounds = new Rectangle(10, 12, 280, 20) };
            presetNameText = new TextBox { Bounds = new Rectangle(10, 35, 280, 20) };
            // The DialogResult values make a click close the dialog and return OK or Cancel
            // without any click handler.
            button1 = new Button { Bounds = new Rectangle(100, 70, 90, 28), DialogResult = DialogResult.OK };
            button2 = new Button { Bounds = new Rectangle(200, 70, 90, 28), DialogResult = DialogResult.Cancel };
            Controls.AddRange(new Control[] { label1, presetNameText, button1, button2 });

            // Enter acts as OK and Escape as Cancel, so either key ends the dialog.
            AcceptButton = button1;
            CancelButton = button2;
            ClientSize = new Size(300, 108);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = MinimizeBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
        }
    }
}
