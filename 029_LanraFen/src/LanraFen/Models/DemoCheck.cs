namespace LanraFen.Models
{
    /// <summary>
    /// One row of FrmDemoCheck's comparison grids: the row id, the field's caption, its value in
    /// the tax return and its value in the portal profile, and whether the two differ. The grids
    /// generate their columns from these properties, in this order.
    /// </summary>
    public class DemoCheck
    {
        public DemoCheck(int demoPropName, string propertyHeader, string taxValue, string affValue, bool notTheSame)
        {
            DemoPropName = demoPropName;
            PropertyHeader = propertyHeader;
            TAXValue = taxValue;
            AFFValue = affValue;
            NotTheSame = notTheSame;
        }

        public int DemoPropName { get; set; }
        public string PropertyHeader { get; set; }
        public string TAXValue { get; set; }
        public string AFFValue { get; set; }
        public bool NotTheSame { get; set; }
    }
}
