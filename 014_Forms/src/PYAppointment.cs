/*
 * Defines the same fixed-width appointment record as CYAppointment, with the same column order,
 * widths, converters and SSN encoding, except that eventId is thirty characters wide. FileHelpers
 * reads and writes the fields in declaration order, so any change to a width or to the order moves
 * every later column. The trailing optional fields let shorter lines still parse.
 */
using System;
using FileHelpers;
using System.Drawing;
using System.Windows.Forms;
using System.Windows.Forms.Calendar;

/// <summary>
/// AllowLessChars accepts lines that end before the full width, for example ones without the
/// optional fields at the end.
/// </summary>
[FixedLengthRecord(FixedMode.AllowLessChars)]
public class PYAppointment
{
    [FieldFixedLength(8)]
    [FieldTrim(TrimMode.Right)]
    public string preparer; // user logged in
    [FieldFixedLength(1)]
    [FieldTrim(TrimMode.Right)]
    [FieldNullValue("I")]
    public string apptType; // can have these values: 'C'=complex appt type, 'I'=individual appt type, 'B'=blank appt type, 'O'=Block appt type, 'N' = none (when creating recurring appts), 'S' = simple block, ie: Lunch, Out of office, etc.
    [FieldFixedLength(20)]
    [FieldTrim(TrimMode.Right)]
    public string firstName;
    [FieldFixedLength(20)]
    [FieldTrim(TrimMode.Right)]
    public string lastName;
    [FieldFixedLength(40)]
    [FieldTrim(TrimMode.Right)]
    public string companyName;
    [FieldFixedLength(1)]
    [FieldTrim(TrimMode.Right)]
    [FieldNullValue("X")]
    public string clientStat; // Existing client | Prospective client
    /// <summary>
    /// Stores the eight-character output of EncryptSSN, not the digits themselves; a blank column
    /// stays blank through SSNConverter.
    /// </summary>
    [FieldFixedLength(9)]
    [FieldTrim(TrimMode.Right)]
    [FieldConverter(typeof(SSNConverter))]
    public string ssn;
    [FieldFixedLength(10)]
    [FieldTrim(TrimMode.Right)]
    public string phoneDay;
    [FieldFixedLength(4)]
    [FieldTrim(TrimMode.Right)]
    public string extDay;
    [FieldFixedLength(10)]
    [FieldTrim(TrimMode.Right)]
    public string phoneEve;
    [FieldFixedLength(4)]
    [FieldTrim(TrimMode.Right)]
    public string extEve;
    [FieldFixedLength(10)]
    [FieldTrim(TrimMode.Right)]
    public string phoneCell;
    [FieldFixedLength(200)]
    [FieldTrim(TrimMode.Right)]
    [FieldConverter(typeof(crlfRemover))]
    public string comment;
    [FieldFixedLength(35)]
    [FieldTrim(TrimMode.Right)]
    [FieldConverter(typeof(crlfRemover))]
    public string street;
    [FieldFixedLength(20)]
    [FieldTrim(TrimMode.Right)]
    public string city;
    [FieldFixedLength(2)]
    [FieldTrim(TrimMode.Right)]
    public string st;
    [FieldFixedLength(9)]
    [FieldTrim(TrimMode.Right)]
    public string zip;
    [FieldFixedLength(80)]
    [FieldTrim(TrimMode.Right)]
    public string email;
    [FieldFixedLength(38)]
    [FieldTrim(TrimMode.Right)]
    public string groupGUID;
    /// <summary>
    /// BooleanConverter reads these one-character flags, so only "F" gives false.
    /// </summary>
    [FieldFixedLength(1)]
    [FieldConverter(typeof(BooleanConverter))]
    [FieldNullValue(false)]
    public bool privateFlag = false;
    [FieldFixedLength(1)]
    [FieldConverter(typeof(BooleanConverter))]
    [FieldNullValue(false)]
    public bool reminder = false;
    [FieldFixedLength(1)]
    [FieldConverter(typeof(BooleanConverter))]
    [FieldNullValue(false)]
    public bool batch = false;
    [FieldFixedLength(1)]
    [FieldConverter(typeof(BooleanConverter))]
    [FieldNullValue(false)]
    public bool imported = false;
    [FieldFixedLength(1)]
    [FieldConverter(typeof(BooleanConverter))]
    [FieldNullValue(false)]
    public bool exported = false;
    [FieldFixedLength(1)]
    [FieldConverter(typeof(BooleanConverter))]
    [FieldNullValue(false)]
    public bool groupFlag = false;
    [FieldFixedLength(1)]
    [FieldConverter(typeof(BooleanConverter))]
    [FieldNullValue(false)]
    public bool deleted = false;
    /// <summary>
    /// The six characters are trimmed by intconvert and then parsed.
    /// </summary>
    [FieldFixedLength(6)]
    [FieldConverter(typeof(intconvert))]
    public int recordNumber;
    [FieldFixedLength(38)]
    [FieldTrim(TrimMode.Right)]
    public string recurrenceGUID;
    [FieldFixedLength(1)]
    [FieldTrim(TrimMode.Right)]
    public string recurrenceType;
    [FieldFixedLength(4)]
    [FieldConverter(typeof(intconvert))]
    public int weekDays;
    [FieldFixedLength(4)]
    [FieldConverter(typeof(intconvert))]
    public int weekOfMonth;
    /// <summary>
    /// The 19-character pattern fills the whole column, so dates must be written in exactly this
    /// layout.
    /// </summary>
    [FieldFixedLength(19)]
    [FieldConverter(ConverterKind.Date, "MM/dd/yyyy HH:mm:ss")]
    public DateTime recurrenceEnd;
    [FieldFixedLength(19)]
    [FieldConverter(ConverterKind.Date, "MM/dd/yyyy HH:mm:ss")]
    public DateTime start;
    [FieldFixedLength(19)]
    [FieldConverter(ConverterKind.Date, "MM/dd/yyyy HH:mm:ss")]
    public DateTime end;
    [FieldFixedLength(1)]
    [FieldTrim(TrimMode.Right)]
    public string showedUp;
    /// <summary>
    /// The optional fields start here; a line may end before any of them.
    /// </summary>
    [FieldOptional()]
    [FieldNullValue(false)]
    [FieldFixedLength(1)]
    public bool changedButNotPushed;
    /// <summary>
    /// A plain integer in twelve characters, with 0 used when the column is blank.
    /// </summary>
    [FieldOptional()]
    [FieldNullValue((Int32)0)]
    [FieldFixedLength(12)]
    public Int32 AppointmentColor;
    [FieldFixedLength(10)]
    [FieldOptional()]
    public string crtByName;
    /// <summary>
    /// Thirty characters wide, unlike the forty-three of the CYAppointment field, so the columns
    /// that follow start at different offsets in the two record types.
    /// </summary>
    [FieldFixedLength(30)]
    [FieldOptional()]
    public string eventId;  // if this is not null, this is a Google or Outlook Event, and add it to the equality comparison
    [FieldFixedLength(1)]
    [FieldOptional()]
    public string eventApp;  // 'O' or 'G' User left algo to determine, or manually updated for Google or Outlook
    [FieldFixedLength(2)]
    [FieldOptional()]
    [FieldTrim(TrimMode.Both)]
    public string GoogleColorId;  // Google color name corresponding with appoint color above

    /// <summary>
    /// Adds 235, formats the sum as uppercase hex, left-pads it with zeros to eight digits and
    /// reverses it. Example: 123456789 + 235 = 123457024 = 0x75BCE00 gives "075BCE00" and then
    /// "00ECB570". Nine-digit values never need more than eight hex digits, so the result fits the
    /// column. Non-numeric text throws from Convert.ToInt64.
    /// </summary>
    public static string EncryptSSN(string ssn)
    {
        // Increase by 235, convert to hex and reverse
        long input = Convert.ToInt64(ssn) + 235;
        string hexValue = input.ToString("X");
        hexValue = hexValue.PadLeft(8,'0');

        // Now reverse the string
        Char[] charArray = hexValue.ToCharArray();
        Array.Reverse(charArray);
        string value = new string(charArray);

        return value;          
    }
    /// <summary>
    /// Reverses the characters, parses them as hex and subtracts 235, which undoes EncryptSSN:
    /// "00ECB570" gives 123457024, which gives 123456789. Left-padding to nine digits restores
    /// leading zeros, so 12345678 comes back as "012345678".
    /// </summary>
    public static string DecryptSSN(string ssn)
    {
        Char[] charArray = ssn.ToCharArray();
        Array.Reverse(charArray);
        ssn = new string(charArray);
        long ssnValue = Convert.ToInt64(ssn, 16) - 235;
        string returnValue = ssnValue.ToString();
        returnValue = returnValue.PadLeft(9, '0');
        return returnValue;
    }
    /// <summary>
    /// Any value except exactly "F", including a blank, is read as true; writing uses the base
    /// conversion.
    /// </summary>
    internal class BooleanConverter : ConverterBase
    {
        public override object StringToField(string from)
        {
            if (from == "F")
                return false;
            else
                return true;
        }
        public override string FieldToString(object from)
        {
            return base.FieldToString(from);
        }

    }
    /// <summary>
    /// Nine spaces stand for an empty value in both directions, so only non-blank text reaches
    /// DecryptSSN or EncryptSSN.
    /// </summary>
    internal class SSNConverter : ConverterBase
    {

        public override object StringToField(string from)
        {
            if (from.Trim() == "")
                return new String(' ', 9);
            else
                return DecryptSSN(from);
        }
        public override string FieldToString(object from)
        {
            if (from == null || from.ToString().Trim() == "")
                return new string(' ', 9);
            else
                return EncryptSSN(from.ToString());
        }
    }
    /// <summary>
    /// Strips Environment.NewLine sequences on read and on write so that the comment and street
    /// text stay within one line.
    /// </summary>
    internal class crlfRemover : ConverterBase
    {
        public override object StringToField(string from)
        {
            string rtnValue = from.Replace(System.Environment.NewLine.ToString(), "");
            return rtnValue;
        }

        public override string FieldToString(object from)
        {
            string rtnString;
            // A null value is written as an empty string.
            if (from == null)
                rtnString = "";
            else
            {
                rtnString = from.ToString();
                rtnString = rtnString.Replace(System.Environment.NewLine.ToString(),"");
            }
            return rtnString;
        }
    }
    /// <summary>
    /// Parses decimal text as an ARGB integer, so "-16777216" becomes opaque black. The write side
    /// returns Color.ToString() text rather than the integer.
    /// </summary>
    internal class ColorConvert : ConverterBase
    {
        public override object StringToField(string pfrom)
        {
            Color val;
            val = new Color();
            val = Color.FromArgb(Convert.ToInt32(pfrom));
            return val;
        }

        public override string FieldToString(object pfrom)
        {
            Color val;
            val = new Color();
            val = Color.FromArgb(Convert.ToInt32(pfrom));
            return val.ToString();
        }
    }
}
