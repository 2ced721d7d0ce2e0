/*
 * UI test that walks the Files tab of an open client through browsing, upload, rename, download
 * and delete against the portal. The grid rows are bound to FolderContentModel objects: Names
 * reads their names in sorted order, and Row finds one by name. Each step works on the folder
 * reached by the earlier steps, so the order of the steps matters.
 */
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using ApiServices.Models;
using Xunit;

namespace LanraFen.Tests
{
    public class FilesTests : PaneTest
    {
        private static List<string> Names(FrmFiles files) =>
            files.DataGridView1.Rows.Cast<DataGridViewRow>().Select(r => ((FolderContentModel)r.DataBoundItem).Name).OrderBy(n => n).ToList();

        /// <summary>
        /// Single throws if no row, or more than one, has that name.
        /// </summary>
        private static FolderContentModel Row(FrmFiles files, string name) =>
            files.DataGridView1.Rows.Cast<DataGridViewRow>().Select(r => (FolderContentModel)r.DataBoundItem).Single(m => m.Name == name);

        [Fact]
        public void Files_tab_browses_uploads_downloads_renames_and_deletes()
        {
            SignIn();
            string client = NewClient();
            OpenClient(client);
            FrmFiles files = Tab<FrmFiles>();
            // A new client starts with only the "Documents from Preparer" entry.
            Assert.Equal(new[] { "Documents from Preparer" }, Names(files));

            Assert.True(files.CreateFolder("Returns"));
            int folderRow = files.DataGridView1.Rows.Cast<DataGridViewRow>().Single(r => ((FolderContentModel)r.DataBoundItem).Name == "Returns").Index;
            // Folders appear as link cells. The click below is sent straight to the controller's
            // handler for column 0 of that row, which opens the folder.
            Assert.IsType<DataGridViewLinkCell>(files.DataGridView1.Rows[folderRow].Cells[0]);
            files.oFileControllerFrom.dataGridClick(files.DataGridView1, new DataGridViewCellEventArgs(0, folderRow), files.DataGridView1);
            // The breadcrumb text lists the client, then each folder, each followed by " \ ".
            Assert.Equal(client + " \\ Returns \\ ", files.BreadCrumbs.Text);

            string local = Path.Combine(Work, "2023 return.pdf");
            // (byte)i wraps around at 256, so the 5000 bytes repeat 0 to 255. The byte comparison
            // after download therefore detects any truncation or reordering.
            File.WriteAllBytes(local, Enumerable.Range(0, 5000).Select(i => (byte)i).ToArray());
            // A Status of 1 is what a successful upload returns here, and the new file's row is a
            // plain text cell, not a link.
            Assert.Equal(1, files.UploadFiles(new List<string> { local }).Status);
            Assert.Equal(new[] { "2023 return.pdf" }, Names(files));
            Assert.IsType<DataGridViewTextBoxCell>(files.DataGridView1.Rows[0].Cells[0]);

            Assert.True(files.RenameFile(Row(files, "2023 return.pdf"), "Return 2023.pdf"));
            Assert.Equal(new[] { "Return 2023.pdf" }, Names(files));

            string downloads = Directory.CreateDirectory(Path.Combine(Work, "down")).FullName;
            // DownloadFiles returns the number of files written, so 1 here for the single file.
            Assert.Equal(1, files.DownloadFiles(new List<FolderContentModel> { Row(files, "Return 2023.pdf") }, downloads));
            Assert.Equal(File.ReadAllBytes(local), File.ReadAllBytes(Path.Combine(downloads, "Return 2023.pdf")));

            files.DeleteItems(new List<FolderContentModel> { Row(files, "Return 2023.pdf") });
            Assert.Empty(Names(files));

            // The first breadcrumb link is the client root. Clicking it returns to the top level,
            // where the empty Returns folder can be deleted.
            LinkLabel.Link root = files.BreadCrumbs.Links[0];
            files.oFileControllerFrom.BreadCrumbs_LinkClicked(files.BreadCrumbs, new LinkLabelLinkClickedEventArgs(root));
            Assert.Equal(client + " \\ ", files.BreadCrumbs.Text);
            files.DeleteItems(new List<FolderContentModel> { Row(files, "Returns") });
            Assert.Equal(new[] { "Documents from Preparer" }, Names(files));
        }
    }
}
