/*
 * Sets up Windows Forms rendering, then runs the signature capture form until it closes.
 */
using System;
using System.Windows.Forms;

namespace SignatureStamp
{
    static class Program
    {
        [STAThread]
        static void Main()
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            Application.Run(new SignatureCapture());
        }
    }
}
