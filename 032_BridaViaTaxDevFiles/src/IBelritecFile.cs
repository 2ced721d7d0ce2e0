/*
 * Describes a file by its path and name, plus its collected file exceptions.
 */
using System.Collections.Generic;

namespace BridaVia.TaxDev.Files
{
	public interface IBelritecFile
	{
		string FilePath { get; set; }

		string FileName { get; set; }

		List<BelritecFileException> Exceptions { get; }
	}
}
