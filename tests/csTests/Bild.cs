using System.Drawing;
using System.Text;

namespace csTests
{
    // Looks at what a window's painter drew onto a bitmap whose background art is white.
    internal static class Bild
    {
        // The colour a bitmap starts with, before the painter's background covers it.
        public static readonly Color Leer = Color.FromArgb(255, 0, 255);

        // Whether anything but the background's white stands in the rectangle.
        public static bool Gezeichnet(Bitmap bild, int x0, int y0, int x1, int y1)
        {
            for (int x = x0; x < x1; x++)
                for (int y = y0; y < y1; y++)
                    if (bild.GetPixel(x, y).ToArgb() != Color.White.ToArgb())
                        return true;
            return false;
        }

        // The dark and light pixels of a 44 x 18 field, to compare what two paints drew there.
        public static string Ausschnitt(Bitmap bild, int x0, int y0)
        {
            StringBuilder s = new StringBuilder();
            for (int x = x0; x < x0 + 44; x++)
                for (int y = y0; y < y0 + 18; y++)
                    s.Append(bild.GetPixel(x, y).R > 128 ? '.' : '#');
            return s.ToString();
        }
    }
}
