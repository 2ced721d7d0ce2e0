/*
 * Plain holder for three public string fields, with no parsing logic.
 */
namespace System
{
    public class CommandLine
    {
        public string FileName;
        public string Password;
        public string Program;
        public CommandLine()
        {
        }
    }
}
