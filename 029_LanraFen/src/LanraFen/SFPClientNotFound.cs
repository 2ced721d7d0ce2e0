/*
 * Offers the ways forward when the selected folder has no portal; each button only forwards to the
 * main form, through its oConnect object or ShowOverlay, and the panel keeps no state of its own.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using WeifenLuo.WinFormsUI.Docking;

namespace LanraFen
{
    /// <summary>
    /// The panel shown when the selected client folder has no portal: link it to an existing
    /// portal, or create one, or open the help overlay.
    /// </summary>
    public class SFPClientNotFound : DockContent
    {
        private Label labelMessage;
        private Button buttonLink, buttonCreate, buttonHelp;

        public SFPClientNotFound()
        {
            InitializeComponent();
        }

        private void buttonLink_Click(object sender, EventArgs e)
        {
            ApplicationState.frmLanraFen.oConnect.ShowSFPSelectClient(false);
        }

        private void buttonCreate_Click(object sender, EventArgs e)
        {
            ApplicationState.frmLanraFen.oConnect.ShowSFPCreateClient();
        }

        private void buttonHelp_Click(object sender, EventArgs e)
        {
            // Passes the ClientNotFound overlay kind with true; what the flag does is decided in
            // ShowOverlay.
            ApplicationState.frmLanraFen.ShowOverlay(FrmLanraFen.HelpOverlay.ClientNotFound, true);
        }

        private void InitializeComponent()
        {
            labelMessage = new Label
            {
                Text = "This client does not have a Secure File Pro portal yet.",
                Font = new Font("Microsoft Sans Serif", 12f),
                AutoSize = true,
                Location = new Point(40, 40)
            };
            buttonLink = new Button { Name = "buttonLink", Text = "Link to an existing portal", Location = new Point(44, 90), Size = new Size(200, 30) };
            buttonLink.Click += buttonLink_Click;
            buttonCreate = new Button { Name = "buttonCreate", Text = "Create a portal", Location = new Point(254, 90), Size = new Size(160, 30) };
            buttonCreate.Click += buttonCreate_Click;
            buttonHelp = new Button { Name = "buttonHelp", Text = "?", Location = new Point(424, 90), Size = new Size(30, 30) };
            buttonHelp.Click += buttonHelp_Click;
            Controls.AddRange(new Control[] { labelMessage, buttonLink, buttonCreate, buttonHelp });
            BackColor = SystemColors.ControlLightLight;
            ClientSize = new Size(900, 500);
            Name = "SFPClientNotFound";
            Text = "Secure File Pro";
        }
    }
}
