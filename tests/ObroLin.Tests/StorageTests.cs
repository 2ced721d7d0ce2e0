/*
 * Runs the S3 wrapper from S3TestBase against real stored keys, in the xUnit "s3rver" collection,
 * so these tests do not run in parallel with the others in that collection. Put uploads a
 * generated local file to a key and requires that upload to succeed. The tests then check
 * listings, sizes, versions, copies, moves, deletes and client creation through the wrapper's own
 * calls. All keys live under Prefix + "Users/Clients/".
 */
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Xunit;

namespace ObroLin.Tests
{
    [Collection("s3rver")]
    public class StorageTests : S3TestBase
    {
        /// <summary>
        /// The firm's clients folder as a key prefix ending in "/". Every file and folder these
        /// tests make sits under it.
        /// </summary>
        private string Clients => Prefix + "Users/Clients/";

        private void Put(string key, int size)
        {
            // The local file is named from the key's last part followed by the size, so "…/a.pdf"
            // at 10 bytes becomes "a.pdf10".
            var path = MakeFile(Path.GetFileName(key.TrimEnd('/')) + size, size);
            var file = new UploadDownloadFileInfo { FilePath = path, S3Key = key };
            S3.UploadFiles(new List<UploadDownloadFileInfo> { file });
            // UploadFiles reports per file through Result, so the check is made on the file entry
            // itself.
            Assert.Equal(TransmissionResultState.SUCCESSFUL, file.Result);
        }

        [Fact]
        public void Listings_show_folders_keys_sizes_client_files_and_versions()
        {
            string docs = Clients + "Doe, John (1234)/Documents/";
            Put(docs + "a.pdf", 10);
            Put(docs + "sample.pdf", 20);
            S3.CreateFolder(Clients + "Roe, Jane (5678)");
            // Drops the first five characters, the length of "firms". Prefix is therefore expected
            // to start with that word.
            string startPath = Clients.Substring("firms".Length);

            Assert.Equal(new[] { "Doe, John (1234)", "Roe, Jane (5678)" }, S3.GetFolderList(startPath).Select(f => f.FolderName));
            Assert.Equal(new[] { "Doe, John (1234)", "Roe, Jane (5678)" }, S3.GetFolderList("domain", startPath));
            Assert.Equal(Clients + "Doe, John (1234)/", S3.GetS3FolderList("domain", startPath)[0].FolderS3Key);
            // With false only "Roe, Jane (5678)" comes back. With true the listing gives the file
            // keys relative to startPath.
            Assert.Equal(new[] { "Roe, Jane (5678)" }, S3.GetS3FolderListFromPrefix("domain", Clients, false).Select(f => f.FolderName));
            Assert.Equal(new[] { "Doe, John (1234)/Documents/a.pdf", "Doe, John (1234)/Documents/sample.pdf" },
                S3.GetS3FolderListFromPrefix("domain", startPath, true).Select(f => f.FolderName));

            Assert.Equal(new[] { docs + "a.pdf", docs + "sample.pdf" }, S3.GetS3KeyList(docs));
            Assert.Equal(new long[] { 10, 20 }, S3.GetS3KeyDetailList(docs).Select(k => k.size));
            long total = 0;
            // ListingObjects adds each object's size into total through ref: 10 + 20 gives 30.
            Assert.Equal(2, S3.ListingObjects(S3.BucketName, docs.TrimEnd('/'), ref total).Count);
            Assert.Equal(30, total);
            // Names are shown relative to the folder, padded to 48 characters.
            Assert.Equal(new[] { "a.pdf".PadRight(48), "sample.pdf".PadRight(48) }, S3.GetClientFileList(S3.BucketName, docs.TrimEnd('/')));

            // With no key given, every key under the folder is listed with its latest version.
            var versions = S3.GetS3KeyVersionList(docs, null);
            Assert.Equal(new[] { docs + "a.pdf", docs + "sample.pdf" }, versions.Select(v => v.Key));
            Assert.All(versions, v => Assert.True(v.IsLatest && !v.IsDeleteMarker));
            Assert.Equal(new long[] { 10, 20 }, versions.Select(v => v.size));

            Assert.True(S3.DoesS3KeyExist(Clients + "Doe, John (1234)"));
            Assert.True(S3.DoesS3KeyExist(Clients + "Roe, Jane (5678)"));
            Assert.False(S3.DoesS3KeyExist(Clients + "Nobody (0000)"));
        }

        [Fact]
        public void The_version_list_of_a_key_holds_that_key_alone()
        {
            string docs = Clients + "Doe, John (1234)/Documents/";
            Put(docs + "a.pdf", 10);
            Put(docs + "a.pdf.old", 15);
            Put(docs + "b.pdf", 20);

            // Naming a key keeps "a.pdf.old" out even though it starts with the same text.
            var versions = S3.GetS3KeyVersionList(docs, docs + "a.pdf");
            Assert.Equal(new[] { docs + "a.pdf" }, versions.Select(v => v.Key));
            Assert.Equal(10, versions.Single().size);
        }

        [Fact]
        public void Files_and_folders_are_copied_renamed_moved_and_deleted()
        {
            string doe = Clients + "Doe/";
            Put(doe + "a.pdf", 5);
            // Backslashes and a lower-case "users/clients" are turned into the stored key.
            string lowerDoe = (Prefix + "users/clients/Doe/").Replace('/', '\\');
            S3.CopyFile(lowerDoe + "a.pdf", lowerDoe + "b.pdf");
            S3.RenameFile(doe + "b.pdf", doe + "c.pdf");
            S3.MoveFile(doe + "c.pdf", Clients + "Roe/c.pdf");
            Assert.Equal(new[] { doe + "a.pdf" }, S3.GetS3KeyList(doe));
            Assert.Equal(new[] { Clients + "Roe/c.pdf" }, S3.GetS3KeyList(Clients + "Roe/"));

            // CopyFolderName is given file keys here. The full listing afterwards comes back
            // sorted: Copy, Doe, then Poe.
            S3.CopyFolderName(doe + "a.pdf", Clients + "Copy/a.pdf");
            S3.RenameFolder(Clients + "Roe", Clients + "Poe");
            Assert.Empty(S3.GetS3KeyList(Clients + "Roe/"));
            Assert.Equal(new[] { Clients + "Copy/a.pdf", doe + "a.pdf", Clients + "Poe/c.pdf" }, S3.GetS3KeyList(Clients));

            S3.CreateFolder(Clients + "Empty");
            // An empty folder is kept as one key ending in "/" with size 0.
            Assert.Equal(0, S3.GetS3KeyDetailList(Clients + "Empty/").Single().size);
            S3.DeleteFolder(Clients + "Poe");
            // Backslashes in a delete key are turned into the stored key's slashes as well.
            S3.DeleteFile((Clients + "Copy/a.pdf").Replace('/', '\\'));
            var many = new List<DeleteFileInfo> { new DeleteFileInfo { S3Key = doe + "a.pdf" }, new DeleteFileInfo { S3Key = Clients + "Empty/" } };
            S3.DeleteFiles(many);
            Assert.All(many, d => Assert.Equal(TransmissionResultState.RESULT_SUCCESS, d.Result));
            Assert.Empty(S3.GetS3KeyList(Clients));
        }

        [Fact]
        public void Work_the_storage_refuses_returns_false()
        {
            Put(Clients + "Doe/a.pdf", 5);
            // A second S3Utilities over the same bucket, built with this credential string. Every
            // call through it must return false rather than throw.
            var refused = new S3Utilities("REFUSED||||x||||y", S3.BucketName);
            Assert.False(refused.DeleteMultiS3Objects(new List<string> { Clients + "Doe/a.pdf" }));
            Assert.False(refused.DoesS3KeyExist(Clients + "Doe"));
            Assert.False(refused.CopyFile(Clients + "Doe/a.pdf", Clients + "Doe/b.pdf"));
            Assert.False(refused.RenameFile(Clients + "Doe/a.pdf", Clients + "Doe/b.pdf"));
            Assert.False(refused.MoveFile(Clients + "Doe/a.pdf", Clients + "Roe/a.pdf"));
            Assert.False(refused.sendMyFileToS3(MakeFile("c.pdf", 5), "", Clients + "Doe/c.pdf"));
            // Nothing was changed by the refused calls: only a.pdf remains under the clients
            // folder.
            Assert.Equal(new[] { Clients + "Doe/a.pdf" }, S3.GetS3KeyList(Clients));
        }

        [Fact]
        public void A_client_folder_is_made_from_the_firm_template_once()
        {
            const string template = "FirmTemplate/Users/Clients/Client, Sample (1234)/";
            S3.CreateFolder(template + "Documents from Preparer");
            Put(template + "Welcome.pdf", 7);

            string client = Clients + "New, Client (9999)";
            // The client path is given with backslashes. The new folder copies the template's
            // subfolder and file.
            S3.CreateClient(client.Replace('/', '\\'));
            Assert.Equal(new[] { client + "/Documents from Preparer/", client + "/Welcome.pdf" }, S3.GetS3KeyList(client + "/"));

            // An existing client is left as it is.
            S3.DeleteFile(client + "/Welcome.pdf");
            // A second CreateClient on an existing client does not copy the template again, so
            // Welcome.pdf stays deleted.
            S3.CreateClient(client);
            Assert.Equal(new[] { client + "/Documents from Preparer/" }, S3.GetS3KeyList(client + "/"));
        }
    }
}
