/*
 * Returns the column text unchanged on read and writes the value's ToString result, so color text
 * passes through as it is.
 */
using FileHelpers;

public class rgbcolorconvert : ConverterBase
{
    public override object StringToField(string from)
    {
        return from;
    }
    public override string FieldToString(object from)
    {
        return from.ToString();
    }
}
