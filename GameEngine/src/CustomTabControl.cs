using System.Windows.Forms;

namespace GameEngine
{
    /// <summary>
    /// A TabControl whose pages are switched from code. Fixed sizing lets ItemSize (0, 1) hide the
    /// tab headers.
    /// </summary>
    public class CustomTabControl : TabControl
    {
        public CustomTabControl()
        {
            SizeMode = TabSizeMode.Fixed;
            Appearance = TabAppearance.FlatButtons;
        }
    }
}
