/*
 * A titled list of input items with an S3 storage key. The constructor starts with an empty list
 * and an empty key, so neither is null.
 */
using System;
using System.Collections.Generic;
using System.Web;

namespace MVCWEBAPI.Models
{
    public class CheckList
    {
        public List<CheckListItem> inputs;
        public string Title { get; set; }
        public string S3StorageKey { get; set; }
        

        public CheckList()
        {
            inputs = new List<CheckListItem>();
            S3StorageKey = "";
        }
    }

    public class CheckListItem
    {
        public string DisplayName { get; set; }
        public int Type { get; set; }
        public object Value { get; set; }
        public string UniqueIdentifier { get; set; }
        public double InputNumber { get; set; }
        public double ParentID { get; set; }
    }

    /// <summary>
    /// Has the same members as CheckListItem but is marked Serializable, so BinaryFormatter accepts
    /// it. Whatever Value holds must be serializable too.
    /// </summary>
    [Serializable]
    public class CheckListItemSer
    {
        public string DisplayName { get; set; }
        public int Type { get; set; }
        public object Value { get; set; }
        public string UniqueIdentifier { get; set; }
        public double InputNumber { get; set; }
        public double ParentID { get; set; }
    }
}
