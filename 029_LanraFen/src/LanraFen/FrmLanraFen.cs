/*
 * Hosts the client-portal workspace as one dock content. It builds a StudioDockPanel holding the
 * Files, Connect, Messenger and Signatures tabs, and keeps a client bar, a collapsible
 * notifications grid and a help overlay made of full-size picture panels. Commands from other
 * modules arrive through the static ObroLin.DLLTalk event and are marshalled to the UI thread, and
 * requests go back out the same way through SendMessageToDDM. Each ApiOperations call in the form
 * is preceded by SetBaseApiCall with the account, token user name and preparer held in oConnect
 * and oApiGlobals. A one-shot System.Threading.Timer, re-armed after each poll, drives
 * GetNotifications, which fetches notifications, raises tab flags and, through BuildCombinedTable,
 * folds them into one grid row per user. Much of the shared state lives in ApplicationState, which
 * the form fills with itself, its dock panel and its tabs.
 */
using ApiServices;
using ApiServices.classes;
using ApiServices.Models;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Threading;
using System.Windows.Forms;
using System.Xml;

namespace LanraFen
{
	public partial class FrmLanraFen : WeifenLuo.WinFormsUI.Docking.DockContent
	{
		/// <summary>
		/// The declaration order matters: ShowNextHelpPanel steps to the next member with
		/// currentHelp + 1. That gives two cycles, Profile through Payment and Notifications
		/// through SignaturesTab, with ClientNotFound kept outside both.
		/// </summary>
		public enum HelpOverlay
		{
			Profile,
			Questionnaire,
			Signatures,
			Payment,
			Notifications,
			ChangeClient,
			Features,
			FilesTab,
			ConnectTab,
			MessengerTab,
			SignaturesTab,
			ClientNotFound
		}

		/// <summary>
		/// Both Notify overloads replace this single ToolTip, and its Draw and Popup handlers read
		/// NotifySection.Tag rather than the sender. The measurements used for drawing are
		/// therefore always those of the most recent Notify call.
		/// </summary>
		private ToolTip NotifySection;
		public static bool FireMe;
		public LoggedInUserModel oLoggedInUserModel;
		private WeifenLuo.WinFormsUI.Docking.StudioDockPanel _dockPanel1;

		/// <summary>
		/// P/Invoke declarations for user32 SendMessage, one passing a string lParam and one
		/// passing raw pointers for wParam and lParam.
		/// </summary>
		[DllImport("user32.dll", EntryPoint = "SendMessage", CharSet = CharSet.Auto)]
		public static extern IntPtr SendMessage(int hwnd, int wMsg, int wParam, string lParam);
		[DllImport("user32.dll", EntryPoint = "SendMessage", CharSet = CharSet.Auto)]
		public static extern IntPtr SendMessage(int hwnd, int wMsg, IntPtr wParam, IntPtr lParam);

		public Connect oConnect { get; set; }
		public string sSU70 { get; set; }
		/// <summary>
		/// Notification count seen on the previous poll. GetNotifications compares the new count
		/// with it to decide whether to show the flag image on the notifications header.
		/// </summary>
		private int NotificationsRunningCount { get; set; }
		private Icon notificationIcon { get; set; }
		public string DDMFLDRS { get; set; }
		public string dataPath { get; set; }
		public string SelectedDDM { get; set; }
		public string TaxYear { get; set; }
		public string exeDir { get; set; }
		public FrmFiles frmFiles { get; set; }
		public CalneLix.CalneLix frmCalneLix { get; set; }
		/// <summary>
		/// Controller built by ProcessFilesTab for the current client and also handed to the Files
		/// tab.
		/// </summary>
		public FilesController oFileControllerFrom { get; private set; }
		public Icon CloseImage2 { get; private set; }
		/// <summary>
		/// Set from the string argument of FireNotifications. GetNotifications raises a tab flag
		/// only for notifications whose UserID equals this value.
		/// </summary>
		private int iUserID { get; set; }
		/// <summary>
		/// Re-entry guard for LoadBehind. It is separate from the private bIamLoading field, which
		/// covers only the constructor.
		/// </summary>
		public bool IAmLoading { get; set; }
		private AccountSettings oAccountSettings { get; set; }

		/// <summary>
		/// Swapping the panel moves the ActiveDocumentChanged and DockTopResized subscriptions from
		/// the old panel to the new one. Events from a replaced or disposed panel then no longer
		/// reach this form.
		/// </summary>
		internal WeifenLuo.WinFormsUI.Docking.StudioDockPanel DockPanel1
		{
			get
			{
				return _dockPanel1;
			}
			set
			{
				// Unhooks before the field is overwritten. After that point the old instance can
				// no longer be reached to detach from.
				if (_dockPanel1 != null)
				{
					_dockPanel1.ActiveDocumentChanged -= DockPanel1_ActiveContentChanged;
					_dockPanel1.DockTopResized -= DockPanel1_DockTopResized;
				}
				_dockPanel1 = value;
				if (_dockPanel1 != null)
				{
					_dockPanel1.ActiveDocumentChanged += DockPanel1_ActiveContentChanged;
					_dockPanel1.DockTopResized += DockPanel1_DockTopResized;
				}
			}
		}

		private bool bIsNewStart = false;
		/// <summary>
		/// True only while the constructor runs. dataGridView1_CellValueChanged returns at once
		/// while it is set.
		/// </summary>
		private bool bIamLoading = false;
		public string passedString = "";
		/// <summary>
		/// Stops a second click on the features button from opening another CalneLix form while
		/// CallCalneLix is still running.
		/// </summary>
		private bool bIamClicking = false;
		public IntPtr DotNetHandle = IntPtr.Zero;
		public string AccountNumber = "";
		public string BaseApiUrl = "";
		public bool bPortalLoginStatus = false;
		public GlobalsLite oApiGlobals = new GlobalsLite();
		/// <summary>
		/// Set by CloseAllForms so that closing tabs does not make the Messenger tab reload
		/// messages when the active document changes.
		/// </summary>
		private bool bIamClosing = false;
		/// <summary>
		/// Raised around LoadPanelsManually in LoadBehind. Showing each new tab activates it and
		/// fires DockPanel1_ActiveContentChanged, which must not refresh Messenger halfway through
		/// a rebuild.
		/// </summary>
		private bool bIamChangingClients = false;
		public Demographics oDemographics = new Demographics();
		private List<DependentControls> oDependentControls = new List<DependentControls>();
		private Point _imageLocation = new Point(19, 5);
		private Point _imgHitArea = new Point(19, 2);
		private ImageList Imagelist = new ImageList();
		/// <summary>
		/// Collapsed and expanded heights, in pixels, of the notification strip and its panel. The
		/// click handlers toggle between 32 and 200.
		/// </summary>
		private int iPanelNotificationHeight = 32;
		private int iPanelNotificationMaxHeight = 200;
		/// <summary>
		/// Re-entry guard for dataGridView1_CellClick_, which makes API calls and then reloads the
		/// grid.
		/// </summary>
		private bool bIAmDeletingNotification = false;
		/// <summary>
		/// Delay in milliseconds before each notification poll. The timer is one-shot and re-armed
		/// after every poll, so polls never overlap.
		/// </summary>
		private int IntervalTimer = 8000;
		/// <summary>
		/// Flat copy of the latest notifications, rebuilt on each poll and read by
		/// BuildCombinedTable.
		/// </summary>
		private SortableBindingList<Notification> sortedlist = null;
		/// <summary>
		/// One NotificationCombined row per UserID, built by BuildCombinedTable and shown in the
		/// grid through bindingSource1.
		/// </summary>
		private SortableBindingList<NotificationCombined> sortedcombinedlist = null;
		/// <summary>
		/// Created in FrmLanraFen_Load. BuildCombinedTable reuses it, swaps in the new combined
		/// list and rebinds the grid to it.
		/// </summary>
		private BindingSource bindingSource1 = null;
		/// <summary>
		/// Help page that ShowOverlay() displays and ShowNextHelpPanel advances.
		/// </summary>
		private HelpOverlay currentHelp = HelpOverlay.Profile;

		/// <summary>
		/// The order of steps matters. Connect receives this form and the dock panel is created
		/// before any tab can be loaded. The DLLTalk subscription starts only once oConnect exists,
		/// because DLLTalkAlert calls into it.
		/// </summary>
		public FrmLanraFen(string baseApiUrl, IntPtr MainHandle, LoggedInUserModel loggedInUserModel, string DDMFLDRSIn, string dataPathIn, string SelectedDDMIn = "ar", string TaxYearIn = "")
		{
			// Subscribed before anything else, so the docked tabs are closed whenever the form
			// closes.
			this.FormClosing += this.FrmMain_FormClosing;
			bIamLoading = true;
			InitializeComponent();
			// Registers an application-wide handler for unhandled exceptions. GLobalerrorhandler
			// only casts the exception object and does nothing further with it.
			System.AppDomain.CurrentDomain.UnhandledException += new UnhandledExceptionEventHandler(GLobalerrorhandler);
			DDMFLDRS = DDMFLDRSIn;
			dataPath = dataPathIn;
			SelectedDDM = SelectedDDMIn;
			TaxYear = TaxYearIn;

			try
			{
				DotNetHandle = MainHandle;
                BaseApiUrl = baseApiUrl;
				ApplicationState.BaseApiUrl = baseApiUrl;
				ApplicationState.TAXYEAR = TaxYearIn;
				oLoggedInUserModel = loggedInUserModel;
				// Connect is given this form. Login pages, client selection and portal status are
				// all reached through oConnect later on.
				oConnect = new Connect(this);
				GetNewDockPanel();
				notificationIcon = Properties.Resources.NotificationTabFlag;
				// Subscribes to the static ObroLin.DLLTalk event, which then keeps a reference to
				// this form.
				TurnOnDLLTrigger();
				// Creates the named header check box. GetNotifications, btnGridClear_Click and
				// ClearNotificationCheckBoxes look it up with Controls.Find(...)[0], so it must
				// exist before any of them runs.
				AddCheckboxAllToGrid();
				bIamLoading = false;
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.Message);
            }
		}

		#region Notify
		/// <summary>
		/// Shows a large owner-drawn tooltip centred horizontally near the bottom of the form for
		/// duration milliseconds. The text is measured once here, and the same measurement later
		/// sizes and paints the tip.
		/// </summary>
		public void Notify(string msg, int duration)
		{
			CalneLix.notifyInfo c = new CalneLix.notifyInfo();
			c.ttText = msg;
			c.ttFont = new Font("Microsoft Sans Serif", 22f);
			c.ttTextLoc = 50;
			c.ttSize = TextRenderer.MeasureText(c.ttText, c.ttFont);
			NotifySection = new ToolTip();
			NotifySection.BackColor = SystemColors.ControlDarkDark;
			NotifySection.OwnerDraw = true;
			NotifySection.Draw += new DrawToolTipEventHandler(NotifySection_Draw);
			NotifySection.Popup += new PopupEventHandler(NotifySection_Popup);
			NotifySection.Tag = c;
			CalneLix.notifyInfo d = (CalneLix.notifyInfo)NotifySection.Tag;
			// Centres a tip that is the text width plus 50 px of padding on each side. Example: on
			// a 1212 px wide form with text 300 px wide, x = (1212 - (300 + 100)) / 2 = 406, and y
			// is the form height minus 100.
			NotifySection.Show(c.ttText, this, (this.Width - (c.ttSize.Width + d.ttTextLoc * 2)) / 2, this.Height - 100, duration);
		}

		/// <summary>
		/// Same as the first overload, but the tip is placed on ControlIn and centred against that
		/// control's own Width and Height.
		/// </summary>
		public void Notify(string msg, int duration, object ControlIn)
		{
			CalneLix.notifyInfo c = new CalneLix.notifyInfo();
			c.ttText = msg;
			c.ttFont = new Font("Microsoft Sans Serif", 22f);
			c.ttTextLoc = 50;
			c.ttSize = TextRenderer.MeasureText(c.ttText, c.ttFont);
			NotifySection = new ToolTip();
			NotifySection.BackColor = SystemColors.ControlDarkDark;
			NotifySection.OwnerDraw = true;
			NotifySection.Draw += new DrawToolTipEventHandler(NotifySection_Draw);
			NotifySection.Popup += new PopupEventHandler(NotifySection_Popup);
			NotifySection.Tag = c;
			CalneLix.notifyInfo d = (CalneLix.notifyInfo)NotifySection.Tag;
			// ControlIn is used dynamically, so Width, Height and the Show overload are resolved
			// at run time. An object without them throws only when this line runs.
			dynamic oControl = ControlIn;
			NotifySection.Show(c.ttText, oControl, (oControl.Width - (c.ttSize.Width + d.ttTextLoc * 2)) / 2, oControl.Height - 100, duration);
		}

		/// <summary>
		/// Paints a nearly opaque (alpha 240) dark background over the whole tip, then the text in
		/// the light system colour at x = ttTextLoc, y = 5.
		/// </summary>
		private void NotifySection_Draw(object sender, DrawToolTipEventArgs e)
		{
			CalneLix.notifyInfo c = (CalneLix.notifyInfo)NotifySection.Tag;
			e.Graphics.FillRectangle(new SolidBrush(Color.FromArgb(240, SystemColors.ControlDarkDark)), e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height);
			e.Graphics.DrawString(e.ToolTipText, c.ttFont, new SolidBrush(SystemColors.ControlLightLight), new Point(c.ttTextLoc, 5));
		}

		/// <summary>
		/// Sizes the tip before it appears: measured width plus 2 × ttTextLoc, and measured height
		/// plus 10. The padding drawn in NotifySection_Draw therefore fits inside it.
		/// </summary>
		private void NotifySection_Popup(object sender, PopupEventArgs e)
		{
			CalneLix.notifyInfo c = (CalneLix.notifyInfo)NotifySection.Tag;
			e.ToolTipSize = new Size(c.ttSize.Width + c.ttTextLoc * 2, c.ttSize.Height + 10);
		}
		#endregion

		/// <summary>
		/// Puts a "select all" check box over the header of the first (check) column. Row -1 asks
		/// for the header cell's rectangle, and the box is pinned 3 px from the top and 10 px right
		/// of that cell's left edge.
		/// </summary>
		private void AddCheckboxAllToGrid()
		{
			Rectangle rect = dataGridView1.GetCellDisplayRectangle(0, -1, true);
			rect.Y = 3;
			rect.X = rect.Location.X + 10;
			CheckBox checkboxHeader = new CheckBox();
			checkboxHeader.Name = "checkboxHeader";
			checkboxHeader.Size = new Size(18, 18);
			checkboxHeader.Location = rect.Location;
			checkboxHeader.CheckedChanged += checkboxHeader_CheckedChanged;
			dataGridView1.Controls.Add(checkboxHeader);

            // Every column is read-only, so a click never starts an edit. dataGridView1_CellClick
            // flips the check value in code instead.
            foreach (DataGridViewColumn column in dataGridView1.Columns)
            {
                column.ReadOnly = true;
            }

			dataGridView1.ClearSelection();
		}
		/// <summary>
		/// Looks up a client portal user by portal name. A found user becomes the selected client
		/// in oApiGlobals and is returned. Not found, or any exception, returns null; an exception
		/// also shows a message box first. SelectedSSN is not used by the lookup.
		/// </summary>
		public ApiServices.Models.CheckForUserModel FindSelectedClient(string clientPortalName, string SelectedSSN)
		{
			ApiServices.Models.CheckForUserModel oCheckForUserResource = null;

			try
			{
				ApiServices.Models.CheckForUserModel oCheckForUserData = new ApiServices.Models.CheckForUserModel();
                ApiOperations.SetBaseApiCall(base.Handle, ApplicationState.BaseApiUrl, ApplicationState.frmLanraFen.oConnect.AccountNumber, ApplicationState.frmLanraFen.oApiGlobals.oUserToken.UserName, ApplicationState.frmLanraFen.oConnect.loggedInPreparer);
				oCheckForUserData.ClientPortalName = clientPortalName;

				CheckForUserModel oReturnCheckForUserData = ApiOperations.CheckForUser(oCheckForUserData);

				// A UserID of -1 or lower is treated as no such user, and the method then returns
				// null.
				if (oReturnCheckForUserData != null && oReturnCheckForUserData.UserID > -1)
				{
					if (oReturnCheckForUserData.UserID > -1)
					{
						oApiGlobals.SelectedClientPortalName = oReturnCheckForUserData.ClientPortalName;
						oApiGlobals.SelectedUserID = oReturnCheckForUserData.UserID;
					}
					else
					{
						oApiGlobals.SelectedClientPortalName = oReturnCheckForUserData.ClientPortalName;
						oApiGlobals.SelectedUserID = oReturnCheckForUserData.UserID;
					}
					oCheckForUserResource = oReturnCheckForUserData;
				}
				return oCheckForUserResource;
			}
			catch (Exception ex)
			{
				if (ex.InnerException != null)
				{
					MessageBox.Show("Something happened:" + ex.Message + " " + ex.InnerException.Message);
				}
				else
				{
					MessageBox.Show("Something happened:" + ex.Message);
				}
				return null;
			}
		}
		/// <summary>
		/// Copies the header box's state into the check cell of every row, so checking it selects
		/// all rows and unchecking it clears them.
		/// </summary>
		void checkboxHeader_CheckedChanged(object sender, EventArgs e)
		{
			CheckBox ch = (CheckBox)dataGridView1.Controls.Find("checkboxHeader", true)[0];
			int RowCount = 0;
			for (int i = 0; i < dataGridView1.RowCount; i++)
			{
				dataGridView1.Rows[i].Cells[0].Value = (object)ch.Checked;
			}
		}
		/// <summary>
		/// Unchecks every row but leaves the header check box as it is. ClearNotificationCheckBoxes
		/// also resets the header.
		/// </summary>
		private void TurnOffCheckBoxes()
		{
			for (int i = 0; i < dataGridView1.RowCount; i++)
			{
				dataGridView1.Rows[i].Cells[0].Value = (object)false;
			}
		}
		#region Calls
		/// <summary>
		/// Adds this form's handler to the static ObroLin.DLLTalk.RaiseEvent. Each call adds one
		/// more subscription.
		/// </summary>
		public void TurnOnDLLTrigger()
		{
			ObroLin.DLLTalk.RaiseEvent += DLLTalkAlert;
		}

		/// <summary>
		/// Dispatches messages from other modules. MyStatement names the sender, MyStatement2 the
		/// command and MyStatement3 the payload, and all matching is by substring. Work that
		/// touches controls is marshalled with Invoke whenever the grid reports that the call came
		/// from another thread.
		/// </summary>
		public void DLLTalkAlert(object sender, ObroLin.MyCustomEvent e)
		{
			var callingAssembly = e.MyStatement;
			var command = e.MyStatement2;
			var message = e.MyStatement3;

			// A "showlogin" command from the web client or the API services library opens the
			// portal login page with the given message, then tells the top menu to close its
			// settings.
			if (callingAssembly.Contains("webclient"))
			{
				if (command.Contains("showlogin"))
				{
					if (dataGridView1.InvokeRequired)
					{
						Invoke((MethodInvoker)delegate { oConnect.ShowSFPLoginPage(true, message); });
						Invoke((MethodInvoker)delegate { ObroLin.DLLTalk.Trigger("topmenu", "close settings", ""); });
					}
					else
					{
						oConnect.ShowSFPLoginPage(true, message);
						ObroLin.DLLTalk.Trigger("topmenu", "close settings", "");
					}
				}
			}
			else if (callingAssembly.Contains("apiservices"))
			{
				if (command.Contains("showlogin"))
				{
					if (dataGridView1.InvokeRequired)
					{
						Invoke((MethodInvoker)delegate { oConnect.ShowSFPLoginPage(true, message); });
                        Invoke((MethodInvoker)delegate { ObroLin.DLLTalk.Trigger("topmenu", "close settings", ""); });
                    }
					else
					{
						oConnect.ShowSFPLoginPage(true, message);
                        ObroLin.DLLTalk.Trigger("topmenu", "close settings", "");
                    }
				}
			}
			else if (callingAssembly.Contains("calnelix"))
			{
				// For CalneLix, a payload naming the organizer-email option reloads the account
				// settings, which changes whether the Send Organizer Email menu item is visible.
				if (message.Contains("cbShowOptionToEmailOrganizerToClient"))
				{
					if (dataGridView1.InvokeRequired)
					{
						Invoke((MethodInvoker)delegate {  LoadAccountSettings(); });
                    }
					else
					{
						LoadAccountSettings();
                    }
				}
                else
                {
                    // An "editclient" command refreshes the Connect view for the current client.
                    // Any other CalneLix command whose payload equals the current client portal
                    // name shows the client-not-found page.
                    if (command.Contains("editclient"))
                    {
                        oConnect.ConnectSetRefresh(oConnect.CurrentClientPortalName, this, oConnect.AccountNumber);
                    }
                    else
                    {
                        if (message == oConnect.CurrentClientPortalName)
						{
                            ApplicationState.frmLanraFen.oConnect.ShowSFPClientNotFound();
						}
                    }
                }
			}
			else if (callingAssembly.Contains("drakedm"))
			{
				// Stores the payload of a "su70" command from the DDM side in sSU70. No other
				// processing is done here.
				if (command.Contains("su70"))
				{
					if (dataGridView1.InvokeRequired)
					{
						Invoke((MethodInvoker)delegate { sSU70 = message; });
                    }
					else
					{
						sSU70 = message;
                    }
				}
			}
            else if (callingAssembly.Contains("SFPSendNewFilesEmail"))
            {
                // Confirms a sent new-files email with a two-second on-form notice.
                if (command.Contains("showclient"))
                {
                    if (dataGridView1.InvokeRequired)
                    {
						Invoke((MethodInvoker)delegate { Notify("New Files Email Sent", 2000); });
                    }
                    else
                    {
						Notify("New Files Email Sent", 2000, this);
                    }
                }
            }
        }

		/// <summary>
		/// Saves the session's token for this account and preparer, so the API calls that follow
		/// (and the next start) use it.
		/// </summary>
		public void UpdateSFPApiToken()
		{
			UserAPIToken.SaveAPITokenFile(oConnect.AccountNumber, oApiGlobals.LoggedInUserUserName, oApiGlobals.oUserToken.token, oConnect.loggedInPreparer);
			ApiOperations.SetBaseApiCall(Handle, BaseApiUrl, oConnect.AccountNumber, oApiGlobals.oUserToken.UserName, oConnect.loggedInPreparer);
		}

		/// <summary>
		/// Does nothing when oConnect is null, for example when the constructor failed before
		/// Connect was created.
		/// </summary>
		public void SetLoggedInPreparer(string loggedInPreparer)
		{
			if (oConnect != null)
			{
				oConnect.loggedInPreparer = loggedInPreparer;
			}
		}
		/// <summary>
		/// Sets the portal name that BackFromSFPLogin and DLLTalkAlert treat as the current client.
		/// Ignored when oConnect is null.
		/// </summary>
		public void SetCurrentClientPortalName(string clientportalname)
		{
			if (oConnect != null)
			{
                oConnect.CurrentClientPortalName = clientportalname;
			}
		}
		#endregion

		#region Dockpanel
		/// <summary>
		/// Replaces the dock panel with a new, filled one. The old panel is disposed only after the
		/// new one is in place and published to ApplicationState, so tabs that read
		/// ApplicationState.DockPanel1 never get a disposed instance.
		/// </summary>
		public void GetNewDockPanel()
		{
			Size floatSize = new Size(900, 750);
			this.SuspendLayout();
			WeifenLuo.WinFormsUI.Docking.StudioDockPanel oldDockPanel = DockPanel1;
			// Assigning through the property moves the ActiveDocumentChanged and DockTopResized
			// subscriptions to the new panel.
			DockPanel1 = new WeifenLuo.WinFormsUI.Docking.StudioDockPanel();
			DockPanel1.Parent = this;
			DockPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
			// Brings the panel in front of the other children, so it fills the area left between
			// the docked top strips.
			DockPanel1.BringToFront();

			DockPanel1.AllowEndUserDocking = false;
			DockPanel1.DefaultFloatWindowSize = floatSize;
			DockPanel1.DocumentStyle = WeifenLuo.WinFormsUI.Docking.DocumentStyle.DockingWindow;
			DockPanel1.AllowEndUserNestedDocking = false;
			DockPanel1.ShowDocumentIcon = true;
			this.ResumeLayout();
			ApplicationState.DockPanel1 = DockPanel1;
			if (oldDockPanel != null)
			{
				oldDockPanel.Dispose();
			}
		}
		/// <summary>
		/// Always starts from an empty dock panel. With bAll the four tabs are recreated and
		/// ApplicationState.frmLanraFen is reset to this form; without it the panel is left empty
		/// with the document style reapplied.
		/// </summary>
		public void ResetDockPanel(bool bAll)
		{
			GetNewDockPanel();
			if (bAll)
			{
				LoadPanelsManually(true);
				ApplicationState.frmLanraFen = this;
			}
			else
			{
				DockPanel1.DocumentStyle = WeifenLuo.WinFormsUI.Docking.DocumentStyle.DockingWindow;
			}
		}
        #endregion
        #region Panel Loading
        /// <summary>
        /// Visible takes bSet directly: true shows the client bar and notification strip, and false
        /// hides them.
        /// </summary>
        public void TurnOffLoginPanel(bool bSet)
        {
			panelLogout.Visible = bSet;
			splitContainerNotification.Visible = bSet;
        }
		public void TurnOffChangeButton(bool bSet)
		{
			buttonChangeClient.Visible = bSet;
		}
        /// <summary>
        /// Restores a saved dock layout. With bFromSelected, sViewName is already a full path;
        /// otherwise it is a file name beside the executable. When the file is missing, the default
        /// layout file (ApplicationState.UserViewPrior) is written if needed and loaded instead.
        /// Any failure is shown in a message box.
        /// </summary>
        public void LoadPanels(string sViewName, bool bFromSelected)
        {
            string sViewFilePath = "";

            try
            {
                if (bFromSelected == true)
                {
                    sViewFilePath = sViewName;
                }
                else
                {
                    sViewFilePath = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), sViewName);
                }
                // if settings doesn't exist, create from the original.
                if (!File.Exists(sViewFilePath))
                {
                    // Writes the default layout only if that file does not exist yet, then the
                    // path switches to it.
                    LoadPanelsFromLoadXML();
                    sViewFilePath = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), ApplicationState.UserViewPrior);
                }
                // load settings.
                if (File.Exists(sViewFilePath))
                {
                    // Kept hidden while the layout loads, so partial states are not painted.
                    DockPanel1.Visible = false;
                    try
                    {
                        // May rewrite the default layout file first, when the file being loaded
                        // contains both markers SearchPriorConfigAndFix looks for.
                        SearchPriorConfigAndFix(sViewFilePath);
                        DockPanel1.LoadFromXml(sViewFilePath, mdck_BuildDockContent);
                    }
                    catch (Exception)
                    {
                        // Recovery path: rewrite the default layout, build a new dock panel, and
                        // load the same path a second time. An exception here is caught only by
                        // the outer handler.
                        LoadPanelsFromLoadXML(true);
                        GetNewDockPanel();
                        Size floatSize = new Size(900, 750);
                        DockPanel1.DefaultFloatWindowSize = floatSize;
                        ApplicationState.DockPanel1 = DockPanel1;
                        DockPanel1.LoadFromXml(sViewFilePath, mdck_BuildDockContent);
                    }
                    DockPanel1.Visible = true;
                }

                // Processes pending window messages so the restored panes exist before their
                // drag-and-drop flags are set.
                Application.DoEvents();

                // Turns off drag-and-drop docking on both the document pane and the panel pane of
                // every loaded content.
                foreach (WeifenLuo.WinFormsUI.Docking.DockContent dckpnl in DockPanel1.Contents)
                {
                    dckpnl.Pane.AllowDockDragAndDrop = false;
                    dckpnl.PanelPane.AllowDockDragAndDrop = false;
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.ToString());
            }
        }
        /// <summary>
        /// Callback that LoadFromXml uses to turn a persisted name into a content instance. It
        /// returns null for every name, including the three listed, so no content is created from
        /// the layout file.
        /// </summary>
        private WeifenLuo.WinFormsUI.Docking.DockContent mdck_BuildDockContent(string persistString)
        {
            switch (persistString)
            {
                case "CyveVan.FrmTopMenu":
                case "CyveVan.FrmListView":
                case "CyveVan.FrmTreeView":
                    break;
            }
            return null;
        }
        /// <summary>
        /// Reads the layout file line by line and stops once it has seen both a floating window and
        /// a four-pane group. When both occur, the default layout file is overwritten from
        /// ApplicationState.LoadXML.
        /// </summary>
        private void SearchPriorConfigAndFix(string configFile)
        {
            string findText = "IsFloat=\"True\"";
            string findText2 = "Panes Count=\"4\"";
            bool bFoundFile1 = false;
            bool bFoundFile2 = false;

            string[] arrText = File.ReadAllLines(configFile);
            foreach (string s in arrText)
            {
                if (s.Contains(findText))
                {
                    bFoundFile1 = true;

                }
                if (s.Contains(findText2))
                {
                    bFoundFile2 = true;
                }
                if (bFoundFile1 && bFoundFile2)
                {
                    break;
                }
            }

            // Both markers must appear, on the same line or on different lines; either one alone
            // leaves the files unchanged.
            if (bFoundFile1 && bFoundFile2)
            {
                LoadPanelsFromLoadXML(true);
            }
        }
        /// <summary>
        /// Creates the default layout file beside the executable from ApplicationState.LoadXML only
        /// when it is missing. Parse or save errors are written to the console and otherwise
        /// ignored.
        /// </summary>
        public void LoadPanelsFromLoadXML()
        {
            string sViewFilePath;

            sViewFilePath = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), ApplicationState.UserViewPrior);

            if (!File.Exists(sViewFilePath))
            {
                try
                {
                    string strXMLData = ApplicationState.LoadXML();

                    XmlDocument doc = new XmlDocument();
                    doc.LoadXml(strXMLData);
                    doc.Save(sViewFilePath);
                }
                catch (Exception e)
                {
                    Console.WriteLine("Error {0}", e.Message);
                }
            }
        }
        /// <summary>
        /// Same as the overload above, but always overwrites the default layout file, whatever the
        /// argument.
        /// </summary>
        public void LoadPanelsFromLoadXML(bool bNoLoad)
        {
            string sViewFilePath;

            sViewFilePath = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), ApplicationState.UserViewPrior);

            try
            {
                string strXMLData = ApplicationState.LoadXML();

                XmlDocument doc = new XmlDocument();
                doc.LoadXml(strXMLData);
                doc.Save(sViewFilePath);
            }
            catch (Exception e)
            {
                Console.WriteLine("Error {0}", e.Message);
            }
        }
        #endregion
        /// <summary>
        /// Refreshes the tab the user switched to, but only while logged in to the portal. The
        /// login button text serves as one test of the login state and oConnect.bPortalLoginStatus
        /// as the other. Messenger is cleared on any switch, Connect reloads its data, and
        /// Signatures reloads the signable forms for oConnect.ClientPortalName.
        /// </summary>
        private void DockPanel1_ActiveContentChanged(object sender, EventArgs e)
        {
            if (DockPanel1.ActiveDocument != null)
            {
                // The button reads "Login" only after a logout, so a switch made while logged out
                // does nothing.
                if (btnLogin.Text.Contains("Login"))
                {
                    return;
                }
                if (!oConnect.bPortalLoginStatus)
                {
                    return;
                }

                if (ApplicationState.frmMessenger != null)
                {
                    ApplicationState.frmMessenger.ClearMessages();
                }

                // Dispatches on the tab caption set in LoadPanelsManually, so renaming a tab there
                // changes which branch runs.
                switch (DockPanel1.ActiveDocument.DockHandler.TabText)
                {
                    case "Connect":
                        if (ApplicationState.frmConnect != null) ApplicationState.frmConnect.FrmConnectSetData();
                        break;
                    case "Messenger":
                        if (ApplicationState.frmMessenger != null)
                        {
                            if (!bIamClosing && !bIamChangingClients)
                            {
                                ApplicationState.frmMessenger.ClearMessages();
                                ApplicationState.frmMessenger.ClearMessageUserMessageNotifications();
                                ApplicationState.frmMessenger.GetMessages();
                            }
                        }
                        break;
                    case "Signatures":
                        if (ApplicationState.frmSignatures != null) ProcessSignaturesTab(oConnect.ClientPortalName);
                        break;
                }
            }
        }

        private void DockPanel1_DockTopResized(object sender, EventArgs e)
        {
        }
        /// <summary>
        /// Receives any unhandled exception in the application domain; it only casts the exception
        /// object.
        /// </summary>
        private void GLobalerrorhandler(object sender, UnhandledExceptionEventArgs args)
        {
            Exception ab = (Exception)args.ExceptionObject;
        }
        private void FrmMain_FormClosing(object sender, FormClosingEventArgs e)
        {
            CloseAllForms();
        }
        /// <summary>
        /// Closes every docked tab. bIamClosing stays set so the Messenger branch of
        /// DockPanel1_ActiveContentChanged stays quiet from then on.
        /// </summary>
        public void CloseAllForms()
        {
            try
            {
                bIamClosing = true;
                // Always closes the first content. The loop ends only when each Close removes that
                // content from DockPanel1.Contents.
                while (DockPanel1.Contents.Count > 0)
                {
                    WeifenLuo.WinFormsUI.Docking.DockContent content = (WeifenLuo.WinFormsUI.Docking.DockContent)DockPanel1.Contents[0];
                    content.Close();
                }
            }
            catch (Exception ex) { MessageBox.Show(ex.ToString()); }
        }


        #region Panel Loading
        /// <summary>
        /// This is called when LanraFen loads OR if changing a taxpayer
        /// </summary>
        public void LoadPanelsManually(bool bNew)
        {
            try
            {
                #region Intitial Loading Of Tabs
                #region FrmFiles
                // The four tabs are created in the order Files, Connect, Messenger, Signatures,
                // which is also their tab order. Each is stored in ApplicationState so other code
                // can reach it.
                FrmFiles myFrmFiles = new FrmFiles();
                myFrmFiles.Icon = notificationIcon;
                myFrmFiles.CloseButtonVisible = false;
                myFrmFiles.ShowTabIcon = false;
                myFrmFiles.HideCaptionPin = false;
                myFrmFiles.Text = "Files";
                myFrmFiles.Show(DockPanel1, WeifenLuo.WinFormsUI.Docking.DockState.Document);
                // Pane exists only after Show has placed the content in the dock panel, so this
                // and the later settings must come after Show.
                myFrmFiles.Pane.AllowDockDragAndDrop = false;
                myFrmFiles.AutoHidePortion = 0.25;
                myFrmFiles.IsHidden = false;
                myFrmFiles.IsFloat = false;
                // Files is kept both in ApplicationState and in this form's frmFiles property. The
                // other tabs are kept only in ApplicationState.
                ApplicationState.frmFiles = myFrmFiles;
                frmFiles = myFrmFiles;
                #endregion
                #region FrmConnect
                FrmConnect myFrmConnect = new FrmConnect();
                myFrmConnect.Icon = notificationIcon;
                myFrmConnect.ShowTabIcon = false;
                myFrmConnect.CloseButtonVisible = false;
                myFrmConnect.HideCaptionPin = true;
                myFrmConnect.Text = "Connect";
                myFrmConnect.Show(DockPanel1, WeifenLuo.WinFormsUI.Docking.DockState.Document);
                myFrmConnect.Pane.AllowDockDragAndDrop = false;
                myFrmConnect.AutoHidePortion = 0.25;
                myFrmConnect.IsHidden = false;
                myFrmConnect.IsFloat = false;
                ApplicationState.frmConnect = myFrmConnect;
                #endregion
                #region FrmMessenger
                FrmMessenger myFrmMessenger = new FrmMessenger();
                myFrmMessenger.Icon = notificationIcon;
                myFrmMessenger.ShowTabIcon = false;
                myFrmMessenger.CloseButtonVisible = false;
                myFrmMessenger.HideCaptionPin = true;
                myFrmMessenger.Text = "Messenger";
                myFrmMessenger.Show(DockPanel1, WeifenLuo.WinFormsUI.Docking.DockState.Document);
                myFrmMessenger.Pane.AllowDockDragAndDrop = false;
                myFrmMessenger.AutoHidePortion = 0.25;
                myFrmMessenger.IsHidden = false;
                myFrmMessenger.IsFloat = false;
                ApplicationState.frmMessenger = myFrmMessenger;
                #endregion
                #region FrmSignatures
                FrmSignatures myFrmSignatures = new FrmSignatures();
                myFrmSignatures.Icon = notificationIcon;
                myFrmSignatures.ShowTabIcon = false;
                myFrmSignatures.CloseButtonVisible = false;
                myFrmSignatures.HideCaptionPin = true;
                myFrmSignatures.Text = "Signatures";
                myFrmSignatures.Show(DockPanel1, WeifenLuo.WinFormsUI.Docking.DockState.Document);
                myFrmSignatures.Pane.AllowDockDragAndDrop = false;
                myFrmSignatures.AutoHidePortion = 0.25;
                myFrmSignatures.IsHidden = false;
                myFrmSignatures.IsFloat = false;
                ApplicationState.frmSignatures = myFrmSignatures;
                #endregion
                #endregion

            }
            catch (Exception ex)
            {
                MessageBox.Show("In LoadPanelsManually" + ex.Message);
                if (ex.StackTrace != null)
                {
                    MessageBox.Show("In LoadPanelsManuallyStack Trace: " + Environment.NewLine + ex.StackTrace);
                }
            }
        }
        /// <summary>
        /// This is called when client tab is not found and we want to notify at Files tab
        /// </summary>
        public void LoadPanelsClientNotFound(WeifenLuo.WinFormsUI.Docking.DockContent fFrmNotFound)
        {
            // Shows the given content as a document tab captioned "Files", with the same icon and
            // docking settings as the normal Files tab. It is not stored in ApplicationState.
            fFrmNotFound.Icon = notificationIcon;
            fFrmNotFound.CloseButtonVisible = false;
            fFrmNotFound.ShowTabIcon = false;
            fFrmNotFound.HideCaptionPin = false;
            fFrmNotFound.Text = "Files";
            fFrmNotFound.Show(DockPanel1, WeifenLuo.WinFormsUI.Docking.DockState.Document);
            fFrmNotFound.Pane.AllowDockDragAndDrop = false;
            fFrmNotFound.AutoHidePortion = 0.25;
            fFrmNotFound.IsHidden = false;
            fFrmNotFound.IsFloat = false;
        }
        #endregion

        public void SetConversingFormProperties()
        {
        }

        #region Event Handlers For Form
        /// <summary>
        /// bindingSource1 starts bound to an empty list of the notification rows, so the grid's
        /// columns find their properties (Mono resolves them only here). BuildCombinedTable later
        /// fills it and rebinds the grid.
        /// </summary>
        private void FrmLanraFen_Load(object sender, EventArgs e)
        {
            NotificationsRunningCount = 0;
			NotificationsLabelImage.Image = Properties.Resources.arrowdown;
			NotificationsLabelImage.ImageAlign = System.Drawing.ContentAlignment.MiddleRight;
			// Turns on double buffering for the grid to reduce flicker when it is refreshed from
			// the timer.
			ExtensionMethods.DoubleBuffered(dataGridView1, true);
			bindingSource1 = new BindingSource { DataSource = sortedcombinedlist ?? new SortableBindingList<NotificationCombined>() };
			dataGridView1.DataSource = bindingSource1;
		}

        /// <summary>
        /// Rebuilds the workspace, for example after a client change. It makes a new dock panel,
        /// recreates the four tabs while painting is suspended, brings Files to the front, and
        /// starts or stops notification polling according to the portal login state. A call made
        /// while one is already running returns at once.
        /// </summary>
        public void LoadBehind()
        {
            try
            {
                // IAmLoading is cleared at the end and in the catch block, so one failed rebuild
                // does not block later ones.
                if (IAmLoading == true)
                {
                    return;
                }
                IAmLoading = true;
				ResetDockPanel(false);

                splitContainerNotification.Height = iPanelNotificationHeight;
                PanelNotifications.Height = iPanelNotificationHeight;
				// Painting of the notification strip and the dock panel is suspended here and
				// resumed near the end, so the tab rebuild is not drawn step by step.
				DrawingControl.SuspendDrawing(splitContainerNotification);

				DrawingControl.SuspendDrawing(DockPanel1);
				Size floatSize = new Size(900, 750);
				DockPanel1.DefaultFloatWindowSize = floatSize;
				DockPanel1.ShowDocumentIcon = true;
				ApplicationState.DockPanel1 = DockPanel1;
				// Raised only around LoadPanelsManually, because adding the tabs changes the
				// active document and would otherwise trigger a Messenger reload.
				bIamChangingClients = true;
				LoadPanelsManually(true);
				bIamChangingClients = false;

                // Signatures is hidden while Files is brought forward, then shown again, so Files
                // ends up as the active tab.
                ApplicationState.frmSignatures.Visible = false;
                ShowTabScreen("LanraFen.FrmFiles");
                ApplicationState.frmSignatures.Visible = true;
                ApplicationState.frmLanraFen = this;

				TurnOffChangeButton(true);
				NotificationsLabelImage.Image = Properties.Resources.arrowdown;
				NotificationsLabelImage.ImageAlign = System.Drawing.ContentAlignment.MiddleRight;

				// Logged in starts a new poll cycle. Logged out cancels a pending poll by setting
				// both due time and period to -1.
				if (oConnect.bPortalLoginStatus)
				{
					StartNotificationTimer();
				}
				else
				{
					if (notificationTimer != null)
					{
						if (notificationTimer != null)
						{
							notificationTimer.Change(-1, -1);
						}
					}
				}

				DrawingControl.ResumeDrawing(splitContainerNotification);
				DrawingControl.ResumeDrawing(DockPanel1);
				IAmLoading = false;
			}
            catch (Exception exc)
            {
				MessageBox.Show(exc.Message);
				MessageBox.Show("Stack Trace: " + Environment.NewLine + exc.StackTrace);
				bIamChangingClients = false;
				IAmLoading = false;
			}
		}

		/// <summary>
		/// Shows the large notification image as the header label's second image, or removes it
		/// when onOff is false.
		/// </summary>
		private void TurnOnNotification(bool onOff)
		{

			if (onOff)
			{
				NotificationsLabelImage.Image2 = Properties.Resources.Notification_Icon_Large;
				NotificationsLabelImage.ImageAlign2 = System.Drawing.ContentAlignment.MiddleLeft;
			}
			else
			{
				NotificationsLabelImage.Image2 = null;
			}
		}

		private void FrmLanraFen_Shown(object sender, EventArgs e)
        {
        }

        #endregion

        #region Tab Processing

        #region Files Tab
        /// <summary>
        /// Loads the client's folders and files into the Files tab. SetClientName runs first (it
        /// also checks the client through the API), then a FilesController bound to the Files grid
        /// and breadcrumb label fetches the folder, is handed to the tab, and the tab is shown. An
        /// empty targetFolder is passed to GetClientFoldersFiles unchanged.
        /// </summary>
        public void ProcessFilesTab(string clientPortalName, string targetFolder = "")
		{
            string DomainName = oApiGlobals.LoggedInUserDomainName;
            SetClientName(clientPortalName);
			CyveVan.multigrid myDataGridViewLocal = ApplicationState.frmFiles.DataGridView1;
			LinkLabel BreadCrumbsLocal = ApplicationState.frmFiles.BreadCrumbs;
            // The grid and breadcrumb label are passed by ref from locals, so the controller works
            // on the Files tab's own controls.
            oFileControllerFrom = new FilesController(ref BreadCrumbsLocal, ref myDataGridViewLocal, BaseApiUrl, DomainName);

            oFileControllerFrom.GetClientFoldersFiles(clientPortalName, targetFolder);

            ApplicationState.frmFiles.oFileControllerFrom = oFileControllerFrom;
			ShowTabScreen("LanraFen.FrmFiles");
		}
		#endregion

		#region Messenger Tab
		public void ProcessMessengerTab(string clientPortalName)
		{
		}
		#endregion

		#region Connect Tab
		public void ProcessConnectTab(string clientPortalName)
		{
		}
		#endregion

		#region Signatures Tab
		/// <summary>
		/// Delegates to the Signatures tab, which loads the signable forms of the given client.
		/// </summary>
		public void ProcessSignaturesTab(string clientPortalName)
		{
			ApplicationState.frmSignatures.LoadSignableForms(clientPortalName);
		}
		#endregion
		#region Misc
		/// <summary>
		/// Reloads the account settings when a logged-in domain name is known and applies them to
		/// the client action menu. Nothing changes when oApiGlobals is null, the domain is empty,
		/// or the API returns null.
		/// </summary>
		private void LoadAccountSettings()
		{
			try
			{
                if (oApiGlobals != null)
                {
                    string DomainName = oApiGlobals.LoggedInUserDomainName;
                    if (!String.IsNullOrEmpty(DomainName))
                    {
						oAccountSettings = LoadAccountSettings(DomainName, this);
                        if (oAccountSettings != null)
                        {
							// The Send Organizer Email menu item is visible only when the account
							// setting chkShowOrganizer is true.
							sendOrganizerEmailToolStripMenuItem.Visible = oAccountSettings.chkShowOrganizer;
						}
                    }
                }
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.Message);
				if (ex.StackTrace != null)
				{
					MessageBox.Show("Stack Trace: " + Environment.NewLine + ex.StackTrace);
				}
			}
		}

		/// <summary>
		/// Matches the full type name, such as "LanraFen.FrmFiles". It searches from the last
		/// content, so the newest tab of that type wins; no match does nothing.
		/// </summary>
		public void ShowTabScreen(string TabScreenName)
		{
			try
			{
				for (int i = ApplicationState.DockPanel1.Contents.Count - 1; i >= 0; i += -1)
				{
					WeifenLuo.WinFormsUI.Docking.DockContent dc = (WeifenLuo.WinFormsUI.Docking.DockContent)ApplicationState.DockPanel1.Contents[i];
					if (dc.GetType().ToString() == TabScreenName)
					{
						dc.DockHandler.Pane.ActiveContent = dc;
						dc.Show();
						break;
					}
				}
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.Message);
				MessageBox.Show("Stack Trace: " + Environment.NewLine + ex.StackTrace);
			}
		}
		#endregion

		#endregion

		#region Buttons Events
		/// <summary>
		/// The button text is the only state this handler reads. "Logout" logs out: the preparer
		/// and stored API user are removed, the login page is shown and the client-not-found form
		/// is dropped. Any other text marks the portal as logged in and hides the login page.
		/// </summary>
		private void btnLogin_Click(object sender, EventArgs e)
		{
			if (btnLogin.Text.Contains("Logout"))
			{
				btnLogin.Text = "&Login";
				oConnect.bPortalLoginStatus = false;
				ApiOperations.RemoveDDMPreparer(this.oConnect.loggedInPreparer);
				UserAPIToken.RemoveAPIUser(this.oConnect.loggedInPreparer);
				oConnect.ShowSFPLoginPage(true, "");
				oConnect.SFPClientNotFound = null;
			}
			else
			{
				btnLogin.Text = "&Logout";
				oConnect.bPortalLoginStatus = true;
				oConnect.ShowSFPLoginPage(false, "");
			}
		}
		/// <summary>
		/// Sends a DLLTalk message as "frmlanrafen". An empty message requests "refreshlist", and a
		/// non-empty one requests "showtaxpayer" with the message as payload. iMessage is not sent.
		/// </summary>
		public void SendMessageToDDM(int iMessage, string sMessage = "")
		{
			if (sMessage == "")
			{
				ObroLin.DLLTalk.Trigger("frmlanrafen", "refreshlist", sMessage);
			}
			else
			{
				ObroLin.DLLTalk.Trigger("frmlanrafen", "showtaxpayer", sMessage);
			}
		}

		#region Encrypt & Decrypt
		// NETTOPB.DLL is the tax program's native library; Mono cannot pass its AnsiBStr strings, so the
		// call goes to the managed stand-in (stubs/NETTOPB).
		public static int HASPYDATANOCYDATA(ref string SSNString, ref int returnval) => NETTOPB.TaxProgram.HASPYDATANOCYDATA(ref SSNString, ref returnval);

		/// <summary>
		/// Turns a numeric SSN string into a reversed, zero-padded hex string. Example: "123456789"
		/// + 235 = 123457024, which is hex 75BCE00, padded to "075BCE00" and reversed to
		/// "00ECB570". A value with dashes or other non-digits makes Convert.ToInt64 throw.
		/// </summary>
		public static string encryptSSN(string ssn)
		{
			long retBase10;

			retBase10 = Convert.ToInt64(ssn) + 235;
			string retBase16;

			retBase16 = retBase10.ToString("X");
			retBase16 = retBase16.PadLeft(8, '0');

			char[] strArr1 = retBase16.ToCharArray();
			Array.Reverse(strArr1);

			string rev = new string(strArr1);
			return rev;
		}
        #endregion

        /// <summary>
        /// Toggles the notification strip between collapsed and expanded heights and swaps the
        /// arrow image. Collapsing also unchecks every row. The extra pixel treats a panel of 32 or
        /// 33 px as collapsed; example: 32 expands to 200, and 200 collapses to 32.
        /// </summary>
        private void NotificationsLabel_Click_1(object sender, EventArgs e)
        {
            Label MyLabel = (Label)sender;
            Panel _MyPanel = (Panel)MyLabel.Parent;

            if (_MyPanel.Height > iPanelNotificationHeight + 1)
            {
                splitContainerNotification.Height = iPanelNotificationHeight;
                _MyPanel.Height = iPanelNotificationHeight;

				MyLabel.Image = Properties.Resources.arrowdown;
				MyLabel.ImageAlign = System.Drawing.ContentAlignment.MiddleRight;
				TurnOffCheckBoxes();
            }
            else
            {
                splitContainerNotification.Height = iPanelNotificationMaxHeight;
                _MyPanel.Height = iPanelNotificationMaxHeight;

				MyLabel.Image = Properties.Resources.arrowup;
				MyLabel.ImageAlign = System.Drawing.ContentAlignment.MiddleRight;
            }
        }

        /// <summary>
        /// Polls the portal for notifications and updates the grid, the header buttons and the tab
        /// flags. It runs on a thread-pool thread from the timer and on the UI thread from the
        /// handlers, so every control access is either direct or through Invoke, depending on
        /// InvokeRequired. All exceptions end in a message box.
        /// </summary>
        private void GetNotifications()
        {
            try
            {
				if (this.IsDisposed) return;
				// If the user has any row checked, the poll is skipped entirely, so a rebuilt grid
				// cannot wipe the selection being made.
				bool bIamChecking = false;
				//for getting new notifications I don't want to un-check boxes that the user is currently checking
				for (int i = 0; i < dataGridView1.RowCount; i++)
				{
					if (dataGridView1.Rows[i].Cells[0].Value != null)
					{
						if ((bool)dataGridView1.Rows[i].Cells[0].Value == true)
						{
							bIamChecking = true;
							break;
						}
					}
				}
				if (bIamChecking)
				{
					return;
				}

				// Polls only while logged in to the portal. Otherwise the clear buttons are
				// disabled and every tab flag is lowered.
				if (oConnect.bPortalLoginStatus && oApiGlobals.LoggedInUserFirmID >= -1)
                {
					// Stops the poll once any tab form has been disposed, for example while the
					// form is closing.
					if (ApplicationState.frmFiles.IsDisposed || ApplicationState.frmMessenger.IsDisposed || ApplicationState.frmSignatures.IsDisposed)
					{
						return;
					}

					bool SeeFilesNotification = false;
					bool SeeMessengerNotification = false;
					bool SeeConnectNotification = false;
					bool SeeSignaturesNotification = false;
					bool SeeFormsNotification = false;
					bool SeeCertificationsNotification = false;
					bool SeeQuestionnaireNotification = false;
					bool SeeAgreementsNotification = false;

					Int32 NotificationLoginID = oApiGlobals.LoggedInUserFirmID;

					IntPtr handlesend = IntPtr.Zero;
					// The window handle is read through Invoke so it is taken on the UI thread
					// even when this runs on the timer thread.
					Invoke((MethodInvoker)delegate
					{
						handlesend = this.Handle;
					});

					ApiOperations.SetBaseApiCall(handlesend, ApplicationState.BaseApiUrl, ApplicationState.frmLanraFen.oConnect.AccountNumber, ApplicationState.frmLanraFen.oApiGlobals.oUserToken.UserName, ApplicationState.frmLanraFen.oConnect.loggedInPreparer);
					// Fetches notifications by user id for the firm's login id and stores the
					// result in ApplicationState, where other code can read it.
					ApplicationState.notifications = ApiOperations.GetNotifications("userid", NotificationLoginID.ToString(), true);

					if (ApplicationState.notifications != null)
					{
						// The Clear button and the header check box are enabled only when there is
						// at least one notification.
						if (ApplicationState.notifications.NotificationList.Count > 0)
						{
							if (dataGridView1.InvokeRequired)
							{
								Invoke((MethodInvoker)delegate {  btnGridClear.Enabled = true; });
								Invoke((MethodInvoker)delegate { ((CheckBox)dataGridView1.Controls.Find("checkboxHeader", true)[0]).Enabled = true; });
							}
							else
							{
								btnGridClear.Enabled = true;
								((CheckBox)dataGridView1.Controls.Find("checkboxHeader", true)[0]).Enabled = true;
							}
						}
						else
						{
							if (dataGridView1.InvokeRequired)
							{
								Invoke((MethodInvoker)delegate { btnGridClear.Enabled = false; });
								Invoke((MethodInvoker)delegate { ((CheckBox)dataGridView1.Controls.Find("checkboxHeader", true)[0]).Enabled = false; });
							}
							else
							{
								btnGridClear.Enabled = false;
								((CheckBox)dataGridView1.Controls.Find("checkboxHeader", true)[0]).Enabled = false;
							}
						}
						// Each flag is true when at least one notification of that type belongs to
						// iUserID. The code maps 5 to Files, 4 to Messenger, 1 and 3 to Connect, 2
						// to Signatures, and 6 and 7 to Connect as well.
						if (ApplicationState.notifications.NotificationList.Count > 0)
						{
							SeeFilesNotification = ApplicationState.notifications.NotificationList.Any(notifications => notifications.NotificationType == 5 && notifications.UserID == iUserID);
							SeeMessengerNotification = ApplicationState.notifications.NotificationList.Any(notifications => notifications.NotificationType == 4 && notifications.UserID == iUserID);
							SeeConnectNotification = ApplicationState.notifications.NotificationList.Any(notifications => (notifications.NotificationType == 3 || notifications.NotificationType == 1) && notifications.UserID == iUserID);
							SeeSignaturesNotification = ApplicationState.notifications.NotificationList.Any(notifications => notifications.NotificationType == 2 && notifications.UserID == iUserID);
							SeeFormsNotification = ApplicationState.notifications.NotificationList.Any(notifications => notifications.NotificationType == 6 && notifications.UserID == iUserID);
							SeeCertificationsNotification = ApplicationState.notifications.NotificationList.Any(notifications => notifications.NotificationType == 7 && notifications.UserID == iUserID);
							SeeQuestionnaireNotification = ApplicationState.notifications.NotificationList.Any(notifications => notifications.NotificationType == 8 && notifications.UserID == iUserID);
							SeeAgreementsNotification = ApplicationState.notifications.NotificationList.Any(notifications => notifications.NotificationType == 9 && notifications.UserID == iUserID);

							// From another thread the header flag turns on whenever the count
							// differs from the previous poll. On the UI thread it turns on only
							// when the count grew, and the Files and Signatures flags are reset
							// first.
							if (dataGridView1.InvokeRequired)
							{
								if (ApplicationState.notifications.NotificationList.Count != NotificationsRunningCount)
								{
									Invoke((MethodInvoker)delegate { TurnOnNotification(true); });
									Invoke((MethodInvoker)delegate { NotificationsRunningCount = ApplicationState.notifications.NotificationList.Count; });
								}
							}
							else
							{
								if (ApplicationState.notifications.NotificationList.Count > NotificationsRunningCount)
								{
									TurnOnNotification(true);
									NotificationsRunningCount = ApplicationState.notifications.NotificationList.Count;
								}
								ApplicationState.frmFiles.ShowTabIcon = false;
								ApplicationState.frmFiles.ShowTabIcon = false;
								ApplicationState.frmSignatures.ShowTabIcon = false;

								Refresh();
							}

							// Tab flags are only raised here, never lowered. Flags are cleared
							// only in the branches where there are no notifications at all. A
							// Messenger notification also reloads the messages on the Messenger
							// form's thread.
							if (dataGridView1.InvokeRequired)
							{
								if (SeeFilesNotification) { Invoke((MethodInvoker)delegate {  try { if (!ApplicationState.frmFiles.ShowTabIcon) {ApplicationState.frmFiles.ShowTabIcon = true; } } catch (Exception) { } }); }

								if (SeeMessengerNotification) {  Invoke((MethodInvoker)delegate {  try { if (!ApplicationState.frmMessenger.ShowTabIcon) {ApplicationState.frmMessenger.ShowTabIcon = true; } } catch (Exception) { } });
									ApplicationState.frmMessenger.Invoke((MethodInvoker)delegate { ApplicationState.frmMessenger.GetMessages(); });
								}

								if (SeeConnectNotification) {  Invoke((MethodInvoker)delegate {  try { if (!ApplicationState.frmConnect.ShowTabIcon) {ApplicationState.frmConnect.ShowTabIcon = true; } } catch (Exception) { } }); }

								if (SeeSignaturesNotification) { Invoke((MethodInvoker)delegate {  try { if (!ApplicationState.frmSignatures.ShowTabIcon) {ApplicationState.frmSignatures.ShowTabIcon = true; } } catch (Exception) { } }); }

								if (SeeFormsNotification) { Invoke((MethodInvoker)delegate {  try { if (!ApplicationState.frmConnect.ShowTabIcon) { ApplicationState.frmConnect.ShowTabIcon = true; } } catch (Exception) { } }); }

								if (SeeCertificationsNotification) { Invoke((MethodInvoker)delegate {  try { if (!ApplicationState.frmConnect.ShowTabIcon) { ApplicationState.frmConnect.ShowTabIcon = true; } } catch (Exception) { } }); }
							}
							else
							{
								if (SeeFilesNotification) { if (!ApplicationState.frmFiles.ShowTabIcon) { ApplicationState.frmFiles.ShowTabIcon = true; } }
								if (SeeMessengerNotification) { if (!ApplicationState.frmMessenger.ShowTabIcon) { ApplicationState.frmMessenger.ShowTabIcon = true; }
									if (ApplicationState.frmMessenger != null) { ApplicationState.frmMessenger.GetMessages(); }
								}

								if (SeeConnectNotification) {if (!ApplicationState.frmConnect.ShowTabIcon) { ApplicationState.frmConnect.ShowTabIcon = true; }}

								if (SeeSignaturesNotification) { if (!ApplicationState.frmSignatures.ShowTabIcon) { ApplicationState.frmSignatures.ShowTabIcon = true; } }

								if (SeeFormsNotification) { if (!ApplicationState.frmConnect.ShowTabIcon) { ApplicationState.frmConnect.ShowTabIcon = true; } }

								if (SeeCertificationsNotification) { if (!ApplicationState.frmConnect.ShowTabIcon) { ApplicationState.frmConnect.ShowTabIcon = true; } }
							}

							// Copies each notification into a new list, which BuildCombinedTable
							// then reads.
							sortedlist = new SortableBindingList<Notification>();

							foreach (Notification oNotification in ApplicationState.notifications.NotificationList)
							{
								Notification newNotification = new Notification();
								newNotification.ID = oNotification.ID;
								newNotification.Text = oNotification.Text;
								newNotification.NotificationType = oNotification.NotificationType;
								newNotification.Date = oNotification.Date;
								newNotification.UserID = oNotification.UserID;
								newNotification.MetaID = oNotification.MetaID;
								lock (sortedlist)
								{
									sortedlist.Add(newNotification);
								}
							}


							// The combined list is recreated and filled on the UI thread, because
							// BuildCombinedTable rebinds the grid.
							if (dataGridView1.InvokeRequired)
							{
								Invoke((MethodInvoker)delegate
								{
									sortedcombinedlist = new SortableBindingList<NotificationCombined>();
								});
								Invoke((MethodInvoker)delegate
								{
									BuildCombinedTable();
								});
								dataGridView1.Invoke((MethodInvoker)delegate
								{
									dataGridView1.Invalidate();
								});
								Invoke((MethodInvoker)delegate
								{
									DockPanel1.Refresh();
								});
							}
							else
							{
								sortedcombinedlist = new SortableBindingList<NotificationCombined>();
								BuildCombinedTable();
								dataGridView1.Invalidate();
								dataGridView1.ClearSelection();
								DockPanel1.Refresh();

							}
						}
						else
						{
							// With no notifications every flag is lowered and the grid is unbound,
							// so stale rows disappear.
							ApplicationState.frmFiles.ShowTabIcon = false;
							ApplicationState.frmMessenger.ShowTabIcon = false;
							ApplicationState.frmConnect.ShowTabIcon = false;
							ApplicationState.frmSignatures.ShowTabIcon = false;
							if (dataGridView1.InvokeRequired)
							{
								Invoke((MethodInvoker)delegate { TurnOnNotification(false); });
								dataGridView1.Invoke((MethodInvoker)delegate { dataGridView1.DataSource = null; });
								dataGridView1.Invoke((MethodInvoker)delegate { dataGridView1.Invalidate(); });
								Invoke((MethodInvoker)delegate { Refresh(); });
							}
							else
							{
								TurnOnNotification(false);
								dataGridView1.DataSource = null;
								dataGridView1.Invalidate();
								Refresh();
							}
						}
						// Remembers the count for the comparison on the next poll.
						NotificationsRunningCount = ApplicationState.notifications.NotificationList.Count;
					}
					else
					{
						// A null response from the API disables clearing and lowers every tab flag
						// but leaves the grid as it was.
						if (dataGridView1.InvokeRequired)
						{
							Invoke((MethodInvoker)delegate { btnGridClear.Enabled = false; });
							Invoke((MethodInvoker)delegate { ((CheckBox)dataGridView1.Controls.Find("checkboxHeader", true)[0]).Enabled = false; });
						}
						else
						{
							btnGridClear.Enabled = false;
							((CheckBox)dataGridView1.Controls.Find("checkboxHeader", true)[0]).Enabled = false;
						}
						ApplicationState.frmFiles.ShowTabIcon = false;
						ApplicationState.frmMessenger.ShowTabIcon = false;
						ApplicationState.frmConnect.ShowTabIcon = false;
						ApplicationState.frmSignatures.ShowTabIcon = false;
					}
				}
				else
				{
					// The tab flags are lowered through Invoke, which also works when this already
					// runs on the UI thread.
					if (dataGridView1.InvokeRequired)
					{
						Invoke((MethodInvoker)delegate { btnGridClear.Enabled = false; });
						Invoke((MethodInvoker)delegate { ((CheckBox)dataGridView1.Controls.Find("checkboxHeader", true)[0]).Enabled = false; });
					}
					else
					{
						btnGridClear.Enabled = false;
						((CheckBox)dataGridView1.Controls.Find("checkboxHeader", true)[0]).Enabled = false;
					}
					Invoke((MethodInvoker)delegate
					{
						ApplicationState.frmFiles.ShowTabIcon = false;
						ApplicationState.frmMessenger.ShowTabIcon = false;
						ApplicationState.frmConnect.ShowTabIcon = false;
						ApplicationState.frmSignatures.ShowTabIcon = false;
					});
				}
            }
			catch (Exception exc)
			{
				MessageBox.Show(exc.ToString());
			}
		}

		private void SetupColumns()
		{
		}

		private void SetupColumnsCombined()
		{
		}
        #endregion
        /// <summary>
        /// Sets the user whose notifications raise tab flags, polls once at once, then starts the
        /// timed polling.
        /// </summary>
        public void FireNotifications(string UserID)
        {
            iUserID = Convert.ToInt32(UserID);
			GetNotifications();
			StartNotificationTimer();
        }
		/// <summary>
		/// Creates a one-shot timer that fires OnTimedEvent after IntervalTimer ms; a period of -1
		/// means it never repeats by itself. Each call replaces the field with a new timer.
		/// </summary>
		private void StartNotificationTimer()
        {
            try
            {
				notificationTimer = new System.Threading.Timer(OnTimedEvent, null, IntervalTimer, -1);

			}
            catch(Exception ex)
            {
				MessageBox.Show(ex.ToString());
            }
        }
        /// <summary>
        /// Cancels the pending poll by setting due time and period to -1. A null timer is reported
        /// through the catch block.
        /// </summary>
        private void StopNotificationTimer()
        {
            try
            {
				notificationTimer.Change(-1, -1);
			}
            catch(Exception ex)
            {
				MessageBox.Show(ex.ToString());

			}
		}
		/// <summary>
		/// Runs on a thread-pool thread. Re-arming only after GetNotifications returns keeps at
		/// least 8000 ms between the end of one poll and the start of the next.
		/// </summary>
		private void OnTimedEvent(object state)
        {
			GetNotifications();
			notificationTimer.Change(IntervalTimer, -1);
        }

        #region Notification Events
        /// <summary>
        /// Handles a click on a notification row. In the check column it clears every notification
        /// of that row's user through the API and polls again; in any other column it hides the
        /// header flag and asks the DDM side to show that taxpayer.
        /// </summary>
        private void dataGridView1_CellClick_(object sender, DataGridViewCellEventArgs e)
        {
            try
            {
				if (bIAmDeletingNotification)
				{
					return;
				}
				// Header clicks (row -1) and the new-row placeholder are ignored. The re-entry
				// flag is raised only after these checks.
				if (e.RowIndex == dataGridView1.NewRowIndex || e.RowIndex < 0) return;
				bIAmDeletingNotification = true;
                // Columns are found by their designer names, so renaming dataGridViewDeleteButton,
                // NotifyListOfIDs or UserID in the designer breaks these lookups.
                if (e.ColumnIndex == dataGridView1.Columns["dataGridViewDeleteButton"].Index)
                {
					Int32 NotificationLoginID = oApiGlobals.LoggedInUserFirmID;

					// Joined notification ids of the row, in the form "10|11|12" built by
					// BuildCombinedTable.
					string notificationidlist = dataGridView1.Rows[e.RowIndex].Cells[dataGridView1.Columns["NotifyListOfIDs"].Index].Value.ToString();

					ApiOperations.SetBaseApiCall(this.Handle, ApplicationState.BaseApiUrl, ApplicationState.frmLanraFen.oConnect.AccountNumber, ApplicationState.frmLanraFen.oApiGlobals.oUserToken.UserName, ApplicationState.frmLanraFen.oConnect.loggedInPreparer);
					string myUserID = dataGridView1.Rows[e.RowIndex].Cells[dataGridView1.Columns["UserID"].Index].Value.ToString();
                    string oApiResponse = ApiOperations.RemoveNotifications(myUserID, NotificationLoginID.ToString(), "all");

					if (sortedlist.Count > 0)
					{
						sortedlist.RemoveAt(e.RowIndex);
					}

					GetNotifications();
					bIAmDeletingNotification = false;
				}
                else
                {
					// Only the row's UserID is sent, as "showtaxpayer"; the 5013 code is not part
					// of the message. An empty or blank id sends nothing.
					if (dataGridView1.InvokeRequired)
					{
						Invoke((MethodInvoker)delegate { TurnOnNotification(false); });
					}
					else
					{
						TurnOnNotification(false);
					}
					string UserID = dataGridView1.Rows[e.RowIndex].Cells[dataGridView1.Columns["UserID"].Index].Value.ToString();
                    if (UserID.Trim() != "")
                    {
						ApplicationState.frmLanraFen.SendMessageToDDM(5013, UserID);
                    }
				}
				bIAmDeletingNotification = false;
			}
			catch (Exception exc)
            {
				bIAmDeletingNotification = false;
                if (exc.InnerException != null)
                {
                    MessageBox.Show("Something happened:" + exc.Message + " " + exc.InnerException.Message);
                }
                else
                {
                    MessageBox.Show("Something happened:" + exc.Message);
                }
            }
        }

        /// <summary>
        /// Groups sortedlist by UserID into one NotificationCombined row each. The first
        /// notification of a user supplies Text, UserID, LastDateCol and the first id and type.
        /// Later ones append their type description after a newline and their id after a "|", each
        /// only when the combined text does not already contain it. Example: ids 10 (type A), 11
        /// (type B), 12 (type A) for one user give ids "10|11|12" and types "A" newline "B".
        /// </summary>
        private void BuildCombinedTable()
        {
            sortedcombinedlist.Clear();
            foreach (Notification notification in sortedlist.Where(d => d != null))
            {
                NotificationCombined notificationnew = new NotificationCombined();
                // At most one row per UserID ever exists here, because new rows are added only
                // when this lookup finds none. That keeps every later SingleOrDefault from
                // throwing.
                NotificationCombined notificationold = sortedcombinedlist.SingleOrDefault(notificationCheck => notificationCheck.UserID == notification.UserID);

                if (notificationold != null)
                {
                    // Resolves the type's Description attribute. Each NotificationType must map to
                    // a named NotificationTypes member carrying a DescriptionAttribute, or
                    // GetName, GetMember or attributes[0] throws.
                    string enumname = Enum.GetName(typeof(ApiOperations.NotificationTypes), notification.NotificationType);

                    Type type = typeof(ApiOperations.NotificationTypes);
                    System.Reflection.MemberInfo[] memInfo = type.GetMember(enumname);
                    object[] attributes = memInfo[0].GetCustomAttributes(typeof(DescriptionAttribute), false);
                    string result = ((System.ComponentModel.DescriptionAttribute)attributes[0]).Description;
                    // The Contains test works on the joined text as a substring, not per entry.
                    if (!sortedcombinedlist.SingleOrDefault(notificationCheck => notificationCheck.UserID == notification.UserID).NotificationTypeList.Contains(result))
                    {
						NotificationCombined oldObject2 = sortedcombinedlist.SingleOrDefault(notificationCheck => notificationCheck.UserID == notification.UserID);
						oldObject2.NotificationTypeList = oldObject2.NotificationTypeList + System.Environment.NewLine + result;
                    }

					string sIDString = notification.ID.ToString();
					// The ids use the same substring test against the "|"-joined id string.
					if (!sortedcombinedlist.SingleOrDefault(notificationCheck => notificationCheck.UserID == notification.UserID).NotifyListOfIDs.Contains(sIDString))
					{
						NotificationCombined oldObject3 = sortedcombinedlist.SingleOrDefault(notificationCheck => notificationCheck.UserID == notification.UserID);
						oldObject3.NotifyListOfIDs = oldObject3.NotifyListOfIDs + "|" + sIDString;
					}
				}
                else
                {
					// First notification for this user: a new row takes its text, date and the
					// type description.
					string s = Enum.GetName(typeof(ApiOperations.NotificationTypes), notification.NotificationType);
					Type type = typeof(ApiOperations.NotificationTypes);
					System.Reflection.MemberInfo[] memInfo = type.GetMember(s);
					object[] attributes = memInfo[0].GetCustomAttributes(typeof(DescriptionAttribute), false);
					string result = ((System.ComponentModel.DescriptionAttribute)attributes[0]).Description;

					notificationnew.Text = notification.Text;
					notificationnew.UserID = notification.UserID;
					notificationnew.LastDateCol = notification.Date;
					notificationnew.NotifyListOfIDs = notification.ID.ToString();
					notificationnew.NotificationTypeList = result;
					sortedcombinedlist.Add(notificationnew);
				}
            }

			// Keeps the user's sort choice. The first column whose header shows a sort glyph
			// decides the property and direction; with no glyph the rows are sorted by Text
			// ascending.
			SortOrder currentSortOrder = SortOrder.Ascending;
			string sortColumn = "Text";
			ListSortDirection direction2 = ListSortDirection.Ascending;
			foreach (DataGridViewColumn columns in dataGridView1.Columns)
			{
				DataGridViewColumnHeaderCell headerCell = columns.HeaderCell;

				if (headerCell.SortGlyphDirection != SortOrder.None)
				{
					currentSortOrder = headerCell.SortGlyphDirection;
					sortColumn = columns.DataPropertyName;

					if (currentSortOrder == SortOrder.Descending)
					{
						direction2 = ListSortDirection.Descending;
					}
					else
					{
						direction2 = ListSortDirection.Ascending;
					}
					break; //very important when it bounches around for to maintain sorting
				}
			}
			// Sorts by the property name taken from the column's DataPropertyName, so each bound
			// column must name a NotificationCombined property.
			sortedcombinedlist.Sort(sortColumn, direction2);

			// The same binding source is reused and rebound to the new list, so the columns keep
			// their bindings.
			bindingSource1.DataSource = sortedcombinedlist;
			dataGridView1.DataSource = bindingSource1;
		}
		#endregion
		#region SettingsBlipOut
		/// <summary>
		/// Opens the settings form, or activates it if one is already recorded in frmCalneLix.
		/// DoEvents first lets pending paint and input messages run.
		/// </summary>
		private void button1_Click(object sender, EventArgs e)
		{
			System.Windows.Forms.Application.DoEvents();

            if (frmCalneLix != null)
            {
                ((WeifenLuo.WinFormsUI.Docking.DockContent)frmCalneLix).Activate();
            }
            else
            {
				// The button stays disabled while CallCalneLix runs, and bIamClicking drops a
				// second click that arrives in the meantime.
				if (!bIamClicking)
				{
					bIamClicking = true;
					button1.Enabled = false;
					CallCalneLix();
					button1.Enabled = true;
					bIamClicking = false;
                }
            } 
		}

		/// <summary>
		/// Called after the portal login page closes. An empty sResult means no login: the firm's
		/// account is checked and, unless that check answers "showlogin", the sign-up page is
		/// shown. A non-empty sResult stores the globals, marks the portal as logged in, and either
		/// asks for a client or opens the current one.
		/// </summary>
		public void BackFromSFPLogin(GlobalsLite oApiGlobals)
		{
			string iResult = oConnect.LoginPage.sResult;
			// Trim is called without a null check, so sResult must not be null.
			if ( string.IsNullOrEmpty(iResult.Trim()))
			{
				string passedString = "";
				bool bGotAccount = oConnect.DoesFirmHaveSFPAccount(oConnect.AccountNumber, ref passedString);
				if (!bGotAccount)
				{
                    if (passedString == "showlogin")
                    {

                    }
                    else
                    {
                        oConnect.ShowSFPSignUp();
                    }
				}
				oConnect.bPortalLoginStatus = false;
			}
			else
            {
				// The globals are stored on ApplicationState.frmLanraFen, which is this form once
				// LoadBehind or ResetDockPanel(true) has run.
				ApplicationState.frmLanraFen.oApiGlobals = oApiGlobals;
				oConnect.bPortalLoginStatus = true;
				if (string.IsNullOrEmpty(oConnect.CurrentClientPortalName))
				{
					oConnect.ShowSFPSelectClientMessage();
				}
				else
				{
					
					oConnect.ConnectSet(oConnect.CurrentClientPortalName, this, oConnect.AccountNumber);
					btnLogin.Text = "&Logout";
				}
			}
        }
        #endregion

        public string GetClientName()
		{
			return lblCurrentClient.Text;
        }
		/// <summary>
		/// Shows the client name and the client action button. An empty name hides the button.
		/// Otherwise the button moves to the label's right edge, the client is checked through the
		/// API, and only if it still exists is the button shown and the account settings reloaded.
		/// Layout stays suspended meanwhile and is resumed on both exits.
		/// </summary>
		public void SetClientName(string clientportalname)
		{
			this.SuspendLayout();
			lblCurrentClient.Text = clientportalname;
            if (string.IsNullOrEmpty(clientportalname))
            {
				ClientActionButton.Visible = false;
			}
            else
            {
                // The label auto-sizes, so its Right edge already reflects the new name when the
                // button is placed.
                ClientActionButton.Location = new Point(lblCurrentClient.Right, 0);


                //Verify client still exists
                ApiOperations.SetBaseApiCall(ApplicationState.frmLanraFen.Handle, ApplicationState.frmLanraFen.BaseApiUrl, ApplicationState.frmLanraFen.oConnect.AccountNumber, ApplicationState.frmLanraFen.oApiGlobals.oUserToken.UserName, ApplicationState.frmLanraFen.oConnect.loggedInPreparer);

                // A null result leaves the button's visibility as it was and skips the account
                // settings.
                EditClientPortalModel oGetClientResource = ApiOperations.GetClient(clientportalname);
                if (oGetClientResource == null)
                {
                    this.ResumeLayout();
                    return;
                }
                ClientActionButton.Visible = true;
                LoadAccountSettings();
            }
			this.ResumeLayout();
		}

        private void NextHelpBTN_Click(object sender, EventArgs e)
        {
            ShowNextHelpPanel();
        }

        private void CloseHelpBTN_Click(object sender, EventArgs e)
        {
            HideOverlay();
        }

		/// <summary>
		/// Hides every help page and its buttons, then shows the client bar and notification strip
		/// again.
		/// </summary>
		public void HideOverlay()
        {
            HideOverlayPanels();
			TurnOffLoginPanel(true);
		}
		/// <summary>
		/// Hides all twelve help pages, both help buttons and the link panel. ShowOverlay calls it
		/// so only one page is ever visible.
		/// </summary>
		public void HideOverlayPanels()
		{
			ProfileHelpPanel.Visible = false;
            QuestionnaireHelpPanel.Visible = false;
            SignaturesHelpPanel.Visible = false;
            PaymentHelpPanel.Visible = false;
            NotificationsHelpPanel.Visible = false;
			ChangeClientHelpPanel.Visible = false;
			FeaturesHelpPanel.Visible = false;
			FilesTabHelpPanel.Visible = false;
			ConnectTabHelpPanel.Visible = false;
			MessengerTabHelpPanel.Visible = false;
			SignaturesTabHelpPanel.Visible = false;
			ClientNotFoundHelpPanel.Visible = false;
            NextHelpBTN.Visible = false;
            CloseHelpBTN.Visible = false;
            OverlayLinkPanel.Visible = false;
		}
		/// <summary>
		/// Shows the given help page. hidetop is passed straight to TurnOffLoginPanel, so false
		/// hides the top bars while the page is shown and true keeps them.
		/// </summary>
		public void ShowOverlay(HelpOverlay whichHelp, bool hidetop)
		{
			currentHelp = whichHelp;
			ShowOverlay();
			TurnOffLoginPanel(hidetop);
		}
		/// <summary>
		/// Places the buttons, hides every page, then shows and raises the page in currentHelp.
		/// Every page except ClientNotFound also gets the Next and Close buttons on top; that page
		/// is closed by clicking it.
		/// </summary>
		public void ShowOverlay()
        {
            setHelpButtonLocation();
            HideOverlayPanels();
            switch (currentHelp)
            {
                case HelpOverlay.Profile:
                    ProfileHelpPanel.Visible = true;
                    ProfileHelpPanel.BringToFront();
                    break;
                
                case HelpOverlay.Questionnaire:
                    QuestionnaireHelpPanel.Visible = true;
                    QuestionnaireHelpPanel.BringToFront();
                    break;

                case HelpOverlay.Signatures:
                    SignaturesHelpPanel.Visible = true;
                    SignaturesHelpPanel.BringToFront();
                    break;

                case HelpOverlay.Payment:
                    PaymentHelpPanel.Visible = true;
                    PaymentHelpPanel.BringToFront();
                    break;

                case HelpOverlay.Notifications:
                    NotificationsHelpPanel.Visible = true;
                    NotificationsHelpPanel.BringToFront();
                    break;

                case HelpOverlay.ChangeClient:
                    ChangeClientHelpPanel.Visible = true;
                    ChangeClientHelpPanel.BringToFront();
                    break;

                case HelpOverlay.Features:
                    FeaturesHelpPanel.Visible = true;
                    FeaturesHelpPanel.BringToFront();
                    break;
                case HelpOverlay.FilesTab:
                    FilesTabHelpPanel.Visible = true;
                    FilesTabHelpPanel.BringToFront();
                    break;

                case HelpOverlay.ConnectTab:
                    ConnectTabHelpPanel.Visible = true;
                    ConnectTabHelpPanel.BringToFront();
                    break;
                
				case HelpOverlay.MessengerTab:
                    MessengerTabHelpPanel.Visible = true;
                    MessengerTabHelpPanel.BringToFront();
                    break;
                
				case HelpOverlay.SignaturesTab:
                    SignaturesTabHelpPanel.Visible = true;
                    SignaturesTabHelpPanel.BringToFront();
                    break;
                
				case HelpOverlay.ClientNotFound:
                    ClientNotFoundHelpPanel.Visible = true;
                    ClientNotFoundHelpPanel.BringToFront();
                    break;
                
            }
			if (currentHelp != HelpOverlay.ClientNotFound)
			{
				NextHelpBTN.Visible = true;
				CloseHelpBTN.Visible = true;
				NextHelpBTN.BringToFront();
				CloseHelpBTN.BringToFront();
			}
        }

        /// <summary>
        /// Payment wraps to Profile and SignaturesTab wraps to Notifications. Every other page
        /// moves to the next enum member, so the tour runs Notifications, ChangeClient, Features,
        /// FilesTab, ConnectTab, MessengerTab, SignaturesTab.
        /// </summary>
        public void ShowNextHelpPanel()
        {
            if (currentHelp == HelpOverlay.Payment)
            {
                currentHelp = HelpOverlay.Profile;
            }
			else if (currentHelp == HelpOverlay.SignaturesTab)
			{
				currentHelp = HelpOverlay.Notifications;
			}
			else
            {
				currentHelp = currentHelp + 1;
            }
            ShowOverlay();
        }


		private void ConnectHLP_Click(object sender, EventArgs e)
        {
			ShowOverlay(HelpOverlay.Notifications, false);

		}

		#region Pistachio Code
		/// <summary>
		/// Keeps the right-hand button panel 190 px wide by moving the splitter when the strip is
		/// resized. Example: a width of 1212 gives SplitterDistance 1022. Widths of 190 or less
		/// leave the splitter where it is.
		/// </summary>
		private void splitContainerNotification_SizeChanged(object sender, EventArgs e)
		{
			if (splitContainerNotification.Width > SplitterDistance)
			{
				splitContainerNotification.SplitterDistance = splitContainerNotification.Width - SplitterDistance;
			}
		}


        /// <summary>
        /// Toggles the notification strip like NotificationsLabel_Click_1 but leaves the row check
        /// boxes as they are. The sender must be a Label whose parent is a Panel, or the casts
        /// throw.
        /// </summary>
        private void NotificationsLabelImage_Click(object sender, EventArgs e)
        {
            Label MyLabel = (Label)sender;
            Panel _MyPanel = (Panel)MyLabel.Parent;

            if (_MyPanel.Height > iPanelNotificationHeight + 1)
            {
                splitContainerNotification.Height = iPanelNotificationHeight;
                _MyPanel.Height = iPanelNotificationHeight;

                MyLabel.Image = Properties.Resources.arrowdown;
                MyLabel.ImageAlign = System.Drawing.ContentAlignment.MiddleRight;
            }
            else
            {
                splitContainerNotification.Height = iPanelNotificationMaxHeight;
                _MyPanel.Height = iPanelNotificationMaxHeight;

                MyLabel.Image = Properties.Resources.arrowup;
                MyLabel.ImageAlign = System.Drawing.ContentAlignment.MiddleRight;
            }
        }

        #endregion
        private void dataGridView1_CellContentClick(object sender, DataGridViewCellEventArgs e)
        {

        }

		private void ConnectHLP_Paint(object sender, PaintEventArgs e)
		{

		}

		private void ClientNotFoundHelpPanel_Click(object sender, EventArgs e)
		{
			HideOverlay();
		}

		/// <summary>
		/// Opens client selection and drops the client-not-found form.
		/// </summary>
		private void buttonChangeClient_Click(object sender, EventArgs e)
		{
            ApplicationState.frmLanraFen.oConnect.ShowSFPSelectClient(true);
			ApplicationState.frmLanraFen.oConnect.SFPClientNotFound = null;
		}


		#region Client Actions
		/// <summary>
		/// Handles the "Reset Password" menu item: asks the portal to send a reset email to the
		/// client in oConnect.ClientPortalName. Success is detected by a case-insensitive match on
		/// the reply text, which is shown as a short notice; any other reply is shown in a message
		/// box.
		/// </summary>
		private void deleteClientToolStripMenuItem_Click(object sender, EventArgs e)
		{
            ApiOperations.SetBaseApiCall(base.Handle, ApplicationState.BaseApiUrl, ApplicationState.frmLanraFen.oConnect.AccountNumber, ApplicationState.frmLanraFen.oApiGlobals.oUserToken.UserName, ApplicationState.frmLanraFen.oConnect.loggedInPreparer);

			string clientportalname = ApplicationState.frmLanraFen.oConnect.ClientPortalName;

			string reply = ApiOperations.SendResetPasswordEmail(clientportalname);
			if (reply.ToLower().Contains("reset password email sent"))
			{
				ApplicationState.frmLanraFen.Notify("Reset Password Email Sent", 2000, this);
			}
			else
			{
				MessageBox.Show(reply, "Reset Password");
			}
		} 

		/// <summary>
		/// Opens the client action menu just inside the button's top-left corner.
		/// </summary>
		private void ClientActionButton_Click(object sender, EventArgs e)
		{
			ClientActionContextMenu.Show(ClientActionButton, new Point(10, 10));
		}

		private void editClientToolStripMenuItem_Click(object sender, EventArgs e)
		{
            ApplicationState.frmLanraFen.oConnect.ShowSFPEditClient(true);
        }

		private void sendNewFilesEmailToolStripMenuItem_Click(object sender, EventArgs e)
		{
			ApplicationState.frmLanraFen.oConnect.ShowSFPSendNewFilesEmail(true);
        }
		private void sendOrganizerEmailToolStripMenuItem_Click(object sender, EventArgs e)
		{
			ApiOperations.SetBaseApiCall(base.Handle, ApplicationState.BaseApiUrl, ApplicationState.frmLanraFen.oConnect.AccountNumber, ApplicationState.frmLanraFen.oApiGlobals.oUserToken.UserName, ApplicationState.frmLanraFen.oConnect.loggedInPreparer);

			string clientportalname = ApplicationState.frmLanraFen.oConnect.ClientPortalName;

			string reply = ApiOperations.SendOrganizerEmail(clientportalname);
			MessageBox.Show(reply, "Organizer Email");
		}

        /// <summary>
        /// Opens a settings form in a local variable only. The frmCalneLix property is not set, so
        /// button1_Click does not find this instance.
        /// </summary>
        private void btnCalneLix_Click(object sender, EventArgs e)
        {
			CalneLix.CalneLix frmCalneLix = new CalneLix.CalneLix("", ApplicationState.frmLanraFen.Handle, null, this);
			frmCalneLix.CloseButtonVisible = false;
			frmCalneLix.HideCaptionPin = true;
			frmCalneLix.HideMaxRestorePin = true;
			frmCalneLix.HideMinRestorePin = true;
			frmCalneLix.HideRestorePin = false;
			frmCalneLix.Text = "BradaTor™ Settings";
			frmCalneLix.ShowTabIcon = false;
			frmCalneLix.CanFloat = true;
			frmCalneLix.StartPosition = FormStartPosition.CenterParent;
            frmCalneLix.frmLanraFen = this;
			frmCalneLix.Show();
        }
        /// <summary>
        /// Opens the settings form and keeps it in frmCalneLix, which button1_Click checks before
        /// creating another.
        /// </summary>
        private void CallCalneLix()
        {
			object dontcare = this;

			frmCalneLix = new CalneLix.CalneLix("", ApplicationState.frmLanraFen.Handle, null, dontcare);
            frmCalneLix.CloseButtonVisible = false;
			frmCalneLix.HideCaptionPin = true;
			frmCalneLix.HideMaxRestorePin = true;
			frmCalneLix.HideMinRestorePin = true;
			frmCalneLix.HideRestorePin = false;
			frmCalneLix.Text = "BradaTor™ Settings";
			frmCalneLix.ShowTabIcon = false;
			frmCalneLix.CanFloat = true;
			frmCalneLix.StartPosition = FormStartPosition.CenterParent;
			frmCalneLix.frmLanraFen = this;
			frmCalneLix.Show();
        }
        /// <summary>
        /// Same as CallCalneLix, but also passes gotoUserName to the settings form.
        /// </summary>
        public void CallCalneLixfromConnect(string gotoUserName)
		{
			object dontcare = this;

			frmCalneLix = new CalneLix.CalneLix("", ApplicationState.frmLanraFen.Handle, null, dontcare, gotoUserName);
			frmCalneLix.CloseButtonVisible = false;
			frmCalneLix.HideCaptionPin = true;
			frmCalneLix.HideMaxRestorePin = true;
			frmCalneLix.HideMinRestorePin = true;
			frmCalneLix.HideRestorePin = false;
			frmCalneLix.Text = "BradaTor™ Settings";
			frmCalneLix.ShowTabIcon = false;
			frmCalneLix.CanFloat = true;
			frmCalneLix.StartPosition = FormStartPosition.CenterParent;
			frmCalneLix.frmLanraFen = this;
			frmCalneLix.Show();
		}
		#endregion
		#region Guest Exchange
		/// <summary>
		/// Ctrl+Alt+S opens the configuration dialog as a modal. KeyPreview is on, so the form sees
		/// the keys before the focused child control.
		/// </summary>
		private void FrmLanraFen_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.Control && e.Alt && e.KeyCode == Keys.S)
            {
                SetConfig frm_setconfig = new SetConfig();
                frm_setconfig.ShowDialog();
            }
        }
        /// <summary>
        /// Clears every notification of each checked user after asking for confirmation. The prompt
        /// lists the checked names (from column 1) when only some rows are checked, and asks a
        /// general question when all are checked. No checked row only shows a hint. Afterwards the
        /// boxes are cleared and the grid is polled again.
        /// </summary>
        private void btnGridClear_Click(object sender, EventArgs e)
        {
			bool bNotAllChecked = false;
			CheckBox ch = (CheckBox)dataGridView1.Controls.Find("checkboxHeader", true)[0];
			Int32 NotificationLoginID = oApiGlobals.LoggedInUserFirmID;

			ApiOperations.SetBaseApiCall(this.Handle, ApplicationState.BaseApiUrl, ApplicationState.frmLanraFen.oConnect.AccountNumber, ApplicationState.frmLanraFen.oApiGlobals.oUserToken.UserName, ApplicationState.frmLanraFen.oConnect.loggedInPreparer);

			string sSelectedNames = "";
			string sPrompt;
			// A row with a null or false check value counts as unchecked and switches the prompt
			// to the list of names.
			for (int i = 0; i < dataGridView1.RowCount; i++)
			{
				if (dataGridView1.Rows[i].Cells[0].Value != null)
				{
					if ((bool)dataGridView1.Rows[i].Cells[0].Value == true)
					{
						string sSendToName = dataGridView1.Rows[i].Cells[1].Value.ToString();
						sSelectedNames = sSelectedNames + sSendToName + System.Environment.NewLine;
					}
					else
					{
						bNotAllChecked = true;
					}
				}
				else
				{
					bNotAllChecked = true;
				}
			}

			sPrompt = "";
			// Answering No unchecks everything, including the header box, and nothing is sent.
			if (sSelectedNames.Length > 0)
			{
				if (bNotAllChecked)
				{
					sPrompt = "Are you sure you want to clear ALL notifications for: " + System.Environment.NewLine + sSelectedNames;
					DialogResult result = MessageBox.Show(sPrompt, "Clear Notifications", MessageBoxButtons.YesNo, MessageBoxIcon.Question);
					if (result == DialogResult.No)
					{
						ClearNotificationCheckBoxes();
						return;
					}
				}
				else
				{
					sPrompt = "Are you sure you want to clear ALL notifications?";
					DialogResult result = MessageBox.Show(sPrompt, "Clear Notifications", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk);
					if (result == DialogResult.No)
					{
						ClearNotificationCheckBoxes();
						return;
					}
				}
			}
			else
			{
				sPrompt = "Select notification(s) to clear.";
				MessageBox.Show(sPrompt, "Clear Notifications", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
				return;
			}

			// One RemoveNotifications call with "all" per checked row, keyed by that row's UserID.
			// The responses are not examined.
			for (int i = 0; i < dataGridView1.RowCount; i++)
			{
				if (dataGridView1.Rows[i].Cells[0].Value != null)
				{
					if ((bool)dataGridView1.Rows[i].Cells[0].Value == true)
					{
						string myUserID = dataGridView1.Rows[i].Cells[dataGridView1.Columns["UserID"].Index].Value.ToString();
						string oApiResponse = ApiOperations.RemoveNotifications(myUserID, NotificationLoginID.ToString(), "all");
					}
				}
			}

			TurnOffCheckBoxes();
			GetNotifications();
		}
		/// <summary>
		/// Unchecks the header box, which through its CheckedChanged handler also unchecks every
		/// row, then unchecks every row once more directly.
		/// </summary>
		private void ClearNotificationCheckBoxes()
        {
			CheckBox ch = (CheckBox)dataGridView1.Controls.Find("checkboxHeader", true)[0];
			ch.Checked = false;
			for (int i = 0; i < dataGridView1.RowCount; i++)
			{
				dataGridView1.Rows[i].Cells[0].Value = (object)false;
			}
		}
		//gets_clicked
		private void dataGridView1_CellClick(object sender, DataGridViewCellEventArgs e)
		{
			// A click in any cell of a row flips that row's check cell, because the columns are
			// read-only and the check box cannot be edited directly. A null value counts as false,
			// so the first click checks it.
			if (e.RowIndex < 0) return;

			DataGridView dg = (DataGridView)sender;
			DataGridViewCell cel = dg[0, e.RowIndex];

			if (cel.Value == null)
				cel.Value = false;

			cel.Value = !(bool)cel.Value;
		}
		//gets_edited
		private void dataGridView1_CellValueChanged(object sender, DataGridViewCellEventArgs e)
		{
			// Pauses polling while boxes are being changed and restarts it once no row is found
			// checked.
			if (bIamLoading)
			{
				return;
			}
			StopNotificationTimer();
			bool bIamChecking = false;
			//for getting new notifications I don't want to un-check boxes that the user is currently checking
			for (int i = 1; i < dataGridView1.RowCount; i++)
			{
				if (dataGridView1.Rows[i].Cells[0].Value != null)
				{
					if ((bool)dataGridView1.Rows[i].Cells[0].Value == true)
					{
						bIamChecking = true;
					}
				}
            }
			if (!bIamChecking)
			{
				StartNotificationTimer();
			}
		}

		/// <summary>
		/// Attaches a balloon tooltip explaining the Clear button on each hover, with no initial
		/// delay.
		/// </summary>
		private void btnGridClear_MouseHover(object sender, EventArgs e)
        {
			string tipText = "This will clear notifications for all 'checked' Taxpayers. ";
			ToolTip tt = new ToolTip();
			tt.IsBalloon = true;
			tt.InitialDelay = 0;
			tt.ShowAlways = true;
			tt.SetToolTip(this.btnGridClear, tipText);
		}
		#endregion

		public GuestExchange.GuestExchange frmGuestExchange { get; set; }
		private void btnGuestExchange_Click(object sender, EventArgs e)
		{
			CallGuestExchange();
        }

		/// <summary>
		/// Opens a new Guest Exchange form on each click and keeps the latest one in
		/// frmGuestExchange.
		/// </summary>
		private void CallGuestExchange()
		{
			frmGuestExchange = new GuestExchange.GuestExchange("", ApplicationState.frmLanraFen.Handle, null, this);
			frmGuestExchange.CloseButtonVisible = false;
			frmGuestExchange.HideCaptionPin = true;
			frmGuestExchange.HideMaxRestorePin = true;
			frmGuestExchange.HideMinRestorePin = true;
			frmGuestExchange.HideRestorePin = false;
			frmGuestExchange.Text = "BradaTor™ Guest Exchange";
			frmGuestExchange.ShowTabIcon = false;
			frmGuestExchange.CanFloat = true;
			frmGuestExchange.StartPosition = FormStartPosition.CenterParent;
			frmGuestExchange.frmLanraFen = this;
			frmGuestExchange.Show();
		}
		/// <summary>
		/// The help button starts the tour at the Notifications page and hides the top bars while
		/// it shows.
		/// </summary>
		private void button1_Click_1(object sender, EventArgs e)
        {
			ShowOverlay(HelpOverlay.Notifications, false);
		}

		/// <summary>
		/// Asks the portal to send the organizer email to the current client. A reply containing
		/// "organizer email sent", in any case, shows a short notice; any other reply is shown in a
		/// message box.
		/// </summary>
		private void sendOrganizerEmailToolStripMenuItem_Click_1(object sender, EventArgs e)
		{
			ApiOperations.SetBaseApiCall(base.Handle, ApplicationState.BaseApiUrl, ApplicationState.frmLanraFen.oConnect.AccountNumber, ApplicationState.frmLanraFen.oApiGlobals.oUserToken.UserName, ApplicationState.frmLanraFen.oConnect.loggedInPreparer);

			string clientportalname = ApplicationState.frmLanraFen.oConnect.ClientPortalName;
			string reply = ApiOperations.SendOrganizerEmail(clientportalname);
			if (reply.ToLower().Contains("organizer email sent"))
			{
				ApplicationState.frmLanraFen.Notify("Organizer Email Sent", 2000, this);
			}
			else
			{
				MessageBox.Show(reply, "Organizer Email");
			}
		}

		/// <summary>
		/// Fetches the account settings for a domain. The form is passed as object and read
		/// dynamically, so it needs BaseApiUrl, oConnect and oApiGlobals members; a missing one
		/// throws at run time. A zero window handle is given to SetBaseApiCall.
		/// </summary>
		public static AccountSettings LoadAccountSettings(string DomainName, object frmLanraFen)
		{
			dynamic oForm = frmLanraFen;
			ApiOperations.SetBaseApiCall(IntPtr.Zero, oForm.BaseApiUrl, oForm.oConnect.AccountNumber, oForm.oApiGlobals.oUserToken.UserName, oForm.oConnect.loggedInPreparer);

			AccountSettings oAccountReturns = ApiOperations.GetAccountSettings(DomainName);
			return oAccountReturns;
		}

		private void SiteIconConnect_Click(object sender, EventArgs e)
		{
		}

		/// <summary>
		/// Keeps the help buttons near the bottom centre whenever the form is resized.
		/// </summary>
		private void FrmLanraFen_SizeChanged(object sender, EventArgs e)
		{
			setHelpButtonLocation();
		}

		/// <summary>
		/// Places Next 75 px left of centre and 27 px above the form's outer bottom edge, with
		/// Close right beside it. Example: a 1212 × 569 form puts Next at (531, 542) and Close at
		/// (606, 542).
		/// </summary>
		private void setHelpButtonLocation()
		{
			int iTop = this.Size.Height - 27;
			int iLeft = this.Size.Width / 2 - 75;
			Point buttonLocation = new Point(iLeft, iTop);
			NextHelpBTN.Location = buttonLocation;
			buttonLocation.Offset(75, 0);
			CloseHelpBTN.Location = buttonLocation;
		}
    }
}
