/*
 * Maps each row of a tab-delimited client file for the FileHelpers engine. The first three lines
 * and any blank lines are skipped, and every field is trimmed on both sides. Only the full name is
 * required. A nested converter turns empty text into a fixed date string, and ClientResult holds
 * the outcome for each client.
 */
using System;

using FileHelpers;

//TAB delimited File
[FileHelpers.DelimitedRecord("\t")]
[FileHelpers.IgnoreEmptyLines()]
[FileHelpers.IgnoreFirst(3)]
public sealed class ClientText
{
    [FileHelpers.FieldTrim(FileHelpers.TrimMode.Both)]
    public string TaxPayerFullName;

    /// <summary>
    /// Optional fields let shorter rows still parse, and any missing field stays null.
    /// </summary>
    [FileHelpers.FieldOptional()]
    [FileHelpers.FieldTrim(FileHelpers.TrimMode.Both)]
    public string TaxPayerFirstName;

    [FileHelpers.FieldOptional()]
    [FileHelpers.FieldTrim(FileHelpers.TrimMode.Both)]
    public string TaxPayerLastName;

    [FileHelpers.FieldOptional()]
    [FileHelpers.FieldTrim(FileHelpers.TrimMode.Both)]
    public string TaxPayerID;

    [FileHelpers.FieldOptional()]
    [FileHelpers.FieldTrim(FileHelpers.TrimMode.Both)]
    public string TaxPayerEmail;

    [FileHelpers.FieldOptional()]
    [FileHelpers.FieldTrim(FileHelpers.TrimMode.Both)]
    public string[] mDummyField;

    public class DateConverter : FileHelpers.ConverterBase
    {

        public override object StringToField(string from)
        {
            // Null or whitespace-only input, such as "  ", becomes the string 01/01/1900, and the
            // result is still a string, not a DateTime.
            if (from == null) from = "01/01/1900";
            if (from.Trim() == "") from = "01/01/1900";
            return from;
        }

        public override string FieldToString(object fieldValue)
        {
            // Casts without formatting, so a non-string value throws InvalidCastException.
            return (string)fieldValue;
        }

    }
}


//Create a class to capture the results from SFP for Add and Remove
public class ClientResult
{
    public string Name { get; set; }
    public string ClientPortalName { get; set; }
    public string UserName { get; set; }
    public string email { get; set; }

    public string StatusResult { get; set; }
}
