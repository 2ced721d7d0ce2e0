/*
 * Maps each product folder of a tax-year sandbox share to a free drive letter and tracks which
 * product sits on which drive. The constructor cuts the year to two digits and builds the share,
 * local root and exclusion file paths from settings. It then seeds productDrive with one entry per
 * subfolder of the local root and fills in letters already mapped to the share by querying WMI.
 * MapProduct reuses a cached letter or maps a new one through the WSH network object and caches
 * it. The Get methods read that cache, except GetMappedDrive, which queries WMI afresh.
 */
using IWshRuntimeLibrary;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Management;

namespace BridaVia.TaxDev.Tools.Networking {
    public class BelritecSandbox {
        private string UncPath { get; set; }
        private string Path { get; set; }
        private string ExcludePath { get; set; }

        /// <summary>
        /// Keys are product folder names from the local root, matched case-sensitively; values are
        /// the mapped drive as "X:\", or empty when the product is unmapped.
        /// </summary>
        private readonly Dictionary<string, string> productDrive = new Dictionary<string, string>();

        public BelritecSandbox(string taxYear) {
            //Check TaxYear format here
            if (taxYear.Length == 4) {
                taxYear = taxYear.Substring(2, 2);
            }

            switch (taxYear.Length) {
                case 2:

                    break;
                case 4:
                    taxYear = taxYear.Substring(2, 2);
                    break;
                default:
                    throw new Exception("Invalid TaxYear format. Must be YY or YYYY format." );
            }

            // The year fills {0} of the share, the local folder and the exclusion file settings, so
            // "24" gives \\devshare.example\sandbox\Belritec24Dev with the default share.
            UncPath = string.Format(Properties.Settings.Default.SandboxShare, taxYear);
            Path = string.Format(Properties.Settings.Default.SandboxRoot, taxYear);
            ExcludePath = string.Format(Properties.Settings.Default.SandboxExclusionFile, taxYear);

            // Without the local root, no products are known and no drive scan runs, so every list
            // stays empty.
            if (Directory.Exists(Path)) {
                foreach (var product in Directory.EnumerateDirectories(Path)) {
                    DirectoryInfo dir = new DirectoryInfo(product);
                    productDrive.Add(dir.Name, string.Empty);
                }

                FindAndSetAllMappedDrives();
            }
        }

        public string GetFreeDriveLetter() {
            // Candidate letters in preference order. Each letter already in use is removed, with
            // DriveInfo names like "C:\" cut to "C:". With A: and B: taken, the result is "E:".
            var drives = new List<string>{"A:","B:","E:","G:","J:","L:","M:","N:","P:","Q:","R:","S:","T:","U:","V:","W:","Y:","Z:"};
            
            foreach (var d in DriveInfo.GetDrives()) {
                if (drives.Contains(d.Name.Substring(0, 2))) {
                    drives.Remove(d.Name.Substring(0, 2));
                }
            }

            if (drives.Count == 0)
                throw new Exception("All Drive Letters are in use. \r\n Consider removing mapped drive(s) and try again.");

            return drives.FirstOrDefault();
        }

        public void MapFolderToDrive(string driveLetter, string folderPath) {
            if (string.IsNullOrEmpty(driveLetter))
                return;
 
            var network = new IWshRuntimeLibrary.IWshNetwork_Class();
            // WSH expects a bare "X:", so one trailing backslash is stripped and "X:\" becomes
            // "X:"; an empty letter does nothing.
            if (driveLetter.EndsWith("\\"))
                driveLetter = driveLetter.Remove(driveLetter.Length - 1);

            network.MapNetworkDrive(driveLetter, folderPath);
        }
            
        public void RemovedMappedDrive(string driveLetter) {
            if (string.IsNullOrEmpty(driveLetter))
                return;

            var network = new IWshRuntimeLibrary.IWshNetwork_Class();
            
            if (driveLetter.EndsWith("\\"))
                driveLetter = driveLetter.Remove(driveLetter.Length - 1);

            // The two optional arguments are left at their defaults, and productDrive is not
            // changed here.
            network.RemoveNetworkDrive(driveLetter, Type.Missing, Type.Missing);
        }

        public string MapFolder(string folderPath) {
            var drive = GetFreeDriveLetter();
            MapFolderToDrive(drive, folderPath);

            return drive;
        }

        public string MapProduct(string productName) {
            string mappedDrive = string.Empty;

            // A product name missing from the cache is still mapped below and then added by the
            // indexer.
            if (productDrive.ContainsKey(productName)) {
                mappedDrive = productDrive[productName];
            }

            if (string.IsNullOrEmpty(mappedDrive)) {
                // A new mapping returns "X:" from GetFreeDriveLetter, while a cached one returns
                // "X:\".
                mappedDrive = MapFolder(string.Format("{0}\\{1}", UncPath, productName));
                // Stored as "X:\", the same form FindAndSetAllMappedDrives stores.
                productDrive[productName] = mappedDrive + "\\";
            }

            return mappedDrive;
        }

        public List<string> GetAllProducts() {
            return productDrive.Keys.ToList();
        }

        public List<string> GetCustomProducts() {
            // The exclusion file lists one product per line, and names are matched whole and
            // case-sensitively; a missing file excludes nothing.
            if (File.Exists(ExcludePath)) {

                var products = GetAllProducts();
                var excludedProds = File.ReadAllLines(ExcludePath).ToList();

                return products.Where(x => { return !excludedProds.Contains(x); }).ToList();
            }

            return GetAllProducts();
        }

        public string GetMappedDrive(string productName) {
            string mappedDrive = string.Empty;

            if (string.IsNullOrEmpty(productName)) {
                return mappedDrive;
            }

            // Reads the live mappings from WMI rather than the productDrive cache, so it also sees
            // drives mapped after construction.
            ManagementObjectSearcher searcher = new ManagementObjectSearcher(new SelectQuery("Win32_LogicalDisk"));

            foreach (ManagementObject share in searcher.Get()) {
                // Whole-path match, so product "Tax" does not match a mapping of "Tax2".
                if (Convert.ToString(share["ProviderName"]) == string.Format("{0}\\{1}", UncPath, productName)) {
                    mappedDrive = Convert.ToString(share["Name"]);
                    break;
                }
            }

            if (!string.IsNullOrEmpty(mappedDrive) && !mappedDrive.EndsWith("\\")) {
                mappedDrive += "\\";
            }

            return mappedDrive;
        }

        public string GetMappedProduct(string mappedDrive) {
            string productName = string.Empty;

            foreach (var pair in productDrive) {
                // Compares case-insensitively against cached values in "X:\" form, so "x:\"
                // matches but "X:" does not; with no match, the result is an empty string.
                if (pair.Value.ToUpper().Equals(mappedDrive.ToUpper())) {
                    productName = pair.Key;
                    break;
                }
            }

            return productName;
        }

        public List<string> GetMappedDrives(){
            return productDrive.Values.Where(s => !string.IsNullOrEmpty(s)).ToList();
        }

        private void FindAndSetAllMappedDrives() {
            string mappedDrive = string.Empty;
            ManagementObjectSearcher searcher = new ManagementObjectSearcher(new SelectQuery("Win32_LogicalDisk"));

            foreach (ManagementObject share in searcher.Get()) {
                string mappedPath = Convert.ToString(share["ProviderName"]);
                // Any disk whose provider path contains the share plus a backslash counts.
                // FileInfo.Name takes the last segment, so "<share>\Payroll" gives "Payroll".
                if (mappedPath.Contains(string.Format("{0}\\", UncPath))) {
                    FileInfo folder = new FileInfo(mappedPath);
                    mappedDrive = Convert.ToString(share["Name"]);

                    if (!string.IsNullOrEmpty(mappedDrive) && !mappedDrive.EndsWith("\\")) {
                        mappedDrive += "\\";
                    }

                    // Only folders found in the local root are updated; mappings to other folders
                    // are ignored.
                    if (productDrive.ContainsKey(folder.Name)) {
                        productDrive[folder.Name] = mappedDrive;
                    }
                }
            }
        }
    }
}
