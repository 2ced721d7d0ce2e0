/*
 * Describes one signature field: its page, the position and size of its box, the signature image
 * as Base64 PNG data, and whether the signature has been committed.
 */
#region

using System.ComponentModel.DataAnnotations;

#endregion

namespace SignableFormsCommon.Models
{
    public class SignatureInfo
    {
        [Required]
        public string Title { get; set; }

        [Required]
        public bool IsPreparerSignature { get; set; }

        [Required]
        public int Page { get; set; }

        [Required]
        public double X { get; set; }

        [Required]
        public double Y { get; set; }

        [Required]
        public double Width { get; set; }

        [Required]
        public double Height { get; set; }

        [Required]
        public string Base64PNGData { get; set; }

        /// <summary>
        /// This is the only property without [Required]. GetSignatureFieldsSigned counts the fields
        /// where it is true.
        /// </summary>
        public bool SignatureCommitted { get; set; }
    }
}
