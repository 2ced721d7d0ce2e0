using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Xml.Serialization;

namespace BackupRestore
{
    /// <summary>
    /// The backup settings kept in CF\BackupSettings.xml: the automatic backup (on or off, time,
    /// folder, DDM, SFP user, the machine it runs on), the recent manual backup folders (the main
    /// window keeps at most 5), the last restore folder and the custom files and folders to back up.
    /// </summary>
    public class BackupSettings
    {
        public static string SettingsPath
        {
            get { return Path.Combine(CommonOperations.GetSetupFileDirectory(), "BackupSettings.xml"); }
        }

        /// <summary>The folder offered when nothing has been chosen yet: Belritec&lt;yy&gt;Backup on the install's drive.</summary>
        public static string DefaultBackupLocation
        {
            get { return Path.Combine(Path.GetPathRoot(CommonProperties.InitialWorkingDirectory), "Belritec" + CommonProperties.LastTwoOfTaxYear + "Backup"); }
        }

        public bool AutomaticBackupEnabled { get; set; }
        public DateTime AutomaticBackupAt { get; set; } = DateTime.Today.AddHours(23);
        public string AutomaticBackupFSLocation { get; set; }
        public bool AutomaticBackupIncludesDDM { get; set; }
        public string AutomaticBackupSFPBelritecUserName { get; set; }
        public string AutomaticBackupMachineMACAddress { get; set; }

        /// <summary>The recent folders, newest first; the main window's folder list is bound to it and follows its changes.</summary>
        public BindingList<string> BackupFSLocations { get; set; } = new BindingList<string>();
        public string LastRestoreFSPath { get; set; }

        public List<CustomBackupEntry> BackupCustomFiles { get; set; } = new List<CustomBackupEntry>();
        public List<CustomBackupEntry> BackupCustomFolders { get; set; } = new List<CustomBackupEntry>();

        private static readonly XmlSerializer Serializer = new XmlSerializer(typeof(BackupSettings));

        /// <summary>
        /// Reads the settings; a missing file gives the defaults. The folder lists always hold at
        /// least the default folder, so the main window always has one to select.
        /// </summary>
        public static BackupSettings Deserialize()
        {
            BackupSettings settings = null;
            if (File.Exists(SettingsPath))
            {
                using (StreamReader sr = new StreamReader(SettingsPath))
                {
                    settings = Serializer.Deserialize(sr) as BackupSettings;
                }
            }
            if (settings == null)
                settings = new BackupSettings();
            if (settings.BackupFSLocations.Count == 0)
                settings.BackupFSLocations.Add(DefaultBackupLocation);
            if (String.IsNullOrEmpty(settings.AutomaticBackupFSLocation))
                settings.AutomaticBackupFSLocation = DefaultBackupLocation;
            if (String.IsNullOrEmpty(settings.LastRestoreFSPath))
                settings.LastRestoreFSPath = settings.BackupFSLocations[0];
            return settings;
        }

        public static void Serialize(BackupSettings settings)
        {
            using (StreamWriter sw = new StreamWriter(SettingsPath))
            {
                Serializer.Serialize(sw, settings);
            }
        }

        /// <summary>
        /// Starts the automatic backup watcher (BackupRestoreWatcher.exe beside this program). The
        /// watcher reads the saved settings, sets up the daily task and its start-up shortcut, and
        /// runs the backups; the settings must be saved before this is called.
        /// </summary>
        public void EnableAutomaticBackups()
        {
            try
            {
                Process.Start(new ProcessStartInfo(Path.Combine(CommonProperties.InitialWorkingDirectory, "BackupRestoreWatcher.exe"))
                {
                    WorkingDirectory = CommonProperties.InitialWorkingDirectory,
                    UseShellExecute = false
                });
            }
            catch (Exception ex)
            {
                CommonOperations.RecordBackupError(true, ex);
            }
        }
    }
}
