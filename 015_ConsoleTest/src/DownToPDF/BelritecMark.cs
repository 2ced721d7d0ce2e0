using iTextSharp.text.pdf;

namespace DownToPDF
{
	/// <summary>
	/// Represents a BookMark in the PDF.
	/// </summary>
	public class BelritecMark
	{
		/// <summary>
		/// Gets or sets the data title of this BookMark, or <c>null</c> if it has none.
		/// </summary>
		/// <value>
		/// The data title text of the BookMark.
		/// </value>
		public string DataTitle { get; set; }


		/// <summary>
		/// Gets or sets the <see cref="Page"/> associated with this BookMark, if applicable.
		/// </summary>
		/// <value>
		/// The page number of the associated page -- <c>1</c> for the first page, <c>2</c> for the second, etc.
		/// </value>
		public int Page { get; set; }
	}
}
