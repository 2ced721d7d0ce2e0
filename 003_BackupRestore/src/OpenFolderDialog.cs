using System;
using System.Windows.Forms;

namespace BackupRestore
{
    /// <summary>
    /// Folder picker with the file-dialog style members the windows use: Title, InitialDirectory,
    /// and FileName for the chosen folder.
    /// </summary>
    public class OpenFolderDialog
    {
        public string Title { get; set; }
        public string InitialDirectory { get; set; }
        public string FileName { get; set; }

        public DialogResult ShowDialog(IntPtr owner)
        {
            using (var dialog = new FolderBrowserDialog { Description = Title, SelectedPath = InitialDirectory ?? String.Empty, ShowNewFolderButton = true })
            {
                var result = dialog.ShowDialog(Control.FromHandle(owner));
                if (result == DialogResult.OK)
                    FileName = dialog.SelectedPath;
                return result;
            }
        }
    }
}
