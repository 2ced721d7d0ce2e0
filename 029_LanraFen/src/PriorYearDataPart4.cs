/*
 * Maps the fourth tab-separated prior-year export the same way as the other parts: three leading
 * lines and blank lines skipped, fifteen positional columns, each trimmed and kept as text.
 */
using FileHelpers;

[DelimitedRecord("\t"), IgnoreFirst(3), IgnoreEmptyLines]
public sealed class PriorYearDataPart4
{
    [FieldTrim(TrimMode.Both)]
    public string TaxableRefund;
    [FieldTrim(TrimMode.Both)]
    public string SSANet;
    [FieldTrim(TrimMode.Both)]
    public string HSAContributions;
    [FieldTrim(TrimMode.Both)]
    public string IRAContrubutions;
    [FieldTrim(TrimMode.Both)]
    public string StudentLoanInterestSpouse;
    [FieldTrim(TrimMode.Both)]
    public string StudentLoanInterestTaxpayer;
    [FieldTrim(TrimMode.Both)]
    public string SchAStateTaxes;
    [FieldTrim(TrimMode.Both)]
    public string SchATaxes;
    [FieldTrim(TrimMode.Both)]
    public string SchARealEstateTaxes;
    [FieldTrim(TrimMode.Both)]
    public string Form1098LenderName;
    [FieldTrim(TrimMode.Both)]
    public string Form2106Occupation;
    [FieldTrim(TrimMode.Both)]
    public string TaxpayerOccupation;
    [FieldTrim(TrimMode.Both)]
    public string SpouseOccupation;
    [FieldTrim(TrimMode.Both)]
    public string ROTHContributions;
    /// <summary>
    /// Last column; keeps the field count equal to the column count of each line.
    /// </summary>
    [FieldTrim(TrimMode.Both)]
    public string lasttab;
}
