/*
 * Builds a form from nested panels: a padding panel fills the client area and holds a scrolling
 * panel, which holds a table of five rows at 20% each. Each row holds a centred 634-by-74 panel,
 * and only the first has content: a bold heading, a checkbox and an underscore label drawn as a
 * rule.
 */
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace LanraFen
{
    public class tempform : Form
    {
        private System.ComponentModel.IContainer components = null;

        public tempform()
        {
            InitializeComponent();
        }

        /// <summary>
        /// InitializeComponent wires this to the table's Paint event, and it draws nothing extra.
        /// </summary>
        private void MessagesLayoutPanel_Paint(object sender, PaintEventArgs e)
        {

        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.MessagesPadding = new System.Windows.Forms.Panel();
            this.MessagesPanel = new System.Windows.Forms.Panel();
            this.MessagesLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
            this.panel5 = new System.Windows.Forms.Panel();
            this.panel4 = new System.Windows.Forms.Panel();
            this.panel3 = new System.Windows.Forms.Panel();
            this.panel2 = new System.Windows.Forms.Panel();
            this.panel1 = new System.Windows.Forms.Panel();
            this.checkBoxRemote = new System.Windows.Forms.CheckBox();
            this.label6 = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.MessagesPadding.SuspendLayout();
            this.MessagesPanel.SuspendLayout();
            this.MessagesLayoutPanel.SuspendLayout();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // MessagesPadding
            // 
            this.MessagesPadding.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.MessagesPadding.Controls.Add(this.MessagesPanel);
            this.MessagesPadding.Dock = System.Windows.Forms.DockStyle.Fill;
            this.MessagesPadding.ForeColor = System.Drawing.SystemColors.ControlText;
            this.MessagesPadding.Location = new System.Drawing.Point(0, 0);
            this.MessagesPadding.Margin = new System.Windows.Forms.Padding(50);
            this.MessagesPadding.Name = "MessagesPadding";
            this.MessagesPadding.Padding = new System.Windows.Forms.Padding(20);
            this.MessagesPadding.Size = new System.Drawing.Size(1230, 794);
            this.MessagesPadding.TabIndex = 9;
            // 
            // MessagesPanel
            // 
            this.MessagesPanel.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.MessagesPanel.AutoScroll = true;
            this.MessagesPanel.BackColor = System.Drawing.SystemColors.ControlLight;
            this.MessagesPanel.Controls.Add(this.MessagesLayoutPanel);
            this.MessagesPanel.Location = new System.Drawing.Point(12, 14);
            this.MessagesPanel.Name = "MessagesPanel";
            this.MessagesPanel.Size = new System.Drawing.Size(1210, 767);
            this.MessagesPanel.TabIndex = 0;
            // 
            // MessagesLayoutPanel
            // 
            this.MessagesLayoutPanel.ColumnCount = 1;
            this.MessagesLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.MessagesLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.MessagesLayoutPanel.Controls.Add(this.panel5, 0, 4);
            this.MessagesLayoutPanel.Controls.Add(this.panel4, 0, 3);
            this.MessagesLayoutPanel.Controls.Add(this.panel3, 0, 2);
            this.MessagesLayoutPanel.Controls.Add(this.panel2, 0, 1);
            this.MessagesLayoutPanel.Controls.Add(this.panel1, 0, 0);
            this.MessagesLayoutPanel.Location = new System.Drawing.Point(0, 0);
            this.MessagesLayoutPanel.Name = "MessagesLayoutPanel";
            this.MessagesLayoutPanel.RowCount = 5;
            this.MessagesLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20F));
            this.MessagesLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20F));
            this.MessagesLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20F));
            this.MessagesLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20F));
            this.MessagesLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20F));
            this.MessagesLayoutPanel.Size = new System.Drawing.Size(1154, 404);
            this.MessagesLayoutPanel.TabIndex = 1;
            this.MessagesLayoutPanel.Paint += new System.Windows.Forms.PaintEventHandler(this.MessagesLayoutPanel_Paint);
            // 
            // panel5
            // 
            this.panel5.Anchor = System.Windows.Forms.AnchorStyles.None;
            this.panel5.Location = new System.Drawing.Point(260, 325);
            this.panel5.Name = "panel5";
            this.panel5.Size = new System.Drawing.Size(634, 74);
            this.panel5.TabIndex = 6;
            // 
            // panel4
            // 
            this.panel4.Anchor = System.Windows.Forms.AnchorStyles.None;
            this.panel4.Location = new System.Drawing.Point(260, 243);
            this.panel4.Name = "panel4";
            this.panel4.Size = new System.Drawing.Size(634, 74);
            this.panel4.TabIndex = 5;
            // 
            // panel3
            // 
            this.panel3.Anchor = System.Windows.Forms.AnchorStyles.None;
            this.panel3.Location = new System.Drawing.Point(260, 163);
            this.panel3.Name = "panel3";
            this.panel3.Size = new System.Drawing.Size(634, 74);
            this.panel3.TabIndex = 4;
            // 
            // panel2
            // 
            this.panel2.Anchor = System.Windows.Forms.AnchorStyles.None;
            this.panel2.Location = new System.Drawing.Point(260, 83);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(634, 74);
            this.panel2.TabIndex = 3;
            // 
            // panel1
            // 
            this.panel1.Anchor = System.Windows.Forms.AnchorStyles.None;
            this.panel1.Controls.Add(this.label6);
            this.panel1.Controls.Add(this.checkBoxRemote);
            this.panel1.Controls.Add(this.label1);
            this.panel1.Location = new System.Drawing.Point(260, 3);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(634, 74);
            this.panel1.TabIndex = 2;
            // 
            // checkBoxRemote
            // 
            this.checkBoxRemote.Font = new System.Drawing.Font("Microsoft Sans Serif", 10.5F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.checkBoxRemote.Location = new System.Drawing.Point(246, 27);
            this.checkBoxRemote.Name = "checkBoxRemote";
            this.checkBoxRemote.Size = new System.Drawing.Size(356, 24);
            this.checkBoxRemote.TabIndex = 1;
            this.checkBoxRemote.Text = "Remote messaging. signatures and billing";
            this.checkBoxRemote.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.checkBoxRemote.UseVisualStyleBackColor = true;
            // 
            // label6
            // 
            this.label6.AutoSize = true;
            this.label6.Font = new System.Drawing.Font("Microsoft Sans Serif", 11F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label6.Location = new System.Drawing.Point(3, 50);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(448, 18);
            this.label6.TabIndex = 9;
            this.label6.Text = "_______________________________________________________";
            // 
            // label1
            // 
            this.label1.Anchor = System.Windows.Forms.AnchorStyles.None;
            this.label1.Font = new System.Drawing.Font("Microsoft Sans Serif", 11F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label1.Location = new System.Drawing.Point(3, 27);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(220, 23);
            this.label1.TabIndex = 0;
            this.label1.Text = "SFP Remote Connection";
            // 
            // tempform
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1230, 794);
            this.Controls.Add(this.MessagesPadding);
            this.Name = "tempform";
            this.Text = "tempform";
            this.MessagesPadding.ResumeLayout(false);
            this.MessagesPanel.ResumeLayout(false);
            this.MessagesLayoutPanel.ResumeLayout(false);
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion
        private Panel MessagesPadding;
        private Panel MessagesPanel;
        private TableLayoutPanel MessagesLayoutPanel;
        private Label label1;
        private Panel panel5;
        private Panel panel4;
        private Panel panel3;
        private Panel panel2;
        private Panel panel1;
        private CheckBox checkBoxRemote;
        private Label label6;
    }
}
