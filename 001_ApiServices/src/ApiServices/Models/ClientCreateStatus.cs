namespace ApiServices.Models
{
    public enum ClientCreateStatus
    {
        /// <summary>
        /// success is first, so a default-initialized status reads success.
        /// </summary>
        success, fail, portalexists
    }
}
