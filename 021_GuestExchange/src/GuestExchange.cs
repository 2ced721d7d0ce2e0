/*
 * Hosts a docked window that builds its own StudioDockPanel at run time and fills it with four tab
 * documents: a new outgoing form, incoming and outgoing file summaries, and settings. The full
 * constructor runs these steps in order: build the dock panel, load the tabs, activate the new
 * outgoing tab, then listen for DLLTalk messages. Whenever a tab becomes active its data is
 * reloaded, except while the flags bIamLoading or bIamClosing are set. Full-window help image
 * panels can be paged through as an overlay. Short messages appear as owner-drawn tooltips near
 * the bottom of the window.
 */
using ApiServices.Models;
using CalneLix;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using System.IO;
using WeifenLuo.WinFormsUI.Docking;
using ObroLin;
namespace GuestExchange
{
    public class GuestExchange : WeifenLuo.WinFormsUI.Docking.DockContent
    {
        public string exeDir { get; set; }
        private ToolTip NotifySection;
        public IntPtr DotNetHandle = IntPtr.Zero;
        public LoggedInUserModel oLoggedInUserModel;
        public string AccountNumber = "";
        public string BaseApiUrl = "";
        public bool bPortalLoginStatus = false;
        public GlobalsLite oApiGlobals = new GlobalsLite();

        /// <summary>
        /// Static, so every GuestExchange instance shares it. GetNewDockPanel sets it to the newest
        /// panel.
        /// </summary>
        public static WeifenLuo.WinFormsUI.Docking.StudioDockPanel DockPanelMain { get; set; }
        /// <summary>
        /// The tab forms are also static and are replaced by each call to LoadPanelsManually. A
        /// second instance would therefore redirect the reload handler of the first one to the
        /// newer forms.
        /// </summary>
        static FrmGESettings frmGESettings { get; set; }
        static FrmReports frmReports { get; set; }
        static FrmOutgoing frmOutgoing { get; set; }
        static FrmIncoming frmIncoming { get; set; }
        static FrmNewOutgoing frmNewOutgoing { get; set; }
        /// <summary>
        /// Held as dynamic and passed unchanged into each tab form's constructor. No member is
        /// called on it here.
        /// </summary>
        public dynamic frmLanraFen { get; set; }
        /// <summary>
        /// Set for the whole of CloseAllForms. While set, tab activations caused by closing
        /// documents do not trigger LoadData.
        /// </summary>
        bool bIamClosing = false;
        /// <summary>
        /// True only while LoadPanelsManually adds the tabs, so that activations caused by each
        /// Show call do not load data early.
        /// </summary>
        bool bIamLoading = false;

        private System.ComponentModel.IContainer components = null;
        private Panel panel1;
        private Button CloseBTN;
        private Panel Incoming1Help;
        private Panel Incoming2Help;
        private Panel Outgoing1Help;
        private Button HelpTestButton;
        private Panel Outgoing2Help;
        private Panel OutgoingSummary1Help;
        private Panel OutgoingSummary2Help;
        private Panel SettingsHelp;
        private Button CloseHelpButton;
        private Button NextHelpButton;

        /// <summary>
        /// Index into the help sequence. ShowOverlay() displays this value, and ShowNextHelpPanel
        /// advances it.
        /// </summary>
        private HelpOverlay currentHelp = HelpOverlay.Outgoing1;
        /// <summary>
        /// The declaration order is the order of the help walkthrough, because ShowNextHelpPanel
        /// steps by adding 1 to the integer value. Inserting or reordering members changes the
        /// sequence, and Settings must stay last for the wrap-around to work.
        /// </summary>
        public enum HelpOverlay
        {
            Outgoing1,
            Outgoing2,
            Incoming1,
            Incoming2,
            OutgoingSummary1,
            OutgoingSummary2,
            Settings
        }

        private void NextHelpButton_Click(object sender, EventArgs e)
        {
            ShowNextHelpPanel();
        }

        private void CloseHelpButton_Click(object sender, EventArgs e)
        {
            HideOverlay();
        }
        public void HideOverlay()
        {
            HideOverlayPanels();
        }
        /// <summary>
        /// Hides all seven help panels and both help buttons. ShowOverlay calls it first, so at
        /// most one panel is visible at a time.
        /// </summary>
        public void HideOverlayPanels()
        {
            Incoming1Help.Visible = false;
            Incoming2Help.Visible = false;
            Outgoing1Help.Visible = false;
            Outgoing2Help.Visible = false;
            OutgoingSummary1Help.Visible = false;
            OutgoingSummary2Help.Visible = false;
            SettingsHelp.Visible = false;
            NextHelpButton.Visible = false;
            CloseHelpButton.Visible = false;
        }
        public void ShowOverlay(HelpOverlay whichHelp)
        {
            currentHelp = whichHelp;
            ShowOverlay();
        }
        /// <summary>
        /// The help panels are docked Fill and start hidden. BringToFront puts the chosen one above
        /// the dock panel, which GetNewDockPanel also brought to the front. The Next and Close
        /// buttons are raised last, after the panel.
        /// </summary>
        public void ShowOverlay()
        {
            Point nextHelpButtonPosition = new Point(360, 65);
            Point closeHelpButtonPosition = new Point(600, 0);
            HideOverlayPanels();
            switch (currentHelp)
            {
                case HelpOverlay.Incoming1:
                    Incoming1Help.Visible = true;
                    Incoming1Help.BringToFront();
                    break;
                case HelpOverlay.Incoming2:
                    Incoming2Help.Visible = true;
                    Incoming2Help.BringToFront();
                    break;
                case HelpOverlay.Outgoing1:
                    Outgoing1Help.Visible = true;
                    Outgoing1Help.BringToFront();
                    break;
                case HelpOverlay.Outgoing2:
                    Outgoing2Help.Visible = true;
                    Outgoing2Help.BringToFront();
                    break;
                case HelpOverlay.OutgoingSummary1:
                    OutgoingSummary1Help.Visible = true;
                    OutgoingSummary1Help.BringToFront();
                    break;
                case HelpOverlay.OutgoingSummary2:
                    OutgoingSummary2Help.Visible = true;
                    OutgoingSummary2Help.BringToFront();
                    break;
                case HelpOverlay.Settings:
                    SettingsHelp.Visible = true;
                    SettingsHelp.BringToFront();
                    break;
            }

            NextHelpButton.Visible = true;
            CloseHelpButton.Visible = true;

            NextHelpButton.BringToFront();
            CloseHelpButton.BringToFront();
        }

        /// <summary>
        /// Steps through the enum order and wraps from Settings back to Outgoing1. For example,
        /// Outgoing2 (1) becomes Incoming1 (2), and Settings (6) becomes Outgoing1 (0).
        /// </summary>
        public void ShowNextHelpPanel()
        {
            if (currentHelp == HelpOverlay.Settings)
            {
                currentHelp = HelpOverlay.Outgoing1;
            }
            else
            {
                currentHelp = (HelpOverlay)((int)currentHelp + 1);
            }
            ShowOverlay();
        }

        private void HelpTestButton_Click(object sender, EventArgs e)
        {
            ShowOverlay(HelpOverlay.Outgoing1);
        }

        public GuestExchange()
        {
            InitializeComponent();
        }
        /// <summary>
        /// Every step after InitializeComponent is inside one try block. If any step throws, the
        /// remaining steps are skipped and only the message is shown. For example, if loading the
        /// tabs fails, no DLLTalk handler is attached.
        /// </summary>
        public GuestExchange(string baseApiUrl, IntPtr MainHandle, LoggedInUserModel loggedInUserModel, dynamic frmLanraFenIn)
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
                ShowTabScreen("GuestExchange.FrmNewOutgoing");
                TurnOnDLLTrigger();
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }
        /// <summary>
        /// RaiseEvent is reached through the type, not an instance. Only the matching removal in
        /// GuestExchange_FormClosing detaches this window from it.
        /// </summary>
        public void TurnOnDLLTrigger()
        {
            DLLTalk.RaiseEvent += DLLTalkAlert;
        }
        /// <summary>
        /// Closes the window only when the first statement contains "topmenu" and the second
        /// contains "close". These are ordinal, case-sensitive substring checks, so other wording
        /// is ignored.
        /// </summary>
        public void DLLTalkAlert(object sender, MyCustomEvent e)
        {
            string statement1 = e.MyStatement;
            string statement2 = e.MyStatement2;

            if (statement1.Contains("topmenu"))
            {
                if (statement2.Contains("close"))
                {
                    Close();
                }
            }
        }

        private WeifenLuo.WinFormsUI.Docking.StudioDockPanel withEventsField_DockPanel1;
        /// <summary>
        /// Detaches both handlers from the old panel before attaching them to the new one.
        /// Replacing the panel therefore never leaves duplicate subscriptions or a previous panel
        /// still driving the reload logic.
        /// </summary>
        internal WeifenLuo.WinFormsUI.Docking.StudioDockPanel DockPanel1
        {
            get { return withEventsField_DockPanel1; }
            set
            {
                if (withEventsField_DockPanel1 != null)
                {
                    withEventsField_DockPanel1.ActiveDocumentChanged -= DockPanel1_ActiveContentChanged;
                    withEventsField_DockPanel1.DockTopResized -= DockPanel1_DockTopResized;
                }
                withEventsField_DockPanel1 = value;
                if (withEventsField_DockPanel1 != null)
                {
                    withEventsField_DockPanel1.ActiveDocumentChanged += DockPanel1_ActiveContentChanged;
                    withEventsField_DockPanel1.DockTopResized += DockPanel1_DockTopResized;
                }
            }
        }
        /// <summary>
        /// The panel is created in code and parented after InitializeComponent. BringToFront makes
        /// it dock last and fill the space above the bottom button bar. DockingSdi with end-user
        /// docking turned off keeps the tabs fixed in place.
        /// </summary>
        public void GetNewDockPanel()
        {

            Size FloatWindowSize = new Size(900, 820);
            SuspendLayout();

            DockPanel1 = new WeifenLuo.WinFormsUI.Docking.StudioDockPanel();
            DockPanel1.Parent = this;
            DockPanel1.Dock = DockStyle.Fill;
            DockPanel1.BringToFront();
            DockPanel1.AllowEndUserDocking = false;
            DockPanel1.DefaultFloatWindowSize = FloatWindowSize;
            DockPanel1.DocumentStyle = WeifenLuo.WinFormsUI.Docking.DocumentStyle.DockingSdi;
            DockPanel1.AllowEndUserNestedDocking = false;

            ResumeLayout();

            DockPanelMain = DockPanel1;
        }

        /// <summary>
        /// Each form is shown into DockPanel1 before its Pane is touched, because the pane exists
        /// only after Show. Any exception stops loading the remaining tabs, but the catch still
        /// clears bIamLoading so that later activations reload normally.
        /// </summary>
        public void LoadPanelsManually(bool bNew)
        {
            try
            {
                bIamLoading = true;

                frmNewOutgoing = new FrmNewOutgoing(frmLanraFen, this);
                frmNewOutgoing.CloseButtonVisible = false;
                frmNewOutgoing.ShowTabIcon = false;
                frmNewOutgoing.HideCaptionPin = false;
                frmNewOutgoing.Text = "New Outgoing";
                frmNewOutgoing.Show(DockPanel1, DockState.Document);
                frmNewOutgoing.Pane.AllowDockDragAndDrop = false;
                frmNewOutgoing.AutoHidePortion = 0.25;
                frmNewOutgoing.IsHidden = false;
                frmNewOutgoing.IsFloat = false;

                frmIncoming = new FrmIncoming(frmLanraFen, this);
                frmIncoming.CloseButtonVisible = false;
                frmIncoming.ShowTabIcon = false;
                frmIncoming.HideCaptionPin = false;
                frmIncoming.Text = "Incoming File Summary";
                frmIncoming.Show(DockPanel1, DockState.Document);
                frmIncoming.Pane.AllowDockDragAndDrop = false;
                frmIncoming.AutoHidePortion = 0.25;
                frmIncoming.IsHidden = false;
                frmIncoming.IsFloat = false;

                frmOutgoing = new FrmOutgoing(frmLanraFen, this);
                frmOutgoing.CloseButtonVisible = false;
                frmOutgoing.ShowTabIcon = false;
                frmOutgoing.HideCaptionPin = false;
                frmOutgoing.Text = "Outgoing File Summary";
                frmOutgoing.Show(DockPanel1, DockState.Document);
                frmOutgoing.Pane.AllowDockDragAndDrop = false;
                frmOutgoing.AutoHidePortion = 0.25;
                frmOutgoing.IsHidden = false;
                frmOutgoing.IsFloat = false;

                frmGESettings = new FrmGESettings(frmLanraFen, this);
                frmGESettings.CloseButtonVisible = false;
                frmGESettings.ShowTabIcon = false;
                frmGESettings.HideCaptionPin = false;
                frmGESettings.Text = "Settings";
                frmGESettings.Show(DockPanel1, DockState.Document);
                frmGESettings.Pane.AllowDockDragAndDrop = false;
                frmGESettings.AutoHidePortion = 0.25;
                frmGESettings.IsHidden = false;
                frmGESettings.IsFloat = false;

                bIamLoading = false;
            }
            catch (Exception)
            {
                bIamLoading = false;
            }
        }

        /// <summary>
        /// Chooses the form to refresh by the lower-cased tab text. The cases must match the titles
        /// given in LoadPanelsManually, for example "Incoming File Summary" becomes "incoming file
        /// summary". Renaming a tab there silently stops its refresh. Both summary tabs are loaded
        /// with the argument "client".
        /// </summary>
        private void DockPanel1_ActiveContentChanged(object sender, EventArgs e)
        {
            if (DockPanel1.ActiveDocument != null)
            {
                if (bIamLoading)
                    return;

                if (bIamClosing)
                    return;

                string sForm = DockPanel1.ActiveDocument.DockHandler.TabText.ToLower();
                switch (sForm)
                {
                    case "new outgoing":
                        if (frmNewOutgoing != null) frmNewOutgoing.LoadData();
                        break;
                    
                    case "incoming file summary":
                        frmIncoming.LoadData("client");
                        break;

                    case "outgoing file summary":
                        frmOutgoing.LoadData("client");
                        break;

                    case "settings":
                        frmGESettings.LoadData();
                        break;

                    default:
                        break;
                }

            }
        }

        private void DockPanel1_DockTopResized(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Compares the full runtime type name, such as "GuestExchange.FrmNewOutgoing", and
        /// searches from the last content to the first. It activates the first match found. If the
        /// name matches nothing, it does nothing.
        /// </summary>
        public void ShowTabScreen(string TabScreenName)
        {
            try
            {
                for (var x = DockPanel1.Contents.Count - 1; x >= 0; x--)
                {
                    DockContent panel = (DockContent)DockPanel1.Contents[x];

                    if (panel.GetType().ToString() == TabScreenName)
                    {
                        panel.DockHandler.Pane.ActiveContent = panel;
                        panel.Show();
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
        /// Closes the tab documents first and then removes the DLLTalk handler. bIamClosing is
        /// cleared only after CloseAllForms has finished.
        /// </summary>
        private void GuestExchange_FormClosing(object sender, FormClosingEventArgs e)
        {
            CloseAllForms();
            DLLTalk.RaiseEvent -= DLLTalkAlert;
            bIamClosing = false;
        }
        /// <summary>
        /// Always closes index 0 until the collection is empty. This depends on each Close removing
        /// that content from Contents, otherwise the loop would not end.
        /// </summary>
        public void CloseAllForms()
        {
            try
            {
                bIamClosing = true;

                while (DockPanel1.Contents.Count > 0)
                {
                    DockContent panel = (DockContent)DockPanel1.Contents[0];
                    panel.Close();
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.ToString());
            }
           
        }

        private void CloseBTN_Click(object sender, EventArgs e)
        {
            Close();
        }
        /// <summary>
        /// Creates a new ToolTip for every call and stores the size data in its Tag for the Popup
        /// and Draw handlers. x centres the padded tip: if Width is 796 and the text is 300 wide,
        /// the tip is 400 wide and x = (796 - 400) / 2 = 198. The tip is placed 100 pixels above
        /// the bottom edge.
        /// </summary>
        public void Notify(string msg, int duration)
        {

            var notifyInfo1 = new notifyInfo();
            notifyInfo1.ttText = msg;
            notifyInfo1.ttFont = new System.Drawing.Font("Helvetica", 22);
            notifyInfo1.ttTextLoc = 50;
            notifyInfo1.ttSize = TextRenderer.MeasureText(notifyInfo1.ttText, notifyInfo1.ttFont);

            NotifySection = new ToolTip();
            NotifySection.BackColor = SystemColors.ControlDarkDark;

            //Setup the tooltip for owner draw
            NotifySection.OwnerDraw = true;
            NotifySection.Draw += new DrawToolTipEventHandler(NotifySection_Draw);
            NotifySection.Popup += new PopupEventHandler(NotifySection_Popup);

            //store the notifyinfo1 as the tags tooltip objects tag
            NotifySection.Tag = notifyInfo1;
            var notifyInfoRefresh = (notifyInfo)NotifySection.Tag;

            NotifySection.Show(notifyInfo1.ttText, this, (Width - (notifyInfo1.ttSize.Width + notifyInfoRefresh.ttTextLoc * 2)) / 2, Height - 100, duration);

        }

        /// <summary>
        /// Reuses the ToolTip and Tag created by the two-argument overload, so that overload must
        /// have run first. This version anchors to the given sender window but still positions the
        /// tip using this form's Width and Height.
        /// </summary>
        public void Notify(string msg, int duration, object sender)
        {
            var notifyInfo1 = (notifyInfo)NotifySection.Tag;

            notifyInfo1.ttText = msg;
            notifyInfo1.ttFont = new System.Drawing.Font("Helvetica", 22);
            notifyInfo1.ttTextLoc = 50;
            notifyInfo1.ttSize = TextRenderer.MeasureText(notifyInfo1.ttText, notifyInfo1.ttFont);
            NotifySection.Show(notifyInfo1.ttText, (IWin32Window)sender, (Width - (notifyInfo1.ttSize.Width + notifyInfo1.ttTextLoc * 2)) / 2, Height - 100, duration);


        }

        /// <summary>
        /// Paints the background at alpha 240, which is nearly opaque. The text is drawn 50 pixels
        /// in from the left and 5 from the top, matching the padding that the Popup handler adds.
        /// </summary>
        private void NotifySection_Draw(object sender, DrawToolTipEventArgs e)
        {

            //Get themetadata from the tooltip tag
            var notifyInfo1 = (notifyInfo)NotifySection.Tag;

            //Draw the tooltip background
            e.Graphics.FillRectangle(new SolidBrush(Color.FromArgb(240, SystemColors.ControlDarkDark)), e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height);

            //Draw the tooltip text
            e.Graphics.DrawString(e.ToolTipText, notifyInfo1.ttFont, new SolidBrush(SystemColors.ControlLightLight), new Point(notifyInfo1.ttTextLoc, 5));


        }

        /// <summary>
        /// Enlarges the tip by 50 pixels on each side and by 10 vertically. For example, text
        /// measuring 300 by 35 gives a 400 by 45 tooltip.
        /// </summary>
        private void NotifySection_Popup(object sender, PopupEventArgs e)
        {
            //Get themetadata from the tooltip tag
            var notifyInfo1 = (notifyInfo)NotifySection.Tag;

            //Set the size of the tooltip
            e.ToolTipSize = new Size(notifyInfo1.ttSize.Width + notifyInfo1.ttTextLoc * 2, notifyInfo1.ttSize.Height + 10);


        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the bottom button bar and the seven hidden full-window help panels. Each panel
        /// shows its image centred on a dark background. Setting CancelButton to CloseBTN lets
        /// Escape close the window through the same click handler.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(GuestExchange));
            this.panel1 = new System.Windows.Forms.Panel();
            this.CloseHelpButton = new System.Windows.Forms.Button();
            this.NextHelpButton = new System.Windows.Forms.Button();
            this.HelpTestButton = new System.Windows.Forms.Button();
            this.CloseBTN = new System.Windows.Forms.Button();
            this.OutgoingSummary2Help = new System.Windows.Forms.Panel();
            this.OutgoingSummary1Help = new System.Windows.Forms.Panel();
            this.Outgoing2Help = new System.Windows.Forms.Panel();
            this.Outgoing1Help = new System.Windows.Forms.Panel();
            this.Incoming2Help = new System.Windows.Forms.Panel();
            this.Incoming1Help = new System.Windows.Forms.Panel();
            this.SettingsHelp = new System.Windows.Forms.Panel();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.CloseHelpButton);
            this.panel1.Controls.Add(this.NextHelpButton);
            this.panel1.Controls.Add(this.HelpTestButton);
            this.panel1.Controls.Add(this.CloseBTN);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panel1.Location = new System.Drawing.Point(0, 600);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(796, 33);
            this.panel1.TabIndex = 0;
            // 
            // CloseHelpButton
            // 
            this.CloseHelpButton.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.CloseHelpButton.Location = new System.Drawing.Point(397, 5);
            this.CloseHelpButton.Name = "CloseHelpButton";
            this.CloseHelpButton.Size = new System.Drawing.Size(75, 23);
            this.CloseHelpButton.TabIndex = 5;
            this.CloseHelpButton.Text = "&Close";
            this.CloseHelpButton.UseVisualStyleBackColor = true;
            this.CloseHelpButton.Visible = false;
            this.CloseHelpButton.Click += new System.EventHandler(this.CloseHelpButton_Click);
            // 
            // NextHelpButton
            // 
            this.NextHelpButton.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.NextHelpButton.Location = new System.Drawing.Point(325, 5);
            this.NextHelpButton.Name = "NextHelpButton";
            this.NextHelpButton.Size = new System.Drawing.Size(75, 23);
            this.NextHelpButton.TabIndex = 4;
            this.NextHelpButton.Text = "&Next";
            this.NextHelpButton.UseVisualStyleBackColor = true;
            this.NextHelpButton.Visible = false;
            this.NextHelpButton.Click += new System.EventHandler(this.NextHelpButton_Click);
            // 
            // HelpTestButton
            // 
            this.HelpTestButton.BackgroundImage = global::GuestExchange.Properties.Resources.questionmark1;
            this.HelpTestButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom;
            this.HelpTestButton.FlatAppearance.BorderSize = 0;
            this.HelpTestButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.HelpTestButton.Location = new System.Drawing.Point(669, 5);
            this.HelpTestButton.Name = "HelpTestButton";
            this.HelpTestButton.Size = new System.Drawing.Size(23, 23);
            this.HelpTestButton.TabIndex = 2;
            this.HelpTestButton.UseVisualStyleBackColor = false;
            this.HelpTestButton.Click += new System.EventHandler(this.HelpTestButton_Click);
            // 
            // CloseBTN
            // 
            this.CloseBTN.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.CloseBTN.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.CloseBTN.Location = new System.Drawing.Point(709, 5);
            this.CloseBTN.Name = "CloseBTN";
            this.CloseBTN.Size = new System.Drawing.Size(75, 23);
            this.CloseBTN.TabIndex = 0;
            this.CloseBTN.Text = "&Close";
            this.CloseBTN.UseVisualStyleBackColor = true;
            this.CloseBTN.Click += new System.EventHandler(this.CloseBTN_Click);
            // 
            // OutgoingSummary2Help
            // 
            this.OutgoingSummary2Help.BackColor = System.Drawing.SystemColors.ControlDarkDark;
            this.OutgoingSummary2Help.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("OutgoingSummary2Help.BackgroundImage")));
            this.OutgoingSummary2Help.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this.OutgoingSummary2Help.Dock = System.Windows.Forms.DockStyle.Fill;
            this.OutgoingSummary2Help.Location = new System.Drawing.Point(0, 0);
            this.OutgoingSummary2Help.Name = "OutgoingSummary2Help";
            this.OutgoingSummary2Help.Size = new System.Drawing.Size(796, 600);
            this.OutgoingSummary2Help.TabIndex = 23;
            this.OutgoingSummary2Help.Visible = false;
            // 
            // OutgoingSummary1Help
            // 
            this.OutgoingSummary1Help.BackColor = System.Drawing.SystemColors.ControlDarkDark;
            this.OutgoingSummary1Help.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("OutgoingSummary1Help.BackgroundImage")));
            this.OutgoingSummary1Help.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this.OutgoingSummary1Help.Dock = System.Windows.Forms.DockStyle.Fill;
            this.OutgoingSummary1Help.Location = new System.Drawing.Point(0, 0);
            this.OutgoingSummary1Help.Name = "OutgoingSummary1Help";
            this.OutgoingSummary1Help.Size = new System.Drawing.Size(796, 600);
            this.OutgoingSummary1Help.TabIndex = 22;
            this.OutgoingSummary1Help.Visible = false;
            // 
            // Outgoing2Help
            // 
            this.Outgoing2Help.BackColor = System.Drawing.SystemColors.ControlDarkDark;
            this.Outgoing2Help.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("Outgoing2Help.BackgroundImage")));
            this.Outgoing2Help.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this.Outgoing2Help.Dock = System.Windows.Forms.DockStyle.Fill;
            this.Outgoing2Help.Location = new System.Drawing.Point(0, 0);
            this.Outgoing2Help.Name = "Outgoing2Help";
            this.Outgoing2Help.Size = new System.Drawing.Size(796, 600);
            this.Outgoing2Help.TabIndex = 22;
            this.Outgoing2Help.Visible = false;
            // 
            // Outgoing1Help
            // 
            this.Outgoing1Help.BackColor = System.Drawing.SystemColors.ControlDarkDark;
            this.Outgoing1Help.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("Outgoing1Help.BackgroundImage")));
            this.Outgoing1Help.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this.Outgoing1Help.Dock = System.Windows.Forms.DockStyle.Fill;
            this.Outgoing1Help.Location = new System.Drawing.Point(0, 0);
            this.Outgoing1Help.Name = "Outgoing1Help";
            this.Outgoing1Help.Size = new System.Drawing.Size(796, 600);
            this.Outgoing1Help.TabIndex = 21;
            this.Outgoing1Help.Visible = false;
            // 
            // Incoming2Help
            // 
            this.Incoming2Help.BackColor = System.Drawing.SystemColors.ControlDarkDark;
            this.Incoming2Help.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("Incoming2Help.BackgroundImage")));
            this.Incoming2Help.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this.Incoming2Help.Dock = System.Windows.Forms.DockStyle.Fill;
            this.Incoming2Help.Location = new System.Drawing.Point(0, 0);
            this.Incoming2Help.Name = "Incoming2Help";
            this.Incoming2Help.Size = new System.Drawing.Size(796, 600);
            this.Incoming2Help.TabIndex = 20;
            this.Incoming2Help.Visible = false;
            // 
            // Incoming1Help
            // 
            this.Incoming1Help.BackColor = System.Drawing.SystemColors.ControlDarkDark;
            this.Incoming1Help.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("Incoming1Help.BackgroundImage")));
            this.Incoming1Help.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this.Incoming1Help.Dock = System.Windows.Forms.DockStyle.Fill;
            this.Incoming1Help.Location = new System.Drawing.Point(0, 0);
            this.Incoming1Help.Name = "Incoming1Help";
            this.Incoming1Help.Size = new System.Drawing.Size(796, 600);
            this.Incoming1Help.TabIndex = 19;
            this.Incoming1Help.Visible = false;
            // 
            // SettingsHelp
            // 
            this.SettingsHelp.BackColor = System.Drawing.SystemColors.ControlDarkDark;
            this.SettingsHelp.BackgroundImage = global::GuestExchange.Properties.Resources.GE_Settings1;
            this.SettingsHelp.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this.SettingsHelp.Dock = System.Windows.Forms.DockStyle.Fill;
            this.SettingsHelp.Location = new System.Drawing.Point(0, 0);
            this.SettingsHelp.Name = "SettingsHelp";
            this.SettingsHelp.Size = new System.Drawing.Size(796, 600);
            this.SettingsHelp.TabIndex = 24;
            this.SettingsHelp.Visible = false;
            // 
            // GuestExchange
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.CloseBTN;
            this.ClientSize = new System.Drawing.Size(796, 633);
            this.Controls.Add(this.OutgoingSummary2Help);
            this.Controls.Add(this.OutgoingSummary1Help);
            this.Controls.Add(this.Outgoing2Help);
            this.Controls.Add(this.Outgoing1Help);
            this.Controls.Add(this.Incoming2Help);
            this.Controls.Add(this.Incoming1Help);
            this.Controls.Add(this.SettingsHelp);
            this.Controls.Add(this.panel1);
            this.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "GuestExchange";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "GuestExchange";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.GuestExchange_FormClosing);
            this.panel1.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
