/*
 * Maps the third tab-separated prior-year export, one trimmed string per column in declaration
 * order, after skipping three leading lines and any blank lines. Related columns sit together,
 * such as the four Form2441ProviderName fields and the four Form1040ESTaxPayment fields, and
 * adding or removing one of them shifts every later column.
 */
using FileHelpers;


[DelimitedRecord("\t"), IgnoreFirst(3), IgnoreEmptyLines]
public sealed class PriorYearDataPart3
{
    [FieldTrim(TrimMode.Both)]
    public string Form8283;
    [FieldTrim(TrimMode.Both)]
    public string Form8283Description;
    [FieldTrim(TrimMode.Both)]
    public string Form8283DoneeName;
    [FieldTrim(TrimMode.Both)]
    public string Form8283Value;
    /// <summary>
    /// Independent of PriorYearDataPart2.Form2106; this one reads the fifth column of this file.
    /// </summary>
    [FieldTrim(TrimMode.Both)]
    public string Form2106;
    [FieldTrim(TrimMode.Both)]
    public string Form2441;
    [FieldTrim(TrimMode.Both)]
    public string Form2441DependentChildCareExpense;
    [FieldTrim(TrimMode.Both)]
    public string Form2441ProviderName1;
    [FieldTrim(TrimMode.Both)]
    public string Form2441ProviderName2;
    [FieldTrim(TrimMode.Both)]
    public string Form2441ProviderName3;
    [FieldTrim(TrimMode.Both)]
    public string Form2441ProviderName4;
    [FieldTrim(TrimMode.Both)]
    public string Form8863;
    [FieldTrim(TrimMode.Both)]
    public string Form8863StudentFirstName;
    [FieldTrim(TrimMode.Both)]
    public string Form8863StudentLastName;
    [FieldTrim(TrimMode.Both)]
    public string Form8863EducationInstitutionName;
    [FieldTrim(TrimMode.Both)]
    public string Form1040ESApplied;
    [FieldTrim(TrimMode.Both)]
    public string Form1040ES;
    [FieldTrim(TrimMode.Both)]
    public string Form1040ESTaxPayment1;
    [FieldTrim(TrimMode.Both)]
    public string Form1040ESTaxPayment2;
    [FieldTrim(TrimMode.Both)]
    public string Form1040ESTaxPayment3;
    [FieldTrim(TrimMode.Both)]
    public string Form1040ESTaxPayment4;
    /// <summary>
    /// Absorbs the final column so each line's column count matches this class's field count.
    /// </summary>
    [FieldTrim(TrimMode.Both)]
    public string lasttab;
}
