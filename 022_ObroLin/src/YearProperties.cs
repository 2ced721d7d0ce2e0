namespace ObroLin
{
    /// <summary>
    /// The tax year this build of the programs serves; every year-named file and folder
    /// (config.YY, BelritecYY) is built from these two values.
    /// </summary>
    public static class YearProperties
    {
        public static string TaxYear { get { return "2019"; } }
        public static string LastTwoOfTaxYear { get { return TaxYear.Substring(2, 2); } }
    }
}
