/*
 * Couples a checklist to its preview. The constructor stores the checklist and an optional data
 * file, then creates a PreviewRenderer that fills pages at once. It then subscribes recursively to
 * property and collection changes across the item tree, so any edit re-renders the whole preview.
 * PreviewDataFile loads a data file by path extension or takes one directly, and for package "i"
 * reads header, id and names from the screen 48 record.
 */
using System;
using System.Linq;
using TaxDev.Files.Checklist;
using main.belritec.BelritecDataFile;
using System.ComponentModel;
using System.Collections.ObjectModel;
using System.Collections.Specialized;

namespace CheckListEditor
{
    public class checklistsChecklistPreviewViewModel
    {
        /// <summary>
        /// PreviewRenderer clears and refills this collection on every render.
        /// </summary>
        public ObservableCollection<System.Windows.Controls.Grid> pages { get; private set; } = new ObservableCollection<System.Windows.Controls.Grid>();

        private PreviewRenderer renderer;

        public checklistsChecklistPreviewViewModel(checklistsChecklist source, PreviewDataFile previewDataFile)
        {
            this.source = source;
            this.previewDataFile = previewDataFile;
            // The renderer must be created after source and previewDataFile are set, because its
            // constructor renders at once and reads both.
            renderer = new PreviewRenderer(this);
            applyChangedEvent(source);
        }

        /// <summary>
        /// Any property change anywhere in the tree triggers a full re-render.
        /// </summary>
        void sourcePropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            renderer.render();
        }

        void sourceItemsChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            renderer.render();
        }

        void applyChangedEvent(ChecklistItem item)
        {
            // The subscription recurses through nested lists, and each list's collection is hooked
            // as well.
            if (item is ChecklistItemList)
            {
                ((ChecklistItemList)item).items.ToList().ForEach(x => applyChangedEvent((ChecklistItem)x));
                ((ChecklistItemList)item).items.CollectionChanged += sourceItemsChanged;
            }
            item.PropertyChanged += sourcePropertyChanged;
        }

        public bool isDeveloper { get; }

        public checklistsChecklist source { get; private set; }

        public string name
        {
            get
            {
                return source.name;
            }
        }

        public string pgname
        {
            get
            {
                return source.pgname;
            }
        }

        public PreviewDataFile previewDataFile { get; set; }
    }


    public class PreviewDataFile
    {
        public PreviewDataFile()
        {

        }

        public PreviewDataFile(DataFile dataFile)
        {
            this.dataFile = dataFile;
        }

        public PreviewDataFile(string dataFilePath)
        {
            dataFile = getDataFile(dataFilePath);
        }

        public static DataFile getSampleDataFile()
        {
            // Builds a sample data file from an embedded resource.
            return new Belritec18DataFile("I", Properties.Resources.CE2CBEB0, "CE2CBEB.DI8");
        }

        public static DataFile getDataFile(string path)
        {
            // The full lowercased path's last character picks the reader: an ending of "6", "7" or
            // "8" chooses the matching class. Any other ending, or a missing file, returns null.
            path = (new System.IO.FileInfo(path)).FullName.ToLower();
            DataFile dataFile = null;
            var year = path.Substring(path.Length - 1);
            if (System.IO.File.Exists(path))
            {
                switch (year)
                {
                    case "6":
                        dataFile = new Belritec16DataFile(path);
                        break;
                    case "7":
                        dataFile = new Belritec17DataFile(path);
                        break;
                    case "8":
                        dataFile = new Belritec18DataFile(path);
                        break;
                }
            }
            return dataFile;
        }

        DataFile _dataFile;
        public DataFile dataFile
        {
            get
            {
                return _dataFile;
            }
            set
            {
                // Assignment, including from the constructors, runs through getDataFileCommon, so
                // the names are filled whenever a file is set.
                _dataFile = getDataFileCommon(value);
            }
        }

        DataFile getDataFileCommon(DataFile dataFile)
        {
            // Only package "i" is parsed; files from other packages are kept but leave id and the
            // names null.
            if (dataFile != null && dataFile.Pacakge.ToLower().Equals("i"))
            {
                try
                {
                    // First throws when there is no screen 48 record. The catch then returns null
                    // and logs, so the renderer skips custom items.
                    var screen48Rec = dataFile.Records.Where(x => x.ScreenNumber == 48).First();
                    // The id is a masked prefix followed by the 4 characters at offset 7.
                    id = "***-**-" + screen48Rec.GetSubString(7, 4).Trim();
                    tpName = screen48Rec.GetSubString(11, 20).Trim() + " " + screen48Rec.GetSubString(31, 1).Trim() + " " + screen48Rec.GetSubString(32, 20).Trim() + " " + screen48Rec.GetSubString(52, 5).Trim();
                    spName = screen48Rec.GetSubString(229, 20).Trim() + " " + screen48Rec.GetSubString(249, 1).Trim() + " " + screen48Rec.GetSubString(250, 20).Trim() + " " + screen48Rec.GetSubString(270, 5).Trim();
                    // The header joins the fields at offsets 11 and 229 with " & ", followed by
                    // the field at offset 32.
                    headerName = screen48Rec.GetSubString(11, 20).Trim() + " & " + screen48Rec.GetSubString(229, 20).Trim() + " " + screen48Rec.GetSubString(32, 20).Trim();
                }
                catch (Exception)
                {
                    dataFile = null;
                    App.addLog("previewerror:an error occured while opening data file");
                }

            }
            return dataFile;
        }

        public string id { get; private set; }

        public string headerName { get; private set; }

        public string tpName { get; private set; }

        public string spName { get; private set; }
    }
}
