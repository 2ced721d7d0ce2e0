namespace ApiServices.Models
{
    public enum ClientCreateStatus
    {
        /// <summary>
        /// success is first, so a default-initialized status reads success.
        /// </summary>
        success, fail, portalexists,

        // The names 029 and 030 use, one value each with the outcome above; PartialSuccess is a
        // portal created whose follow-up (the e-mail) failed.
        Success = success,
        Failed = fail,
        Duplicates = portalexists,
        PartialSuccess = 3
    }
}
