/*
 * Serializable paged screen holding PagesSer items. Here pages is a settable property, and the
 * constructors start it empty or seeded with one page plus a title.
 */
using System.Collections.Generic;

namespace MVCWEBAPI.Models
{
    [System.Serializable]
    public class GenericScreenPagesSer
    {
        public string Title { get; set; }
        public string FileName { get; set; }
        public string S3StorageKey { get; set; }
        public bool IsDataVerified { get; set; }
        public List<PagesSer> pages { get; set; }

        public GenericScreenPagesSer()
        {
            pages = new List<PagesSer>();
        }

        public GenericScreenPagesSer(string title, PagesSer oPage) : this()
        {
            Title = title;
            pages.Add(oPage);
        }
    }
}
