/*
 * Draws a WinForms panel as a button, entirely in OnPaint: a rounded or plain background in a
 * state color, then an optional border, a small rounded or round patch, an image and text. Mouse
 * move and leave toggle the hover flag, and SetActive sets the active flag; each calls Invalidate
 * so the next paint picks the matching colors and image. RoundedRect supplies the outlines shared
 * by the fill, the border and the patch.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace GameInput
{
    public class CustomButton : System.Windows.Forms.Panel
    {
        public Size fonSize { get; set; }
        public Color fonColor { get; set; }
        public Color fonActiveColor { get; set; }
        public Color HoverColor { get; set; }
        public Color ActiveColor { get; set; }
        public Color MainColor { get; set; }
        public override string Text { get; set; }
        public Point textPoint { get; set; }
        public Point imagePoint { get; set; }
        public Point fonPoint { get; set; }
        public bool autoTextPoint { get; set; }
        public bool Border { get; set; } = false;
        public bool fonRect { get; set; } = false;
        public bool fonCircle { get; set; } = false;
        public Image butImage { get; set; } = null;
        public Image butActiveImage { get; set; } = null;
        public Size imgSize { get; set; } = new Size(14,14);
        public int Radius { get; set; } = 0;

        private bool mouseHover = false;

        public bool active = false;

        public void Init()
        {   
        }

        /// <summary>
        /// Each corner arc sits in a square of side 2*radius, and the arcs run clockwise from top
        /// left; CloseFigure then joins them with straight edges. For bounds (0,0,99,29) with
        /// radius 5, the arc squares sit at (0,0), (89,0), (89,19) and (0,19).
        /// </summary>
        public static GraphicsPath RoundedRect(System.Drawing.Rectangle bounds, int radius)
        {
            var diameter = radius * 2;
            var size = new Size(diameter, diameter);
            var arc = new System.Drawing.Rectangle(bounds.Location, size);

            var path = new GraphicsPath();

            // With no radius the arc squares would be empty, so the path is just the bounds
            // rectangle.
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
            e.Graphics.SmoothingMode = SmoothingMode.HighQuality;

            // One pixel is taken off each size so the border's right and bottom edges stay inside
            // the panel: 100x30 gives a 0..99 by 0..29 outline.
            var rect = new System.Drawing.Rectangle(0, 0, Width - 1, Height - 1);

            using (GraphicsPath path = RoundedRect(rect, Radius))
            {
                // Active wins over hover, and hover wins over the main color.
                using (Brush brush = new SolidBrush(active ? ActiveColor : mouseHover ? HoverColor : MainColor))
                    e.Graphics.FillPath(brush, path);
            }

            if (Border) {

                using (GraphicsPath path = RoundedRect(rect, Radius))
                {
                    using (Pen pen = new Pen(Color.FromArgb(66, 73, 97)))
                        e.Graphics.DrawPath(pen, path);
                }
            }

            if (fonRect)
            {
                // This local hides the fonRect property, and the patch uses a fixed corner radius
                // of 4 rather than Radius.
                var fonRect = new System.Drawing.Rectangle(fonPoint.X, fonPoint.Y, fonSize.Width, fonSize.Height);

                using (GraphicsPath path = RoundedRect(fonRect, 4))
                {
                    using (Brush brush = new SolidBrush(active ? fonActiveColor : fonColor))
                        e.Graphics.FillPath(brush, path);
                }
            }

            if (fonCircle) {

                using (Brush brush = new SolidBrush(active ? fonActiveColor : fonColor))
                    e.Graphics.FillEllipse(brush, fonPoint.X, fonPoint.Y, fonSize.Width, fonSize.Height);
            }

            // Nothing is drawn unless both images are set.
            if (butImage != null && butActiveImage != null)
            {
                System.Drawing.Rectangle imgRect = new System.Drawing.Rectangle(imagePoint.X, imagePoint.Y, imgSize.Width, imgSize.Height);
                e.Graphics.DrawImage(active ? butActiveImage : butImage, imgRect);
            }

            if (autoTextPoint) {

                SizeF textSize = e.Graphics.MeasureString(Text, Font);

                // Centers the text: on a 100 wide panel, text 40 wide starts at x = 50 - 20 = 30.
                // This overwrites any textPoint set by hand on every paint.
                textPoint = new Point((int)(Width / 2 - textSize.Width / 2), (int)(Height / 2 - textSize.Height / 2));
            }

            using (Brush brush = new SolidBrush(ForeColor))
                e.Graphics.DrawString(Text, Font, brush, textPoint);


            // Called last, so Paint event handlers draw over the custom drawing.
            base.OnPaint(e);
        }

        /// <summary>
        /// Setting the public active field directly skips the repaint this method triggers.
        /// </summary>
        public void SetActive(bool active) {

            this.active = active;

            Invalidate();
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            // Only the first move after entering repaints, not every move.
            if (!mouseHover)
            {
                mouseHover = true;

                Invalidate();
            }

            base.OnMouseMove(e);
        }

        protected override void OnMouseLeave(EventArgs e)
        {
            // Leaving always clears the hover state and repaints.
            mouseHover = false;

            Invalidate();

            base.OnMouseLeave(e);
        }


    }
}
