/*
 * A Panel that paints itself as a flat button: a rounded background, an optional border, an
 * optional rectangle or circle backdrop, an optional image and the text. The mouse overrides
 * update private hover and pressed flags and call Invalidate, and SetActive does the same for the
 * active flag. OnPaint reads those three flags to pick colors and images on every repaint. Layout
 * either centers the image and text as a group, with the point properties as extra offsets, or
 * uses those points as absolute positions.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Text;
using System.Windows.Forms;

namespace GameEngine
{
    public class CustomButton : Panel
    {

        public bool Border { get; set; } = false;
        public bool fonRect { get; set; } = false;
        public bool fonCircle { get; set; } = false;

        public Size fonSize { get;  set; }
        public Color fonColor { get; set; }
        public Color fonActiveColor { get; set; }
        public Color HoverColor { get;  set; }
        public Color ActiveHoverColor { get;  set; }
        public Color MouseDownColor { get;  set; }
        public Color ActiveColor { get;  set; }
        public Color MainColor { get;  set; }

        public Point textPoint { get; set; }
        public Point imagePoint { get; set; }
        public Point fonPoint { get; set; }

        public Image butImage { get; set; } = null;
        public Image butActiveImage { get; set; } = null;

        public Size imageSize { get; set; } = new Size(10, 10);
        public int Radius { get; set; } = 0;

        public bool autoTextPoint { get; set; }

        private bool mouseHover = false;
        private bool mouseDown = false;
        /// <summary>
        /// Public field: assigning it directly does not repaint; SetActive also calls Invalidate.
        /// </summary>
        public bool active = false;

        /// <summary>
        /// Recomputed at the start of each layout step in OnPaint and only read there.
        /// </summary>
        Point fonLocation;
        Point textLocation;
        Point imageLocation;

        public CustomButton()
        {
            // Together these flags make painting happen in WM_PAINT into an off-screen buffer,
            // which avoids flicker on the frequent repaints from mouse movement.
            SetStyle(ControlStyles.AllPaintingInWmPaint, true);
            SetStyle(ControlStyles.OptimizedDoubleBuffer, true);
        }

        public void Init()
        {
        }


        /// <summary>
        /// Builds a path from four quarter arcs of diameter 2×radius placed in the corners and
        /// joined by CloseFigure. For bounds (0,0,99,39) and radius 5, the 10×10 arc boxes sit at
        /// (0,0), (89,0), (89,29) and (0,29). A radius of 0 returns a plain rectangle path.
        /// </summary>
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
            e.Graphics.SmoothingMode = SmoothingMode.HighQuality;
            // Width-1 and Height-1 keep the right and bottom edges of the border pen inside the
            // client area.
            Rectangle r = new Rectangle(0, 0, Width - 1, Height - 1);



            //draw backgrond
            using (GraphicsPath gp = RoundedRect(r, Radius))
            {
                Color back;
                // Priority order: an active button ignores mouseDown and only switches between
                // ActiveHoverColor and ActiveColor; an inactive one prefers MouseDownColor over
                // HoverColor over MainColor.
                if (active)
                {
                    if (mouseHover)
                        back = ActiveHoverColor;
                    else
                        back = ActiveColor;
                }
                else
                {
                    if (mouseDown)
                        back = MouseDownColor;
                    else
                    {
                        if (mouseHover)
                            back = HoverColor;
                        else
                            back = MainColor;
                    }
                }

                using (Brush brush = new SolidBrush(back))
                    e.Graphics.FillPath(brush, gp);
            }

            fonLocation = new Point();
            textLocation = new Point();
            imageLocation = new Point();

            if (autoTextPoint)
            {
                //measure text
                SizeF textSize = e.Graphics.MeasureString(Text, Font);

                int spacing = 8;
                // The group width is the text width, plus 8 pixels of spacing and the image width
                // when an image is set. With Width 200, text 60 and image 20, totalSize is 88, the
                // image starts at x 56 and the text at 84, before offsets.
                int totalSize = (int)((butImage == null)?(textSize.Width):(textSize.Width + spacing + imageSize.Width));

                //get graphics points
                if(butImage==null)
                    textLocation = new Point(Width / 2 - totalSize / 2 + textPoint.X, (int)(Height / 2 - textSize.Height / 2f + textPoint.Y));
                else
                {
                    textLocation = new Point(Width / 2 - totalSize / 2 + imageSize.Width + spacing + textPoint.X, (int)(Height / 2 - textSize.Height / 2f + textPoint.Y));
                    imageLocation = new Point(Width / 2 - totalSize / 2 + imagePoint.X, Height / 2 - imageSize.Height / 2 + imagePoint.Y);
                }
                // The backdrop is positioned relative to the image; without an image,
                // imageLocation stays (0,0), so fonPoint then acts as an absolute position.
                fonLocation = new Point(imageLocation.X + fonPoint.X, imageLocation.Y + fonPoint.Y);
            }
            else
            {
                // Manual mode: the three point properties are used unchanged as client
                // coordinates.
                fonLocation = new Point(fonPoint.X, fonPoint.Y);
                textLocation = new Point(textPoint.X, textPoint.Y);
                imageLocation = new Point(imagePoint.X, imagePoint.Y);
            }




            //draw border
            if (Border)
            {
                using (GraphicsPath gp = RoundedRect(r, Radius))
                {
                    // The border color is fixed here and not exposed as a property.
                    using (Pen pen = new Pen(Color.FromArgb(66, 73, 97)))
                        e.Graphics.DrawPath(pen, gp);
                }
            }

            //draw fon under image
            if (fonRect)
            {
                Rectangle fon = new Rectangle(fonLocation.X, fonLocation.Y, fonSize.Width, fonSize.Height);
                // The rectangular backdrop always uses a corner radius of 4, independent of
                // Radius.
                using (GraphicsPath fon_gp = RoundedRect(fon, 4))
                {
                    using (Brush brush = new SolidBrush(active ? fonActiveColor : fonColor))
                        e.Graphics.FillPath(brush, fon_gp);
                }
            }

            //draw round fon under image
            if (fonCircle)
            {
                using (Brush brush = new SolidBrush(active ? fonActiveColor : fonColor))
                    e.Graphics.FillEllipse(brush, fonLocation.X, fonLocation.Y, fonSize.Width, fonSize.Height);
            }

            //draw image; without an active image the normal one is drawn in both states
            if (butImage != null)
            {
                Rectangle imageRect = new Rectangle(imageLocation.X, imageLocation.Y, imageSize.Width, imageSize.Height);
                e.Graphics.DrawImage((active && butActiveImage != null ? butActiveImage : butImage), imageRect);
            }

            //draw text
            using (Brush brush = new SolidBrush(ForeColor))
                e.Graphics.DrawString(Text, Font, brush, textLocation);

            // Called last, so handlers of the Paint event draw on top of the custom rendering.
            base.OnPaint(e); //Call the OnPaint method of the base class. 
        }

        public void SetActive(bool active)
        {
            this.active = active;
            Invalidate();
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            // Only affects the background of an inactive button, per the color priority above.
            mouseDown = true;
            this.Invalidate();
            base.OnMouseDown(e);
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            mouseDown = false;
            this.Invalidate();
            base.OnMouseUp(e);
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {

            // Repaints only on the first move after entering, not on every mouse move.
            if (!mouseHover)
            {
                mouseHover = true;
                Invalidate();
            }
            base.OnMouseMove(e);
        }

        protected override void OnMouseLeave(EventArgs e)
        {
            // Only hover is cleared here; mouseDown stays set until OnMouseUp.
            mouseHover = false;
            Invalidate();
            base.OnMouseLeave(e);
        }
    }
}
