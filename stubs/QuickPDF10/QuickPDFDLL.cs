// Stand-in for QuickPDF10.dll, the commercial native PDF library that the project's wrapper
// DebenuPDFLibraryDLL1011.PDFLibrary calls (008_WelraRio/src/DebenuPDFLibraryDLL1011). The library
// can't be had, so this managed class carries the entry points the wrapper calls and hands the PDF
// work (load, pages and their size, form fields, outlines, merge, save) to iTextSharp.LGPLv2.Core.
// The licence check stays in force: no key unlocks this stand-in. UnlockKey refuses every key,
// Unlocked answers 0, and the calls that need a licence (merge, save, new document, load from a
// string or stream, encrypt, decrypt, transform) fail with LockedError.
// Page images are a plain stand-in: no served package renders here, so a page is drawn white with
// the outlines of its form fields. Drawing paths, custom data and appearance streams are not carried:
// those calls fail with NotSupportedError.
// Coordinates are in points from the top-left corner of the page; form fields are numbered from 1.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using iTextSharp.text.pdf;

namespace DebenuPDFLibraryDLL1011
{
  /// <summary>
  /// Each instance ID that DebenuPDFLibraryCreateLibrary hands out keys one Instance, which holds
  /// the state the calls share: the loaded PDF and its reader, the field names in the reader's
  /// order, the selected page and image, the queued image drawings and the last error code. A
  /// document has to be loaded first, since most page, field and image calls fail with
  /// InvalidIndexError while no reader is held. Failures record their code through Fail and mostly
  /// return 0, and DebenuPDFLibraryLastErrorCode reports that code afterwards.
  /// </summary>
  public sealed class QuickPDFDLL
  {
    public const int NoError = 0;
    public const int FileError = 1;
    public const int PasswordError = 2;
    public const int InvalidIndexError = 3;
    public const int LockedError = 4;
    public const int NotSupportedError = 5;

    private sealed class Instance
    {
      public int LastError;
      public int StringResultLength;
      public bool Kerning;
      public int UnsafeContentStreams;
      public byte[] Pdf;
      public string Password;
      public PdfReader Reader;
      public List<string> Fields = new List<string>();
      public int SelectedPage;
      public List<byte[]> Images = new List<byte[]>();
      public int SelectedImage;
      public List<Drawing> Drawings = new List<Drawing>();
    }

    private sealed class Drawing
    {
      public int Page;
      public byte[] Image;
      public double Left, Top, Width, Height;
    }

    private readonly Dictionary<int, Instance> instances = new Dictionary<int, Instance>();

    private QuickPDFDLL()
    {
    }

    /// <summary>
    /// Loads the library from the path the wrapper names; a path that is not rooted is looked for
    /// in the library's own folder, the program's folder and the current folder, as a native load
    /// searches. Returns null when there is no such file, as a failed native load would.
    /// </summary>
    public static QuickPDFDLL Load(string DLLFileName)
    {
      if (string.IsNullOrEmpty(DLLFileName))
        return null;
      string name = LocalPath(DLLFileName);
      string[] folders = { Path.GetDirectoryName(typeof(QuickPDFDLL).Assembly.Location), AppDomain.CurrentDomain.BaseDirectory, Environment.CurrentDirectory };
      return folders.Any(folder => File.Exists(Path.Combine(folder, name))) ? new QuickPDFDLL() : null;
    }

    private static string LocalPath(string fileName) =>
      Path.DirectorySeparatorChar == '\\' ? fileName : fileName.Replace('\\', Path.DirectorySeparatorChar);

    public int DebenuPDFLibraryCreateLibrary()
    {
      int id = instances.Count + 1;
      instances[id] = new Instance();
      return id;
    }

    private Instance Get(int InstanceID) => instances[InstanceID];

    private static int Fail(Instance inst, int error)
    {
      inst.LastError = error;
      return 0;
    }

    // ---- licence ----

    public int DebenuPDFLibraryUnlockKey(int InstanceID, string LicenseKey) => Fail(Get(InstanceID), LockedError);

    public int DebenuPDFLibraryUnlocked(int InstanceID) => 0;

    public int DebenuPDFLibraryLastErrorCode(int InstanceID) => Get(InstanceID).LastError;

    private bool Locked(int InstanceID, Instance inst)
    {
      if (DebenuPDFLibraryUnlocked(InstanceID) == 1)
        return false;
      inst.LastError = LockedError;
      return true;
    }

    // ---- documents ----

    public int DebenuPDFLibraryLoadFromFile(int InstanceID, string FileName, string Password)
    {
      Instance inst = Get(InstanceID);
      byte[] pdf;
      try
      {
        pdf = File.ReadAllBytes(LocalPath(FileName));
      }
      catch (Exception)
      {
        return Fail(inst, FileError);
      }
      return Open(inst, pdf, Password);
    }

    private static int Open(Instance inst, byte[] pdf, string Password)
    {
      PdfReader reader;
      try
      {
        reader = string.IsNullOrEmpty(Password) ? new PdfReader(pdf) : new PdfReader(pdf, System.Text.Encoding.UTF8.GetBytes(Password));
      }
      catch (BadPasswordException)
      {
        return Fail(inst, PasswordError);
      }
      catch (Exception)
      {
        return Fail(inst, FileError);
      }
      inst.Reader = reader;
      inst.Pdf = pdf;
      inst.Password = Password;
      inst.Fields = reader.AcroFields.Fields.Keys.ToList();
      inst.SelectedPage = 1;
      inst.Images.Clear();
      inst.SelectedImage = 0;
      inst.Drawings.Clear();
      inst.LastError = NoError;
      return 1;
    }

    public int DebenuPDFLibraryLoadFromString(int InstanceID, byte[] Source, string Password)
    {
      Instance inst = Get(InstanceID);
      return Locked(InstanceID, inst) ? 0 : Open(inst, Source, Password);
    }

    public int DebenuPDFLibraryNewDocument(int InstanceID)
    {
      Instance inst = Get(InstanceID);
      if (Locked(InstanceID, inst))
        return 0;
      using (var stream = new MemoryStream())
      {
        var document = new iTextSharp.text.Document(iTextSharp.text.PageSize.Letter);
        PdfWriter.GetInstance(document, stream);
        document.Open();
        document.Add(new iTextSharp.text.Chunk(""));
        document.Close();
        return Open(inst, stream.ToArray(), null);
      }
    }

    public int DebenuPDFLibrarySaveToFile(int InstanceID, string FileName)
    {
      Instance inst = Get(InstanceID);
      if (Locked(InstanceID, inst))
        return 0;
      if (inst.Reader == null)
        return Fail(inst, InvalidIndexError);
      try
      {
        using (var output = new FileStream(LocalPath(FileName), FileMode.Create))
        {
          var stamper = new PdfStamper(new PdfReader(inst.Reader), output);
          foreach (Drawing d in inst.Drawings)
          {
            iTextSharp.text.Rectangle size = inst.Reader.GetPageSize(d.Page);
            var image = iTextSharp.text.Image.GetInstance(d.Image);
            image.ScaleAbsolute((float)d.Width, (float)d.Height);
            image.SetAbsolutePosition(size.Left + (float)d.Left, size.Top - (float)(d.Top + d.Height));
            stamper.GetOverContent(d.Page).AddImage(image);
          }
          stamper.Close();
        }
      }
      catch (Exception)
      {
        return Fail(inst, FileError);
      }
      inst.LastError = NoError;
      return 1;
    }

    public int DebenuPDFLibraryMergeFiles(int InstanceID, string FirstFileName, string SecondFileName, string OutputFileName)
    {
      Instance inst = Get(InstanceID);
      if (Locked(InstanceID, inst))
        return 0;
      try
      {
        var first = new PdfReader(LocalPath(FirstFileName));
        var second = new PdfReader(LocalPath(SecondFileName));
        using (var output = new FileStream(LocalPath(OutputFileName), FileMode.Create))
        {
          var document = new iTextSharp.text.Document();
          var copy = new PdfCopy(document, output);
          document.Open();
          foreach (PdfReader reader in new[] { first, second })
            for (int page = 1; page <= reader.NumberOfPages; page++)
              copy.AddPage(copy.GetImportedPage(reader, page));
          var outlines = SimpleBookmark.GetBookmark(first);
          if (outlines != null)
            copy.Outlines = outlines;
          document.Close();
        }
      }
      catch (Exception)
      {
        return Fail(inst, FileError);
      }
      inst.LastError = NoError;
      return 1;
    }

    public int DebenuPDFLibraryEncryptFile(int InstanceID, string InputFileName, string OutputFileName, string Owner, string User, int Strength, int Permissions)
    {
      Instance inst = Get(InstanceID);
      if (Locked(InstanceID, inst))
        return 0;
      int encryption = Strength == 0 ? PdfWriter.STANDARD_ENCRYPTION_40 : PdfWriter.STANDARD_ENCRYPTION_128;
      return Rewrite(inst, InputFileName, null, OutputFileName, stamper => stamper.SetEncryption(encryption, User, Owner, Permissions));
    }

    public int DebenuPDFLibraryDecryptFile(int InstanceID, string InputFileName, string Password, string OutputFileName)
    {
      Instance inst = Get(InstanceID);
      return Locked(InstanceID, inst) ? 0 : Rewrite(inst, InputFileName, Password, OutputFileName, stamper => { });
    }

    private static int Rewrite(Instance inst, string input, string password, string output, Action<PdfStamper> change)
    {
      try
      {
        var reader = string.IsNullOrEmpty(password) ? new PdfReader(LocalPath(input)) : new PdfReader(LocalPath(input), System.Text.Encoding.UTF8.GetBytes(password));
        using (var stream = new FileStream(LocalPath(output), FileMode.Create))
        {
          var stamper = new PdfStamper(reader, stream);
          change(stamper);
          stamper.Close();
        }
      }
      catch (Exception)
      {
        return Fail(inst, FileError);
      }
      inst.LastError = NoError;
      return 1;
    }

    public int DebenuPDFLibraryTransformFile(int InstanceID, string InputFileName, string Password, string OutputFileName, int TransformType, int Options)
    {
      Instance inst = Get(InstanceID);
      return Locked(InstanceID, inst) ? 0 : Fail(inst, NotSupportedError);
    }

    // ---- pages ----

    public int DebenuPDFLibraryPageCount(int InstanceID)
    {
      Instance inst = Get(InstanceID);
      return inst.Reader == null ? Fail(inst, InvalidIndexError) : inst.Reader.NumberOfPages;
    }

    public int DebenuPDFLibrarySelectPage(int InstanceID, int PageNumber)
    {
      Instance inst = Get(InstanceID);
      if (inst.Reader == null || PageNumber < 1 || PageNumber > inst.Reader.NumberOfPages)
        return Fail(inst, InvalidIndexError);
      inst.SelectedPage = PageNumber;
      return 1;
    }

    public int DebenuPDFLibrarySelectedPage(int InstanceID) => Get(InstanceID).SelectedPage;

    public double DebenuPDFLibraryPageWidth(int InstanceID)
    {
      Instance inst = Get(InstanceID);
      return inst.Reader == null ? Fail(inst, InvalidIndexError) : inst.Reader.GetPageSize(inst.SelectedPage).Width;
    }

    public double DebenuPDFLibraryPageHeight(int InstanceID)
    {
      Instance inst = Get(InstanceID);
      return inst.Reader == null ? Fail(inst, InvalidIndexError) : inst.Reader.GetPageSize(inst.SelectedPage).Height;
    }

    /// <summary>
    /// Plain stand-in for page rendering: a white PNG of the page's size at the given DPI, with
    /// the form fields of the page outlined.
    /// </summary>
    public byte[] DebenuPDFLibraryRenderPageToString(int InstanceID, double DPI, int Page, int Options)
    {
      Instance inst = Get(InstanceID);
      if (inst.Reader == null || Page < 1 || Page > inst.Reader.NumberOfPages || DPI <= 0)
      {
        Fail(inst, InvalidIndexError);
        return new byte[0];
      }
      iTextSharp.text.Rectangle size = inst.Reader.GetPageSize(Page);
      double scale = DPI / 72.0;
      using (var bitmap = new Bitmap(Math.Max(1, (int)(size.Width * scale)), Math.Max(1, (int)(size.Height * scale))))
      using (var stream = new MemoryStream())
      {
        using (Graphics g = Graphics.FromImage(bitmap))
        {
          g.Clear(Color.White);
          for (int i = 1; i <= inst.Fields.Count; i++)
            if (FieldPosition(inst, i, out int page, out double left, out double top, out double width, out double height) && page == Page)
              g.DrawRectangle(Pens.SteelBlue, (float)(left * scale), (float)(top * scale), (float)(width * scale), (float)(height * scale));
        }
        bitmap.Save(stream, ImageFormat.Png);
        inst.LastError = NoError;
        return stream.ToArray();
      }
    }

    // ---- form fields and outlines ----

    public int DebenuPDFLibraryFormFieldCount(int InstanceID) => Get(InstanceID).Fields.Count;

    private static bool ValidField(Instance inst, int Index) => Index >= 1 && Index <= inst.Fields.Count;

    public int DebenuPDFLibraryGetFormFieldType(int InstanceID, int Index)
    {
      Instance inst = Get(InstanceID);
      if (!ValidField(inst, Index))
        return Fail(inst, InvalidIndexError);
      switch (inst.Reader.AcroFields.GetFieldType(inst.Fields[Index - 1]))
      {
        case AcroFields.FIELD_TYPE_TEXT: return 1;
        case AcroFields.FIELD_TYPE_PUSHBUTTON: return 2;
        case AcroFields.FIELD_TYPE_CHECKBOX: return 3;
        case AcroFields.FIELD_TYPE_RADIOBUTTON: return 4;
        case AcroFields.FIELD_TYPE_COMBO:
        case AcroFields.FIELD_TYPE_LIST: return 5;
        case AcroFields.FIELD_TYPE_SIGNATURE: return 6;
        default: return 0;
      }
    }

    public string DebenuPDFLibraryGetFormFieldTitle(int InstanceID, int Index)
    {
      Instance inst = Get(InstanceID);
      string title = "";
      if (ValidField(inst, Index))
        title = inst.Fields[Index - 1];
      else
        Fail(inst, InvalidIndexError);
      inst.StringResultLength = title.Length;
      return title;
    }

    public int DebenuPDFLibraryGetFormFieldPage(int InstanceID, int Index)
    {
      Instance inst = Get(InstanceID);
      return FieldPosition(inst, Index, out int page, out _, out _, out _, out _) ? page : Fail(inst, InvalidIndexError);
    }

    /// <summary>
    /// Edge 0 is the left, 1 the top, 2 the width and 3 the height of the field's first widget.
    /// </summary>
    public double DebenuPDFLibraryGetFormFieldBound(int InstanceID, int Index, int Edge)
    {
      Instance inst = Get(InstanceID);
      if (!FieldPosition(inst, Index, out _, out double left, out double top, out double width, out double height) || Edge < 0 || Edge > 3)
        return Fail(inst, InvalidIndexError);
      return new[] { left, top, width, height }[Edge];
    }

    private static bool FieldPosition(Instance inst, int Index, out int page, out double left, out double top, out double width, out double height)
    {
      page = 0;
      left = top = width = height = 0;
      if (!ValidField(inst, Index))
        return false;
      float[] positions = inst.Reader.AcroFields.GetFieldPositions(inst.Fields[Index - 1]);
      if (positions == null || positions.Length < 5)
        return false;
      page = (int)positions[0];
      iTextSharp.text.Rectangle size = inst.Reader.GetPageSize(page);
      left = positions[1] - size.Left;
      top = size.Top - positions[4];
      width = positions[3] - positions[1];
      height = positions[4] - positions[2];
      return true;
    }

    public int DebenuPDFLibraryOutlineCount(int InstanceID)
    {
      Instance inst = Get(InstanceID);
      return inst.Reader == null ? Fail(inst, InvalidIndexError) : CountOutlines(SimpleBookmark.GetBookmark(inst.Reader));
    }

    private static int CountOutlines(IList<System.util.INullValueDictionary<string, object>> outlines) =>
      outlines == null ? 0 : outlines.Sum(o => 1 + CountOutlines(o.TryGetValue("Kids", out object kids) ? kids as IList<System.util.INullValueDictionary<string, object>> : null));

    // ---- images ----

    public int DebenuPDFLibraryAddImageFromString(int InstanceID, byte[] Source, int Options)
    {
      Instance inst = Get(InstanceID);
      if (inst.Reader == null || Source == null || Source.Length == 0)
        return Fail(inst, InvalidIndexError);
      inst.Images.Add(Source);
      inst.SelectedImage = inst.Images.Count;
      return inst.SelectedImage;
    }

    public int DebenuPDFLibrarySelectImage(int InstanceID, int ImageID)
    {
      Instance inst = Get(InstanceID);
      if (ImageID < 1 || ImageID > inst.Images.Count)
        return Fail(inst, InvalidIndexError);
      inst.SelectedImage = ImageID;
      return 1;
    }

    /// <summary>
    /// Places the selected image on the selected page; it is written into the page when the
    /// document is saved.
    /// </summary>
    public int DebenuPDFLibraryDrawImage(int InstanceID, double Left, double Top, double Width, double Height)
    {
      Instance inst = Get(InstanceID);
      if (inst.Reader == null || inst.SelectedImage < 1 || Width <= 0 || Height <= 0)
        return Fail(inst, InvalidIndexError);
      inst.Drawings.Add(new Drawing { Page = inst.SelectedPage, Image = inst.Images[inst.SelectedImage - 1], Left = Left, Top = Top, Width = Width, Height = Height });
      return 1;
    }

    // ---- the rest of the entry points the wrapper calls ----

    public int DebenuPDFLibraryStartPath(int InstanceID, double StartX, double StartY) => Fail(Get(InstanceID), NotSupportedError);

    public int DebenuPDFLibraryStoreCustomDataFromFile(int InstanceID, string Key, string FileName, int Location, int Options) =>
      Fail(Get(InstanceID), NotSupportedError);

    public int DebenuPDFLibraryStoreCustomDataFromString(int InstanceID, string Key, IntPtr NewValue, int Location, int Options) =>
      Fail(Get(InstanceID), NotSupportedError);

    public int DebenuPDFLibraryUpdateAndFlattenFormField(int InstanceID, int Index) => Fail(Get(InstanceID), NotSupportedError);

    public int DebenuPDFLibraryUpdateAppearanceStream(int InstanceID, int Index) => Fail(Get(InstanceID), NotSupportedError);

    public IntPtr DebenuPDFLibraryCreateBuffer(int InstanceID, int BufferLength) => Marshal.AllocHGlobal(Math.Max(1, BufferLength));

    public int DebenuPDFLibraryAddToBuffer(int InstanceID, IntPtr Buffer, IntPtr Source, int SourceLength)
    {
      var data = new byte[SourceLength];
      Marshal.Copy(Source, data, 0, SourceLength);
      Marshal.Copy(data, 0, Buffer, SourceLength);
      return 1;
    }

    public int DebenuPDFLibraryReleaseBuffer(int InstanceID, IntPtr Buffer)
    {
      Marshal.FreeHGlobal(Buffer);
      return 1;
    }

    public int DebenuPDFLibraryStringResultLength(int InstanceID) => Get(InstanceID).StringResultLength;

    public int DebenuPDFLibraryTestTempPath(int InstanceID)
    {
      try
      {
        File.Delete(Path.GetTempFileName());
        return 1;
      }
      catch (Exception)
      {
        return Fail(Get(InstanceID), FileError);
      }
    }

    public int DebenuPDFLibraryUseKerning(int InstanceID, int Kern)
    {
      Get(InstanceID).Kerning = Kern != 0;
      return 1;
    }

    public int DebenuPDFLibraryUseUnsafeContentStreams(int InstanceID, int SafetyLevel)
    {
      Get(InstanceID).UnsafeContentStreams = SafetyLevel;
      return 1;
    }
  }
}
