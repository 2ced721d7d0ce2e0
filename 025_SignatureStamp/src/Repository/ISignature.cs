using System.Drawing;

namespace SignatureStamp.Repository
{
    /// <summary>
    /// Contract shared by TopazPad and Scriptel, so either pad can be driven the same way.
    /// GetSignature writes the signature to the named file.
    /// </summary>
    public interface ISignature
    {
        Image SigImage { get; set; }
        string SigString { get; set; }

        bool IsConnected();
        void ClearScreen();

        void GetSignature(string saveFileName);

        void CloseDevice();
        void InitializeTablet();

        bool CheckSignature();
    }
}
