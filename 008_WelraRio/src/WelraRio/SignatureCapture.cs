/*
 * A Windows Forms dialog that captures a signature from a Topaz pad, a Scriptel pad, or both, and
 * hands the result back through its public fields. When the form is shown, StartCapture checks
 * which pads are connected and initializes one of them; for Topaz it also swaps the Topaz control
 * in for the PictureBox. The Clear, Save, Next and Close buttons call each connected device
 * wrapper. Hardware buttons on either pad are routed to these same buttons through PerformClick,
 * and Scriptel events are marshalled onto the UI thread first.
 */
using System;
using WelraRio._enum;
using System.ComponentModel;
using System.Drawing;
using System.IO.Ports;
using System.Windows.Forms;
using System.Threading;

namespace WelraRio
{
    public class SignatureCapture : Form
    {

        /// <summary>
        /// These are filled by Save or Next. If both pads are connected, Scriptel is read second
        /// and its image and string overwrite Topaz's.
        /// </summary>
        public string signature;
        public Image sigImage;

        /// <summary>
        /// Only StartCapture sets these flags. Every button handler checks both, so when both are
        /// true each device is served in turn.
        /// </summary>
        private bool ScriptelConnected;
        private bool TopazConnected;

        private Repository.TopazPad _topaz;
        private Repository.Scriptel _scriptel;


        /// <summary>
        /// Next sets this to true. Close and every StartCapture reset it to false, so a caller can
        /// tell whether the dialog ended through Next.
        /// </summary>
        public bool nextFlag;

        private Button cmdClear;
        private Button cmdApplySig;
        private Button cmdClose;
        private PictureBox PbSignature;
        private MenuStrip MenuStrip1;
        private ToolStripMenuItem OptionsToolStripMenuItem;
        private Button cmdNext;
        private BackgroundWorker backgroundWorker1;
        private ToolStripMenuItem SetupToolStripMenuItem1;
        private ToolStripMenuItem OptionsToolStripMenuItem2;
        private ToolStripMenuItem SetupToolStripMenuItem;
        private SetupOptions _setupOptions = new SetupOptions();
        private IContainer components = null;

        public SignatureCapture()
        {
            InitializeComponent();
            _topaz = new Repository.TopazPad();
            // The Scriptel wrapper is handed the PictureBox. Topaz supplies its own control (Spn),
            // which SetSignatureControl later puts in the PictureBox's place.
            _scriptel = new Repository.Scriptel(PbSignature);
            ScriptelEvents();

            // This subscribes to every unhandled exception in the AppDomain, but Device_Removed
            // acts only on the thread named "SerialRecv".
            AppDomain currentDomain = System.AppDomain.CurrentDomain;
            currentDomain.UnhandledException += Device_Removed;

            _topaz.Spn.DeviceRemoved += TopazDev_Removed;
        }

        private void SignatureCapture_Load(object sender, EventArgs e)
        {
            UserSettings.GetUserSettings();
        }

        private void SignatureCapture_Shown(object sender, EventArgs e)
        {
            StartCapture();
        }

        /// <summary>
        /// Removes the PictureBox and docks the Topaz control at 12,12 with size 394x172. PenUp is
        /// detached before it is attached because StartCapture can run again from the Options menu;
        /// without this, TopazButton would fire once per call.
        /// </summary>
        private void SetSignatureControl(Topaz.SigPlusNET p)
        {
            Controls.Remove(PbSignature);
            p.BackColor = Color.White;
            p.ForeColor = Color.Black;
            p.Location = new System.Drawing.Point(12, 12);
            p.Name = "SigPlusNet1";
            p.Size = new System.Drawing.Size(394, 172);
            p.PenUp -= TopazButton;
            p.PenUp += TopazButton;
            Controls.Add(p);
        }

        private void CmdClose_Click(object sender, EventArgs e)
        {
            if (TopazConnected) _topaz.CloseDevice();
            if (ScriptelConnected) _scriptel.CloseDevice();
            nextFlag = false;
            Close();
        }

        private void CmdClear_Click(object sender, EventArgs e)
        {
            if (TopazConnected) _topaz.ClearScreen();
            if (ScriptelConnected) _scriptel.ClearScreen();
        }

        /// <summary>
        /// Devices are checked Topaz first, then Scriptel. A connected device with no signature
        /// shows a message and returns without closing, and nextFlag stays true. Unlike Save,
        /// neither device's CloseDevice is called here.
        /// </summary>
        private void CmdNext_Click(object sender, EventArgs e)
        {
            nextFlag = true;
            if (TopazConnected)
            {
                if (_topaz.CheckSignature())
                {
                    _topaz.GetSignature();
                    sigImage = _topaz.SigImage;
                    signature = _topaz.SigString;
                    _topaz.Spn.SetTabletState(0);
                }
                else
                {
                    Messages.NoSignature();
                    return;
                }
            }

            if (ScriptelConnected)
            {
                if (_scriptel.CheckSignature())
                {
                    _scriptel.GetSignature();
                    sigImage = _scriptel.SigImage;
                    signature = _scriptel.SigString;
                    _scriptel.ClearScreen();
                }
                else
                {
                    Messages.NoSignature();
                    return;
                }
            }
            Close();
        }

        /// <summary>
        /// Same flow as Next, except each device is closed after its signature is read, and
        /// nextFlag is left unchanged.
        /// </summary>
        private void CmdApplySig_Click(object sender, EventArgs e)
        {
            if (TopazConnected)
            {
                 if (_topaz.CheckSignature())
                 {
                     _topaz.GetSignature();
                     sigImage = _topaz.SigImage;
                    signature = _topaz.SigString;
                     _topaz.CloseDevice();
                 }
                 else
                 {
                     Messages.NoSignature();
                     return;
                 }
             }

             if (ScriptelConnected)
             {
                 if (_scriptel.CheckSignature())
                 {
                     _scriptel.GetSignature();
                     sigImage = _scriptel.SigImage;
                    signature = _scriptel.SigString;
                    _scriptel.CloseDevice();
                }
                 else
                 {
                     Messages.NoSignature();
                     return;
                 }
             }
            
            Close();
        }

        /// <summary>
        /// If Scriptel is present, the COM port controls in the setup dialog are hidden and ComTXT
        /// is set to "0". Only one tablet is initialized, with Topaz taking priority. For example,
        /// with both connected only _topaz.InitializeTablet runs. When neither is found, the setup
        /// dialog opens modally but nothing is probed again here; the Options menu path re-runs
        /// StartCapture.
        /// </summary>
        private void StartCapture()
        {
            TopazConnected = _topaz.IsConnected();
            ScriptelConnected = _scriptel.IsConnected();
            if (ScriptelConnected)
            {
                _setupOptions.COMRDO.Checked = false;
                _setupOptions.COMRDO.Visible = false;
                _setupOptions.ComTXT.Text = "0";
                _setupOptions.ComTXT.Visible = false;
                _setupOptions.Label1.Visible = false;
            }
            if (!TopazConnected && !ScriptelConnected)
            {
                Messages.NoDevice();
                _setupOptions.ShowDialog();
            }
            else if (TopazConnected) _topaz.InitializeTablet();
            else if (ScriptelConnected) _scriptel.InitializeTablet();

            if (TopazConnected) SetSignatureControl(_topaz.Spn);
            
            nextFlag = false;
        }

        /// <summary>
        /// Acts only when called off the UI thread by a Scriptel sender. A call made on the UI
        /// thread is ignored, unlike ScriptelNextButton, which clicks directly in that case.
        /// </summary>
        private void ScriptelClearButton(object sender, EventArgs e)
        {
            if (sender is Repository.Scriptel && cmdClear.InvokeRequired)
            {
                cmdClear.BeginInvoke(new Action(cmdClear.PerformClick));
            }
        }

        private void ScriptelOKButton(object sender, EventArgs e)
        {
            if (sender is Repository.Scriptel && cmdApplySig.InvokeRequired)
            {
                cmdApplySig.BeginInvoke(new Action(cmdApplySig.PerformClick));
            }
        }

        private void ScriptelNextButton(object sender, EventArgs e)
        {
            if (sender is Repository.Scriptel)
            {
                if (cmdNext.InvokeRequired) cmdNext.BeginInvoke(new Action(cmdNext.PerformClick));
                else cmdNext.PerformClick();
            }
        }

        /// <summary>
        /// Runs on every pen-up. It queries the three key-pad hotspots in the order Save, Clear,
        /// Next, and clicks the matching form button for each hotspot that returns a positive
        /// value.
        /// </summary>
        private void TopazButton(object sender, EventArgs e)
        {
            if (_topaz.Spn.KeyPadQueryHotSpot((int)TopazButtons.Save) > 0)
            {
                cmdApplySig.PerformClick();
            }
            if (_topaz.Spn.KeyPadQueryHotSpot((int)TopazButtons.Clear) > 0)
            {
                cmdClear.PerformClick();
            }
            if (_topaz.Spn.KeyPadQueryHotSpot((int)TopazButtons.Next) > 0)
            {
                cmdNext.PerformClick();
            }
        }

        private void ScriptelEvents()
        {
            _scriptel.ApplySignature += ScriptelOKButton;
            _scriptel.ClearSignature += ScriptelClearButton;
            _scriptel.NextSignature += ScriptelNextButton;
        }

        /// <summary>
        /// Re-runs StartCapture after the dialog so that device choices changed in Options take
        /// effect immediately.
        /// </summary>
        private void OptionsToolStripMenuItem2_Click(object sender, EventArgs e)
        {
            _setupOptions.ShowDialog();
            StartCapture();
        }
        private void TopazDev_Removed(object sender, EventArgs e)
        {
            Messages.DeviceDisconnected();
        }

        /// <summary>
        /// The thread must be alive and named "SerialRecv". In that case a disconnect message is
        /// shown and that thread is aborted; exceptions from any other thread pass through
        /// untouched.
        /// </summary>
        private void Device_Removed(object sender, UnhandledExceptionEventArgs e)
        {
            if (Thread.CurrentThread.IsAlive)
            {
                if (Thread.CurrentThread.Name == "SerialRecv")
                {
                    Messages.DeviceDisconnected();
                    Thread.CurrentThread.Abort();
                }
            }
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
        /// The layout for the form. ControlBox is off, so the Close button is the only on-form way
        /// out. Load reads the user settings before Shown starts the capture.
        /// </summary>
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(SignatureCapture));
            cmdClear = new Button();
            cmdApplySig = new Button();
            cmdClose = new Button();
            PbSignature = new PictureBox();
            MenuStrip1 = new MenuStrip();
            SetupToolStripMenuItem1 = new ToolStripMenuItem();
            OptionsToolStripMenuItem2 = new ToolStripMenuItem();
            SetupToolStripMenuItem = new ToolStripMenuItem();
            OptionsToolStripMenuItem = new ToolStripMenuItem();
            cmdNext = new Button();
            backgroundWorker1 = new BackgroundWorker();
            ((ISupportInitialize)PbSignature).BeginInit();
            MenuStrip1.SuspendLayout();
            SuspendLayout();
            // 
            // cmdClear
            // 
            cmdClear.Location = new Point(176, 201);
            cmdClear.Name = "cmdClear";
            cmdClear.Size = new Size(75, 23);
            cmdClear.TabIndex = 3;
            cmdClear.Text = "C&lear";
            cmdClear.UseVisualStyleBackColor = true;
            cmdClear.Click += CmdClear_Click;
            // 
            // cmdApplySig
            // 
            cmdApplySig.Location = new Point(257, 201);
            cmdApplySig.Name = "cmdApplySig";
            cmdApplySig.Size = new Size(75, 23);
            cmdApplySig.TabIndex = 6;
            cmdApplySig.Text = "&Save";
            cmdApplySig.UseVisualStyleBackColor = true;
            cmdApplySig.Click += CmdApplySig_Click;
            // 
            // cmdClose
            // 
            cmdClose.Location = new Point(338, 201);
            cmdClose.Name = "cmdClose";
            cmdClose.Size = new Size(75, 23);
            cmdClose.TabIndex = 4;
            cmdClose.Text = "&Close";
            cmdClose.UseVisualStyleBackColor = true;
            cmdClose.Click += CmdClose_Click;
            // 
            // PbSignature
            // 
            PbSignature.BackColor = Color.White;
            PbSignature.BorderStyle = BorderStyle.FixedSingle;
            PbSignature.Location = new Point(12, 21);
            PbSignature.Name = "PbSignature";
            PbSignature.Size = new Size(401, 172);
            PbSignature.TabIndex = 0;
            PbSignature.TabStop = false;
            // 
            // MenuStrip1
            // 
            MenuStrip1.Items.AddRange(new ToolStripItem[] { SetupToolStripMenuItem1, SetupToolStripMenuItem });
            MenuStrip1.Location = new Point(0, 0);
            MenuStrip1.Name = "MenuStrip1";
            MenuStrip1.Size = new Size(424, 24);
            MenuStrip1.TabIndex = 13;
            MenuStrip1.Text = "MenuStrip1";
            // 
            // SetupToolStripMenuItem1
            // 
            SetupToolStripMenuItem1.DropDownItems.AddRange(new ToolStripItem[] { OptionsToolStripMenuItem2 });
            SetupToolStripMenuItem1.Name = "SetupToolStripMenuItem1";
            SetupToolStripMenuItem1.Size = new Size(49, 20);
            SetupToolStripMenuItem1.Text = "S&etup";
            // 
            // OptionsToolStripMenuItem2
            // 
            OptionsToolStripMenuItem2.Name = "OptionsToolStripMenuItem2";
            OptionsToolStripMenuItem2.Size = new Size(116, 22);
            OptionsToolStripMenuItem2.Text = "&Options";
            OptionsToolStripMenuItem2.Click += OptionsToolStripMenuItem2_Click;
            // 
            // SetupToolStripMenuItem
            // 
            SetupToolStripMenuItem.Name = "SetupToolStripMenuItem";
            SetupToolStripMenuItem.Size = new Size(12, 20);
            // 
            // OptionsToolStripMenuItem
            // 
            OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem";
            OptionsToolStripMenuItem.Size = new Size(32, 19);
            // 
            // cmdNext
            // 
            cmdNext.Location = new Point(12, 199);
            cmdNext.Name = "cmdNext";
            cmdNext.Size = new Size(75, 23);
            cmdNext.TabIndex = 14;
            cmdNext.Text = "&Next";
            cmdNext.UseVisualStyleBackColor = true;
            cmdNext.Click += CmdNext_Click;
            // 
            // SignatureCapture
            // 
            AutoScaleDimensions = new SizeF(6F, 13F);
            AutoScaleMode = AutoScaleMode.Font;
            ClientSize = new Size(424, 236);
            ControlBox = false;
            Controls.Add(cmdNext);
            Controls.Add(cmdClose);
            Controls.Add(cmdApplySig);
            Controls.Add(cmdClear);
            Controls.Add(PbSignature);
            Controls.Add(MenuStrip1);
            FormBorderStyle = FormBorderStyle.FixedSingle;
            Icon = (Icon)resources.GetObject("$this.Icon");
            MainMenuStrip = MenuStrip1;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "SignatureCapture";
            StartPosition = FormStartPosition.CenterScreen;
            Text = "Preparer Signature Capture";
            Load += SignatureCapture_Load;
            Shown += SignatureCapture_Shown;
            ((ISupportInitialize)PbSignature).EndInit();
            MenuStrip1.ResumeLayout(false);
            MenuStrip1.PerformLayout();
            ResumeLayout(false);
            PerformLayout();
        }
    }
}
