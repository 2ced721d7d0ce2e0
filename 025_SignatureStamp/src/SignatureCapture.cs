/*
 * Runs a one-shot signature form. The command-line arguments name the output file, Load rejects a
 * run without one, and Shown probes for a pad and starts capture. Whichever pad is found becomes
 * Pad. The on-screen buttons, the Topaz hotspots and the Scriptel events all lead to the same
 * three actions: save and close, clear, or close with Cancel. WndProc watches device arrival and
 * removal, so a pad plugged in later starts capture and a removed one is released. The two
 * Connected flags are the shared state, and CloseDevices resets both on every exit and restart.
 */
using System;
using System.Drawing;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using SignatureStamp.Repository;
using SignatureStamp.WindowsProcess;

namespace SignatureStamp
{
    /// <summary>
    /// Captures one signature on a Topaz or Scriptel pad and writes it to the file named on the
    /// command line (program, file, password). OK writes the file, Clear starts over, Cancel
    /// closes without a file. The pad's own buttons do the same.
    /// </summary>
    public class SignatureCapture : Form
    {
        private readonly CommandLine _commandLine;
        private readonly TopazPad _topaz;
        private readonly Scriptel _scriptel;
        private readonly SetupOptions _setupOptions = new SetupOptions();
        /// <summary>
        /// After StartCapture at most one of these is true, because the Scriptel flag is only
        /// probed while the Topaz one is false.
        /// </summary>
        private bool TopazConnected;
        private bool ScriptelConnected;

        private Button cmdApplySig;
        private Button cmdClear;
        private Button cmdClose;
        private Button cmdSetup;
        private PictureBox PbSignature;

        /// <summary>
        /// The first element of GetCommandLineArgs is the executable path, so after Skip(1) args[0]
        /// is the program value.
        /// </summary>
        public SignatureCapture() : this(Environment.GetCommandLineArgs().Skip(1).ToArray())
        {
        }

        public SignatureCapture(string[] args)
        {
            InitializeComponent();
            // With fewer than two arguments _commandLine stays null and Load closes the form. A
            // missing third argument becomes an empty password: args {"app", "sig.png"} gives
            // FileName "sig.png" and Password empty.
            if (args.Length >= 2)
                _commandLine = new CommandLine { Program = args[0], FileName = args[1], Password = args.Length > 2 ? args[2] : string.Empty };
            _topaz = new TopazPad();
            _scriptel = new Scriptel(PbSignature);
            // Scriptel buttons arrive on the pad's read thread.
            _scriptel.ApplySignature += (s, e) => BeginInvoke((Action)ApplySignature);
            _scriptel.ClearForm += (s, e) => BeginInvoke((Action)ClearForm);
            _scriptel.CloseSigPad += (s, e) => BeginInvoke((Action)CloseSigPad);
        }

        /// <summary>
        /// Null when no pad is connected, which callers test to tell the user there is no device.
        /// Topaz is preferred if both flags were set.
        /// </summary>
        private ISignature Pad => TopazConnected ? _topaz : ScriptelConnected ? (ISignature)_scriptel : null;

        private void SignatureCapture_Load(object sender, EventArgs e)
        {
            // Without a file name there is nowhere to write the signature, so the form reports it
            // and closes before reading user settings.
            if (_commandLine == null || string.IsNullOrEmpty(_commandLine.FileName))
            {
                Messages.InvalidRunTime();
                Close();
                return;
            }
            UserSettings.GetUserSettings();
        }

        private void SignatureCapture_Shown(object sender, EventArgs e)
        {
            StartCapture();
        }

        /// <summary>
        /// Topaz is probed first; with neither pad the user is told and the form waits for one to
        /// be plugged in.
        /// </summary>
        private void StartCapture()
        {
            // Scriptel is only tried when Topaz is absent, which keeps the two flags exclusive.
            TopazConnected = _topaz.IsConnected();
            ScriptelConnected = !TopazConnected && _scriptel.IsConnected();
            if (TopazConnected)
            {
                _topaz.InitializeTablet();
                // Only Topaz needs its own control placed on the form; Scriptel draws into the
                // PictureBox given to its constructor.
                SetSignatureControl(_topaz.Spn);
            }
            else if (ScriptelConnected)
                _scriptel.InitializeTablet();
            else
                Messages.NoDevice();
        }

        /// <summary>
        /// Swaps the drawing box for the Topaz control, whose pen-up drives the pad's hotspots.
        /// </summary>
        private void SetSignatureControl(Topaz.SigPlusNET p)
        {
            // The Topaz control takes the PictureBox's position and its 394 by 172 size, so the
            // layout is unchanged.
            Controls.Remove(PbSignature);
            p.BackColor = Color.White;
            p.ForeColor = Color.Black;
            p.Location = PbSignature.Location;
            p.Name = "SigPlusNet1";
            p.Size = new Size(394, 172);
            // Removing before adding leaves a single PenUp handler when StartCapture runs again
            // after a reconnect or Setup. Without it, one hotspot press would fire its action more
            // than once.
            p.PenUp -= TopazButton;
            p.PenUp += TopazButton;
            Controls.Add(p);
        }

        private void TopazButton(object sender, EventArgs e)
        {
            // Hotspots are checked in the order 1, 2, 3, and the first nonzero one wins; a pen-up
            // outside all three does nothing.
            if (_topaz.Spn.KeyPadQueryHotSpot(1) > 0)
                ApplySignature();
            else if (_topaz.Spn.KeyPadQueryHotSpot(2) > 0)
                ClearForm();
            else if (_topaz.Spn.KeyPadQueryHotSpot(3) > 0)
                CloseSigPad();
        }

        private void ApplySignature()
        {
            ISignature pad = Pad;
            if (pad == null)
            {
                Messages.NoDevice();
                return;
            }
            // An empty capture is not written, and the form stays open so the user can sign.
            if (!pad.CheckSignature())
            {
                Messages.NoSignature();
                return;
            }
            pad.GetSignature(_commandLine.FileName);
            // FormClosed calls CloseDevices again after Close, but that second call does nothing
            // because both flags are already false.
            CloseDevices();
            DialogResult = DialogResult.OK;
            Close();
        }

        private void ClearForm()
        {
            Pad?.ClearScreen();
        }

        private void CloseSigPad()
        {
            CloseDevices();
            DialogResult = DialogResult.Cancel;
            Close();
        }

        private void CloseDevices()
        {
            // The flags decide which pad to release and are then cleared, so Pad becomes null and
            // a repeated call does nothing.
            if (TopazConnected) _topaz.CloseDevice();
            if (ScriptelConnected) _scriptel.CloseDevice();
            TopazConnected = false;
            ScriptelConnected = false;
        }

        /// <summary>
        /// A pad plugged in or removed (WM_DEVICECHANGE for a device interface or a port).
        /// </summary>
        protected override void WndProc(ref Message m)
        {
            // LParam is tested for zero first because the broadcast header is read from it;
            // messages without one fall through to the base handler.
            if (m.Msg == TS.WM_DEVICECHANGE && m.LParam != IntPtr.Zero)
            {
                int deviceType = Marshal.PtrToStructure<TS.DEV_BROADCAST_HDR>(m.LParam).dbch_devicetype;
                if (deviceType == TS.DBT_DEVTYP_DEVICEINTERFACE || deviceType == TS.DBT_DEVTYP_PORT)
                {
                    // Arrival restarts capture only while no pad is active, so a second device
                    // does not reinitialise the current one. Any interface or port removal while a
                    // pad is active releases it.
                    if ((int)m.WParam == (int)TS.WM_DEVICECHANGE_enum.DBT_DEVICEARRIVAL && Pad == null)
                    {
                        Messages.DeviceInserted();
                        StartCapture();
                    }
                    else if ((int)m.WParam == (int)TS.WM_DEVICECHANGE_enum.DBT_DEVICEREMOVECOMPLETE && Pad != null)
                    {
                        CloseDevices();
                        Messages.DeviceRemoved();
                    }
                }
            }
            // The base handler still runs for every message, so normal window handling continues.
            base.WndProc(ref m);
        }

        private void SignatureCapture_FormClosed(object sender, FormClosedEventArgs e)
        {
            CloseDevices();
        }

        private void CmdApplySig_Click(object sender, EventArgs e) => ApplySignature();

        private void CmdClear_Click(object sender, EventArgs e) => ClearForm();

        private void CmdClose_Click(object sender, EventArgs e) => CloseSigPad();

        /// <summary>
        /// The Setup the pad messages point to; a saved setup is probed again.
        /// </summary>
        private void CmdSetup_Click(object sender, EventArgs e)
        {
            // Only a setup saved with OK drops the current pad and probes again, so the changed
            // settings take effect; otherwise capture keeps running.
            if (_setupOptions.ShowDialog(this) != DialogResult.OK)
                return;
            CloseDevices();
            StartCapture();
        }

        private void InitializeComponent()
        {
            cmdApplySig = new Button();
            cmdClear = new Button();
            cmdClose = new Button();
            cmdSetup = new Button();
            PbSignature = new PictureBox();
            ((System.ComponentModel.ISupportInitialize)PbSignature).BeginInit();
            SuspendLayout();
            // 
            // PbSignature
            // 
            PbSignature.BackColor = Color.White;
            PbSignature.BorderStyle = BorderStyle.FixedSingle;
            PbSignature.Location = new Point(12, 12);
            PbSignature.Name = "PbSignature";
            PbSignature.Size = new Size(394, 172);
            PbSignature.TabStop = false;
            // 
            // cmdClear
            // 
            cmdClear.Location = new Point(169, 192);
            cmdClear.Name = "cmdClear";
            cmdClear.Size = new Size(75, 23);
            cmdClear.TabIndex = 1;
            cmdClear.Text = "C&lear";
            cmdClear.Click += CmdClear_Click;
            // 
            // cmdApplySig
            // 
            cmdApplySig.Location = new Point(250, 192);
            cmdApplySig.Name = "cmdApplySig";
            cmdApplySig.Size = new Size(75, 23);
            cmdApplySig.TabIndex = 0;
            cmdApplySig.Text = "&OK";
            cmdApplySig.Click += CmdApplySig_Click;
            // 
            // cmdClose
            // 
            cmdClose.Location = new Point(331, 192);
            cmdClose.Name = "cmdClose";
            cmdClose.Size = new Size(75, 23);
            cmdClose.TabIndex = 2;
            cmdClose.Text = "&Cancel";
            cmdClose.Click += CmdClose_Click;
            // 
            // cmdSetup
            // 
            cmdSetup.Location = new Point(12, 192);
            cmdSetup.Name = "cmdSetup";
            cmdSetup.Size = new Size(75, 23);
            cmdSetup.TabIndex = 3;
            cmdSetup.Text = "S&etup";
            cmdSetup.Click += CmdSetup_Click;
            // 
            // SignatureCapture
            // 
            ClientSize = new Size(418, 227);
            Controls.Add(PbSignature);
            Controls.Add(cmdClear);
            Controls.Add(cmdApplySig);
            Controls.Add(cmdClose);
            Controls.Add(cmdSetup);
            FormBorderStyle = FormBorderStyle.FixedSingle;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "SignatureCapture";
            StartPosition = FormStartPosition.CenterScreen;
            Text = "Signature Capture";
            Load += SignatureCapture_Load;
            Shown += SignatureCapture_Shown;
            FormClosed += SignatureCapture_FormClosed;
            ((System.ComponentModel.ISupportInitialize)PbSignature).EndInit();
            ResumeLayout(false);
        }
    }
}
