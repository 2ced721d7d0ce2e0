/*
 * Adapts one pricingForm record for the fuller editing view, exposing many more of its fields than
 * the client view and letting nearly all of them be written. Every property passes straight
 * through to the form held by RecordViewModelBase, so the view model keeps no copy of any value.
 * Tools finds properties on grid rows by name through reflection (num, tagColor and any search
 * fields), so renaming one of those properties breaks the searches or tag colouring that refer to
 * it.
 */
using BridaVia.TaxDev.Files.Pricing;

namespace PricingEditor {
	public class RecordViewModelDeveloper : RecordViewModelBase {
		public RecordViewModelDeveloper(pricingForm form) : base(form) {}
		/// <summary>
		/// Writable here, so the record number can be changed from the grid. Tools.selectNext and
		/// selectPrevious cast this property to int before matching, so it has to stay an int.
		/// </summary>
		public int num { get { return form.num; } set { form.num = value; } }
		public string name { get { return form.name; } set { form.name = value; } }
		public string description { get { return form.description; } set { form.description = value; } }
		public int ordermain { get { return form.ordermain; } set { form.ordermain = value; } }
		public int ordersetef { get { return form.ordersetef; } set { form.ordersetef = value; } }
		public int ordersetest { get { return form.ordersetest; } set { form.ordersetest = value; } }
		public string pages { get { return form.pages; } set { form.pages = value; } }
		public bool duplex { get { return form.duplex; } set { form.duplex = value; } }
		public string signcopy { get { return form.signcopy; } set { form.signcopy = value; } }
		public string estcopy { get { return form.estcopy; } set { form.estcopy = value; } }
		public string clientcopy { get { return form.clientcopy; } set { form.clientcopy = value; } }
		public string prepcopy { get { return form.prepcopy; } set { form.prepcopy = value; } }
		public string fedcopy { get { return form.fedcopy; } set { form.fedcopy = value; } }
		public string statecopy { get { return form.statecopy; } set { form.statecopy = value; } }
		public bool stmainform { get { return form.stmainform; } set { form.stmainform = value; } }
		public int orderclient { get { return form.orderclient; } set { form.orderclient = value; } }
		public int orderprep { get { return form.orderprep; } set { form.orderprep = value; } }
		public int orderfedst { get { return form.orderfedst; } set { form.orderfedst = value; } }
		public bool billinclude { get { return form.billinclude; } set { form.billinclude = value; } }
		public int allowperitem { get { return form.allowperitem; } set { form.allowperitem = value; } }
		public int orderk1 { get { return form.orderk1; } set { form.orderk1 = value; } }
		public int orderbill { get { return form.orderbill; } set { form.orderbill = value; } }
		/// <summary>
		/// Unlike the client view, category can be set here.
		/// </summary>
		public int category { get { return form.category; } set { form.category = value; } }
		public string k1copy { get { return form.k1copy; } set { form.k1copy = value; } }
		public int lastyear { get { return form.lastyear; } set { form.lastyear = value; } }
		public string ldName { get { return form.ldName; } set { form.ldName = value; } }
		public string pgName { get { return form.pgName; } set { form.pgName = value; } }
		public bool notBillable { get { return form.notBillable; } set { form.notBillable = value; } }
		public string notes { get { return form.notes; } set { form.notes = value; } }
		public bool hasHardCoding { get { return form.hasHardCoding; } set { form.hasHardCoding = value; } }
		/// <summary>
		/// Tools.setRecordColor writes this by reflection with the lower-cased tag menu header, or
		/// an empty string for None.
		/// </summary>
		public string tagColor { get { return form.tagColor; } set { form.tagColor = value; } }
		/// <summary>
		/// Has only a getter, so the grid can show it but cannot set it.
		/// </summary>
		public bool tagColorPresent { get { return form.tagColorPresent; } }
		public string returnid { get { return form.returnid; } set { form.returnid = value; } }
	}
}
