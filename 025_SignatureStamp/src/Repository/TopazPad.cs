/*
 * Wraps a Topaz SigPlusNET control and decides from saved settings how to reach the pad.
 * IsConnected tries a hosted pad through its COM port with a two-second limit, then a Citrix or
 * serial pad through its COM port, and otherwise a USB pad. InitializeTablet then maps tablet
 * coordinates to the capture window and, when the LCD setting is on, draws OK, Clear and Cancel
 * hot spots through SetLCD. IsCitrixPad writes the COM port it finds into Settings, which the
 * connection code reads right afterwards.
 */
using System;
using System.Drawing;
using System.Management;
using System.Text.RegularExpressions;
using System.Threading;
using System.Threading.Tasks;
using Topaz;
using SignatureStamp.Properties;

namespace SignatureStamp.Repository
{
    public class TopazPad : ISignature
    {
        public SigPlusNET Spn { get; set; }
        public EventHandler DeviceRemoved;
        public TopazPad()
        {
            Spn = new SigPlusNET();
        }

        #region ISignature Members

        public string SigString { get; set; }
        public System.Drawing.Image SigImage { get; set; }

        #endregion

        /// <summary>
        /// Caches the result of the last IsConnected call.
        /// </summary>
        public bool _tabletConnected = false;


        public bool IsConnected()
        {

            //hosted realm
            if (!string.IsNullOrEmpty(Settings.Default.Hosted))
            {
                // Cancels the token after two seconds. Wait(token) then throws, which caps how
                // long a disconnected hosted pad can stall the probe.
                var consourceent = new CancellationTokenSource();
                var token = consourceent.Token;
                consourceent.CancelAfter(TimeSpan.FromSeconds(2));

                try
                {
                    //the premise behind this is that the sigpad when disconnected takes time so it waits for the task to cancel if timed out
                    var pad = Spn;
                    var connectionTask = Task.Run(() =>
                    {
                        pad.SetTabletComTest(0);
                        pad.SetTabletState(0);
                        pad.SetTabletComPort(Settings.Default.ComPort);
                        pad.SetTabletComTest(1);
                        pad.SetTabletState(1);


                        var connected = pad.GetTabletState() == 1; //will return 1 if connected
                        // Tablet state and COM test are switched back off after the reading, so
                        // the probe leaves the pad idle.
                        pad.SetTabletState(0);
                        pad.SetTabletComTest(0);
                        return connected;
                    }, token);

                    connectionTask.Wait(token);
                    // Result is read only after Wait returns. A fault inside the task surfaces
                    // from Wait and is handled by the catch below.
                    _tabletConnected = connectionTask.Result;
                }
                catch (Exception)
                {
                    consourceent.Cancel();
                    consourceent.Dispose();
                    _tabletConnected = false;
                    // After a timeout or a fault, a new control replaces the one the probe may
                    // still be holding.
                    Spn = new SigPlusNET();
                }

                return _tabletConnected;
            }


            //for citrix realm + serial port pads ex Signature Gem
            if (IsCitrixPad() || Settings.Default.ComPort > 0)
            {
                Spn.SetTabletState(0);
                Spn.SetTabletType(0);
                Spn.SetTabletComPort(Settings.Default.ComPort);
                Spn.SetTabletState(1);
                Spn.ClearTablet();
                Spn.SetJustifyMode(1);

                _tabletConnected = Spn.GetTabletState() == 1; //will return 1 if connected
                return _tabletConnected;
            }
            //end of citrix realm


            //usb based pads
            Spn.SetTabletState(0);
            // Tablet type 6 is used for USB pads, and type 0 in the serial branch above, the same
            // choice InitializeTablet makes from UseCom.
            Spn.SetTabletType(6);
            Spn.SetTabletState(1);
            Spn.ClearTablet();
            Spn.SetJustifyMode(1);

            _tabletConnected = Spn.TabletConnectQuery();
            return _tabletConnected;

        }

        public void GetSignature(string saveFileName)
        {
            // The export size is set before GetSigImage, so the image is always 394 by 172
            // whatever the pad's size.
            Spn.SetImageXSize(394);
            Spn.SetImageYSize(172);
            SigImage = Spn.GetSigImage();            
            SigString = Spn.GetSigString();
            Spn.ExportSigFile(saveFileName);
        }

        public void ClearScreen()
        {
            if (Convert.ToBoolean(Settings.Default.LCD))
                ClearLCDScreen();

            // The stroke data is cleared whether or not there is an LCD. With an LCD, the screen
            // is first wiped and redrawn through ClearLCDScreen.
            Spn.ClearTablet();
        }

        public void ClearLCDScreen()
        {
            Spn.LCDRefresh(0, 0, 0, 240, 64);
            // Wiping the LCD also erases the button graphics, so SetLCD draws them again.
            SetLCD();
        }

        public void InitializeTablet()
        {
            // Clears before the tablet is turned off, so no earlier strokes carry into the new
            // session.
            ClearScreen();

            // The tablet is kept off while it is configured and is turned on only after the filter
            // is set.
            Spn.SetTabletState(0);

            if (!string.IsNullOrEmpty(Settings.Default.Hosted))
                Spn.SetTabletComPort(Settings.Default.ComPort);

            Spn.SetTabletType(Convert.ToBoolean(Settings.Default.UseCom) ? 0 : 6);
            Spn.SetImagePenWidth(40);
            Spn.SetDisplayPenWidth(2);
            // The logical size matches the start and stop ranges below: 2400 − 400 = 2000 wide and
            // 1050 − 350 = 700 high.
            Spn.SetTabletLogicalXSize(2000);
            Spn.SetTabletLogicalYSize(700);
            Spn.SetTabletXStart(400);
            Spn.SetTabletXStop(2400);
            Spn.SetTabletYStart(350);
            Spn.SetTabletYStop(1050);
            Spn.SetTabletBaudRate(19200);

            //set filter
            Spn.SetTabletFilterPoints(4);
            Spn.SetTabletState(1);
            // Hosted pads skip the LCD setup, so no hot spots are drawn for them.
            if (string.IsNullOrEmpty(Settings.Default.Hosted))
                SetLCD();

            Spn.SetSigWindow(1, 0, 0, 200, 64);
        }

        void SetLCD()
        {
            var LCDEnable = Convert.ToBoolean(Settings.Default.LCD);

            //if no LCD
            if (!LCDEnable)
            {
                //clear screen
                Spn.LCDRefresh(0, 0, 0, 200, 64);
                //clear key
                Spn.KeyPadClearHotSpotList();
                //switch to no LCD
                Spn.SetLCDCaptureMode(1);
                Spn.ClearTablet();

                return;
            }

            Spn.LCDSetTabletMap(0, 240, 64, 100, 0, 1900, 700);
            // Each graphic is drawn at x 200, right of the 200-wide signature window. Its hot spot
            // (1 OK, 2 Clear, 3 Cancel) is a 40 by 20 box at nearly the same spot.
            Spn.LCDSendGraphic(0, 2, 200, 0, BmpImages.OK);
            Spn.KeyPadAddHotSpot(1, 1, 200, 2, 40, 20);

            Spn.LCDSendGraphic(0, 2, 200, 21, BmpImages.Clear);
            Spn.KeyPadAddHotSpot(2, 1, 200, 22, 40, 20);

            Spn.LCDSendGraphic(0, 2, 200, 42, BmpImages.Cancel);
            Spn.KeyPadAddHotSpot(3, 1, 200, 43, 40, 20);

            // The signature window is limited to x 0–200 by 64 high, so ink stays left of the
            // button column.
            Spn.LCDSetWindow(0, 0, 200, 64);
            Spn.ClearTablet();
            Spn.SetSigWindow(1, 0, 0, 200, 64);


            Spn.LCDSetWindow(0, 0, 200, 64);

            // Capture mode 2 is set last, after the graphics, hot spots and windows are in place.
            Spn.SetLCDCaptureMode(2);
        }

        #region Methods

        public bool CheckSignature()
        {
            // True once at least one stroke has been captured since the last ClearTablet.
            return Spn.GetNumberOfStrokes() > 0;
        }

        #endregion

        public void CloseDevice()
        {
            // Clears the pad, including its LCD when enabled, before the control is closed.
            ClearScreen();
            Spn.Close();
        }

        //Citrix devices expose a different vid or pid, so the pad is found through the FTDI bus and its com port is stored
        public bool IsCitrixPad()
        {
            // Stays false unless some matched entity's name contains a digit.
            bool response = false;
            var searcher = new ManagementObjectSearcher
              ("SELECT * FROM Win32_PnPEntity WHERE PNPDeviceID Like '%FTDIBUS%'");

            using (searcher)
                using (ManagementObjectCollection collection = searcher.Get())
                    if (collection.Count > 0)
                    {
                        foreach (var queryObj in collection)
                        {
                            PropertyDataCollection prop = queryObj.Properties;

                            // Takes the first run of digits in the name as the COM port, for
                            // example "USB Serial Port (COM3)" gives 3.
                            Match m = Regex.Match(queryObj["Name"].ToString(), @"(\d+)");
                            

                            if (m.Success)
                            {
                                // Each matching entity overwrites the stored port and saves, so
                                // when several match, the last one wins.
                                Settings.Default.ComPort = int.Parse(m.Groups[1].Value);
                                Settings.Default.UseCom = Convert.ToInt32(true);
                                Settings.Default.USB = Convert.ToInt32(false);

                                Settings.Default.Save();
                                response = true;
                            }
                        }
                    }

            return response;
        }
    }
}
