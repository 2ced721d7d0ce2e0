/*
 * Reads the second tab-separated prior-year export under the same layout rules as PriorYearData:
 * three leading lines and blank lines skipped, columns taken by position, and values trimmed and
 * left as strings.
 */
using FileHelpers;

[DelimitedRecord("\t"), IgnoreFirst(3), IgnoreEmptyLines]
public sealed class PriorYearDataPart2
{
    [FieldTrim(TrimMode.Both)]
    public string Form1099MISCPayerName;
    [FieldTrim(TrimMode.Both)]
    public string Form1099DIVPayerName;
    [FieldTrim(TrimMode.Both)]
    public string Form1099INTPayerName;
    [FieldTrim(TrimMode.Both)]
    public string Form1099GPayerName;
    [FieldTrim(TrimMode.Both)]
    public string SchEPropertyName;
    [FieldTrim(TrimMode.Both)]
    public string SchFPrincipalProduct;
    [FieldTrim(TrimMode.Both)]
    public string ScheduleK11041;
    [FieldTrim(TrimMode.Both)]
    public string ScheduleK11065;
    [FieldTrim(TrimMode.Both)]
    public string ScheduleK11120S;
    /// <summary>
    /// Shares its name with a field of PriorYearData, yet the two read separate columns of separate
    /// files; only its position within this class decides which column it receives.
    /// </summary>
    [FieldTrim(TrimMode.Both)]
    public string FormW2G;
    [FieldTrim(TrimMode.Both)]
    public string W2GPayerName;
    [FieldTrim(TrimMode.Both)]
    public string Form8889;
    [FieldTrim(TrimMode.Both)]
    public string Form8606;
    [FieldTrim(TrimMode.Both)]
    public string ROTH;
    [FieldTrim(TrimMode.Both)]
    public string StudentLoanInterest;
    [FieldTrim(TrimMode.Both)]
    public string Form8853;
    [FieldTrim(TrimMode.Both)]
    public string STAX;
    [FieldTrim(TrimMode.Both)]
    public string SalesTaxUsed;
    [FieldTrim(TrimMode.Both)]
    public string Form1098;
    [FieldTrim(TrimMode.Both)]
    public string SchAPropertyTaxes;
    [FieldTrim(TrimMode.Both)]
    public string SchAMortgageInterest;
    [FieldTrim(TrimMode.Both)]
    public string Form2106;
    [FieldTrim(TrimMode.Both)]
    public string SchACash;
    [FieldTrim(TrimMode.Both)]
    public string SchANonCash;
    /// <summary>
    /// Takes the last column so that the field count matches the column count of each line.
    /// </summary>
    [FieldTrim(TrimMode.Both)]
    public string lasttab;
}
