/*
 * Wraps a native PDF library behind instance methods. The constructor loads the DLL and asks it
 * for a library instance ID, and each wrapper passes that ID as the first argument of the matching
 * native call. When the DLL did not load, `dll` stays null and the wrappers return a neutral value
 * instead of calling out: 0 for numbers, an empty string for titles and an empty byte array for
 * rendered pages. The calls act on the native instance's current state, so a document must be
 * loaded and a page or image selected before calls that read or draw on it.
 */
using System;
using System.IO;

namespace DebenuPDFLibraryDLL1011
{
  public partial class PDFLibrary
  {
    /// <summary>
    /// Null when QuickPDFDLL.Load returned nothing; every wrapper tests it before touching the
    /// native side.
    /// </summary>
    private QuickPDFDLL dll;
    /// <summary>
    /// Handle returned by DebenuPDFLibraryCreateLibrary and passed to every native call; it stays 0
    /// when the DLL did not load.
    /// </summary>
    private int instanceID;
    /// <summary>
    /// Created on first use by GetInstance only; objects built directly with the constructor, as
    /// PDFPage does, are separate instances.
    /// </summary>
    private static PDFLibrary sharedInstance;

    /// <summary>
    /// Loads the library from DLLFileName; when it cannot be loaded every call returns 0.
    /// </summary>
    public PDFLibrary(string DLLFileName)
    {
      dll = QuickPDFDLL.Load(DLLFileName);
      if(dll != null)
        instanceID = dll.DebenuPDFLibraryCreateLibrary();
    }

    /// <summary>
    /// One library instance for the whole program, loaded from QuickPDF10.dll beside it.
    /// </summary>
    public static PDFLibrary GetInstance()
    {
      // The first call creates the instance and every later call returns that same object, whether
      // or not its DLL loaded.
      if(sharedInstance == null)
        sharedInstance = new PDFLibrary("QuickPDF10.dll");
      return sharedInstance;
    }

    /// <summary>
    /// The result is the image ID that SelectImage expects, as PDFPage chains them; it is 0 when
    /// the DLL is missing.
    /// </summary>
    public int AddImageFromString(byte[] Source,int Options)
    {
      if(dll == null)
        return 0;
      else
        return dll.DebenuPDFLibraryAddImageFromString(instanceID,Source,Options);
    }
    public int DecryptFile(string InputFileName,string Password,string OutputFileName)
    {
      if(dll == null)
        return 0;
      else
        return dll.DebenuPDFLibraryDecryptFile(instanceID,InputFileName,Password,OutputFileName);
    }
    /// <summary>
    /// Draws the image chosen by SelectImage onto the page chosen by SelectPage, using the
    /// coordinates exactly as given.
    /// </summary>
    public int DrawImage(double Left,double Top,double Width,double Height)
    {
      if(dll == null)
        return 0;
      else
        return dll.DebenuPDFLibraryDrawImage(instanceID,Left,Top,Width,Height);
    }
    public int EncryptFile(string InputFileName,string OutputFileName,string Owner,string User,int Strength,int Permissions)
    {
      if(dll == null)
        return 0;
      else
        return dll.DebenuPDFLibraryEncryptFile(instanceID,InputFileName,OutputFileName,Owner,User,Strength,Permissions);
    }
    public int FormFieldCount()
    {
      if(dll == null)
        return 0;
      else
        return dll.DebenuPDFLibraryFormFieldCount(instanceID);
    }
    /// <summary>
    /// Edge picks which bound is returned; PDFPage reads edges 0 to 3 in turn and passes them to
    /// FormFields.
    /// </summary>
    public double GetFormFieldBound(int Index,int Edge)
    {
      if(dll == null)
        return 0;
      else
        return dll.DebenuPDFLibraryGetFormFieldBound(instanceID,Index,Edge);
    }
    public int GetFormFieldPage(int Index)
    {
      if(dll == null)
        return 0;
      else
        return dll.DebenuPDFLibraryGetFormFieldPage(instanceID,Index);
    }
    public string GetFormFieldTitle(int Index)
    {
      // An empty string rather than null, so callers can use the title directly even without the
      // DLL.
      if(dll == null)
        return "";
      else
        return dll.DebenuPDFLibraryGetFormFieldTitle(instanceID,Index);
    }
    public int GetFormFieldType(int Index)
    {
      if(dll == null)
        return 0;
      else
        return dll.DebenuPDFLibraryGetFormFieldType(instanceID,Index);
    }
    public int LastErrorCode()
    {
      if(dll == null)
        return 0;
      else
        return dll.DebenuPDFLibraryLastErrorCode(instanceID);
    }
    public int LoadFromFile(string FileName,string Password)
    {
      if(dll == null)
        return 0;
      else
        return dll.DebenuPDFLibraryLoadFromFile(instanceID,FileName,Password);
    }
    /// <summary>
    /// Reads the stream from its current position to its end into memory and hands the bytes to
    /// LoadFromString; the caller's stream is not closed here.
    /// </summary>
    public int LoadFromStream(Stream InputStream,string Password)
    {
      // Checked before copying, so the stream is not read at all when the DLL is missing.
      if(dll == null)
        return 0;
      using(MemoryStream source = new MemoryStream())
      {
        InputStream.CopyTo(source);
        return LoadFromString(source.ToArray(),Password);
      }
    }
    public int LoadFromString(byte[] Source,string Password)
    {
      if(dll == null)
        return 0;
      else
        return dll.DebenuPDFLibraryLoadFromString(instanceID,Source,Password);
    }
    public int MergeFiles(string FirstFileName,string SecondFileName,string OutputFileName)
    {
      if(dll == null)
        return 0;
      else
        return dll.DebenuPDFLibraryMergeFiles(instanceID,FirstFileName,SecondFileName,OutputFileName);
    }
    public int NewDocument()
    {
      if(dll == null)
        return 0;
      else
        return dll.DebenuPDFLibraryNewDocument(instanceID);
    }
    public int OutlineCount()
    {
      if(dll == null)
        return 0;
      else
        return dll.DebenuPDFLibraryOutlineCount(instanceID);
    }
    public int PageCount()
    {
      if(dll == null)
        return 0;
      else
        return dll.DebenuPDFLibraryPageCount(instanceID);
    }
    public double PageHeight()
    {
      if(dll == null)
        return 0;
      else
        return dll.DebenuPDFLibraryPageHeight(instanceID);
    }
    public double PageWidth()
    {
      if(dll == null)
        return 0;
      else
        return dll.DebenuPDFLibraryPageWidth(instanceID);
    }
    /// <summary>
    /// Returns encoded image bytes that PDFPage decodes into a Bitmap; the empty array returned
    /// without the DLL is what PDFPage treats as "nothing rendered".
    /// </summary>
    public byte[] RenderPageToString(double DPI,int Page,int Options)
    {
      if(dll == null)
        return new byte[0];
      else
        return dll.DebenuPDFLibraryRenderPageToString(instanceID,DPI,Page,Options);
    }
    /// <summary>
    /// PDFPage treats a result of 1 as success and anything else as failure.
    /// </summary>
    public int SaveToFile(string FileName)
    {
      if(dll == null)
        return 0;
      else
        return dll.DebenuPDFLibrarySaveToFile(instanceID,FileName);
    }
    public int SelectImage(int ImageID)
    {
      if(dll == null)
        return 0;
      else
        return dll.DebenuPDFLibrarySelectImage(instanceID,ImageID);
    }
    /// <summary>
    /// PDFPage passes page numbers counted from 1.
    /// </summary>
    public int SelectPage(int PageNumber)
    {
      if(dll == null)
        return 0;
      else
        return dll.DebenuPDFLibrarySelectPage(instanceID,PageNumber);
    }
    public int SelectedPage()
    {
      if(dll == null)
        return 0;
      else
        return dll.DebenuPDFLibrarySelectedPage(instanceID);
    }
  }
}
