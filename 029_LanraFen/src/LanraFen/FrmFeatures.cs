/*
 * Fetches a ConnectFeature object for the logged-in user's firm, binds six checkboxes to its
 * properties, and posts the same object back when OK is pressed. The host object is held as
 * dynamic and supplies the handle, base URL, account number, user name and preparer that
 * ApiOperations.SetBaseApiCall is given before each fetch or post. FrmFeatures_Load and LoadData
 * share the fetched object through the connectfeature field, which OKBTN_Click later reads. Both
 * buttons check DockPanel: a floating form closes, while a docked tab stays open.
 */
using ApiServices;
using ApiServices.Models;

using System;
using System.Windows.Forms;
using WeifenLuo.WinFormsUI.Docking;

namespace LanraFen
{
    /// <summary>
    /// This dialog shows the firm's web portal feature switches as checkboxes and posts them back
    /// on OK. It is also the Connect Features tab of the settings window (030's CalneLix).
    /// </summary>
    public class FrmFeatures : DockContent
    {
        #region components

        private System.ComponentModel.IContainer components = null;

        #region Form control members

        private Label label1;
        private CheckBox ProfileCHK;
        private CheckBox PYSCHK;
        private CheckBox MessengerCHK;
        private CheckBox SignCHK;
        private CheckBox EpayCHK;
        private Button OKBTN;
        private Button CancelBTN;
        private CheckBox QuestionnairesCHK;
        #endregion 

        #region FrmFeature Implementation

        #region Private methods and object members

        /// <summary>
        /// Replaced on each successful fetch. The checkbox bindings write into this same instance,
        /// so OK posts whatever the boxes currently show. It stays null until a fetch succeeds.
        /// </summary>
        private ConnectFeature connectfeature = null;

        /// <summary>The SFP pane (029's FrmLanraFen) or any host with the same members.</summary>
        private dynamic frmLanraFen;

        #endregion

        #region Public constructors

        public FrmFeatures()
        {
            InitializeComponent();
                
        }

        /// <summary>The Connect Features tab of the settings window.</summary>
        public FrmFeatures(object frmLanraFenIn, DockContent oCalneLixIn)
        {
            InitializeComponent();
            // Because the host is dynamic, its members are resolved only at run time.
            frmLanraFen = frmLanraFenIn;
        }

        /// <summary>Reads the switches again (the settings window calls it when the tab is shown).</summary>
        public void LoadData()
        {
            // Runs the same handler as the Load event. That handler clears old bindings first, so
            // repeated calls do not stack bindings on the controls.
            FrmFeatures_Load(this, EventArgs.Empty);
        }

        #endregion
    
        #region Private events

        /// <summary>
        /// Nothing is sent to the server on this path, so any edits made through the bindings are
        /// dropped with the form (or, in the tab, replaced by the saved switches).
        /// </summary>
        private void CancelBTN_Click(object sender, EventArgs e)
        {
            // As a tab it stays, showing the saved switches again.
            if (DockPanel == null) Close();
            else LoadData();
        }

        private void OKBTN_Click(object sender, EventArgs e)
        {
            // Update the connect feature @ server.
            int vUserFirmId = frmLanraFen.oApiGlobals.LoggedInUserFirmID;

            // The API call is configured with this form's handle and the host's connection values
            // before posting, as Load does before fetching.
            ApiOperations.SetBaseApiCall(Handle, 
                                        frmLanraFen.BaseApiUrl, 
                                        frmLanraFen.oConnect.AccountNumber, 
                                        frmLanraFen.oApiGlobals.oUserToken.UserName, 
                                        frmLanraFen.oConnect.loggedInPreparer);

            // If no fetch has succeeded, nothing is posted, but a floating form still closes.
            if (connectfeature != null)
            {
                ConnectFeature response = ApiOperations.PostConnectFeatures(connectfeature, vUserFirmId);
            }

            if (DockPanel == null) Close();
        }



        private void CheckBoxFormatHandler(object sender, ConvertEventArgs e)
        {
            // Checked accepts only a bool, so a DBNull property value is shown as an unchecked box
            // instead.
            if (e.Value == System.DBNull.Value)
                e.Value = false;
        }


        /// <summary>
        /// Clears the bindings, fetches the switches for the firm ID, then binds each box's Checked
        /// to one property with formatting enabled so that CheckBoxFormatHandler runs.
        /// </summary>
        private void FrmFeatures_Load(object sender, EventArgs e)
        {
            try
            {
                // A second load (the tab shown again) binds the fresh data in place of the old.
                foreach (CheckBox box in new[] { ProfileCHK, PYSCHK, MessengerCHK, SignCHK, EpayCHK, QuestionnairesCHK })
                    box.DataBindings.Clear();

                // Get the ConnectFeatures and bind it to the controls.
                int vUserFirmId = frmLanraFen.oApiGlobals.LoggedInUserFirmID;

                // Unlike OK, this call passes the host's Handle rather than this form's.
                ApiOperations.SetBaseApiCall(frmLanraFen.Handle,
                                        frmLanraFen.BaseApiUrl,
                                        frmLanraFen.oConnect.AccountNumber,
                                        frmLanraFen.oApiGlobals.oUserToken.UserName,
                                        frmLanraFen.oConnect.loggedInPreparer);

                // The firm ID is sent as a string here, while the post passes it as an int.
                connectfeature = ApiOperations.GetConnectFeatures(vUserFirmId.ToString());


                // Bind DB fields to controls.
                ProfileCHK.DataBindings.Add("Checked", connectfeature, "Profile", true);
                // Index 0 is the binding just added, because the loop above emptied this control's
                // collection first.
                ProfileCHK.DataBindings[0].Format += new ConvertEventHandler(CheckBoxFormatHandler);

                PYSCHK.DataBindings.Add("Checked", connectfeature, "PY", true);
                PYSCHK.DataBindings[0].Format += new ConvertEventHandler(CheckBoxFormatHandler);

                MessengerCHK.DataBindings.Add("Checked", connectfeature, "Messenger", true);
                MessengerCHK.DataBindings[0].Format += new ConvertEventHandler(CheckBoxFormatHandler);

                SignCHK.DataBindings.Add("Checked", connectfeature, "Signforms", true);
                SignCHK.DataBindings[0].Format += new ConvertEventHandler(CheckBoxFormatHandler);

                EpayCHK.DataBindings.Add("Checked", connectfeature, "Epay", true);
                EpayCHK.DataBindings[0].Format += new ConvertEventHandler(CheckBoxFormatHandler);

                QuestionnairesCHK.DataBindings.Add("Checked", connectfeature, "Questionnaires", true);
                QuestionnairesCHK.DataBindings[0].Format += new ConvertEventHandler(CheckBoxFormatHandler);
            }

            catch (Exception v)
            {
                // Any failure in the fetch or the binding is reported here, including a member
                // missing on the host. The form stays open with whatever bindings were made before
                // the failure.
                MessageBox.Show("ConnectFeature error:" + v.Message);
            }
        }
        #endregion

        #region Desiger generated code

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            // Base disposal runs even when components is null.
            base.Dispose(disposing);
        }

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.label1 = new System.Windows.Forms.Label();
            this.ProfileCHK = new System.Windows.Forms.CheckBox();
            this.PYSCHK = new System.Windows.Forms.CheckBox();
            this.MessengerCHK = new System.Windows.Forms.CheckBox();
            this.SignCHK = new System.Windows.Forms.CheckBox();
            this.EpayCHK = new System.Windows.Forms.CheckBox();
            this.OKBTN = new System.Windows.Forms.Button();
            this.CancelBTN = new System.Windows.Forms.Button();
            this.QuestionnairesCHK = new System.Windows.Forms.CheckBox();
            this.SuspendLayout();
            // 
            // label1
            // 
            this.label1.Location = new System.Drawing.Point(12, 9);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(207, 31);
            this.label1.TabIndex = 0;
            this.label1.Text = "Select which features to show in ZALNETEC Connect web app.";
            // 
            // ProfileCHK
            // 
            this.ProfileCHK.AutoSize = true;
            this.ProfileCHK.Location = new System.Drawing.Point(31, 43);
            this.ProfileCHK.Name = "ProfileCHK";
            this.ProfileCHK.Size = new System.Drawing.Size(84, 17);
            this.ProfileCHK.TabIndex = 1;
            this.ProfileCHK.Text = "Client Profile";
            this.ProfileCHK.UseVisualStyleBackColor = true;
            // 
            // PYSCHK
            // 
            this.PYSCHK.AutoSize = true;
            this.PYSCHK.Location = new System.Drawing.Point(31, 66);
            this.PYSCHK.Name = "PYSCHK";
            this.PYSCHK.Size = new System.Drawing.Size(69, 17);
            this.PYSCHK.TabIndex = 2;
            this.PYSCHK.Text = "Checklist";
            this.PYSCHK.UseVisualStyleBackColor = true;
            // 
            // MessengerCHK
            // 
            this.MessengerCHK.AutoSize = true;
            this.MessengerCHK.Location = new System.Drawing.Point(31, 89);
            this.MessengerCHK.Name = "MessengerCHK";
            this.MessengerCHK.Size = new System.Drawing.Size(78, 17);
            this.MessengerCHK.TabIndex = 3;
            this.MessengerCHK.Text = "Messenger";
            this.MessengerCHK.UseVisualStyleBackColor = true;
            // 
            // SignCHK
            // 
            this.SignCHK.AutoSize = true;
            this.SignCHK.Location = new System.Drawing.Point(31, 112);
            this.SignCHK.Name = "SignCHK";
            this.SignCHK.Size = new System.Drawing.Size(78, 17);
            this.SignCHK.TabIndex = 4;
            this.SignCHK.Text = "Sign Forms";
            this.SignCHK.UseVisualStyleBackColor = true;
            // 
            // EpayCHK
            // 
            this.EpayCHK.AutoSize = true;
            this.EpayCHK.Location = new System.Drawing.Point(31, 135);
            this.EpayCHK.Name = "EpayCHK";
            this.EpayCHK.Size = new System.Drawing.Size(67, 17);
            this.EpayCHK.TabIndex = 5;
            this.EpayCHK.Text = "Payment";
            this.EpayCHK.UseVisualStyleBackColor = true;
            // 
            // OKBTN
            // 
            this.OKBTN.Location = new System.Drawing.Point(63, 196);
            this.OKBTN.Name = "OKBTN";
            this.OKBTN.Size = new System.Drawing.Size(75, 23);
            this.OKBTN.TabIndex = 6;
            this.OKBTN.Text = "&OK";
            this.OKBTN.UseVisualStyleBackColor = true;
            this.OKBTN.Click += new System.EventHandler(this.OKBTN_Click);
            // 
            // CancelBTN
            // 
            this.CancelBTN.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.CancelBTN.Location = new System.Drawing.Point(144, 196);
            this.CancelBTN.Name = "CancelBTN";
            this.CancelBTN.Size = new System.Drawing.Size(75, 23);
            this.CancelBTN.TabIndex = 7;
            this.CancelBTN.Text = "&Cancel";
            this.CancelBTN.UseVisualStyleBackColor = true;
            this.CancelBTN.Click += new System.EventHandler(this.CancelBTN_Click);
            // 
            // QuestionnairesCHK
            // 
            this.QuestionnairesCHK.AutoSize = true;
            this.QuestionnairesCHK.Location = new System.Drawing.Point(31, 158);
            this.QuestionnairesCHK.Name = "QuestionnairesCHK";
            this.QuestionnairesCHK.Size = new System.Drawing.Size(96, 17);
            this.QuestionnairesCHK.TabIndex = 8;
            this.QuestionnairesCHK.Text = "Questionnaires";
            this.QuestionnairesCHK.UseVisualStyleBackColor = true;
            // 
            // FrmFeatures
            // 
            this.AcceptButton = this.OKBTN;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.CancelBTN;
            this.ClientSize = new System.Drawing.Size(231, 229);
            this.Controls.Add(this.QuestionnairesCHK);
            this.Controls.Add(this.CancelBTN);
            this.Controls.Add(this.OKBTN);
            this.Controls.Add(this.EpayCHK);
            this.Controls.Add(this.SignCHK);
            this.Controls.Add(this.MessengerCHK);
            this.Controls.Add(this.PYSCHK);
            this.Controls.Add(this.ProfileCHK);
            this.Controls.Add(this.label1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FrmFeatures";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Connect Features";
            this.Load += new System.EventHandler(this.FrmFeatures_Load);
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion
        #endregion
        #endregion
    }
}
