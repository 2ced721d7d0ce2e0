/*
 * Asks the user to confirm creating a portal for a client and lets them edit the client's e-mail
 * first. The Client passed in is kept and changed in place. Create writes the trimmed text box
 * value into its email field before closing.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace SFP.controls.wizard
{
    /// <summary>
    /// Confirms a new client portal for a client that has none, and takes its e-mail address.
    /// _tClient is the client with the e-mail entered; Cancel sets _exit to UserCancelled.
    /// </summary>
    public class CreateClientPortal : Form
    {
        /// <summary>
        /// Starts as UserCancelled, so closing from the title bar counts as a cancel. Only Create
        /// sets Success.
        /// </summary>
        public ExitCode _exit = ExitCode.UserCancelled;
        public Client _tClient;

        private Label lblPrompt;
        private Label lblPortal;
        private Label lblEmail;
        private TextBox txtEmail;
        private Button btnCreate;
        private Button btnCancel;

        public CreateClientPortal(Client tClient)
        {
            _tClient = tClient;
            InitializeComponent();
            lblPrompt.Text = "No SFP client was found for " + (tClient.first + " " + tClient.last).Trim() + ". Create this client portal?";
            lblPortal.Text = "Portal: " + tClient.clientPortalName;
            txtEmail.Text = tClient.email;
        }

        private void btnCreate_Click(object sender, EventArgs e)
        {
            _tClient.email = txtEmail.Text.Trim();
            _exit = ExitCode.Success;
            Close();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            _exit = ExitCode.UserCancelled;
            Close();
        }

        private void InitializeComponent()
        {
            this.lblPrompt = new Label();
            this.lblPortal = new Label();
            this.lblEmail = new Label();
            this.txtEmail = new TextBox();
            this.btnCreate = new Button();
            this.btnCancel = new Button();
            this.SuspendLayout();
            this.lblPrompt.Location = new Point(12, 9);
            this.lblPrompt.Size = new Size(360, 32);
            this.lblPortal.Location = new Point(12, 44);
            this.lblPortal.Size = new Size(360, 20);
            this.lblEmail.Location = new Point(12, 72);
            this.lblEmail.Size = new Size(60, 20);
            this.lblEmail.Text = "E-mail:";
            this.txtEmail.Location = new Point(78, 69);
            this.txtEmail.Name = "txtEmail";
            this.txtEmail.Size = new Size(294, 20);
            this.txtEmail.TabIndex = 0;
            this.btnCreate.Location = new Point(216, 104);
            this.btnCreate.Name = "btnCreate";
            this.btnCreate.Size = new Size(75, 23);
            this.btnCreate.Text = "C&reate";
            this.btnCreate.Click += new EventHandler(btnCreate_Click);
            this.btnCancel.Location = new Point(297, 104);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new Size(75, 23);
            this.btnCancel.Text = "&Cancel";
            this.btnCancel.Click += new EventHandler(btnCancel_Click);
            this.AcceptButton = this.btnCreate;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new Size(384, 138);
            this.Controls.AddRange(new Control[] { lblPrompt, lblPortal, lblEmail, txtEmail, btnCreate, btnCancel });
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "CreateClientPortal";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "Create SFP Client";
            this.ResumeLayout(false);
        }
    }
}
