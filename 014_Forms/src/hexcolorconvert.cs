/*
 * Converts between Color and hex text through CalendarColorTable.FromHex and ToHex;
 * SchedulerColors uses it for imageRgb. Writing casts to Color, so any other object throws.
 */
using FileHelpers;
using System.Drawing;
using System.Windows.Forms.Calendar;

public class hexcolorconvert : ConverterBase
{
    public override object StringToField(string hex)
    {
        return CalendarColorTable.FromHex(hex);
    }
    public override string FieldToString(object from)
    {
        Color toColor = (Color)from;
        return CalendarColorTable.ToHex(toColor);
    }
}
