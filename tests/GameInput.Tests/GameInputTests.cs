/*
 * Tests two parts of GameInput. Language.Load reads a named .ini file from a directory into the
 * class's public string fields. A missing key makes it throw InvalidOperationException, and the
 * fields it had not reached stay null. CustomButton picks its fill colour in this order:
 * ActiveColor, then HoverColor, then MainColor.
 */
using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using GameInput;
using Xunit;

public class GameInputTests
{
    /// <summary>
    /// English.ini is read from this folder and NoPitch.ini is written to it, so the language files
    /// must be copied beside the test binary.
    /// </summary>
    static readonly string dir = Application.StartupPath;

    [Fact]
    public void LoadFillsEveryFieldFromItsOwnLine()
    {
        // The example's file: every field set, and no two alike, so no key was read from another
        // key's line (e.g. Dir from the Dir_ToolTip line).
        var lang = new Language(dir);
        lang.Load("English");

        // Reads every public field by reflection, and the cast requires each one to be a string;
        // the count of 48 fails if a field is added or removed.
        var values = typeof(Language).GetFields().Select(f => (string)f.GetValue(lang)).ToList();
        Assert.Equal(48, values.Count);
        Assert.DoesNotContain(null, values);
        // The distinct count equals the total only if no two fields received the same text.
        Assert.Equal(values.Count, values.Distinct().Count());
        Assert.Equal("Direction", lang.Dir);
        Assert.Equal("Fast", lang.Fast);
        Assert.Equal("Save preset", lang.SavePreset);
    }

    [Fact]
    public void MissingKeyStopsTheLoadPartway()
    {
        // Copies English.ini but drops every line that starts with "$Pitch".
        File.WriteAllLines(Path.Combine(dir, "NoPitch.ini"), File.ReadAllLines(Path.Combine(dir, "English.ini")).Where(l => !l.StartsWith("$Pitch")));
        var lang = new Language(dir);

        Assert.Throws<InvalidOperationException>(() => lang.Load("NoPitch"));
        // Fields before Pitch are filled, while Pitch and Version stay null, so loading stops at
        // the first missing key and leaves the fields already set.
        Assert.Equal("Save the mode", lang.SaveMode_ToolTip);
        Assert.Null(lang.Pitch);
        Assert.Null(lang.Version);
    }

    class TestButton : CustomButton
    {
        /// <summary>
        /// Calls the protected handlers directly, so no real mouse or visible window is needed.
        /// </summary>
        public void Hover() => OnMouseMove(new MouseEventArgs(MouseButtons.None, 0, 1, 1, 0));
        public void Out() => OnMouseLeave(EventArgs.Empty);
        /// <summary>
        /// Renders the control offscreen and samples its centre pixel, (20,10) for a 40×20 button.
        /// </summary>
        public Color Fill()
        {
            using (var bmp = new Bitmap(Width, Height))
            {
                DrawToBitmap(bmp, new Rectangle(0, 0, Width, Height));
                return bmp.GetPixel(Width / 2, Height / 2);
            }
        }
    }

    [Fact]
    public void ActiveOutranksHoverWhichOutranksMain()
    {
        var button = new TestButton { Size = new Size(40, 20), MainColor = Color.Red, HoverColor = Color.Lime, ActiveColor = Color.Blue };

        Assert.Equal(Color.Red.ToArgb(), button.Fill().ToArgb());
        button.Hover();
        Assert.Equal(Color.Lime.ToArgb(), button.Fill().ToArgb());
        button.SetActive(true);
        Assert.Equal(Color.Blue.ToArgb(), button.Fill().ToArgb());
        // With active cleared while the button is still hovered, leaving it must fall back to
        // MainColor.
        button.SetActive(false);
        button.Out();
        Assert.Equal(Color.Red.ToArgb(), button.Fill().ToArgb());
    }
}
