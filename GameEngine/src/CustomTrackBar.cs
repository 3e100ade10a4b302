/*
 * Maps between Value and the thumb's pixel position both ways: ThumbX turns Value into an x for
 * painting, and SetFromMouse turns a mouse x back into Value. Every change goes through the Value
 * setter, which clamps, repaints and raises ValueChanged. Minimum and Maximum are plain properties
 * that do not re-clamp Value, so Init is needed after either is changed.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace GameEngine
{
    /// <summary>
    /// A slider drawn entirely in OnPaint: a rounded line with a filled part up to the thumb.
    /// Dragging or clicking moves the thumb; ValueChanged fires on every change of Value and
    /// TrackMouseUp when the mouse is released after a drag.
    /// </summary>
    public class CustomTrackBar : Control
    {
        public delegate void TrackEventHandler();
        public event TrackEventHandler ValueChanged;
        public event TrackEventHandler TrackMouseUp;

        public int Minimum { get; set; } = 0;
        public int Maximum { get; set; } = 100;
        private static readonly Color lineColor = Color.FromArgb(66, 73, 97), fillColor = Color.FromArgb(0, 123, 248);

        private int value = 0;
        private bool mouseDown = false;
        /// <summary>
        /// Thumb diameter in pixels. The line runs from thumb / 2 to Width - thumb / 2, so the
        /// thumb's centre can reach both ends and the thumb stays inside the control.
        /// </summary>
        private const int thumb = 14;

        public CustomTrackBar()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint, true);
            SetStyle(ControlStyles.OptimizedDoubleBuffer, true);
            SetStyle(ControlStyles.UserPaint, true);
            SetStyle(ControlStyles.Selectable, true);
        }

        /// <summary>
        /// Puts Value back inside Minimum..Maximum once both are set.
        /// </summary>
        public void Init()
        {
            value = Math.Max(Minimum, Math.Min(Maximum, value));
            Invalidate();
        }

        /// <summary>
        /// Values outside Minimum..Maximum are clamped, as a TrackBar would refuse them.
        /// </summary>
        public int Value
        {
            get { return value; }
            set
            {
                int v = Math.Max(Minimum, Math.Min(Maximum, value));
                // Returns early when the clamped value is unchanged, so dragging within one step
                // or past an end raises no repeated ValueChanged.
                if (v == this.value) return;
                this.value = v;
                Invalidate();
                ValueChanged?.Invoke();
            }
        }

        private int ThumbX()
        {
            // The travel is Width - thumb. For Width 114, Minimum 0, Maximum 100 and value 50: 100
            // * 50 / 100 = 50. The long cast keeps the product from overflowing int on wide
            // ranges, and equal limits give 0 instead of a division by zero.
            return Maximum == Minimum ? 0 : (int)((long)(Width - thumb) * (value - Minimum) / (Maximum - Minimum));
        }

        private void SetFromMouse(int x)
        {
            // Inverse of ThumbX; half the thumb is taken off so the pointer lands on the thumb's
            // centre. For Width 114 and x 57: 50 * 100 / 100 = 50. Points beyond either end are
            // clamped by the setter, and a control no wider than the thumb is left unchanged.
            if (Width > thumb)
                Value = Minimum + (int)Math.Round((double)(x - thumb / 2) * (Maximum - Minimum) / (Width - thumb));
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            e.Graphics.SmoothingMode = SmoothingMode.HighQuality;
            int y = Height / 2, x = ThumbX();
            Color fill = Enabled ? fillColor : Color.Gray;
            using (GraphicsPath gp = CustomButton.RoundedRect(new Rectangle(thumb / 2, y - 2, Width - thumb, 4), 2))
                e.Graphics.FillPath(new SolidBrush(lineColor), gp);
            // The filled part spans x pixels from thumb / 2, so it ends under the thumb's centre;
            // at the left end nothing is filled.
            if (x > 0)
                using (GraphicsPath gp = CustomButton.RoundedRect(new Rectangle(thumb / 2, y - 2, x, 4), 2))
                    e.Graphics.FillPath(new SolidBrush(fill), gp);
            e.Graphics.FillEllipse(Brushes.White, x, y - thumb / 2, thumb - 1, thumb - 1);
            e.Graphics.DrawEllipse(new Pen(fill, 2), x + 1, y - thumb / 2 + 1, thumb - 3, thumb - 3);
            base.OnPaint(e);
        }

        protected override void OnEnabledChanged(EventArgs e)
        {
            Invalidate();
            base.OnEnabledChanged(e);
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Left)
            {
                // Takes focus, as the Selectable style allows.
                Focus();
                mouseDown = true;
                SetFromMouse(e.X);
            }
            base.OnMouseDown(e);
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            if (mouseDown)
                SetFromMouse(e.X);
            base.OnMouseMove(e);
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            if (mouseDown)
            {
                // mouseDown is set only by a left press, so TrackMouseUp fires once per left
                // press, even for a click without a move.
                mouseDown = false;
                TrackMouseUp?.Invoke();
            }
            base.OnMouseUp(e);
        }
    }
}
