/*
 * Exposes the four button bitmaps from the project resources as read-only static properties.
 */
using System.Drawing;
using SignatureStamp.Properties;

namespace SignatureStamp
{
    static class BmpImages
    {
        public static Bitmap OK { get; } = Resources.OK;
        public static Bitmap Clear { get; } = Resources.CLEAR;
        public static Bitmap Next { get; } = Resources.NEXT;
        public static Bitmap Cancel { get; } = Resources.CANCEL;
    }
}
