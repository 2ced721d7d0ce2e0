/*
 * Fills a small modal prompt from the constructor's arguments; the caller shows it and reads Value
 * afterwards. OK and Cancel close it through their DialogResult, and Enter and Escape press them
 * as AcceptButton and CancelButton.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace LanraFen.SupportingForms
{
    /// <summary>
    /// A small prompt with one text box: title, prompt, starting text, the most characters the box
    /// takes, and the captions of its two buttons. Value is the text typed.
    /// </summary>
    public class InputBox : Form
    {
        private Label labelPrompt;
        private TextBox textBoxValue;
        private Button buttonOk;
        private Button buttonCancel;

        public InputBox(string title, string prompt, string defaultValue, int maxLength, string okText, string cancelText)
        {
            InitializeComponent();
            Text = title;
            labelPrompt.Text = prompt;
            textBoxValue.MaxLength = maxLength;
            textBoxValue.Text = defaultValue;
            buttonOk.Text = okText;
            buttonCancel.Text = cancelText;
        }

        /// <summary>
        /// Reads and writes the text box directly, keeping no copy of its own.
        /// </summary>
        public string Value
        {
            get { return textBoxValue.Text; }
            set { textBoxValue.Text = value; }
        }

        private void InitializeComponent()
        {
            labelPrompt = new Label { AutoSize = true, Location = new Point(12, 12) };
            textBoxValue = new TextBox { Name = "textBoxValue", Location = new Point(12, 34), Width = 300 };
            buttonOk = new Button { Name = "buttonOk", DialogResult = DialogResult.OK, Location = new Point(156, 68), Width = 75 };
            buttonCancel = new Button { Name = "buttonCancel", DialogResult = DialogResult.Cancel, Location = new Point(237, 68), Width = 75 };
            Controls.AddRange(new Control[] { labelPrompt, textBoxValue, buttonOk, buttonCancel });
            AcceptButton = buttonOk;
            CancelButton = buttonCancel;
            ClientSize = new Size(324, 104);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
        }
    }
}
