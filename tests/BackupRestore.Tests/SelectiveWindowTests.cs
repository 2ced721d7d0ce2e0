/*
 * Holds the reflection and message-loop helpers the window tests share, together with tests of the
 * selective backup, selective restore and automatic backup settings windows. Private fields and
 * controls are reached by name with Field and Find. Work that fills the windows is awaited with
 * WaitFor, which keeps pumping messages. Closer answers the message boxes and progress windows
 * that open while a button press is blocking. Most tests then read the written archive's manifest,
 * or the saved settings and log, to check what the window did, and KeepSettings restores those two
 * files for tests that change them.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Xunit;

namespace BackupRestore.Tests
{
    /// <summary>
    /// The selective backup and restore windows and the automatic backup settings window, driven
    /// as a user does: pages filtered and checked, then the window's own button, its progress
    /// window closed by a timer once it shows the outcome.
    /// </summary>
    [Collection("install")]
    public class SelectiveWindowTests
    {
        /// <summary>
        /// Walks up the class chain because GetField on a derived type does not return private
        /// fields declared in a base class; the most derived declaration found wins. Throws
        /// MissingFieldException naming the runtime type when no class has the field, and the cast
        /// throws when its type does not fit T.
        /// </summary>
        internal static T Field<T>(object owner, string name)
        {
            for (Type type = owner.GetType(); type != null; type = type.BaseType)
            {
                var field = type.GetField(name, BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance);
                if (field != null)
                    return (T)field.GetValue(owner);
            }
            throw new MissingFieldException(owner.GetType().Name, name);
        }

        /// <summary>
        /// Searches every descendant by control Name and returns the first match. No match throws
        /// IndexOutOfRangeException from the [0].
        /// </summary>
        internal static T Find<T>(Control parent, string name) where T : Control
        {
            return (T)parent.Controls.Find(name, true)[0];
        }

        /// <summary>
        /// Polls every 20 ms while pumping window messages, so UI updates and queued invokes run on
        /// this thread. After the limit, 30 seconds by default, done is evaluated once more, and a
        /// false result fails the test.
        /// </summary>
        internal static void WaitFor(Func<bool> done, int seconds = 30)
        {
            var wait = Stopwatch.StartNew();
            while (!done() && wait.Elapsed < TimeSpan.FromSeconds(seconds))
            {
                Application.DoEvents();
                System.Threading.Thread.Sleep(20);
            }
            Assert.True(done(), "timed out");
        }

        /// <summary>While it lives, closes each open window whose title is one of the given ones.</summary>
        internal static Timer Closer(params string[] titles)
        {
            // A Windows Forms timer ticks on the UI thread, also inside the modal loop of a dialog
            // or message box shown during a blocking PerformClick. That lets a caller's using
            // block close windows its own click opened, and disposing the timer stops it.
            var timer = new Timer { Interval = 200 };
            timer.Tick += (s, e) =>
            {
                // The matches are copied with ToList first, because closing a form removes it from
                // OpenForms during the loop.
                foreach (Form form in Application.OpenForms.Cast<Form>().Where(f => titles.Contains(f.Text)).ToList())
                    form.Close();
            };
            timer.Start();
            return timer;
        }

        /// <summary>
        /// Runs Undo when disposed, so a using block restores files however its body ends.
        /// </summary>
        private class Restorer : IDisposable
        {
            public Action Undo;
            public void Dispose() { Undo(); }
        }

        /// <summary>Puts the saved settings and automatic backup log back when disposed.</summary>
        internal static IDisposable KeepSettings()
        {
            // A null records that the file did not exist; the undo then deletes it instead of
            // writing text back.
            var settings = File.Exists(BackupSettings.SettingsPath) ? File.ReadAllText(BackupSettings.SettingsPath) : null;
            var log = File.Exists(AutomaticBackupLog.LogPath) ? File.ReadAllText(AutomaticBackupLog.LogPath) : null;
            return new Restorer
            {
                Undo = () =>
                {
                    if (settings == null) File.Delete(BackupSettings.SettingsPath); else File.WriteAllText(BackupSettings.SettingsPath, settings);
                    if (log == null) File.Delete(AutomaticBackupLog.LogPath); else File.WriteAllText(AutomaticBackupLog.LogPath, log);
                }
            };
        }

        /// <summary>
        /// DoEvents lets the page change handlers run before the page's controls are used.
        /// </summary>
        private static void ShowPage(SelectiveBackupRestoreBaseWindow window, int index)
        {
            Field<IconNavigator>(window, "pageNavigator").SelectedIndex = index;
            Application.DoEvents();
        }

        private static SelectiveBackupWindow OpenBackupWindow(BackupSpecification spec, BackupSettings settings)
        {
            var window = new SelectiveBackupWindow(spec, settings);
            window.Show();
            // The window counts as ready once it is enabled and its returns list, filled after
            // showing, has at least one item.
            WaitFor(() => window.Enabled && Field<Control>(window, "ReturnDisplay").Controls.Find("returnView", true).Cast<ListView>().Single().Items.Count > 0);
            return window;
        }

        /// <summary>
        /// The closer for the given titles lives only while the click runs.
        /// </summary>
        private static void Click(Form window, string buttonField, params string[] closeTitles)
        {
            using (var closer = Closer(closeTitles))
                Field<Button>(window, buttonField).PerformClick();
        }

        private static string CustomFile(string text)
        {
            // Each call makes its own folder, so the fixed name notes.txt never clashes.
            string path = Path.Combine(SampleInstall.TempFolder(), "notes.txt");
            File.WriteAllText(path, text);
            return path;
        }

        [Fact]
        public void SelectiveBackup_BacksUpOnlyTheItemsPickedOnThePages()
        {
            using (KeepSettings())
                BackUpPickedItems();
        }

        private static void BackUpPickedItems()
        {
            string notes = CustomFile("custom notes");
            var settings = BackupSettings.Deserialize();
            settings.BackupCustomFiles = new List<CustomBackupEntry> { new CustomBackupEntry { Source = notes } };
            var spec = new BackupSpecification { BackupFSDestination = SampleInstall.TempFolder() };

            using (var window = OpenBackupWindow(spec, settings))
            {
                Field<RadioButton>(window, "customRadio").Checked = true;

                // Returns: the id filter leaves one, Select All checks it.
                ShowPage(window, 1);
                // Custom mode is on, so only what is checked on the pages is backed up.
                var returns = Field<Control>(window, "ReturnDisplay");
                Find<CheckBox>(returns, "returnIdCheck").Checked = true;
                // The id filter leaves only return 123456789, whose id contains 1234.
                Find<TextBox>(returns, "returnIdText").Text = "1234";
                var returnView = Find<ListView>(returns, "returnView");
                WaitFor(() => window.Enabled && returnView.Items.Count == 1);
                Find<Button>(returns, "selectAllButton").PerformClick();

                ShowPage(window, 2);
                var setupView = Find<ListView>(Field<Control>(window, "SetupFilesDisplay"), "fileView");
                // Exactly one listed setup file must be of type APP_CONFIG, or Single throws.
                setupView.Items.Cast<ListViewItem>().Single(i => ((SetupFile)i.Tag).Type == SetupFileType.APP_CONFIG).Checked = true;

                // Custom items: the listed file is checked and given a description.
                ShowPage(window, 4);
                var filesView = Find<ListView>(Field<Control>(window, "CustomItemsDisplay"), "filesView");
                filesView.Items[0].Checked = true;
                // OnAfterLabelEdit is protected, so it is invoked by reflection as if the user had
                // renamed the first item to My notes.
                typeof(ListView).GetMethod("OnAfterLabelEdit", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(filesView, new object[] { new LabelEditEventArgs(0, "My notes") });
                Field<TextBox>(window, "descriptionText").Text = "Picked items";

                // Backup Finished or Backup Failed! is closed by the timer; the window must then
                // close with OK.
                Click(window, "backupButton", "Backup Finished", "Backup Failed!");
                Assert.Equal(DialogResult.OK, window.DialogResult);
            }

            var manifest = BackupSpecification.ExtractAndDeserialize(spec.ZipFilePath);
            Assert.Equal("Picked items", manifest.BackupDescription);
            // Only the filtered return, one setup file and no system files end up in the manifest.
            Assert.Equal(new[] { "123456789" }, manifest.BackupReturns.Select(r => r.Id));
            Assert.Equal(SetupFileType.APP_CONFIG, manifest.BackupSetupFiles.Single().Type);
            Assert.Empty(manifest.BackupSystemFiles);
            Assert.Equal("My notes", manifest.BackupCustomFiles.Single().Description);
            // The edited description is kept both in the manifest and in the saved settings'
            // custom file entry.
            Assert.Equal("My notes", BackupSettings.Deserialize().BackupCustomFiles.Single().Description);
            string extracted = SampleInstall.TempFolder();
            SevenZipOperations.ExtractItems(false, false, spec.ZipFilePath, "*", extracted);
            // The custom file is stored under CustomFiles in the archive.
            Assert.Equal("custom notes", File.ReadAllText(Path.Combine(extracted, "CustomFiles", "notes.txt")));
            Assert.False(Directory.Exists(Path.Combine(extracted, "5")));
        }

        [Fact]
        public void BackupEverything_ChecksAllItemsAndBacksThemUp()
        {
            var spec = new BackupSpecification { BackupFSDestination = SampleInstall.TempFolder() };
            var settings = BackupSettings.Deserialize();
            // Custom files and folders are cleared so the window lists only returns, setup and
            // system files.
            settings.BackupCustomFiles.Clear();
            settings.BackupCustomFolders.Clear();
            using (var window = OpenBackupWindow(spec, settings))
            {
                Click(window, "backupButton", "Backup Finished", "Backup Failed!");
                // Everything mode checks every item: one node per return, 2 in all, and one per
                // listed setup file.
                Assert.Equal(2, Field<TreeNode>(window, "ReturnsNode").Nodes.Count);
                Assert.Equal(Field<SelectiveBackupRestoreComponents.SetupFilesControl>(window, "SetupFilesDisplay").AllFiles.Count, Field<TreeNode>(window, "SetupFilesNode").Nodes.Count);
            }
            var manifest = BackupSpecification.ExtractAndDeserialize(spec.ZipFilePath);
            Assert.Equal(2, manifest.BackupReturns.Count);
            Assert.Contains(manifest.BackupSystemFiles, f => f.Type == SystemFileType.EF);
        }

        [Fact]
        public void BackupEverything_KeepsOneNodeForAReturnCheckedBefore()
        {
            var spec = new BackupSpecification { BackupFSDestination = SampleInstall.TempFolder() };
            var settings = BackupSettings.Deserialize();
            settings.BackupCustomFiles.Clear();
            settings.BackupCustomFolders.Clear();
            using (var window = OpenBackupWindow(spec, settings))
            {
                Field<RadioButton>(window, "customRadio").Checked = true;
                ShowPage(window, 1);
                // A return checked in custom mode must still give 2 return nodes, not 3, after
                // switching to everything mode.
                Find<ListView>(Field<Control>(window, "ReturnDisplay"), "returnView").Items[0].Checked = true;
                Field<RadioButton>(window, "everythingRadio").Checked = true;
                Click(window, "backupButton", "Backup Finished", "Backup Failed!");
                Assert.Equal(2, Field<TreeNode>(window, "ReturnsNode").Nodes.Count);
            }
        }

        [Fact]
        public void AllFilesPage_AnItemUncheckedAtOnceIsNotSelected()
        {
            using (var window = OpenBackupWindow(new BackupSpecification { BackupFSDestination = SampleInstall.TempFolder() }, BackupSettings.Deserialize()))
            {
                Field<RadioButton>(window, "customRadio").Checked = true;
                var allView = Find<ListView>(Field<Control>(window, "AllFilesDisplay"), "fileView");
                WaitFor(() => allView.Items.Cast<ListViewItem>().Any(i => i.Tag is SetupFile));
                var item = allView.Items.Cast<ListViewItem>().First(i => i.Tag is SetupFile);
                // Checking and unchecking the same item straight away must leave no setup file
                // node.
                item.Checked = true;
                item.Checked = false;
                Assert.Empty(Field<TreeNode>(window, "SetupFilesNode").Nodes);
            }
        }

        [Fact]
        public void SetupFilesPage_SortsByDateUnderADayFirstCulture()
        {
            string firm = SampleInstall.Root + "/CF/TAXFIRM";
            DateTime saved = File.GetLastWriteTime(firm);
            var culture = System.Threading.Thread.CurrentThread.CurrentCulture;
            // Day 15 is not a valid month, so under en-GB, where it shows as 15/03/2019, text read
            // month first could not give this date.
            File.SetLastWriteTime(firm, new DateTime(2019, 3, 15, 9, 0, 0));
            try
            {
                using (var window = OpenBackupWindow(new BackupSpecification { BackupFSDestination = SampleInstall.TempFolder() }, BackupSettings.Deserialize()))
                {
                    ShowPage(window, 2);
                    var setupView = Find<ListView>(Field<Control>(window, "SetupFilesDisplay"), "fileView");
                    // The culture is switched after the list is filled and before the click on
                    // column 2, so the sort runs under en-GB; it is put back in finally with the
                    // file time.
                    System.Threading.Thread.CurrentThread.CurrentCulture = new System.Globalization.CultureInfo("en-GB");
                    typeof(ListView).GetMethod("OnColumnClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(setupView, new object[] { new ColumnClickEventArgs(2) });
                    var dates = setupView.Items.Cast<ListViewItem>().Select(i => ((SetupFile)i.Tag).LastModifiedDate).ToList();
                    // The listed dates must be in ascending order of their actual DateTime values.
                    Assert.Equal(dates.OrderBy(d => d), dates);
                    Assert.Contains(new DateTime(2019, 3, 15, 9, 0, 0), dates);
                }
            }
            finally
            {
                System.Threading.Thread.CurrentThread.CurrentCulture = culture;
                File.SetLastWriteTime(firm, saved);
            }
        }

        [Fact]
        public void SelectiveBackup_WithNothingPicked_WritesNoBackup()
        {
            var spec = new BackupSpecification { BackupFSDestination = SampleInstall.TempFolder() };
            using (var window = OpenBackupWindow(spec, BackupSettings.Deserialize()))
            {
                Field<RadioButton>(window, "customRadio").Checked = true;
                // With nothing checked, the click brings up Nothing Selected, the window stays
                // open, and the destination folder must stay empty.
                Click(window, "backupButton", "Nothing Selected");
                Assert.True(window.Visible);
            }
            Assert.Empty(Directory.GetFiles(spec.BackupFSDestination));
        }

        [Fact]
        public void SelectiveRestore_RestoresCheckedItems_AndCustomFileToAnotherFolder()
        {
            string notes = CustomFile("first");
            var backup = BackupTests.ManualFullBackup(SampleInstall.TempFolder());
            // The custom file goes into the archive with a description, holding the text first.
            backup.BackupCustomFiles.Add(new CustomBackupEntry { Source = notes, Description = "notes" });
            BackupTests.Run(backup);
            string returnText = File.ReadAllText(BackupTests.ReturnFile);
            string firm = SampleInstall.Root + "/CF/TAXFIRM";
            string firmText = File.ReadAllText(firm);
            File.WriteAllText(BackupTests.ReturnFile, "damaged");
            // The firm file and the notes are changed. The firm file is left unchecked and the
            // notes are sent elsewhere, so their changed text must survive the restore.
            File.WriteAllText(firm, "changed since");
            File.WriteAllText(notes, "changed since");
            string elsewhere = SampleInstall.TempFolder();

            var manifest = BackupSpecification.ExtractAndDeserialize(backup.ZipFilePath);
            manifest.ZipFilePath = backup.ZipFilePath;
            try
            {
                using (var window = new SelectiveRestoreWindow(manifest, null))
                {
                    window.Show();
                    Application.DoEvents();
                    Field<RadioButton>(window, "customRadio").Checked = true;
                    ShowPage(window, 1);
                    var returnView = Find<ListView>(Field<Control>(window, "ReturnDisplay"), "returnView");
                    WaitFor(() => window.Enabled && returnView.Items.Count == 2);
                    returnView.Items.Cast<ListViewItem>().Single(i => ((BackupReturn)i.Tag).Id == "123456789").Checked = true;
                    ShowPage(window, 4);
                    var filesView = Find<ListView>(Field<Control>(window, "CustomItemsDisplay"), "filesView");
                    ((CustomBackupEntry)filesView.Items[0].Tag).RestoreToPath = elsewhere;
                    // The custom file is redirected to another folder before it is checked, so the
                    // copy there holds first while the original keeps changed since.
                    filesView.Items[0].Checked = true;

                    Click(window, "restoreButton", "Restore Finished", "Restore Failed!");
                    Assert.Equal(DialogResult.OK, window.DialogResult);
                }
                Assert.Equal(returnText, File.ReadAllText(BackupTests.ReturnFile));
                Assert.Equal("first", File.ReadAllText(Path.Combine(elsewhere, "notes.txt")));
                Assert.Equal("changed since", File.ReadAllText(notes));
                // TAXFIRM was not checked, so it keeps the text written after the backup.
                Assert.Equal("changed since", File.ReadAllText(firm));
            }
            finally
            {
                File.WriteAllText(BackupTests.ReturnFile, returnText);
                File.WriteAllText(firm, firmText);
            }
        }

        [Fact]
        public void RestoreWindow_NotInInstallFilter_WithNoDataFolder_ReportsAndFreesTheWindow()
        {
            var backup = BackupTests.ManualFullBackup(SampleInstall.TempFolder());
            BackupTests.Run(backup);
            var manifest = BackupSpecification.ExtractAndDeserialize(backup.ZipFilePath);
            manifest.ZipFilePath = backup.ZipFilePath;
            string data = SampleInstall.Root + "/DATA";
            using (var window = new SelectiveRestoreWindow(manifest, null))
            {
                window.Show();
                Application.DoEvents();
                Field<RadioButton>(window, "customRadio").Checked = true;
                ShowPage(window, 1);
                var returns = Field<Control>(window, "ReturnDisplay");
                var returnView = Find<ListView>(returns, "returnView");
                WaitFor(() => window.Enabled && returnView.Items.Count == 2);
                // Restoring onto an install that has no returns folder yet: listing the installed
                // returns fails.
                Directory.Move(data, data + "-away");
                // Moving DATA away is undone in finally, so the install is whole again even when a
                // check fails.
                try
                {
                    using (var closer = Closer("Unable to Filter Returns"))
                    {
                        // Turning the filter on runs the listing. Its failure appears in Unable to
                        // Filter Returns, which the timer closes, and the window must become
                        // enabled again.
                        Find<CheckBox>(returns, "notInInstallCheck").Checked = true;
                        WaitFor(() => window.Enabled);
                    }
                    returnView.Items[0].Checked = true;
                    Application.DoEvents();
                    // Checking a return afterwards still adds exactly one node, so the window was
                    // left working.
                    Assert.Single(Field<TreeNode>(window, "ReturnsNode").Nodes);
                }
                finally
                {
                    Directory.Move(data + "-away", data);
                }
            }
        }

        [Fact]
        public void RestoreWindow_RefusesABackupWhoseFileIsGone()
        {
            var manifest = new BackupSpecification { BackupDescription = "gone", ZipFilePath = Path.Combine(SampleInstall.TempFolder(), "D19_DB_missing.7z") };
            // The archive path does not exist; showing the window must throw
            // FileNotFoundException.
            using (var window = new SelectiveRestoreWindow(manifest, null))
                Assert.Throws<FileNotFoundException>(() => window.ShowDialog());
        }

        [Fact]
        public void AutomaticBackupSettings_AreSavedAndANewFolderStartsANewChain()
        {
            using (KeepSettings())
                SaveSettingsThroughTheWindow();
        }

        private static void SaveSettingsThroughTheWindow()
        {
            var settings = BackupSettings.Deserialize();
            // No SFP user and no DDM are saved first, so the values checked after saving come from
            // the window.
            settings.AutomaticBackupSFPBelritecUserName = null;
            settings.AutomaticBackupIncludesDDM = false;
            BackupSettings.Serialize(settings);
            var log = AutomaticBackupLog.Deserialize();
            // The log claims a full backup was just made, so the last check shows that saving a
            // new folder cleared it.
            log.LastFullBackupDateTime = DateTime.Now;
            AutomaticBackupLog.Serialize(log);
            string folder = SampleInstall.TempFolder();

            using (var window = new AutoBackupSettingsWindow(settings, log))
            {
                window.Show();
                // Only the picker's time of day is checked after saving: 6:15.
                Field<DateTimePicker>(window, "timePicker").Value = DateTime.Today.AddHours(6).AddMinutes(15);
                Field<TextBox>(window, "locationText").Text = folder;
                Field<CheckBox>(window, "includeDDMCheck").Checked = true;
                Field<Button>(window, "saveButton").PerformClick();
                Assert.Equal(DialogResult.OK, window.DialogResult);
            }

            var saved = BackupSettings.Deserialize();
            Assert.Equal(new TimeSpan(6, 15, 0), saved.AutomaticBackupAt.TimeOfDay);
            Assert.Equal(folder, saved.AutomaticBackupFSLocation);
            Assert.True(saved.AutomaticBackupIncludesDDM);
            Assert.Null(saved.AutomaticBackupSFPBelritecUserName);
            // A null last full backup time means the next automatic backup has no full backup to
            // follow.
            Assert.Null(AutomaticBackupLog.Deserialize().LastFullBackupDateTime);
        }

        [Fact]
        public void AutomaticBackupSettings_RefuseAFolderThatCannotBeMade()
        {
            var settings = BackupSettings.Deserialize();
            string before = settings.AutomaticBackupFSLocation;
            string file = Path.Combine(SampleInstall.TempFolder(), "a-file");
            // A path below an existing file cannot be made as a folder.
            File.WriteAllText(file, "");
            using (var window = new AutoBackupSettingsWindow(settings, AutomaticBackupLog.Deserialize()))
            {
                window.Show();
                // Saving brings up Invalid Backup Location, closed by the timer, and the window
                // does not close with OK.
                Field<TextBox>(window, "locationText").Text = Path.Combine(file, "sub");
                Click(window, "saveButton", "Invalid Backup Location");
                Assert.NotEqual(DialogResult.OK, window.DialogResult);
            }
            // The saved location is unchanged after the refused save.
            Assert.Equal(before, BackupSettings.Deserialize().AutomaticBackupFSLocation);
        }
    }
}
