/*
 * A CheckBox that lets the base class draw first, then covers the left edge with a square, light
 * rounded box sized to the control height. When Checked, a blue 11×11 rounded square is drawn
 * inside that box.
 */
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace GameEngine
{
    public class CustomCheckBox : System.Windows.Forms.CheckBox
    {
        public CustomCheckBox()
        {

        }

        public static GraphicsPath RoundedRect(Rectangle bounds, int radius)
        {
            int diameter = radius * 2;
            Size size = new Size(diameter, diameter);
            Rectangle arc = new Rectangle(bounds.Location, size);
            GraphicsPath path = new GraphicsPath();

            if (radius == 0)
            {
                path.AddRectangle(bounds);
                return path;
            }

            // top left arc  
            path.AddArc(arc, 180, 90);

            // top right arc  
            arc.X = bounds.Right - diameter;
            path.AddArc(arc, 270, 90);

            // bottom right arc  
            arc.Y = bounds.Bottom - diameter;
            path.AddArc(arc, 0, 90);

            // bottom left arc 
            arc.X = bounds.Left;
            path.AddArc(arc, 90, 90);

            path.CloseFigure();
            return path;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);

            e.Graphics.SmoothingMode = SmoothingMode.HighQuality;

            // The box is square with side Height-1, anchored at the left edge, so its size follows
            // the control height.
            Rectangle r = new Rectangle(0, 0, Height - 1, Height - 1);

            using (GraphicsPath path = RoundedRect(r, 3))
            {
                using (Brush brush = new SolidBrush(Color.FromArgb(238, 242, 243)))
                    e.Graphics.FillPath(brush, path);
            }

            if (Checked)
            {
                // The inner mark has a fixed size and position: at Height 17 the box spans 0 to 16
                // and the mark 3 to 14, leaving margins of 3 and 2.
                Rectangle r2 = new Rectangle(3, 3, 11, 11);

                using (GraphicsPath path = RoundedRect(r2, 3))
                {
                    using (Brush brush = new SolidBrush(Color.FromArgb(0, 123, 248)))
                        e.Graphics.FillPath(brush, path);
                }
            }
        }
    }
}
