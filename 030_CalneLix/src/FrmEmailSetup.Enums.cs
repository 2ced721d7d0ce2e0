/*
 * Declares three enums nested in the email setup form: two share the same seven member names, and
 * the third numbers text items.
 */
using System.Windows.Forms;
using System.IO.Compression;
using System.Runtime.Remoting;
using ApiServices;
using WeifenLuo.WinFormsUI.Docking;
using ApiServices.Models.EmailSetup;
using ApiServices.Models.Common;


namespace CalneLix
{
    public partial class FrmEmailSetup : DockContent
    {
        /// <summary>
        /// Each name here matches one in AccountPanel, but these values are arbitrary numbers
        /// rather than a sequence.
        /// </summary>
        enum AccountPanelSize
        {
            TopPanel = 85,
            SecondPanel = 100,
            ThreePanel = 270,
            TextControl = 380,
            EmailNotofications = 360,
            EmailFooter = 80,       
            RequestDomainChange = 275
        }


        /// <summary>
        /// Values run 0 through 6 in declaration order.
        /// </summary>
        enum AccountPanel
        {
            TopPanel = 0,
            SecondPanel = 1,
            ThreePanel = 2,
            TextControl=3,
            EmailNotofications=4,
            EmailFooter=5,
            RequestDomainChange=6
          
        }

        enum TextItem
        {
            /// <summary>
            /// Only this member has an explicit value, so the rest count up from it:
            /// ClientOrganizerTextConnect is 9, and no member is 0.
            /// </summary>
            NewClientTraditional = 1,
            ExistingClientTraditional,
            ExchangeClient,
            EmailFooter,
            ClientOrganizerTextTraditional,
            NewClientConnect,
            ExistingClientConnect,
            ProfileConnect,
            ClientOrganizerTextConnect
        }

    }
}
