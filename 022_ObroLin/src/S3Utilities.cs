/*
 * Wraps one Amazon S3 client and one bucket name to list, copy, move, delete, upload and download
 * objects, treating key prefixes that end in "/" as folders. A constructor picks the credentials
 * and the bucket. The credentials are either a session string split into three parts or the fixed
 * keys, and the bucket comes from its argument or from application settings. The resulting client
 * serves most methods, while UploadFiles builds a new client on each retry pass. Folder operations
 * chain DoesS3KeyExist and GetS3KeyList, then do a per-key copy or delete, or one batched
 * DeleteMultiS3Objects. Most listing and object methods catch AmazonS3Exception, write a message
 * to the console and return false, an empty list or null rather than throw, while the PB methods
 * hand the work to an S3Progress dialog.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Windows.Forms;
using Amazon;
using Amazon.Runtime;
using Amazon.S3;
using Amazon.S3.Model;
using Amazon.S3.IO;
using Amazon.S3.Transfer;

namespace ObroLin
{
    /// <summary>
    /// Each instance binds one client and one bucket name, both fixed at construction by private
    /// setters. Methods that take their own bucket argument still send their requests through this
    /// same client.
    /// </summary>
    public class S3Utilities
    {
        #region Classes & Fields

        //used for folder listings
        public class S3FolderList
        {
            /// <summary>
            /// FolderName is the key with the listing prefix and any trailing "/" removed, while
            /// FolderS3Key keeps the full key or common prefix as S3 returned it. Both start as
            /// empty strings, not null.
            /// </summary>
            public string FolderName = "";
            public string FolderS3Key = "";
        }

        //used for folder listings
        public class S3FolderDetailList
        {
            /// <summary>
            /// Filled either from a common prefix in GetFolderList, where size is 0 and
            /// LastModified is the time of listing, or from a real object in GetS3KeyDetailList,
            /// where both values come from S3.
            /// </summary>
            public string FolderName { get; set; }
            public string FolderS3Key { get; set; }
            public long size { get; set; }
            public DateTime LastModified { get; set; }
        }

        //used for folder listings
        public class S3FolderDetailVersionList
        {
            /// <summary>
            /// One row per S3ObjectVersion, copied field for field by the two-argument
            /// GetS3KeyVersionList. A delete marker appears as its own row with IsDeleteMarker set.
            /// </summary>
            public string Key { get; set; }
            public long size { get; set; }
            public DateTime LastModified { get; set; }
            public bool IsDeleteMarker { get; set; }
            public bool IsLatest { get; set; }
            public string VersionId { get; set; }
            public string ETag { get; set; }
        }
        /// <summary>
        /// Client built by the constructor and used by the listing, copy, delete and download
        /// methods; UploadFiles builds its own per pass. When it is null, direct calls such as
        /// ListObjects throw NullReferenceException, which the AmazonS3Exception handlers do not
        /// catch.
        /// </summary>
        public AmazonS3Client CurrentS3Client { get; private set; }
        /// <summary>
        /// The raw session string given to the first constructor, kept so UploadFiles can rebuild a
        /// client on each pass. It is null for an instance made with the bucket-only constructor.
        /// </summary>
        public string TempCredentials { get; private set; }
        /// <summary>
        /// Target bucket for requests, except in GetClientFileList and ListingObjects, which take a
        /// bucket argument, and UploadSFPFile, which names a fixed one.
        /// </summary>
        public string BucketName { get; private set; } = "";
        #endregion Classes & Fields
        #region Constructors
        /// <summary>
        /// Requires a session string and throws ArgumentException on null. A call with a single
        /// string argument binds to the bucket-only constructor below, because that overload needs
        /// no default filled in. Credentials must therefore be passed with a second argument, e.g.
        /// new S3Utilities(creds, null).
        /// </summary>
        public S3Utilities(string TempCreds, string BucketNameIn = null)
        {
            if (TempCreds == null)
                throw new ArgumentException("TempCreds cannot be null.");

            CurrentS3Client = GetAmazonS3Client(TempCreds);
            TempCredentials = TempCreds;

            if (BucketNameIn == null)
            {
                // With no bucket argument, the useProductionStorage setting chooses between the
                // production and development bucket settings. An empty-string argument is kept as
                // given, since only null triggers this lookup.
                if (Properties.Settings.Default.useProductionStorage)
                    BucketName = Properties.Settings.Default.PROD_Amazon_Bucket;
                else
                    BucketName = Properties.Settings.Default.DEV_Amazon_Bucket;
            }
            else
            {
                BucketName = BucketNameIn;
            }
        }
        /// <summary>
        /// Builds the client from the fixed keys in GetAmazonS3Client2 and leaves TempCredentials
        /// null. The bucket rule is the same as in the other constructor.
        /// </summary>
        public S3Utilities(string BucketNameIn = null)
        {
            CurrentS3Client = GetAmazonS3Client2();

            if (BucketNameIn == null)
            {
                if (Properties.Settings.Default.useProductionStorage)
                    BucketName = Properties.Settings.Default.PROD_Amazon_Bucket;
                else
                    BucketName = Properties.Settings.Default.DEV_Amazon_Bucket;
            }
            else
            {
                BucketName = BucketNameIn;
            }
        }
        #endregion

        #region Base Methods
        /// <summary>
        /// Returns a directory view over the given path in this instance's bucket, built on
        /// CurrentS3Client.
        /// </summary>
        public S3DirectoryInfo GetSDI(string path)
        {
            return new S3DirectoryInfo(CurrentS3Client, BucketName, path);
        }
        /// <summary>
        /// Builds a client from the two key strings held in this method, in the us-east-1 region,
        /// with no session token.
        /// </summary>
        public AmazonS3Client GetAmazonS3Client2()
        {
            string clientAccessKeyID = "YOUR_ACCESS_KEY_ID";
            string clientSecretAccessKeyId = "YOUR_SECRET_ACCESS_KEY";

            return new AmazonS3Client(clientAccessKeyID, clientSecretAccessKeyId, RegionEndpoint.USEast1);
        }
        /// <summary>
        /// Both successful paths yield a client for us-east-1, and the caller owns it. UploadFiles
        /// disposes each one after its pass, while the constructor keeps its client for the
        /// instance's lifetime.
        /// </summary>
        public AmazonS3Client GetAmazonS3Client(string TempCreds)
        {
            string delimiter = "||||";
            // The credentials string must have three segments joined by "||||": access key, secret
            // key, session token. Empty segments are kept in the split. Any count other than three
            // returns null, and the constructor then stores a null client. No string at all, as an
            // instance made with only a bucket name holds, gives the fixed-key client.
            if (TempCreds == null)
                return GetAmazonS3Client2();
            // For example "id||||secret||||token" gives three parts and a client, while
            // "id||||secret" gives two parts and the method returns null.
            string[] temp = TempCreds.Split(new string[] { delimiter }, StringSplitOptions.None);

            if (temp.Length == 3)
            {
                string accessKeyId = temp[0];
                string secretAccessKeyId = temp[1];
                string token = temp[2];
                // Session credentials need all three parts, and the token is sent with every
                // request this client signs.
                SessionAWSCredentials s = new SessionAWSCredentials(accessKeyId, secretAccessKeyId, token);
                // Instantiate our Amazon S3 object using the S3Objects region.
                return new AmazonS3Client(s, RegionEndpoint.USEast1);
            }
            else
                return null;
        }

        #region S3 Object Methods
        /// <summary>
        /// Starts one upload through an S3Progress dialog built on this instance, with no
        /// credentials callback or error handler. ShowDialog blocks until the dialog closes, then
        /// the dialog's single-operation result is returned before the using block disposes the
        /// form.
        /// </summary>
        public TransmissionResult UploadFilePB(string filePath, string s3KeyIn)
        {
            using (S3Progress UploadProgressForm = new S3Progress(this, null, null))
            {
                UploadProgressForm.StartUpload(filePath, s3KeyIn);
                UploadProgressForm.ShowDialog();
                return UploadProgressForm.SingleOperationResult;
            }
        }
        /// <summary>
        /// Batch form without a credentials callback or error handler, delegating to the overload
        /// below.
        /// </summary>
        public void UploadFilePB(List<GridProgressData> GridDataListIn)
        {
            UploadFilePB(GridDataListIn, null, null);
        }
        /// <summary>
        /// Loads the rows into the dialog's grid before it is shown, passes the same list to
        /// ShowDialog, and disposes the form once it closes.
        /// </summary>
        public void UploadFilePB(List<GridProgressData> GridDataListIn, Func<string> tempCredentialsFunc, Action<IEnumerable<GridProgressData>> onUploadErrorAction)
        {
            using (S3Progress UploadProgressForm = new S3Progress(this, tempCredentialsFunc, onUploadErrorAction))
            {
                UploadProgressForm.LoadGrid(GridDataListIn);
                UploadProgressForm.ShowDialog(GridDataListIn);
            }
        }
        /// <summary>
        /// Without a credentials callback the loop in the overload makes a single pass, so each
        /// failed file keeps its ERRORED result and exception.
        /// </summary>
        public void UploadFiles(List<UploadDownloadFileInfo> filesToUpload)
        {
            UploadFiles(filesToUpload, null, null);
        }
        /// <summary>
        /// Uploads each file with TransferUtility and writes SUCCESSFUL or ERRORED, with the
        /// exception, back onto the caller's objects. A single file's failure is not thrown, and
        /// each later pass retries only the files that failed in the previous pass.
        /// </summary>
        public void UploadFiles(List<UploadDownloadFileInfo> filesToUpload, Func<string> tempCredentialsFunc, Action<IEnumerable<UploadDownloadFileInfo>> onUploadErrorAction)
        {
            // This map is shared across passes. On a retry the entry from the first attempt is
            // kept: TotalSize stays as first reported and only Uploaded is raised.
            Dictionary<UploadDownloadFileInfo, S3Progress.UploadedItemProgress> UploadedByteCounts = new Dictionary<UploadDownloadFileInfo, S3Progress.UploadedItemProgress>();

            // One pass without a callback and up to five with one, each later pass fetching
            // credentials again through the callback.
            int numberOfRetries = 1;
            
            if (tempCredentialsFunc != null)
                numberOfRetries = 5;

            // A separate list, so narrowing it to the failures between passes leaves the caller's
            // list untouched.
            var internalFilesList = filesToUpload.ToList();

            // The loop stops after the pass limit or once every file in the caller's list reads
            // SUCCESSFUL; an empty list satisfies All at once, so no client is built. Example with
            // a callback: 3 files, 1 fails on pass 1, that file alone is tried on pass 2 and
            // succeeds, and the check then ends the loop.
            for(int counter = 0; counter < numberOfRetries && !filesToUpload.All(f => f.Result == TransmissionResultState.SUCCESSFUL); counter++)
            {
                // A new client is built on every pass so that a credentials callback can hand in
                // refreshed session credentials. Without a callback, every pass reuses
                // TempCredentials, or the fixed keys when the instance was made without them.
                using (AmazonS3Client AmazonS3Client = GetAmazonS3Client(tempCredentialsFunc == null ? TempCredentials : tempCredentialsFunc()))
                using (TransferUtility fileTransferUtility = new TransferUtility(AmazonS3Client))
                {
                    // Collects this pass's failures. It becomes the next pass's work list and the
                    // argument to onUploadErrorAction.
                    var errorFiles = new List<UploadDownloadFileInfo>();

                    foreach (var currentFile in internalFilesList)
                    {
                        try
                        {
                            // Each object is written with S3-managed AES256 encryption. 5242880 is
                            // 5 × 1024 × 1024, so when TransferUtility splits a file into parts, a
                            // 17 MB file goes as parts of 5, 5, 5 and 2 MB.
                            var transferRequest = new TransferUtilityUploadRequest
                            {
                                BucketName = BucketName,
                                FilePath = currentFile.FilePath,
                                Key = currentFile.S3Key,
                                PartSize = 5242880, // Set to 5MB part size
                                ServerSideEncryptionMethod = ServerSideEncryptionMethod.AES256,
                            };

                            // Records progress per file object under a lock on the shared map. The
                            // handler captures this iteration's currentFile, so each request's
                            // events land on that file's own entry.
                            transferRequest.UploadProgressEvent += (sender, args) =>
                            {
                                lock (UploadedByteCounts)
                                if (!UploadedByteCounts.ContainsKey(currentFile))
                                    UploadedByteCounts.Add(currentFile, new S3Progress.UploadedItemProgress { TotalSize = args.TotalBytes, Uploaded = args.TransferredBytes });
                                else
                                    // The parts of a multipart upload report from several threads, so a
                                    // smaller count can arrive after the last one.
                                    UploadedByteCounts[currentFile].Uploaded = Math.Max(UploadedByteCounts[currentFile].Uploaded, args.TransferredBytes);
                            };

                            // Upload blocks until the transfer completes or throws. A throw jumps
                            // straight to the catch, so a failed file never reaches the
                            // completeness check.
                            fileTransferUtility.Upload(transferRequest);
                            // The SDK raises progress events on a thread of its own, so the last one
                            // can arrive after Upload returns; the map is read only under its lock.
                            System.Threading.SpinWait.SpinUntil(() => { lock (UploadedByteCounts) return UploadedByteCounts.TryGetValue(currentFile, out var p) && p.Uploaded == p.TotalSize; }, 5000);

                            // If no progress event was recorded for this file, the indexer throws
                            // KeyNotFoundException and the catch below marks the file ERRORED. A
                            // finished upload counts as successful only when the highest reported
                            // byte count equals the total, e.g. 10485760 of 10485760.
                            lock (UploadedByteCounts)
                            if (UploadedByteCounts[currentFile].TotalSize != UploadedByteCounts[currentFile].Uploaded)
                            {
                                // The WebException is only stored for the caller to read; it is
                                // not thrown.
                                currentFile.Result = TransmissionResultState.ERRORED;
                                currentFile.Exception = new WebException("Unspecified error uploading document.");
                                errorFiles.Add(currentFile);
                            }
                            else
                                currentFile.Result = TransmissionResultState.SUCCESSFUL;

                        }
                        catch (Exception ex)
                        {
                            // Any exception type, including the KeyNotFoundException above or an
                            // SDK failure, marks only this file, and the loop goes on to the next
                            // one.
                            currentFile.Result = TransmissionResultState.ERRORED;
                            currentFile.Exception = ex;
                            errorFiles.Add(currentFile);
                        }


                    }

                    // Files that succeeded drop out here, and only this pass's failures are tried
                    // again.
                    internalFilesList = errorFiles;

                    // The handler runs once for each pass that had failures, so with five passes
                    // it can run up to five times, each time with that pass's failing files.
                    if (errorFiles.Any() && onUploadErrorAction != null)
                        onUploadErrorAction(errorFiles);
                }
            }
        }
        /// <summary>
        /// Download counterpart of the single-file UploadFilePB. The dialog starts the transfer,
        /// blocks until closed, and its result is returned.
        /// </summary>
        public TransmissionResult DownloadFilePB(string filePath, string s3KeyIn)
        {
            using (S3Progress DownloadProgressForm = new S3Progress(this, null, null))
            {
                DownloadProgressForm.StartDownload(filePath, s3KeyIn);
                DownloadProgressForm.ShowDialog();
                return DownloadProgressForm.SingleOperationResult;
            }
        }
        /// <summary>
        /// Loads the grid and shows the dialog in download mode, passing showMessageBox through.
        /// </summary>
        public void DownLoadFilePB(List<GridProgressData> GridDataListIn, bool showMessageBox = true)
        {
            S3Progress DownloadProgressForm = new S3Progress(this, null, null);
            DownloadProgressForm.LoadGrid(GridDataListIn);
            DownloadProgressForm.ShowDialog(GridDataListIn, true, showMessageBox);
        }
        /// <summary>
        /// Downloads sequentially over the instance's client with no retry, recording SUCCESSFUL or
        /// ERRORED plus the exception on each item. Every exception type is caught per file, so a
        /// failed transfer does not make the method throw.
        /// </summary>
        public void DownloadFiles(List<UploadDownloadFileInfo> filesToDownload)
        {
            AmazonS3Client AmazonS3Client = CurrentS3Client;
            TransferUtility fileTransferUtility = new TransferUtility(AmazonS3Client);

            foreach (var currentFile in filesToDownload)
            {
                try
                {
                    var transferRequest = new TransferUtilityDownloadRequest
                    {
                        BucketName = BucketName,
                        FilePath = currentFile.FilePath,
                        Key = currentFile.S3Key,
                    };

                    // Download blocks until the file is written to FilePath or throws, and only a
                    // normal return marks the item SUCCESSFUL.
                    fileTransferUtility.Download(transferRequest);
                    currentFile.Result = TransmissionResultState.SUCCESSFUL;
                }
                catch (Exception ex)
                {
                    currentFile.Result = TransmissionResultState.ERRORED;
                    currentFile.Exception = ex;
                }
            }
        }
        #endregion

        /// <summary>
        /// Lists the immediate subfolders under "firms" + StartPath, one level deep. The "/"
        /// delimiter makes S3 group deeper keys into common prefixes, and on AmazonS3Exception the
        /// method logs and returns an empty list.
        /// </summary>
        public IList<S3FolderDetailList> GetFolderList(string StartPath)
        {

            try
            {

                // Example: StartPath "/acme/docs/" gives prefix "firms/acme/docs/". Keys
                // "firms/acme/docs/a/x.pdf" and "firms/acme/docs/a/y.pdf" then collapse into the
                // single common prefix "firms/acme/docs/a/".
                ListObjectsRequest request = new ListObjectsRequest
                {
                    BucketName = BucketName,
                    Prefix = "firms" + StartPath,
                    Delimiter = "/",

                };

                IList<S3FolderDetailList> results = new List<S3FolderDetailList>();
                List<string> folderfolder = new List<string>();
                ListObjectsResponse response;
                do
                {
                    response = CurrentS3Client.ListObjects(request);

                    // Process the response.
                    foreach (string s3Object in response.CommonPrefixes)
                    {

                        // Removing the prefix and then the trailing "/" turns "firms/acme/docs/a/"
                        // into "a". String.Replace removes every occurrence of the prefix text,
                        // not only the leading one.
                        string tempKey = s3Object.Replace(request.Prefix, "");
                        tempKey = tempKey.TrimEnd('/');

                        //don't add duplicae name
                        if (!folderfolder.Contains(tempKey))
                        {
                            S3FolderDetailList s3Folder = new S3FolderDetailList();
                            s3Folder.FolderName = tempKey;
                            s3Folder.FolderS3Key = s3Object;
                            // Common prefixes carry no date or size, so the entry gets the time of
                            // listing and 0.
                            s3Folder.LastModified = DateTime.Now;
                            s3Folder.size = 0;
                            results.Add(s3Folder);
                            folderfolder.Add(tempKey);
                        }

                    }

                    // Paging resumes after the last key or prefix of this page. S3 returns
                    // NextMarker when a delimiter is set, as it is here.
                    request.Marker = response.NextMarker;
                } while (response.IsTruncated);

                return results;
            }
            catch (AmazonS3Exception amazonS3Exception)
            {
                // Only the two credential error codes get a distinct message; any other S3 error
                // is logged with its text. Exceptions of other types propagate to the caller.
                if (amazonS3Exception.ErrorCode != null && (amazonS3Exception.ErrorCode.Equals("InvalidAccessKeyId")
                    || amazonS3Exception.ErrorCode.Equals("InvalidSecurity")))
                {
                    Console.WriteLine("Check the provided AWS Credentials.");
                }
                else
                {
                    Console.WriteLine(
                        "Error occurred. Message:'{0}' when listing objects",
                        amazonS3Exception.Message);
                }
            }
            // Reached only after a caught AmazonS3Exception, so callers get the same empty list as
            // for a folder with no subfolders.
            return new List<S3FolderDetailList>();

        }
        /// <summary>
        /// Same one-level listing as the overload above, but returns only the names, deduplicated
        /// and sorted.
        /// </summary>
        public List<string> GetFolderList(string DomainName, string StartPath)
        {

            try
            {

                ListObjectsRequest request = new ListObjectsRequest
                {
                    BucketName = BucketName,
                    Prefix = "firms" + StartPath,
                    Delimiter = "/",

                };

                List<string> results = new List<string>();

                ListObjectsResponse response;
                do
                {
                    response = CurrentS3Client.ListObjects(request);

                    // Process the response.
                    foreach (string s3Object in response.CommonPrefixes)
                    {

                        string tempKey = s3Object.Replace(request.Prefix, "");
                        tempKey = tempKey.TrimEnd('/');

                        //don't add duplicae name
                        if (!results.Contains(tempKey))
                        {
                            results.Add(tempKey);
                        }

                    }

                    request.Marker = response.NextMarker;
                } while (response.IsTruncated);


                // List.Sort with no comparer uses the default string comparer, which is
                // culture-sensitive. The order follows the current culture rather than the ordinal
                // key order S3 returns.
                results.Sort();
                return results;
            }
            catch (AmazonS3Exception amazonS3Exception)
            {
                if (amazonS3Exception.ErrorCode != null && (amazonS3Exception.ErrorCode.Equals("InvalidAccessKeyId")
                    || amazonS3Exception.ErrorCode.Equals("InvalidSecurity")))
                {
                    Console.WriteLine("Check the provided AWS Credentials.");
                }
                else
                {
                    Console.WriteLine(
                        "Error occurred. Message:'{0}' when listing objects",
                        amazonS3Exception.Message);
                }
            }
            return new List<string>();

        }
        /// <summary>
        /// Same one-level listing, returning name and full prefix for each common prefix without
        /// deduplication.
        /// </summary>
        public List<S3FolderList> GetS3FolderList(string DomainName, string StartPath)
        {

            try
            {

                ListObjectsRequest request = new ListObjectsRequest
                {
                    BucketName = BucketName,
                    Prefix = "firms" + StartPath,
                    Delimiter = "/",

                };

                List<S3FolderList> results = new List<S3FolderList>();

                ListObjectsResponse response;
                do
                {
                    response = CurrentS3Client.ListObjects(request);

                    // Process the response.
                    foreach (string S3Object in response.CommonPrefixes)
                    {

                        string tempKey = S3Object.Replace(request.Prefix, "");
                        tempKey = tempKey.TrimEnd('/');

                        S3FolderList s3Folder = new S3FolderList();
                        s3Folder.FolderName = tempKey;
                        s3Folder.FolderS3Key = S3Object;
                        results.Add(s3Folder);

                    }

                    request.Marker = response.NextMarker;
                } while (response.IsTruncated);

                return results;
            }
            catch (AmazonS3Exception amazonS3Exception)
            {
                if (amazonS3Exception.ErrorCode != null && (amazonS3Exception.ErrorCode.Equals("InvalidAccessKeyId")
                    || amazonS3Exception.ErrorCode.Equals("InvalidSecurity")))
                {
                    Console.WriteLine("Check the provided AWS Credentials.");
                }
                else
                {
                    Console.WriteLine(
                        "Error occurred. Message:'{0}' when listing objects",
                        amazonS3Exception.Message);
                }
            }
            return new List<S3FolderList>();

        }
        /// <summary>
        /// Lists every key under the prefix recursively, with no delimiter. It keeps either folder
        /// markers or files, depending on bShowFiles.
        /// </summary>
        public List<S3FolderList> GetS3FolderListFromPrefix(string DomainName, string StartPath, bool bShowFiles)
        {
            const string PlaceHolder = "_$folder$";

            List<S3FolderList> results = new List<S3FolderList>();
            try
            {
                string prefix = "";
                // A path already starting with "firms/" is used as is, e.g. "firms/acme/";
                // anything else gets "firms" in front, so "/acme/" becomes "firms/acme/". The test
                // trims spaces, but the prefix keeps the untrimmed string.
                if (StartPath.Trim().StartsWith("firms/"))
                {
                    prefix = StartPath;
                }
                else
                {
                    prefix = "firms" + StartPath;
                }

                ListObjectsRequest request = new ListObjectsRequest
                {
                    BucketName = BucketName,
                    Prefix = prefix
                };

                do
                {
                    ListObjectsResponse response = CurrentS3Client.ListObjects(request);
                    IEnumerable<S3Object> s3Objects = null;

                    if (!bShowFiles)
                    {
                        // Folder markers are keys ending in "/" with size 0 or 1, like the empty
                        // objects CreateFolder writes. Their names come back with the trailing "/"
                        // removed.
                        s3Objects = response.S3Objects.Where(x => x.Key.EndsWith("/") && x.Size <= 1);
                    }
                    else
                    {
                        // Files are keys not ending in "/". With no delimiter, files in deeper
                        // subfolders are included, with their relative path as FolderName.
                        s3Objects = response.S3Objects.Where(x => !x.Key.EndsWith("/") && x.Size >= 0);
                    }

                    foreach (var currentFile in s3Objects)
                    {

                        // Example: prefix "firms/acme/" and key "firms/acme/sub/a.pdf" give
                        // FolderName "sub/a.pdf".
                        string tempKey = currentFile.Key.Replace(request.Prefix, "");
                        tempKey = tempKey.TrimEnd('/');

                        S3FolderList s3Folder = new S3FolderList
                        {
                            FolderName = tempKey,
                            FolderS3Key = currentFile.Key
                        };
                        results.Add(s3Folder);

                    }

                    //The list can be truncated...then we need to get the continuing data.
                    if (!response.IsTruncated)
                    {
                        // Setting request to null is the loop's stop signal. On a truncated page
                        // the marker moves on and the same request object is sent again.
                        request = null;
                    }
                    else
                    {
                        request.Marker = response.NextMarker;
                    }
                } while (request != null);

                return results;
            }
            catch (AmazonS3Exception amazonS3Exception)
            {
                if (amazonS3Exception.ErrorCode != null && (amazonS3Exception.ErrorCode.Equals("InvalidAccessKeyId")
                    || amazonS3Exception.ErrorCode.Equals("InvalidSecurity")))
                {
                    Console.WriteLine("Check the provided AWS Credentials.");
                }
                else
                {
                    Console.WriteLine(
                        "Error occurred. Message:'{0}' when listing objects",
                        amazonS3Exception.Message);
                }
            }
            return new List<S3FolderList>();
        }
        /// <summary>
        /// Lists every key under DomainFolder + "/" in the given bucket, not this instance's
        /// bucket, as names relative to that folder padded to 48 characters. On AmazonS3Exception
        /// it logs and returns whatever was gathered so far.
        /// </summary>
        public List<string> GetClientFileList(string s3Bucket, string DomainFolder)
        {

            List<string> outputList = new List<string>();
            StringBuilder rtn = new StringBuilder(1024);

            try
            {

                ListObjectsRequest request = new ListObjectsRequest
                {
                    BucketName = s3Bucket,
                    Prefix = DomainFolder + "/"
                };

                do
                {
                    ListObjectsResponse response = CurrentS3Client.ListObjects(request);

                    // Process the response.
                    foreach (S3Object entry in response.S3Objects)
                    {
                        int nWidth = 48; // width of the field
                        string temp = entry.Key.Trim();
                        // Every listed key begins with the prefix, so cutting its length leaves
                        // the relative name: "acme/docs/a.pdf" under "acme" gives "docs/a.pdf".
                        temp = temp.Substring((DomainFolder + "/").Length);
                        if (temp.Length > nWidth) // string longer then field width
                            nWidth = 1;
                        else
                            // find how many pad chars this string requires
                            nWidth = nWidth - temp.Length;

                        //don't add placeholders
                        if (!temp.Contains("$folder$"))
                        {
                            // PadRight adds spaces up to 48 characters and never truncates, so a
                            // 60-character name is returned whole. Keys containing "$folder$" are
                            // left out before this point.
                            temp = temp.PadRight(48, ' ');

                            string result = temp;
                            outputList.Add(result);
                        }

                    }

                    //The list can be truncated...then we need to get the continuing data.
                    if (!response.IsTruncated)
                    {
                        request = null;
                    }
                    else
                    {
                        request.Marker = response.NextMarker;
                    }

                } while (request != null);
                return outputList;
            }
            catch (AmazonS3Exception amazonS3Exception)
            {
                if (amazonS3Exception.ErrorCode != null && (amazonS3Exception.ErrorCode.Equals("InvalidAccessKeyId")
                    || amazonS3Exception.ErrorCode.Equals("InvalidSecurity")))
                {
                    Console.WriteLine("Check the provided AWS Credentials.");
                    Console.WriteLine("To sign up for service, go to http://aws.amazon.com/s3");
                }
                else
                {
                    Console.WriteLine(
                        "Error occurred. Message:'{0}' when listing objects",
                        amazonS3Exception.Message);
                }
            }
            return outputList;
        }
        /// <summary>
        /// Returns every object under DomainFolder + "/" in the named bucket and adds their sizes
        /// to ReturnTotalSize.
        /// </summary>
        public List<S3Object> ListingObjects(string bucketName, string DomainFolder, ref long ReturnTotalSize)
        {
            List<S3Object> outputList = new List<S3Object>();
            try
            {

                ListObjectsRequest request = new ListObjectsRequest
                {
                    BucketName = bucketName,
                    Prefix = DomainFolder + "/"
                };

                do
                {
                    ListObjectsResponse response = CurrentS3Client.ListObjects(request);

                    // Process the response.
                    foreach (S3Object entry in response.S3Objects)
                    {
                        // The total is added to, not reset: a caller passing 100 with objects of
                        // 10 and 20 bytes gets 130. After an AmazonS3Exception on a later page,
                        // the list and total keep what the earlier pages added.
                        ReturnTotalSize += entry.Size;
                        outputList.Add(entry);

                    }

                    //The list can be truncated...then we need to get the continuing data.
                    if (!response.IsTruncated)
                    {
                        request = null;
                    }
                    else
                    {
                        request.Marker = response.NextMarker;
                    }

                } while (request != null);
            }
            catch (AmazonS3Exception amazonS3Exception)
            {
                if (amazonS3Exception.ErrorCode != null && (amazonS3Exception.ErrorCode.Equals("InvalidAccessKeyId")
                    || amazonS3Exception.ErrorCode.Equals("InvalidSecurity")))
                {
                    Console.WriteLine("Check the provided AWS Credentials.");
                    Console.WriteLine("To sign up for service, go to http://aws.amazon.com/s3");
                }
                else
                {
                    Console.WriteLine(
                        "Error occurred. Message:'{0}' when listing objects",
                        amazonS3Exception.Message);
                }
            }
            return outputList;
        }
        /// <summary>
        /// Copies one object within this bucket. It returns true on success, or false after a
        /// logged AmazonS3Exception.
        /// </summary>
        public bool CopyFile(string SourceKey, string DestinationKey)
        {
            try
            {
                string aSource = SourceKey.Replace("\\", "/");
                string aDest = DestinationKey.Replace("\\", "/");
                CopyObjectRequest request = new CopyObjectRequest
                {
                    SourceBucket = BucketName,
                    SourceKey = aSource.Replace("/users/clients", "/Users/Clients"),
                    DestinationBucket = BucketName,
                    DestinationKey = aDest.Replace("/users/clients", "/Users/Clients")
                };

                // If the first copy throws anything, the keys are set again and the copy is
                // attempted once more. An AmazonS3Exception from that attempt reaches the outer
                // handler and gives false, while other exception types propagate.
                try
                {
                    CurrentS3Client.CopyObject(request);
                }
                catch (Exception)
                {
                    request.SourceKey = aSource.Replace("/users/clients", "/Users/Clients");
                    request.DestinationKey = aDest.Replace("/users/clients", "/Users/Clients");
                    CurrentS3Client.CopyObject(request);
                }

                return true;
            }
            catch (AmazonS3Exception amazonS3Exception)
            {
                if (amazonS3Exception.ErrorCode != null && (amazonS3Exception.ErrorCode.Equals("InvalidAccessKeyId")
                    || amazonS3Exception.ErrorCode.Equals("InvalidSecurity")))
                {
                    Console.WriteLine("Check the provided AWS Credentials.");
                }
                else
                {
                    Console.WriteLine(
                        "Error occurred. Message:'{0}' when listing objects",
                        amazonS3Exception.Message);
                }
            }
            return false;

        }
        /// <summary>
        /// Moves one object by copying it to the new key and then deleting the source, since S3 has
        /// no rename operation.
        /// </summary>
        public bool RenameFile(string SourceKey, string DestinationKey)
        {
            try
            {
                string aSource = SourceKey.Replace("\\", "/");
                string aDest = DestinationKey.Replace("\\", "/");
                CopyObjectRequest request = new CopyObjectRequest
                {
                    SourceBucket = BucketName,
                    SourceKey = aSource.Replace("/users/clients", "/Users/Clients"),
                    DestinationBucket = BucketName,
                    DestinationKey = aDest.Replace("/users/clients", "/Users/Clients")
                };

                try
                {
                    CurrentS3Client.CopyObject(request);
                }
                catch (Exception)
                {
                    request.SourceKey = aSource.Replace("/users/clients", "/Users/Clients");
                    request.DestinationKey = aDest.Replace("/users/clients", "/Users/Clients");
                    CurrentS3Client.CopyObject(request);
                }

                //deleate old file
                DeleteObjectRequest request2 = new DeleteObjectRequest
                {
                    BucketName = BucketName,
                    Key = request.SourceKey
                };
                // The delete runs only after a copy has returned, so a failed copy leaves the
                // source in place. It uses the normalized source key stored in the copy request.
                CurrentS3Client.DeleteObject(request2);

                return true;
            }
            catch (AmazonS3Exception amazonS3Exception)
            {
                if (amazonS3Exception.ErrorCode != null && (amazonS3Exception.ErrorCode.Equals("InvalidAccessKeyId")
                    || amazonS3Exception.ErrorCode.Equals("InvalidSecurity")))
                {
                    Console.WriteLine("Check the provided AWS Credentials.");
                }
                else
                {
                    Console.WriteLine(
                        "Error occurred. Message:'{0}' when listing objects",
                        amazonS3Exception.Message);
                }
            }
            return false;
        }
        /// <summary>
        /// Copy-then-delete with the keys exactly as given, with no slash or case rewriting.
        /// RenameFolder calls it once per key.
        /// </summary>
        public bool RenameFolderName(string SourceKey, string DestinationKey)
        {
            try
            {
                CopyObjectRequest request = new CopyObjectRequest
                {
                    SourceBucket = BucketName,
                    SourceKey = SourceKey,
                    DestinationBucket = BucketName,
                    DestinationKey = DestinationKey
                };

                CurrentS3Client.CopyObject(request);

                //deleate old file
                DeleteObjectRequest request2 = new DeleteObjectRequest
                {
                    BucketName = BucketName,
                    Key = request.SourceKey
                };
                CurrentS3Client.DeleteObject(request2);

                return true;
            }
            catch (AmazonS3Exception amazonS3Exception)
            {
                if (amazonS3Exception.ErrorCode != null && (amazonS3Exception.ErrorCode.Equals("InvalidAccessKeyId")
                    || amazonS3Exception.ErrorCode.Equals("InvalidSecurity")))
                {
                    Console.WriteLine("Check the provided AWS Credentials.");
                }
                else
                {
                    Console.WriteLine(
                        "Error occurred. Message:'{0}' when listing objects",
                        amazonS3Exception.Message);
                }
            }
            return false;
        }
        /// <summary>
        /// Copy only, with the keys used exactly as given; CreateClient calls it once per template
        /// key.
        /// </summary>
        public bool CopyFolderName(string SourceKey, string DestinationKey)
        {
            try
            {
                CopyObjectRequest request = new CopyObjectRequest
                {
                    SourceBucket = BucketName,
                    SourceKey = SourceKey,
                    DestinationBucket = BucketName,
                    DestinationKey = DestinationKey
                };

                CurrentS3Client.CopyObject(request);

                return true;
            }
            catch (AmazonS3Exception amazonS3Exception)
            {
                if (amazonS3Exception.ErrorCode != null && (amazonS3Exception.ErrorCode.Equals("InvalidAccessKeyId")
                    || amazonS3Exception.ErrorCode.Equals("InvalidSecurity")))
                {
                    Console.WriteLine("Check the provided AWS Credentials.");
                }
                else
                {
                    Console.WriteLine(
                        "Error occurred. Message:'{0}' when listing objects",
                        amazonS3Exception.Message);
                }
            }
            return false;

        }
        /// <summary>
        /// Moves every object under one folder prefix to another by rewriting each key and calling
        /// RenameFolderName. True is returned on every path that returns, including after a logged
        /// AmazonS3Exception.
        /// </summary>
        public bool RenameFolder(string SourceKey, string DestinationKey)
        {
            try
            {

                //check to ensure the folder exits and files exist in it, this is because amazon does not support folders/directories and imitates then with a / in the name followed by a / string length of 0
                //Check S3Key Exists will not detect these situations.
                //get a list of files
                string aSource = SourceKey.Replace("\\", "/");
                string aDest = DestinationKey.Replace("\\", "/");

                // Both prefixes end in exactly one "/", so "firms/a" and "firms/a/" both become
                // "firms/a/". The Replace below then cannot match a sibling such as "firms/ab/".
                aSource = aSource.TrimEnd('/') + "/";
                aDest = aDest.TrimEnd('/') + "/";

                // An empty or absent folder skips the loop. DoesS3KeyExist checks for at least one
                // object under this same prefix.
                if (DoesS3KeyExist(aSource))
                {
                    List<string> temp = GetS3KeyList(aSource);
                    foreach (string name in temp)
                    {
                        string _SourceKey = name;
                        // Example: "firms/a/x/y.pdf" with aSource "firms/a/" and aDest "firms/b/"
                        // becomes "firms/b/x/y.pdf". The marker "firms/a/" itself maps to
                        // "firms/b/", so it moves too.
                        string _DestinationKey = name.Replace(aSource, aDest);
                        RenameFolderName(_SourceKey, _DestinationKey);
                        //Rename and move each file into new directory
                    }
                }
                return true;
            }

            catch (AmazonS3Exception amazonS3Exception)
            {
                if (amazonS3Exception.ErrorCode != null && (amazonS3Exception.ErrorCode.Equals("InvalidAccessKeyId")
                    || amazonS3Exception.ErrorCode.Equals("InvalidSecurity")))
                {
                    Console.WriteLine("Check the provided AWS Credentials.");
                }
                else
                {
                    Console.WriteLine(
                        "Error occurred. Message:'{0}' when listing objects",
                        amazonS3Exception.Message);
                }
            }
            return true;
        }
        /// <summary>
        /// Creates a client folder by copying every object under a fixed template prefix to
        /// clientPath, but only when clientPath holds no objects yet. An existing folder is left
        /// untouched, and true is still returned.
        /// </summary>
        public bool CreateClient(string clientPath)
        {
            try
            {
                string aDest = clientPath.Replace("\\", "/");
                string aSource = "FirmTemplate/Users/Clients/Client, Sample (1234)";
                string orginalPath = aSource + "/";

                aDest = aDest.TrimEnd('/') + "/";

                if (!DoesS3KeyExist(aDest))
                {
                    List<string> temp = GetS3KeyList(orginalPath);
                    foreach (string name in temp)
                    {
                        string fixedName = name;
                        // Each template key keeps its path below the template prefix, so
                        // "<template>/Docs/a.pdf" lands at clientPath + "/Docs/a.pdf".
                        string _DestinationKey = name.Replace(orginalPath, aDest);
                        CopyFolderName(fixedName, _DestinationKey);
                    }
                }
                return true;
            }

            catch (AmazonS3Exception amazonS3Exception)
            {
                if (amazonS3Exception.ErrorCode != null && (amazonS3Exception.ErrorCode.Equals("InvalidAccessKeyId")
                    || amazonS3Exception.ErrorCode.Equals("InvalidSecurity")))
                {
                    Console.WriteLine("Check the provided AWS Credentials.");
                }
                else
                {
                    Console.WriteLine(
                        "Error occurred. Message:'{0}' when listing objects",
                        amazonS3Exception.Message);
                }
            }
            return true;
        }
        /// <summary>
        /// Same copy-then-delete sequence and key rewriting as RenameFile.
        /// </summary>
        public bool MoveFile(string SourceKey, string DestinationKey)
        {
            try
            {
                string aSource = SourceKey.Replace("\\", "/");
                string aDest = DestinationKey.Replace("\\", "/");
                CopyObjectRequest request = new CopyObjectRequest
                {
                    SourceBucket = BucketName,
                    SourceKey = aSource.Replace("/users/clients", "/Users/Clients"),
                    DestinationBucket = BucketName,
                    DestinationKey = aDest.Replace("/users/clients", "/Users/Clients")
                };

                try
                {
                    CurrentS3Client.CopyObject(request);
                }
                catch (Exception)
                {
                    request.SourceKey = aSource.Replace("/users/clients", "/Users/Clients");
                    request.DestinationKey = aDest.Replace("/users/clients", "/Users/Clients");
                    CurrentS3Client.CopyObject(request);
                }

                //deleate old file
                DeleteObjectRequest request2 = new DeleteObjectRequest
                {
                    BucketName = BucketName,
                    Key = request.SourceKey
                };
                CurrentS3Client.DeleteObject(request2);

                return true;
            }
            catch (AmazonS3Exception amazonS3Exception)
            {
                if (amazonS3Exception.ErrorCode != null && (amazonS3Exception.ErrorCode.Equals("InvalidAccessKeyId")
                    || amazonS3Exception.ErrorCode.Equals("InvalidSecurity")))
                {
                    Console.WriteLine("Check the provided AWS Credentials.");
                }
                else
                {
                    Console.WriteLine(
                        "Error occurred. Message:'{0}' when listing objects",
                        amazonS3Exception.Message);
                }
            }
            return false;
        }
        /// <summary>
        /// Deletes one key after turning backslashes into "/". There is no handler here, so any
        /// failure reaches the caller.
        /// </summary>
        public void DeleteFile(string SourceKey)
        {
            string amazonSourceKey = SourceKey.Replace("\\", "/");
            DeleteObjectRequest request2 = new DeleteObjectRequest
            {
                BucketName = BucketName,
                Key = amazonSourceKey
            };
            CurrentS3Client.DeleteObject(request2);
        }
        /// <summary>
        /// Sends one delete request per item and records SUCCESSFUL or ERRORED, with the exception,
        /// on each item. Every exception type is caught, so one failure does not stop the rest, and
        /// keys are used as given, without slash rewriting.
        /// </summary>
        public void DeleteFiles(IEnumerable<DeleteFileInfo> toDelete)
        {

            foreach (var item in toDelete)
            {
                try
                {
                    DeleteObjectRequest request2 = new DeleteObjectRequest
                    {
                        BucketName = BucketName,
                        Key = item.S3Key
                    };
                    CurrentS3Client.DeleteObject(request2);
                    item.Result = TransmissionResultState.SUCCESSFUL;
                }
                catch (Exception ex)
                {
                    item.Result = TransmissionResultState.ERRORED;
                    item.Exception = ex;
                }
            }
        }
        /// <summary>
        /// Writes a folder marker object at SourceKey + "/" when no object exists under that
        /// prefix. It returns true when the folder already existed or was created, and false after
        /// a logged AmazonS3Exception.
        /// </summary>
        public bool CreateFolder(string SourceKey)
        {
            try
            {
                string aSource = SourceKey.Replace("\\", "/");

                //Make sure the S3 object does not exist yet
                if (!DoesS3KeyExist(aSource))
                {
                    //name it with the / character - tricks Amazon to CreateNew the prefix/folder name
                    string sourceKey = aSource + "/";
                    // The marker is an empty Standard-class object with AES256 server-side
                    // encryption, the same setting the uploads use. Its zero size is what
                    // GetS3FolderListFromPrefix treats as a folder.
                    PutObjectRequest request2 = new PutObjectRequest();
                    request2.BucketName = BucketName;
                    request2.StorageClass = S3StorageClass.Standard;
                    request2.ServerSideEncryptionMethod = ServerSideEncryptionMethod.AES256;
                    request2.Key = sourceKey;
                    request2.ContentBody = string.Empty;
                    //upload it
                    CurrentS3Client.PutObject(request2);
                }
                return true;
            }
            catch (AmazonS3Exception amazonS3Exception)
            {
                if (amazonS3Exception.ErrorCode != null && (amazonS3Exception.ErrorCode.Equals("InvalidAccessKeyId")
                    || amazonS3Exception.ErrorCode.Equals("InvalidSecurity")))
                {
                    Console.WriteLine("Check the provided AWS Credentials.");
                }
                else
                {
                    Console.WriteLine(
                        "Error occurred. Message:'{0}' when listing objects",
                        amazonS3Exception.Message);
                }
            }
            return false;
        }
        public bool DeleteFolder(string SourceKey)
        {
            try
            {
                string aSource = SourceKey.Replace("\\", "/");

                // Nothing is deleted unless at least one object exists under aSource plus "/". All
                // listed keys then go out in DeleteObjects requests of up to 1000 keys each.
                if (DoesS3KeyExist(aSource))
                {
                    List<string> temp = GetS3KeyList(aSource);
                    return DeleteMultiS3Objects(temp);
                }
                // A folder with no objects under it counts as already deleted.
                return true;
            }
            catch (AmazonS3Exception amazonS3Exception)
            {
                if (amazonS3Exception.ErrorCode != null && (amazonS3Exception.ErrorCode.Equals("InvalidAccessKeyId")
                    || amazonS3Exception.ErrorCode.Equals("InvalidSecurity")))
                {
                    Console.WriteLine("Check the provided AWS Credentials.");
                }
                else
                {
                    Console.WriteLine(
                        "Error occurred. Message:'{0}' when listing objects",
                        amazonS3Exception.Message);
                }
            }
            return true;
        }
        /// <summary>
        /// Tests whether any object exists under SourceKey taken as a folder, not whether SourceKey
        /// itself is an object: with "a/b" it looks for keys starting with "a/b/".
        /// </summary>
        public bool DoesS3KeyExist(string SourceKey)
        {

            try
            {
                ListObjectsRequest request = new ListObjectsRequest();
                request.BucketName = BucketName;

                // Appending "/" to prevent partial key matches
                request.Prefix = SourceKey.TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) + "/";

                // One key is enough to answer, so the listing asks for just one. Example: with
                // keys "a/b/x" and "a/bc" present, "a/b" matches, while "a/bc" as a folder matches
                // nothing.
                request.MaxKeys = 1;
                ListObjectsResponse response = CurrentS3Client.ListObjects(request);
                if (response.S3Objects.Count > 0)
                {

                    return true;

                }
                else
                {
                    return false;
                }

            }
            catch (AmazonS3Exception amazonS3Exception)
            {
                if (amazonS3Exception.ErrorCode != null && (amazonS3Exception.ErrorCode.Equals("InvalidAccessKeyId")
                    || amazonS3Exception.ErrorCode.Equals("InvalidSecurity")))
                {
                    Console.WriteLine("Check the provided AWS Credentials.");
                }
                else
                {
                    Console.WriteLine(
                        "Error occurred. Message:'{0}' when listing objects",
                        amazonS3Exception.Message);
                }
            }
            // A caught AmazonS3Exception also gives false, so callers such as CreateFolder and
            // CreateClient then act as if the folder were absent.
            return false;

        }
        /// <summary>
        /// Returns every key under StartPath, recursively and including folder markers, paging
        /// until the listing is no longer truncated. StartPath is used verbatim, so callers add the
        /// trailing "/" themselves; after a logged AmazonS3Exception the result is an empty list.
        /// </summary>
        public List<string> GetS3KeyList(string StartPath)
        {

            try
            {

                ListObjectsRequest request = new ListObjectsRequest
                {
                    BucketName = BucketName,
                    Prefix = StartPath
                };

                List<string> results = new List<string>();
                ListObjectsResponse response;
                do
                {
                    response = CurrentS3Client.ListObjects(request);

                    // Process the response.
                    foreach (S3Object s3Object in response.S3Objects)
                    {
                        string tempKey = s3Object.Key;
                        results.Add(tempKey);
                    }

                    request.Marker = response.NextMarker;
                } while (response.IsTruncated);

                return results;
            }
            catch (AmazonS3Exception amazonS3Exception)
            {
                if (amazonS3Exception.ErrorCode != null && (amazonS3Exception.ErrorCode.Equals("InvalidAccessKeyId")
                    || amazonS3Exception.ErrorCode.Equals("InvalidSecurity")))
                {
                    Console.WriteLine("Check the provided AWS Credentials.");
                }
                else
                {
                    Console.WriteLine(
                        "Error occurred. Message:'{0}' when listing objects",
                        amazonS3Exception.Message);
                }
            }
            return new List<string>();

        }
        /// <summary>
        /// Works like GetS3KeyList but adds size, date and the key relative to StartPath. After a
        /// logged AmazonS3Exception it returns null rather than an empty list, so callers need a
        /// null check.
        /// </summary>
        public IList<S3FolderDetailList> GetS3KeyDetailList(string StartPath)
        {

            try
            {

                ListObjectsRequest request = new ListObjectsRequest
                {
                    BucketName = BucketName,
                    Prefix = StartPath
                };

                IList<S3FolderDetailList> results = new List<S3FolderDetailList>();
                ListObjectsResponse response;
                do
                {
                    response = CurrentS3Client.ListObjects(request);

                    // Process the response.
                    foreach (S3Object s3Object in response.S3Objects)
                    {
                        // Example: prefix "firms/a/" and key "firms/a/x/" give FolderName "x",
                        // while the prefix object "firms/a/" itself gives an empty name.
                        string tempKey = s3Object.Key.Replace(request.Prefix, "");
                        tempKey = tempKey.TrimEnd('/');

                        S3FolderDetailList s3Folder = new S3FolderDetailList
                        {
                            FolderName = tempKey,
                            FolderS3Key = s3Object.Key,
                            LastModified = s3Object.LastModified,
                            size = s3Object.Size
                        };
                        results.Add(s3Folder);
                    }

                    request.Marker = response.NextMarker;
                } while (response.IsTruncated);

                return results;
            }
            catch (AmazonS3Exception amazonS3Exception)
            {
                if (amazonS3Exception.ErrorCode != null && (amazonS3Exception.ErrorCode.Equals("InvalidAccessKeyId")
                    || amazonS3Exception.ErrorCode.Equals("InvalidSecurity")))
                {
                    Console.WriteLine("Check the provided AWS Credentials.");
                }
                else
                {
                    Console.WriteLine(
                        "Error occurred. Message:'{0}' when listing objects",
                        amazonS3Exception.Message);
                }
            }
            return null;

        }
        /// <summary>
        /// Walks every version under StartPath and writes one console line per version. The
        /// returned list is empty, and it is null after a logged AmazonS3Exception.
        /// </summary>
        public IList<S3FolderDetailList> GetS3KeyVersionList(string StartPath)
        {

            try
            {

                ListVersionsRequest request = new ListVersionsRequest()
                {
                    BucketName = BucketName,
                    Prefix = StartPath
                };

                ListVersionsResponse response;
                do
                {
                    response = CurrentS3Client.ListVersions(request);
                    // Process response.
                    foreach (S3ObjectVersion v in response.Versions)
                    {
                        Console.WriteLine("Key: {0}, Version ID: {1}, IsLatest: {2}, IsDeleteMarker: {3}",
                            v.Key,
                            v.VersionId,
                            v.IsLatest,
                            v.IsDeleteMarker);
                    }

                    // Version listings page on two markers together, key and version id, because
                    // the versions of one key can span several pages.
                    request.KeyMarker = response.NextKeyMarker;
                    request.VersionIdMarker = response.NextVersionIdMarker;
                } while (response.IsTruncated);

                return new List<S3FolderDetailList>();
            }
            catch (AmazonS3Exception amazonS3Exception)
            {
                if (amazonS3Exception.ErrorCode != null && (amazonS3Exception.ErrorCode.Equals("InvalidAccessKeyId")
                    || amazonS3Exception.ErrorCode.Equals("InvalidSecurity")))
                {
                    Console.WriteLine("Check the provided AWS Credentials.");
                }
                else
                {
                    Console.WriteLine(
                        "Error occurred. Message:'{0}' when listing objects",
                        amazonS3Exception.Message);
                }
            }
            return null;

        }
        /// <summary>
        /// Returns the versions of exactly one key when s3Key is given, or else the versions of
        /// every key under StartPath. After a logged AmazonS3Exception it returns null.
        /// </summary>
        public IList<S3FolderDetailVersionList> GetS3KeyVersionList(string StartPath, string s3Key)
        {

            try
            {
                var fileVersions = new List<S3FolderDetailVersionList>();

                // MaxKeys 5 only limits the page size. The loop keeps fetching pages until the
                // listing is complete, so all matching versions are returned.
                ListVersionsRequest request = new ListVersionsRequest()
                {
                    BucketName = BucketName,
                    Prefix = string.IsNullOrEmpty(s3Key) ? StartPath : s3Key,
                    MaxKeys = 5
                };

                do
                {
                    ListVersionsResponse response = CurrentS3Client.ListVersions(request);
                    // Process response.
                    foreach (S3ObjectVersion v in response.Versions)
                    {
                        // A longer key that begins with the given key is not one of its versions.
                        if (!string.IsNullOrEmpty(s3Key) && v.Key != s3Key) continue;
                        var result = new S3FolderDetailVersionList();
                        result.ETag = v.ETag;
                        result.VersionId = v.VersionId;
                        result.Key = v.Key;
                        result.LastModified = v.LastModified;
                        result.size = v.Size;
                        result.IsDeleteMarker = v.IsDeleteMarker;
                        result.IsLatest = v.IsLatest;

                        fileVersions.Add(result);
                    }

                    //The list can be truncated...then we need to get the continuing data.
                    if (!response.IsTruncated)
                    {
                        request = null;
                    }
                    else
                    {
                        request.KeyMarker = response.NextKeyMarker;
                        request.VersionIdMarker = response.NextVersionIdMarker;
                    }

                } while (request != null);
                return fileVersions;
            }
            catch (AmazonS3Exception amazonS3Exception)
            {
                if (amazonS3Exception.ErrorCode != null && (amazonS3Exception.ErrorCode.Equals("InvalidAccessKeyId")
                    || amazonS3Exception.ErrorCode.Equals("InvalidSecurity")))
                {
                    Console.WriteLine("Check the provided AWS Credentials.");
                }
                else
                {
                    Console.WriteLine(
                        "Error occurred. Message:'{0}' when listing objects",
                        amazonS3Exception.Message);
                }
            }
            return null;

        }
        /// <summary>
        /// Deletes all given keys through batched DeleteObjects calls and returns true once every
        /// batch request has returned. It returns false after a logged AmazonS3Exception, by which
        /// point earlier batches are already deleted; an empty list makes no request and returns
        /// true.
        /// </summary>
        public bool DeleteMultiS3Objects(List<string> keyList)
        {

            try
            {

                // One request takes at most 1000 keys, so the keys go out 1000 at a time.
                for (int i = 0; i < keyList.Count; i += 1000)
                {
                    // Create a request to delete multiple objects.
                    DeleteObjectsRequest multiObjectDeleteRequest = new DeleteObjectsRequest();
                    multiObjectDeleteRequest.BucketName = BucketName;

                    // Example: 2500 keys go out as batches of 1000, 1000 and 500. Skip and Take
                    // walk the list from its start again for each batch.
                    foreach (string key in keyList.Skip(i).Take(1000))
                    {
                        // A null version id targets the current object; in a versioned bucket S3
                        // then adds a delete marker instead of removing data.
                        multiObjectDeleteRequest.AddKey(key, null);
                    }

                    // Execute the request.
                    DeleteObjectsResponse response
                        = CurrentS3Client.DeleteObjects(multiObjectDeleteRequest);
                }
                return true;
            }
            catch (AmazonS3Exception amazonS3Exception)
            {
                if (amazonS3Exception.ErrorCode != null && (amazonS3Exception.ErrorCode.Equals("InvalidAccessKeyId")
                    || amazonS3Exception.ErrorCode.Equals("InvalidSecurity")))
                {
                    Console.WriteLine("Check the provided AWS Credentials.");
                }
                else
                {
                    Console.WriteLine(
                        "Error occurred. Message:'{0}' when listing objects",
                        amazonS3Exception.Message);
                }
            }
            return false;

        }
        /// <summary>
        /// Uploads one local file to a fixed bucket named in the request, not BucketName, under
        /// DomainName + "/" + the file's name. Any failure reaches the caller; for example,
        /// backupPath C:\b\x.zip with DomainName "acme" gives key "acme/x.zip".
        /// </summary>
        public void UploadSFPFile(string backupPath, string DomainName)
        {
            string clientPath = Path.GetFileName(backupPath);

            TransferUtility fileTransferUtility = new TransferUtility(CurrentS3Client);

            var transferRequest = new TransferUtilityUploadRequest
            {
                BucketName = "securefilepro",
                FilePath = backupPath,
                Key = DomainName + "/" + clientPath,
                PartSize = 6291456, // Set to 6 MB part size
                ServerSideEncryptionMethod = ServerSideEncryptionMethod.AES256,
            };

            fileTransferUtility.Upload(transferRequest);
        }
        /// <summary>
        /// Downloads one object fully into memory and returns its bytes. After a logged
        /// AmazonS3Exception it returns whatever was read, often an empty array, while other
        /// exception types propagate.
        /// </summary>
        public byte[] GetObjectS3(string SourceKey)
        {
            string aSource = SourceKey.Replace("\\", "/");

            var memoryStream = new MemoryStream();

            try
            {
                var getGetObjectRequest = new GetObjectRequest
                {
                    BucketName = BucketName,
                    Key = aSource
                };

                GetObjectResponse response = CurrentS3Client.GetObject(getGetObjectRequest);

                using (var ws = new BufferedStream(response.ResponseStream))
                {

                    var readBuffer = new byte[8192];
                    int bytesRead;
                    // Copies in 8192-byte reads until Read returns 0 at the end of the stream.
                    while ((bytesRead = ws.Read(readBuffer, 0, readBuffer.Length)) > 0)
                    {
                        memoryStream.Write(readBuffer, 0, bytesRead);
                    }
                }
            }
            catch (AmazonS3Exception s3Exception)
            {
                Console.WriteLine(s3Exception.Message, s3Exception.InnerException);
            }

            // ToArray returns a copy of the bytes written so far, so after a failure partway
            // through it holds only the part already read.
            return memoryStream.ToArray();
        }
        /// <summary>
        /// Builds a GET URL for one object, signed by the client and valid for five minutes from
        /// the local time. Its response overrides set the content type and ask for an attachment.
        /// </summary>
        public string GeneratePreSignedURL(string SourceKey)
        {
            // Stays empty when signing throws, and that empty string is what the caller then
            // receives.
            string urlString = "";

            string aSource = SourceKey.Replace("\\", "/");
            // Create a Helper for GetPreSignedUrlRequest.
            GetPreSignedUrlRequest request1 = new GetPreSignedUrlRequest
            {
                BucketName = BucketName,
                Key = aSource,
                Expires = DateTime.Now.AddMinutes(5)
            };

            // Work-around for CloudBerry which looks for the response-content-type query string parameter,  vs. Cyberduck who looks at content-type.
            request1.ResponseHeaderOverrides.ContentType = "text/xml+zip";

            // Try suggesting that the file should be downloaded, not loaded as a web page (not all clients will respect this, but usually do).
            request1.ResponseHeaderOverrides.ContentDisposition = "attachment";

            try
            {
                urlString = CurrentS3Client.GetPreSignedURL(request1);
            }
            catch (AmazonS3Exception amazonS3Exception)
            {
                if (amazonS3Exception.ErrorCode != null && (amazonS3Exception.ErrorCode.Equals("InvalidAccessKeyId")
                    || amazonS3Exception.ErrorCode.Equals("InvalidSecurity")))
                {
                    Console.WriteLine("Check the provided AWS Credentials.");
                    Console.WriteLine("To sign up for service, go to http://aws.amazon.com/s3");
                }
                else
                {
                    Console.WriteLine(
                        "Error occurred. Message:'{0}' when listing objects",
                        amazonS3Exception.Message);
                }
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
            }

            return urlString;
        }
        /// <summary>
        /// Uploads one file through the instance's client and returns true. It returns false after
        /// a logged AmazonS3Exception, and other exceptions propagate.
        /// </summary>
        public bool sendMyFileToS3(string localFilePath, string subDirectoryInBucket, string fileNameInS3)
        {

            try
            {
                TransferUtility utility = new TransferUtility(this.CurrentS3Client);
                TransferUtilityUploadRequest request = new TransferUtilityUploadRequest();

                // When subDirectoryInBucket is null or empty, the request targets BucketName
                // alone.
                if (subDirectoryInBucket == "" || subDirectoryInBucket == null)
                {
                    request.BucketName = this.BucketName;  //no subdirectory just bucket name  
                }
                else
                {   // subdirectory and bucket name  
                    request.BucketName = this.BucketName + "/" + subDirectoryInBucket;
                }
                request.Key = fileNameInS3; //file name up in S3
                request.FilePath = localFilePath; //local file name
                utility.Upload(request); //commensing the transfer 

            }
            catch (AmazonS3Exception amazonS3Exception)
            {
                if (amazonS3Exception.ErrorCode != null && (amazonS3Exception.ErrorCode.Equals("InvalidAccessKeyId")
                    || amazonS3Exception.ErrorCode.Equals("InvalidSecurity")))
                {
                    Console.WriteLine("Check the provided AWS Credentials.");
                    Console.WriteLine("To sign up for service, go to http://aws.amazon.com/s3");
                }
                else
                {
                    Console.WriteLine(
                        "Error occurred. Message:'{0}' when listing objects",
                        amazonS3Exception.Message);
                }
                return false;
            }

            return true; //indicate that the file was sent 
        }
        /// <summary>
        /// Takes the same steps and gives the same results as sendMyFileToS3.
        /// </summary>
        public bool sendFileToS3FromDM(string localFilePath, string subDirectoryInBucket, string fileNameInS3)
        {

            try
            {
                TransferUtility utility = new TransferUtility(this.CurrentS3Client);
                TransferUtilityUploadRequest request = new TransferUtilityUploadRequest();

                if (subDirectoryInBucket == "" || subDirectoryInBucket == null)
                {
                    request.BucketName = this.BucketName;  //no subdirectory just bucket name  
                }
                else
                {   // subdirectory and bucket name  
                    request.BucketName = this.BucketName + "/" + subDirectoryInBucket;
                }
                request.Key = fileNameInS3; //file name up in S3
                request.FilePath = localFilePath; //local file name
                utility.Upload(request); //commensing the transfer 

            }
            catch (AmazonS3Exception amazonS3Exception)
            {
                if (amazonS3Exception.ErrorCode != null && (amazonS3Exception.ErrorCode.Equals("InvalidAccessKeyId")
                    || amazonS3Exception.ErrorCode.Equals("InvalidSecurity")))
                {
                    Console.WriteLine("Check the provided AWS Credentials.");
                    Console.WriteLine("To sign up for service, go to http://aws.amazon.com/s3");
                }
                else
                {
                    Console.WriteLine(
                        "Error occurred. Message:'{0}' when listing objects",
                        amazonS3Exception.Message);
                }
                return false;
            }

            return true; //indicate that the file was sent 
        }


        #endregion Base Methods

    }
}
