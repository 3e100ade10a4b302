using System.Windows.Forms;

namespace GameEngine
{
    /// <summary>
    /// The game banner's picture box (a plain PictureBox).
    /// </summary>
    public class CustomPictureBox : PictureBox
    {
    }
}
