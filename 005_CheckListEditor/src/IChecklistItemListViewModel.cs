/*
 * View-model contracts that wrap checklist items for binding, exposing the wrapped source, the
 * parent list and a handler for source property changes; list view models add expansion state and
 * an observable item collection.
 */
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Windows;
using TaxDev.Files.Checklist;

namespace CheckListEditor {

	public interface ChecklistItemViewModel : ChecklistItem, INotifyPropertyChanged {

		ChecklistItem source { get; }

		ChecklistItemListViewModel parent { get; set; }

		Visibility showProperties { get; }

		void sourcePropertyChanged(object sender, PropertyChangedEventArgs e);
	}

	public interface ChecklistItemListViewModel : ChecklistItemViewModel, ChecklistItemList {

		bool isExpanded { get; set; }

		ObservableCollection<object> sourceItems { get; }
	}
}
