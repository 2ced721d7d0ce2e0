using System.Drawing;
using System.Windows.Forms;
using WeifenLuo.WinFormsUI.Docking;

namespace LanraFen
{
    /// <summary>The panel shown when signed in but no client folder is selected in the host's tree.</summary>
    public class SelectClientMessage : DockContent
    {
        public SelectClientMessage()
        {
            Label message = new Label
            {
                Text = "Select a client folder to see the client's Secure File Pro portal.",
                Font = new Font("Microsoft Sans Serif", 12f),
                Dock = DockStyle.Fill,
                TextAlign = ContentAlignment.MiddleCenter
            };
            Controls.Add(message);
            BackColor = SystemColors.ControlLightLight;
            ClientSize = new Size(900, 500);
            Name = "SelectClientMessage";
            Text = "Secure File Pro";
        }
    }
}
