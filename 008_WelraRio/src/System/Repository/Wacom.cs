/*
 * Implements ISignature with fixed answers: it never reports a connection, returns an empty model
 * and accepts any signature. Its capture and device methods do nothing, so SigImage and SigString
 * stay unset.
 */
using System.Windows.Forms;
using System.Drawing;
using WelraRio.Repository;


namespace System.Repository
{
    public class Wacom : ISignature
    {
        private PictureBox pbSignature;
        public Wacom(PictureBox pbSignature)
        {
            this.pbSignature = pbSignature;
        }

        public Image SigImage { get; set; }
        public string SigString { get; set; }

        public bool IsConnected()
        {
            return false;
        }

        public string GetModel()
        {
            return string.Empty;
        }

        public void GetSignature()
        {
        }

        public void ClearScreen()
        {
        }

        public void InitializeTablet()
        {
        }

        public void CloseDevice()
        {
        }

        /// <summary>
        /// Returns true without looking at SigImage or SigString.
        /// </summary>
        public bool CheckSignature()
        {
            return true;
        }

        public void GetSignature(string saveFileName)
        {
        }
        public bool IsHostedConnected()
        {
            return false;
        }
    }
}
