/*
 * Drives a signature pad through the ProScript library: it takes the first attached device, opens
 * it, optionally lays out an on-pad screen with OK, Clear and Close buttons, and starts a
 * background read loop. Pen coordinates arrive through ReceiveCoordinateEvent, are added to
 * scriptelSig and are redrawn into PicBox on the UI thread. Button presses become the
 * ApplySignature, ClearForm and CloseSigPad events. The device field is set only by IsConnected or
 * the attach notification, so one of these must run before InitializeTablet or ClearScreen
 * dereference it. GetSignature renders the accumulated strokes to a file, and CloseDevice ends the
 * read loop by closing the device.
 */
using FileHelpers;
using ProScript;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Management;
using System.Text.RegularExpressions;
using System.Threading;
using System.Windows.Forms;
using SignatureStamp.Properties;

namespace SignatureStamp.Repository
{
    public class Scriptel : ISignature, IInputListener, IDeviceNotificationListener
    {
        public PictureBox PicBox;
        /// <summary>
        /// Collects every coordinate received from the pad. ClearScreen replaces it with a fresh
        /// instance, which is how old strokes are discarded.
        /// </summary>
        public Signature scriptelSig = new Signature();
        public Device device;
        public ProScript.Screen blankScreen;
        public RegionButton okButton;
        public RegionButton closeButton;
        public RegionButton clearButton;
        /// <summary>
        /// Set to true by IsConnected once a device is found. Reset only by CloseDevice, and only
        /// when that method's body does not throw.
        /// </summary>
        public bool conn = false;
        public FileHelperEngine<ScriptelSigFile> engine = new FileHelperEngine<ScriptelSigFile>();
        /// <summary>
        /// Snapshot taken once, when the object is constructed. A pad plugged in later does not
        /// appear here, only through ReceiveDeviceAttachedNotification.
        /// </summary>
        public List<Device> devices = DeviceManager.GetAttachedDevices();

        public event EventHandler ApplySignature;
        public event EventHandler ClearForm;
        public event EventHandler CloseSigPad;

        public Scriptel(PictureBox pbs)
        {
            PicBox = pbs;
            okButton = new RegionButton();
            closeButton = new RegionButton();
            clearButton = new RegionButton();
            blankScreen = new ProScript.Screen();
        }

        #region ISignature Members
        public string SigString { get; set; }
        public Image SigImage { get; set; }
        public string Imagecoords { get; set; }

        public bool IsConnected()
        {

            // With an empty snapshot, device is left untouched and the current conn value is
            // returned, which is false unless an earlier call had found a device.
            if (devices.Count<=0)
                return conn;
            
            
            // Only the first attached device is used. Being in the list counts as connected;
            // nothing is opened or probed here.
            device = devices[0];
            conn = true;

            return conn;
        }

        public void GetSignature(string saveFileName)
        {
            var imgDetails = new List<ScriptelSigFile>();

            // Rendered at the picture box's current size, black ink on white with a pen width of
            // 2, the same settings as the live preview, so the saved image matches what the user
            // saw.
            SigImage = scriptelSig.RenderSignature(PicBox.Width, PicBox.Height, Color.Black, Color.White, 2);

            using (var ms = new MemoryStream())
            {
                SigImage.Save(ms, ImageFormat.Bmp);

                // SigString holds the BMP bytes as Base64. It is filled even when the method
                // returns early below.
                SigString = Convert.ToBase64String(ms.ToArray());
            }



            Imagecoords = string.Empty;

            foreach (var stroke in scriptelSig.GetStrokes())
                foreach (var point in stroke)
                {
                    // Each point adds its four values back to back, with no separator between
                    // points or values.
                    Imagecoords += $"{point.IsDataSource()}{point.IsPenDown()}{point.GetX()}{point.GetY()}";
                }

            // With no strokes, no file is written, but SigImage and SigString still hold the blank
            // rendering.
            if (string.IsNullOrEmpty(Imagecoords))
                return;

            imgDetails.Add(new ScriptelSigFile
            {
                ImageToCoordinates = Imagecoords,
                ImageToString = SigString
            });

            // Writes one record, holding both the coordinate string and the Base64 image, to the
            // target path.
            engine.WriteFile(saveFileName, imgDetails);

        }



        public void ClearScreen()
        {
            // Throws if device was never set, so a device must already have been found.
            device.ClearScreen();
            PicBox.Image = null;
            SigString = string.Empty;

            // A new Signature empties the stroke list, so CheckSignature returns false until more
            // pen-down points arrive. Imagecoords and SigImage keep their old values.
            scriptelSig = new Signature();
        }

        void OpenDevice()
        {
            try
            {
                // Listener registration, opening and region reset happen only for a closed device.
                // Registering before Open means no input is delivered before this object is
                // listening.
                if (!device.IsOpen())
                {
                    device.RegisterInputListener(this);
                    device.Open();
                    device.ClearScreen();
                    device.RestoreDefaultRegions();
                   
                }


                // Without the LCD setting, the pad is simply switched to its screen 5 and no
                // button regions are built.
                if (!Convert.ToBoolean(Settings.Default.LCD))
                {
                    device.SetActiveScreen(5);
                }
                else
                {

                    device.SetActiveScreen(4);
                    // Region numbers 5, 6 and 7 must match those tested in ReceiveButtonEvent: 5
                    // raises ApplySignature, 6 ClearForm and 7 CloseSigPad. The three buttons
                    // share x 196 to 238 and are stacked at y 0–18, 22–38 and 42–60.
                    okButton.SetNumber(5);
                    okButton.SetCaption("OK");
                    //setup button location, position
                    okButton.SetX1(196); okButton.SetX2(238);
                    okButton.SetY1(0); okButton.SetY2(18);
                    //Setup the Region colors
                    okButton.SetColorBackground(Color.White);
                    okButton.SetColorForeground(Color.Black);
                    okButton.SetVisible(true);
                    okButton.SetDecode(true);
                    okButton.SetEnabled(true);
                    okButton.SetConfirmOnSelect(true);
                    okButton.SetHighlightOnSelect(true);
                    okButton.SetHasFrame(true);
                    okButton.SetOutputToHost(true);
                    okButton.SetUseResource(false);

                    clearButton.SetNumber(6);
                    clearButton.SetCaption("Clear");
                    //setup button location, position
                    clearButton.SetX1(196); clearButton.SetX2(238);
                    clearButton.SetY1(22); clearButton.SetY2(38);
                    //Setup the Region colors
                    clearButton.SetColorBackground(Color.White);
                    clearButton.SetColorForeground(Color.Black);
                    clearButton.SetVisible(true);
                    clearButton.SetDecode(true);
                    clearButton.SetEnabled(true);
                    clearButton.SetConfirmOnSelect(true);
                    clearButton.SetHighlightOnSelect(true);
                    clearButton.SetHasFrame(true);
                    clearButton.SetOutputToHost(true);
                    clearButton.SetUseResource(false);

                    closeButton.SetNumber(7);
                    closeButton.SetCaption("Close");
                    //setup button location, position
                    closeButton.SetX1(196); closeButton.SetX2(238);
                    closeButton.SetY1(42); closeButton.SetY2(60);
                    //Setup the Region colors
                    closeButton.SetColorBackground(Color.White);
                    closeButton.SetColorForeground(Color.Black);
                    closeButton.SetVisible(true);
                    closeButton.SetDecode(true);
                    closeButton.SetEnabled(true);
                    closeButton.SetConfirmOnSelect(true);
                    closeButton.SetHighlightOnSelect(true);
                    closeButton.SetHasFrame(true);
                    closeButton.SetOutputToHost(true);
                    closeButton.SetUseResource(false);
                    // Register the controls with the device

                    Display displayInfo = device.GetDisplayInfo();

                    RegionContainer sigWindow = new RegionContainer();
                    sigWindow.SetNumber(12);
                    sigWindow.SetX1(0);
                    // The end coordinates are the width and height minus one, so the ink region
                    // covers the whole display from pixel 0 to the last pixel.
                    sigWindow.SetX2(displayInfo.GetWidth() - 1);
                    sigWindow.SetY1(0);
                    sigWindow.SetY2(displayInfo.GetHeight() - 1);
                    sigWindow.SetVisible(true);
                    sigWindow.SetColorBackground(System.Drawing.Color.White);
                    sigWindow.SetColorForeground(System.Drawing.Color.Black);
                    sigWindow.SetDecode(true);
                    sigWindow.SetInkEnabled(true);
                    sigWindow.SetVisible(true);
                    sigWindow.SetOutputToHost(true);


                    // Regions are sent to the device before screen 4 lists them by number, because
                    // the screen refers to them only through these numbers.
                    device.SetDeviceRegion(sigWindow);
                    device.SetDeviceRegion(closeButton);
                    device.SetDeviceRegion(okButton);
                    device.SetDeviceRegion(clearButton);

                    // Screen 4 shows the ink region 12 and the three button regions together. It
                    // is then stored and made active.
                    blankScreen.AddRegion(12);
                    blankScreen.AddRegion(5);
                    blankScreen.AddRegion(6);
                    blankScreen.AddRegion(7);
                    blankScreen.SetNumber(4);
                    device.SetScreen(blankScreen);
                    device.SetActiveScreen(4);
                   
                }

                // A foreground thread: it keeps the process alive until the device closes. Any
                // exception above skips this start and is reported as no device.
                new Thread(ReadThread).Start();
            }
            catch (Exception)
            {
                // Any failure while opening or configuring is reported as no device, and the read
                // thread is not started.
                Messages.NoDevice();
            }
        }

        public void CloseDevice()
        {
            try
            {
                // The screen is cleared while the device is still open, since ClearScreen also
                // talks to the device.
                if (device != null && device.IsOpen())
                {
                    ClearScreen();

                    device.Close();
                }

                // Reached only when the calls above do not throw. Their exceptions are swallowed,
                // so on failure conn keeps its old value.
                conn = false;
            }
            catch (Exception)
            {

            }
        }

        void ReadThread()
        {
            try
            {
                // Keeps reading until the device is closed or cleared. Closing it from another
                // thread is what ends this loop.
                while (device != null && device.IsOpen())
                {
                    device.Read();
                }
            }
            catch (Exception)
            {
                // A read failure closes the device, which also ends the loop.
                CloseDevice();
            }
        }

        public void InitializeTablet()
        {
            OpenDevice();
            // Runs after OpenDevice even when OpenDevice failed. If device is still null, this
            // call throws.
            ClearScreen();
        }

        #endregion

        #region IInputListener Members

        public void ReceiveCoordinateEvent(Coordinate c)
        {
            if (PicBox.InvokeRequired)
            {
                // Pad input arrives off the UI thread. BeginInvoke queues the same call on the
                // picture box's thread without blocking the reader, and the queued call then
                // passes the InvokeRequired check.
                PicBox.BeginInvoke(new Action(() => ReceiveCoordinateEvent(c)));
                return;
            }

            scriptelSig.AddPoint(c);
            // The whole signature is re-rendered after each point, at the same size and colours
            // that GetSignature uses.
            PicBox.Image = scriptelSig.RenderSignature(PicBox.Width, PicBox.Height, Color.Black, Color.White, 2);
        }

        public void ReceiveButtonEvent(ButtonEvent c)
        {
            // Only presses are acted on. The region numbers are the ones given to the buttons in
            // OpenDevice. The events are raised on the calling thread, not marshalled to the UI
            // thread as coordinates are.
            if (c is ButtonPress && c.GetRegion() == 5)
            {
                ApplySignature?.Invoke(this, EventArgs.Empty);
            }

            if (c is ButtonPress && c.GetRegion() == 6)
            {
                ClearForm?.Invoke(this, EventArgs.Empty);

            }

            if (c is ButtonPress && c.GetRegion() == 7)
                CloseSigPad?.Invoke(this, EventArgs.Empty);
        }


        #endregion

        #region IDeviceNotificationListener
        public void ReceiveDeviceAttachedNotification(string path, Device device)
        {
            // Takes the first attached device but does not open it or change conn.
            // InitializeTablet is still needed before input flows.
            if (DeviceManager.GetAttachedDevices().Count > 0)
                this.device = DeviceManager.GetAttachedDevices().FirstOrDefault();
        }

        public void ReceiveDeviceDetachedNotification(string path, Device device)
        {
            // Any detach, of whatever device, asks the owner to close the pad. The device itself
            // is not closed here.
            CloseSigPad?.Invoke(this, EventArgs.Empty);
        }



        #endregion

        public bool CheckSignature()
        {
            // Flattens all strokes and returns true as soon as any point has the pen down. With no
            // strokes, or only pen-up points, it returns false.
            return scriptelSig.GetStrokes().Cast<List<Coordinate>>().SelectMany(stroke => stroke.Cast<Coordinate>(), (stroke, coord) => coord).Any(coord => coord.IsPenDown());
        }

        /// <summary>
        /// These interface callbacks carry data this class does not use, so they are left empty.
        /// </summary>
        public void ReceiveDebugCoordinateEvent(DebugCoordinate c)
        {
        }

        public void ReceiveMagneticStripEvent(MagneticCardSwipe c)
        {
        }

        public void ReceiveADCScanValues(ADCScanValues c)
        {
        }

        public void ReceiveADCChannelValues(ADCChannelValues c)
        {
        }

        public void IsScriptelPad()
        {
            // Lists Plug and Play entities whose device ID contains 18FB. The outcome is reported
            // only through Settings, since the method returns nothing.
            var searcher = new ManagementObjectSearcher
                ("SELECT * FROM Win32_PnPEntity WHERE PNPDeviceID Like '%18FB%'");



            using (searcher)
                using (ManagementObjectCollection collection = searcher.Get())
                    if (collection.Count > 0)
                    {
                        foreach (var queryObj in collection)
                        {
                            PropertyDataCollection prop = queryObj.Properties;
                            var MatchVid = new Regex("18FB");

                            //for scriptel
                            Match m = Regex.Match(queryObj["DeviceID"].ToString(), MatchVid.ToString());

                            // A match selects USB mode: ComPort 0, UseCom 0 and USB 1
                            // (Convert.ToInt32 maps false to 0 and true to 1). Settings are saved
                            // once per matching entity, and with no match they are left unchanged.
                            if (m.Success)
                            {
                                Settings.Default.ComPort = 0;
                                Settings.Default.UseCom = Convert.ToInt32(false);
                                Settings.Default.USB = Convert.ToInt32(true);

                                Settings.Default.Save();
                            }
                        }
                    }
        }
    }
}
