/*
 * A screen of input fields: a title, a list of GenericInput items, button settings and a page
 * position. Both constructors create the inputs and RightButton lists so they start non-null; the
 * second also sets the title and adds one input.
 */
using System.Collections.Generic;

namespace MVCWEBAPI.Models
{
    public class GenericScreen
    {
        public List<GenericInput> inputs;
        public string Title { get; set; }
        public string S3StorageKey { get; set; }
        public bool IsDataVerified { get; set; }
        /// <summary>
        /// The right button is a list of strings, while the left button is a single string.
        /// </summary>
        public List<string> RightButton { get; set; }
        public string LeftButton { get; set; }
        public bool RightButtonVisible { get; set; }
        public bool LeftButtonVisible { get; set; }
        public int PageNumber { get; set; }
        public int TotalPages { get; set; }

        public GenericScreen()
        {
            inputs = new List<GenericInput>();
            RightButton = new List<string>();
        }

        public GenericScreen(string title, GenericInput ogi) : this()
        {
            Title = title;
            inputs.Add(ogi);
        }
    }
}
