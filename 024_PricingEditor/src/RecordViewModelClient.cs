/*
 * Adapts one pricingForm record for display and editing by exposing a chosen subset of its fields
 * as public properties. Each property reads the form object handed to the base class, and writes
 * to it where a setter exists. The view model holds no values of its own, so edits land on that
 * form at once.
 */
using BridaVia.TaxDev.Files.Pricing;

namespace PricingEditor {
	public class RecordViewModelClient : RecordViewModelBase {
		/// <summary>
		/// The given form goes to RecordViewModelBase, and every property below reaches it through
		/// the inherited form member.
		/// </summary>
		public RecordViewModelClient(pricingForm form) : base(form) {}
		/// <summary>
		/// Read-only here, unlike the developer view, so this view cannot renumber a record.
		/// Tools.selectNext and selectPrevious still read num by name, cast it to int and turn it
		/// into text before matching.
		/// </summary>
		public int num { get { return form.num; } }
		public string name { get { return form.name; } set { form.name = value; } }
		public string description { get { return form.description; } set { form.description = value; } }
		public string pgName { get { return form.pgName; } set { form.pgName = value; } }
		public double formPrice { get { return form.formPrice; } set { form.formPrice = value; } }
		/// <summary>
		/// The enable flags and category have only getters, so bound controls can read them but
		/// cannot change them through this view.
		/// </summary>
		public bool enableFormPrice { get { return form.enableFormPrice; } }
		public double itemPrice { get { return form.itemPrice; } set { form.itemPrice = value; } }
		public bool enableItemPrice { get { return form.enableItemPrice; } }
		public bool billinclude { get { return form.billinclude;  } set { form.billinclude = value; } }
		public bool enableBill { get { return form.enableBill; } }
		public string pages { get { return form.pages; } set { form.pages = value; } }
		public string signcopy { get { return form.signcopy; } set { form.signcopy = value; } }
		public string estcopy { get { return form.estcopy; } set { form.estcopy = value; } }
		public string clientcopy { get { return form.clientcopy; } set { form.clientcopy = value; } }
		public string prepcopy { get { return form.prepcopy; } set { form.prepcopy = value; } }
		public string fedcopy { get { return form.fedcopy; } set { form.fedcopy = value; } }
		public string statecopy { get { return form.statecopy; } set { form.statecopy = value; } }
		public string k1copy { get { return form.k1copy; } set { form.k1copy = value; } }
		public int ordermain { get { return form.ordermain; } set { form.ordermain = value; } }
		public int ordersetef { get { return form.ordersetef; } set { form.ordersetef = value; } }
		public int ordersetest { get { return form.ordersetest; } set { form.ordersetest = value; } }
		public int orderclient { get { return form.orderclient; } set { form.orderclient = value; } }
		public int orderprep { get { return form.orderprep; } set { form.orderprep = value; } }
		public int orderfedst { get { return form.orderfedst; } set { form.orderfedst = value; } }
		public int orderk1 { get { return form.orderk1; } set { form.orderk1 = value; } }
		public int orderbill { get { return form.orderbill; } set { form.orderbill = value; } }
		public int category { get { return form.category; } }
	}
}
