/*
 * Stands in for a Wacom pad but connects to nothing. IsConnected and IsHostedConnected return
 * false, GetModel returns an empty string, CheckSignature always returns true, and every other
 * method does nothing. The class does not declare ISignature, despite the region label, and none
 * of its fields are set here.
 */
using System.Drawing;
using System.Windows.Forms;

namespace SignatureStamp.Repository
{
    public class Wacom
    {
        private PictureBox _pbSignature;

        public PictureBox PicBox;


        #region ISignature Members

        public string SigString { get; set; }
        public Image SigImage { get; set; }

        #endregion

        public bool IsConnected()
        {
            return false;
        }

        public string GetModel()
        {
            return string.Empty;
        }

        public void GetSignature(string saveFileName)
        {
        }

        public void ClearScreen()
        {
        }
        

        public void InitializeTablet()
        {
        }





        #region Methods

        public bool CheckSignature()
        {
            return true;
        }

        #endregion

        public void CloseDevice()
        {
        }

        public bool IsHostedConnected()
        {
            return false;
        }
    }
}
