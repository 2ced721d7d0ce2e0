using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Text.RegularExpressions;
using System.Threading;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

using static BridaVia.TaxDev.Files.Pricing.PricingTools;
using static PricingEditor.Tools;
using BridaVia.TaxDev.Files.Pricing;
using System.Windows.Data;

namespace PricingEditor {
    public partial class MainWindowClient : Window, INotifyPropertyChanged {
        /// <summary>
        /// all the normal stuff to add a propertychanged
        /// </summary>
        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// stores the path to the pricing directory
        /// </summary>
        private string pricingPath;

        /// <summary>
        /// stores the loaded pricing data udt and filepath
        /// </summary>
        private PricingData pricingData { get; set; } = new PricingData();

        /// <summary>
        /// used to handle converting the int to the readable string
        /// </summary>
        private CategoryConverter categoryConverter = new CategoryConverter();

        /// <summary>
        /// stores all the forms in the specific pricing file
        /// Used to filter the forms based on a category or search filter, 
        ///   and then deleted only the necessary forms rom the forms collection instead of rebinding a new results list every time
        /// </summary>
        public List<RecordViewModelClient> allForms = new List<RecordViewModelClient>();

        /// <summary>
        /// display list for the users for all pricing forms
        /// </summary>
        private ObservableCollection<RecordViewModelClient> _forms = new ObservableCollection<RecordViewModelClient>();

        /// <summary>
        /// holds all pending info boxes to be displayed
        /// </summary>
        private LinkedList<BalloonPopout> balloonQueue = new LinkedList<BalloonPopout>();

        /// <summary>
        /// a public getter so that xaml can bind
        /// </summary>
        public ObservableCollection<RecordViewModelClient> forms {
            get => _forms;
            set {
                if (Equals(_forms, value)) return;
                _forms = value;
                OnPropertyChanged();
            }
        }

        /// <summary>
        /// handles clientside mainwindow rendering
        /// </summary>
        /// <param name="pricingPath">path to pricing data</param>
        /// <param name="startProduct">product to load initily</param>
        /// <param name="startPackage">package to load initially</param>
        /// <param name="recNum">record number to auto select</param>
        /// <param name="ddmode">dad mode to start in</param>
        public MainWindowClient(string pricingPath, string startProduct, string startPackage, int recNum, string ddmode) {
            // DataContext is set before the XAML loads so the fileLoaded, forms and dropAllowed
            // bindings resolve.
            DataContext = this;
            InitializeComponent();
            // File paths are built by plain concatenation, so the separator is added here.
            this.pricingPath = pricingPath + @"\";

            // Names are upper-cased. Files starting with ORG or PRF, and names containing .DAT,
            // are not offered as products.
            List<CustomDropDownItem> products = buildProductList(Directory.GetFiles(pricingPath).Select(f => Path.GetFileName(f).ToUpper()).Where(x => !x.StartsWith("ORG") && !x.StartsWith("PRF") && !x.Contains(".DAT")));
            product.ItemsSource = products;

            //load the federal fields
            foreach (CustomDropDownItem productDDItem in products) {
                // Selecting FED first fills the package list before the requested product is
                // applied.
                if (productDDItem.value.Equals("FED")) {
                    package.ItemsSource = productDDItem.packageList;
                    product.SelectedItem = productDDItem;
                }
            }

            //attempt to make sure the directory is valid
            try {
                // A watcher failure is only reported. The window still opens, without reloading on
                // change.
                newWatcher(pricingPath, fileChanged);
            } catch (Exception ex) {
                MessageBox.Show("File Watcher:" + ex.Message);
            }

            //load the viewing options
            viewFilter.ItemsSource = getViewFilterList();
            formOrder.ItemsSource = getFormOrderList();
            billCategorySelector.ItemsSource = CategoryConverter.categories.Where(x => !x.Equals("NOT USED")).Select(x => new CustomCheckboxDropDownItem() { display = x, value = x } );
            billCategorySelector.SelectedIndex = 0;

            //show the screen finally
            Show();

            //and select the original file and record that was sent in
            product.SelectedItem = products.Where(x => x.value.Equals(startProduct, StringComparison.CurrentCultureIgnoreCase)).First();
            package.SelectedItem = ((CustomDropDownItem)product.SelectedItem).packageList.Where(x => x.value.Equals(startPackage, StringComparison.CurrentCultureIgnoreCase)).First();

            try {
                // An empty ddmode keeps the default order. Any error here is ignored so startup
                // continues.
                if (!ddmode.Equals("")) formOrder.SelectedItem = formOrder.Items.Cast<CustomDropDownItem>().First(x => x.Equals(ddmode));
            } catch { }

            //after all that is done, let's attempt to do basic selection
            if (recNum > 0 && recNum <= allForms.Count) {
                recordGrid.SelectedItem = allForms[recNum - 1];
                if (recordGrid.SelectedItem != null) {
                    recordGrid.ScrollIntoView(recordGrid.SelectedItem);
                    recordGrid.Focus();
                }               
            }

            //attempt to build and attach the itemsreordered event
            DragDropHandler dd = new DragDropHandler(recordGrid, this);
            dd.itemsReordered += itemsReordered;
        }

        /// <summary>
        /// handles the logic behind rearranging the forms
        /// </summary>
        /// <param name="selectedItems">items the user selected to reorder</param>
        /// <param name="dropIndex">index where the items are dropped</param>
        private void itemsReordered(object source, List<object> selectedItems, int dropIndex) {
            // Selected items are moved in their allForms order, not the order the user picked them
            // in. An item not found in allForms gets index -1 and is moved first.
            foreach (RecordViewModelClient x in selectedItems.OrderBy(x => allForms.IndexOf((RecordViewModelClient)x))) {
                var index = forms.IndexOf(x);
                if (index != dropIndex) {
                    //because ObservableCollection doesn't have swap, let's play around with the insert/delete functions
                    //  initially grab the original and remove it from the collection
                    var originalItem = forms[index];
                    forms.Remove(originalItem);

                    //then attempt to insert it into the new position;
                    //  because remove automatically rearranges the list, we need to check if we need to include an offset
                    forms.Insert(dropIndex - (dropIndex > index ? 1 : 0), originalItem);
                }

                //ensures the next selected item is inserted after the prior one was dropped
                if (dropIndex <= index) {
                    dropIndex++;
                }
            }

            //then update the wahtever field we are using to sort by for the pricingForms
            int counter = 1;
            // value2 names the order property for the current form order. The shown rows are
            // renumbered 1..n in their new display order. With 10 shown rows the hidden ones get
            // 11, 12 and so on, so they sort after them.
            string property = ((CustomDropDownItem)formOrder.SelectedItem).value2;
            foreach (var r in forms) {
                r.GetType().GetProperty(property).SetValue(r, counter++);
            }

            //then everything they aren't seeing now we need to update too so they get moved to the bottom
            //  or even hidden if needed
            allForms.Where(x => !forms.Contains(x)).ToList().ForEach(x => {
                x.GetType().GetProperty(property).SetValue(x, counter++);
            });
        }

        /// <summary>
        /// event handler to actually display the info when a new item is selected
        /// </summary>
        private void selectProduct(object sender, SelectionChangedEventArgs e) {
            //let's update the package list to only show available packages for the product
            var packageList = ((CustomDropDownItem)product.SelectedItem).packageList;
            foreach (CustomDropDownItem item in package.Items) { item.isEnabled = false; }
            packageList.ForEach(x => x.isEnabled = true);

            //then if we had an item selected, we need the change the value to just reselect this
            if (package.SelectedItem != null) {
                // A package that is still enabled keeps its selection, so the file is reloaded
                // directly, since SelectionChanged will not fire.
                if (((CustomDropDownItem)package.SelectedItem).isEnabled) {
                    selectFile(sender, e);
                    return;
                } else {
                    package.SelectedItem = packageList.First();
                }
            } 
        }

        /// <summary>
        /// event handler to actually display the info when a new item is selected
        /// </summary>
        private void selectFile(object sender, SelectionChangedEventArgs e) {
            // During startup the product may be set before any package, and nothing loads until
            // both are chosen.
            if (product.SelectedItem != null && package.SelectedItem != null) {
                //First off, save the current one if we had one
                saveFile();

                //then attempt to build the new filename
                pricingData.filePath = pricingPath +
                    ((CustomDropDownItem)product.SelectedItem).value + "." +
                    ((CustomDropDownItem)package.SelectedItem).value;

                //load the filename
                loadFile(pricingData);
            }
        }

        private bool _fileLoaded = false;
        public bool fileLoaded {
            get => _fileLoaded;
            set {
                if (_fileLoaded == value) return;
                _fileLoaded = value;
                OnPropertyChanged();
            }
        }

        /// <summary>
        /// attempts to load the pricing file from disk
        /// </summary>
        /// <param name="pricingData">known pricing data with full file path</param>
        public void loadFile(PricingData pricingData) {
            //Reset the current filters
            formOrder.SelectedIndex = 0;
            viewFilter.SelectedIndex = 0;
            allForms.Clear();
            forms.Clear();

            //attempt to load the file
            try {
                // If the load throws, allForms and forms stay empty and fileLoaded goes false, so
                // saveFile will not write anything over the file.
                pricingData.data = loadPricingUDT(pricingData.filePath);
                //load all of the relevant set's info
                //and reset the dataGrid to be empty
                allForms.AddRange(pricingData.data.form.Select(x => new RecordViewModelClient(x)));
                fileLoaded = true;
                dropAllowed = false;

                //basic formatting
                viewFilter.SelectedIndex = 1;
            } catch (Exception ex) {
                MessageBox.Show(ex.Message);
                fileLoaded = false;
                dadMode.Content = "Not Available";
            }
        }

        /// <summary>
        /// harness that handles updated the checkboxes when changing a category
        /// </summary>
        private void billCategorySelector_DropDownOpened(object sender, EventArgs e) {
            //force the table to update values if the change at the last second wasn't reflected 
            recordGrid.CommitEdit();
            // The first CommitEdit commits the cell and the second commits the row. The pending
            // edit must reach the data before billing flags are read.
            recordGrid.CommitEdit();

            //then the general commit has already happened so now the categories are displayed relative to the number displayed
            foreach (CustomCheckboxDropDownItem item in billCategorySelector.Items) {
                //do the needed conversion
                int categoryConverted = (int)categoryConverter.ConvertBack(item.value, null, null, null);

                //check to ensure the settings currently show for a selected category
                List<pricingForm> existingItems = pricingData.data.form.Where(x => x.enableBill && x.category == categoryConverted).ToList();

                //update the check status
                if (existingItems.Count() > 0) {
                    // The box is checked or unchecked only when every bill-enabled form in the
                    // category agrees. Mixed values give null, which is the indeterminate state. A
                    // category with no bill-enabled forms keeps its previous state.
                    item.isChecked = existingItems.First().billinclude;
                    foreach (pricingForm x in existingItems) {
                        if (item.isChecked.Equals(x.billinclude)) { } else { item.isChecked = null; break; }
                    }
                }
            }

            //refresh the needed categories incase we came from a different selection
            billCategorySelector.Items.Refresh();
        }

        /// <summary>
        /// used to autoupdate if the pricing directory changes
        /// </summary>
        public void fileChanged(object source, FileSystemEventArgs e) {
            // Only changes to the open file reload it; other files in the directory are ignored.
            if (e.FullPath.Equals(pricingData.filePath, StringComparison.CurrentCultureIgnoreCase)) {
                //delay to ensure all other services are out
                Thread.Sleep(1000);
                //then use the dispatcher to invoke back to the original window thread
                this.Dispatcher.Invoke(() => {
                    // The reload drops any in-memory edits that have not yet been saved.
                    loadFile(pricingData);
                });
            }
        }

        /// <summary>
        /// saves the current selected file
        /// </summary>
        public void saveFile() {
            //check if we are able to save a file
            if (fileLoaded) {
                //force the table to update values if the change at the last second wasn't reflected 
                recordGrid.CommitEdit();
                // Two commits, cell then row, so a cell still being edited is included in the
                // save.
                recordGrid.CommitEdit();

                // Nothing is written unless a file loaded successfully.
                savePricingUDT(pricingData.filePath, pricingData.data);
            }
        }

        /// <summary>
        /// saves the file before closing in case the user wants to keep his changes
        /// </summary>
        private void Window_Closing(object sender, System.ComponentModel.CancelEventArgs e) {
            //save the file
            saveFile();
            // The save happens before shutdown, so closing the window keeps the edits.
            Application.Current.Shutdown();
        }

        /// <summary>
        /// allows an info popup to display to the user when needed
        /// </summary>
        public void balloonDone(object sender, EventArgs e) {
            // Shows the next queued balloon, if any. An empty queue leaves nothing showing.
            if (balloonQueue.Count != 0) {
                activeBalloon = balloonQueue.First.Value;
                balloonQueue.RemoveFirst();
                activeBalloon.Show();
            }
        }

        private bool _dropAllowed = false;
        public bool dropAllowed {
            get => _dropAllowed;
            set {
                if (_dropAllowed == value) return;
                _dropAllowed = value;
                OnPropertyChanged();
            }
        }

        private BalloonPopout activeBalloon = null;

        /// <summary>
        /// handles filtering the result set to be displayed to the user
        /// filters are based off of the fact that at least one item is filled in, not whether all items are found
        /// </summary>
        private void viewFilter_SelectionChanged(object sender, SelectionChangedEventArgs e) {
            //as long as we actually loaded a file
            if (fileLoaded && viewFilter.SelectedIndex != 0) {
                //Do the needed conversion
                int categoryConverted = (int)categoryConverter.ConvertBack(((CustomDropDownItem)viewFilter.SelectedItem).value, null, null, null);
                formOrder.SelectedIndex = 0;
                dropAllowed = false;
                dadMode.Content = "Not Available";

                //then just do a query for the associated category number and update the forms
                forms.Clear();
                // An empty value means all categories.
                if (((CustomDropDownItem)viewFilter.SelectedItem).value.Equals("")) {
                    //handle filtering on all of the items that have at least one field filled
                    allForms.Where(x => !x.name.Trim().Equals("") || !x.description.Trim().Equals(""))
                        .OrderBy(x => x.name).ToList().ForEach(x => forms.Add(x));
                } else {
                    //handle fitlering on the category
                    allForms.Where(x => (!x.name.Trim().Equals("") || !x.description.Trim().Equals("")) && x.category == categoryConverted)
                        .OrderBy(x => x.name).ToList().ForEach(x => forms.Add(x));
                }
            }
        }

        /// <summary>
        /// handles the selected changed gui experience for formOrder
        /// </summary>
        private void formOrder_SelectionChanged(object sender, SelectionChangedEventArgs e) {
            //first off, let's make sure we are even valid
            if (formOrder.IsEnabled && formOrder.SelectedIndex != 0) {
                //the user was in the viewfilter, let's switch back to the default view
                viewFilter.SelectedIndex = 0;

                //show a hint box as well since we bascially need to work on the locations here
                //  reorder how the dataGrid items are displayed
                //  and switch the balloons so they get a new hint for the field on how to handle the form locations
                string text = "Change formorder by holding and dragging items around using the left click mouse button";
                new BalloonPopout(this, recordGrid, text, BalloonPopout.Position.Left).Show();

                // Clearing sorts makes the grid show the collection order, which is the order
                // numbers being edited.
                var dataGridView = CollectionViewSource.GetDefaultView(recordGrid.ItemsSource);
                dataGridView.SortDescriptions.Clear();

                //reset the headers to ensure order is based off or order by numbers
                foreach (DataGridColumn item in recordGrid.Columns) { item.SortDirection = null; }

                //reorder the items based off the formOrder selection
                dropAllowed = true;
                dadMode.Content = ((CustomDropDownItem)formOrder.SelectedItem).display + " Form Order";
                forms.Clear();
                CustomDropDownItem selectedItem = (CustomDropDownItem)formOrder.SelectedItem;
                if (selectedItem.value.Equals("bill")) {
                    allForms.Where(price => price.billinclude).OrderBy(price => price.orderbill).ToList().ForEach(x => forms.Add(x));
                } else if (selectedItem.value.Equals("all")) {
                    allForms.Where(price => !price.name.Trim().Equals("") || !price.description.Trim().Equals(""))
                        .OrderBy(price => price.ordermain).ToList().ForEach(x => forms.Add(x));
                } else {
                    string copy = selectedItem.value;

                    //load the actual copy
                    if (copy.Equals("fedstcopy")) {
                        if (((CustomDropDownItem)product.SelectedItem).value.Equals("FED", StringComparison.CurrentCultureIgnoreCase)) {
                            copy = "fedcopy";
                        } else {
                            copy = "statecopy";
                        }
                    }

                    // value names a copy-count property that holds a string. Only forms whose
                    // count parses above zero are shown. A value that does not parse is treated
                    // as zero.
                    allForms.Where(price => int.TryParse((string)price.GetType().GetProperty(copy).GetValue(price, null), out int count) && count > 0)
                        .OrderBy(price => price.GetType().GetProperty(selectedItem.value2).GetValue(price, null))
                        .ToList().ForEach(x => forms.Add(x));
                }
            } 
        }

        /// <summary>
        /// harness that will double check that a user simply pressed enter and if so select the next item
        /// </summary>
        private void findStr_KeyUp(object sender, System.Windows.Input.KeyEventArgs e) {
            if (e.Key == Key.Return) selectNext();
        }

        /// <summary>
        /// logic to handle selecting the next item in the search result list
        /// </summary>
        private void selectNext() {
            if (pricingData != null) {
                //nothing displayed means nothing to search
                if (recordGrid.Items.Count == 0) {
                    new BalloonPopout(this, findStr, "Search Query Not Found", BalloonPopout.Position.Left).Show();
                    return;
                }

                //if we don't have any selected, just select the last record and go from there
                if (recordGrid.SelectedIndex < 0) recordGrid.SelectedIndex = recordGrid.Items.Count - 1;

                //then attempt to search
                try {
                    Regex n = new Regex(findStr.Text, RegexOptions.IgnoreCase);
                    bool foundAll = false;

                    // The scan wraps round the displayed rows, starting after the selected one and
                    // stopping before it comes round again. With 5 rows and row 3 selected it
                    // checks rows 4, 0, 1, 2. With a single row the loop does not run, and the
                    // search reports not found.
                    for (int i = recordGrid.SelectedIndex + 1; i % recordGrid.Items.Count != recordGrid.SelectedIndex; i++) {
                        RecordViewModelClient item = (RecordViewModelClient)recordGrid.Items[i % recordGrid.Items.Count];
                        //onyl update on a null safe to reduce issues
                        if (item.name != null && n.IsMatch(item.name) ||
                                item.description != null && n.IsMatch(item.description) ||
                                item.pgName != null && n.IsMatch(item.pgName)) {
                            // The post-decrement is what ends the loop: the next i++ brings i back
                            // to the match, whose remainder now equals SelectedIndex, so only the
                            // first match after the current row is selected.
                            recordGrid.SelectedIndex = i-- % recordGrid.Items.Count;
                            recordGrid.ScrollIntoView(recordGrid.SelectedItem);
                            recordGrid.Focus();
                            foundAll = true;
                        }
                    }

                    //then check if found anything
                    if (!foundAll) {
                        new BalloonPopout(this, findStr, "Search Query Not Found", BalloonPopout.Position.Left).Show();
                    }
                } catch (ArgumentException) {
                    new BalloonPopout(this, findStr, "Invalid Search Query", BalloonPopout.Position.Left).Show();
                }
            } else {
                new BalloonPopout(this, findStr, "No Data Currently loaded to search", BalloonPopout.Position.Left).Show();
            }
        }

        /// <summary>
        /// harness event to handle the user using the search bar and ENTER
        /// </summary>
        private void findNext_Click(object sender, RoutedEventArgs e) {
            selectNext();
        }

        /// <summary>
        /// handles copying all the main copy counts to the other copy counts
        /// </summary>
        private void copyNormal_Click(object sender, RoutedEventArgs e) {
            //copy all of the orders to the fields
            foreach (pricingForm form in pricingData.data.form) {
                // Every order field except orderbill is overwritten with the main order.
                form.orderclient = form.ordermain;
                form.orderfedst = form.ordermain;
                form.orderk1 = form.ordermain;
                form.orderprep = form.ordermain;
                form.ordersetef = form.ordermain;
                form.ordersetest = form.ordermain;
            }

            //now simply do a call to update the display based off the dropdown
            formOrder_SelectionChanged(null, null);
        }

        private void quit_Click(object sender, RoutedEventArgs e) {
            Application.Current.Shutdown();
        }

        private void search_Click(object sender, RoutedEventArgs e) {
            if (searchPanel.Visibility == Visibility.Collapsed) {
                searchPanel.Visibility = Visibility.Visible;
            } else {
                searchPanel.Visibility = Visibility.Collapsed;
            }
        }

        /// <summary>
        /// handles properly marking the forms as active or not
        /// </summary>
        private void CheckBox_CheckedUnchecked(object sender, RoutedEventArgs e) {
            //convert the object to something we can use
            CheckBox o = (CheckBox)sender;
            CustomCheckboxDropDownItem d = (CustomCheckboxDropDownItem)o.DataContext;

            //do the needed conversion
            int categoryConverted = (int)categoryConverter.ConvertBack(d.value, null, null, null);

            //handle marking the forms
            foreach (pricingForm x in pricingData.data.form.Where(x => x.enableBill && x.category == categoryConverted)) {
                // An indeterminate box counts as unchecked. Forms without enableBill are never
                // changed.
                x.billinclude = o.IsChecked.GetValueOrDefault();
            }
        }

        private void recordGrid_Sorting(object sender, DataGridSortingEventArgs e)
        {

            ICollectionView dataView = CollectionViewSource.GetDefaultView(((DataGrid)sender).ItemsSource);
            ListSortDirection next = ListSortDirection.Ascending;

            // With no sort yet, this is a default SortDescription whose PropertyName is null, so
            // it never matches a column and the first sort is ascending.
            SortDescription? current = dataView.SortDescriptions.FirstOrDefault();

            //confirm that we are actually doing a new sort direction
            if (current.HasValue) {
                // Clicking the primary sort column again flips its direction.
                if (current.Value.PropertyName == e.Column.SortMemberPath) {
                    next = current.Value.Direction == ListSortDirection.Descending ?
                        ListSortDirection.Ascending : ListSortDirection.Descending;
                }
            }

            // Without left shift held, earlier sorts are dropped. Holding left shift adds the
            // column as a further key.
            if (Keyboard.IsKeyUp(Key.LeftShift)) {
                dataView.SortDescriptions.Clear();
            }

            addSortColumn((DataGrid)sender, e.Column.SortMemberPath, next);

            //Prevents the default sorting from being applied
            e.Handled = true;
        }

        /// <summary>
        /// Handlers dropping an extra header to be handled
        /// </summary>
        /// <param name="sender">grid being sorted</param>
        /// <param name="sortColumn">column to be sorted</param>
        /// <param name="direction">the direciton to sort the column</param>
        private void addSortColumn(DataGrid sender, string sortColumn, ListSortDirection direction) {
            //Update the direction
            CollectionViewSource.GetDefaultView(sender.ItemsSource).SortDescriptions.Add(new SortDescription(sortColumn, direction));

            foreach (var col in sender.Columns.Where(x => x.SortMemberPath == sortColumn)) {
                col.SortDirection = direction;
            }
        }

        /// <summary>
        /// raises the propertychanged event for the given property
        /// </summary>
        protected void OnPropertyChanged([CallerMemberName] string propertyName = null) {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }
    }
}
