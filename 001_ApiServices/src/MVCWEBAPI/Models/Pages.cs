/*
 * One numbered page holding its own list of GenericInputPages, which the constructor creates
 * empty.
 */
using System.Collections.Generic;

namespace MVCWEBAPI.Models
{
    public class Pages
    {
        public List<GenericInputPages> pageInput;
        public int PageNumber { get; set; }

        public Pages()
        {
            pageInput = new List<GenericInputPages>();
        }
    }
}
