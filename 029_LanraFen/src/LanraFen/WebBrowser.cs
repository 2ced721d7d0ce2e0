using System.Drawing;
using System.Windows.Forms;

namespace LanraFen
{
    /// <summary>A window that shows one HTML page (a web questionnaire's preview).</summary>
    public class WebBrowser : Form
    {
        private System.Windows.Forms.WebBrowser browser;

        public WebBrowser(string html)
        {
            InitializeComponent();
            Html = html;
            browser.DocumentText = html;
        }

        /// <summary>An e-mail's preview (030's e-mail settings): the subject is the window's title.</summary>
        public WebBrowser(string html, object host, string subject) : this(html)
        {
            Text = subject;
        }

        /// <summary>The page shown.</summary>
        public string Html { get; }

        private void InitializeComponent()
        {
            browser = new System.Windows.Forms.WebBrowser { Dock = DockStyle.Fill, Name = "browser" };
            Controls.Add(browser);
            ClientSize = new Size(900, 700);
            Text = "Preview";
            StartPosition = FormStartPosition.CenterScreen;
        }
    }
}
