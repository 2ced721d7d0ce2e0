using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using BridaVia.TaxDev.Files.Pricing;

namespace PricingEditor {
	/// <summary>
	/// One tab of the grouper: the forms of a pricingGroup in their order. Rows are reordered by
	/// dragging, and rows dragged from another tab onto this tab's header are added.
	/// </summary>
	public partial class Group : UserControl, INotifyPropertyChanged {
		public event PropertyChangedEventHandler PropertyChanged;

		private readonly pricingGroup pricingGroup;

		public DragDropHandler dragDropHandler { get; }

		public ObservableCollection<GroupRecordViewModel> records { get; } = new ObservableCollection<GroupRecordViewModel>();

		public Group(pricingGroup pricingGroup, PricingData pricingData) {
			this.pricingGroup = pricingGroup;
			DataContext = this;
			InitializeComponent();

			// Group entries name their form by uid; entries whose form is gone are not shown.
			foreach (pricingGroupRecord record in pricingGroup.records.OrderBy(x => x.order)) {
				pricingForm form = pricingData.data.form.FirstOrDefault(x => x.uid == record.uid);
				if (form != null) records.Add(new GroupRecordViewModel(form, record));
			}

			dragDropHandler = new DragDropHandler(recordGrid, this);
			dragDropHandler.itemsReordered += itemsReordered;
		}

		public string title {
			get { return pricingGroup.title; }
			set {
				if (pricingGroup.title == value) return;
				pricingGroup.title = value;
				OnPropertyChanged("title");
			}
		}

		private bool _canDragHere;
		public bool canDragHere {
			get { return _canDragHere; }
			set {
				if (_canDragHere == value) return;
				_canDragHere = value;
				OnPropertyChanged("canDragHere");
			}
		}

		/// <summary>
		/// Adds the dragged forms that this group does not hold yet at its end.
		/// </summary>
		public void record_Drop(object sender, DragEventArgs e) {
			var dropped = e.Data.GetData(typeof(List<object>)) as List<object>;
			if (dropped == null) return;
			foreach (RecordViewModelBase item in dropped.OfType<RecordViewModelBase>()) {
				if (records.Any(x => x.form == item.form)) continue;
				var record = new pricingGroupRecord { uid = item.form.uid, notes = "", order = records.Count + 1 };
				pricingGroup.records.Add(record);
				records.Add(new GroupRecordViewModel(item.form, record));
			}
			e.Handled = true;
		}

		/// <summary>
		/// Moves the dragged rows to the drop row, then numbers every entry 1..n in the new order.
		/// </summary>
		private void itemsReordered(object source, List<object> selectedItems, int dropIndex) {
			foreach (GroupRecordViewModel x in selectedItems.OrderBy(x => records.IndexOf((GroupRecordViewModel)x))) {
				int index = records.IndexOf(x);
				if (index != dropIndex) records.Move(index, dropIndex - (dropIndex > index ? 1 : 0));
				if (dropIndex <= index) dropIndex++;
			}
			int order = 1;
			foreach (GroupRecordViewModel x in records) x.order = order++;
		}

		protected void OnPropertyChanged(string propertyName) {
			PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
		}
	}
}
