/*
 * Gathers the path and names a rename, delete or create operation may use: a meta path, old, new
 * and current file names, and new and current folder names. Nothing is checked, so unused ones may
 * be null.
 */
namespace ApiServices.Models
{
  public class RenameDeleteCreateContentModel
    {
        public string Metapath { get; set; }
        public string Oldfilename { get; set; }
        public string Newfilename { get; set; }
        public string Currentfilename { get; set; }
        public string Newfoldername { get; set; }
        public string Currentfoldername { get; set; }

        /// <summary>
        /// The metaFile argument is stored in Metapath. Every other argument goes to the property
        /// of the same name.
        /// </summary>
        public RenameDeleteCreateContentModel(string metaFile, string oldFilename, string newFilename,
            string currentFilename, string newFolderName, string currentFoldername)
        {
            Metapath = metaFile;
            Oldfilename = oldFilename;
            Newfilename = newFilename;
            Currentfilename = currentFilename;
            Newfoldername = newFolderName;
            Currentfoldername = currentFoldername;
        }
    }
}
