/*
 * Shows the program's fixed error and status dialogs, one method per situation; each call blocks
 * on a modal box with a single OK button and returns nothing, so callers cannot act on the user's
 * reply.
 */
using System;
using System.Windows.Forms;

namespace SignatureStamp
{
    public static class Messages
    {
        public static void InvalidRunTime() => MessageBox.Show("This program cannot be run on its own.", "Rubber Stamp", MessageBoxButtons.OK, MessageBoxIcon.Hand);
        public static void NoSignature() => MessageBox.Show("No signature data detected", "No Signature", MessageBoxButtons.OK, MessageBoxIcon.Hand);
        /// <summary>
        /// Differs from the removal message only in its closing advice, which sends the user to
        /// check the COM port rather than change options.
        /// </summary>
        public static void NoDevice() => MessageBox.Show("Fabrikam Software was unable to detect a compatible signature pad device. Try re-connecting the USB cable to your computer, or click Setup to check the COM port.", "No Compatible Signature Device Detected", MessageBoxButtons.OK, MessageBoxIcon.Hand);
        public static void DeviceRemoved() => MessageBox.Show("Fabrikam Software was unable to detect a compatible signature pad device. Try re-connecting the USB cable to your computer, or click Setup to change options.", "No Compatible Signature Device Detected", MessageBoxButtons.OK, MessageBoxIcon.Hand);
        public static void DeviceInserted() => MessageBox.Show("A different device has been inserted", "New Device Detected", MessageBoxButtons.OK, MessageBoxIcon.Hand);
        public static void InvalidComPort() => MessageBox.Show("Invalid Com Port", "Setup Options", MessageBoxButtons.OK, MessageBoxIcon.Hand);
        /// <summary>
        /// Unlike the others this one uses the information icon, and pairs of Environment.NewLine
        /// put blank lines between its three sentences.
        /// </summary>
        public static void DeviceDisconnected() => MessageBox.Show($"Connection to USB/ComPort device has been lost{Environment.NewLine}{Environment.NewLine}Reconnect the device and try again.{Environment.NewLine}The current signature will not be saved.", "Fabrikam Scheduler", MessageBoxButtons.OK, MessageBoxIcon.Information);
    }
}
