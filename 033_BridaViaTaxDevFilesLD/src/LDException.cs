/*
 * Defines the exception raised for LD file problems, with an optional line number and static
 * factories that build exceptions with formatted messages.
 */
using System;

namespace BridaVia.TaxDev.Files.LD
{
    public class LDException : Exception
    {
        /// <summary>
        /// No constructor or factory sets this, so it stays 0 unless a caller assigns it.
        /// </summary>
        public int LineInFile { get; set; }

        public LDException() : base() { }
        public LDException(string message) : base(message) { }
        public LDException(string message, Exception inner) : base(message, inner) { }

        /// <summary>
        /// For example, InvalidLineFormat("date", "x", "L1") gives the message "Invalid LD line
        /// format (date): [x] in [L1]".
        /// </summary>
        public static Func<string, string, string, LDException> InvalidLineFormat 
            = (spec, val, line) => { return new LDException(string.Format("Invalid LD line format ({0}): [{1}] in [{2}]", spec, val, line)); };
        public static Func<string, string, string, LDException> InvalidLineValue 
            = (spec, val, line) => { return new LDException(string.Format("Invalid LD line value ({0}): [{1}] in [{2}]", spec, val, line)); };
        public static Func<string, string, LDException> InvalidFilePath 
            = (spec, val) => { return new LDException(string.Format("Invalid file path ({0}): [{1}]", spec, val)); };
        /// <summary>
        /// The caught exception is kept as InnerException.
        /// </summary>
        public static Func<string, string, Exception, LDException> ProcessingError = (spec, val, ex) => { return new LDException(string.Format("LD file processing error ({0}): [{1}]", spec, val), ex); };
    }
}
