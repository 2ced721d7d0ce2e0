/*
 * Maps each tab-separated line of a demographics text file onto one record of string fields, in
 * declaration order, for the FileHelpers engine. The three date-of-birth columns pass through the
 * nested DateConverter, so a blank date becomes "01/01/1900" rather than an empty string; every
 * other value is kept as trimmed text.
 */
using FileHelpers;
using System;

/// <summary>
/// The first three lines of the file are skipped and blank lines are dropped; columns are matched
/// by position, so moving or removing a field shifts every column after it.
/// </summary>
[DelimitedRecord("\t"), IgnoreFirst(3), IgnoreEmptyLines]
public sealed class DemographicsText
{
    [FieldTrim(TrimMode.Both)]
    public string tpid;
    [FieldTrim(TrimMode.Both)]
    public string tpfirst;
    [FieldTrim(TrimMode.Both)]
    public string tplast;
    [FieldTrim(TrimMode.Both)]
    public string tpcell;
    [FieldTrim(TrimMode.Both)]
    public string tpemail;
    [FieldTrim(TrimMode.Both)]
    [FieldConverter(typeof(DateConverter))]
    [FieldNullValue(typeof(string), "01/01/1900")]
    public string tpdob;
    [FieldTrim(TrimMode.Both)]
    public string spid;
    [FieldTrim(TrimMode.Both)]
    public string spfirst;
    [FieldTrim(TrimMode.Both)]
    public string splast;
    [FieldTrim(TrimMode.Both)]
    public string spcell;
    [FieldTrim(TrimMode.Both)]
    public string spemail;
    [FieldTrim(TrimMode.Both)]
    [FieldConverter(typeof(DateConverter))]
    [FieldNullValue(typeof(string), "01/01/1900")]
    public string spdob;
    [FieldTrim(TrimMode.Both)]
    public string address;
    [FieldTrim(TrimMode.Both)]
    public string city;
    [FieldTrim(TrimMode.Both)]
    public string state;
    [FieldTrim(TrimMode.Both)]
    public string zip;
    [FieldTrim(TrimMode.Both)]
    public string depfirst;
    [FieldTrim(TrimMode.Both)]
    public string deplast;
    [FieldTrim(TrimMode.Both)]
    public string depid;
    [FieldTrim(TrimMode.Both)]
    [FieldConverter(typeof(DateConverter))]
    [FieldNullValue(typeof(string), "01/01/1900")]
    public string depdob;
    [FieldTrim(TrimMode.Both)]
    public string depcc;
    [FieldTrim(TrimMode.Both)]
    public string depnot;
    [FieldTrim(TrimMode.Both)]
    public string depwith;
    [FieldTrim(TrimMode.Both)]
    public string county;
    [FieldTrim(TrimMode.Both)]
    public string returntype;
    [FieldTrim(TrimMode.Both)]
    public string lasttab;

    /// <summary>
    /// Leaves the date text unparsed: null or whitespace-only input becomes "01/01/1900", and
    /// anything else, such as "3/4/1985", is returned exactly as given; writing a record casts the
    /// stored string back out unchanged.
    /// </summary>
    public class DateConverter : ConverterBase
    {
        public override object StringToField(string from)
        {
            if (from == null)
            {
                from = "01/01/1900";
            }
            if (from.Trim() == "")
            {
                from = "01/01/1900";
            }

            return from;
        }
        public override string FieldToString(Object fieldValue)
        {
            return (string)fieldValue;
        }
    }
}
