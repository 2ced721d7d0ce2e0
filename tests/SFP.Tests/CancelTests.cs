using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using SFP.controls.Forms;
using Xunit;

namespace SFP.Tests
{
    /// <summary>
    /// Cancel of the "Sending Files" window, run in this process on a window thread of its own.
    /// Every step of the worker opens a dialog over the window (folder list, upload progress), so
    /// its Cancel button can be pressed only between two of them. Here it is pressed while the
    /// first client's folder dialog is open, the question is answered Yes and the folder is then
    /// chosen: the worker sees the request before the first file, so nothing is uploaded, and
    /// that client and every later one are reported as cancelled.
    /// </summary>
    public class CancelTests
    {
        [Fact]
        public void CancelDuringTheUploadMarksTheCurrentAndTheLaterClientsCancelled()
        {
            string dir = Path.Combine(Path.GetTempPath(), "sfp-cancel-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            try
            {
                string clients = "";
                foreach (string last in new[] { "One", "Two", "Three" })
                {
                    string file = Path.Combine(dir, last + ".pdf");
                    File.WriteAllBytes(file, new byte[100]);
                    clients += Install.ClientXml("Kim", last, "kim@client.example", "1234", "ssn" + last, file);
                }
                string xml = Path.Combine(dir, "upload.xml");
                File.WriteAllText(xml, "<FileUpload><Preparer>CANCELPREP</Preparer><Clients>" + clients + "</Clients></FileUpload>");
                Globals globals = Globals.Instance;
                Assert.Equal(ExitCode.Success, globals.ValidateUploadFileInput(xml));
                globals.batchType = BatchType.FileUpload;
                globals.DTFolderPath = dir;
                globals.OutputReportPath = Path.Combine(dir, "report.htm");
                CurrentPortalData.Instance.StorageLocation = "amazon";
                CurrentPortalData.Instance.clientList = new[] { "One", "Two", "Three" }
                    .Select((last, i) => new PortalClient(i + 1, "Kim", last, "kim@client.example", "1234", "ssn" + last, "", last + ", Kim (1234)")).ToList();

                ExitCode exit = ExitCode.Success;
                bool answered = false;
                OnWindowThread(() =>
                {
                    using (var press = new System.Windows.Forms.Timer { Interval = 200 })
                    using (var answer = new System.Windows.Forms.Timer { Interval = 200 })
                    {
                        press.Tick += (s, e) =>
                        {
                            if (!OpenForms().OfType<PortalFolderList>().Any())
                                return;
                            press.Stop();
                            // The open dialog disables the window, so PerformClick would refuse:
                            // the button's Click is raised as a press between two dialogs does.
                            Button cancel = OpenForms().OfType<ProcessUploadFiles>().Single().Controls.OfType<Button>().Single(b => b.Text == "&Cancel");
                            typeof(Control).GetMethod("OnClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(cancel, new object[] { EventArgs.Empty });
                            answered = true;
                        };
                        answer.Tick += (s, e) =>
                        {
                            foreach (Form question in OpenForms())
                                Click(question, "Yes");
                            if (answered)
                                foreach (PortalFolderList folders in OpenForms().OfType<PortalFolderList>())
                                    Click(folders, "Upload");
                        };
                        press.Start();
                        answer.Start();
                        exit = ProcessUploadFiles.Execute();
                    }
                });

                Assert.Equal(ExitCode.UserCancelled, exit);
                Assert.All(globals.fileUploadList, c =>
                {
                    Assert.Equal("Process cancelled by user", c.errorMsg);
                    Assert.DoesNotContain(c.files, f => f.uploaded);
                });
                string report = File.ReadAllText(globals.OutputReportPath);
                Assert.Equal(3, report.Split(new[] { "Process cancelled by user" }, StringSplitOptions.None).Length - 1);
            }
            finally
            {
                Directory.Delete(dir, true);
            }
        }

        private static List<Form> OpenForms() => Application.OpenForms.Cast<Form>().ToList();

        private static void Click(Form form, string text)
        {
            foreach (Button button in form.Controls.OfType<Button>().Where(b => b.Text.Replace("&", "") == text).ToList())
                button.PerformClick();
        }

        /// <summary>Runs the windows on one STA thread, as the program does, and waits for them to end.</summary>
        private static void OnWindowThread(Action action)
        {
            Exception error = null;
            var thread = new Thread(() => { try { action(); } catch (Exception ex) { error = ex; } });
            thread.SetApartmentState(ApartmentState.STA);
            thread.IsBackground = true;
            thread.Start();
            Assert.True(thread.Join(TimeSpan.FromSeconds(60)), "the Sending Files window did not close");
            if (error != null)
                throw error;
        }
    }
}
