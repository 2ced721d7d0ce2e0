/*
 * Drives the SignatureCapture form inside the test process. PadStandIn.Attached chooses which pad
 * type appears attached, and Modals answers or closes the windows the form opens. Each test writes
 * to a fresh temp .sig file passed as the form's second argument. Dispose deletes that file, and
 * removes the settings registry key only if the key did not exist when the test started. Parallel
 * runs are disabled because the attached pad and the registry key are shared by all tests.
 */
using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using Microsoft.Win32;
using ProScript;
using SignaturePadTests;
using SignaturePads;
using WelraRio;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace SignatureStamp.Tests
{
  public class SignatureStampTests : IDisposable
  {
    private const string Key = @"SOFTWARE\BridaVia\DDM\eSig";
    private readonly string file = Path.Combine(Path.GetTempPath(), "stamp-" + Guid.NewGuid().ToString("N") + ".sig");
    /// <summary>
    /// Read once per test instance, because xUnit builds a new instance for every test; Dispose
    /// therefore only deletes a key that this test created.
    /// </summary>
    private readonly bool hadSettings = Registry.CurrentUser.OpenSubKey(Key) != null;

    public void Dispose()
    {
      File.Delete(file);
      if (!hadSettings)
        Registry.CurrentUser.DeleteSubKeyTree(Key, false);
    }

    private SignatureCapture Start(string pad, Modals modals)
    {
      PadStandIn.Attached = pad;
      var capture = new SignatureCapture(new[] { "CyveVan", file });
      modals.Ignore(capture);
      modals.On("Scriptel pad (stand-in)", f => { });
      capture.Show();
      return capture;
    }

    [Fact]
    public void TopazSignatureIsExportedToTheNamedFile()
    {
      using (var modals = new Modals())
      {
        SignatureCapture capture = Start("TopazCOM3", modals);
        Modals.PumpUntil(() => Modals.Find<Topaz.SigPlusNET>(capture, "SigPlusNet1") != null);
        var pad = Modals.Find<Topaz.SigPlusNET>(capture, "SigPlusNet1");

        // Applying with no strokes must raise the "No Signature" window and nothing else.
        Modals.Click(capture, "cmdApplySig");
        Assert.Equal(new[] { "No Signature" }, modals.Captions);
        pad.StandInStroke(new Point(20, 20), new Point(90, 70));
        // Clear must drop the earlier stroke, so only the three-point stroke is exported.
        Modals.Click(capture, "cmdClear");
        Assert.Equal(0, pad.GetNumberOfStrokes());
        pad.StandInStroke(new Point(20, 20), new Point(90, 70), new Point(150, 30));
        Modals.Click(capture, "cmdApplySig");

        Assert.Equal(DialogResult.OK, capture.DialogResult);
        Assert.StartsWith("SIGPLUS-STANDIN\n", File.ReadAllText(file));
      }
    }

    [Fact]
    public void ScriptelSignatureIsWrittenAsImageAndCoordinates()
    {
      using (var modals = new Modals())
      {
        SignatureCapture capture = Start("Scriptel", modals);
        Device device = DeviceManager.GetAttachedDevices()[0];
        // Waits until the device is opened by the form, because strokes sent before that would not
        // reach it.
        Modals.PumpUntil(device.IsOpen);
        var preview = Modals.Find<PictureBox>(capture, "PbSignature");
        device.StandInStroke(new Point(10, 10), new Point(60, 40));
        Modals.PumpUntil(() => preview.Image != null);
        device.StandInPress(5);
        // The form closes and disposes itself once the press is handled; no button is clicked.
        Modals.PumpUntil(() => capture.IsDisposed);

        // The record is trimmed of a byte-order mark and newlines, then split on '|'. The first
        // field holds point data containing the stroke's coordinates 10,10 and 60,40, and the
        // second is checked only by its first two characters.
        string[] record = File.ReadAllText(file).Trim('\uFEFF', '\r', '\n').Split('|');
        Assert.Equal("TrueTrue1010TrueTrue6040TrueFalse6040", record[0]);
        Assert.Equal("Qk", record[1].Substring(0, 2));
        Assert.False(device.IsOpen());
      }
    }

    [Fact]
    public void SetupFindsAUsbPadWhereNoPortIsSaved()
    {
      // Port "999" is saved so that no pad is found on it. The setup handler then switches to USB,
      // and the saved port must end up as "0".
      Registry.SetValue(@"HKEY_CURRENT_USER\" + Key, "ComPort", "999");
      using (var modals = new Modals().On("Setup Options", f =>
      {
        ((SetupOptions)f).USBRDO.Checked = true;
        Modals.Click(f, "cmdOK");
      }))
      {
        SignatureCapture capture = Start("Topaz", modals);
        Modals.PumpUntil(() => modals.Captions.Contains("No Compatible Signature Device Detected"));
        Modals.Click(capture, "cmdSetup");
        var pad = Modals.Find<Topaz.SigPlusNET>(capture, "SigPlusNet1");
        pad.StandInStroke(new Point(20, 20), new Point(90, 70));
        Modals.Click(capture, "cmdApplySig");

        Assert.Equal(DialogResult.OK, capture.DialogResult);
        Assert.StartsWith("SIGPLUS-STANDIN\n", File.ReadAllText(file));
        Assert.Equal("0", Registry.GetValue(@"HKEY_CURRENT_USER\" + Key, "ComPort", null));
      }
    }

    [Fact]
    public void NoDeviceIsReportedAndCancelWritesNoFile()
    {
      using (var modals = new Modals())
      {
        // An empty name leaves no pad attached, so closing must cancel without creating the file.
        SignatureCapture capture = Start("", modals);
        Modals.PumpUntil(() => modals.Captions.Contains("No Compatible Signature Device Detected"));
        Modals.Click(capture, "cmdClose");
        Assert.Equal(DialogResult.Cancel, capture.DialogResult);
        Assert.False(File.Exists(file));
      }
    }

    [Fact]
    public void ScriptelPadUnpluggedBeforeTheCaptureIsReported()
    {
      using (var modals = new Modals())
      {
        // The pad is attached when the form is built but removed before Show, so detection at Show
        // time has to report that no device is found.
        PadStandIn.Attached = "Scriptel";
        var capture = new SignatureCapture(new[] { "CyveVan", file });
        modals.Ignore(capture);
        PadStandIn.Attached = "";
        capture.Show();
        Modals.PumpUntil(() => modals.Captions.Contains("No Compatible Signature Device Detected"));
        Modals.Click(capture, "cmdClose");
        Assert.False(File.Exists(file));
      }
    }

    [Fact]
    public void PadRemovedAndInsertedAreReported()
    {
      using (var modals = new Modals())
      {
        SignatureCapture capture = Start("TopazCOM3", modals);
        Modals.PumpUntil(() => Modals.Find<Topaz.SigPlusNET>(capture, "SigPlusNet1") != null);
        PadStandIn.Unplug();
        // Each step waits for its own window, so the captions must arrive in the order unplug,
        // then replug.
        Modals.PumpUntil(() => modals.Captions.Count == 1);
        PadStandIn.Replug();
        Modals.PumpUntil(() => modals.Captions.Count == 2);
        Assert.Equal(new[] { "No Compatible Signature Device Detected", "New Device Detected" }, modals.Captions);
        Modals.Click(capture, "cmdClose");
      }
    }
  }
}
