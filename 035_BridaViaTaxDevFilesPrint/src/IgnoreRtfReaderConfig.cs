namespace BridaVia.TaxDev.Files.Print
{
    /// <summary>
    /// Specifies the configuration for a file reader that ignores RTF from issue #10960.
    /// </summary>
    public class IgnoreRtfReaderConfig : FileReaderConfig
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="IgnoreRtfReaderConfig"/> class.
        /// </summary>
        public IgnoreRtfReaderConfig()
        {
            // Names are compared case-insensitively through FileReaderConfig.IsIgnoredForm.
            IgnoredForms.Add("LETTER");
            IgnoredForms.Add("PRIVACY");
            IgnoredForms.Add("ENGAGE");
            IgnoredForms.Add("K1_LTR");
            IgnoredForms.Add("LETTER2");
            IgnoredForms.Add("GRANTOR");
            IgnoredForms.Add("GRS_LTR");
        } 
    }
}
