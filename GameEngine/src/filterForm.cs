/*
 * Builds the filter dialog in code as eight rows. Each row is a label, a text box, a track bar and
 * a reset button, and the text box and track bar of a row are wired to each other.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace GameEngine
{
    /// <summary>
    /// The filter values of one grid cell: smoothing, smoothing sim, non-linear, dead zone,
    /// anti-roll and to-zero (level, time, interval). Each text box and its track bar follow each
    /// other; a text above the track's maximum is kept, the track stops at its end. mainForm reads
    /// the text boxes when ShowDialog returns OK.
    /// </summary>
    public class filterForm : Form
    {
        public TextBox smoothingText, smoothingSimText, nonlinearText, deathzoneText, antirollText, deathToZero, deathToZeroTime, deathToZeroInterval;
        public TrackBar smoothingTrack, smoothingSimTrack, nonlinearTrack, deathzoneTrack, antirollTrack, deathToZeroTrack, deathToZeroTimeTrack, deathToZeroIntervalTrack;
        public Label label1, label2, label3, label4, label5, label45;
        public Button button1, button2, button3, button4, button5, button6, button7, button8, clearSmoothingButton, clearSimSmoothingButton;

        /// <summary>
        /// The text boxes and track bars in the same row order, so index i pairs a box with its
        /// track.
        /// </summary>
        TextBox[] texts;
        TrackBar[] tracks;
        /// <summary>
        /// Set while a typed value moves its track, so the track's ValueChanged does not write back
        /// over the text. Example: typing 7000 into the time box moves the track to 5000 but leaves
        /// the text at 7000.
        /// </summary>
        bool fromText = false;

        public filterForm()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Row i sits at y = 12 + 36·i. The to-zero time and interval tracks end at 5000 and the
        /// others at 100. Text that is not a number leaves its track where it is.
        /// </summary>
        private void InitializeComponent()
        {
            texts = new TextBox[] { smoothingText = new TextBox(), smoothingSimText = new TextBox(), nonlinearText = new TextBox(), deathzoneText = new TextBox(),
                antirollText = new TextBox(), deathToZero = new TextBox(), deathToZeroTime = new TextBox(), deathToZeroInterval = new TextBox() };
            tracks = new TrackBar[] { smoothingTrack = new TrackBar(), smoothingSimTrack = new TrackBar(), nonlinearTrack = new TrackBar(), deathzoneTrack = new TrackBar(),
                antirollTrack = new TrackBar(), deathToZeroTrack = new TrackBar(), deathToZeroTimeTrack = new TrackBar(), deathToZeroIntervalTrack = new TrackBar() };
            Button[] clears = { clearSmoothingButton = new Button(), clearSimSmoothingButton = new Button(), button3 = new Button(), button4 = new Button(),
                button5 = new Button(), button6 = new Button(), button7 = new Button(), button8 = new Button() };
            // The to-zero label stands for its three rows (level, time, interval).
            Label[] labels = { label45 = new Label(), label5 = new Label(), label1 = new Label(), label2 = new Label(), label3 = new Label(), label4 = new Label() };
            int[] maximums = { 100, 100, 100, 100, 100, 100, 5000, 5000 };

            for (int i = 0; i < texts.Length; i++)
            {
                TextBox text = texts[i];
                TrackBar track = tracks[i];
                int y = 12 + i * 36;
                if (i < labels.Length)
                {
                    labels[i].Bounds = new Rectangle(10, y + 3, 150, 20);
                    Controls.Add(labels[i]);
                }
                text.Bounds = new Rectangle(165, y, 55, 20);
                text.Text = "0";
                track.Bounds = new Rectangle(225, y - 2, 260, 30);
                track.Maximum = maximums[i];
                track.TickStyle = TickStyle.None;
                clears[i].Bounds = new Rectangle(490, y - 2, 85, 25);
                text.TextChanged += (s, e) =>
                {
                    int v;
                    if (int.TryParse(text.Text, out v))
                    {
                        fromText = true;
                        track.Value = Math.Max(track.Minimum, Math.Min(track.Maximum, v));
                        fromText = false;
                    }
                };
                track.ValueChanged += (s, e) => { if (!fromText) text.Text = track.Value.ToString(); };
                clears[i].Click += (s, e) => text.Text = "0";
                Controls.AddRange(new Control[] { text, track, clears[i] });
            }

            button1 = new Button { Bounds = new Rectangle(385, 308, 90, 28), DialogResult = DialogResult.OK };
            button2 = new Button { Bounds = new Rectangle(485, 308, 90, 28), DialogResult = DialogResult.Cancel };
            Controls.AddRange(new Control[] { button1, button2 });

            AcceptButton = button1;
            CancelButton = button2;
            ClientSize = new Size(587, 346);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = MinimizeBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
        }
    }
}
