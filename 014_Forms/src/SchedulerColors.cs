using FileHelpers;
using System.Drawing;
using System.Windows.Forms;
using System.Windows.Forms.Calendar;

[DelimitedRecord("|")]
public class SchedulerColors
{
    public string appointmentColor;
    /// <summary>
    /// imageRgb = hex 'FF555555'
    /// </summary>
    [FieldConverter(typeof(hexcolorconvert))]
    public Color imageRgb;
    /// <summary>
    /// imageIndex = an int
    /// </summary>
    [FieldConverter(typeof(intconvert))]
    public int imageIndex;
}
