namespace BridaVia.TaxDev.Files.Print
{
    /// <summary>
    /// Represents a print file state header.
    /// </summary>
    public class StateHeader
    {
        private string stateCode = "";

        /// <summary>
        /// Gets or sets the state code of this return.
        /// </summary>
        public string StateCode
        {
            get { return stateCode; }
            set { stateCode = value ?? ""; }
        }

        /// <summary>
        /// Gets or sets the transmission method of this state return.
        /// 
        /// <para>The value indices are:</para>
        /// <para>0 - Print</para>
        /// <para>1 - D2C</para>
        /// <para>2 - NextGen ETC</para>
        /// </summary>
        public byte TransmissionMethod { get; set; }

        private string formName = "";

        /// <summary>
        /// Gets or sets the form name of the state return form that is especially in this print file.
        /// </summary>
        public string FormName
        {
            get { return formName; }
            set { formName = value ?? ""; }
        }
        
        /// <summary>
        /// Gets or sets the refund of this state return.
        /// </summary>
        public int RefundAmount { get; set; }

        /// <summary>
        /// Gets or sets the messages page that displays with this state return.
        /// </summary>
        public byte MessagePage { get; set; }

        /// <summary>
        /// Gets or sets the flags that specifies if this state is sending e-file to the state.
        /// 
        /// <para>0 - Not efiling state</para>
        /// <para>1 - Efiling state</para>
        /// </summary>
        public byte SendEf { get; set; }
        
        /// <summary>
        /// Gets or sets the method of payment for this state return.
        /// 
        /// <para>0 - None</para>
        /// <para>1 - Check</para>
        /// <para>2 - Direct Debit</para>
        /// <para>3 - Estimated</para>
        /// </summary>
        public byte PaymentMethod { get; set; }
    }
}
