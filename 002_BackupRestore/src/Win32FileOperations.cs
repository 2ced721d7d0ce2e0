/*
 * Probes whether the current process can open a path for writing or reading by calling the Win32
 * CreateFile directly and closing the handle immediately. The private enums mirror the Win32
 * access, share, creation-disposition and attribute constants passed through P/Invoke.
 * CanWriteFile opens with exclusive generic write access, creating the file if needed, and deletes
 * the file afterwards only when the probe itself created it. CanReadFile opens an existing file
 * for generic read while sharing with other readers, and reports success from the last Win32
 * error.
 */
using System;
using System.Runtime.InteropServices;

using System.IO;

namespace BackupRestore
{
    public static class Win32FileOperations
    {
        /// <summary>
        /// Several names share a bit, such as FILE_READ_DATA and FILE_LIST_DIRECTORY (0x1), because
        /// the meaning depends on whether the handle refers to a file, a directory or a pipe.
        /// </summary>
        [Flags]
        private enum FileAccess : uint
        {
            AccessSystemSecurity = 0x1000000,   // AccessSystemAcl access type
            MaximumAllowed = 0x2000000,     // MaximumAllowed access type

            Delete = 0x10000,
            ReadControl = 0x20000,
            WriteDAC = 0x40000,
            WriteOwner = 0x80000,
            Synchronize = 0x100000,

            StandardRightsRequired = 0xF0000,
            StandardRightsRead = ReadControl,
            StandardRightsWrite = ReadControl,
            StandardRightsExecute = ReadControl,
            StandardRightsAll = 0x1F0000,
            SpecificRightsAll = 0xFFFF,

            FILE_READ_DATA = 0x0001,        // file & pipe
            FILE_LIST_DIRECTORY = 0x0001,       // directory
            FILE_WRITE_DATA = 0x0002,       // file & pipe
            FILE_ADD_FILE = 0x0002,         // directory
            FILE_APPEND_DATA = 0x0004,      // file
            FILE_ADD_SUBDIRECTORY = 0x0004,     // directory
            FILE_CREATE_PIPE_INSTANCE = 0x0004, // named pipe
            FILE_READ_EA = 0x0008,          // file & directory
            FILE_WRITE_EA = 0x0010,         // file & directory
            FILE_EXECUTE = 0x0020,          // file
            FILE_TRAVERSE = 0x0020,         // directory
            FILE_DELETE_CHILD = 0x0040,     // directory
            FILE_READ_ATTRIBUTES = 0x0080,      // all
            FILE_WRITE_ATTRIBUTES = 0x0100,     // all

            GenericRead = 0x80000000,
            GenericWrite = 0x40000000,
            GenericExecute = 0x20000000,
            GenericAll = 0x10000000,

            SPECIFIC_RIGHTS_ALL = 0x0000FFFF,
            /// <summary>
            /// Composite masks built from the bits above: FILE_ALL_ACCESS is 0xF0000 | 0x100000 |
            /// 0x1FF = 0x1F01FF, and FILE_GENERIC_READ works out to 0x20000 | 0x1 | 0x80 | 0x8 |
            /// 0x100000 = 0x120089.
            /// </summary>
            FILE_ALL_ACCESS =
            StandardRightsRequired |
            Synchronize |
            0x1FF,

            FILE_GENERIC_READ =
            StandardRightsRead |
            FILE_READ_DATA |
            FILE_READ_ATTRIBUTES |
            FILE_READ_EA |
            Synchronize,

            /// <summary>
            /// Works out to 0x20000 | 0x2 | 0x100 | 0x10 | 0x4 | 0x100000 = 0x120116.
            /// </summary>
            FILE_GENERIC_WRITE =
            StandardRightsWrite |
            FILE_WRITE_DATA |
            FILE_WRITE_ATTRIBUTES |
            FILE_WRITE_EA |
            FILE_APPEND_DATA |
            Synchronize,

            FILE_GENERIC_EXECUTE =
            StandardRightsExecute |
              FILE_READ_ATTRIBUTES |
              FILE_EXECUTE |
              Synchronize
        }

        [Flags]
        private enum FileShare : uint
        {
            None = 0x00000000,
            Read = 0x00000001,
            Write = 0x00000002,
            Delete = 0x00000004,
        }

        /// <summary>
        /// Not a flags enum: the values are mutually exclusive creation dispositions, and exactly
        /// one is passed per call.
        /// </summary>
        private enum FileMode : uint
        {
            New = 1,
            CreateAlways = 2,
            OpenExisting = 3,
            OpenAlways = 4,
            TruncateExisting = 5,
        }

        /// <summary>
        /// Mixes file attributes in the low bits with open flags in the high bits, because
        /// CreateFile takes both in a single argument.
        /// </summary>
        [Flags]
        private enum FileAttributes : uint
        {
            Readonly = 0x00000001,
            Hidden = 0x00000002,
            System = 0x00000004,
            Directory = 0x00000010,
            Archive = 0x00000020,
            Device = 0x00000040,
            Normal = 0x00000080,
            Temporary = 0x00000100,
            SparseFile = 0x00000200,
            ReparsePoint = 0x00000400,
            Compressed = 0x00000800,
            Offline = 0x00001000,
            NotContentIndexed = 0x00002000,
            Encrypted = 0x00004000,
            Write_Through = 0x80000000,
            Overlapped = 0x40000000,
            NoBuffering = 0x20000000,
            RandomAccess = 0x10000000,
            SequentialScan = 0x08000000,
            DeleteOnClose = 0x04000000,
            BackupSemantics = 0x02000000,
            PosixSemantics = 0x01000000,
            OpenReparsePoint = 0x00200000,
            OpenNoRecall = 0x00100000,
            FirstPipeInstance = 0x00080000
        }

        /// <summary>
        /// SetLastError lets Marshal.GetLastWin32Error read the error code after the call, and
        /// CharSet.Auto selects the Unicode entry point on NT-based Windows. A failed open returns
        /// -1 rather than zero.
        /// </summary>
        [DllImport("kernel32.dll", SetLastError = true, CharSet = CharSet.Auto)]
        private static extern IntPtr CreateFile(
            [MarshalAs(UnmanagedType.LPTStr)] string filename,
            [MarshalAs(UnmanagedType.U4)] FileAccess access,
            [MarshalAs(UnmanagedType.U4)] FileShare share,
            IntPtr securityAttributes,
            [MarshalAs(UnmanagedType.U4)] FileMode creationDisposition,
            [MarshalAs(UnmanagedType.U4)] FileAttributes flagsAndAttributes,
            IntPtr templateFile);

        [DllImport("kernel32.dll")]
        private static extern int CloseHandle(IntPtr handle);

        [DllImport("kernel32.dll", CharSet = CharSet.Auto)]
        static extern int DeleteFile(string fileName);

        //return true if file can be written
        public static bool CanWriteFile(string filePath)
        {
            // OpenAlways opens an existing file without truncating it, or creates it if missing.
            var hFile = CreateFile(filePath, FileAccess.GenericWrite, FileShare.None, IntPtr.Zero, FileMode.OpenAlways, FileAttributes.Normal, IntPtr.Zero);
            // Success is judged by the returned handle; the last Win32 error tells whether the file
            // already existed and must be read immediately after CreateFile.
            int lastError = Marshal.GetLastWin32Error();
            // -1 is INVALID_HANDLE_VALUE; a file locked by another process or a path the caller
            // may not write lands here.
            if (hFile == new IntPtr(-1))
            {  //error 32: sharing violation
                CloseHandle(hFile);
                // Nothing was created when the open failed, so nothing is deleted.
                return false;
            }
            // The handle is closed before deleting so that the probe no longer holds the file
            // open.
            CloseHandle(hFile);
            if (lastError != 183) // ERROR_ALREADY_EXISTS: keep a file that was already there
                DeleteFile(filePath);
            return true;
        }
        //return true if file can be read
        public static bool CanReadFile(string filePath)
        {
            // OpenExisting never creates a file, so a missing path fails and there is nothing to
            // clean up; FileShare.Read lets the probe succeed alongside other readers.
            var hFile = CreateFile(filePath, FileAccess.GenericRead, FileShare.Read, IntPtr.Zero, FileMode.OpenExisting, FileAttributes.Normal, IntPtr.Zero);
            int lastError = Marshal.GetLastWin32Error();
            // Failure is judged from any nonzero last error rather than from the handle value, and
            // the handle is closed on both paths.
            if (lastError != 0)
            {   //error 32: sharing violation
                CloseHandle(hFile);            
                return false;
            }
            CloseHandle(hFile);
            return true;
        }
    }
}
