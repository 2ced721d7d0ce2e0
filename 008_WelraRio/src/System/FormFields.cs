namespace System
{
  /// <summary>
  /// Define the variable that will hold both form fields and their sizes
  /// </summary>
  public class FormFields
  {
    /// <summary>
    /// Starts at the value passed in and is the flag used to track whether this field has been
    /// signed.
    /// </summary>
    public bool Signed { get; set; }
    public Int32 Ysize { get; set; }
    public Int32 Xsize { get; set; }
    public Int32 Yloc { get; set; }
    public Int32 Xloc { get; set; }
    public Int32 PageNumber { get; set; }
    public string FieldName { get; set; }

    /// <summary>
    /// Arguments are stored as given, with no checks on page, position or size.
    /// </summary>
    public FormFields(string pname, Int32 pPage, Int32 px, Int32 py, Int32 pxlen, Int32 pylen, bool signedOrNot)
    {
      FieldName = pname;
      PageNumber = pPage;
      Xloc = px;
      Yloc = py;
      Xsize = pxlen;
      Ysize = pylen;
      Signed = signedOrNot;
    }
  }
}
