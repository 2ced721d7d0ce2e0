/*
 * Holds two storage key strings for a fillable PDF, nothing else.
 */
using System.Web;

namespace ApiServices.Models
{
    public class FillablePDF
    {
        public string S3KeyFillable { get; set; }
        public string S3KeyFillableClient { get; set; }
        public FillablePDF() { }
    }
}
