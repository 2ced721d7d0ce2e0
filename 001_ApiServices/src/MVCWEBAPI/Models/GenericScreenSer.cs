/*
 * Serializable screen of GenericInputSer fields with title, storage key, verification flag, button
 * settings and page position. Both constructors create the inputs and RightButton lists non-null;
 * the second also sets the title and adds one input.
 */
using System.Collections.Generic;

namespace MVCWEBAPI.Models
{
    [System.Serializable]
    public class GenericScreenSer
    {
        public List<GenericInputSer> inputs;
        public string Title { get; set; }
        public string S3StorageKey { get; set; }
        public bool IsDataVerified { get; set; }
        public List<string> RightButton { get; set; }
        public string LeftButton { get; set; }
        public bool RightButtonVisible { get; set; }
        public bool LeftButtonVisible { get; set; }
        public int PageNumber { get; set; }
        public int TotalPages { get; set; }

        public GenericScreenSer()
        {
            inputs = new List<GenericInputSer>();
            RightButton = new List<string>();
        }

        public GenericScreenSer(string title, GenericInputSer ogi) : this()
        {
            Title = title;
            inputs.Add(ogi);
        }

        /// <summary>
        /// Navigation requests with explicit values: first 0, next 1, prev 2. Stored numbers keep
        /// their meaning even if the names are reordered.
        /// </summary>
        public enum ButtonDirective
        {
            first = 0,
            next = 1,
            prev = 2
        }
    }
}
