/*
 * Holds a program name, file name and password as plain public fields.
 */
namespace System
{
  public class CommandLine
    {
    public string Program;
    public string FileName;
    public string Password;
  }
  }
