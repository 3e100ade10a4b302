/*
 * An owner-drawn, non-editable combo box. DrawItem paints each list entry with a blue background
 * when selected and white otherwise, in red when its index is in redIndexes. OnPaint draws the
 * closed control itself: a white rounded rectangle, the current text at x 10, red when the
 * selected index is listed, and the strel image near the right edge. SetRedColors replaces the red
 * index list and repaints.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace GameEngine
{
    public class CustomComboBox : ComboBox
    {
        /// <summary>
        /// Used only as the StringFormat alignment in DrawItem; the closed control's text in
        /// OnPaint is always drawn at a fixed x.
        /// </summary>
        [Description("String Alignment"),
        Category("CustomFonts"),
        DefaultValue(typeof(StringAlignment), "Center")]
        public StringAlignment TextAlign
        {
            get
            {
                return _textAlign;
            }
            set
            {
                _textAlign = value;
            }
        }

        /// <summary>
        /// Shifts each item's text rectangle down by this many pixels in DrawItem only.
        /// </summary>
        [Description("When using a non-centered TextAlign, you may want to use TextYOffset to manually center the Item text."),
        Category("CustomFonts"),
        DefaultValue(typeof(int), "0")]
        public int TextYOffset
        {
            get
            {
                return _textYOffset;
            }
            set
            {
                _textYOffset = value;
            }
        }

        public Image strel { get; set; }
        public int radius { get; set; }
        private StringAlignment _textAlign = StringAlignment.Center;
        private int _textYOffset = 0;

         
        
        /// <summary>
        /// Starts empty; SetRedColors stores the caller's list by reference, so later changes to it
        /// show up only on the next repaint.
        /// </summary>
        private List<int> redIndexes = new List<int>();

        public CustomComboBox()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint, true);
            SetStyle(ControlStyles.OptimizedDoubleBuffer, true);
            SetStyle(ControlStyles.UserPaint, true);

            // Owner-draw mode is what makes the DrawItem and MeasureItem handlers run;
            // DropDownList removes the editable text box.
            DrawMode = DrawMode.OwnerDrawVariable;
            DropDownStyle = ComboBoxStyle.DropDownList;
            DrawItem += new DrawItemEventHandler(ComboBox_DrawItem);
            // The MeasureItem handler is empty, so each item keeps the height the event supplies.
            MeasureItem += new MeasureItemEventHandler(ComboBox_MeasureItem);
        }

        public void SetRedColors(List<int> redIndexes)
        {
            this.redIndexes = redIndexes;
            // Refresh repaints immediately so the new red entries appear at once.
            Refresh();
        }


        private void ComboBox_DrawItem(object sender, DrawItemEventArgs e)
        {
            // Index is -1 when there is no item to draw.
            if (e.Index < 0)
                return;

            if (e.Bounds.Y == 3)// это костыль
                return;

            using StringFormat sf = new StringFormat();
            sf.LineAlignment = StringAlignment.Center;
            sf.Alignment = _textAlign;

            using Brush foreBrush = new SolidBrush(ForeColor);
            // Alias that the selected branch swaps for the shared system brush; only foreBrush is
            // disposed by its using.
            Brush brush = foreBrush;

            if ((e.State & DrawItemState.Selected) == DrawItemState.Selected)
            {
                brush = SystemBrushes.HighlightText;
                using (Brush selected = new SolidBrush(Color.FromArgb(0, 123, 248)))
                    e.Graphics.FillRectangle(selected, e.Bounds);
            }
            else
                e.Graphics.FillRectangle(Brushes.White, e.Bounds);

            // Red takes precedence over the selection text color, so a listed item stays red even
            // on the blue highlight.
            e.Graphics.DrawString(
                Items[e.Index].ToString(),
                Font,
                (redIndexes.Contains(e.Index)) ? Brushes.Red : brush,
                new RectangleF(e.Bounds.X, e.Bounds.Y + _textYOffset, e.Bounds.Width, e.Bounds.Height),
                sf);

        }

        private void ComboBox_MeasureItem(object sender, MeasureItemEventArgs e)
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
            this.SelectionLength = 0;

            e.Graphics.SmoothingMode = SmoothingMode.HighQuality;

            Rectangle r = new Rectangle(0, 0, Width-1, Height-1);

            // Same corner logic as in the other controls, with radius taken from the radius
            // property (0 gives square corners).
            using (GraphicsPath path = RoundedRect(r, radius))
            {
                using (Brush brush = new SolidBrush(Color.White))
                    e.Graphics.FillPath(brush, path);
            }


            using Brush textBrush = new SolidBrush(ForeColor);

            // The height of one letter in the current font is used for vertical centering: with
            // Height 24 and a letter height of 15, y is 12 - 7.5 + 1 = 5.5.
            SizeF size = e.Graphics.MeasureString("А", Font);

            e.Graphics.DrawString(Text, Font, (redIndexes.Contains(SelectedIndex))? Brushes.Red : textBrush, 10, Height / 2 - size.Height / 2 + 1);

            // The arrow image is drawn at its own size, 15 pixels from the right edge and
            // vertically centered.
            e.Graphics.DrawImage(strel, Width - 15, Height / 2 - strel.Height/2, strel.Width, strel.Height);

            // Called after the custom drawing, so Paint event handlers draw on top.
            base.OnPaint(e);
        }

    }

}
