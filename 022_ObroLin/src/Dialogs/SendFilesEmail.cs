/*
 * The dialog builds all its controls in code. Both buttons carry a dialog result, so clicking
 * either one closes a modally shown form with that result, and the caller reads MoreWords
 * afterwards.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace ObroLin.Dialogs
{
    /// <summary>
    /// Asks for the words to add to the "new files" email sent to a client. OK keeps them in
    /// MoreWords; Cancel abandons the email.
    /// </summary>
    public class SendFilesEmail : Form
    {
        private readonly TextBox textMoreWords;

        public SendFilesEmail()
        {
            Text = "Send Files Email";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            MaximizeBox = false;
            MinimizeBox = false;
            ShowInTaskbar = false;
            ClientSize = new Size(420, 220);

            var label = new Label { Text = "Text to add to the email (optional):", Location = new Point(12, 12), AutoSize = true };
            textMoreWords = new TextBox { Multiline = true, ScrollBars = ScrollBars.Vertical, Location = new Point(12, 34), Size = new Size(396, 136) };
            // A button with a DialogResult closes a modal dialog and sets its result without any
            // click handler.
            var ok = new Button { Text = "Send", DialogResult = DialogResult.OK, Location = new Point(252, 182), Size = new Size(75, 26) };
            var cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new Point(333, 182), Size = new Size(75, 26) };
            Controls.AddRange(new Control[] { label, textMoreWords, ok, cancel });
            // AcceptsReturn stays false on the text box, so Enter there presses Send rather than
            // starting a new line; Ctrl+Enter adds a line.
            AcceptButton = ok;
            CancelButton = cancel;
        }

        public string MoreWords
        {
            // Returns the text exactly as typed, with no trimming, and empty when nothing was
            // entered.
            get { return textMoreWords.Text; }
        }
    }
}
