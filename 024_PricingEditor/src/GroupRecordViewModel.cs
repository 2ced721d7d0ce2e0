/*
 * Presents one pricing form inside one pricing group as a single editable record for the editor.
 * The form is handed to the base class, and almost every property reads or writes the same-named
 * member on it. Only groupNotes and order go to the group record instead. Properties with no
 * setter (the enable flags, num, tagColorPresent and uid) can only be shown here, not changed.
 */
using BridaVia.TaxDev.Files.Pricing;

namespace PricingEditor
{
    public class GroupRecordViewModel : RecordViewModelBase
    {
        /// <summary>
        /// The group-side half of the record. It is set only by the constructor, and only
        /// groupNotes and order read or write it.
        /// </summary>
        public pricingGroupRecord groupRecord { get; private set; }

        /// <summary>
        /// The form goes to the base constructor, and every form-backed property below reads it
        /// through the base's form member. The group record is stored unchecked, so a null record
        /// only fails when groupNotes or order is first used.
        /// </summary>
        public GroupRecordViewModel(pricingForm form, pricingGroupRecord groupRecord) : base(form)
        {
            this.groupRecord = groupRecord;
        }

        /// <summary>
        /// The three enable flags and num have getters only, so changing them has to happen on the
        /// form outside this class.
        /// </summary>
        public bool enableItemPrice
        {
            get { return form.enableItemPrice; }
        }

        public bool enableFormPrice
        {
            get { return form.enableFormPrice; }
        }

        public bool enableBill
        {
            get { return form.enableBill; }
        }

        public int num
        {
            get { return form.num; }
        }

        public string name
        {
            // Like every setter here, this writes the value straight into the form member of the
            // same name, with no check or conversion in between.
            get { return form.name; }
            set { form.name = value; }
        }

        public string description
        {
            get { return form.description; }
            set { form.description = value; }
        }

        public string pages
        {
            get { return form.pages; }
            set { form.pages = value; }
        }

        public bool duplex
        {
            get { return form.duplex; }
            set { form.duplex = value; }
        }

        public string signcopy
        {
            get { return form.signcopy; }
            set { form.signcopy = value; }
        }

        public string estcopy
        {
            get { return form.estcopy; }
            set { form.estcopy = value; }
        }

        public string clientcopy
        {
            get { return form.clientcopy; }
            set { form.clientcopy = value; }
        }

        public string prepcopy
        {
            get { return form.prepcopy; }
            set { form.prepcopy = value; }
        }

        public string fedcopy
        {
            get { return form.fedcopy; }
            set { form.fedcopy = value; }
        }

        public string statecopy
        {
            get { return form.statecopy; }
            set { form.statecopy = value; }
        }

        public string fastcopy
        {
            get { return form.fastcopy; }
            set { form.fastcopy = value; }
        }

        public bool stmainform
        {
            get { return form.stmainform; }
            set { form.stmainform = value; }
        }

        public bool billinclude
        {
            get { return form.billinclude; }
            set { form.billinclude = value; }
        }

        public int allowperitem
        {
            get { return form.allowperitem; }
            set { form.allowperitem = value; }
        }

        public int category
        {
            get { return form.category; }
            set { form.category = value; }
        }

        public string k1copy
        {
            get { return form.k1copy; }
            set { form.k1copy = value; }
        }

        public int lastyear
        {
            get { return form.lastyear; }
            set { form.lastyear = value; }
        }

        public string ldName
        {
            get { return form.ldName; }
            set { form.ldName = value; }
        }

        public string pgName
        {
            get { return form.pgName; }
            set { form.pgName = value; }
        }

        public bool notBillable
        {
            get { return form.notBillable; }
            set { form.notBillable = value; }
        }

        /// <summary>
        /// These are the form's own notes. The group record's notes are exposed separately as
        /// groupNotes.
        /// </summary>
        public string notes
        {
            get { return form.notes; }
            set { form.notes = value; }
        }

        public bool hasHardCoding
        {
            get { return form.hasHardCoding; }
            set { form.hasHardCoding = value; }
        }

        public string tagColor
        {
            get { return form.tagColor; }
            set { form.tagColor = value; }
        }

        /// <summary>
        /// Read-only. It is taken from the form as is, and nothing here ties it to the tagColor
        /// setter above.
        /// </summary>
        public bool tagColorPresent
        {
            get { return form.tagColorPresent; }
        }

        public string irsformorder
        {
            get { return form.irsformorder; }
            set { form.irsformorder = value; }
        }

        public string returnid
        {
            get { return form.returnid; }
            set { form.returnid = value; }
        }

        /// <summary>
        /// Read-only identifier from the form.
        /// </summary>
        public string uid
        {
            get { return form.uid; }
        }

        /// <summary>
        /// Uses the group record's notes, not the form's notes exposed by the notes property.
        /// </summary>
        public string groupNotes
        {
            get { return groupRecord.notes; }
            set { groupRecord.notes = value; }
        }

        /// <summary>
        /// The order value is stored on the group record, not on the form.
        /// </summary>
        public int order
        {
            get { return groupRecord.order; }
            set { groupRecord.order = value; }
        }
    }
}
