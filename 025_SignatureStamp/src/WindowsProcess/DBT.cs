/*
 * Holds Win32 interop for device-change notifications. It declares the user32 calls that register
 * and unregister a window for them, the sequential layouts of the broadcast structures that come
 * with WM_DEVICECHANGE, and the message, event and device-type constants. Two static lists gather
 * interface GUIDs and vendor and product ID strings in one object each. No logic runs here; other
 * code reads these members when it handles device messages.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;

namespace SignatureStamp.WindowsProcess
{
    static class TS
    {

        /// <summary>
        /// Returns a notification handle, which must later be passed to
        /// UnregisterDeviceNotification. With DEVICE_NOTIFY_WINDOW_HANDLE as Flags, hRecipient is a
        /// window handle.
        /// </summary>
        [DllImport("user32.dll", CharSet = CharSet.Auto)]
        public static extern IntPtr RegisterDeviceNotification(IntPtr hRecipient,
           IntPtr NotificationFilter, uint Flags);

        [DllImport("user32.dll")]
        public static extern uint UnregisterDeviceNotification(IntPtr Handle);

        public const int DBT_DEVTYP_PORT = 0x00000003; // serial, parallel




        [StructLayout(LayoutKind.Sequential)]
        internal class DEV_BROADCAST_HDR
        {
            internal Int32 dbch_size;
            internal Int32 dbch_devicetype;
            internal Int32 dbch_reserved;
        }

        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Auto)]
        internal class DEV_BROADCAST_PORT
        {
            internal Int32 dbcp_size;
            internal Int32 dbcp_devicetype;
            internal Int32 dbcp_reserved;
            /// <summary>
            /// The port name is copied as a fixed 255-byte array. The CharSet setting does not
            /// convert a byte array, so decoding the name is left to the reader.
            /// </summary>
            [MarshalAs(UnmanagedType.ByValArray, SizeConst = 255)]
            internal Byte[] dbcp_name;
        }



        public const int DEVICE_NOTIFY_WINDOW_HANDLE = 0x00000000;


        public const int WM_CREATE = 1;

        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Auto)]
        internal class DEV_BROADCAST_DEVICEINTERFACE
        {
            internal Int32 dbcc_size;
            internal Int32 dbcc_devicetype;
            internal Int32 dbcc_reserved;
            /// <summary>
            /// Sixteen bytes, the size of a GUID, so the array can be passed to the Guid
            /// constructor that takes a byte array.
            /// </summary>
            [MarshalAs(UnmanagedType.ByValArray, SizeConst = 16, ArraySubType = UnmanagedType.U1)]
            internal Byte[] dbcc_classguid;
            [MarshalAs(UnmanagedType.ByValArray, SizeConst = 255)]
            internal Byte[] dbcc_name;
        }

        /// <summary>
        /// These are the wParam codes carried by WM_DEVICECHANGE. Arrival and remove-complete are
        /// the ones that signal a device being added or removed.
        /// </summary>
        public enum WM_DEVICECHANGE_enum
        {
            DBT_CONFIGCHANGECANCELED = 0x0019,
            DBT_CONFIGCHANGED = 0x0018,
            DBT_CUSTOMEVENT = 0x8006,
            DBT_DEVICEARRIVAL = 0x8000,
            DBT_DEVICEQUERYREMOVE = 0x8001,
            DBT_DEVICEQUERYREMOVEFAILED = 0x8002,
            DBT_DEVICEREMOVECOMPLETE = 0x8004,
            DBT_DEVICEREMOVEPENDING = 0x8003,
            DBT_DEVICETYPESPECIFIC = 0x8005,
            DBT_DEVNODES_CHANGED = 0x0007,
            DBT_QUERYCHANGECONFIG = 0x0017,
            DBT_USERDEFINED = 0xFFFF
        }

        public const int DBT_DEVTYP_HANDLE = 6;
        public const int DBT_DEVTYP_DEVICEINTERFACE = 0x00000005; // device interface class

        public const int DIGCF_PRESENT = 0x00000002;
        public const int DIGCF_DEVICEINTERFACE = 0x00000010;

        public const int WM_DEVICECHANGE = 0x0219;

        // Following defines the GUID_DEVINTERFACE_USB_DEVICE device interface GUID:
        public static List<GuidList> GuidList { get; } = new List<GuidList>()
        {
            new GuidList()
            {
                GUID_DEVINTERFACE_USB_DEVICE                  = new Guid("A5DCBF10-6530-11D2-901F-00C04FB951ED"),
                GUID_DEVINTERFACE_USB_HOST_CONTROLLER         = new Guid("3ABF6F2D-71C4-462A-8A92-1E6861E6AF27"),
                GUID_DEVINTERFACE_USB_HUB                     = new Guid("F18A0E88-C30C-11D0-8815-00A0C906BED8"),
                GUID_DEVINTERFACE_COMPORT                     = new Guid("86E0D1E0-8089-11D0-9CE4-08003E301F73"),
                GUID_DEVINTERFACE_HID                         = new Guid("4D1E55B2-F16F-11CF-88CB-001111000030"),
                GUID_DEVINTERFACE_VIRTUAL                     = new Guid("4D36E978-E325-11CE-BFC1-08002BE10318"),
                GUID_DEVINTERFACE_BSB_R                       = new Guid("4d36e978-e325-11ce-bfc1-08002be10318"),
            },
        };

        public static List<VIDPID> VidPid { get; } = new List<VIDPID>()
        {
            new VIDPID()
            {
                // Each field packs several four-digit hex codes into one space-separated string
                // rather than a list.
                vid                                       = "06A8 0403",
                pid                                       = "0043 0057 6001",
            },
        };
    }



    public class GuidList
    {
        public System.Guid GUID_DEVINTERFACE_USB_DEVICE { get; set; }
        public System.Guid GUID_DEVINTERFACE_USB_HOST_CONTROLLER { get; set; }
        public System.Guid GUID_DEVINTERFACE_USB_HUB { get; set; }
        public System.Guid GUID_DEVINTERFACE_COMPORT { get; set; }
        public System.Guid GUID_DEVINTERFACE_HID { get; set; }
        public System.Guid GUID_DEVINTERFACE_VIRTUAL { get; set; }
        public System.Guid GUID_DEVINTERFACE_BSB_R { get; set; }
    }

    public class VIDPID
    {
        public string vid { get; set; }
        public string pid { get; set; }
    }
}
