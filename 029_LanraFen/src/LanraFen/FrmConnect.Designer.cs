namespace LanraFen
{
    partial class FrmConnect
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.ChargeBTN = new System.Windows.Forms.Button();
            this.textBoxAmount = new System.Windows.Forms.TextBox();
            this.label10 = new System.Windows.Forms.Label();
            this.label12 = new System.Windows.Forms.Label();
            this.label8 = new System.Windows.Forms.Label();
            this.label9 = new System.Windows.Forms.Label();
            this.QuestionarieBTN = new System.Windows.Forms.Button();
            this.label6 = new System.Windows.Forms.Label();
            this.label7 = new System.Windows.Forms.Label();
            this.UploadBTN = new System.Windows.Forms.Button();
            this.label5 = new System.Windows.Forms.Label();
            this.DownloadBTN = new System.Windows.Forms.Button();
            this.label2 = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.panel1 = new System.Windows.Forms.Panel();
            this.textBoxPayMemo = new System.Windows.Forms.TextBox();
            this.label15 = new System.Windows.Forms.Label();
            this.PaymentHLP = new System.Windows.Forms.Panel();
            this.SignaturesHLP = new System.Windows.Forms.Panel();
            this.QuestionnaireHLP = new System.Windows.Forms.Panel();
            this.ProfileHLP = new System.Windows.Forms.Panel();
            this.label1 = new System.Windows.Forms.Label();
            this.SignatureDetailsBTN = new System.Windows.Forms.Button();
            this.SignStatusLBL = new System.Windows.Forms.Label();
            this.label13 = new System.Windows.Forms.Label();
            this.ProfileStatusLBL = new System.Windows.Forms.Label();
            this.ChargeStatusLBL = new System.Windows.Forms.Label();
            this.label11 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.buttonEpayHistory = new System.Windows.Forms.Button();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // ChargeBTN
            // 
            this.ChargeBTN.Location = new System.Drawing.Point(383, 125);
            this.ChargeBTN.Name = "ChargeBTN";
            this.ChargeBTN.Size = new System.Drawing.Size(75, 23);
            this.ChargeBTN.TabIndex = 7;
            this.ChargeBTN.Text = "&Bill";
            this.ChargeBTN.UseVisualStyleBackColor = true;
            this.ChargeBTN.Click += new System.EventHandler(this.SendBTN_Click_1);
            // 
            // textBoxAmount
            // 
            this.textBoxAmount.Location = new System.Drawing.Point(110, 127);
            this.textBoxAmount.Name = "textBoxAmount";
            this.textBoxAmount.Size = new System.Drawing.Size(57, 20);
            this.textBoxAmount.TabIndex = 5;
            this.textBoxAmount.Text = "0.00";
            this.textBoxAmount.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.textBoxAmount_KeyPress);
            // 
            // label10
            // 
            this.label10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.label10.Location = new System.Drawing.Point(5, 154);
            this.label10.Name = "label10";
            this.label10.Size = new System.Drawing.Size(818, 2);
            this.label10.TabIndex = 12;
            this.label10.Text = "label10";
            // 
            // label12
            // 
            this.label12.Location = new System.Drawing.Point(5, 130);
            this.label12.Name = "label12";
            this.label12.Size = new System.Drawing.Size(56, 23);
            this.label12.TabIndex = 9;
            this.label12.Text = "Payment";
            // 
            // label8
            // 
            this.label8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.label8.Location = new System.Drawing.Point(5, 119);
            this.label8.Name = "label8";
            this.label8.Size = new System.Drawing.Size(818, 2);
            this.label8.TabIndex = 5;
            this.label8.Text = "label8";
            // 
            // label9
            // 
            this.label9.Location = new System.Drawing.Point(5, 95);
            this.label9.Name = "label9";
            this.label9.Size = new System.Drawing.Size(132, 18);
            this.label9.TabIndex = 3;
            this.label9.Text = "Signatures (1040)";
            // 
            // QuestionarieBTN
            // 
            this.QuestionarieBTN.Location = new System.Drawing.Point(179, 55);
            this.QuestionarieBTN.Name = "QuestionarieBTN";
            this.QuestionarieBTN.Size = new System.Drawing.Size(75, 23);
            this.QuestionarieBTN.TabIndex = 3;
            this.QuestionarieBTN.Text = "&Select";
            this.QuestionarieBTN.UseVisualStyleBackColor = true;
            this.QuestionarieBTN.Click += new System.EventHandler(this.buttonShowList_Click);
            // 
            // label6
            // 
            this.label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.label6.Location = new System.Drawing.Point(5, 84);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(818, 2);
            this.label6.TabIndex = 11;
            this.label6.Text = "label6";
            // 
            // label7
            // 
            this.label7.AutoSize = true;
            this.label7.Location = new System.Drawing.Point(5, 60);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(110, 13);
            this.label7.TabIndex = 9;
            this.label7.Text = "Questionnaires (1040)";
            this.label7.Click += new System.EventHandler(this.label7_Click);
            // 
            // UploadBTN
            // 
            this.UploadBTN.Location = new System.Drawing.Point(179, 20);
            this.UploadBTN.Name = "UploadBTN";
            this.UploadBTN.Size = new System.Drawing.Size(75, 23);
            this.UploadBTN.TabIndex = 1;
            this.UploadBTN.Text = "&Upload";
            this.UploadBTN.UseVisualStyleBackColor = true;
            this.UploadBTN.Click += new System.EventHandler(this.btnGenerateSend_Click);
            // 
            // label5
            // 
            this.label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.label5.Location = new System.Drawing.Point(5, 49);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(818, 2);
            this.label5.TabIndex = 8;
            this.label5.Text = "label5";
            // 
            // DownloadBTN
            // 
            this.DownloadBTN.Location = new System.Drawing.Point(383, 20);
            this.DownloadBTN.Name = "DownloadBTN";
            this.DownloadBTN.Size = new System.Drawing.Size(75, 23);
            this.DownloadBTN.TabIndex = 2;
            this.DownloadBTN.Text = "&Download";
            this.DownloadBTN.UseVisualStyleBackColor = true;
            this.DownloadBTN.Click += new System.EventHandler(this.buttonViewImport_Click);
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(5, 25);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(98, 13);
            this.label2.TabIndex = 1;
            this.label2.Text = "Client Profile (1040)";
            this.label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // label4
            // 
            this.label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.label4.Location = new System.Drawing.Point(5, 14);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(818, 2);
            this.label4.TabIndex = 2;
            this.label4.Text = "label4";
            // 
            // panel1
            // 
            this.panel1.AutoScroll = true;
            this.panel1.Controls.Add(this.buttonEpayHistory);
            this.panel1.Controls.Add(this.textBoxPayMemo);
            this.panel1.Controls.Add(this.label15);
            this.panel1.Controls.Add(this.PaymentHLP);
            this.panel1.Controls.Add(this.SignaturesHLP);
            this.panel1.Controls.Add(this.QuestionnaireHLP);
            this.panel1.Controls.Add(this.ProfileHLP);
            this.panel1.Controls.Add(this.label1);
            this.panel1.Controls.Add(this.SignatureDetailsBTN);
            this.panel1.Controls.Add(this.SignStatusLBL);
            this.panel1.Controls.Add(this.label13);
            this.panel1.Controls.Add(this.ProfileStatusLBL);
            this.panel1.Controls.Add(this.ChargeStatusLBL);
            this.panel1.Controls.Add(this.label11);
            this.panel1.Controls.Add(this.label3);
            this.panel1.Controls.Add(this.ChargeBTN);
            this.panel1.Controls.Add(this.DownloadBTN);
            this.panel1.Controls.Add(this.label2);
            this.panel1.Controls.Add(this.label5);
            this.panel1.Controls.Add(this.QuestionarieBTN);
            this.panel1.Controls.Add(this.textBoxAmount);
            this.panel1.Controls.Add(this.UploadBTN);
            this.panel1.Controls.Add(this.label7);
            this.panel1.Controls.Add(this.label10);
            this.panel1.Controls.Add(this.label9);
            this.panel1.Controls.Add(this.label4);
            this.panel1.Controls.Add(this.label12);
            this.panel1.Controls.Add(this.label8);
            this.panel1.Controls.Add(this.label6);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel1.Location = new System.Drawing.Point(0, 0);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(900, 514);
            this.panel1.TabIndex = 19;
            // 
            // textBoxPayMemo
            // 
            this.textBoxPayMemo.Location = new System.Drawing.Point(218, 127);
            this.textBoxPayMemo.MaxLength = 50;
            this.textBoxPayMemo.Name = "textBoxPayMemo";
            this.textBoxPayMemo.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
            this.textBoxPayMemo.Size = new System.Drawing.Size(149, 20);
            this.textBoxPayMemo.TabIndex = 6;
            this.textBoxPayMemo.MouseHover += new System.EventHandler(this.textBoxPayMemo_MouseHover);
            // 
            // label15
            // 
            this.label15.AutoSize = true;
            this.label15.Location = new System.Drawing.Point(176, 130);
            this.label15.Name = "label15";
            this.label15.Size = new System.Drawing.Size(36, 13);
            this.label15.TabIndex = 32;
            this.label15.Text = "Memo";
            // 
            // PaymentHLP
            // 
            this.PaymentHLP.BackgroundImage = global::LanraFen.Properties.Resources.Help_Icon;
            this.PaymentHLP.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch;
            this.PaymentHLP.Location = new System.Drawing.Point(56, 125);
            this.PaymentHLP.Name = "PaymentHLP";
            this.PaymentHLP.Size = new System.Drawing.Size(15, 15);
            this.PaymentHLP.TabIndex = 31;
            this.PaymentHLP.Click += new System.EventHandler(this.PaymentHLP_Click);
            // 
            // SignaturesHLP
            // 
            this.SignaturesHLP.BackgroundImage = global::LanraFen.Properties.Resources.Help_Icon;
            this.SignaturesHLP.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch;
            this.SignaturesHLP.Location = new System.Drawing.Point(100, 90);
            this.SignaturesHLP.Name = "SignaturesHLP";
            this.SignaturesHLP.Size = new System.Drawing.Size(15, 15);
            this.SignaturesHLP.TabIndex = 30;
            this.SignaturesHLP.Click += new System.EventHandler(this.SignaturesHLP_Click);
            // 
            // QuestionnaireHLP
            // 
            this.QuestionnaireHLP.BackgroundImage = global::LanraFen.Properties.Resources.Help_Icon;
            this.QuestionnaireHLP.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch;
            this.QuestionnaireHLP.Location = new System.Drawing.Point(121, 55);
            this.QuestionnaireHLP.Name = "QuestionnaireHLP";
            this.QuestionnaireHLP.Size = new System.Drawing.Size(15, 15);
            this.QuestionnaireHLP.TabIndex = 29;
            this.QuestionnaireHLP.Click += new System.EventHandler(this.QuestionnaireHLP_Click);
            // 
            // ProfileHLP
            // 
            this.ProfileHLP.BackgroundImage = global::LanraFen.Properties.Resources.Help_Icon;
            this.ProfileHLP.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch;
            this.ProfileHLP.Location = new System.Drawing.Point(109, 20);
            this.ProfileHLP.Name = "ProfileHLP";
            this.ProfileHLP.Size = new System.Drawing.Size(15, 15);
            this.ProfileHLP.TabIndex = 28;
            this.ProfileHLP.Click += new System.EventHandler(this.ProfileHLP_Click);
            // 
            // label1
            // 
            this.label1.Location = new System.Drawing.Point(179, 87);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(75, 32);
            this.label1.TabIndex = 27;
            this.label1.Text = "Upload from View/Print";
            this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // SignatureDetailsBTN
            // 
            this.SignatureDetailsBTN.Location = new System.Drawing.Point(383, 90);
            this.SignatureDetailsBTN.Name = "SignatureDetailsBTN";
            this.SignatureDetailsBTN.Size = new System.Drawing.Size(75, 23);
            this.SignatureDetailsBTN.TabIndex = 4;
            this.SignatureDetailsBTN.Text = "De&tails";
            this.SignatureDetailsBTN.UseVisualStyleBackColor = true;
            this.SignatureDetailsBTN.Click += new System.EventHandler(this.SignatureDetailsBTN_Click);
            // 
            // SignStatusLBL
            // 
            this.SignStatusLBL.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.SignStatusLBL.Location = new System.Drawing.Point(310, 94);
            this.SignStatusLBL.Name = "SignStatusLBL";
            this.SignStatusLBL.Size = new System.Drawing.Size(57, 15);
            this.SignStatusLBL.TabIndex = 25;
            this.SignStatusLBL.Text = "Not sent";
            // 
            // label13
            // 
            this.label13.AutoSize = true;
            this.label13.Location = new System.Drawing.Point(267, 95);
            this.label13.Name = "label13";
            this.label13.Size = new System.Drawing.Size(37, 13);
            this.label13.TabIndex = 24;
            this.label13.Text = "Status";
            // 
            // ProfileStatusLBL
            // 
            this.ProfileStatusLBL.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.ProfileStatusLBL.Location = new System.Drawing.Point(310, 24);
            this.ProfileStatusLBL.Name = "ProfileStatusLBL";
            this.ProfileStatusLBL.Size = new System.Drawing.Size(57, 15);
            this.ProfileStatusLBL.TabIndex = 23;
            this.ProfileStatusLBL.Text = "Not sent";
            // 
            // ChargeStatusLBL
            // 
            this.ChargeStatusLBL.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.ChargeStatusLBL.Location = new System.Drawing.Point(610, 129);
            this.ChargeStatusLBL.Name = "ChargeStatusLBL";
            this.ChargeStatusLBL.Size = new System.Drawing.Size(57, 15);
            this.ChargeStatusLBL.TabIndex = 21;
            this.ChargeStatusLBL.Text = "Not sent";
            this.ChargeStatusLBL.Visible = false;
            // 
            // label11
            // 
            this.label11.AutoSize = true;
            this.label11.Location = new System.Drawing.Point(567, 130);
            this.label11.Name = "label11";
            this.label11.Size = new System.Drawing.Size(37, 13);
            this.label11.TabIndex = 20;
            this.label11.Text = "Status";
            this.label11.Visible = false;
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(267, 25);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(37, 13);
            this.label3.TabIndex = 19;
            this.label3.Text = "Status";
            // 
            // buttonEpayHistory
            // 
            this.buttonEpayHistory.Location = new System.Drawing.Point(464, 125);
            this.buttonEpayHistory.Name = "buttonEpayHistory";
            this.buttonEpayHistory.Size = new System.Drawing.Size(75, 23);
            this.buttonEpayHistory.TabIndex = 33;
            this.buttonEpayHistory.Text = "Det&ails";
            this.buttonEpayHistory.UseVisualStyleBackColor = true;
            this.buttonEpayHistory.Click += new System.EventHandler(this.buttonEpayHistory_Click);
            // 
            // FrmConnect
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoScroll = true;
            this.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.ClientSize = new System.Drawing.Size(900, 514);
            this.Controls.Add(this.panel1);
            this.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Name = "FrmConnect";
            this.Text = "FrmConnect";
            this.DockStateChanged += new System.EventHandler(this.FrmConnect_DockStateChanged);
            this.Activated += new System.EventHandler(this.FrmConnect_Activated);
            this.Load += new System.EventHandler(this.FrmConnect_Load);
            this.Shown += new System.EventHandler(this.FrmConnect_Shown);
            this.DockChanged += new System.EventHandler(this.FrmConnect_DockChanged);
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.ResumeLayout(false);

        }

        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Button DownloadBTN;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.TextBox textBoxAmount;
        private System.Windows.Forms.Label label10;
        private System.Windows.Forms.Label label12;
        private System.Windows.Forms.Label label8;
        private System.Windows.Forms.Label label9;
        private System.Windows.Forms.Button QuestionarieBTN;
        private System.Windows.Forms.Button UploadBTN;
        private System.Windows.Forms.Button ChargeBTN;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Label label11;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Label ProfileStatusLBL;
        private System.Windows.Forms.Label ChargeStatusLBL;
        private System.Windows.Forms.Label SignStatusLBL;
        private System.Windows.Forms.Label label13;
        private System.Windows.Forms.Button SignatureDetailsBTN;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Panel ProfileHLP;
        private System.Windows.Forms.Panel PaymentHLP;
        private System.Windows.Forms.Panel SignaturesHLP;
        private System.Windows.Forms.Panel QuestionnaireHLP;
        private System.Windows.Forms.TextBox textBoxPayMemo;
        private System.Windows.Forms.Label label15;
        private System.Windows.Forms.ToolTip toolTip1;
        private System.Windows.Forms.Button buttonEpayHistory;
    }
}
