/*
 * Turns file exceptions into numbered text lines. Each exception gets a heading line, a
 * line-number line when one is set, and inner-exception type and message pairs up to a limit. The
 * list form adds a "---" separator after each exception. Both public methods hand the detail lines
 * to one shared helper, which appends to their list.
 */
using System.Collections.Generic;

namespace BridaVia.TaxDev.Files
{
    public static class BelritecFileExceptionEx
	{
		public static List<string> FormatMessage(this BelritecFileException ex, int innerExceptionLimit = 3)
		{
			List<string> lines = new List<string>();
			if (ex == null)
			{
				return lines;
			}

			// The single-exception form always numbers its heading 1 and adds no separator.
			lines.Add($" 1. {ex.Message}");
			InternalFormatMessage(ex, lines, innerExceptionLimit);
			return lines;
		}

		public static List<string> FormatMessages(this List<BelritecFileException> exs, int innerExceptionLimit = 3)
		{
			List<string> lines = new List<string>();
			if (exs == null || exs.Count == 0)
			{
				return lines;
			}

			int index = 1;
			foreach(BelritecFileException ex in exs)
			{
				// The format "{index,2}" right-aligns to width two, so 1 becomes " 1" and 10 stays
				// "10".
				lines.Add($"{index,2}. {ex.Message}");
				InternalFormatMessage(ex, lines, innerExceptionLimit);
				lines.Add("---");
				index++;
			}

			return lines;
		}

		private static void InternalFormatMessage(BelritecFileException ex, List<string> lines, int innerExceptionLimit = 3)
		{

			if (ex.LineInFile > 0)
			{
				lines.Add($"    Line: {ex.LineInFile}");
			}

			System.Exception innerException = ex.InnerException;
			int innerExceptionCounter = 0;
			// With the default limit of 3, a chain of five inner exceptions yields three pairs; a
			// limit of zero or less yields none.
			while (innerException != null && innerExceptionCounter < innerExceptionLimit)
			{
				lines.Add($"    Inner Exception: {innerException.GetType().Name}");
				lines.Add($"    {innerException.Message}");
				innerException = innerException.InnerException;
				innerExceptionCounter++;
			}
		}
	}
}
