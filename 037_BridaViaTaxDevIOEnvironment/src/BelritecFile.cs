/*
 * Enumerations for file kinds and packages, each starting at None and ending with a catch-all
 * Other or All value.
 */
namespace BridaVia.TaxDev.IO.Environment {
	public enum BelritecFileType {
		None,
		Bas,
		ZaldetecPg,
		Efx,
		Help,
		Inc,
		Info,
		Ld,
		LinkBack,
		Pg,
		Screen,
		Up,
		Xsd,
		Xml,
		Other
	}

	public enum BelritecPackage {
		None,
		Individual,
		Fiduciary,
		Corporation,
		SCorporation,
		Partnership,
		TaxExempt,
		Estate,
		Gift,
		All
	}
}
