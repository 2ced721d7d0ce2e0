using System.Drawing;

namespace CalneLix
{
    /// <summary>
    /// The text, font, size and margin of a toast notice (the Tag of the Notify tooltips of 021, 029
    /// and 030). Built in this assembly, which 030 and 029 reference.
    /// </summary>
    public class notifyInfo
    {
        public Size ttSize { get; set; }
        public Font ttFont { get; set; }
        public short ttTextLoc { get; set; }
        public string ttText { get; set; }
    }
}
