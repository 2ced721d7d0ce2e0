namespace ApiServices.ResponseMessages
{
    /// <summary>
    /// Reply texts the client itself gives when the portal cannot be reached or refuses the
    /// call, worded like the portal's own replies that callers look for.
    /// </summary>
    public static class ApiReplyText
    {
        public const string NotConnected = "notconnected";
        public const string NoFirm = "False";
        public const string ServiceUnavailable = "451";
        public const string ErrorPrefix = "Error: ";
    }
}
