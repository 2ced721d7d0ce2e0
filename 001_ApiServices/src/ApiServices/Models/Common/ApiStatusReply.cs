namespace ApiServices.Models.Common
{
    /// <summary>
    /// The portal's answer to a post that reports an outcome: Status is an
    /// ApiOperations.ClientEditStatus name, Message the text for the user.
    /// </summary>
    public class ApiStatusReply
    {
        public string Status { get; set; }
        public string Message { get; set; }
    }
}
