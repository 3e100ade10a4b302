using System.Drawing;
using System.Windows.Forms;

namespace GameEngine
{
    /// <summary>
    /// A tab page in the window's dark background colour.
    /// </summary>
    public class CustomTabPage : TabPage
    {
        public CustomTabPage()
        {
            BackColor = Color.FromArgb(47, 52, 70);
            ForeColor = Color.FromArgb(161, 165, 181);
            SetStyle(ControlStyles.OptimizedDoubleBuffer, true);
        }
    }
}
