/*
 * Holds process-wide static state that the forms read and write, such as open form instances, user
 * and preparer names, paths, tax year and the selected document-manager view, beside Win32 and
 * native-library declarations and small helpers. Since everything is static, a value set by one
 * form is seen by every other form for the rest of the process. GetTaxYear depends on TAXYEAR
 * being set before it is called, because the empty default makes it throw.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using ObroLin;
using WeifenLuo.WinFormsUI.Docking;
using System.Runtime.InteropServices;

namespace LanraFen
{
    public partial class ApplicationState
    {
        /// <summary>
        /// Shared single instances of the application's forms, so any form can reach another
        /// without passing references around; each stays null until something assigns it.
        /// </summary>
        public static FrmLanraFen frmLanraFen { get; set; }
        public static FrmFiles frmFiles { get; set; }
        public static FrmMessenger frmMessenger { get; set; }
        public static FrmConnect frmConnect { get; set; }
        public static FrmSignatures frmSignatures { get; set; }
        public static ApiServices.Models.Notifications notifications { get; set; }
        public static LoginPage LoginPage { get; set; }
        public static string portalUserName { get; set; }
        public static string preparerName { get; set; }
        public static string[] foundFolders;
        public static string exeDir { get; set; }
        public static string DefaultDataPath { get; set; }
        public static bool TurnDragDropOn { get; set; }
        public static List<string> ClipFolders;
        public static TaxSetup oSU;
        public const string LicenseKey = "YOUR_LICENSE_KEY";

        #region Custom Messages
        public const int SFP_LOGPAGE_CLOSED = 5010;
        public const int SFP_LOGPAGE_OPEN = 5011;
        public const int SFP_REFRESH_LIST = 5012;
        public const int SFP_REFRESH_CLIENT = 5013;
        #endregion
        #region External DLL Functions

        [DllImport("user32", CharSet = CharSet.Ansi, ExactSpelling = true, SetLastError = true)]
        public static extern int SetParent(IntPtr hWndChild, IntPtr hWndNewParent);

        [DllImport("user32", CharSet = CharSet.Ansi, ExactSpelling = true, SetLastError = true)]
        public static extern bool SetWindowPos(
            IntPtr hWnd,//window handle
            IntPtr hWndInsertAfter,
            Int32 X,
            Int32 Y,
            Int32 cx,
            Int32 cy,
            UInt32 uFlags);

        [DllImport("user32", CharSet = CharSet.Ansi, ExactSpelling = true, SetLastError = true)]
        public static extern bool ShowWindow(
            IntPtr hwnd,
            ShowWindowCommands nCmdShow);

        [DllImport("user32.dll", CharSet = CharSet.Auto)]
        public static extern int SendMessage(int hwnd, int wMsg, int wParam, string lParam);
        [DllImport("user32.dll", CharSet = CharSet.Auto, ExactSpelling = true)]
        public static extern bool IsWindow(IntPtr hWnd);

        [DllImport("user32.dll", CharSet = CharSet.Auto)]
        public static extern IntPtr GetSystemMenu(IntPtr hWnd, bool bRevert = false);
        [DllImport("user32.dll", CharSet = CharSet.Auto)]
        public static extern bool AppendMenu(IntPtr hMenu, MenuFlags uFlags, int uIDNewItem, string lpNewItem);
        #endregion
        #region Emails Functions       

        /// <summary>
        /// The native email entry points take every string by ref as an ANSI BSTR, so the native
        /// side receives a BSTR and may write a new value back into the managed variable after the
        /// call.
        /// </summary>
        [DllImport(@"..\FT\NETTOPB.DLL")]
        public extern static int SendBelritecEmail([MarshalAs(UnmanagedType.AnsiBStr)] ref string SU70, [MarshalAs(UnmanagedType.AnsiBStr)] ref string PrepName, [MarshalAs(UnmanagedType.AnsiBStr)] ref string EmailTo, [MarshalAs(UnmanagedType.AnsiBStr)] ref string EmailFrom, [MarshalAs(UnmanagedType.AnsiBStr)] ref string EmailSubject, [MarshalAs(UnmanagedType.AnsiBStr)] ref string EmailText, [MarshalAs(UnmanagedType.AnsiBStr)] ref string sPassStringToDLL);
        [DllImport(@"..\FT\NETTOPB.DLL")]
        public extern static int SendBelritecEmailAttachments([MarshalAs(UnmanagedType.AnsiBStr)] ref string SU70, [MarshalAs(UnmanagedType.AnsiBStr)] ref string PrepName, [MarshalAs(UnmanagedType.AnsiBStr)] ref string pAttachmentList, [MarshalAs(UnmanagedType.I4)] int lAttachmentCount, [MarshalAs(UnmanagedType.AnsiBStr)] ref string EmailTo, [MarshalAs(UnmanagedType.AnsiBStr)] ref string EmailFrom, [MarshalAs(UnmanagedType.AnsiBStr)] ref string EmailSubject, [MarshalAs(UnmanagedType.AnsiBStr)] ref string EmailText, [MarshalAs(UnmanagedType.AnsiBStr)] ref string sPassStringToDLL, [MarshalAs(UnmanagedType.U4)] int NetWindowHandle);
        /// <summary>
        /// The second argument is marshaled by ref, so the caller reads whatever string the native
        /// routine returns through it after the call.
        /// </summary>
        [DllImport(@"..\FT\NETTOPB.DLL")]
        public extern static int InitializePBForDotNet([MarshalAs(UnmanagedType.AnsiBStr)] ref string passedString, [MarshalAs(UnmanagedType.AnsiBStr)] ref string sReturnSU70);
        [DllImport(@"..\FT\NETTOPB.DLL")]
        public extern static int SETDDM([MarshalAs(UnmanagedType.AnsiBStr)] ref string passedString);

        #endregion
        #region Profile DLL Functions
        /// <summary>
        /// Writes one key under a section of an INI-style file; the explicit ANSI entry point means
        /// non-ANSI characters in the arguments may not survive.
        /// </summary>
        [DllImport("kernel32", EntryPoint = "WritePrivateProfileStringA", CharSet = CharSet.Ansi, ExactSpelling = true, SetLastError = true)]
        public static extern long WritePrivateProfileString(
            string AppName,  // points to section name
            string KeyName,  // points to key name
            string keydefault,    // points to string to set
            string FileName   // points to initialization file
            );
        /// <summary>
        /// Copies the value, or lpDefault when the key is missing, into lpReturnedString, truncated
        /// to nSize characters, and returns the number of characters copied, so the StringBuilder
        /// needs at least nSize capacity.
        /// </summary>
        [DllImport("kernel32", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int GetPrivateProfileString(
            string lpAppName,  // points to section name 
            string lpKeyName,  // points to key name
            string lpDefault,  // points to default string 
            System.Text.StringBuilder lpReturnedString,  // points to destination buffer
            int nSize,  // size of destination buffer 
            string lpFileName   // points to initialization filename 
        );
        #endregion
        /// <summary>
        /// CurrentDDM and SelectedDDM are kept apart so code can compare the view in use with the
        /// one just chosen.
        /// </summary>
        public static WhichDDM CurrentDDM { get; set; }
        public static WhichDDM SelectedDDM { get; set; }

        public static StudioDockPanel DockPanel1 { get; set; }
        /// <summary>The SFP web API base URL the pane was created with.</summary>
        public static string BaseApiUrl { get; set; } = "";
        /// <summary>The four-digit tax year the pane was created with, e.g. "2024".</summary>
        public static string TAXYEAR { get; set; } = "";
        /// <summary>The local client folder selected in the host's tree (name and full path), set by ConnectSet.</summary>
        public static string DdmTreeSelectedClientFolder { get; set; } = "";
        public static string DdmTreeSelectedClientFolderPath { get; set; } = "";
        public static string DDMTreeSelectedPath { get; set; } = "";
        /// <summary>The default dock layout file, beside the executable.</summary>
        public static string UserViewPrior { get; set; } = "UserViewPrior.xml";

        /// <summary>The document-manager views of the host.</summary>
        public enum WhichDDM
        {
            /// <summary>
            /// Values run in order from 0, so casting an int in the range 0 to 5 yields these
            /// members.
            /// </summary>
            DDM = 0,
            ClientDrawer,
            ArchiveCabinet,
            WorkingCabinet,
            DataExchange,
            Internal
        }

        /// <summary>ShowWindow's nCmdShow values.</summary>
        public enum ShowWindowCommands
        {
            Hide = 0,
            Normal = 1,
            ShowMinimized = 2,
            Maximize = 3,
            ShowNoActivate = 4,
            Show = 5,
            Minimize = 6,
            ShowMinNoActive = 7,
            ShowNA = 8,
            Restore = 9,
            ShowDefault = 10,
            ForceMinimize = 11
        }

        /// <summary>AppendMenu's uFlags values.</summary>
        [Flags]
        public enum MenuFlags : uint
        {
            MF_STRING = 0,
            MF_BYPOSITION = 0x400,
            MF_SEPARATOR = 0x800,
            MF_REMOVE = 0x1000
        }
        /// <summary>
        /// Returns the last two characters of TAXYEAR, or that number minus one when prior is true.
        /// </summary>
        public static string GetTaxYear(bool prior = false)
        {
            string ty = "";
            // Throws ArgumentOutOfRangeException while TAXYEAR has fewer than two characters,
            // including the empty default. For "2024" this yields "24".
            ty = TAXYEAR.Substring(2);
            if (prior)
            {
                // Going through an int drops any leading zero, so "2010" with prior gives "9", not
                // "09".
                int y = Convert.ToInt32(ty);
                y--;
                ty = y.ToString();
            }
            return ty;
        }

        /// <summary>
        /// Centers frm over the parent's client area when a parent is given, otherwise over the
        /// working area of the screen holding frm's current top-left corner.
        /// </summary>
        public static void CenterForm(Form frm, Form parent = null)
        {
            Rectangle workingArea = new Rectangle();
            if (parent != null)
            {
                // RectangleToScreen converts the parent's client rectangle to screen coordinates,
                // the same space frm.Location uses.
                workingArea = parent.RectangleToScreen(parent.ClientRectangle);
            }
            else
            {
                workingArea = Screen.FromPoint(frm.Location).WorkingArea;
            }
            // Example: an area with Left 100 and Width 1000 and a form 400 wide gives X = 100 +
            // 300 = 400. A form wider than the area gets a negative offset and overhangs both
            // edges.
            int centeredX = workingArea.Left + ((workingArea.Width - frm.Width) / 2);
            int centeredY = workingArea.Top + ((workingArea.Height - frm.Height) / 2);
            frm.Location = new Point(centeredX, centeredY);
        }
        /// <summary>
        /// Adds 235, formats the sum as uppercase hex, left-pads to eight digits and reverses it.
        /// Example: "123456789" becomes 123457024, which is hex "75BCE00", padded to "075BCE00" and
        /// reversed to "00ECB570". A non-numeric input throws FormatException.
        /// </summary>
        public static string encryptSSN(string ssn)
        {
            long _ssn = 0;
            _ssn = Convert.ToInt64(ssn) + 235;
            string encssn = _ssn.ToString("X");
            // PadLeft only adds characters, so a hex value longer than eight digits stays at its
            // full length.
            encssn = encssn.PadLeft(8, '0');
            Char[] array = encssn.ToCharArray();
            Array.Reverse(array);
            string ssnRev = new string(array);
            return ssnRev;
        }
        /// <summary>
        /// Undoes encryptSSN: reverses the text, parses it as hex, subtracts 235 and left-pads to
        /// nine digits. Example: "00ECB570" becomes "075BCE00", then 123457024, then 123456789.
        /// </summary>
        private static string decryptSSN(string encSSN)
        {

            Char[] array = encSSN.ToCharArray();
            Array.Reverse(array);
            string reEncSSN = new string(array);
            // An empty input returns early, because int.Parse would throw on an empty string.
            if (reEncSSN == "")
                return "";

            int revSSN = int.Parse(reEncSSN, System.Globalization.NumberStyles.HexNumber);

            string ssn = (revSSN - 235).ToString();
            // Restores leading zeros that the numeric round trip dropped, so a value such as
            // 12345678 comes back as "012345678".
            return ssn.PadLeft(9, '0');
        }

        /// <summary>
        /// Returns 0 when the path has no invalid characters, otherwise a positive number. Callers
        /// should only test for nonzero, because the number itself is not a position.
        /// </summary>
        public static int FilePathHasInvalidChars(string path)
        {
            if (!String.IsNullOrEmpty(path))
            {
                // Each IndexOfAny result gets 1 added, so a miss (-1) becomes 0 and a hit becomes
                // its one-based position.
                int pos1 = path.IndexOfAny(System.IO.Path.GetInvalidPathChars()) + 1;
                int pos2 = path.IndexOfAny(System.IO.Path.GetInvalidFileNameChars()) + 1;
                // The two positions are added together. Example: "a/b" has no invalid path
                // character but '/' is invalid in a file name, giving 0 + 2 = 2. A null or empty
                // path returns 1 from the else branch.
                return pos1 + pos2;
            }
            else return 1;

        }

    }
}
