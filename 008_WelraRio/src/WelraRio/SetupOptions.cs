/*
 * A dialog for the signature pad's connection settings in Properties.Settings.Default. Load copies
 * the stored values into the controls. OK checks the port, writes every value back, calls
 * UserSettings.SetUserSettings and then saves the settings. Cancel closes without writing
 * anything.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace WelraRio
{
    /// <summary>
    /// Signature pad setup: COM port or USB, the port number and whether the pad has an LCD
    /// screen. OK saves the choice through UserSettings.
    /// </summary>
    public class SetupOptions : Form
    {
        public RadioButton COMRDO;
        public RadioButton USBRDO;
        public TextBox ComTXT;
        public Label Label1;
        public CheckBox LCDCHK;
        private Button cmdOK;
        private Button cmdCancel;

        public SetupOptions()
        {
            InitializeComponent();
        }

        private void SetupOptions_Load(object sender, EventArgs e)
        {
            // Any nonzero UseCom counts as COM. The USB button is set as its opposite, whatever
            // the stored USB value is.
            COMRDO.Checked = Convert.ToBoolean(Properties.Settings.Default.UseCom);
            USBRDO.Checked = !COMRDO.Checked;
            ComTXT.Text = Properties.Settings.Default.ComPort.ToString();
            LCDCHK.Checked = Convert.ToBoolean(Properties.Settings.Default.LCD);
        }

        /// <summary>
        /// A COM pad needs a port number above 0; a USB pad keeps port 0.
        /// </summary>
        private void CmdOK_Click(object sender, EventArgs e)
        {
            // Stays 0 when USB is chosen, so a USB setup stores port 0.
            int port = 0;
            // COM needs a whole number of at least 1. "0" or "COM3" shows the message and keeps
            // the dialog open.
            if (COMRDO.Checked && (!int.TryParse(ComTXT.Text, out port) || port < 1))
            {
                Messages.InvalidComPort();
                return;
            }
            // UseCom and USB are always stored as opposites, 1 and 0.
            Properties.Settings.Default.UseCom = COMRDO.Checked ? 1 : 0;
            Properties.Settings.Default.USB = COMRDO.Checked ? 0 : 1;
            Properties.Settings.Default.ComPort = port;
            Properties.Settings.Default.LCD = LCDCHK.Checked ? 1 : 0;
            // Called after the new values are set and before they are saved.
            UserSettings.SetUserSettings();
            Properties.Settings.Default.Save();
            DialogResult = DialogResult.OK;
            Close();
        }

        private void CmdCancel_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
            Close();
        }

        private void InitializeComponent()
        {
            COMRDO = new RadioButton();
            USBRDO = new RadioButton();
            ComTXT = new TextBox();
            Label1 = new Label();
            LCDCHK = new CheckBox();
            cmdOK = new Button();
            cmdCancel = new Button();
            SuspendLayout();
            // 
            // COMRDO
            // 
            COMRDO.Location = new Point(12, 12);
            COMRDO.Name = "COMRDO";
            COMRDO.Size = new Size(80, 20);
            COMRDO.Text = "&COM port";
            // 
            // USBRDO
            // 
            USBRDO.Location = new Point(12, 38);
            USBRDO.Name = "USBRDO";
            USBRDO.Size = new Size(80, 20);
            USBRDO.Text = "&USB";
            // 
            // Label1
            // 
            Label1.Location = new Point(110, 14);
            Label1.Name = "Label1";
            Label1.Size = new Size(40, 16);
            Label1.Text = "Port:";
            // 
            // ComTXT
            // 
            ComTXT.Location = new Point(152, 12);
            ComTXT.Name = "ComTXT";
            ComTXT.Size = new Size(50, 20);
            // 
            // LCDCHK
            // 
            LCDCHK.Location = new Point(12, 66);
            LCDCHK.Name = "LCDCHK";
            LCDCHK.Size = new Size(190, 20);
            LCDCHK.Text = "Pad has an &LCD screen";
            // 
            // cmdOK
            // 
            cmdOK.Location = new Point(46, 98);
            cmdOK.Name = "cmdOK";
            cmdOK.Size = new Size(75, 23);
            cmdOK.Text = "&OK";
            cmdOK.Click += CmdOK_Click;
            // 
            // cmdCancel
            // 
            cmdCancel.Location = new Point(127, 98);
            cmdCancel.Name = "cmdCancel";
            cmdCancel.Size = new Size(75, 23);
            cmdCancel.Text = "Ca&ncel";
            cmdCancel.Click += CmdCancel_Click;
            // 
            // SetupOptions
            // 
            AcceptButton = cmdOK;
            CancelButton = cmdCancel;
            ClientSize = new Size(216, 133);
            Controls.Add(COMRDO);
            Controls.Add(USBRDO);
            Controls.Add(Label1);
            Controls.Add(ComTXT);
            Controls.Add(LCDCHK);
            Controls.Add(cmdOK);
            Controls.Add(cmdCancel);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "SetupOptions";
            StartPosition = FormStartPosition.CenterParent;
            Text = "Setup Options";
            Load += SetupOptions_Load;
            ResumeLayout(false);
            PerformLayout();
        }
    }
}
