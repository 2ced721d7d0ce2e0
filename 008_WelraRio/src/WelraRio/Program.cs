using System;
using System.Windows.Forms;

namespace WelraRio {
    static class Program {
        /// <summary>
        /// The main entry point for the application.
        /// </summary>
        [STAThread]
        static void Main(string[] args) {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            // Runs the message loop on this STA thread until the PDFPage form closes.
            Application.Run(new PDFPage());
        }
    }
}
