/*
 * Lets the user respond to a failed SFP upload of the last automatic backup, then starts
 * BackupRestore.exe to upload it again. Inside a short-lived domain it reads the log and the
 * settings, then asks for credentials or confirmation depending on the recorded authentication
 * result. It launches the re-upload without waiting for it to finish, and tells the user that the
 * upload runs in the background.
 */
using BackupRestore;
using System;
using System.Diagnostics;
using System.IO;
using System.Windows.Forms;

namespace BackupRestore.DomainWrappers
{
    static public class SFPAuthentication
    {
        static public void DoSFPAuthentication()
        {
            var backupRestoreAppDomain = AppDomain.CreateDomain("sfp auth");
            backupRestoreAppDomain.DoCallBack(() =>
            {
                var log = BackupRestore.AutomaticBackupLog.Deserialize();
                var settings = BackupRestore.BackupSettings.Deserialize();
                // A missing-credentials result opens the credentials window, prefilled with the
                // stored user name. If the window closes with no authenticated user, a prompt asks
                // whether to leave the credentials invalid. Yes abandons the re-upload; No still
                // goes ahead. Any result other than the two checked here goes straight to the
                // re-upload.
                if(log.LastBackupSFPAuthenticationResult == SFP.UserAuthentication.ResultCode.NO_COMPLETE_CREDENTIALS)
                {
                    var credentialsForm = new SFPCredentialsWindow(settings.AutomaticBackupSFPBelritecUserName);
                    credentialsForm.ShowDialog();
                    if(credentialsForm.AuthenticatedUser == null)
                    {
                        var result = MessageBox.Show("SFP credentials were not provided; future attempts to send automatic backups to Secure File Pro may fail.\n\nAre you sure you want to leave the credentials invalid?", "Continue Using Invalid Credentials?", MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                        // This return leaves only the callback, so the domain is still unloaded
                        // afterwards.
                        if (result == DialogResult.Yes)
                            return;
                    }
                }
                else if(log.LastBackupSFPAuthenticationResult == SFP.UserAuthentication.ResultCode.NOT_ENOUGH_SPACE)
                {
                    var result = MessageBox.Show("Sending the automatic backup to SFP previously failed due to there being insufficient space available to the account.  It is recommended that you attempt to free up some space on your SFP account before attempting to send the automatic backup to SFP again.\n\nAre you sure you want to attempt re-uploading the automatic backup at this time?", "Insufficient Space in SFP Account", MessageBoxButtons.YesNo, MessageBoxIcon.Warning);
                    if (result == DialogResult.No)
                        return;
                }
                // Disposing the Process releases only its handle. The started BackupRestore.exe
                // keeps running, and its exit code is not read.
                using(var process = new Process())
                using(var common = new CommonProperties())
                {
                    process.StartInfo.FileName = Path.Combine(common.InitialWorkingDirectory, "BackupRestore.exe");
                    process.StartInfo.Arguments = "FORCE_DATE_TIME REUPLOAD";
                    process.Start();
                }
                
                MessageBox.Show("The backup will be uploaded in the background.\n\nYou will be notified when it completes.", "Upload in Progress...", MessageBoxButtons.OK, MessageBoxIcon.Information);
            });
            AppDomain.Unload(backupRestoreAppDomain);
        }
    }
}
