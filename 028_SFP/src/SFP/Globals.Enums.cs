/*
 * Enumerations shared across the program for authentication results, batch kinds, process exit
 * codes, client matching rules, which dialog comes next, and file kinds.
 */
namespace SFP
{
    public enum AuthenCode
    {
        Authenticated = 1,
        Failed = -1,
        BadAccount = -2,
        WebServiceUnavailable = -3
    }

    public enum BatchType
    {
        Organizers = 1,
        ClientCreate,
        FileUpload,
        FileUploadSilent,
    }

    /// <summary>
    /// Success is 0, and the later members count up implicitly to KBAFailed = 11; UnknownError is
    /// fixed at 99.
    /// </summary>
    public enum ExitCode
    {
        Success = 0,
        IDontKnowYou,
        UserCancelled,
        InsufficientPortalSpace,
        InputXMLFileDoesNotExist,
        InvalidInputParms,
        WebServiceUnavailable,
        InputXMLInvalid,
        UploadFileDoesNotExist,
        ErrorExportingReport,
        AccountHasNoPortal,
        KBAFailed,
        UnknownError = 99
    }

    public enum MatchCriteria
    {
        NameLast4Email = 0,
        NameLast4
    }

    public enum NextDialog
    {
        FolderList = 0,
        CreateClient,
        SelectClient,
        UploadSignableDocument
    }
	
	public enum SFPFileType
    {
        Organizer = 0,
        OtherFile
    }
}
