/*
 * Shows a preview list of checklists, each wrapped in a view model paired with one shared set of
 * sample data. The constructor builds that list and binds the control to itself, so XAML reads the
 * list and the current selection from these properties. An export menu item hands its checklist
 * and sample data to PreviewRenderer to produce a PDF.
 */
using System;
using System.Linq;
using System.Printing;
using System.Windows;
using System.Windows.Controls;
using System.Xml.Serialization;
using System.ComponentModel;
using System.Collections.ObjectModel;
using TaxDev.Files.Checklist;
using System.Runtime.Remoting.Contexts;
using System.Diagnostics;

namespace CheckListEditor {
    /// <summary>
    /// Interaction logic for Previewer.xaml
    /// </summary>
    public partial class Previewer : UserControl, INotifyPropertyChanged {

        public event PropertyChangedEventHandler PropertyChanged;

        private ObservableCollection<checklistsChecklistPreviewViewModel> _checklistsViewList = new ObservableCollection<checklistsChecklistPreviewViewModel>();
        public ObservableCollection<checklistsChecklistPreviewViewModel> checklistsViewList { get => _checklistsViewList; private set => _checklistsViewList = value; }

        private checklistsChecklistPreviewViewModel _selectedChecklistView;
        public checklistsChecklistPreviewViewModel _selectedChecklist { get => _selectedChecklistView; set => _selectedChecklistView = value; }

        /// <summary>
        /// Write-only: selects the view model whose name equals the given checklist's, taking the
        /// first on duplicates and null when none matches.
        /// </summary>
        public checklistsChecklist selectedChecklist { set { _selectedChecklist = checklistsViewList.Where(x => x.name.Equals(value.name)).FirstOrDefault(); } } 

        public Previewer(checklists checklists) {
            App.addLog("previewlaunched");
            try {
                InitializeComponent();
                DataContext = this;

                // One sample-data instance is shared by every checklist's view model.
                PreviewDataFile previewData = new PreviewDataFile(PreviewDataFile.getSampleDataFile());

                checklists.checklistList.ToList().ForEach(x => { checklistsViewList.Add(new checklistsChecklistPreviewViewModel(x, previewData)); });


            } catch (Exception e) {
                // Errors from any step are logged, then reported; items added before the failure
                // stay listed.
                App.addLog("previewerror:" + e.Message + ":" + e.StackTrace);
                if (e.InnerException != null) App.addLog("previewinntererror:" + e.InnerException.Message + ":" + e.InnerException.StackTrace);
                MessageBox.Show("There was a problem creating a Preview", "Belritec Software - Custom editor");
                return;
            }
        }

        private void exportClick(object sender, RoutedEventArgs e) {
            // The cast requires the sender to be a MenuItem bound to a preview view model.
            checklistsChecklistPreviewViewModel source = (checklistsChecklistPreviewViewModel)((MenuItem)sender).DataContext;
            PreviewRenderer.buildPdf(source.source, source.previewDataFile);
        }
    }
}
