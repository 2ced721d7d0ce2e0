// Stand-in for the WMI classes of System.Management (WMI is Windows only; Mono's assembly throws
// NotImplementedException). It answers Win32_LogicalDisk only, from the drive table in
// DriveTable.cs: each mapped drive has Name "X:", ProviderName the remote path and DriveType 4
// (network drive).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using WindowsDrives;

namespace System.Management
{
    internal class SelectQuery
    {
        public string ClassName { get; private set; }

        public SelectQuery(string className)
        {
            ClassName = className;
        }
    }

    internal class ManagementPath
    {
        public string Path { get; private set; }

        public ManagementPath(string path)
        {
            Path = path;
        }
    }

    internal class ManagementException : Exception
    {
        public ManagementException(string message) : base(message) { }
    }

    internal class ManagementObject : IDisposable
    {
        IDictionary<string, object> properties;

        public ManagementObject() { }

        internal ManagementObject(string drive, string remotePath)
        {
            properties = new Dictionary<string, object>
            {
                { "Name", drive },
                { "DeviceID", drive },
                { "ProviderName", remotePath },
                { "DriveType", (uint)4 }
            };
        }

        /// <summary>
        /// Binds the object to one instance, given as Win32_LogicalDisk='X:'. An unknown class or
        /// drive throws "Not found" when a property is read, as WMI does.
        /// </summary>
        public ManagementPath Path { get; set; }

        public object this[string propertyName]
        {
            get
            {
                if (properties == null)
                    properties = Bind(Path?.Path);
                return properties[propertyName];
            }
        }

        static IDictionary<string, object> Bind(string path)
        {
            const string prefix = "Win32_LogicalDisk='";
            if (path != null && path.StartsWith(prefix) && path.EndsWith("'"))
            {
                string drive = DriveTable.DriveName(path.Substring(prefix.Length, path.Length - prefix.Length - 1));
                string remote;
                if (DriveTable.Read().TryGetValue(drive, out remote))
                    return new ManagementObject(drive, remote).properties;
            }
            throw new ManagementException("Not found");
        }

        public void Dispose() { }
    }

    internal class ManagementObjectCollection : IEnumerable<ManagementObject>
    {
        readonly List<ManagementObject> items;

        internal ManagementObjectCollection(IEnumerable<ManagementObject> items)
        {
            this.items = items.ToList();
        }

        public IEnumerator<ManagementObject> GetEnumerator() { return items.GetEnumerator(); }

        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    internal class ManagementObjectSearcher
    {
        readonly SelectQuery query;

        public ManagementObjectSearcher(SelectQuery query)
        {
            this.query = query;
        }

        public ManagementObjectCollection Get()
        {
            if (!string.Equals(query.ClassName, "Win32_LogicalDisk", StringComparison.OrdinalIgnoreCase))
                throw new ManagementException("Invalid class");

            return new ManagementObjectCollection(DriveTable.Read().Select(p => new ManagementObject(p.Key, p.Value)));
        }
    }
}
