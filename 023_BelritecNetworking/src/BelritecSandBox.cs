/*
 * Maps the per-year development product folders of a file share to free drive letters, and caches
 * which product is on which drive. The constructor turns the tax year into two digits and builds
 * the share, local and exclusion-list paths from it. It lists the local folder's subfolders as
 * products, then reads the current mapped drives through WMI to fill the cache. MapProduct reuses
 * a cached drive or maps the share folder to a free letter through the Windows Script Host network
 * object. The product and drive lookups read the cache, but GetMappedDrive queries WMI on each
 * call.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Management;
using IWshRuntimeLibrary;


namespace Belritec.Networking
{
    public class BelritecSandBox
    {
        /// <summary>
        /// Maps a product folder name to its drive in "E:\" form, or to an empty string while
        /// unmapped; MapProduct also adds any name it maps.
        /// </summary>
        Dictionary<string, string> ProductDrive = new Dictionary<string, string>();
        string UNCPath { get; set; }
        string Path { get; set; }
        string excludePath { get; set; }

        public BelritecSandBox(string taxYear)
        {
            // A four-digit year keeps its last two digits, so "2024" gives "24" and the paths use
            // Belritec24Dev; any length other than 2 or 4 throws.
            if (taxYear.Length == 4)
                taxYear = taxYear.Substring(2, 2);

            switch (taxYear.Length)
            {
                case 2:
                    break;
                case 4:
                    taxYear = taxYear.Substring(2, 2);
                    break;
                default:
                    throw new Exception("Invalid TaxYear format. Must be YY or YYYY format.");
            }
            
            UNCPath = $@"\\fileserver.example\share\Belritec{taxYear}Dev";
            Path = $@"F:\Belritec{taxYear}Dev";
            excludePath = $@"C:\BridaViaTools\LaunchBelritec\{taxYear}sandboxexclusion.txt";

            // Without the local folder, no products are listed and no drives are read, so the
            // cache starts empty.
            if (Directory.Exists(Path))
            {
                foreach (var subDir in System.IO.Directory.EnumerateDirectories(Path))
                {
                    DirectoryInfo d = new DirectoryInfo(subDir);
                    this.ProductDrive.Add(d.Name, string.Empty);
                }
                // Runs after all keys are added, because it only fills drives for products already
                // in the dictionary.
                this.FindAndSetAllMappedDrives();
            }
        }

        public string GetFreeDriveLetter()
        {
            // Only these letters are handed out, and the first unused one in this order wins: with
            // A: and B: in use, E: is returned.
            List<string> drives = new List<string>() { "A:", "B:", "E:", "G:", "J:", "L:", "M:", "N:", "P:", "Q:", "R:", "S:", "T:", "U:", "V:", "W:", "Y:", "Z:" };
            foreach (System.IO.DriveInfo d in System.IO.DriveInfo.GetDrives())
            {
                // DriveInfo names look like "C:\", so their first two characters match the list
                // form.
                if (drives.Contains(d.Name.Substring(0,2)))
                    drives.Remove(d.Name.Substring(0, 2));
            }
            if (drives.Count == 0)
            {
                throw new Exception("All Drive Letters are in use. \r\n Consider removing mapped drive(s) and try again.");
            }
            return drives.FirstOrDefault();
        }

        public void MapFolderToDrive(string drive, string folderPath)
        {
            if (String.IsNullOrEmpty(drive))
                return;
            IWshNetwork_Class network = new IWshNetwork_Class();
            // Accepts both "E:" and "E:\"; the trailing backslash is dropped before the call.
            if (drive.EndsWith(@"\"))
                drive = drive.Remove(drive.Length - 1);
            network.MapNetworkDrive(drive, folderPath);
        }

        public void RemovedMappedDrive(string drive)
        {
            if (String.IsNullOrEmpty(drive))
                return;
            IWshNetwork_Class network = new IWshNetwork_Class();
            if (drive.EndsWith(@"\"))
                drive = drive.Remove(drive.Length - 1);
            network.RemoveNetworkDrive(drive);
        }

        public string MapFolder(string folderPath)
        {
            // Throws when no candidate letter is free; the letter comes back without a trailing
            // backslash.
            string freeDrive = GetFreeDriveLetter();
            this.MapFolderToDrive(freeDrive, folderPath);
            return freeDrive;
        }

        public string MapProduct(string productName)
        {
            string currentMap = string.Empty;
            if (ProductDrive.ContainsKey(productName))
                currentMap = ProductDrive[productName];
            // A product not in the cache, or cached with an empty drive, is mapped now; that call
            // returns "E:", while later calls return the cached "E:\".
            if (string.IsNullOrEmpty(currentMap))
            {
                currentMap = MapFolder($@"{UNCPath}\{productName}");
                // The cached drive gets a trailing backslash, the same form as drives found at
                // start-up.
                ProductDrive[productName] = (!string.IsNullOrEmpty(currentMap) && !currentMap.EndsWith(@"\")) ? currentMap + @"\" : currentMap;
            }
            return currentMap;
        }
        
        public List<string> GetAllProducts()
        {
            return ProductDrive.Keys.ToList();
        }

        public List<string> GetCustomProducts()
        {
            if (File.Exists(excludePath))
            {
                var allProducts = this.GetAllProducts();
                // Each line is one product name, compared whole and case-sensitively; a missing
                // file excludes nothing.
                var excludedProds = File.ReadAllLines(excludePath).ToList();
                return allProducts.Where(x => !excludedProds.Contains(x)).ToList();
            }
            else
                return this.GetAllProducts();
        }

        private void FindAndSetAllMappedDrives()
        {
            string mappedDrive = string.Empty;
            SelectQuery query = new SelectQuery("Win32_LogicalDisk");
            ManagementObjectSearcher searcher = new ManagementObjectSearcher(query);
            foreach (ManagementObject disk in searcher.Get())
            {
                string providerName = Convert.ToString(disk["ProviderName"]);
                // Local disks have no provider, and Convert.ToString turns the null into an empty
                // string, so they never match; the trailing backslash stops a longer year folder
                // name such as Belritec24DevOld from matching.
                if (providerName.Contains($@"{UNCPath}\"))
                {
                    // FileInfo is used only to take the last path segment of the provider path,
                    // e.g. a drive on "\\...\Belritec24Dev\Tax" gives the product key "Tax".
                    FileInfo info = new FileInfo(providerName);
                    mappedDrive = Convert.ToString(disk["Name"]);
                    if (!string.IsNullOrEmpty(mappedDrive) && !mappedDrive.EndsWith(@"\"))
                        mappedDrive += @"\";
                    // Drives for folders not listed locally are ignored; if two drives hold the
                    // same product, the last one read stays.
                    if (this.ProductDrive.ContainsKey(info.Name))
                        ProductDrive[info.Name] = mappedDrive;
                }
            }
        }

        /// <summary>
        /// Returns the drive in "E:\" form, or an empty string when the name is empty or no drive
        /// matches.
        /// </summary>
        public string GetMappedDrive(string productName)
        {
            string mappedDrive = string.Empty;
            if (string.IsNullOrEmpty(productName))
                return mappedDrive;
            SelectQuery query = new SelectQuery("Win32_LogicalDisk");
            ManagementObjectSearcher searcher = new ManagementObjectSearcher(query);
            foreach (ManagementObject disk in searcher.Get())
            {
                string providerName = Convert.ToString(disk["ProviderName"]);
                // The provider path must end with the product folder, so a product whose name
                // begins another product's name does not match; the first disk found wins.
                if (providerName.EndsWith($@"{UNCPath}\{productName}", StringComparison.Ordinal))
                {
                    mappedDrive = Convert.ToString(disk["Name"]);
                    break;
                }
            }
            // add trailing backslash
            if (!string.IsNullOrEmpty(mappedDrive) && !mappedDrive.EndsWith(@"\"))
                mappedDrive += @"\";
            return mappedDrive;
        }

        public string GetMappedProduct(string mappedDrive)
        {
            string product = string.Empty;
            foreach (KeyValuePair<string, string> kv in this.ProductDrive)
            {
                // Case is ignored but the trailing backslash is not, so "e:\" finds a product
                // cached as "E:\" while "E:" does not; the first match in dictionary order is
                // returned.
                if (kv.Value.ToUpper().Equals(mappedDrive.ToUpper()))
                {
                    product = kv.Key;
                    break;
                }
            }
            return product;
        }

        public List<string> GetMappedDrives()
        {
            // Unmapped products hold an empty string and are skipped.
            return ProductDrive.Values.Where(s => !string.IsNullOrEmpty(s)).ToList();
        }

        

    }
}
