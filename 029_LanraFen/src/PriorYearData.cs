/*
 * Describes one record of a tab-separated prior-year export for FileHelpers: after the first three
 * lines and any blank lines are skipped, each column fills the field at the same position, with
 * surrounding whitespace trimmed. No converters are attached, so every value, names and amounts
 * alike, stays a string for the caller to interpret.
 */
using FileHelpers;


[DelimitedRecord("\t"), IgnoreFirst(3), IgnoreEmptyLines]
public sealed class PriorYearData
{
    [FieldTrim(TrimMode.Both)]
    public string W2EmployerName;
    [FieldTrim(TrimMode.Both)]
    public string PayerName1099R;
    [FieldTrim(TrimMode.Both)]
    public string Form1099M;
    [FieldTrim(TrimMode.Both)]
    public string Form1099Div;
    [FieldTrim(TrimMode.Both)]
    public string Form1099INT;
    [FieldTrim(TrimMode.Both)]
    public string SchCName;
    [FieldTrim(TrimMode.Both)]
    public string ScheduleE;
    [FieldTrim(TrimMode.Both)]
    public string ScheduleF;
    [FieldTrim(TrimMode.Both)]
    public string SchK1Name1041;
    [FieldTrim(TrimMode.Both)]
    public string SchK1Name1065;
    [FieldTrim(TrimMode.Both)]
    public string SchK1Name1120S;
    [FieldTrim(TrimMode.Both)]
    public string Form1099G;
    [FieldTrim(TrimMode.Both)]
    public string RRB;
    [FieldTrim(TrimMode.Both)]
    public string SSA;
    [FieldTrim(TrimMode.Both)]
    public string FormW2G;
    [FieldTrim(TrimMode.Both)]
    public string AlimonyReceived;
    [FieldTrim(TrimMode.Both)]
    public string EducatorExpenseSP;
    [FieldTrim(TrimMode.Both)]
    public string EducatorExpenseTP;
    [FieldTrim(TrimMode.Both)]
    public string SEPSIMPLESpouse;
    [FieldTrim(TrimMode.Both)]
    public string SEPSIMPLETaxpayer;
    [FieldTrim(TrimMode.Both)]
    public string AlimonyPaid1Spouse;
    [FieldTrim(TrimMode.Both)]
    public string AlimonyPaid1Taxpayer;
    [FieldTrim(TrimMode.Both)]
    public string AlimonyPaid2Spouse;
    [FieldTrim(TrimMode.Both)]
    public string AlimonyPaid2Taxpayer;
    [FieldTrim(TrimMode.Both)]
    public string IRADeductions;
    /// <summary>
    /// Holds the final column; FileHelpers expects as many columns as there are fields, so removing
    /// it would make lines that carry that column fail to read.
    /// </summary>
    [FieldTrim(TrimMode.Both)]
    public string lasttab;
}
