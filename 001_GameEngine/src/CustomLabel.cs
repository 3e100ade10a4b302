using System.Drawing;
using System.Windows.Forms;

namespace GameEngine
{
    /// <summary>
    /// A double-buffered Label that wraps long text inside its bounds, drawn in OnPaint.
    /// </summary>
    public class CustomLabel : Label
    {
        public CustomLabel()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint, true);
            SetStyle(ControlStyles.OptimizedDoubleBuffer, true);
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            e.Graphics.DrawString(Text, Font, new SolidBrush(ForeColor), ClientRectangle);
        }
    }
}
