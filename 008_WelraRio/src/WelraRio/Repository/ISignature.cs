using System.Drawing;

namespace WelraRio.Repository {
    /// <summary>
    /// Contract shared by TopazPad and Scriptel, so either pad can be driven the same way.
    /// </summary>
    interface ISignature {
        Image SigImage { get; set; }
        string SigString { get; set; }

        bool IsConnected();
        void ClearScreen();

        void GetSignature();

        void CloseDevice();
        void InitializeTablet();

        bool CheckSignature();
    }
}
