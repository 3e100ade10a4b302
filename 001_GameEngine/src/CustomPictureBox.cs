using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace GameEngine
{
    /// <summary>
    /// A PictureBox clipped to a rounded rectangle of the given Radius.
    /// </summary>
    public class CustomPictureBox : PictureBox
    {
        public int Radius { get; set; } = 0;

        protected override void OnPaint(PaintEventArgs e)
        {
            if (Radius > 0)
                using (GraphicsPath gp = CustomButton.RoundedRect(new Rectangle(0, 0, Width - 1, Height - 1), Radius))
                {
                    e.Graphics.SmoothingMode = SmoothingMode.HighQuality;
                    e.Graphics.SetClip(gp);
                }
            base.OnPaint(e);
        }
    }
}
