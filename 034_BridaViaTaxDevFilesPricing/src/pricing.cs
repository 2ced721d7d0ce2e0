using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using System.Xml.Serialization;

namespace BridaVia.TaxDev.Files.Pricing
{
    /// <summary>
    /// One pricing list as stored in the pricing XML: the forms in grid order and the optional
    /// groups. PricingTools reads and writes it with XmlSerializer, and the UDT loader fills only
    /// form.
    /// </summary>
    [XmlRoot("pricing")]
    public class pricing
    {
        [XmlElement("form")]
        public List<pricingForm> form { get; set; } = new List<pricingForm>();

        [XmlElement("group")]
        public List<pricingGroup> groups { get; set; } = new List<pricingGroup>();
    }

    /// <summary>
    /// One form row of a pricing list. Every stored member raises PropertyChanged when its value
    /// changes, so the editor's rows and the comparer follow edits made anywhere.
    /// </summary>
    public class pricingForm : INotifyPropertyChanged
    {
        public event PropertyChangedEventHandler PropertyChanged;

        int _num;
        string _name, _description, _pgName, _ldName, _pages, _signcopy, _estcopy, _clientcopy, _prepcopy, _fedcopy,
            _statecopy, _fastcopy, _k1copy, _notes, _tagColor, _returnid, _irsformorder, _uid;
        double _formPrice, _itemPrice;
        int _ordermain, _ordersetef, _ordersetest, _orderclient, _orderprep, _orderfedst, _orderk1, _orderbill,
            _allowperitem, _category, _lastyear;
        bool _duplex, _stmainform, _billinclude, _notBillable, _hasHardCoding;
        byte[] _unusedbytes;

        /// <summary>
        /// The grid line number, given by PricingTools on every load, so it is not stored.
        /// </summary>
        [XmlIgnore]
        public int num { get => _num; set => set(ref _num, value); }

        public string name { get => _name; set => set(ref _name, value); }
        public string description { get => _description; set => set(ref _description, value); }
        public string pgName { get => _pgName; set => set(ref _pgName, value); }
        public string ldName { get => _ldName; set => set(ref _ldName, value); }
        public double formPrice { get => _formPrice; set => set(ref _formPrice, value); }
        public double itemPrice { get => _itemPrice; set => set(ref _itemPrice, value); }
        public string pages { get => _pages; set => set(ref _pages, value); }
        public bool duplex { get => _duplex; set => set(ref _duplex, value); }
        public string signcopy { get => _signcopy; set => set(ref _signcopy, value); }
        public string estcopy { get => _estcopy; set => set(ref _estcopy, value); }
        public string clientcopy { get => _clientcopy; set => set(ref _clientcopy, value); }
        public string prepcopy { get => _prepcopy; set => set(ref _prepcopy, value); }
        public string fedcopy { get => _fedcopy; set => set(ref _fedcopy, value); }
        public string statecopy { get => _statecopy; set => set(ref _statecopy, value); }
        public string fastcopy { get => _fastcopy; set => set(ref _fastcopy, value); }
        public string k1copy { get => _k1copy; set => set(ref _k1copy, value); }
        public bool stmainform { get => _stmainform; set => set(ref _stmainform, value); }
        public int ordermain { get => _ordermain; set => set(ref _ordermain, value); }
        public int ordersetef { get => _ordersetef; set => set(ref _ordersetef, value); }
        public int ordersetest { get => _ordersetest; set => set(ref _ordersetest, value); }
        public int orderclient { get => _orderclient; set => set(ref _orderclient, value); }
        public int orderprep { get => _orderprep; set => set(ref _orderprep, value); }
        public int orderfedst { get => _orderfedst; set => set(ref _orderfedst, value); }
        public int orderk1 { get => _orderk1; set => set(ref _orderk1, value); }
        public int orderbill { get => _orderbill; set => set(ref _orderbill, value); }
        public bool billinclude { get => _billinclude; set => set(ref _billinclude, value, nameof(enableBill)); }

        /// <summary>
        /// An index into AllowPerItemConverterBase.allowPerItems; it decides which prices apply.
        /// </summary>
        public int allowperitem { get => _allowperitem; set => set(ref _allowperitem, value, nameof(enableItemPrice), nameof(enableFormPrice)); }

        /// <summary>
        /// An index into CategoryConverterBase.categories.
        /// </summary>
        public int category { get => _category; set => set(ref _category, value); }
        public int lastyear { get => _lastyear; set => set(ref _lastyear, value); }
        public bool notBillable { get => _notBillable; set => set(ref _notBillable, value, nameof(enableBill)); }
        public string notes { get => _notes; set => set(ref _notes, value); }
        public bool hasHardCoding { get => _hasHardCoding; set => set(ref _hasHardCoding, value); }
        public string tagColor { get => _tagColor; set => set(ref _tagColor, value, nameof(tagColorPresent)); }
        public string returnid { get => _returnid; set => set(ref _returnid, value); }
        public string irsformorder { get => _irsformorder; set => set(ref _irsformorder, value); }
        public string uid { get => _uid; set => set(ref _uid, value); }

        /// <summary>
        /// The four spare bytes of a UDT record, kept so a save writes them back unchanged.
        /// </summary>
        public byte[] unusedbytes { get => _unusedbytes; set => set(ref _unusedbytes, value); }

        /// <summary>
        /// An item price applies for "Per Item" and "Both".
        /// </summary>
        [XmlIgnore]
        public bool enableItemPrice => allowperitem == 0 || allowperitem == 3;

        /// <summary>
        /// A form price applies for "Per Form" and "Both".
        /// </summary>
        [XmlIgnore]
        public bool enableFormPrice => allowperitem == 2 || allowperitem == 3;

        /// <summary>
        /// Only billable forms take part in the bill.
        /// </summary>
        [XmlIgnore]
        public bool enableBill => !notBillable;

        [XmlIgnore]
        public bool tagColorPresent => !String.IsNullOrEmpty(tagColor);

        /// <summary>
        /// Stores the value and, when it changed, raises PropertyChanged for the member and for
        /// the derived members that read it.
        /// </summary>
        void set<T>(ref T field, T value, string derived = null, string derived2 = null, [CallerMemberName] string propertyName = null)
        {
            if (EqualityComparer<T>.Default.Equals(field, value))
                return;

            field = value;
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
            if (derived != null)
                PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(derived));
            if (derived2 != null)
                PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(derived2));
        }
    }

    /// <summary>
    /// A named group of forms, shown as one tab of the grouper.
    /// </summary>
    public class pricingGroup
    {
        public string title { get; set; }

        [XmlElement("column")]
        public List<pricingGroupColumnProperties> columns { get; set; } = new List<pricingGroupColumnProperties>();

        [XmlElement("record")]
        public List<pricingGroupRecord> records { get; set; } = new List<pricingGroupRecord>();
    }

    /// <summary>
    /// One form placed in a group: uid names the pricingForm, notes and order belong to this
    /// group entry only.
    /// </summary>
    public class pricingGroupRecord
    {
        public string uid { get; set; }
        public string notes { get; set; }
        public int order { get; set; }
    }

    /// <summary>
    /// The column settings kept with a group; callers create the list and hold no values in it
    /// yet.
    /// </summary>
    public class pricingGroupColumnProperties
    {
    }
}
