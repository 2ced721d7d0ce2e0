// Stand-in for the Scriptel ProScript library (the vendor SDK of the Scriptel signature pads; the
// device and SDK can't be had). DeviceManager lists one pad when PadStandIn says a Scriptel pad is
// plugged in. Opening the device shows its surface, a window standing for the pad's 240 x 64 screen:
// the mouse draws ink in it and presses the button regions of the active screen, and Read hands each
// event to the registered listener, as the pad does. A test's own call may do the same through
// StandInStroke and StandInPress. Once the pad is unplugged, Read fails as on a detached device.
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using SignaturePads;

namespace ProScript
{
  public class Coordinate
  {
    private readonly int x, y;
    private readonly bool penDown, dataSource;

    public Coordinate(int x, int y, bool penDown, bool dataSource)
    {
      this.x = x;
      this.y = y;
      this.penDown = penDown;
      this.dataSource = dataSource;
    }

    public int GetX() => x;
    public int GetY() => y;
    public bool IsPenDown() => penDown;
    public bool IsDataSource() => dataSource;
  }

  /// <summary>
  /// These four event types have no members in this stub, and no code here ever creates one, so a
  /// listener's debug, card-swipe and ADC handlers are never called; the library's types carry the
  /// data the pad reports.
  /// </summary>
  public class DebugCoordinate { }
  public class MagneticCardSwipe { }
  public class ADCScanValues { }
  public class ADCChannelValues { }

  public class ButtonEvent
  {
    private readonly int region;

    public ButtonEvent(int region)
    {
      this.region = region;
    }

    public int GetRegion() => region;
  }

  public class ButtonPress : ButtonEvent
  {
    public ButtonPress(int region) : base(region) { }
  }

  public interface IInputListener
  {
    void ReceiveCoordinateEvent(Coordinate c);
    void ReceiveButtonEvent(ButtonEvent c);
    void ReceiveDebugCoordinateEvent(DebugCoordinate c);
    void ReceiveMagneticStripEvent(MagneticCardSwipe c);
    void ReceiveADCScanValues(ADCScanValues c);
    void ReceiveADCChannelValues(ADCChannelValues c);
  }

  public interface IDeviceNotificationListener
  {
    void ReceiveDeviceAttachedNotification(string path, Device device);
    void ReceiveDeviceDetachedNotification(string path, Device device);
  }

  public abstract class Region
  {
    private int number;
    internal Rectangle Bounds;
    internal bool Visible, Decode, OutputToHost;
    internal Color Background = Color.White, Foreground = Color.Black;

    public void SetNumber(int value) => number = value;
    public int GetNumber() => number;
    public void SetX1(int value) => Bounds = Rectangle.FromLTRB(value, Bounds.Top, Bounds.Right, Bounds.Bottom);
    public void SetX2(int value) => Bounds = Rectangle.FromLTRB(Bounds.Left, Bounds.Top, value, Bounds.Bottom);
    public void SetY1(int value) => Bounds = Rectangle.FromLTRB(Bounds.Left, value, Bounds.Right, Bounds.Bottom);
    public void SetY2(int value) => Bounds = Rectangle.FromLTRB(Bounds.Left, Bounds.Top, Bounds.Right, value);
    public void SetVisible(bool value) => Visible = value;
    public void SetDecode(bool value) => Decode = value;
    public void SetOutputToHost(bool value) => OutputToHost = value;
    public void SetColorBackground(Color value) => Background = value;
    public void SetColorForeground(Color value) => Foreground = value;
  }

  public class RegionButton : Region
  {
    internal string Caption = "";
    internal bool Enabled, ConfirmOnSelect, HighlightOnSelect, HasFrame, UseResource;

    public void SetCaption(string value) => Caption = value;
    public void SetEnabled(bool value) => Enabled = value;
    public void SetConfirmOnSelect(bool value) => ConfirmOnSelect = value;
    public void SetHighlightOnSelect(bool value) => HighlightOnSelect = value;
    public void SetHasFrame(bool value) => HasFrame = value;
    public void SetUseResource(bool value) => UseResource = value;
  }

  public class RegionContainer : Region
  {
    internal bool InkEnabled;

    public void SetInkEnabled(bool value) => InkEnabled = value;
  }

  public class Screen
  {
    internal int Number;
    internal readonly List<int> Regions = new List<int>();

    public void AddRegion(int region) => Regions.Add(region);
    public void SetNumber(int value) => Number = value;
  }

  public class Display
  {
    private readonly int width, height;

    public Display(int width, int height)
    {
      this.width = width;
      this.height = height;
    }

    public int GetWidth() => width;
    public int GetHeight() => height;
  }

  /// <summary>
  /// The points of one signature. A pen-down point after a pen-up one starts a new stroke.
  /// </summary>
  public class Signature
  {
    private readonly List<List<Coordinate>> strokes = new List<List<Coordinate>>();

    public void AddPoint(Coordinate c)
    {
      List<Coordinate> last = strokes.LastOrDefault();
      if (last == null || (c.IsPenDown() && !last[last.Count - 1].IsPenDown()))
        strokes.Add(last = new List<Coordinate>());
      last.Add(c);
    }

    public List<List<Coordinate>> GetStrokes() => strokes;

    /// <summary>The pen-down ink fitted to the image, in the given colours.</summary>
    public Bitmap RenderSignature(int width, int height, Color ink, Color background, int penWidth)
    {
      var image = new Bitmap(Math.Max(1, width), Math.Max(1, height));
      using (Graphics g = Graphics.FromImage(image))
      {
        g.Clear(background);
        g.SmoothingMode = SmoothingMode.AntiAlias;
        List<Coordinate> all = strokes.SelectMany(s => s).Where(c => c.IsPenDown()).ToList();
        if (all.Count == 0)
          return image;
        int minX = all.Min(c => c.GetX()), minY = all.Min(c => c.GetY());
        float margin = 0.05f * Math.Min(image.Width, image.Height);
        float scale = Math.Min((image.Width - 2 * margin) / Math.Max(1, all.Max(c => c.GetX()) - minX),
                               (image.Height - 2 * margin) / Math.Max(1, all.Max(c => c.GetY()) - minY));
        using (var pen = new Pen(ink, Math.Max(1, penWidth)) { StartCap = LineCap.Round, EndCap = LineCap.Round })
          foreach (List<Coordinate> stroke in strokes)
          {
            PointF[] points = stroke.Where(c => c.IsPenDown()).Select(c => new PointF(margin + (c.GetX() - minX) * scale, margin + (c.GetY() - minY) * scale)).ToArray();
            if (points.Length > 1)
              g.DrawLines(pen, points);
          }
      }
      return image;
    }
  }

  public static class DeviceManager
  {
    private static Device device;

    public static List<Device> GetAttachedDevices()
    {
      var devices = new List<Device>();
      if (PadStandIn.Scriptel)
        devices.Add(device ?? (device = new Device()));
      return devices;
    }
  }

  public class Device
  {
    private const int PadWidth = 240, PadHeight = 64;
    private readonly BlockingCollection<Action<IInputListener>> events = new BlockingCollection<Action<IInputListener>>();
    private readonly Dictionary<int, Region> regions = new Dictionary<int, Region>();
    private readonly Dictionary<int, Screen> screens = new Dictionary<int, Screen>();
    private readonly List<List<Point>> ink = new List<List<Point>>();
    private IInputListener listener;
    private int activeScreen;
    private volatile bool open;
    private PadSurface surface;

    internal Device()
    {
    }

    public Display GetDisplayInfo() => new Display(PadWidth, PadHeight);
    public bool IsOpen() => open;
    public void RegisterInputListener(IInputListener inputListener) => listener = inputListener;

    public void Open()
    {
      if (!PadStandIn.Scriptel)
        throw new IOException("The Scriptel pad is not attached.");
      open = true;
      surface = new PadSurface(this);
      surface.Show();
    }

    public void Close()
    {
      open = false;
      PadSurface closing = surface;
      surface = null;
      // Dispose, not Close: Mono ignores Close on a window that a later modal dialog disabled.
      if (closing != null && !closing.IsDisposed)
      {
        if (closing.InvokeRequired)
          closing.BeginInvoke((Action)closing.Dispose);
        else
          closing.Dispose();
      }
    }

    public void ClearScreen()
    {
      lock (ink)
        ink.Clear();
      Repaint();
    }

    public void RestoreDefaultRegions()
    {
      regions.Clear();
      screens.Clear();
      Repaint();
    }

    public void SetDeviceRegion(Region region) => regions[region.GetNumber()] = region;
    public void SetScreen(Screen screen) => screens[screen.Number] = screen;

    public void SetActiveScreen(int number)
    {
      activeScreen = number;
      Repaint();
    }

    /// <summary>Waits for the next pad event and hands it to the listener.</summary>
    public void Read()
    {
      if (!PadStandIn.Scriptel)
        throw new IOException("The Scriptel pad was detached.");
      // The pad hands over one event at a time, in order, however many threads read it.
      lock (events)
        if (events.TryTake(out Action<IInputListener> next, 100) && open && listener != null)
          next(listener);
    }

    /// <summary>A stroke given by a test, in pad screen coordinates.</summary>
    public void StandInStroke(params Point[] points)
    {
      for (int i = 0; i < points.Length; i++)
        Ink(points[i], true, i == 0);
      if (points.Length > 0)
        Ink(points[points.Length - 1], false, false);
    }

    /// <summary>A press on a button region, given by a test.</summary>
    public void StandInPress(int region) => events.Add(l => l.ReceiveButtonEvent(new ButtonPress(region)));

    internal IEnumerable<Region> ActiveRegions =>
      screens.TryGetValue(activeScreen, out Screen screen)
        ? screen.Regions.Where(regions.ContainsKey).Select(n => regions[n])
        : Enumerable.Empty<Region>();

    internal void Ink(Point p, bool penDown, bool newStroke)
    {
      if (penDown)
        lock (ink)
        {
          if (newStroke || ink.Count == 0)
            ink.Add(new List<Point>());
          ink[ink.Count - 1].Add(p);
        }
      events.Add(l => l.ReceiveCoordinateEvent(new Coordinate(p.X, p.Y, penDown, true)));
      Repaint();
    }

    internal List<List<Point>> InkCopy()
    {
      lock (ink)
        return ink.Select(s => s.ToList()).ToList();
    }

    private void Repaint() => surface?.Repaint();

    /// <summary>The pad's screen, shown at twice its size.</summary>
    private sealed class PadSurface : Form
    {
      private const int Zoom = 2;
      private readonly Device device;
      private bool penDown;

      public PadSurface(Device device)
      {
        this.device = device;
        Text = "Scriptel pad (stand-in)";
        FormBorderStyle = FormBorderStyle.FixedToolWindow;
        ClientSize = new Size(PadWidth * Zoom, PadHeight * Zoom);
        StartPosition = FormStartPosition.Manual;
        Location = new Point(20, 20);
        ShowInTaskbar = false;
        DoubleBuffered = true;
        BackColor = Color.White;
        ContextMenu = new ContextMenu(new[] { new MenuItem("Unplug pad (stand-in)", (s, e) => PadStandIn.Unplug()) });
      }

      public void Repaint()
      {
        if (IsDisposed || !IsHandleCreated)
          return;
        if (InvokeRequired)
          BeginInvoke((Action)Invalidate);
        else
          Invalidate();
      }

      private static Point ToPad(Point p) => new Point(p.X / Zoom, p.Y / Zoom);

      private RegionButton ButtonAt(Point p) =>
        device.ActiveRegions.OfType<RegionButton>().FirstOrDefault(b => b.Visible && b.Enabled && b.Decode && b.Bounds.Contains(p));

      protected override void OnMouseDown(MouseEventArgs e)
      {
        base.OnMouseDown(e);
        if (e.Button != MouseButtons.Left || !device.open)
          return;
        Point p = ToPad(e.Location);
        RegionButton button = ButtonAt(p);
        if (button != null)
        {
          device.StandInPress(button.GetNumber());
          return;
        }
        penDown = true;
        device.Ink(p, true, true);
      }

      protected override void OnMouseMove(MouseEventArgs e)
      {
        base.OnMouseMove(e);
        if (penDown)
          device.Ink(ToPad(e.Location), true, false);
      }

      protected override void OnMouseUp(MouseEventArgs e)
      {
        base.OnMouseUp(e);
        if (!penDown)
          return;
        penDown = false;
        device.Ink(ToPad(e.Location), false, false);
      }

      protected override void OnPaint(PaintEventArgs e)
      {
        base.OnPaint(e);
        Graphics g = e.Graphics;
        g.ScaleTransform(Zoom, Zoom);
        foreach (RegionButton button in device.ActiveRegions.OfType<RegionButton>().Where(b => b.Visible))
        {
          using (var brush = new SolidBrush(button.Foreground))
            g.DrawString(button.Caption, Font, brush, button.Bounds.X + 2, button.Bounds.Y + 1);
          if (button.HasFrame)
            using (var pen = new Pen(button.Foreground))
              g.DrawRectangle(pen, button.Bounds);
        }
        foreach (List<Point> stroke in device.InkCopy())
          if (stroke.Count > 1)
            g.DrawLines(Pens.Black, stroke.ToArray());
      }
    }
  }
}
