/*
 * Demo entry point that builds one dark window with nine toggle buttons whose captions come from
 * the loaded language file.
 */
using System.Drawing;
using System.Windows.Forms;

namespace GameInput
{
    // Loads English.ini (copied beside the exe) and shows its strings on CustomButtons; a click
    // toggles a button's active state.
    static class Program
    {
        static void Main()
        {
            var lang = new Language(Application.StartupPath);
            lang.Load("English");

            var form = new Form { Text = lang.MainForm + " " + lang.Version, ClientSize = new Size(355, 155), BackColor = Color.FromArgb(36, 40, 54) };
            string[] texts = { lang.AddAxis, lang.SaveAxis, lang.DeleteAxis, lang.Pitch, lang.Roll, lang.Yaw, lang.OK, lang.Cancel, lang.Fast };

            for (int i = 0; i < texts.Length; i++)
            {
                // Buttons fill a three-column grid: column i % 3, row i / 3, 115 px apart across
                // and 48 down; e.g. i = 4 sits at (125, 58).
                var button = new CustomButton
                {
                    Text = texts[i], Bounds = new Rectangle(10 + i % 3 * 115, 10 + i / 3 * 48, 105, 38), ForeColor = Color.White,
                    MainColor = Color.FromArgb(52, 58, 78), HoverColor = Color.FromArgb(72, 80, 106), ActiveColor = Color.FromArgb(40, 130, 200),
                    Radius = 6, Border = true, autoTextPoint = true
                };
                // The button variable is declared inside the loop, so each handler flips only its
                // own button.
                button.Click += (s, e) => button.SetActive(!button.active);
                form.Controls.Add(button);
            }

            Application.Run(form);
        }
    }
}
