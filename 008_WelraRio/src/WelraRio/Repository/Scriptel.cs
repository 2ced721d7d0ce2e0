/*
 * Wraps a ProScript signature device behind ISignature. IsConnected takes the first device found
 * when the object was built, and must succeed before the other calls, since only it assigns
 * device. InitializeTablet opens that device, optionally lays out OK, Clear and Next buttons on
 * its screen, and starts a background loop that polls device.Read. Incoming points build up in
 * scriptelSig and are redrawn into the PictureBox, and button presses become the ApplySignature,
 * ClearSignature and NextSignature events. GetSignature then turns the collected strokes into an
 * image, a Base64 bitmap string and a coordinate string.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using ProScript;
using System.Collections.Generic;

namespace WelraRio.Repository {
    public class Scriptel : ISignature, IInputListener, IDeviceNotificationListener {

        public Device device;

        public event EventHandler NextSignature;
        public event EventHandler ApplySignature;
        public event EventHandler ClearSignature;
        public event EventHandler CloseDevices;
        public PictureBox PicBox;
        public Signature scriptelSig = new Signature();
        /// <summary>
        /// Filled once, when the object is created, so devices attached later do not appear in this
        /// list.
        /// </summary>
        public List<Device> devices = DeviceManager.GetAttachedDevices();
        /// <summary>
        /// Stays true after a successful check until CloseDevice resets it, so a later IsConnected
        /// with an empty list still returns true.
        /// </summary>
        public bool conn = false;
        public Image SigImage { get; set; }
        public string SigString { get; set; }
        public string Imagecoords { get; set; }
        /// <summary>
        /// Skeleton screen that OpenDevice fills with region numbers before handing it to the
        /// device.
        /// </summary>
        public ProScript.Screen blankScreen;
        public RegionButton okButton, nextButton, clearButton;

        public Scriptel(PictureBox pbs) {
            PicBox = pbs;
            okButton = new RegionButton();
            nextButton = new RegionButton();
            clearButton = new RegionButton();
            blankScreen = new ProScript.Screen();
        }

        public bool IsConnected() {
            // With no device attached, device stays null and conn keeps its earlier value.
            if (devices.Count > 0) {
                device = devices[0];
                device.ClearScreen();
                conn = true;
            }

            return conn;
        }

        public void GetSignature() {
            // Draws the strokes at 250 by 72 with pen width 2. This size is fixed and separate
            // from the PictureBox preview.
            SigImage = scriptelSig.RenderSignature(250, 72, Color.Black, Color.White, 2);
            using (MemoryStream ms = new MemoryStream()) {
                SigImage.Save(ms, ImageFormat.Bmp);
                byte[] arr = ms.ToArray();
                SigString = Convert.ToBase64String(arr);
            }

            // Coordinates are concatenated with no separator, four values each. A point with data
            // source true, pen down true, x 10 and y 20 appends "TrueTrue1020".
            Imagecoords = string.Empty;
            foreach (List<Coordinate> stroke in scriptelSig.GetStrokes()) {
                foreach (Coordinate c in stroke) {
                    Imagecoords = Imagecoords + string.Format("{0}{1}{2}{3}", c.IsDataSource(), c.IsPenDown(), c.GetX(), c.GetY());
                }
            }
        }

        public void ClearScreen() {
            device.ClearScreen();
            PicBox.Image = null;
            SigString = string.Empty;
            // A fresh Signature drops every collected point, so CheckSignature is false until new
            // ink arrives. SigImage and Imagecoords keep their last values.
            scriptelSig = new Signature();
        }

        public void OpenDevice() {
            try {
                // The listener is registered only when the device is not already open, so
                // reopening an open device does not register it again.
                if (!device.IsOpen()) {
                    device.RegisterInputListener(this);
                    device.Open();
                    device.ClearScreen();
                }

                // When the LCD setting is zero, screen 5 is activated and no regions are defined.
                // Otherwise the button and ink layout below is built on screen 4.
                if (!Convert.ToBoolean(Properties.Settings.Default.LCD)) {
                    device.SetActiveScreen(5);
                }
                else {
                    device.SetActiveScreen(4);
                    // Region numbers 5, 6 and 7 are the ones ReceiveButtonEvent maps to Apply,
                    // Clear and Next. The three buttons share x 196 to 238 and stack in rows from
                    // y 0 to 60.
                    okButton.SetNumber(5);
                    okButton.SetCaption("OK");
                    okButton.SetX1(196);
                    okButton.SetX2(238);
                    okButton.SetY1(0);
                    okButton.SetY2(18);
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
                    clearButton.SetX1(196);
                    clearButton.SetX2(238);
                    clearButton.SetY1(22);
                    clearButton.SetY2(38);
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

                    nextButton.SetNumber(7);
                    nextButton.SetCaption("Next");
                    nextButton.SetX1(196);
                    nextButton.SetX2(238);
                    nextButton.SetY1(42);
                    nextButton.SetY2(60);
                    nextButton.SetColorBackground(Color.White);
                    nextButton.SetColorForeground(Color.Black);
                    nextButton.SetVisible(true);
                    nextButton.SetDecode(true);
                    nextButton.SetEnabled(true);
                    nextButton.SetConfirmOnSelect(true);
                    nextButton.SetHighlightOnSelect(true);
                    nextButton.SetHasFrame(true);
                    nextButton.SetOutputToHost(true);
                    nextButton.SetUseResource(false);

                    Display display = device.GetDisplayInfo();

                    RegionContainer container = new RegionContainer();
                    container.SetNumber(12);
                    container.SetX1(0);
                    // The bounds are inclusive, so the last column is width minus 1. A 240 pixel
                    // wide display gives X2 239.
                    container.SetX2((ushort)(display.GetWidth() - 1));
                    container.SetY1(0);
                    container.SetY2((ushort)(display.GetHeight() - 1));
                    container.SetVisible(true);
                    container.SetColorBackground(Color.White);
                    container.SetColorForeground(Color.Black);
                    container.SetDecode(true);
                    container.SetInkEnabled(true);
                    container.SetVisible(true);
                    container.SetOutputToHost(true);

                    device.SetDeviceRegion(container);
                    device.SetDeviceRegion(nextButton);
                    device.SetDeviceRegion(okButton);
                    device.SetDeviceRegion(clearButton);

                    //Set up a "skeleton" screen buffer, which will be filled in by the device driver.
                    blankScreen.AddRegion(container.GetNumber()); //Add ink regions
                    //NOTE: Regions are received in the order added, which should match the order they appear on the screen
                    blankScreen.AddRegion(okButton.GetNumber()); //Add hotspot regions (hotspots are received in the order added)
                    blankScreen.AddRegion(clearButton.GetNumber());
                    blankScreen.AddRegion(nextButton.GetNumber());
                    blankScreen.SetNumber(4); //Set a screen number
                    device.SetScreen(blankScreen);
                    device.SetActiveScreen(4);
                }

                // The read loop runs until the device closes. Any exception in this try, including
                // a failed open, is reported through Messages.NoDevice.
                new Thread(ReadThread).Start();


            }
            catch (Exception) {
                Messages.NoDevice();
            }
        }


        public void CloseDevice() {
            try {
                // Clearing before Close requires an open device. Exceptions here are swallowed,
                // and conn stays true if one occurs before it is reset.
                if (device != null && device.IsOpen()) {
                    ClearScreen();
                    device.Close();
                }

                conn = false;
            }
            catch (Exception) {
            }

        }

        private void ReadThread() {
            try {
                // Polls the device for as long as it stays open, so CloseDevice ends this thread.
                // A read error shows the exception text and closes the device.
                while (device != null && device.IsOpen()) {
                    device.Read();
                }
            }
            catch (Exception ex) {
                MessageBox.Show(ex.ToString());
                CloseDevice();
            }
        }


        public void InitializeTablet() {
            OpenDevice();
            // Runs after opening, so the device screen, the preview and any stale strokes start
            // empty.
            ClearScreen();
        }

        public void ReceiveCoordinateEvent(Coordinate c) {
            scriptelSig.AddPoint(c);
            // Re-renders the whole signature at the PictureBox size for every point. When called
            // off the UI thread, the image is handed over through BeginInvoke.
            Image img = scriptelSig.RenderSignature(PicBox.Width, PicBox.Height, Color.Black, Color.White, 1);
            if (PicBox.InvokeRequired) PicBox.BeginInvoke((Action)(() => PicBox.Image = img));
            else PicBox.Image = img;
        }

        public void ReceiveButtonEvent(ButtonEvent c) {
            // Only ButtonPress events act. Other ButtonEvent kinds and other region numbers are
            // ignored, and handlers run on the thread that delivers the event.
            if (c is ButtonPress && c.GetRegion() == 5) ApplySignature?.Invoke(this, EventArgs.Empty);
            if (c is ButtonPress && c.GetRegion() == 6) ClearSignature?.Invoke(this, EventArgs.Empty);
            if (c is ButtonPress && c.GetRegion() == 7) NextSignature?.Invoke(this, EventArgs.Empty);
        }

        public void ReceiveDeviceAttachedNotification(string path, Device device) {
            // The device argument is ignored. The list is queried again and its first entry
            // replaces device, without opening it or changing conn.
            if (DeviceManager.GetAttachedDevices().Count > 0) this.device = DeviceManager.GetAttachedDevices().FirstOrDefault();
        }

        public void ReceiveDeviceDetachedNotification(string path, Device device) {
            // Only reports the loss and raises CloseDevices. Closing is left to the event's
            // handlers.
            Messages.DeviceDisconnected();
            CloseDevices?.Invoke(this, EventArgs.Empty);
        }

        public bool CheckSignature() {
            // Flattens all strokes and is true only if some coordinate has the pen down. An empty
            // signature gives false.
            return scriptelSig.GetStrokes().Cast<List<Coordinate>>().SelectMany(stroke => stroke.Cast<Coordinate>(), (stroke, coord) => coord).Any(coord => coord.IsPenDown());

        }

        /// <summary>
        /// Left empty: debug points, card swipes and ADC values are ignored.
        /// </summary>
        public void ReceiveDebugCoordinateEvent(DebugCoordinate c) {
        }

        public void ReceiveMagneticStripEvent(MagneticCardSwipe c) {
        }

        public void ReceiveADCScanValues(ADCScanValues c) {
        }

        public void ReceiveADCChannelValues(ADCChannelValues c) {
        }
    }
}
