// Stand-in for the Topaz SigPlusNET control (a vendor SDK driving a Topaz signature pad; the device
// and SDK can't be had). The control itself is the pad's surface: while the tablet is on and a Topaz
// pad is plugged in (PadStandIn), strokes drawn on it with the mouse, or given by StandInStroke, are
// captured. The pad's LCD (240 x 64) is mapped onto the control: graphics sent to the LCD are drawn
// there, and in LCD capture mode 2 only the signature window takes ink while a stroke's points in a
// hotspot are reported by KeyPadQueryHotSpot after PenUp, as the pad's buttons do.
// GetSigString and ExportSigFile use this stand-in's own text format ("SIGPLUS-STANDIN", then one
// line per stroke of x,y points in LCD units), not the vendor's .sig format.
// The context menu unplugs the pad and plugs it back in (PadStandIn).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using SignaturePads;

namespace Topaz
{
  public class SigPlusNET : Control
  {
    private const int LcdWidth = 240, LcdHeight = 64;

    private readonly List<List<PointF>> strokes = new List<List<PointF>>();
    private List<PointF> lastStroke = new List<PointF>();
    private List<PointF> drawing;
    private readonly Dictionary<int, Rectangle> hotSpots = new Dictionary<int, Rectangle>();
    private readonly List<KeyValuePair<Rectangle, Bitmap>> lcdGraphics = new List<KeyValuePair<Rectangle, Bitmap>>();
    private Rectangle sigWindow = new Rectangle(0, 0, LcdWidth, LcdHeight);
    private int tabletType, comPort, comTest, tabletState, lcdCaptureMode = 1, justifyMode;
    private int imageXSize = 250, imageYSize = 75, imagePenWidth = 10, displayPenWidth = 1;
    private readonly Dictionary<string, int> tabletSettings = new Dictionary<string, int>();

    public event EventHandler PenUp;
    public event EventHandler DeviceRemoved;

    public SigPlusNET()
    {
      DoubleBuffered = true;
      ContextMenu = new ContextMenu(new[]
      {
        new MenuItem("Unplug pad (stand-in)", (s, e) => PadStandIn.Unplug()),
        new MenuItem("Plug pad back in (stand-in)", (s, e) => PadStandIn.Replug())
      });
      PadStandIn.Removed += PadRemoved;
    }

    protected override void Dispose(bool disposing)
    {
      PadStandIn.Removed -= PadRemoved;
      base.Dispose(disposing);
    }

    private void PadRemoved(object sender, EventArgs e)
    {
      if (tabletState == 1)
      {
        tabletState = 0;
        DeviceRemoved?.Invoke(this, EventArgs.Empty);
      }
    }

    private bool PadPresent => tabletType == 0 ? comPort > 0 && PadStandIn.TopazComPort == comPort : PadStandIn.TopazUsb;

    // ---- tablet ----

    public void SetTabletType(int type) => tabletType = type;
    public void SetTabletComPort(int port) => comPort = port;
    public void SetTabletComTest(int test) => comTest = test;
    public void SetTabletState(int state) => tabletState = state == 1 && PadPresent ? 1 : 0;
    public int GetTabletState() => tabletState;
    public bool TabletConnectQuery() => PadStandIn.TopazUsb;
    public void SetTabletLogicalXSize(int size) => tabletSettings["LogicalXSize"] = size;
    public void SetTabletLogicalYSize(int size) => tabletSettings["LogicalYSize"] = size;
    public void SetTabletXStart(int value) => tabletSettings["XStart"] = value;
    public void SetTabletXStop(int value) => tabletSettings["XStop"] = value;
    public void SetTabletYStart(int value) => tabletSettings["YStart"] = value;
    public void SetTabletYStop(int value) => tabletSettings["YStop"] = value;
    public void SetTabletBaudRate(int rate) => tabletSettings["BaudRate"] = rate;
    public void SetTabletFilterPoints(int points) => tabletSettings["FilterPoints"] = points;

    public void Close()
    {
      tabletState = 0;
      drawing = null;
    }

    // ---- signature ----

    public void SetJustifyMode(int mode) => justifyMode = mode;
    public void SetImageXSize(int size) => imageXSize = size;
    public void SetImageYSize(int size) => imageYSize = size;
    public void SetImageFileFormat(int format) => tabletSettings["ImageFileFormat"] = format;
    public void SetImagePenWidth(int width) => imagePenWidth = width;
    public void SetDisplayPenWidth(int width) => displayPenWidth = width;
    /// <summary>
    /// The coords argument is ignored, so the window is always read in LCD units, the units strokes
    /// are stored in; in the Topaz SDK, coords chooses between logical tablet coordinates and LCD
    /// coordinates.
    /// </summary>
    public void SetSigWindow(int coords, int x, int y, int width, int height) => sigWindow = new Rectangle(x, y, width, height);

    public int GetNumberOfStrokes() => strokes.Count;

    public void ClearTablet()
    {
      strokes.Clear();
      lastStroke = new List<PointF>();
      Repaint();
    }

    public string GetSigString()
    {
      var text = new StringBuilder("SIGPLUS-STANDIN");
      foreach (List<PointF> stroke in strokes)
        text.Append('\n').Append(string.Join(" ", stroke.Select(p => p.X.ToString("0.##", CultureInfo.InvariantCulture) + "," + p.Y.ToString("0.##", CultureInfo.InvariantCulture))));
      return text.ToString();
    }

    public void ExportSigFile(string fileName) => File.WriteAllText(fileName, GetSigString());

    /// <summary>
    /// The strokes drawn black on white at the image size; justify mode 1 fits the signature's own
    /// bounds to the image, mode 0 maps the whole signature window.
    /// </summary>
    public Image GetSigImage()
    {
      var image = new Bitmap(Math.Max(1, imageXSize), Math.Max(1, imageYSize));
      using (Graphics g = Graphics.FromImage(image))
      {
        g.Clear(Color.White);
        g.SmoothingMode = SmoothingMode.AntiAlias;
        List<PointF> all = strokes.SelectMany(s => s).ToList();
        if (all.Count == 0)
          return image;
        RectangleF from = justifyMode != 0
          ? RectangleF.FromLTRB(all.Min(p => p.X), all.Min(p => p.Y), all.Max(p => p.X), all.Max(p => p.Y))
          : sigWindow;
        float margin = 0.05f * Math.Min(image.Width, image.Height);
        float scale = Math.Min((image.Width - 2 * margin) / Math.Max(1f, from.Width), (image.Height - 2 * margin) / Math.Max(1f, from.Height));
        using (var pen = new Pen(Color.Black, Math.Max(1f, imagePenWidth / 5f)) { StartCap = LineCap.Round, EndCap = LineCap.Round, LineJoin = LineJoin.Round })
          foreach (List<PointF> stroke in strokes)
            DrawStroke(g, pen, stroke.Select(p => new PointF(margin + (p.X - from.X) * scale, margin + (p.Y - from.Y) * scale)).ToArray());
      }
      return image;
    }

    private static void DrawStroke(Graphics g, Pen pen, PointF[] points)
    {
      if (points.Length == 1)
        g.FillEllipse(Brushes.Black, points[0].X - pen.Width / 2, points[0].Y - pen.Width / 2, pen.Width, pen.Width);
      else if (points.Length > 1)
        g.DrawLines(pen, points);
    }

    // ---- LCD and its hotspots ----

    public void SetLCDCaptureMode(int mode) => lcdCaptureMode = mode;
    public void LCDSetWindow(int x, int y, int width, int height) => tabletSettings["LCDWindow"] = width * height;
    /// <summary>
    /// Only the map type is recorded. ToLcd keeps mapping the whole control onto the full 240 x 64
    /// LCD, whereas the SDK maps the given tablet range onto the LCD.
    /// </summary>
    public void LCDSetTabletMap(int type, int width, int height, int xStart, int yStart, int xStop, int yStop) => tabletSettings["LCDMap"] = type;

    public void LCDSendGraphic(int destination, int mode, int x, int y, Bitmap graphic)
    {
      if (graphic != null)
        lcdGraphics.Add(new KeyValuePair<Rectangle, Bitmap>(new Rectangle(x, y, graphic.Width, graphic.Height), graphic));
      Repaint();
    }

    /// <summary>
    /// Whatever the mode, this only removes graphics lying wholly inside the area, and one partly
    /// inside stays drawn. In the SDK, the mode chooses between clearing, complementing and writing
    /// the area.
    /// </summary>
    public void LCDRefresh(int mode, int x, int y, int width, int height)
    {
      var area = new Rectangle(x, y, width, height);
      lcdGraphics.RemoveAll(g => area.Contains(g.Key));
      Repaint();
    }

    public void KeyPadAddHotSpot(int number, int coords, int x, int y, int width, int height) => hotSpots[number] = new Rectangle(x, y, width, height);

    public void KeyPadClearHotSpotList() => hotSpots.Clear();

    /// <summary>The number of points of the last stroke that fell in the hotspot.</summary>
    public int KeyPadQueryHotSpot(int number) =>
      lcdCaptureMode == 2 && hotSpots.TryGetValue(number, out Rectangle spot) ? lastStroke.Count(p => spot.Contains(Point.Round(p))) : 0;

    // ---- the surface ----

    /// <summary>A stroke given by a test, in control coordinates, as if drawn with the mouse.</summary>
    public void StandInStroke(params Point[] points)
    {
      if (points.Length == 0)
        return;
      PenDown(points[0]);
      foreach (Point p in points.Skip(1))
        PenMove(p);
      PenLift();
    }

    private PointF ToLcd(Point p) => new PointF(p.X * (float)LcdWidth / Math.Max(1, Width), p.Y * (float)LcdHeight / Math.Max(1, Height));

    private PointF ToSurface(PointF p) => new PointF(p.X * Width / (float)LcdWidth, p.Y * Height / (float)LcdHeight);

    private void PenDown(Point p)
    {
      if (tabletState != 1)
        return;
      drawing = new List<PointF> { ToLcd(p) };
    }

    private void PenMove(Point p)
    {
      if (drawing == null)
        return;
      drawing.Add(ToLcd(p));
      Repaint();
    }

    private void PenLift()
    {
      if (drawing == null)
        return;
      lastStroke = drawing;
      drawing = null;
      List<PointF> ink = lcdCaptureMode == 2 ? lastStroke.Where(p => sigWindow.Contains(Point.Round(p))).ToList() : lastStroke;
      if (ink.Count > 0)
        strokes.Add(ink);
      Repaint();
      PenUp?.Invoke(this, EventArgs.Empty);
    }

    protected override void OnMouseDown(MouseEventArgs e)
    {
      base.OnMouseDown(e);
      if (e.Button == MouseButtons.Left)
        PenDown(e.Location);
    }

    protected override void OnMouseMove(MouseEventArgs e)
    {
      base.OnMouseMove(e);
      PenMove(e.Location);
    }

    protected override void OnMouseUp(MouseEventArgs e)
    {
      base.OnMouseUp(e);
      if (e.Button == MouseButtons.Left)
        PenLift();
    }

    private void Repaint()
    {
      if (!IsHandleCreated)
        return;
      if (InvokeRequired)
        BeginInvoke((Action)Invalidate);
      else
        Invalidate();
    }

    protected override void OnPaint(PaintEventArgs e)
    {
      base.OnPaint(e);
      Graphics g = e.Graphics;
      g.Clear(BackColor);
      foreach (KeyValuePair<Rectangle, Bitmap> graphic in lcdGraphics)
        g.DrawImage(graphic.Value, ToSurfaceRectangle(graphic.Key));
      if (lcdCaptureMode == 2)
        foreach (KeyValuePair<int, Rectangle> spot in hotSpots)
        {
          RectangleF r = ToSurfaceRectangle(spot.Value);
          g.DrawRectangle(Pens.Gray, r.X, r.Y, r.Width, r.Height);
          g.DrawString(spot.Key.ToString(), Font, Brushes.Gray, r.X + 2, r.Y + 2);
        }
      using (var pen = new Pen(ForeColor, Math.Max(1, displayPenWidth * 2)))
        foreach (List<PointF> stroke in strokes.Concat(drawing == null ? Enumerable.Empty<List<PointF>>() : new[] { drawing }))
          if (stroke.Count > 1)
            g.DrawLines(pen, stroke.Select(ToSurface).ToArray());
      if (tabletState != 1)
        g.DrawString("Topaz pad (stand-in): not connected", Font, Brushes.Gray, 4, 4);
    }

    private RectangleF ToSurfaceRectangle(Rectangle r)
    {
      PointF topLeft = ToSurface(r.Location), bottomRight = ToSurface(new PointF(r.Right, r.Bottom));
      return RectangleF.FromLTRB(topLeft.X, topLeft.Y, bottomRight.X, bottomRight.Y);
    }
  }
}
