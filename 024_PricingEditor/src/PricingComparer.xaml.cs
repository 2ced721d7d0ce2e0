/*
 * Shows the Subversion history of the loaded pricing file and compares form records between a
 * chosen revision and the working data, or between two revisions. loadNewFile fills svnLogs from
 * SvnClient.GetLog. compare_Click picks localCompare or versionsCompare by how many log rows are
 * selected, and each of these begins with clearCompare. Revisions are fetched into cached temp
 * files by getFileFromRevision and loaded with PricingTools.loadPricing. Each pair of records
 * sharing a num becomes a RecordViewModelComparer in allList. diffList holds those that differ in
 * at least one column checked in the show/hide menu, whose property names are kept in filterItems.
 * Restore actions copy values by reflection from form to newForm.
 */
using BridaVia.TaxDev.Files.Pricing;
using PropertyChanged;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using static PricingEditor.Tools;
using BridaVia.TaxDev.Tools.Networking;
using BridaVia.TaxDev.Tools;
using System.ComponentModel;
using SharpSvn;
using System.IO;
using System.Windows.Data;
using static System.Net.Mime.MediaTypeNames;

namespace PricingEditor {
    /// <summary>
    /// Interaction logic for PricingComparer.xaml
    /// </summary>
    public partial class PricingComparer : Window, INotifyPropertyChanged {

        public event PropertyChangedEventHandler PropertyChanged;

        protected void OnPropertyChanged(string propertyName) {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }

        private PricingData pricingData;

        public ObservableCollection<SvnLogViewModel> svnLogs { get; private set; } = new ObservableCollection<SvnLogViewModel>();

        /// <summary>
        /// Every paired record of the current comparison, whether or not it differs; diffList is
        /// the filtered subset of it.
        /// </summary>
        public List<RecordViewModelComparer> allList { get; private set; } = new List<RecordViewModelComparer>();

        /// <summary>
        /// Sets and gets the showHideColumnItems property.
        /// Changes to that property's value raise the PropertyChanged event. 
        /// </summary>
        private List<CustomMenuItem> _showHideColumnItems;
        public List<CustomMenuItem> showHideColumnItems {
            get {
                return this._showHideColumnItems;
            }

            set {
                if (object.Equals(this._showHideColumnItems, value)) {
                    return;
                }

                this._showHideColumnItems = value;
                this.OnPropertyChanged("showHideColumnItems");
            }
        }

        public PricingComparer() {
            
        }

        /// <summary>
        /// Any failure during setup is shown in a message box, and the window is left as far as
        /// setup got.
        /// </summary>
        public PricingComparer(PricingData pricingData) {
            try {
                this.DataContext = this;
                this.InitializeComponent();
                // The menu is built from recordGrid's columns, so InitializeComponent must run
                // first. Each toggle calls showHideColumnMenuChanged.
                this.showHideColumnItems = buildShowHideColumnMenu(recordGrid, this.showHideColumnMenuChanged);

                // Each form-order entry carries in value2 the form property that its click copies
                // from form to newForm.
                var formOrderList = getFormOrderList()
                    .Select(x => new CustomMenuItem { Header = x.display, 
                        property = x.value2, 
                        IsEnabled = x.isEnabled })
                    .ToList();
                formOrderList.ForEach(x => x.Click += formOrderMenuItem_Click);
                restoreFormOrder.ItemsSource = formOrderList;

                // Initial sort is by num, ascending.
                this.addSortColumn(recordGrid, "num", System.ComponentModel.ListSortDirection.Ascending);
                this.loadNewFile(pricingData);
            }
            catch (Exception e) {
                MessageBox.Show(e.Message);
            }
        }

        public void loadNewFile(PricingData pricingData) {
            // The list is cleared first so loading another file replaces the history rather than
            // appending to it.
            this.svnLogs.Clear();

            this.pricingData = pricingData;

            using (SvnClient client = new SvnClient()) {
                // GetLog is called with the file's own path, so the history listed is that of this
                // one file.
                client.GetLog(pricingData.filePath, out Collection<SvnLogEventArgs> logResult);
                foreach (SvnLogEventArgs log in logResult) {
                    svnLogs.Add(new SvnLogViewModel(log));
                }
            }
        }

        #region OnClosing & Close
        protected override void OnClosing(CancelEventArgs e) {
            base.OnClosing(e);
            e.Cancel = true;
            this.Visibility = Visibility.Hidden;
        }

        #endregion OnClosing

        /// <summary>
        /// Sets and gets the selectedLog property.
        /// Changes to that property's value raise the PropertyChanged event. 
        /// </summary>
        private SvnLogViewModel _selectedLog;
        public SvnLogViewModel selectedLog {
            get {
                return this._selectedLog;
            }

            set {
                if (object.Equals(this._selectedLog, value)) {
                    return;
                }

                this._selectedLog = value;
                this.OnPropertyChanged("selectedLog");
            }
        }

        /// <summary>
        /// Sets and gets the comparing property.
        /// Changes to that property's value raise the PropertyChanged event. 
        /// </summary>
        private bool _comparing;
        public bool comparing {
            get {
                return this._comparing;
            }

            set {
                if (this._comparing == value) {
                    return;
                }

                this._comparing = value;
                this.OnPropertyChanged("comparing");
            }
        }

        /// <summary>
        /// Revisions are cached in the temp folder under the file name, a hash of its folder and
        /// the revision, for example prices.xml at revision 1234 becomes prices.xml.[hash].1234.
        /// An existing cached file is reused without fetching again. The path is returned even
        /// when nothing was fetched, so callers check File.Exists.
        /// </summary>
        public string getFileFromRevision(long revision) {
            string tempFile = Path.GetTempPath() + new FileInfo(pricingData.filePath).Name + "." + new FileInfo(pricingData.filePath).DirectoryName.ToLowerInvariant().GetHashCode().ToString("X") + "." + revision;
            if (!File.Exists(tempFile)) {
                bool deleteTemp = true;
                using (SvnClient client = new SvnClient()) {
                    using (var stream = File.Create(tempFile)) {
                        // The two characters after the first "source" in the path are read as a
                        // number; for example, ...\Source21\... gives 21. The loop then tries 21,
                        // 20, 19 and so on down to 16, replacing every occurrence of that number
                        // in the path. It stops at the first successful write.
                        var folderDate = int.Parse(pricingData.filePath.Substring(pricingData.filePath.IndexOf("source", StringComparison.CurrentCultureIgnoreCase) + 6, 2));
                        for (var folderYear = folderDate; folderYear >= 16 && deleteTemp; folderYear--) {
                            if (System.IO.File.Exists(pricingData.filePath)) {
                                try {
                                    client.Write(new SvnPathTarget(pricingData.filePath.Replace(folderDate.ToString(), folderYear.ToString()), revision), stream);
                                    deleteTemp = false;
                                }
                                catch (Exception) {

                                }
                            }
                        }
                    }
                }
                // If no attempt succeeded, the empty file is removed; otherwise the next call
                // would take the existing file as a cached revision.
                if (deleteTemp) {
                    File.Delete(tempFile);
                }
            }
            return tempFile;
        }

        /// <summary>
        /// Sets and gets the diffList property.
        /// Changes to that property's value raise the PropertyChanged event. 
        /// </summary>
        private ObservableCollection<RecordViewModelComparer> _diffList = new ObservableCollection<RecordViewModelComparer>();
        public ObservableCollection<RecordViewModelComparer> diffList {
            get {
                return this._diffList;
            }

            private set {
                if (object.Equals(this._diffList, value)) {
                    return;
                }

                this._diffList = value;
                this.OnPropertyChanged("diffList");
            }
        }

        #region Compare
        /// <summary>
        /// A double-click compares the selected log entry with the working data.
        /// </summary>
        private void localCompare_MouseDoubleClick(object sender, MouseButtonEventArgs e) {
            localCompare(this.selectedLog);
        }

        /// <summary>
        /// Sets and gets the restoreAllowed property.
        /// Changes to that property's value raise the PropertyChanged event. 
        /// </summary>
        private bool _restoreAllowed;
        public bool restoreAllowed {
            get {
                return this._restoreAllowed;
            }

            set {
                if (this._restoreAllowed == value) {
                    return;
                }

                this._restoreAllowed = value;
                this.OnPropertyChanged("restoreAllowed");
            }
        }

        public List<string> filterItems { get; private set; } = new List<string>();

        /// <summary>
        /// Log entries shown in the current comparison; isActive is set on them while it lasts and
        /// cleared by clearCompare.
        /// </summary>
        private List<SvnLogViewModel> lastCompare = new List<SvnLogViewModel>();

        public void localCompare(SvnLogViewModel log) {
            clearCompare();
            // Only this comparison sets restoreAllowed; versionsCompare leaves it false after
            // clearCompare.
            restoreAllowed = true;

            var tempFile = getFileFromRevision(log.revision);
            if (File.Exists(tempFile)) {
                var priorPricing = BridaVia.TaxDev.Files.Pricing.PricingTools.loadPricing(tempFile);

                comparing = true;

                lastCompare.Add(log);

                // Each record in the revision is paired with the working record that has the same
                // num. A record the working data no longer has is paired with an empty record.
                // Records that exist only in the working data are not listed.
                allList.AddRange(
                    priorPricing.form.Select(x => new RecordViewModelComparer(
                        x,
                        pricingData.data.form.Where(y => x.num == y.num).FirstOrDefault() ?? new pricingForm { num = x.num }) {
                        revision = log.revision + Environment.NewLine + "Working"
                    })
                );

                // Subscribing lets an edit made in the grid move a record into or out of diffList
                // at once; versionsCompare does not subscribe.
                allList.ForEach(x => {
                    x.PropertyChanged += activeRecord_PropertyChanged;
                });

                getFilteredRecords(allList).ForEach(x => {
                    diffList.Add(x);
                });
            }

            // lastCompare is empty when the revision file was missing, so nothing is marked active
            // in that case.
            lastCompare.ForEach(x => x.isActive = true);
        }

        /// <summary>
        /// Only notifications whose name ends in Changed matter. A listed record that no longer
        /// differs in any filtered column is removed, and an unlisted one that now differs is
        /// added.
        /// </summary>
        private void activeRecord_PropertyChanged(object sender, PropertyChangedEventArgs e) {
            if (e.PropertyName.EndsWith("Changed")) {
                RecordViewModelComparer recordViewModel = (RecordViewModelComparer)sender;
                bool recordHasChanges = this.recordHasChanges(recordViewModel);

                if (this.diffList.Contains(recordViewModel)) {
                    if (!recordHasChanges) {
                        diffList.Remove(recordViewModel);
                    }
                }
                else if (recordHasChanges) {
                    this.diffList.Add(recordViewModel);
                }
            }
        }

        public void versionsCompare(SvnLogViewModel[] logs) {
            clearCompare();

            // Sorting by revision puts the older revision in priorPricing[0], whose records drive
            // the pairing. Records found only in the newer revision are not listed, and only the
            // first two entries are used.
            logs = logs.OrderBy(x => x.revision).ToArray();

            BridaVia.TaxDev.Files.Pricing.pricing[] priorPricing = new BridaVia.TaxDev.Files.Pricing.pricing[2];
            for (int i = 0; i < 2; i++) {
                string tempFile = getFileFromRevision(logs[i].revision);
                if (File.Exists(tempFile)) {
                    priorPricing[i] = BridaVia.TaxDev.Files.Pricing.PricingTools.loadPricing(tempFile);
                }
            }

            // Nothing is listed unless both revisions were fetched.
            if (priorPricing[0] != null && priorPricing[1] != null) {
                this.comparing = true;

                lastCompare.AddRange(logs);

                allList.AddRange(
                    priorPricing[0].form.Select(x => new RecordViewModelComparer(
                        x,
                        priorPricing[1].form.Where(y => x.num == y.num).FirstOrDefault() ?? new pricingForm { num = x.num }) {
                        revision = logs[0].revision + Environment.NewLine + logs[1].revision
                    })
                );

                getFilteredRecords(allList).ForEach(x => {
                    diffList.Add(x);
                });
            }

            lastCompare.ForEach(x => x.isActive = true);
        }

        public void clearCompare() {
            restoreAllowed = false;
            lastCompare.ForEach(x => x.isActive = false);
            lastCompare.Clear();

            // Handlers are removed before allList is cleared so old records no longer call
            // activeRecord_PropertyChanged.
            allList.ForEach(x => {
                x.PropertyChanged -= activeRecord_PropertyChanged;
            });
            allList.Clear();

            diffList.Clear();
            comparing = false;
        }

        private void compare_Click(object sender, RoutedEventArgs e) {
            // With more than one row selected, only the first two rows in the selection are
            // compared.
            if (svnGrid.SelectedItems.Count > 1) {
                versionsCompare(new SvnLogViewModel[] { (SvnLogViewModel)svnGrid.SelectedItems[0], (SvnLogViewModel)svnGrid.SelectedItems[1] });
            }
            else if(svnGrid.SelectedItems.Count == 1) {
                localCompare(this.selectedLog);
            }
            else {
                clearCompare();
            }
        }

        #endregion Compare

        /// <summary>
        /// Rebuilds filterItems from the checked menu items that have a non-empty property, then
        /// keeps the records that differ in any of them. With nothing checked, recordHasChanges
        /// returns false for every record, so the result is empty. filterItems is shared with
        /// activeRecord_PropertyChanged and restoreRecord_Click, so this call also changes what
        /// they use.
        /// </summary>
        public List<RecordViewModelComparer> getFilteredRecords(List<RecordViewModelComparer> allList) {
            filterItems.Clear();
            List<RecordViewModelComparer> matching = new List<RecordViewModelComparer>();

            foreach (CustomMenuItem item in showHideColumnItems) {
                if (item.IsChecked && !item.property.Equals("")) {
                    filterItems.Add(item.property);
                }
            }

            foreach (RecordViewModelComparer record in allList.Where(x => recordHasChanges(x))) {
                matching.Add(record);
            }
            return matching;
        }

        /// <summary>
        /// Each filter name is looked up as a bool property with Changed appended; for example, the
        /// filter num reads numChanged. Every checked column therefore needs such a property on
        /// RecordViewModelComparer.
        /// </summary>
        public bool recordHasChanges(RecordViewModelComparer record) {
            bool changed = false;
            filterItems.ForEach(x => {
                changed = changed || (bool)record.GetType().GetProperty(x + "Changed").GetValue(record);
            });
            return changed;
        }

        /// <summary>
        /// Showing or hiding a column changes filterItems, so diffList is rebuilt from allList.
        /// </summary>
        private void showHideColumnMenuChanged(object sender, RoutedEventArgs e) {
            columnVisibilityChanged(recordGrid, (MenuItem)sender);

            diffList.Clear();
            getFilteredRecords(allList).ForEach(x => {
                diffList.Add(x);
            });
        }

        private void RecordGrid_Sorting(object sender, DataGridSortingEventArgs e) {
            ICollectionView view = CollectionViewSource.GetDefaultView(((DataGrid)sender).ItemsSource);
            var direction = System.ComponentModel.ListSortDirection.Ascending;
            // SortDescription is a struct, so with no sorts FirstOrDefault gives one with a null
            // PropertyName, and the direction stays ascending. Clicking the column that is already
            // sorted first flips its direction.
            if (view.SortDescriptions.FirstOrDefault().PropertyName == "newForm." + e.Column.SortMemberPath) {
                direction = (view.SortDescriptions.FirstOrDefault().Direction == System.ComponentModel.ListSortDirection.Descending) ? System.ComponentModel.ListSortDirection.Ascending : System.ComponentModel.ListSortDirection.Descending;
            }
            // Without the left Shift key the new sort replaces all others; holding Shift adds it
            // as a further sort level.
            if (Keyboard.IsKeyUp(Key.LeftShift))
                view.SortDescriptions.Clear();
            // The sort is applied to the newForm member of each row; setting e.Handled stops the
            // DataGrid from running its own sort.
            addSortColumn((DataGrid)sender, "newForm." + e.Column.SortMemberPath, direction);
            e.Handled = true;
        }

        /// <summary>
        /// Adds one sort level to the grid's default view. It also sets SortDirection on the
        /// columns whose SortMemberPath equals sortColumn, so their headers show the arrow.
        /// </summary>
        private void addSortColumn(DataGrid sender, string sortColumn, System.ComponentModel.ListSortDirection direction) {
            ICollectionView view = System.Windows.Data.CollectionViewSource.GetDefaultView(sender.ItemsSource);
            view.SortDescriptions.Add(new System.ComponentModel.SortDescription(sortColumn, direction));

            foreach (var column in sender.Columns.Where(x => x.SortMemberPath == sortColumn)) {
                column.SortDirection = direction;
            }
        }

        /// <summary>
        /// Sets and gets the selectedRecord property.
        /// Changes to that property's value raise the PropertyChanged event. 
        /// </summary>
        private RecordViewModelComparer _selectedRecord;
        public RecordViewModelComparer selectedRecord {
            get {
                return this._selectedRecord;
            }

            set {
                if (object.Equals(this._selectedRecord, value)) {
                    return;
                }

                this._selectedRecord = value;
                this.OnPropertyChanged("selectedRecord");
            }
        }

        #region Restore
        private void restoreCell_Click(object sender, RoutedEventArgs e) {
            // Only bound data columns are restored. num and revision are skipped because they
            // identify and label the pair rather than hold a value to copy. The value is taken
            // from selectedRecord.
            if (recordGrid.CurrentCell.Column is DataGridBoundColumn) {
                if (!recordGrid.CurrentCell.Column.SortMemberPath.Equals("num")) {
                    if (!recordGrid.CurrentCell.Column.SortMemberPath.Equals("revision")) {
                        restoreRecords(new List<RecordViewModelComparer> { selectedRecord }, new List<string> { recordGrid.CurrentCell.Column.SortMemberPath });
                    }
                }
            }
        }

        private void restoreRecord_Click(object sender, RoutedEventArgs e) {
            // Restores every filtered column except num and revision on each selected row.
            List<RecordViewModelComparer> records = new List<RecordViewModelComparer>();
            foreach (RecordViewModelComparer record in recordGrid.SelectedItems) {
                records.Add(record);
            }
            restoreRecords(records, 
                filterItems.Where(y => !y.Equals("num") && !y.Equals("revision")).ToList());
        }

        /// <summary>
        /// Copies each named property's value from form to newForm by reflection, so each name must
        /// exist on both objects.
        /// </summary>
        public void restoreRecords(List<RecordViewModelComparer> records, List<string> properties) {
            records.ForEach(x => {
                properties.ForEach(y => {
                    x.newForm.GetType().GetProperty(y).SetValue(x.newForm, x.form.GetType().GetProperty(y).GetValue(x.form));
                });
            });
        }

        #endregion Restore

        private void formOrderMenuItem_Click(object sender, RoutedEventArgs e) {
            // Applies to every record in allList, not only to those shown in diffList.
            allList.ForEach(x => {
                x.newForm.GetType().GetProperty(((CustomMenuItem)sender).property).SetValue(x.newForm, x.form.GetType().GetProperty(((CustomMenuItem)sender).property).GetValue(x.form));
            });
        }
    }
}
