namespace CalneLix
{
    /// <summary>A bill's status as the billing history stores it (EPayStatusValue; the names of Utility.BillStatusDict).</summary>
    public enum EpayStatuses
    {
        notsent = 0,
        pending = 1,
        paid = 2,
        cancelled = 3
    }
}
