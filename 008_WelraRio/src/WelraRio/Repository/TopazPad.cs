/*
 * Drives a SigPlusNET pad behind ISignature, reading its connection choices from Settings.
 * IsConnected picks one of three paths. If Hosted is set, it probes the configured COM port on a
 * task limited to 2 seconds. If IsCitrixPad finds a device or ComPort is positive, it uses a COM
 * connection; otherwise it uses tablet type 6 with a connect query. InitializeTablet then sets the
 * tablet geometry and, outside hosted mode, draws LCD buttons through SetLCD. GetSignature exports
 * a 250 by 75 image and the pad's signature string.
 */
using WelraRio.Properties;
using System;
using System.Drawing;
using System.IO.Ports;
using System.Management;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;
using Topaz;
using System.Text.RegularExpressions;

namespace WelraRio.Repository {
    public class TopazPad : ISignature {
        public PictureBox PicBox { get; set; }
        public SigPlusNET Spn { get; set; }

        public Image SigImage { get; set; }

        public string SigString { get; set; }

        public bool _tabletConnected = false;
        public TopazPad() {
            Spn = new SigPlusNET();
        }
        public bool IsConnected() {
            if (!string.IsNullOrEmpty(Settings.Default.Hosted)) {
                CancellationTokenSource cts = new CancellationTokenSource();
                CancellationToken token = cts.Token;
                cts.CancelAfter(TimeSpan.FromSeconds(2));

                try {
                    SigPlusNET spn = Spn;
                    Task<bool> task = Task.Run(() => {
                        // The probe turns test mode and tablet state on, reads the state, then
                        // switches both off again. A successful probe therefore leaves the tablet
                        // off.
                        spn.SetTabletComTest(0);
                        spn.SetTabletState(0);
                        spn.SetTabletComPort(Settings.Default.ComPort);
                        spn.SetTabletComTest(1);
                        spn.SetTabletState(1);
                        bool connected = spn.GetTabletState() == 1;
                        spn.SetTabletState(0);
                        spn.SetTabletComTest(0);
                        return connected;
                    }, token);
                    // Wait throws once the token cancels after 2 s. Spn is then replaced, so later
                    // calls use a new instance, and the pad counts as not connected.
                    task.Wait(token);
                    _tabletConnected = task.Result;
                }
                catch (Exception) {
                    cts.Cancel();
                    cts.Dispose();
                    _tabletConnected = false;
                    Spn = new SigPlusNET();
                }

                return _tabletConnected;
            }

            // IsCitrixPad always runs first and may rewrite Settings.ComPort, so the port set just
            // below can be the one it detected.
            if (IsCitrixPad() || Settings.Default.ComPort > 0) {
                Spn.SetTabletState(0);
                Spn.SetTabletType(0);
                Spn.SetTabletComPort(Settings.Default.ComPort);
                Spn.SetTabletState(1);
                Spn.ClearTablet();
                Spn.SetJustifyMode(1);
                _tabletConnected = Spn.GetTabletState() == 1;
            }
            else {
                Spn.SetTabletState(0);
                Spn.SetTabletType(6);
                Spn.SetTabletState(1);
                Spn.ClearTablet();
                Spn.SetJustifyMode(1);
                // On this path, connection is judged by TabletConnectQuery rather than by reading
                // back the tablet state.
                _tabletConnected = Spn.TabletConnectQuery();
            }

            return _tabletConnected;
        }

        public void GetSignature() {
            // Size and format are set before export, so SigImage always comes out 250 by 75
            // whatever was set before.
            Spn.SetJustifyMode(1);
            Spn.SetImageXSize(250);
            Spn.SetImageYSize(75);
            Spn.SetImageFileFormat(4);
            SigImage = Spn.GetSigImage();
            SigString = Spn.GetSigString();
        }

        public void ClearScreen() {
            // With LCD enabled, the display is refreshed and its buttons redrawn before the ink is
            // cleared.
            if (Convert.ToBoolean(Settings.Default.LCD)) {
                ClearLCDScreen();
            }
            Spn.ClearTablet();
        }

        public void ClearLCDScreen() {
            // Clears the full 240 by 64 area, which wipes the buttons, so SetLCD has to redraw
            // them.
            Spn.LCDRefresh(0, 0, 0, 240, 64);
            SetLCD();
        }

        public void InitializeTablet() {
            ClearScreen();
            // The tablet is switched off while it is configured and back on once configuration is
            // done.
            Spn.SetTabletState(0);
            if (!string.IsNullOrEmpty(Settings.Default.Hosted)) {
                Spn.SetTabletComPort(Settings.Default.ComPort);
            }

            // UseCom nonzero selects type 0, the same COM type IsConnected uses, and zero selects
            // type 6.
            Spn.SetTabletType(Convert.ToBoolean(Settings.Default.UseCom)
                ? 0
                : 6);
            Spn.SetImagePenWidth(10);
            Spn.SetDisplayPenWidth((short)1);
            // The logical size matches the start and stop ranges: 2400 minus 400 is 2000 and 1050
            // minus 350 is 700.
            Spn.SetTabletLogicalXSize(2000);
            Spn.SetTabletLogicalYSize(700);
            Spn.SetTabletXStart(400);
            Spn.SetTabletXStop(2400);
            Spn.SetTabletYStart(350);
            Spn.SetTabletYStop(1050);
            Spn.SetTabletBaudRate(19200);
            Spn.SetTabletFilterPoints(4);
            Spn.SetTabletState(1);

            // In hosted mode the LCD is not touched, so no buttons or capture mode are set up.
            if (string.IsNullOrEmpty(Settings.Default.Hosted)) {
                SetLCD();
            }

            Spn.SetSigWindow(1, 0, 0, 200, 64);
        }

        private void SetLCD() {
            bool lcdFlag = Convert.ToBoolean(Settings.Default.LCD);
            if (!lcdFlag) {
                // Without an LCD, an area 200 wide is refreshed, hotspots are removed, and capture
                // mode 1 is used.
                Spn.LCDRefresh(0, 0, 0, 200, 64);
                Spn.KeyPadClearHotSpotList();
                Spn.SetLCDCaptureMode(1);
                Spn.ClearTablet();
                return;
            }
            Spn.LCDSetTabletMap(0, 240, 64, 100, 0, 1900, 700);
            // Buttons are drawn at x 200 in rows starting at 0, 21 and 42, with 40 by 20 hotspots
            // numbered 1 to 3. The signature window stops at x 200, so ink stays left of the
            // buttons.
            Spn.LCDSendGraphic(0, 2, 200, 0, BmpImages.OK);
            Spn.KeyPadAddHotSpot(1, 1, 200, 2, 40, 20);
            Spn.LCDSendGraphic(0, 2, 200, 21, BmpImages.Clear);
            Spn.KeyPadAddHotSpot(2, 1, 200, 22, 40, 20);
            Spn.LCDSendGraphic(0, 2, 200, 42, BmpImages.Next);
            Spn.KeyPadAddHotSpot(3, 1, 200, 43, 40, 20);
            Spn.LCDSetWindow(0, 0, 200, 64);
            Spn.ClearTablet();
            Spn.SetSigWindow(1, 0, 0, 200, 64);
            Spn.LCDSetWindow(0, 0, 200, 64);
            Spn.SetLCDCaptureMode(2);
        }


        public bool CheckSignature() {
            // True once the pad reports at least one stroke.
            return Spn.GetNumberOfStrokes() > 0;
        }

        public void CloseDevice() {
            ClearScreen();
            Spn.Close();
        }

        public bool IsCitrixPad() {
            bool citrixPad = false;
            // Looks up Plug and Play entries whose device ID contains FTDIBUS through WMI.
            ManagementObjectSearcher searcher = new ManagementObjectSearcher("SELECT * FROM Win32_PnPEntity WHERE PNPDeviceID Like '%FTDIBUS%'");
            using (searcher) {
                using (ManagementObjectCollection results = searcher.Get()) {
                    if (results.Count > 0) {
                        foreach (ManagementObject mo in results) {
                            // Takes the first run of digits in the device name as the COM port, so
                            // "USB Serial Port (COM3)" gives 3. With several matches, the last one
                            // that has digits wins.
                            Match m = Regex.Match(mo["Name"].ToString(), @"(\d+)");
                            if (!m.Success) continue;
                            Settings.Default.ComPort = Int32.Parse(m.Groups[1].Value);
                            // Each match switches Settings to COM mode and saves at once, which
                            // changes what later IsConnected and InitializeTablet calls use.
                            Settings.Default.UseCom = 1;
                            Settings.Default.USB = 0;
                            Settings.Default.Save();
                            citrixPad = true;
                        }
                    }
                }
            }

            return citrixPad;
        }
    }
}
