/*
 * Hands out the window's images as blank bitmaps of fixed sizes. Each property passes its own
 * static field to Blank, so the first read of a property creates its bitmap and every later read
 * returns that same object.
 */
using System.Drawing;

namespace GameEngine.Properties
{
    /// <summary>
    /// The images the window reads. They are blank placeholders of the sizes the window draws them
    /// at; each is made once on first use.
    /// </summary>
    internal static class Resources
    {
        /// <summary>
        /// One cached bitmap per property below; each stays null until its property is first read.
        /// </summary>
        static Bitmap p_en, p_not, r_en, r_not, v_en, v_not, set, set2, setOver2, bck, bck111, bckOver3, q, qOver, q2;

        /// <summary>
        /// Returns b if it is already set; otherwise it creates a width × height bitmap, stores it
        /// in b through the ref, and returns it.
        /// </summary>
        static Bitmap Blank(ref Bitmap b, int width, int height)
        {
            return b ?? (b = new Bitmap(width, height));
        }

        internal static Bitmap p_enabled => Blank(ref p_en, 100, 70);
        internal static Bitmap p_notenabled => Blank(ref p_not, 100, 70);
        internal static Bitmap r_enabled => Blank(ref r_en, 100, 70);
        internal static Bitmap r_notenabled => Blank(ref r_not, 100, 70);
        internal static Bitmap v_enabled => Blank(ref v_en, 100, 70);
        internal static Bitmap v_notenabled => Blank(ref v_not, 100, 70);
        internal static Bitmap settings => Blank(ref set, 20, 20);
        internal static Bitmap settings2 => Blank(ref set2, 24, 24);
        internal static Bitmap settings_over2 => Blank(ref setOver2, 24, 24);
        internal static Bitmap back => Blank(ref bck, 24, 24);
        internal static Bitmap back111 => Blank(ref bck111, 15, 12);
        internal static Bitmap back_over3 => Blank(ref bckOver3, 24, 24);
        internal static Bitmap question => Blank(ref q, 24, 24);
        internal static Bitmap question_over => Blank(ref qOver, 24, 24);
        internal static Bitmap quest2 => Blank(ref q2, 10, 16);
    }
}
