/*
 * Reads the top-level outline items of a PDF, in outline order, taking each item's custom
 * "DataTitle" string and its destination page. Child items are not visited. Returns null when the
 * document has no outline.
 */
using iTextSharp.text.pdf;
using System.Collections.Generic;
namespace DownToPDF {
	/// <summary>
	/// Reads the top-level outline entries of a PDF with their data titles and pages.
	/// </summary>
	public class BelritecMarkParser {
		static PdfName DT = new PdfName("DataTitle");

		public static List<BelritecMark> GetMarks(PdfReader reader) {
			List<BelritecMark> market = new List<BelritecMark>();
			PdfDictionary catalog = reader.Catalog;
			PdfDictionary outlines = catalog.GetAsDict(PdfName.Outlines);
			if (outlines == null)
				return null;
			// Maps each page's indirect object number to its 1-based page index, so outline
			// destinations can be turned into page numbers.
			Dictionary<int, int> pageNumbers = new Dictionary<int, int>();
			for (int pageIndex = 1; pageIndex <= reader.NumberOfPages; ++pageIndex)
				pageNumbers.Add(((PdfIndirectReference)reader.GetPageOrigRef(pageIndex)).Number, pageIndex);
			for (PdfDictionary item = outlines.GetAsDict(PdfName.First); item != null; item = item.GetAsDict(PdfName.Next)) {
				BelritecMark mark = new BelritecMark();
				PdfString title = item.GetAsString(DT);
				if (title != null)
					mark.DataTitle = title.ToUnicodeString();

				PdfArray pg1 = item.GetAsArray(PdfName.Dest);
				// Items whose Dest is not an array starting with an indirect reference keep Page
				// 0.
				if (pg1 != null && pg1.Length > 0 && pg1[0].IsIndirect()) {
					PdfIndirectReference reference1 = (PdfIndirectReference)pg1[0];
					mark.Page = pageNumbers[reference1.Number];
				}
				market.Add(mark);
			}
			return market;
		}

	}
}
