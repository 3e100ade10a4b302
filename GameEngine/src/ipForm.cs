/*
 * Builds the redirect-target dialog in code: an address box, a port box, and OK and Cancel
 * buttons.
 */
using System.Drawing;
using System.Windows.Forms;

namespace GameEngine
{
    /// <summary>
    /// Asks a redirect target: redirectForm reads ipBox and portBox when ShowDialog returns OK.
    /// </summary>
    public class ipForm : Form
    {
        public Label label1, label2;
        public TextBox ipBox, portBox;
        public Button button1, button2;

        public ipForm()
        {
            label1 = new Label { Bounds = new Rectangle(10, 15, 80, 20) };
            // The address starts as the loopback address and the port starts empty. Neither box is
            // checked here, so the caller gets whatever text was typed.
            ipBox = new TextBox { Bounds = new Rectangle(95, 12, 140, 20), Text = "127.0.0.1" };
            label2 = new Label { Bounds = new Rectangle(10, 45, 80, 20) };
            portBox = new TextBox { Bounds = new Rectangle(95, 42, 70, 20) };
            button1 = new Button { Bounds = new Rectangle(45, 80, 90, 28), DialogResult = DialogResult.OK };
            button2 = new Button { Bounds = new Rectangle(145, 80, 90, 28), DialogResult = DialogResult.Cancel };
            Controls.AddRange(new Control[] { label1, ipBox, label2, portBox, button1, button2 });

            // Enter returns OK and Escape returns Cancel. Either key closes the dialog through the
            // buttons' DialogResult.
            AcceptButton = button1;
            CancelButton = button2;
            ClientSize = new Size(245, 118);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = MinimizeBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
        }
    }
}
