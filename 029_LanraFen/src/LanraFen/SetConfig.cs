/*
 * Edits ApplicationState.BaseApiUrl: the box starts with the current value, and OK writes the
 * trimmed text back and copies it to the main form when one exists. Cancel closes through its
 * DialogResult and leaves the address unchanged.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace LanraFen
{
    /// <summary>The hidden settings dialog (Ctrl+Alt+S): the portal API address the pane talks to.</summary>
    public class SetConfig : Form
    {
        private Label labelUrl;
        private TextBox textBoxUrl;
        private Button buttonOk, buttonCancel;

        public SetConfig()
        {
            InitializeComponent();
            textBoxUrl.Text = ApplicationState.BaseApiUrl;
        }

        private void buttonOk_Click(object sender, EventArgs e)
        {
            ApplicationState.BaseApiUrl = textBoxUrl.Text.Trim();
            if (ApplicationState.frmLanraFen != null)
                ApplicationState.frmLanraFen.BaseApiUrl = ApplicationState.BaseApiUrl;
            Close();
        }

        private void InitializeComponent()
        {
            labelUrl = new Label { Text = "API address", AutoSize = true, Location = new Point(12, 15) };
            textBoxUrl = new TextBox { Name = "textBoxUrl", Location = new Point(100, 12), Width = 360 };
            buttonOk = new Button { Name = "buttonOk", Text = "OK", DialogResult = DialogResult.OK, Location = new Point(304, 46), Width = 75 };
            buttonOk.Click += buttonOk_Click;
            buttonCancel = new Button { Name = "buttonCancel", Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new Point(385, 46), Width = 75 };
            Controls.AddRange(new Control[] { labelUrl, textBoxUrl, buttonOk, buttonCancel });
            AcceptButton = buttonOk;
            CancelButton = buttonCancel;
            ClientSize = new Size(472, 82);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            Text = "Configuration";
            StartPosition = FormStartPosition.CenterParent;
        }
    }
}
