/*
 * Exposes the OK, Clear, Next and Cancel bitmaps from resources, each read once at class
 * initialisation.
 */
using WelraRio.Properties;
using System.Drawing;

namespace WelraRio
{
    internal static class BmpImages
    {
        public static Bitmap OK { get; } = Resources.OK;
        public static Bitmap Clear { get; } = Resources.CLEAR;
        public static Bitmap Next { get; } = Resources.NEXT;
        public static Bitmap Cancel { get; } = Resources.CANCEL;
    }
}
