/*
 * Holds one entry for ImagedCombo: the text to show, an index into the combo's image list and an
 * appointment color. ToString returns the text, which the combo uses for display.
 */
using System.Drawing;
using System.Windows.Forms;
using System.Windows.Forms.Calendar;

namespace System.Windows.Forms
{
    public class ImageComboItem
    {
        public ImageComboItem()
        { }
        public ImageComboItem(string stText, int intImageIndex, Color appointmentColor)
        {
            this.ApptColorText = stText;
            this.ImageIndex = intImageIndex;
            this.AppointmentColor = appointmentColor;
        }
        /// <summary>
        /// AppointmentColor keeps its default value, Color.Empty.
        /// </summary>
        public ImageComboItem(string stText, int intImageIndex)
        {
            this.ApptColorText = stText;
            this.ImageIndex = intImageIndex;
        }
        public string ApptColorText { get; set; } = null;
        public Color AppointmentColor { get; set; }
        public int ImageIndex { get; set; }
        public override string ToString()
        {
            return ApptColorText;
        }
    }
}
