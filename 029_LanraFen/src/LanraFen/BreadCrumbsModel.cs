namespace LanraFen.GlobalUtilities
{
    /// <summary>
    /// One crumb of the Files tab's trail: the folder name shown and the folder's key
    /// ("/domain/Users/Clients/client/folder/").
    /// </summary>
    public class BreadCrumbsModel
    {
        public string FriendlyName { get; set; }
        public string S3Key { get; set; }
    }
}
