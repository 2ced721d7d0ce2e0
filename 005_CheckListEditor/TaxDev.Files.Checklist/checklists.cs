using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using System.Xml.Serialization;

namespace TaxDev.Files.Checklist
{
    /// <summary>
    /// Anything that can stand in a checklist. Every item raises PropertyChanged when a value
    /// changes, so a preview can be drawn again after each edit.
    /// </summary>
    public interface ChecklistItem : INotifyPropertyChanged
    {
    }

    /// <summary>
    /// An item that holds further items, drawn one level deeper below it.
    /// </summary>
    public interface ChecklistItemList : ChecklistItem
    {
        ObservableCollection<object> items { get; }
    }

    /// <summary>
    /// A checklist file: one or more checklists, read and written with XmlSerializer.
    /// </summary>
    [XmlRoot("checklists")]
    public class checklists
    {
        [XmlElement("checklist")]
        public checklistsChecklist[] checklistList { get; set; } = new checklistsChecklist[0];
    }

    /// <summary>
    /// Raises PropertyChanged for the members of the checklist classes.
    /// </summary>
    public abstract class checklistsItemBase : ChecklistItem
    {
        public event PropertyChangedEventHandler PropertyChanged;

        protected void set<T>(ref T field, T value, [CallerMemberName] string propertyName = null)
        {
            if (EqualityComparer<T>.Default.Equals(field, value))
                return;
            field = value;
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }
    }

    /// <summary>
    /// An item with child items; the children may be any of the item kinds, in file order.
    /// </summary>
    public abstract class checklistsListBase : checklistsItemBase, ChecklistItemList
    {
        ObservableCollection<object> _items = new ObservableCollection<object>();

        [XmlElement("text", typeof(checklistsText))]
        [XmlElement("group", typeof(checklistsGroup))]
        [XmlElement("checkbox", typeof(checklistsCheckbox))]
        [XmlElement("doubleCheckbox", typeof(checklistsDoubleCheckbox))]
        [XmlElement("custom", typeof(checklistsCustom))]
        public ObservableCollection<object> items { get => _items; set => set(ref _items, value); }
    }

    /// <summary>
    /// One checklist; pgname names the page background (an .ld layout) it is printed on.
    /// </summary>
    public class checklistsChecklist : checklistsListBase
    {
        string _name, _pgname;

        [XmlAttribute]
        public string name { get => _name; set => set(ref _name, value); }

        [XmlAttribute]
        public string pgname { get => _pgname; set => set(ref _pgname, value); }
    }

    /// <summary>
    /// A line of text. Parts written as &lt;b&gt;...&lt;/b&gt; or &lt;i&gt;...&lt;/i&gt; print bold or plain.
    /// </summary>
    public class checklistsText : checklistsItemBase
    {
        string _title;
        bool _isBold, _addNewLine;

        [XmlAttribute]
        public string title { get => _title; set => set(ref _title, value); }

        [XmlAttribute]
        public bool isBold { get => _isBold; set => set(ref _isBold, value); }

        /// <summary>
        /// Leaves an empty line above the item.
        /// </summary>
        [XmlAttribute]
        public bool addNewLine { get => _addNewLine; set => set(ref _addNewLine, value); }
    }

    /// <summary>
    /// An item with a title line and child items.
    /// </summary>
    public abstract class checklistsTitledList : checklistsListBase
    {
        string _title;

        [XmlAttribute]
        public string title { get => _title; set => set(ref _title, value); }
    }

    /// <summary>
    /// A heading over its items; a heading whose items print nothing is left out.
    /// </summary>
    public class checklistsGroup : checklistsTitledList
    {
        bool _isBold, _addNewLine;

        [XmlAttribute]
        public bool isBold { get => _isBold; set => set(ref _isBold, value); }

        [XmlAttribute]
        public bool addNewLine { get => _addNewLine; set => set(ref _addNewLine, value); }
    }

    /// <summary>
    /// A line with one box to tick, and its sub-items below.
    /// </summary>
    public class checklistsCheckbox : checklistsTitledList
    {
    }

    /// <summary>
    /// A line with two boxes to tick, and its sub-items below.
    /// </summary>
    public class checklistsDoubleCheckbox : checklistsTitledList
    {
    }

    /// <summary>
    /// Checkboxes made from the client's data: for each record of the screen and each item, one
    /// line. tsj is the record position of the taxpayer/spouse/joint letter (0: none).
    /// </summary>
    public class checklistsCustom : checklistsItemBase
    {
        int _screen;
        short _tsj;
        List<checklistsCustomItem> _items = new List<checklistsCustomItem>();

        [XmlAttribute]
        public int screen { get => _screen; set => set(ref _screen, value); }

        [XmlAttribute]
        public short tsj { get => _tsj; set => set(ref _tsj, value); }

        [XmlElement("item")]
        public List<checklistsCustomItem> items { get => _items; set => set(ref _items, value); }
    }

    /// <summary>
    /// One line of a custom item: the record field at index/length, else text, else the person's
    /// name. A pindex field must be filled and an mindex field must be blank for the line to print.
    /// </summary>
    public class checklistsCustomItem
    {
        [XmlAttribute] public int index { get; set; }
        [XmlAttribute] public int length { get; set; }
        [XmlAttribute] public string text { get; set; }
        [XmlAttribute] public int pindex { get; set; }
        [XmlAttribute] public int plength { get; set; }
        [XmlAttribute] public int mindex { get; set; }
        [XmlAttribute] public int mlength { get; set; }
    }
}
