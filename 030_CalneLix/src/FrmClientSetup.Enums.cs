using System.Windows.Forms;
using WeifenLuo.WinFormsUI.Docking;

namespace CalneLix
{
	public partial class FrmClientSetup : DockContent
	{
		#region enums

		//This allows all of the controls in the grid to be resized depending on the tab in view and the mode
		private enum ClientSetupPanel : int
		{
			Top = 0,
			ClientList = 1,
			ClientEdit = 2,
			FilesExpirations = 3,
			RequestDomainChange = 4
		}

		/// <summary>
		/// Names match ClientSetupPanel members; keep both enums in step.
		/// </summary>
		private enum ClientSetupPanelSize : int
		{
			Top = 70,
			ClientList = 475,
			ClientEdit = 275,
			FilesExpirations = 320,
			RequestDomainChange = 275
		}

		/// <summary>
		/// Values are client list column positions; inserting or reordering members shifts every
		/// later column.
		/// </summary>
		public enum ClientColumns : int
		{
			PortalName = 0,
			FolderSize = 1,
			Email = 2,
			Accessed = 3,
			UserLoginID = 4,
			FirstName = 5,
			LastName = 6,
			LoginIDName = 7,
			PassWord = 8,
			IsConnectUser = 9,
			SFPSite = 10
		}

		#endregion
	}
}
