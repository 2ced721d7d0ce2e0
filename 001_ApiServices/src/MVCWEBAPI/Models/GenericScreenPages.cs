/*
 * Groups Pages under a title, file name and storage key. The constructors create the pages list
 * empty; the second also sets the title and adds one page.
 */
using System.Collections.Generic;

namespace MVCWEBAPI.Models
{
    public class GenericScreenPages
    {
        public List<Pages> pages;
        public string Title { get; set; }
        public string FileName { get; set; }
        public string S3StorageKey { get; set; }
        public bool IsDataVerified { get; set; }

        public GenericScreenPages()
        {
            pages = new List<Pages>();
        }

        public GenericScreenPages(string title, Pages oPage) : this()
        {
            Title = title;
            pages.Add(oPage);
        }
    }
}
