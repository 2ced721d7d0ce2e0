/*
 * Holds one process-wide set of portal settings: the list of portal clients, local folder paths,
 * storage quota figures and S3 location values. All code reads and writes them through the single
 * Instance, so a value set in one place is seen everywhere else. The class does no validation or
 * derivation of its own.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using ObroLin;
using ApiServices;
using SignableFormsCommon;
using GalvaNex;
using System.Security.Cryptography;

namespace SFP
{
    public sealed class CurrentPortalData
    {
        /// <summary>
        /// Created during the type's static initialization, which the CLR runs once, so every
        /// caller shares this one object.
        /// </summary>
        private static readonly CurrentPortalData instance = new CurrentPortalData();

        /// <summary>
        /// Has no initializer, so it stays null until some caller assigns a list.
        /// </summary>
        public List<PortalClient> clientList { get; set; }

        /// <summary>
        /// An explicit static constructor keeps the type from being marked beforefieldinit, so the
        /// instance is created no earlier than the first use of the class.
        /// </summary>
        static CurrentPortalData() { }
        /// <summary>
        /// Private, so no other instance can be built outside this class.
        /// </summary>
        private CurrentPortalData() { }

        public static CurrentPortalData Instance
        {
            get
            {
                return instance;
            }
        }
        /// <summary>
        /// String fields start empty and numeric fields start at 0, so reading a property before it
        /// is set gives an empty value rather than null.
        /// </summary>
        private string clientpath = "";
        private string fromPreparerFolder = "";
        private string portalsize = "";
        private long portalused = 0;
        private string domainname = "";
        private long portalremaining = 0;
        private long maxfilesize = 0;
        private string storagelocation = "";

        private string s3bucket = "";
        private string s3tempcredentials = "";
        private string s3publicpath = "";
        private string s3privatepath = "";
        private string s3clientpath = "";

        public string DomainName
        {
            get { return domainname; }
            set { domainname = value; }

        }

        public string ClientPath
        {
            get { return clientpath; }
            set { clientpath = value; }
        }

        public string FromPreparerFolder
        {
            get { return fromPreparerFolder; }
            set { fromPreparerFolder = value; }
        }

        /// <summary>
        /// Stored as text, while the used and remaining figures are longs. Each setter stores its
        /// value independently, so nothing here keeps PortalRemaining in step with PortalUsed or
        /// this total.
        /// </summary>
        public string PortalTotalSize
        {
            get { return portalsize; }
            set { portalsize = value; }
        }
        public long PortalUsed
        {
            get { return portalused; }
            set { portalused = value; }
        }

        public long PortalRemaining
        {
            get { return portalremaining; }
            set { portalremaining = value; }
        }

        public long MaxFileSize
        {
            get { return maxfilesize; }
            set { maxfilesize = value; }
        }

        public string StorageLocation
        {
            get { return storagelocation; }
            set { storagelocation = value; }

        }

        public string S3Bucket
        {
            get { return s3bucket; }
            set { s3bucket = value; }
        }

        public string S3TempCredentials
        {
            get { return s3tempcredentials; }
            set { s3tempcredentials = value; }
        }
        public string S3PublicPath
        {
            get { return s3publicpath; }
            set { s3publicpath = value; }
        }
        public string S3PrivatePath
        {
            get { return s3privatepath; }
            set { s3privatepath = value; }
        }
        public string S3ClientPath
        {
            get { return s3clientpath; }
            set { s3clientpath = value; }
        }

    }
}
