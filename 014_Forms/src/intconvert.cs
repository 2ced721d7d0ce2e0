/*
 * Trims both ends of a padded fixed-width column and parses it as an Int32; text that is not an
 * integer makes Convert.ToInt32 throw.
 */
using System;
using FileHelpers;

public class intconvert : ConverterBase
{
    public override object StringToField(string from)
    {
        Int32 r = Convert.ToInt32(from.TrimEnd().TrimStart());
        return r;
    }
}
