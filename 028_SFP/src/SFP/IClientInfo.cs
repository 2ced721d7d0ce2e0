/*
 * Contract for a client record: name, email and last4 fields, linked and encrypted identifiers,
 * portal and document paths, and an error flag with message; clientPortalName is get-only.
 */
namespace SFP
{
    public interface IClientInfo
    {
        string first { get; set; }
        string last { get; set; }
        string email { get; set; }
        string last4 { get; set; }
        string encryptedSSN { get; set; }
        string linkSSN { get; set; }
        string clientPortalName { get; }
        string ddmDocumentPath { get; set; }
        string aliasClientPortalName { get; set; }
        bool errors { get; set; }
        string errorMsg { get; set; }
    }
}
