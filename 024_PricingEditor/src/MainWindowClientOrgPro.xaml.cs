/*
 * Hosts a WPF editor over one pricing file at a time, chosen by a product dropdown and a package
 * dropdown, plus a view model that sets one pricing form beside another. Changing product toggles
 * which packages are enabled; a valid selection saves the open file, builds the new path from the
 * two values and reloads the grid, which shows the non-blank forms sorted by ordermain.
 * Drag-and-drop reordering, select-all, search and restore act on pricingData, the state these
 * handlers share, which is null after a failed load. A directory watcher reloads the open file
 * when it changes on disk, and closing the window saves before shutting the application down.
 */
using BridaVia.TaxDev.Files.Pricing;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text.RegularExpressions;
using System.Threading;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace PricingEditor
{
    public partial class MainWindowClientOrgPro : Window
    {
        /// <summary>
        /// Relative path, so it resolves against the process's current working directory rather
        /// than the pricing folder; restore_Click joins it with the same product.package file name
        /// as the live file.
        /// </summary>
        private static string backupPath = @"..\backup\";
        
        /// <summary>
        /// Always ends in a backslash, appended by the constructor, so file names can be
        /// concatenated straight onto it.
        /// </summary>
        private String pricingPath;
        private BalloonPopout activeBalloon;
        /// <summary>
        /// Popups waiting their turn; balloonDone takes them first-in, first-out and makes each one
        /// the activeBalloon as the previous one finishes.
        /// </summary>
        private LinkedList<BalloonPopout> balloonQueue = new LinkedList<BalloonPopout>();
        /// <summary>
        /// Holds the open file's path and parsed data; set to null when a load fails, which
        /// selectFile, the search, select-all and watcher paths check before touching data.
        /// </summary>
        public PricingData pricingData { get; set; } = new PricingData();

        /// <summary>
        /// Grid fields that Tools.selectNext and Tools.selectPrevious search for the text in
        /// findStr.
        /// </summary>
        private static List<String> searchFields = new List<string> { "name","description","ldName"};

        /// <summary>
        /// Opens the editor with startProduct and startPackage selected and, when recNum is in
        /// range, the recNum-th form highlighted.
        /// </summary>
        public MainWindowClientOrgPro(string pricingPath, string startProduct, string startPackage, int recNum, String ddmode)
        {
            InitializeComponent();

            this.pricingPath = pricingPath + "\\";
            // Keeps upper-cased file names that start with ORG and do not contain .DAT, plus any
            // name starting with PRF; Tools.buildProductList turns them into product items whose
            // packageList feeds the package dropdown.
            var productList = Tools.buildProductList(Directory.GetFiles(pricingPath).Select(f => Path.GetFileName(f).ToUpper()).Where(x => ( x.Contains(".DAT") == false && x.StartsWith("ORG")) || x.StartsWith("PRF")).ToList());

            //load starting dropdown options
            product.ItemsSource = productList;

            package.ItemsSource = productList.Where(x => x.value.Equals("PRF")).First().packageList;
            // First() throws when nothing matches, so a PRF item, an ORGS item and the requested
            // startProduct and startPackage must all exist or the constructor fails. The package
            // dropdown keeps the PRF packages as its items; selectProduct later only switches
            // their isEnabled flags.
            product.SelectedItem = productList.Where(x => x.value.Equals("ORGS")).First();
            //set starting product value
            product.SelectedItem = productList.Where(x => x.value.Equals(startProduct, StringComparison.CurrentCultureIgnoreCase)).First();
            package.SelectedItem = ((CustomDropDownItem)product.SelectedItem).packageList.Where(x => x.value.Equals(startPackage, StringComparison.CurrentCultureIgnoreCase)).First();

            // Drops on recordGrid are reported through itemsReordered, which rewrites the stored
            // form order.
            DragDropHandler dragDropHandler = new DragDropHandler(recordGrid, this);
            dragDropHandler.itemsReordered += itemsReordered;

            // Without a watcher the window still opens, but it no longer reloads the file when it
            // changes on disk. The watcher gets the folder path without the appended backslash.
            try
            {
                // As in the client window: a watcher failure is only reported.
                PricingTools.newWatcher(pricingPath, fileChanged);
            }
            catch (Exception ex)
            {
                MessageBox.Show("File Watcher:" + ex.Message);
            }

            // Shown before the highlight step so the selection, scroll and focus act on a
            // displayed grid.
            Show();

            //if an argument was passed to highlight a form, scroll to and highlight it.
            if (recNum > 0 && recNum <= recordGrid.Items.Count)
            {
                // recNum is 1-based: recNum 3 selects form[2]. The index goes into
                // pricingData.data.form, the full list in file order, not the grid's filtered and
                // sorted rows, and that data must already have been loaded by selectFile.
                recordGrid.SelectedItem = pricingData.data.form[recNum - 1];
                if (recordGrid.SelectedItem != null)
                {
                    recordGrid.ScrollIntoView(recordGrid.SelectedItem);
                    recordGrid.Focus();
                }
            }
        }

        /// <summary>
        /// Moves the dragged forms to dropIndex in their current grid order, then renumbers the
        /// order column across every form so the saved file keeps the new sequence.
        /// </summary>
        private void itemsReordered(Object source, List<Object> selectedItems, int dropIndex)
        {
            foreach (pricingForm price in selectedItems.OrderBy(price => recordGrid.Items.IndexOf(price)))
            {
                int index = recordGrid.Items.IndexOf(price);
                // When the row sits above the drop point the target is one less, so index 2
                // dropped at 8 goes to 7. When it sits at or below, dropIndex grows by one after
                // each move so the next selected row lands after the previous one: rows 5 and 6
                // dropped at 2 go to 2, then 3. The cast needs ItemsSource to be the array
                // loadFile builds.
                PricingTools.moveRecord((pricingForm[])recordGrid.ItemsSource, index, dropIndex - (dropIndex > index ? 1 : 0));
                if (dropIndex <= index) dropIndex++;
            }
            int newposition = 1;

            // Element 1 of the order list names the pricingForm property being renumbered; it is
            // set by reflection, so that property must exist on the form type and accept an int.
            String orderStmaincolumn = Tools.getFormOrderList()[1].value2;

            // Visible rows are numbered from 1 in grid order; hidden forms then continue the
            // count, so with 10 visible rows they get 11, 12 and so on in file order.
            foreach (object pricingForm in recordGrid.Items) pricingForm.GetType().GetProperty(orderStmaincolumn).SetValue(pricingForm, newposition++, null);

            //apply new order to any items that are not currently shown
            pricingData.data.form.Where(x => !recordGrid.Items.Contains(x)).ToList().ForEach(x => x.GetType().GetProperty(orderStmaincolumn).SetValue(x, newposition++, null));
        }

        /// <summary>
        /// Runs when the product changes: the package dropdown keeps its items and only their
        /// enabled state changes.
        /// </summary>
        private void selectProduct(object sender, SelectionChangedEventArgs e)
        {
            //change package based on their values in the ini file.
            List<CustomDropDownItem> newPackages = ((CustomDropDownItem)product.SelectedItem).packageList;
            // Every listed item is disabled, then each entry of the new product's packageList is
            // enabled, so selectability follows that list.
            foreach (CustomDropDownItem item in package.Items) item.isEnabled = false;
            newPackages.ForEach(x => x.isEnabled = true);

            //attempt to load previous state
            if (package.SelectedItem != null)
            {
                // A still-enabled package is loaded right away through selectFile; otherwise the
                // new product's first package is selected, and First() throws if that list is
                // empty. With no package selected yet, nothing loads here.
                if (((CustomDropDownItem)package.SelectedItem).isEnabled)
                {
                    selectFile(sender, e);
                } else {
                    package.SelectedItem = (newPackages.First());
                }
            }

            package.Items.Refresh();
            package.Items.Refresh();
        }

        /// <summary>
        /// Saves the open file before switching, then loads the file named by the two dropdowns;
        /// nothing happens until both have a selection.
        /// </summary>
        private void selectFile(object sender, SelectionChangedEventArgs e)
        {
            if (product.SelectedItem != null && package.SelectedItem != null)
            {
                // The save has to come before filePath is overwritten, or the old edits would be
                // written into the newly chosen file. A null pricingData means the last load
                // failed, so there is nothing to save and a fresh object is created.
                if (pricingData != null) saveFile();
                else pricingData = new PricingData();
                // Folder plus product value, a dot and package value: product ORGS with package A
                // gives the folder path followed by ORGS.A.
                pricingData.filePath = pricingPath + ((CustomDropDownItem)product.SelectedItem).value + "." + ((CustomDropDownItem)package.SelectedItem).value;
                loadFile(pricingData.filePath);
            }
        }

        /// <summary>
        /// Replaces pricingData.data but never filePath, so after a restore the next save writes
        /// the loaded data over the live file.
        /// </summary>
        public void loadFile(string filePath)
        {
            // The grid gets only forms where name or description has text, sorted by ordermain, as
            // an array; blank rows stay in pricingData.data and are still saved. Any exception
            // here, including from loadPricingUDT, lands in the catch below.
            try
            {
                //load data
                pricingData.data = PricingTools.loadPricingUDT(filePath);

                //load data for "pricing" right view
                recordGrid.ItemsSource = pricingData.data.form.Where(price => !(price.name.Trim().Equals("") && price.description.Trim().Equals("")))
                                                                .OrderBy(x => x.ordermain)
                                                                .ToArray();

                // A visible grid is the flag saveFile checks, so only data from a successful load
                // is ever written back.
                recordGrid.Visibility = Visibility.Visible;

                dadMode.Content = "View/Print Order";
            }
            catch (Exception e)
            {
                MessageBox.Show(e.Message);
                // Hiding the grid stops saveFile, and a null pricingData makes search, select-all
                // and the watcher skip work until selectFile creates a new one.
                recordGrid.Visibility = Visibility.Collapsed;
                pricingData = null;
                dadMode.Content = "Not Available";
            }
        }

        /// <summary>
        /// Reacts only when the changed path equals the open file's path, ignoring case; other
        /// files in the folder are ignored.
        /// </summary>
        public void fileChanged(Object source, FileSystemEventArgs e)
        {
            // After a failed load pricingData is null until the next selection: nothing to reload.
            if (e.FullPath.Equals(pricingData?.filePath, StringComparison.CurrentCultureIgnoreCase))
            {
                //need to add sleep as it takes a few moments for the file to be ready for reading
                Thread.Sleep(1000);
                // The reload is marshalled through Dispatcher.Invoke so loadFile touches the grid
                // on the window's own thread, whatever thread raised the event. The one-second
                // wait runs before this, on that raising thread, so the window stays responsive
                // during it.
                Dispatcher.Invoke(new Action(() => { loadFile(pricingData.filePath); }));
            }
        }

        public void saveFile()
        {
            // Saving only when the grid is visible skips the case where the last load failed and
            // pricingData is null.
            if (recordGrid.Visibility == Visibility.Visible)
            {
                //force save current edited line item
                recordGrid.CommitEdit();
                // The first CommitEdit ends the cell edit and the second the row edit, so a value
                // still being typed reaches the bound form before it is written.
                recordGrid.CommitEdit();

                // Writes the full form list, hidden blank rows included, to the open file's path.
                PricingTools.savePricingUDT(pricingData.filePath, pricingData.data);
            }
        }

        private void Window_Closing(object sender, CancelEventArgs e)
        {
            // Saves first, then shuts down the whole application, not just this window.
            saveFile();
            Application.Current.Shutdown();
        }

        public void tutorial_Click(object sender, EventArgs e) {
        }

        public void balloonDone(Object sender, EventArgs e)
        {
            // Shows the next queued balloon, if any, each time one finishes.
            if (balloonQueue.Count > 0)
            {
                activeBalloon = balloonQueue.First.Value;
                balloonQueue.RemoveFirst();
                activeBalloon.Show();
            }
        }

        private void search_Click(object sender, RoutedEventArgs e)
        {
            // Flips the search panel between shown and collapsed; Ctrl+F reaches the same toggle
            // through Window_KeyUp.
            searchPanel.Visibility = (searchPanel.Visibility == Visibility.Collapsed) ? Visibility.Visible : Visibility.Collapsed;
        }

        private void findStr_KeyUp(object sender, KeyEventArgs e)
        {
            if (e.Key == Key.Return) selectNext();
        }

        /// <summary>
        /// Handles F3 for find next, Shift+F3 for find previous, Ctrl+F for the search panel,
        /// Ctrl+R for restore, and Ctrl+W or Ctrl+Q to close the window.
        /// </summary>
        private void Window_KeyUp(object sender, KeyEventArgs e)
        {
            // Checked first and returns, so the Shift branch below only ever acts on Shift+F3.
            if (e.Key == Key.F3 && !Keyboard.IsKeyDown(Key.LeftShift) && !Keyboard.IsKeyDown(Key.RightShift))
            {
                selectNext();
                return;
            }

            if (Keyboard.IsKeyDown(Key.LeftShift) || Keyboard.IsKeyDown(Key.RightShift))
            {
                if (e.Key == Key.F3)
                {
                    selectPrevious();
                    return;
                }
            }

            if (Keyboard.IsKeyDown(Key.LeftCtrl) || Keyboard.IsKeyDown(Key.RightCtrl))
            {
                if (e.Key == Key.F)
                {
                    search_Click(null, null);
                    return;
                }

                if (e.Key == Key.R)
                {
                    // Replaces the grid with the backup copy without asking first.
                    restore_Click(null, null);
                    return;
                }

                if (e.Key == Key.W || e.Key == Key.Q) Close();
            }
        }

        private void findNext_Click(object sender, RoutedEventArgs e)
        {
            selectNext();
        }

        /// <summary>
        /// Opens the search panel if it is hidden, so F3 works even before Ctrl+F, then searches
        /// name, description and ldName from the current row. With no data loaded, a balloon beside
        /// the search box says so instead.
        /// </summary>
        private void selectNext()
        {
            if (pricingData != null)
            {
                if (searchPanel.Visibility == Visibility.Collapsed)
                {
                    searchPanel.Visibility = Visibility.Visible;
                }
                Tools.selectNext(this, recordGrid, findStr, searchFields);
            }
            else new BalloonPopout(this, findStr, "No Data Currently loaded to search", BalloonPopout.Position.Left).Show();
        }

        private void findPrevious_Click(object sender, RoutedEventArgs e)
        {
            selectPrevious();
        }

        /// <summary>
        /// Mirrors selectNext but searches backwards through Tools.selectPrevious.
        /// </summary>
        private void selectPrevious()
        {
            if (pricingData != null)
            {
                if (searchPanel.Visibility == Visibility.Collapsed)
                {
                    searchPanel.Visibility = Visibility.Visible;
                }
                Tools.selectPrevious(this, recordGrid, findStr, searchFields);
            }
            else new BalloonPopout(this, findStr, "No Data Currently loaded to search", BalloonPopout.Position.Left).Show();
        }

        private bool isOldFormat(String location)
        {
            // Matches any path containing source or vendorapp followed by two digits from 00 to
            // 15, ignoring case: Vendorapp07 and source150 match, source16 does not.
            Regex listRegex = new Regex(@"^.*(source|vendorapp)([0][0-9]|[1][0-5]).*$", RegexOptions.IgnoreCase);
            return listRegex.IsMatch(location);
        }

        private void exit_Click(object sender, RoutedEventArgs e)
        {
            Application.Current.Shutdown();
        }

        private void checkBoxChanged(object sender, RoutedEventArgs e)
        {
            ((CheckBox)sender).MoveFocus(new TraversalRequest(FocusNavigationDirection.Down));
            // Moves focus down and advances the selection, so after each tick the grid's selection
            // moves on to the next row.
            recordGrid.SelectedIndex++;
        }

        private void selectAll_Click(object sender, RoutedEventArgs e)
        {
            // Sets stmainform on every form, hidden blank rows included; Refresh redraws the grid
            // so the checkboxes show the new values.
            if (pricingData != null) foreach (pricingForm form  in pricingData.data.form) form.stmainform = true;
            recordGrid.Items.Refresh();
        }

        private void unselectAll_Click(object sender, RoutedEventArgs e)
        {
            // Clears the same flag on every form, hidden rows included, then redraws.
            if (pricingData != null) foreach (pricingForm form in pricingData.data.form) form.stmainform = false;
            recordGrid.Items.Refresh();
        }

        private void restore_Click(object sender, RoutedEventArgs e)
        {
            // Loads the backup copy of the selected product.package file; filePath is untouched,
            // so the next save or file switch writes the restored data to the live file.
            loadFile(backupPath + ((CustomDropDownItem)product.SelectedItem).value + "." + ((CustomDropDownItem)package.SelectedItem).value);
        }

        private void help_button_Click(object sender, RoutedEventArgs e)
        {
            // Opens the application's help file at a fixed topic id.
            System.Windows.Forms.Help.ShowHelp(null, Tools.helpLocation, System.Windows.Forms.HelpNavigator.TopicId, "10507");
        }
    }

    /// <summary>
    /// Sets a pricing form beside newForm for display: text properties show the form's value and,
    /// when it differs, the new value on a second line; order properties show the movement; each
    /// Changed flag tells whether the two values differ.
    /// </summary>
    public class RecordViewModelComparer : RecordViewModelBase
    {
        /// <summary>
        /// Gets or sets the form compared against.
        /// </summary>
        public pricingForm newForm { get; set; }

        /// <summary>
        /// Consructor.
        /// </summary>
        /// <param name="form"></param>
        public RecordViewModelComparer(pricingForm form, pricingForm newForm) : base(form)
        {
            this.newForm = newForm;
            // Changes on newForm are passed to the base class's propertyChanged handler, and
            // changes on either form also raise the matching flag, so a change to name raises
            // nameChanged.
            this.newForm.PropertyChanged += propertyChanged;
            this.form.PropertyChanged += propertyChangedChanged;
            this.newForm.PropertyChanged += propertyChangedChanged;
        }

        private void propertyChangedChanged(object sender, PropertyChangedEventArgs e)
        {
            // Appends Changed to the property name so the flag bound beside a field refreshes
            // along with it.
            propertyChanged(sender, new PropertyChangedEventArgs(e.PropertyName + "Changed"));
        }

        /// <summary>
        /// Gets or sets revision.
        /// </summary>
        public string revision { get; set; }
        /// <summary>
        /// Get-only and never assigned in the constructor, so it reads false; numChanged below
        /// behaves the same.
        /// </summary>
        public bool revisionChanged { get; }

        /// <summary>
        /// Gets number as displayed in this application.
        /// </summary>
        public int num => form.num;

        public bool numChanged { get; }

        /// <summary>
        /// Gets name as displayed in this application.
        /// </summary>
        public string name => form.name + (nameChanged ? Environment.NewLine + newForm.name : "");
        /// <summary>
        /// Compared with string.Equals, so any difference in case or spacing counts as a change.
        /// </summary>
        public bool nameChanged => (!form.name.Equals(newForm.name));

        /// <summary>
        /// Gets description as displayed in this application.
        /// </summary>
        public string description => form.description + (descriptionChanged ? Environment.NewLine + newForm.description : "");
        public bool descriptionChanged => (!form.description.Equals(newForm.description));


        /// <summary>
        /// Gets ordermain change as displayed in this application.
        /// </summary>
        public string ordermain => form.ordermain - newForm.ordermain == 0 ? 
                                                                    "" : 
                                                                    ((((form.ordermain - newForm.ordermain) < 0) ? "Down " : 
                                                                                "Up ") + Math.Abs(form.ordermain - newForm.ordermain));
        /// <summary>
        /// The ordermain text above is empty when the values are equal, otherwise Up or Down with
        /// the distance: form 3 against newForm 7 gives -4, shown as Down 4, and form 9 against 2
        /// gives Up 7. The other order properties use the same rule.
        /// </summary>
        public bool ordermainChanged => (!form.ordermain.Equals(newForm.ordermain));

        /// <summary>
        /// Gets ordersetef change as displayed in this application.
        /// </summary>
        public string ordersetef => form.ordersetef - newForm.ordersetef == 0 ?
                                                                    "" :
                                                                    ((((form.ordersetef - newForm.ordersetef) < 0) ? "Down " :
                                                                                "Up ") + Math.Abs(form.ordersetef - newForm.ordersetef));
        public bool ordersetefChanged => (!form.ordersetef.Equals(newForm.ordersetef));

        /// <summary>
        /// Gets ordersetest change as displayed in this application.
        /// </summary>
        public string ordersetest => form.ordersetest - newForm.ordersetest == 0 ?
                                                                    "" :
                                                                    ((((form.ordersetest - newForm.ordersetest) < 0) ? "Down " :
                                                                                "Up ") + Math.Abs(form.ordersetest - newForm.ordersetest));
        public bool ordersetestChanged => (!form.ordersetest.Equals(newForm.ordersetest));

        /// <summary>
        /// Gets number of pages for form as displayed in this application.
        /// </summary>
        public string pages => form.pages + (pagesChanged ? Environment.NewLine + newForm.pages : "");
        public bool pagesChanged => (!form.pages.Equals(newForm.pages));

        /// <summary>
        /// Gets whether the form prints on both sides as displayed in this application.
        /// </summary>
        public bool duplex => form.duplex;
        /// <summary>
        /// Boolean fields show only the form's own value; the Changed flag carries the difference.
        /// </summary>
        public bool duplexChanged => (!form.duplex.Equals(newForm.duplex));

        /// <summary>
        /// Gets the number of client copies for signature page
        /// </summary>
        public string signcopy => form.signcopy + (signcopyChanged ? Environment.NewLine + newForm.signcopy : "");
        public bool signcopyChanged => (!form.signcopy.Equals(newForm.signcopy));

        /// <summary>
        /// Gets the number of estimated client copies
        /// </summary>
        public string estcopy => form.estcopy + (estcopyChanged ? Environment.NewLine + newForm.estcopy : "");
        public bool estcopyChanged => (!form.estcopy.Equals(newForm.estcopy));

        /// <summary>
        /// Gets the number of client copies
        /// </summary>
        public string clientcopy => form.clientcopy + (clientcopyChanged ? Environment.NewLine + newForm.clientcopy : "");
        public bool clientcopyChanged => (!form.clientcopy.Equals(newForm.clientcopy));

        /// <summary>
        /// Gets the number of preparer copies
        /// </summary>
        public string prepcopy => form.prepcopy + (prepcopyChanged ? Environment.NewLine + newForm.prepcopy : "");
        public bool prepcopyChanged => (!form.prepcopy.Equals(newForm.prepcopy));

        /// <summary>
        /// Gets the number of fed copies
        /// </summary>
        public string fedcopy => form.fedcopy + (fedcopyChanged ? Environment.NewLine + newForm.fedcopy : "");
        public bool fedcopyChanged => (!form.fedcopy.Equals(newForm.fedcopy));

        /// <summary>
        /// Gets the number of state copies
        /// </summary>
        public string statecopy => form.statecopy + (statecopyChanged ? Environment.NewLine + newForm.statecopy : "");
        public bool statecopyChanged => (!form.statecopy.Equals(newForm.statecopy));

        /// <summary>
        /// Gets whether the form goes to state for e-file sales.
        /// </summary>
        public bool stmainform => form.stmainform;
        public bool stmainformChanged => (!form.stmainform.Equals(newForm.stmainform));

        /// <summary>
        /// Gets orderclient change as displayed in this application.
        /// </summary>
        public string orderclient => form.orderclient - newForm.orderclient == 0 ?
                                                                    "" :
                                                                    ((((form.orderclient - newForm.orderclient) < 0) ? "Down " :
                                                                                "Up ") + Math.Abs(form.orderclient - newForm.orderclient));
        public bool orderclientChanged => (!form.orderclient.Equals(newForm.orderclient));

        /// <summary>
        /// Gets orderprep change as displayed in this application.
        /// </summary>
        public string orderprep => form.orderprep - newForm.orderprep == 0 ?
                                                                    "" :
                                                                    ((((form.orderprep - newForm.orderprep) < 0) ? "Down " :
                                                                                "Up ") + Math.Abs(form.orderprep - newForm.orderprep));
        public bool orderprepChanged => (!form.orderprep.Equals(newForm.orderprep));


        /// <summary>
        /// Gets orderfedst change as displayed in this application.
        /// </summary>
        public string orderfedst => form.orderfedst - newForm.orderfedst == 0 ?
                                                                    "" :
                                                                    ((((form.orderfedst - newForm.orderfedst) < 0) ? "Down " :
                                                                                "Up ") + Math.Abs(form.orderfedst - newForm.orderfedst));
        public bool orderfedstChanged => (!form.orderfedst.Equals(newForm.orderfedst));

        /// <summary>
        /// Gets billinclude as displayed in this application.
        /// </summary>
        public bool billinclude => form.billinclude;
        public bool billincludeChanged => (!form.billinclude.Equals(newForm.billinclude));

        /// <summary>
        /// Gets allowperitem as displayed in this application.
        /// </summary>
        public string allowperitem => AllowPerItemConverterBase.convert(form.allowperitem) + (allowperitemChanged ? Environment.NewLine + AllowPerItemConverterBase.convert(newForm.allowperitem) : "");
        /// <summary>
        /// Both values go through AllowPerItemConverterBase.convert for display, but the flag
        /// compares the raw values.
        /// </summary>
        public bool allowperitemChanged => (!form.allowperitem.Equals(newForm.allowperitem));

        /// <summary>
        /// Gets orderk1 change as displayed in this application.
        /// </summary>
        public string orderk1 => form.orderk1 - newForm.orderk1 == 0 ?
                                                                    "" :
                                                                    ((((form.orderk1 - newForm.orderk1) < 0) ? "Down " :
                                                                                "Up ") + Math.Abs(form.orderk1 - newForm.orderk1));
        public bool orderk1Changed => (!form.orderk1.Equals(newForm.orderk1));

        /// <summary>
        /// Gets orderbill change as displayed in this application.
        /// </summary>
        public string orderbill => form.orderbill - newForm.orderbill == 0 ?
                                                                    "" :
                                                                    ((((form.orderbill - newForm.orderbill) < 0) ? "Down " :
                                                                                "Up ") + Math.Abs(form.orderbill - newForm.orderbill));
        public bool orderbillChanged => (!form.orderbill.Equals(newForm.orderbill));

        /// <summary>
        /// Gets form type as displayed in this application.
        /// </summary>
        public string category => CategoryConverterBase.convert(form.category) + (categoryChanged ? Environment.NewLine + CategoryConverterBase.convert(newForm.category) : "");
        /// <summary>
        /// Display uses CategoryConverterBase.convert, while the flag compares the raw categories.
        /// </summary>
        public bool categoryChanged => (!form.category.Equals(newForm.category));

        /// <summary>
        /// Same old-and-new display as the copy counts; lastyear below follows it too.
        /// </summary>
        public string k1copy => form.k1copy + (k1copyChanged ? Environment.NewLine + newForm.k1copy : "");
        public bool k1copyChanged => (!form.k1copy.Equals(newForm.k1copy));

        public string lastyear => form.lastyear + (lastyearChanged ? Environment.NewLine + newForm.lastyear : "");
        public bool lastyearChanged => (!form.lastyear.Equals(newForm.lastyear));

        /// <summary>
        /// Gets pgName from the PricingForm.
        /// </summary>
        public string pgName => form.pgName + (pgNameChanged ? Environment.NewLine + newForm.pgName : "");
        /// <summary>
        /// The ?. and ?? let the form's pgName be null: null against null is unchanged and null
        /// against text is changed, while text against null is changed through Equals.
        /// </summary>
        public bool pgNameChanged => (!form.pgName?.Equals(newForm.pgName) ?? form.pgName != newForm.pgName);

        /// <summary>
        /// Unable to show in view.
        /// </summary>
        public bool notBillable => form.notBillable;
        public bool notBillableChanged => (!form.notBillable.Equals(newForm.notBillable));

        /// <summary>
        /// Unable to show in view.
        /// </summary>
        public string notes => form.notes + (notesChanged ? Environment.NewLine + newForm.notes : "");
        /// <summary>
        /// Same null-tolerant comparison as pgNameChanged, also used by returnidChanged and
        /// tagColorChanged.
        /// </summary>
        public bool notesChanged => (!form.notes?.Equals(newForm.notes) ?? form.notes != newForm.notes);

        /// <summary>
        /// Does this form have hardcoding.
        /// </summary>
        public bool hasHardCoding => form.hasHardCoding;
        public bool hasHardCodingChanged => (!form.hasHardCoding.Equals(newForm.hasHardCoding));

        /// <summary>
        /// Gets returnid from the PricingForm.
        /// </summary>
        public string returnid => form.returnid + (returnidChanged ? Environment.NewLine + newForm.returnid : "");
        public bool returnidChanged => (!form.returnid?.Equals(newForm.returnid) ?? form.returnid != newForm.returnid);


        /// <summary>
        /// Unable to show in view.
        /// </summary>
        public string tagColor => form.tagColor + (tagColorChanged ? Environment.NewLine + newForm.tagColor : "");
        public bool tagColorChanged => (!form.tagColor?.Equals(newForm.tagColor) ?? form.tagColor != newForm.tagColor);
    }
}
