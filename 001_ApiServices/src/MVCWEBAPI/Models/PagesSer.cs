/*
 * Serializable page: a page number and a pageInput list of GenericInputPagesSer that the
 * constructor starts empty.
 */
using System.Collections.Generic;

namespace MVCWEBAPI.Models
{
    [System.Serializable]
    public class PagesSer
    {
        public List<GenericInputPagesSer> pageInput;
        public int PageNumber { get; set; }

        public PagesSer()
        {
            pageInput = new List<GenericInputPagesSer>();
        }
    }
}
