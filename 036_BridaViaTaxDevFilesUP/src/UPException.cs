/*
 * Exception type for UP file handling, with factory delegates that build bracketed messages from a
 * spec label, the offending value and, for line errors, the whole line text.
 */
using System;

namespace BridaVia.TaxDev.Files.UP
{

   public class UPException : Exception
   {
      /// <summary>
      /// None of the factories below assign this, so it stays 0 unless a caller sets it afterwards.
      /// </summary>
      public int LineInFile
      {
         get;
         set;
      }

      public UPException() : base() { }
      public UPException(string message) : base(message) { }
      public UPException(string message, Exception inner) : base(message, inner) { }

      public static Func<string, string, string, UPException> InvalidLineFormat = (spec, val, line) =>
      {
         return new UPException(string.Format("Invalid UP line format ({0}): [{1}] in [{2}]", spec, val, line));
      };

      public static Func<string, string, string, UPException> InvalidLineValue = (spec, val, line) =>
      {
         return new UPException(string.Format("Invalid UP line value ({0}): [{1}] in [{2}]", spec, val, line));
      };

      public static Func<string, string, UPException> InvalidFilePath = (spec, val) =>
      {
         return new UPException(string.Format("Invalid file path ({0}): [{1}]", spec, val));
      };

      /// <summary>
      /// Unlike the other factories, this one keeps the caught exception as InnerException, so its
      /// stack trace is preserved.
      /// </summary>
      public static Func<string, string, Exception, UPException> ProcessingError = (spec, val, ex) =>
      {
         return new UPException(string.Format("UP file processing error ({0}): [{1}]", spec, val), ex);
      };

   }

}
