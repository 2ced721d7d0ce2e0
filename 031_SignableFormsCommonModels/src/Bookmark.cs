/*
 * Names a page by its number; data-annotation validation treats both properties as required.
 */
#region

using System.ComponentModel.DataAnnotations;

#endregion

namespace SignableFormsCommon.Models
{
    public class Bookmark
    {
        [Required]
        public string Name { get; set; }
        [Required]
        public int Page { get; set; }
    }
}
