using System.Windows.Forms;

namespace GameEngine
{
    /// <summary>
    /// A double-buffered Label (a Label wraps long text inside its bounds).
    /// </summary>
    public class CustomLabel : Label
    {
        public CustomLabel()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint, true);
            SetStyle(ControlStyles.OptimizedDoubleBuffer, true);
        }
    }
}
