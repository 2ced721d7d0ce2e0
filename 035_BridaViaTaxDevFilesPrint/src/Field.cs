namespace BridaVia.TaxDev.Files.Print
{
    /// <summary>
    /// Represents one field in a print file.
    /// </summary>
    public class Field
    {
        /// <summary>
        /// Gets or sets the row of this field.
        /// </summary>
        public short Row { get; set; }

        /// <summary>
        /// Gets or sets the column of this field.
        /// </summary>
        public short Column { get; set; }

        /// <summary>
        /// Gets or sets the amount of characters this field takes.
        /// </summary>
        public short Length { get; set; }

        /// <summary>
        /// Null is stored as an empty string so callers can trim, compare and concatenate without
        /// null checks.
        /// </summary>
        private string efId = "";
        /// <summary>
        /// Gets or sets the ID of this field.
        /// </summary>
        public string EfId
        {
            get { return efId; }
            set { efId = value ?? ""; }
        }

        /// <summary>
        /// Gets or sets the EF length.
        /// 
        /// <para>This field is not used by electronic filing</para>
        /// </summary>
        public short EfLength { get; set; }
        
        /// <summary>
        /// Gets or set the EF type.
        /// 
        /// <para>Value of 65: needsApprovedDecimalRounding</para>
        /// <para>Value of 66: amountMustBeWithinTolerance</para>
        /// <para>Value of 29: verifyPartTypeAndBirthDate</para>
        /// <para>Value of 35: validateRefundType9</para>
        /// <para>Value of 36: taxableAndTotalIncomeAmtEq1Field</para>
        /// <para>Value of 39: verifyRefundBankInfo</para>
        /// <para>Value of 40: checkTaxableAndTotalIncomeLess1</para>
        /// <para>Value of 41: verifyRefundAmountEq1Field</para>
        /// <para>Value of 42: manFXVerifyRefundLines</para>
        /// <para>Value of 43: checkTaxableAndTotalIncomeLess2</para>
        /// <para>Value of 44: manFBNotOnFedBnkRtnRecord</para>
        /// <para>Value of 45: twoFieldCheckOpbRefund</para>
        /// <para>Value of 48: validateStAddress</para>
        /// <para>Value of 49: validateIntlAddress</para>
        /// <para>Value of 50: IRA_ValidateSEP</para>
        /// <para>Value of 51: IRA_ValidateSIMPLE</para>
        /// <para>Value of 52: IRA_ValidateRothIRA</para>
        /// <para>Value of 53: verifyRefundValue</para>
        /// <para>Value of 54: twoFieldCheck</para>
        /// <para>Value of 55: verifyRefundBankInfoRoutine</para>
        /// <para>Value of 56: verifyRefundTypeValueRoutine</para>
        /// <para>Value of 57: RefundTypeTotalIncome</para>
        /// <para>Value of 58: Refund</para>
        /// <para>Value of 59: verifySelfEmployedDatesRequired</para>
        /// <para>Value of 62: verifySeqNumberOnly</para>
        /// </summary>
        public byte EfType { get; set; }

        /// <summary>
        /// Gets or sets the flags.
        /// </summary>
        public byte Flags { get; set; }
        
        /// <summary>
        /// Gets or sets the font type.
        /// 
        /// Value: 0 - Default
        /// Value: 1 - Self entry only
        /// Value: 2 - Tax only
        /// Value: 3 - Barcode
        /// Value: 4 - Editable spell check
        /// </summary>
        public byte FontType { get; set; }

        /// <summary>
        /// Gets or sets the font size.
        /// </summary>
        public byte FontSize { get; set; }

        /// <summary>
        /// Gets or sets the font flags.
        /// </summary>
        public short FontFlag { get; set; }

        /// <summary>
        /// Content is kept raw and not trimmed, because the message and note parsers rely on its
        /// leading whitespace and layout.
        /// </summary>
        private string content = "";
        /// <summary>
        /// Gets or sets the contents of this field.
        /// </summary>
        public string Content
        {
            get { return content; }
            // A null assignment becomes an empty string, so the diagnostics regexes never receive
            // null.
            set { content = value ?? ""; }
        }
    }
}
