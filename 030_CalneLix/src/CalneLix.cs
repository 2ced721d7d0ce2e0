/*
 * Hosts a dock panel that fills the window and loads seven setup forms into it as document tabs.
 * It shows only some of those tabs, based on an access level worked out from the employee list
 * returned by the API. When a tab becomes active, its form reloads its data, and the bIamLoading
 * and bIamClosing flags suppress that reload while tabs are being built or torn down. The
 * constructors must run the steps in this order: store the host object, build the dock panel, load
 * the tabs, apply the access level, then subscribe to the DLLTalk event. Full-window help image
 * panels with Next and Close buttons, and owner-drawn tooltip notifications, sit on top of the
 * tabs.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using WeifenLuo.WinFormsUI.Docking;
using System.Collections.Generic;
using ApiServices;
using MVCWEBAPI.Models;
using ApiServices.Models;

using System.Drawing;
using FrmFeatures = LanraFen.FrmFeatures;
using FrmReports = GuestExchange.FrmReports;

namespace CalneLix
{
    public partial class CalneLix : DockContent
    {
        public LoggedInUserModel oLoggedInUserModel;
        /// <summary>
        /// Holds the tooltip from the most recent Notify call, and each call replaces it;
        /// FormClosing and the Close button dispose it only while it is Active.
        /// </summary>
        public ToolTip NotifySection { get; set; }
        public string exeDir { get; set; }
        public static StudioDockPanel DockPanelMain { get; set; }
        /// <summary>
        /// Assigned in LoadPanelsManually and read by DockPanel1_ActiveContentChanged to reload the
        /// Account tab when it becomes active.
        /// </summary>
        private static FrmAccountSetup frmAccountSetup { get; set; }
        private static FrmEmailSetup frmEmailSetup { get; set; }
        public nint DotNetHandle = IntPtr.Zero;

        public string AccountNumber = "";

        public string BaseApiUrl = "";

        public bool bPortalLoginStatus = false;

        public GlobalsLite oApiGlobals = new GlobalsLite();

        private static FrmReports frmReports { get; set; }
        public static FrmEpayHistory frmEpayHistory { get; set; }
        public static FrmClientSetup frmClientSetup { get; set; }
        private static FrmEmployeeSetup frmEmployeeSetup { get; set; }
        private static FrmFeatures frmFeatures { get; set; }


        /// <summary>
        /// Set true by CloseAllForms so that tab closes do not trigger LoadData in
        /// DockPanel1_ActiveContentChanged; FormClosing sets it back to false once every tab is
        /// closed.
        /// </summary>
        public bool bIamClosing = false;
        /// <summary>
        /// While true, DockPanel1_ActiveContentChanged returns without loading data, so the Show
        /// calls in LoadPanelsManually do not start a data load on each new tab.
        /// </summary>
        private bool bIamLoading = false;

        #region help overlay panels

        /// <summary>
        /// The member order is the order the Next button steps through, because ShowNextHelpPanel
        /// adds 1 to the current value: Account is 0, Reports is 15 and Billing is 16.
        /// </summary>
        public enum HelpOverlay
        {
            Account,
            Account2,
            Account3,
            Account4,
            Email,
            Email2,
            Email3,
            Email4,
            Email5,
            Email6,
            Client,
            Client2,
            Employee,
            Employee2,
            Features,
            Reports,
            Billing
        }

        /// <summary>
        /// Remembers which help panel ShowOverlay() displays, so Next can continue from it.
        /// </summary>
        private HelpOverlay currentHelp = HelpOverlay.Account;

        private void NextHelpButton_Click(object sender, EventArgs e)
        {
            ShowNextHelpPanel();
        }

        private void CloseHelpButton_Click(object sender, EventArgs e)
        {
            HideOverlay();
        }

        /// <summary>
        /// Called by the Close help button, and public so the hosted forms can dismiss the help.
        /// </summary>
        public void HideOverlay()
        {
            HideOverlayPanels();
        }

        /// <summary>
        /// Hides all seventeen help panels and the two help buttons, leaving the tabs and the main
        /// Close button visible.
        /// </summary>
        public void HideOverlayPanels()
        {
            this.AccountHelpPanel.Visible = false;
            this.Account2HelpPanel.Visible = false;
            this.Account3HelpPanel.Visible = false;
            this.Account4HelpPanel.Visible = false;

            this.EmailHelpPanel.Visible = false;
            this.Email2HelpPanel.Visible = false;
            this.Email3HelpPanel.Visible = false;
            this.Email4HelpPanel.Visible = false;
            this.Email5HelpPanel.Visible = false;
            this.Email6HelpPanel.Visible = false;

            this.ClientHelpPanel.Visible = false;
            this.Client2HelpPanel.Visible = false;
            this.EmployeeHelpPanel.Visible = false;
            this.Employee2HelpPanel.Visible = false;
            this.FeaturesHelpPanel.Visible = false;
            this.ReportsHelpPanel.Visible = false;
            this.BillingHelpPanel.Visible = false;

            this.NextHelpButton.Visible = false;
            this.CloseHelpButton.Visible = false;
        }

        /// <summary>
        /// Stores the chosen panel in currentHelp so that a later Next press continues from it.
        /// </summary>
        public void ShowOverlay(HelpOverlay whichHelp)
        {
            this.currentHelp = whichHelp;
            this.ShowOverlay();
        }

        public void ShowOverlay()
        {
            // Email4 is replaced by Email5 before the switch, so this method never shows the
            // Email4 panel; pressing Next on Email3 goes straight to Email5.
            if (this.currentHelp == HelpOverlay.Email4)
            {
                this.currentHelp = HelpOverlay.Email5;
            }
            // Hiding everything first keeps exactly one help panel visible, whichever one was
            // showing before.
            this.HideOverlayPanels();
            // Each help panel is docked Fill at the same position as the dock panel, so
            // BringToFront is needed to lift it above the tabs.
            switch (this.currentHelp)
            {
                case HelpOverlay.Account:
                    this.AccountHelpPanel.Visible = true;
                    this.AccountHelpPanel.BringToFront();
                    break;
                case HelpOverlay.Account2:
                    this.Account2HelpPanel.Visible = true;
                    this.Account2HelpPanel.BringToFront();
                    break;
                case HelpOverlay.Account3:
                    this.Account3HelpPanel.Visible = true;
                    this.Account3HelpPanel.BringToFront();
                    break;
                case HelpOverlay.Account4:
                    this.Account4HelpPanel.Visible = true;
                    this.Account4HelpPanel.BringToFront();
                    break;
                case HelpOverlay.Email:
                    this.EmailHelpPanel.Visible = true;
                    this.EmailHelpPanel.BringToFront();
                    break;
                case HelpOverlay.Email2:
                    this.Email2HelpPanel.Visible = true;
                    this.Email2HelpPanel.BringToFront();
                    break;
                case HelpOverlay.Email3:
                    this.Email3HelpPanel.Visible = true;
                    this.Email3HelpPanel.BringToFront();
                    break;
                case HelpOverlay.Email4:
                    this.Email4HelpPanel.Visible = true;
                    this.Email4HelpPanel.BringToFront();
                    break;
                case HelpOverlay.Email5:
                    this.Email5HelpPanel.Visible = true;
                    this.Email5HelpPanel.BringToFront();
                    break;
                case HelpOverlay.Email6:
                    this.Email6HelpPanel.Visible = true;
                    this.Email6HelpPanel.BringToFront();
                    break;
                case HelpOverlay.Client:
                    this.ClientHelpPanel.Visible = true;
                    this.ClientHelpPanel.BringToFront();
                    break;
                case HelpOverlay.Client2:
                    this.Client2HelpPanel.Visible = true;
                    this.Client2HelpPanel.BringToFront();
                    break;
                case HelpOverlay.Employee:
                    this.EmployeeHelpPanel.Visible = true;
                    this.EmployeeHelpPanel.BringToFront();
                    break;
                case HelpOverlay.Employee2:
                    this.Employee2HelpPanel.Visible = true;
                    this.Employee2HelpPanel.BringToFront();
                    break;
                case HelpOverlay.Features:
                    this.FeaturesHelpPanel.Visible = true;
                    this.FeaturesHelpPanel.BringToFront();
                    break;
                case HelpOverlay.Reports:
                    this.ReportsHelpPanel.Visible = true;
                    this.ReportsHelpPanel.BringToFront();
                    break;
                case HelpOverlay.Billing:
                    this.BillingHelpPanel.Visible = true;
                    this.BillingHelpPanel.BringToFront();
                    break;
            }
            // The help buttons sit inside BottomPanel, so bringing them to front only orders them
            // among that panel's own controls.
            this.NextHelpButton.Visible = true;
            this.CloseHelpButton.Visible = true;
            this.NextHelpButton.BringToFront();
            this.CloseHelpButton.BringToFront();
        }

        /// <summary>
        /// Steps through the enum in declaration order, for example Account3 (2) to Account4 (3),
        /// and wraps from Reports back to Account. Billing is therefore reached only through
        /// ShowOverlay(HelpOverlay.Billing).
        /// </summary>
        public void ShowNextHelpPanel()
        {
            if (this.currentHelp == HelpOverlay.Reports)
            {
                this.currentHelp = HelpOverlay.Account;
            }
            else
            {
                this.currentHelp = (HelpOverlay)(this.currentHelp + 1);
            }
            this.ShowOverlay();
        }

        /// <summary>
        /// The small image button in the bottom bar always starts the help tour at the first
        /// Account panel.
        /// </summary>
        private void HelpTestButton_Click(object sender, EventArgs e)
        {
            ShowOverlay(HelpOverlay.Account);
        }

        #endregion



        /// <summary>
        /// Backing field for DockPanel1; only the property setter should assign it, so the event
        /// subscriptions stay paired with it.
        /// </summary>
        private StudioDockPanel WithEventsField_DockPanel1;
        /// <summary>
        /// The setter unhooks both handlers from the old panel before hooking them to the new one,
        /// so replacing the panel never leaves two subscriptions on one panel.
        /// </summary>
        internal StudioDockPanel DockPanel1
        {
            get { return WithEventsField_DockPanel1; }
            set
            {
                if (WithEventsField_DockPanel1 != null)
                {
                    WithEventsField_DockPanel1.ActiveDocumentChanged -= DockPanel1_ActiveContentChanged;
                    WithEventsField_DockPanel1.DockTopResized -= DockPanel1_DockTopResized;
                }
                WithEventsField_DockPanel1 = value;
                if (WithEventsField_DockPanel1 != null)
                {
                    WithEventsField_DockPanel1.ActiveDocumentChanged += DockPanel1_ActiveContentChanged;
                    WithEventsField_DockPanel1.DockTopResized += DockPanel1_DockTopResized;
                }
            }
        }


        /// <summary>
        /// Must run before LoadPanelsManually, because every tab form is shown into DockPanel1. The
        /// panel uses single-document tabs, blocks user docking and nesting, and floats windows at
        /// 900 by 900 820.
        /// </summary>
        public void GetNewDockPanel()
        {
            System.Drawing.Size sizeFloat = new Size(900, 820);
            this.SuspendLayout();
            this.DockPanel1 = new WeifenLuo.WinFormsUI.Docking.StudioDockPanel();
            WeifenLuo.WinFormsUI.Docking.StudioDockPanel dk = this.DockPanel1;
            dk.Parent = this;
            dk.Dock = DockStyle.Fill;
            // WinForms docks controls in reverse z-order, so bringing this Fill control to front
            // makes it dock last and take only the space above the bottom-docked BottomPanel.
            dk.BringToFront();
            dk.AllowEndUserDocking = false;
            dk.DefaultFloatWindowSize = sizeFloat;
            dk.DocumentStyle = DocumentStyle.DockingSdi;
            dk.AllowEndUserNestedDocking = false;
            this.ResumeLayout();
            // Static, so it points to the dock panel of the CalneLix built last.
            CalneLix.DockPanelMain = this.DockPanel1;
        }

        //this populates the dockpanel with the tool windows
        public void LoadPanelsManually(bool bNew)
        {
            // Creates the tabs in the order Account, Email, Clients, Employees, Connect Features,
            // Reports, Billing, passing each form the host object and this window. If any step
            // throws, the remaining forms are not created and their static fields keep their
            // earlier values.
            try
            {
                bIamLoading = true;
                FrmAccountSetup frmAccountSetupIn = new FrmAccountSetup(frmLanraFen, this);
                frmAccountSetupIn.CloseButtonVisible = false;
                frmAccountSetupIn.ShowTabIcon = false;
                frmAccountSetupIn.HideCaptionPin = false;
                // This Text becomes the tab text, which DockPanel1_ActiveContentChanged and
                // ShowTabsBasedOnAccessLevel match in lower case, so renaming a tab means updating
                // both of them.
                frmAccountSetupIn.Text = "Account";
                // Pane exists only after the form has been shown in the dock panel, so
                // AllowDockDragAndDrop is set after this call.
                frmAccountSetupIn.Show(DockPanel1, DockState.Document);
                frmAccountSetupIn.Pane.AllowDockDragAndDrop = false;
                frmAccountSetupIn.AutoHidePortion = 0.25;
                frmAccountSetupIn.IsHidden = false;
                frmAccountSetupIn.IsFloat = false;
                // The static fields are shared by all CalneLix instances, so the handlers below
                // call the forms of the window loaded most recently.
                frmAccountSetup = frmAccountSetupIn;
                //end account screen code

                FrmEmailSetup frmEmailSetupIn = new FrmEmailSetup(frmLanraFen, this);
                frmEmailSetupIn.CloseButtonVisible = false;
                frmEmailSetupIn.ShowTabIcon = false;
                frmEmailSetupIn.HideCaptionPin = false;
                frmEmailSetupIn.Text = "Email";
                frmEmailSetupIn.Show(DockPanel1, DockState.Document);
                frmEmailSetupIn.Pane.AllowDockDragAndDrop = false;
                frmEmailSetupIn.AutoHidePortion = 0.25;
                frmEmailSetupIn.IsHidden = false;
                frmEmailSetupIn.IsFloat = false;
                frmEmailSetup = frmEmailSetupIn;
                //end email screen code

                FrmClientSetup frmClientSetupIn = new FrmClientSetup(frmLanraFen, this);
                //set some attributes of each form as it is created
                frmClientSetupIn.CloseButtonVisible = false;
                frmClientSetupIn.ShowTabIcon = false;
                frmClientSetupIn.HideCaptionPin = false;
                frmClientSetupIn.Text = "Clients";
                frmClientSetupIn.Show(DockPanel1, DockState.Document);
                frmClientSetupIn.Pane.AllowDockDragAndDrop = false;
                frmClientSetupIn.AutoHidePortion = 0.25;
                frmClientSetupIn.IsHidden = false;
                frmClientSetupIn.IsFloat = false;
                frmClientSetup = frmClientSetupIn;

                FrmEmployeeSetup frmEmployeeSetupIn = new FrmEmployeeSetup(frmLanraFen, this);
                //set some attributes of each form as it is created
                frmEmployeeSetupIn.CloseButtonVisible = false;
                frmEmployeeSetupIn.ShowTabIcon = false;
                frmEmployeeSetupIn.HideCaptionPin = false;
                frmEmployeeSetupIn.Text = "Employees";
                frmEmployeeSetupIn.Show(DockPanel1, DockState.Document);
                frmEmployeeSetupIn.Pane.AllowDockDragAndDrop = false;
                frmEmployeeSetupIn.AutoHidePortion = 0.25;
                frmEmployeeSetupIn.IsHidden = false;
                frmEmployeeSetupIn.IsFloat = false;
                frmEmployeeSetup = frmEmployeeSetupIn;

                FrmFeatures frmFeaturesIn = new FrmFeatures(frmLanraFen, this);
                //set some attributes of each form as it is created
                frmFeaturesIn.CloseButtonVisible = false;
                frmFeaturesIn.ShowTabIcon = false;
                frmFeaturesIn.HideCaptionPin = false;
                // Matched as "connect features" when the tab is activated and by
                // Contains("connect") when tabs are hidden by access level.
                frmFeaturesIn.Text = "Connect Features";
                frmFeaturesIn.Show(DockPanel1, DockState.Document);
                frmFeaturesIn.Pane.AllowDockDragAndDrop = false;
                frmFeaturesIn.AutoHidePortion = 0.25;
                frmFeaturesIn.IsHidden = false;
                frmFeaturesIn.IsFloat = false;
                frmFeatures = frmFeaturesIn;

                FrmReports frmReportsIn = new FrmReports(frmLanraFen, this);
                //set some attributes of each form as it is created
                frmReportsIn.CloseButtonVisible = false;
                frmReportsIn.ShowTabIcon = false;
                frmReportsIn.HideCaptionPin = false;
                frmReportsIn.Text = "Reports";
                frmReportsIn.Show(DockPanel1, DockState.Document);
                frmReportsIn.Pane.AllowDockDragAndDrop = false;
                frmReportsIn.AutoHidePortion = 0.25;
                frmReportsIn.IsHidden = false;
                frmReportsIn.IsFloat = false;
                frmReports = frmReportsIn;

                FrmEpayHistory frmEpayHistoryIn = new FrmEpayHistory(frmLanraFen, this);
                //set some attributes of each form as it is created
                frmEpayHistoryIn.CloseButtonVisible = false;
                frmEpayHistoryIn.ShowTabIcon = false;
                frmEpayHistoryIn.HideCaptionPin = false;
                // The Billing tab is not among the tabs ShowTabsBasedOnAccessLevel looks up, so
                // its visibility is never changed by the access level.
                frmEpayHistoryIn.Text = "Billing";
                frmEpayHistoryIn.Show(DockPanel1, DockState.Document);
                frmEpayHistoryIn.Pane.AllowDockDragAndDrop = false;
                frmEpayHistoryIn.AutoHidePortion = 0.25;
                frmEpayHistoryIn.IsHidden = false;
                frmEpayHistoryIn.IsFloat = false;
                frmEpayHistory = frmEpayHistoryIn;

                // Cleared here on success and again in the catch, so a failed load does not keep
                // suppressing tab reloads.
                bIamLoading = false;
            }
            catch (Exception ex)
            {
                // Includes the stack trace in the message only when one is present.
                if (!string.IsNullOrEmpty(ex.StackTrace))
                {
                    MessageBox.Show("LoadPanelsManually error:\n\n count: " + ex.Message + "\n stack: " + ex.StackTrace + "\n ");
                }
                else
                {
                    MessageBox.Show("LoadPanelsManually error:\n\n count: " + ex.Message + "\n  ");
                }
                bIamLoading = false;
            }
        }


        /// <summary>
        /// Picks the form to reload by the active tab's lower-cased text. The Reports, Clients and
        /// Billing tabs get the argument "client", and tab texts not listed here do nothing.
        /// </summary>
        private void DockPanel1_ActiveContentChanged(object sender, EventArgs e)
        {
            if (DockPanel1.ActiveDocument != null)
            {
                if (bIamLoading || bIamClosing)
                    return;
                switch (DockPanel1.ActiveDocument.DockHandler.TabText.ToLower())
                {
                    case "account":
                        // Only this case checks its form for null before calling LoadData.
                        if (frmAccountSetup != null)
                            frmAccountSetup.LoadData();
                        break;
                    case "email":
                        frmEmailSetup.LoadData();

                        break;
                    case "reports":
                        frmReports.LoadData("client");
                        break;
                    case "employees":
                        frmEmployeeSetup.LoadData();
                        break;
                    case "clients":
                        frmClientSetup.LoadData("client");
                        break;
                    case "billing":
                        frmEpayHistory.LoadData("client");
                        break;
                    case "connect features":
                        frmFeatures.LoadData();
                        break;
                }
            }

        }

        /// <summary>
        /// Attached through the DockPanel1 setter and has no body.
        /// </summary>
        private void DockPanel1_DockTopResized(object sender, EventArgs e)
        {
        }



        /// <summary>
        /// Matches on the form's runtime type name rather than on its tab text. Errors are reported
        /// in two message boxes, one with the message and one with the stack trace.
        /// </summary>
        public void ShowTabScreen(string TabScreenName)
        {
            try
            {
                // Walks from the last content back and stops at the first whose full type name,
                // namespace included, equals TabScreenName, for example
                // "CalneLix.FrmClientSetup". No match does nothing.
                for (int i = DockPanel1.Contents.Count - 1; i >= 0; i += -1)
                {
                    DockContent content = (DockContent)DockPanel1.Contents[i];
                    if (content.GetType().ToString() == TabScreenName)
                    {
                        // Makes the tab the active one in its pane; outside loading and closing,
                        // this raises ActiveDocumentChanged, which reloads that tab's data.
                        content.DockHandler.Pane.ActiveContent = content;
                        content.Show();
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

        /// <summary>
        /// Holds "primary", "admin" or "preparer" as returned by GetAccessLevel.
        /// </summary>
        public string sAccessLevel { get; set; }

        /// <summary>
        /// Declared dynamic, so every member used on it is resolved at run time; a member the host
        /// object lacks throws when that line is reached.
        /// </summary>
        public dynamic frmLanraFen { get; set; }

        /// <summary>
        /// Each Single call throws if no tab text, or more than one, contains its word, for example
        /// "connect" matches only "Connect Features". The catch then shows the error and no
        /// visibility is changed after the throw.
        /// </summary>
        public void ShowTabsBasedOnAccessLevel()
        {
            try
            {
                sAccessLevel = GetAccessLevel((string)frmLanraFen.oApiGlobals.LoggedInUserUserName);

                var frmAccountSetup = DockPanel1.Contents.Single(s => s.DockHandler.TabText.ToString().ToLower().Contains("account"));
                var frmEmailSetup = DockPanel1.Contents.Single(s => s.DockHandler.TabText.ToString().ToLower().Contains("email"));
                var frmClientSetup = DockPanel1.Contents.Single(s => s.DockHandler.TabText.ToString().ToLower().Contains("clients"));
                var frmEmployeeSetup = DockPanel1.Contents.Single(s => s.DockHandler.TabText.ToString().ToLower().Contains("employees"));
                var frmFeatures = DockPanel1.Contents.Single(s => s.DockHandler.TabText.ToString().ToLower().Contains("connect"));
                var frmReports = DockPanel1.Contents.Single(s => s.DockHandler.TabText.ToString().ToLower().Contains("reports"));

                // A preparer sees only the Clients and Employees tabs and starts on Clients;
                // primary and admin users see all six looked-up tabs and start on Account.
                if (sAccessLevel == "preparer")
                {
                    frmAccountSetup.DockHandler.IsHidden = true;
                    frmEmailSetup.DockHandler.IsHidden = true;
                    frmClientSetup.DockHandler.IsHidden = false;
                    frmEmployeeSetup.DockHandler.IsHidden = false;
                    frmFeatures.DockHandler.IsHidden = true;
                    frmReports.DockHandler.IsHidden = true;
                    // ShowTabScreen compares namespace-qualified type names, so the aliased forms
                    // would need "LanraFen.FrmFeatures" or "GuestExchange.FrmReports" rather than
                    // the CalneLix namespace.
                    ShowTabScreen("CalneLix.FrmClientSetup");
                }
                else
                {
                    frmAccountSetup.DockHandler.IsHidden = false;
                    frmEmailSetup.DockHandler.IsHidden = false;
                    frmClientSetup.DockHandler.IsHidden = false;
                    frmEmployeeSetup.DockHandler.IsHidden = false;
                    frmFeatures.DockHandler.IsHidden = false;
                    frmReports.DockHandler.IsHidden = false;
                    ShowTabScreen("CalneLix.FrmAccountSetup");
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
                MessageBox.Show("Stack Trace: " + Environment.NewLine + ex.StackTrace);
            }
        }

        /// <summary>
        /// Falls back to "preparer" when the list is null, the login is missing, or neither lookup
        /// matches. Primary wins over admin: an entry with AccessLevelID "Primary Admin" and a
        /// matching login gives "primary", while "Admin" gives "admin".
        /// </summary>
        private string GetAccessLevel(string LoginID)
        {
            string sAccessLevelOut = "preparer";
            string TempUser = frmLanraFen.oApiGlobals.LoggedInUserDomainName;

            // Runs before the employee list request, with every argument read from the host object
            // through late binding.
            ApiServices.ApiOperations.SetBaseApiCall(
                        frmLanraFen.Handle,
                        frmLanraFen.BaseApiUrl,
                        frmLanraFen.oConnect.AccountNumber,
                        frmLanraFen.oApiGlobals.oUserToken.UserName,
                        frmLanraFen.oConnect.loggedInPreparer);

            // The list is requested by the logged-in user's domain name, while the entries are
            // matched by the LoginID passed in.
            List<EmployeeListSetup> employee = ApiServices.ApiOperations.GetEmployeeListSetup(TempUser, "");
            EmployeeListSetup LoggedInEmployee = null;
            EmployeeListSetup LoggedInEmployeeAdmin = null;
            EmployeeListSetup LoggedInEmployeePreparer = null;
            if (employee != null)
            {
                // Access levels are matched by substring in lower case and logins are compared
                // ignoring case, so "PRIMARY" and "Primary Owner" both count as primary.
                LoggedInEmployee = employee.FirstOrDefault(s => s.AccessLevelID.ToLower().Contains("primary") && s.LoginID.ToLower() == LoginID.ToLower());
                LoggedInEmployeeAdmin = employee.FirstOrDefault(s => !s.AccessLevelID.ToLower().Contains("primary") && s.AccessLevelID.ToLower().Contains("admin") && string.Equals(s.LoginID, LoginID, StringComparison.OrdinalIgnoreCase));
                LoggedInEmployeePreparer = employee.FirstOrDefault(s => s.AccessLevelID.ToLower().Contains("preparer") && s.LoginID.ToLower() == LoginID.ToLower());
            }
            if (LoggedInEmployee != null)
            {
                //'User is primary
                sAccessLevelOut = "primary";
            }
            else if (LoggedInEmployeeAdmin != null)
            {
                //'User is admin
                sAccessLevelOut = "admin";
            }
            else
            {
                //'User is preparer
                sAccessLevelOut = "preparer";
            }

            return sAccessLevelOut;
        }

        /// <summary>
        /// Closing order: dispose the notification tooltip, close every tab, then remove the
        /// DLLTalk handler so this closed window no longer receives alerts.
        /// </summary>
        private void CalneLix_FormClosing(object sender, FormClosingEventArgs e)
        {
            //dispose of the notify
            if (NotifySection != null)
            {
                if (NotifySection.Active)
                {
                    NotifySection.Active = false;
                    NotifySection.Dispose();
                }
            }
            CloseAllForms();
            ObroLin.DLLTalk.RaiseEvent -= this.DLLTalkAlert;
            bIamClosing = false;
        }

        /// <summary>
        /// Always closes the first remaining tab, relying on each Close removing that content from
        /// Contents so the loop reaches zero. It then clears the host's reference to this window.
        /// </summary>
        public void CloseAllForms()
        {
            try
            {
                // Set before closing any tab, because each close can change the active document
                // and would otherwise reload data in a form that is being torn down.
                bIamClosing = true;
                while (DockPanel1.Contents.Count > 0)
                {
                    DockContent frm = (DockContent)DockPanel1.Contents[0];
                    frm.Close();
                }
                // Late-bound: the host object must expose frmCalneLix, otherwise the binder
                // throws and the catch shows it.
                frmLanraFen.frmCalneLix = null;
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.ToString());
            }
        }

        /// <summary>
        /// Handler for the main Close button; Close then raises FormClosing, which closes all the
        /// tabs.
        /// </summary>
        private void button1_Click(object sender, EventArgs e)
        {
            //dispose of the notify
            if (NotifySection != null)
            {
                if (NotifySection.Active)
                {
                    NotifySection.Active = false;
                    NotifySection.Dispose();
                }
            }
            this.Close();
        }

        /// <summary>
        /// Centres the tooltip horizontally over this form, 100 pixels above its bottom. For a
        /// 896-wide form and text measuring 300 pixels, x = (896 - (300 + 2*50)) / 2 = 248, and the
        /// tip is shown for duration milliseconds.
        /// </summary>
        public void Notify(string msg, int duration)
        {
            notifyInfo ntInfo = new notifyInfo();
            ntInfo.ttText = msg;
            ntInfo.ttFont = new Font("Helvetica", 22f);
            ntInfo.ttTextLoc = 50;
            ntInfo.ttSize = TextRenderer.MeasureText(ntInfo.ttText, ntInfo.ttFont);
            NotifySection = new ToolTip();
            NotifySection.BackColor = SystemColors.ControlDarkDark;
            NotifySection.OwnerDraw = true;
            NotifySection.Draw += NotifySection_Draw;
            NotifySection.Popup += NotifySection_Popup;
            NotifySection.Tag = ntInfo;

            // Reads back the same notifyInfo just stored in Tag, which is the object the Draw and
            // Popup handlers also read.
            notifyInfo info = (notifyInfo)NotifySection.Tag;
            NotifySection.Show(ntInfo.ttText, this, ((this.Width - (ntInfo.ttSize.Width + (info.ttTextLoc * 2))) / 2), this.Height - 100, duration);
        }

        /// <summary>
        /// Same as the other overload, but the tooltip is positioned over ControlIn, whose Width
        /// and Height are resolved at run time, and the font is different.
        /// </summary>
        public void Notify(string msg, int duration, dynamic ControlIn)
        {
            notifyInfo ntInfo = new notifyInfo();
            ntInfo.ttText = msg;
            ntInfo.ttFont = new Font("Microsoft Sans Serif", 22f);
            ntInfo.ttTextLoc = 50;
            ntInfo.ttSize = TextRenderer.MeasureText(ntInfo.ttText, ntInfo.ttFont);
            NotifySection = new ToolTip();
            NotifySection.BackColor = SystemColors.ControlDarkDark;
            NotifySection.OwnerDraw = true;
            NotifySection.Draw += NotifySection_Draw;
            NotifySection.Popup += NotifySection_Popup;
            NotifySection.Tag = ntInfo;

            notifyInfo info = (notifyInfo)NotifySection.Tag;
            NotifySection.Show(ntInfo.ttText, ControlIn, ((ControlIn.Width - (ntInfo.ttSize.Width + (info.ttTextLoc * 2))) / 2), ControlIn.Height - 100, duration);
        }

        /// <summary>
        /// Because OwnerDraw is on, this handler paints the whole tip: a nearly opaque (alpha 240)
        /// dark fill, then the text in a light colour at x = ttTextLoc, y = 5.
        /// </summary>
        private void NotifySection_Draw(Object sender, DrawToolTipEventArgs e)
        {
            notifyInfo info = (notifyInfo)NotifySection.Tag;

            e.Graphics.FillRectangle(new SolidBrush(Color.FromArgb(240, SystemColors.ControlDarkDark)), e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height);
            e.Graphics.DrawString(e.ToolTipText, info.ttFont, new SolidBrush(SystemColors.ControlLightLight), new Point((int)info.ttTextLoc, 5));
        }

        /// <summary>
        /// Sizes the tip to the measured text plus 50 pixels of padding on each side and 10 extra
        /// in height, so 300x34 text gives a 400x44 tip, the same width Notify uses for centring.
        /// </summary>
        private void NotifySection_Popup(Object sender, PopupEventArgs e)
        {
            notifyInfo info = (notifyInfo)NotifySection.Tag;
            e.ToolTipSize = new Size(info.ttSize.Width + (info.ttTextLoc * 2), (info.ttSize.Height + 10));
        }



        /// <summary>
        /// Only builds the designer controls; it creates no dock panel, tabs or event subscription.
        /// </summary>
        public CalneLix()
        {
            InitializeComponent();
        }

        /// <summary>
        /// The host is stored first because LoadPanelsManually passes it to every form and
        /// GetAccessLevel reads from it. Any failure is shown in a message box and leaves the
        /// window partly built.
        /// </summary>
        public CalneLix(string baseApiUrl, nint MainHandle, LoggedInUserModel loggedInUserModel, object frmLanraFenIn)
        {
            InitializeComponent();

            try
            {
                frmLanraFen = frmLanraFenIn;
                DotNetHandle = MainHandle;
                BaseApiUrl = baseApiUrl;
                oLoggedInUserModel = loggedInUserModel;

                GetNewDockPanel();
                LoadPanelsManually(true);
                ShowTabsBasedOnAccessLevel();
                TurnOnDLLTrigger();
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }

        }

        /// <summary>
        /// After the normal setup, switches to the Billing tab and fills its search box with
        /// gotoUserName, using the static frmEpayHistory that LoadPanelsManually just assigned.
        /// </summary>
        public CalneLix(string baseApiUrl, nint MainHandle, LoggedInUserModel loggedInUserModel, object frmLanraFenIn, string gotoUserName)
        {
            InitializeComponent();

            try
            {
                frmLanraFen = frmLanraFenIn;
                DotNetHandle = MainHandle;
                BaseApiUrl = baseApiUrl;
                oLoggedInUserModel = loggedInUserModel;

                GetNewDockPanel();
                LoadPanelsManually(true);
                ShowTabsBasedOnAccessLevel();
                TurnOnDLLTrigger();
                ShowTabScreen("CalneLix.FrmEpayHistory");
                frmEpayHistory.setTextSearch(gotoUserName);
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }

        }

        /// <summary>
        /// Lets an already open window jump to the Billing tab and search for a user without being
        /// rebuilt.
        /// </summary>
        public void GotoEpayHistoryTab(string gotoUserName)
        {
            try
            {
                ShowTabScreen("CalneLix.FrmEpayHistory");
                frmEpayHistory.setTextSearch(gotoUserName);
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }

        /// <summary>
        /// Each call adds another subscription, while FormClosing removes only one, so it is called
        /// once per constructor.
        /// </summary>
        public void TurnOnDLLTrigger()
        {
            ObroLin.DLLTalk.RaiseEvent += this.DLLTalkAlert;
        }

        /// <summary>
        /// Closes this window only when the first statement contains "topmenu" and the second
        /// contains "close", both compared with case; any other alert is ignored.
        /// </summary>
        public void DLLTalkAlert(object sender, ObroLin.MyCustomEvent e)
        {
            string Triggerin = e.MyStatement;
            string Triggerin2 = e.MyStatement2;
            if (Triggerin.Contains("topmenu"))
            {
                if (Triggerin2.Contains("close"))
                {
                    this.Close();
                }
            }
        }

        /// <summary>
        /// Subscribed in the designer; has no body.
        /// </summary>
        private void CalneLix_Resize(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// KeyPreview routes keys from child controls here too, but the F11 branch does nothing.
        /// </summary>
        private void CalneLix_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.F11)
            {
            }
        }

    }
}
