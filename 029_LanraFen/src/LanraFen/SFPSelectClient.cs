/*
 * Shows a list of client folders in a docked form and, once the user picks one, records the choice
 * as a marker file in the folder currently selected in the DDM tree. LoadClientList fills the list
 * from S3 folder models and switches Select into S3 mode. In that mode a Yes/No confirmation comes
 * before the marker is written, and the main form then reconnects to the chosen folder. Without
 * that call, Select only writes the marker and keeps the chosen name in sResultCL. Cancel either
 * reconnects to the folder given to the constructor or shows the client-not-found screen,
 * depending on the flag passed there.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using ApiServices;
using ObroLin;
using LanraFen.Properties;
using WeifenLuo.WinFormsUI.Docking;
using static LanraFen.ApplicationState;
using Microsoft.VisualBasic;
using static System.Environment;
using ApiServices.Models;

namespace LanraFen
{
    public class SFPSelectClient : DockContent
    {

        #region  Variables


        /// <summary>
        /// Folder given to the constructor; it appears only in the S3 confirmation message.
        /// </summary>
        private string cFolder;
        private string sResult;
        /// <summary>
        /// Name of the folder picked on Select, set in both modes. In S3 mode it is set before the
        /// user confirms, so it still holds the pick when the user answers No.
        /// </summary>
        public string sResultCL;
        private string ClientPortalName;

        #endregion Variables

        #region  Properties

        public ApplicationState.WhichDDM WhichDDM { get; set; }

        #endregion

        #region  Constructors


        public SFPSelectClient()
        {
            InitializeComponent();
        }

        /// <summary>
        /// clientFolder goes into both cFolder and ClientPortalName, so the confirmation text and
        /// the Cancel reconnect name the same folder; bfromclient decides what Cancel does.
        /// </summary>
        public SFPSelectClient(string clientFolder, bool bfromclient = false)
        {
            InitializeComponent();
            bFromClient = bfromclient;
            ClientPortalName = clientFolder;
            this.cFolder = clientFolder;
        }

        #endregion Constructors

        #region  Properties

        public string getResult
        {
            get
            {
                return sResult;
            }
        }

        bool bIsS3 = false;
        string clientS3Key = "";

        #endregion Properties

        #region  Private Methods
        bool bFromClient = false;

        /// <summary>
        /// Must run before Select is clicked for the S3 path to be taken. Each item shows
        /// FolderName and carries FolderS3Key in its Tag. A null list leaves the view empty but
        /// still turns S3 mode on, and a second call appends items rather than replacing them.
        /// </summary>
        public void LoadClientList(List<S3FolderListModel> S3folderList, string clientS3KeyIn)
        {
            bIsS3 = true;
            clientS3Key = clientS3KeyIn;
            if (S3folderList != null)
            {
                foreach (var S3folder in S3folderList)
                {
                    ListViewItem ListItem = FolderLVW.Items.Add(S3folder.FolderName);
                    ListItem.Tag = S3folder.FolderS3Key;
                }
            }
        }

        private void SelectBTN_Click(System.Object sender, System.EventArgs e)
        {
            // MultiSelect is off, so the count is 0 or 1; with nothing selected the prompt appears
            // and the form stays open.
            if (FolderLVW.SelectedItems.Count == 1)
            {
                if(bIsS3)
                {
                    sResultCL = FolderLVW.SelectedItems[0].Text;
                    string message = "Do you want to associate ZendaTors folder '" + this.cFolder + "' with SFP folder '" + sResultCL + "'?";
                    // Answering No returns before any file is written or any connection is made,
                    // and leaves the form open.
                    if (MessageBox.Show(message, "Create SFP Client", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == System.Windows.Forms.DialogResult.No)
                        return;
                    StorePortalName(FolderLVW.SelectedItems[0].Text);
                    // Prepares the base API call from the main form's connection and user token
                    // before ConnectSet runs.
                    ApiOperations.SetBaseApiCall(frmLanraFen.Handle, BaseApiUrl, frmLanraFen.oConnect.AccountNumber, frmLanraFen.oApiGlobals.oUserToken.UserName, frmLanraFen.oConnect.loggedInPreparer);
                    int iFirmID = frmLanraFen.oApiGlobals.LoggedInUserFirmID;
                    string clientPortalFolder = sResultCL;
                    frmLanraFen.oConnect.ConnectSet(clientPortalFolder, frmLanraFen, frmLanraFen.oConnect.AccountNumber, "", "", "", false, "", "", "");
                }
                else
                {
                    StorePortalName(FolderLVW.SelectedItems[0].Text);
                    sResultCL = FolderLVW.SelectedItems[0].Text;
                }

                this.Close();

            }
            else
            {
                System.Windows.Forms.MessageBox.Show("Please select a client.");
            }
        }

        private void FolderLVW_DoubleClick(object sender, System.EventArgs e)
        {
            SelectBTN.PerformClick();
        }

        /// <summary>
        /// Deletes every .ddmpsp marker in the DDM tree's selected folder path. It then writes a
        /// new marker named after p1, unless p1 equals that folder's own name. For the path
        /// C:\Clients\Smith\ and p1 "Smith Portal", the trimmed path gives C:\Clients\Smith\Smith
        /// Portal.ddmpsp.
        /// </summary>
        private void StorePortalName(string p1)
        {
            // Store client portal folder reference using specified name
            if (p1 == DdmTreeSelectedClientFolder)
            {
                try
                {
                    // Errors from the delete, such as no matching file, are swallowed, so a
                    // missing marker does not stop the mapping.
                    FileSystem.Kill(DdmTreeSelectedClientFolderPath.TrimEnd('\\') + @"\*.ddmpsp");
                }
                catch (Exception ex) { }
            }
            else
            {
                // We need to change the mapping
                // First remove the existing mapping ID file if present
                try
                {
                    FileSystem.Kill(DdmTreeSelectedClientFolderPath.TrimEnd('\\') + @"\*.ddmpsp");
                }
                catch (Exception ex) { }

                // Then store a new one
                var mapPath = DdmTreeSelectedClientFolderPath.TrimEnd('\\') + @"\" + p1 + ".ddmpsp";
                // The content is a fixed placeholder and only the file name carries the mapping;
                // StreamWriter overwrites any existing file with the same name.
                using (StreamWriter wr = new StreamWriter(mapPath))
                {
                    wr.Write("buffer");
                }
            }
        }

        /// <summary>
        /// With bFromClient set, reconnects to the folder given at construction; otherwise shows
        /// the client-not-found screen. Either way no marker is written.
        /// </summary>
        private void ButtonCancel_Click(object sender, EventArgs e)
        {
            if (bFromClient)
            {
                frmLanraFen.oConnect.ConnectSet(ClientPortalName, frmLanraFen, frmLanraFen.oConnect.AccountNumber, "", "", "", false, "", "", "");
            }
            else
            {
                frmLanraFen.oConnect.ShowSFPClientNotFound();
            }
            this.Close();
        }

        /// <summary>
        /// Hands off to the create-client screen and closes this one without storing a marker.
        /// </summary>
        private void CreateBTN_Click_1(object sender, EventArgs e)
        {
            frmLanraFen.oConnect.ShowSFPCreateClient();
            this.Close();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        /// <summary>
        /// Sorting is set to ascending below, so the displayed order does not follow the order of
        /// the list passed to LoadClientList.
        /// </summary>
        internal System.Windows.Forms.ListView FolderLVW;
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.Panel MessagesPadding;
        private System.Windows.Forms.Panel MessagesPanel;
        internal System.Windows.Forms.Panel Panel1;
        /// <summary>
        /// Hidden in the layout; ButtonCancel is the visible cancel control and the one wired to
        /// ButtonCancel_Click.
        /// </summary>
        internal System.Windows.Forms.Button CancelBTN;
        internal System.Windows.Forms.Button SelectBTN;
        internal System.Windows.Forms.Label Label6;
        private System.Windows.Forms.TableLayoutPanel MessagesLayoutPanel;
        private System.Windows.Forms.Button ButtonCancel;

        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            FolderLVW = new System.Windows.Forms.ListView();
            MessagesPadding = new System.Windows.Forms.Panel();
            MessagesPanel = new System.Windows.Forms.Panel();
            Panel1 = new System.Windows.Forms.Panel();
            ButtonCancel = new System.Windows.Forms.Button();
            CancelBTN = new System.Windows.Forms.Button();
            SelectBTN = new System.Windows.Forms.Button();
            Label6 = new System.Windows.Forms.Label();
            MessagesLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
            MessagesPadding.SuspendLayout();
            MessagesPanel.SuspendLayout();
            Panel1.SuspendLayout();
            SuspendLayout();
            // 
            // FolderLVW
            // 
            FolderLVW.Dock = System.Windows.Forms.DockStyle.Fill;
            FolderLVW.HideSelection = false;
            FolderLVW.Location = new System.Drawing.Point(0, 17);
            FolderLVW.MultiSelect = false;
            FolderLVW.Name = "FolderLVW";
            FolderLVW.Size = new System.Drawing.Size(1043, 457);
            FolderLVW.Sorting = System.Windows.Forms.SortOrder.Ascending;
            FolderLVW.TabIndex = 28;
            FolderLVW.UseCompatibleStateImageBehavior = false;
            FolderLVW.View = System.Windows.Forms.View.List;
            // 
            // MessagesPadding
            // 
            MessagesPadding.BackColor = System.Drawing.SystemColors.ControlLightLight;
            MessagesPadding.Controls.Add(MessagesPanel);
            MessagesPadding.Dock = System.Windows.Forms.DockStyle.Fill;
            MessagesPadding.ForeColor = System.Drawing.SystemColors.ControlText;
            MessagesPadding.Location = new System.Drawing.Point(0, 0);
            MessagesPadding.Margin = new System.Windows.Forms.Padding(50);
            MessagesPadding.Name = "MessagesPadding";
            MessagesPadding.Padding = new System.Windows.Forms.Padding(20);
            MessagesPadding.Size = new System.Drawing.Size(1063, 541);
            MessagesPadding.TabIndex = 11;
            // 
            // MessagesPanel
            // 
            MessagesPanel.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            MessagesPanel.AutoScroll = true;
            MessagesPanel.BackColor = System.Drawing.SystemColors.ControlLight;
            MessagesPanel.Controls.Add(FolderLVW);
            MessagesPanel.Controls.Add(Panel1);
            MessagesPanel.Controls.Add(Label6);
            MessagesPanel.Controls.Add(MessagesLayoutPanel);
            MessagesPanel.Location = new System.Drawing.Point(12, 14);
            MessagesPanel.Name = "MessagesPanel";
            MessagesPanel.Size = new System.Drawing.Size(1043, 514);
            MessagesPanel.TabIndex = 0;
            // 
            // Panel1
            // 
            Panel1.Controls.Add(ButtonCancel);
            Panel1.Controls.Add(CancelBTN);
            Panel1.Controls.Add(SelectBTN);
            Panel1.Dock = System.Windows.Forms.DockStyle.Bottom;
            Panel1.Location = new System.Drawing.Point(0, 474);
            Panel1.Name = "Panel1";
            Panel1.Size = new System.Drawing.Size(1043, 40);
            Panel1.TabIndex = 29;
            // 
            // ButtonCancel
            // 
            ButtonCancel.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            ButtonCancel.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            ButtonCancel.Location = new System.Drawing.Point(920, 6);
            ButtonCancel.Name = "ButtonCancel";
            ButtonCancel.Size = new System.Drawing.Size(101, 28);
            ButtonCancel.TabIndex = 25;
            ButtonCancel.Text = "Ca&ncel";
            ButtonCancel.UseVisualStyleBackColor = false;
            ButtonCancel.Click += ButtonCancel_Click;
            // 
            // CancelBTN
            // 
            CancelBTN.BackColor = System.Drawing.SystemColors.Highlight;
            CancelBTN.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            CancelBTN.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, 0);
            CancelBTN.ForeColor = System.Drawing.SystemColors.ButtonHighlight;
            CancelBTN.Location = new System.Drawing.Point(98, 3);
            CancelBTN.Name = "CancelBTN";
            CancelBTN.Size = new System.Drawing.Size(89, 28);
            CancelBTN.TabIndex = 3;
            CancelBTN.Text = "&Cancel";
            CancelBTN.UseVisualStyleBackColor = false;
            CancelBTN.Visible = false;
            // 
            // SelectBTN
            // 
            SelectBTN.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            SelectBTN.BackColor = System.Drawing.SystemColors.ControlLight;
            SelectBTN.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            SelectBTN.ForeColor = System.Drawing.SystemColors.ControlText;
            SelectBTN.Location = new System.Drawing.Point(812, 6);
            SelectBTN.Name = "SelectBTN";
            SelectBTN.Size = new System.Drawing.Size(101, 28);
            SelectBTN.TabIndex = 2;
            SelectBTN.Text = "&Open";
            SelectBTN.UseVisualStyleBackColor = false;
            SelectBTN.Click += SelectBTN_Click;
            // 
            // Label6
            // 
            Label6.AutoSize = true;
            Label6.Dock = System.Windows.Forms.DockStyle.Top;
            Label6.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            Label6.Location = new System.Drawing.Point(0, 0);
            Label6.Name = "Label6";
            Label6.Size = new System.Drawing.Size(182, 17);
            Label6.TabIndex = 27;
            Label6.Text = "Select client and click Open";
            // 
            // MessagesLayoutPanel
            // 
            MessagesLayoutPanel.AutoSize = true;
            MessagesLayoutPanel.ColumnCount = 2;
            MessagesLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.13927F));
            MessagesLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 49.86073F));
            MessagesLayoutPanel.Dock = System.Windows.Forms.DockStyle.Top;
            MessagesLayoutPanel.Location = new System.Drawing.Point(0, 0);
            MessagesLayoutPanel.Name = "MessagesLayoutPanel";
            MessagesLayoutPanel.RowCount = 1;
            MessagesLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle());
            MessagesLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 1.0F));
            MessagesLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 1.0F));
            MessagesLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 1.0F));
            MessagesLayoutPanel.Size = new System.Drawing.Size(1043, 0);
            MessagesLayoutPanel.TabIndex = 1;
            // 
            // SFPSelectClient
            // 
            AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            ClientSize = new System.Drawing.Size(1063, 541);
            Controls.Add(MessagesPadding);
            Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            Name = "SFPSelectClient";
            Text = "SFPSelectClient";
            MessagesPadding.ResumeLayout(false);
            MessagesPanel.ResumeLayout(false);
            MessagesPanel.PerformLayout();
            Panel1.ResumeLayout(false);
            ResumeLayout(false);
        }
    }
    #endregion Private Methods

}
