/*
 * Tests the PDFPage signing window, the SignatureCapture form and SetupOptions inside the test
 * process. Each test gets a fresh temp folder, and WritePdf uses iTextSharp to put into it a
 * one-page PDF with one text field and two signature fields. PadStandIn.Attached picks which pad
 * appears attached. Modals answers capture windows through handlers whose ready predicates delay
 * them until the pad control exists or the device is open, and it closes every other window while
 * recording its caption. Dispose deletes the folder and removes the settings registry key only
 * when the test created it.
 */
using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using iTextSharp.text.pdf;
using Microsoft.Win32;
using SignaturePadTests;
using SignaturePads;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace WelraRio.Tests
{
  public class WelraRioTests : IDisposable
  {
    private const string Key = @"SOFTWARE\BridaVia\DDM\eSig";
    private readonly string dir = Path.Combine(Path.GetTempPath(), "welrario-" + Guid.NewGuid().ToString("N"));
    private readonly bool hadSettings = Registry.CurrentUser.OpenSubKey(Key) != null;

    /// <summary>
    /// A new unique folder is made per test, so the fixed file name "8879.pdf" never clashes
    /// between tests.
    /// </summary>
    public WelraRioTests() => Directory.CreateDirectory(dir);

    public void Dispose()
    {
      Directory.Delete(dir, true);
      if (!hadSettings)
        Registry.CurrentUser.DeleteSubKeyTree(Key, false);
    }

    /// <summary>A one-page PDF with a text field and two signature fields.</summary>
    private string WritePdf()
    {
      string path = Path.Combine(dir, "8879.pdf");
      using (var stream = new FileStream(path, FileMode.Create))
      {
        var document = new iTextSharp.text.Document(iTextSharp.text.PageSize.Letter);
        var writer = PdfWriter.GetInstance(document, stream);
        document.Open();
        document.Add(new iTextSharp.text.Paragraph("Form 8879"));
        // A plain text field is included so the tests can check that only the two signature fields
        // are listed.
        writer.AddAnnotation(new TextField(writer, new iTextSharp.text.Rectangle(72, 700, 272, 720), "Name").GetTextField());
        // The field names carry the signer before "@" and the form after it, with an optional "="
        // suffix on the first; the list shows them as "John on 8879" and "Jane on 8879".
        foreach (var field in new[] { ("John@8879=jd", 200f), ("Jane@8879", 100f) })
        {
          var signature = PdfFormField.CreateSignature(writer);
          signature.FieldName = field.Item1;
          signature.SetWidget(new iTextSharp.text.Rectangle(100, field.Item2, 300, field.Item2 + 50), PdfAnnotation.HighlightInvert);
          writer.AddAnnotation(signature);
        }
        document.Close();
      }
      return path;
    }

    [Fact]
    public void SignsEachFieldAndTheLockedLibraryRefusesTheSave()
    {
      PadStandIn.Attached = "TopazCOM3";
      string pdf = WritePdf();
      // The bytes before signing are kept, so the test can show at the end that the file on disk
      // never changed.
      byte[] original = File.ReadAllBytes(pdf);
      var page = new PDFPage(new[] { "CyveVan", pdf });
      int captures = 0;
      bool cleared = false;
      using (var modals = new Modals(page).On("Preparer Signature Capture", f =>
      {
        var pad = Modals.Find<Topaz.SigPlusNET>(f, "SigPlusNet1");
        // The handler counts capture windows. The first shows "No Signature", has its stroke
        // cleared, is signed again and moves on with Next. The second is closed, which leaves its
        // field unsigned. Any later window signs and applies.
        switch (++captures)
        {
          case 1:
            Modals.Click(f, "cmdApplySig");
            pad.StandInStroke(new Point(20, 20), new Point(90, 70));
            Modals.Click(f, "cmdClear");
            cleared = pad.GetNumberOfStrokes() == 0;
            pad.StandInStroke(new Point(20, 20), new Point(90, 70));
            Modals.Click(f, "cmdNext");
            break;
          case 2:
            Modals.Click(f, "cmdClose");
            break;
          default:
            pad.StandInStroke(new Point(30, 60), new Point(120, 20));
            Modals.Click(f, "cmdApplySig");
            break;
        }
      }, f => Modals.Find<Topaz.SigPlusNET>(f, "SigPlusNet1") != null))
      {
        page.Show();
        var fields = Modals.Find<ListBox>(page, "lstFields");
        // Only the two signature fields are listed, so waiting for a count of 2 confirms the text
        // field was skipped.
        Modals.PumpUntil(() => fields.Items.Count == 2);

        // One Sign click opens the first capture, whose Next leads to the second capture for the
        // other field; closing that one gives Signed then Unsigned.
        Modals.Click(page, "cmdSign");
        Assert.Equal(new[] { "Signed", "Unsigned" }, fields.Items.Cast<ListBoxField>().Select(f => f.SignedState));
        // The second Sign click opens the third capture, which signs the remaining field. The
        // trailing "Save" window has no handler, so Modals closes it and the PDF bytes stay the
        // same.
        Modals.Click(page, "cmdSign");

        Assert.True(cleared);
        Assert.Equal(new[] { "Preparer Signature Capture", "No Signature", "Preparer Signature Capture", "Preparer Signature Capture", "Save" }, modals.Captions);
        Assert.Equal(new[] { "Signed - John on 8879", "Signed - Jane on 8879" }, fields.Items.Cast<ListBoxField>().Select(f => f.ToString()));
        Assert.Equal(original, File.ReadAllBytes(pdf));
      }
      page.Close();
    }

    [Fact]
    public void ScriptelSignerAfterNextGetsThePadsInk()
    {
      PadStandIn.Attached = "Scriptel";
      var page = new PDFPage(new[] { "CyveVan", WritePdf() });
      ProScript.Device device = ProScript.DeviceManager.GetAttachedDevices()[0];
      int captures = 0;
      using (var modals = new Modals(page).On("Scriptel pad (stand-in)", f => { }).On("Preparer Signature Capture", f =>
      {
        var preview = Modals.Find<PictureBox>(f, "PbSignature");
        device.StandInStroke(new Point(10, 10), new Point(60, 40));
        // Waits up to 3000 ms for the preview. A timeout is swallowed so the window can be closed
        // rather than failing inside the handler.
        try { Modals.PumpUntil(() => preview.Image != null, 3000); }
        catch (TimeoutException) { }
        // No ink means Close, the first inked capture means Next, and any later one means Apply.
        Modals.Click(f, preview.Image == null ? "cmdClose" : ++captures == 1 ? "cmdNext" : "cmdApplySig");
      }, f => device.IsOpen() && !((SignatureCapture)f).nextFlag))
      {
        page.Show();
        var fields = Modals.Find<ListBox>(page, "lstFields");
        Modals.PumpUntil(() => fields.Items.Count == 2);
        Modals.Click(page, "cmdSign");
        Assert.Equal(new[] { "Signed", "Signed" }, fields.Items.Cast<ListBoxField>().Select(f => f.SignedState));
        // After both fields are signed, the device must be closed again.
        Assert.False(device.IsOpen());
      }
      page.Close();
    }

    [Fact]
    public void SetupShowsAndKeepsThePadFoundOnItsPort()
    {
      PadStandIn.Attached = "TopazCOM3";
      var capture = new SignatureCapture();
      bool shown = false;
      using (var modals = new Modals(capture).On("Setup Options", f =>
      {
        // The setup must show the port the pad was found on: the COM option with port "3".
        shown = ((SetupOptions)f).COMRDO.Checked && ((SetupOptions)f).ComTXT.Text == "3";
        Modals.Click(f, "cmdOK");
      }))
      {
        capture.Show();
        Modals.PumpUntil(() => Modals.Find<Topaz.SigPlusNET>(capture, "SigPlusNet1") != null);
        ((ToolStripMenuItem)capture.MainMenuStrip.Items[0]).DropDownItems[0].PerformClick();
        Assert.True(shown);
        // That port must be saved to the registry after OK.
        Assert.Equal("3", Registry.GetValue(@"HKEY_CURRENT_USER\" + Key, "ComPort", null));
        Modals.Click(capture, "cmdClose");
      }
    }

    [Fact]
    public void PadButtonActsOnceAfterTheSetupIsReopened()
    {
      PadStandIn.Attached = "TopazCOM3";
      var capture = new SignatureCapture();
      using (var modals = new Modals(capture).On("Setup Options", f =>
      {
        ((SetupOptions)f).LCDCHK.Checked = true;
        Modals.Click(f, "cmdOK");
      }))
      {
        capture.Show();
        Modals.PumpUntil(() => Modals.Find<Topaz.SigPlusNET>(capture, "SigPlusNet1") != null);
        ((ToolStripMenuItem)capture.MainMenuStrip.Items[0]).DropDownItems[0].PerformClick();
        // The pad's Save button (LCD x 200-240, y 2-22), pressed with nothing signed.
        var pad = Modals.Find<Topaz.SigPlusNET>(capture, "SigPlusNet1");
        // The point scales the button's centre (220, 12) from a 240 by 64 LCD grid to the
        // control's size. For a 480 by 128 control, this gives (440, 24).
        pad.StandInStroke(new Point(pad.Width * 220 / 240, pad.Height * 12 / 64));
        // Exactly one "No Signature" after the reopened setup shows the pad button acted once.
        Assert.Equal(new[] { "Setup Options", "No Signature" }, modals.Captions);
        Modals.Click(capture, "cmdClose");
      }
    }

    [Fact]
    public void NoPadShowsNoDeviceThenTheSetup()
    {
      PadStandIn.Attached = "";
      var capture = new SignatureCapture();
      Modals modals = null;
      // The handler's ready predicate reads modals, so the variable is declared first and then
      // assigned in the using. The capture window is closed only after "Setup Options" has been
      // recorded, and ShowDialog blocks until then.
      using (modals = new Modals().On("Preparer Signature Capture", f => Modals.Click(f, "cmdClose"), f => modals.Captions.Contains("Setup Options")))
      {
        capture.ShowDialog();
        Assert.Equal(new[] { "No Compatible Signature Device Detected", "Setup Options", "Preparer Signature Capture" }, modals.Captions);
      }
      // A cancelled capture leaves no image and no pending Next.
      Assert.Null(capture.sigImage);
      Assert.False(capture.nextFlag);
    }

    [Fact]
    public void ScriptelPadUnpluggedBeforeTheCaptureShowsNoDevice()
    {
      PadStandIn.Attached = "Scriptel";
      var capture = new SignatureCapture();
      // The pad exists when the form is built but is gone by Show, which must report that no
      // device is found and never store an image.
      PadStandIn.Attached = "";
      using (var modals = new Modals(capture))
      {
        capture.Show();
        Modals.PumpUntil(() => modals.Captions.Contains("No Compatible Signature Device Detected"));
        Modals.Click(capture, "cmdClose");
      }
      Assert.Null(capture.sigImage);
    }

    [Fact]
    public void PadSetupIsSavedAndReloaded()
    {
      var setup = new SetupOptions();
      setup.Show();
      using (var modals = new Modals(setup))
      {
        setup.COMRDO.Checked = true;
        // A non-numeric port is rejected: a window captioned "Setup Options" is recorded and
        // closed by Modals, while the form stays open.
        setup.ComTXT.Text = "COM";
        Modals.Click(setup, "cmdOK");
        Assert.Equal(new[] { "Setup Options" }, modals.Captions);
        Assert.False(setup.IsDisposed);

        setup.ComTXT.Text = "5";
        setup.LCDCHK.Checked = true;
        // A numeric port together with the LCD option is accepted, and the form disposes itself.
        Modals.Click(setup, "cmdOK");
        Assert.True(setup.IsDisposed);
      }
      Assert.Equal("5", Registry.GetValue(@"HKEY_CURRENT_USER\" + Key, "ComPort", null));

      // A new form loads the saved COM choice, the LCD flag and port "5" back from the registry.
      var reloaded = new SetupOptions();
      reloaded.Show();
      Assert.True(reloaded.COMRDO.Checked && reloaded.LCDCHK.Checked);
      Assert.Equal("5", reloaded.ComTXT.Text);
      reloaded.Close();
    }

    [Fact]
    public void StartedWithoutArgumentsShowsTheInvalidRunMessage()
    {
      // With an empty argument array, PDFPage shows a "Rubber Stamp" message and then closes
      // itself.
      var page = new PDFPage(new string[0]);
      using (var modals = new Modals(page))
      {
        page.Show();
        Modals.PumpUntil(() => page.IsDisposed);
        Assert.Equal(new[] { "Rubber Stamp" }, modals.Captions);
      }
    }
  }
}
