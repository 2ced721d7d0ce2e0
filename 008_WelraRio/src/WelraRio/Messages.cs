/*
 * Shows fixed modal dialogs for the signing flow. They cover a run with no caller, missing
 * signature data, an undetected or disconnected signature pad, and a bad COM port. One dialog
 * holds a disclosure the preparer reads aloud before the customer signs. Each method blocks until
 * the user clicks OK and ignores the dialog result.
 */
using System.Windows.Forms;

namespace WelraRio
{
    public static class Messages
    {
        public static void InvalidRunTime()
        {
            MessageBox.Show("This program cannot be run on its own.", "Rubber Stamp", MessageBoxButtons.OK, MessageBoxIcon.Error);
        }
        public static void NoSignature()
        {
            MessageBox.Show("No signature data detected", "No Signature", MessageBoxButtons.OK, MessageBoxIcon.Error);
        }
        public static void NoDevice()
        {
            // Tells the user to check the COM port under Setup, the same setting InvalidComPort
            // reports as wrong.
            MessageBox.Show("Contoso Labs was unable to detect a compatible signature pad device. Try re-connecting the USB cable to your computer, or click Setup to check the COM port.", "No Compatible Signature Device Detected", MessageBoxButtons.OK, MessageBoxIcon.Error);
        }
        public static void InvalidComPort()
        {
            MessageBox.Show("Invalid Com Port", "Setup Options", MessageBoxButtons.OK, MessageBoxIcon.Error);
        }
        public static void DeviceDisconnected()
        {
            // Doubled NewLine values leave a blank line between paragraphs; unlike the error
            // dialogs, this one uses an information icon.
            MessageBox.Show($"Connection to USB/ComPort device has been lost{System.Environment.NewLine}{System.Environment.NewLine}Reconnect the device and try again.{System.Environment.NewLine}The current signature will not be saved.",
                                                                                                              "Contoso Planner", MessageBoxButtons.OK,MessageBoxIcon.Information);
        }
        /// <summary>
        /// This is the only dialog here shown without an icon.
        /// </summary>
        public static void RepBankPopUp()
        {
            // The text is built from concatenated interpolated pieces, and each piece ends with a
            // space so words at the joins stay apart. The leading spaces on the preparer line
            // roughly center it in the dialog.
            MessageBox.Show($"PLEASE READ THE FOLLOWING TO THE CUSTOMER(S):{System.Environment.NewLine}{System.Environment.NewLine}" +
                $"You are now signing and agreeing to the BANK PRODUCT APPLICATION and AGREEMENT. " +
                $"By signing the signature pad, you are agreeing to the fees set forth in Section 4 of the Application and Agreement " +
                $"and acknowledging that you have received, read and understand the Need to Know Sheet (if applicable), Easy Advance " +
                $"Information Page (if applicable), Truth-In Lending-Act Disclosure (if applicable), Privacy Policy, and all " +
                $"applicable state disclosures. If you do not wish to apply for a Bank Product through Republic Bank, do not sign this signature pad. If " +
                $"you do wish to continue with this transaction and enter into this application and agreement for a Bank Product through Republic Bank, please" +
                $" sign the signature pad now.{System.Environment.NewLine}{System.Environment.NewLine}" +
                $"                                 **For Preparer Use Only**{System.Environment.NewLine}{System.Environment.NewLine}To ensure the integrity of " +
                $"documents, it is your responsibility to make certain the appropriate taxpayer signs when applicable.","Bank Disclosure",MessageBoxButtons.OK);

        }
    }
}
