/*
 * Exercises the S3 transfer calls of the base class against the S3 endpoint it sets up: the plain
 * batch upload and download, the progress-window versions of both, and presigned URLs. Each test
 * writes local files with MakeFile, sends them under Prefix keys, then checks the Result state of
 * every item and, where files come back, compares bytes. Window tests hand their work to one
 * shared STA thread through OnWindowThread. On that thread a WinForms timer answers dialogs by
 * clicking buttons on every open form that is not the S3Progress window.
 */
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Threading;
using System.Windows.Forms;
using Xunit;

namespace ObroLin.Tests
{
    /// <summary>
    /// xUnit runs test classes that share a named collection one after another, never in parallel.
    /// </summary>
    [Collection("s3rver")]
    public class TransferTests : S3TestBase
    {
        [Fact]
        public void UploadFiles_then_DownloadFiles_gives_the_same_bytes()
        {
            var small = MakeFile("a.pdf", 1000);
            var large = MakeFile("b.bin", 6 * 1024 * 1024); // above the 5 MB part size: multipart
            var up = new List<UploadDownloadFileInfo>
            {
                new UploadDownloadFileInfo { FilePath = small, S3Key = Prefix + "a.pdf" },
                new UploadDownloadFileInfo { FilePath = large, S3Key = Prefix + "b.bin" }
            };
            S3.UploadFiles(up);
            // UploadFiles reports success or failure through each item's Result rather than by
            // throwing.
            Assert.All(up, f => Assert.Equal(TransmissionResultState.SUCCESSFUL, f.Result));

            // Downloads go to a ".back" copy so the originals stay in place for the byte
            // comparison.
            var down = up.Select(f => new UploadDownloadFileInfo { S3Key = f.S3Key, FilePath = f.FilePath + ".back" }).ToList();
            S3.DownloadFiles(down);
            Assert.All(down, f => Assert.Equal(TransmissionResultState.SUCCESSFUL, f.Result));
            Assert.Equal(File.ReadAllBytes(small), File.ReadAllBytes(small + ".back"));
            Assert.Equal(File.ReadAllBytes(large), File.ReadAllBytes(large + ".back"));
        }

        [Fact]
        public void A_failed_file_is_marked_errored_and_the_others_still_go()
        {
            var good = MakeFile("good.txt", 10);
            // Collects, for each retry pass, how many failed files the callback was handed.
            var failedPasses = new List<int>();
            var up = new List<UploadDownloadFileInfo>
            {
                new UploadDownloadFileInfo { FilePath = Path.Combine(LocalDir, "missing.txt"), S3Key = Prefix + "missing.txt" },
                new UploadDownloadFileInfo { FilePath = good, S3Key = Prefix + "good.txt" }
            };
            // With a credentials callback the failed file is tried on up to five passes.
            S3.UploadFiles(up, () => Credentials, errors => failedPasses.Add(errors.Count()));
            Assert.Equal(TransmissionResultState.FAILED, up[0].Result);
            Assert.NotNull(up[0].Exception);
            Assert.Equal(TransmissionResultState.SUCCESSFUL, up[1].Result);
            // Five passes with one error each: only missing.txt fails, and good.txt never appears
            // in an error list.
            Assert.Equal(new[] { 1, 1, 1, 1, 1 }, failedPasses);

            var down = new List<UploadDownloadFileInfo>
            {
                new UploadDownloadFileInfo { S3Key = Prefix + "nothing-here.txt", FilePath = Path.Combine(LocalDir, "x.txt") }
            };
            S3.DownloadFiles(down);
            // A missing key ends in RESULT_FAILURE, not the FAILED state that the failed upload
            // gets.
            Assert.Equal(TransmissionResultState.RESULT_FAILURE, down[0].Result);
            Assert.NotNull(down[0].Exception);
        }

        [Fact]
        public void UploadFiles_of_an_instance_made_with_only_a_bucket_gives_each_file_a_result()
        {
            var up = new List<UploadDownloadFileInfo> { new UploadDownloadFileInfo { FilePath = MakeFile("a.pdf", 10), S3Key = Prefix + "a.pdf" } };
            // Record.Exception returns null when nothing is thrown; any Result other than
            // NOT_STARTED, success or failure, passes.
            Assert.Null(Record.Exception(() => new S3Utilities("securefilepro-dev").UploadFiles(up)));
            Assert.NotEqual(TransmissionResultState.NOT_STARTED, up[0].Result);
        }

        [Fact]
        public void Progress_window_uploads_then_downloads_each_file()
        {
            var paths = new[] { MakeFile("one.pdf", 2000), MakeFile("two.pdf", 3000) };
            var grid = paths.Select(p => new GridProgressData
            {
                FilePath = p, FileName = Path.GetFileName(p), S3Key = Prefix + Path.GetFileName(p), SizeInBytes = new FileInfo(p).Length
            }).ToList();
            // The first credentials are refused, so every upload fails once; the window offers a
            // retry, which is answered Yes, and the second try uses good credentials.
            int calls = 0, retried = 0;
            OnWindowThread(() =>
            {
                // A WinForms timer ticks on the thread whose message loop is running, so it fires
                // during UploadFilePB and can click dialogs shown there.
                using (var answer = new System.Windows.Forms.Timer { Interval = 200 })
                {
                    answer.Tick += (s, e) => ClickYesOnPrompts();
                    answer.Start();
                    // The counter is 1 and then 2 for the first two calls, which get the refused
                    // string; later calls get good credentials. The retry callback adds the number
                    // of failed files it is given.
                    S3.UploadFilePB(grid, () => Interlocked.Increment(ref calls) <= 2 ? "REFUSED||||x||||y" : Credentials, errors => retried += errors.Count());
                }
            });
            // Two files that each fail once give 1 + 1 = 2.
            Assert.Equal(2, retried);
            Assert.All(grid, g => Assert.Equal(TransmissionResultState.DoneSuccessful, g.Result));

            var back = grid.Select(g => new GridProgressData { S3Key = g.S3Key, FileName = g.FileName, FilePath = g.FilePath + ".back" }).ToList();
            OnWindowThread(() => S3.DownLoadFilePB(back, false));
            Assert.All(back, g => Assert.Equal(TransmissionResultState.Success, g.Result));
            foreach (var p in paths)
                Assert.Equal(File.ReadAllBytes(p), File.ReadAllBytes(p + ".back"));
        }

        [Fact]
        public void Progress_window_tells_of_a_download_that_failed()
        {
            var path = MakeFile("here.pdf", 1000);
            S3.UploadFiles(new List<UploadDownloadFileInfo> { new UploadDownloadFileInfo { FilePath = path, S3Key = Prefix + "here.pdf" } });
            // Only here.pdf was uploaded, so gone.pdf has nothing to fetch.
            var back = new[] { "here.pdf", "gone.pdf" }.Select(n => new GridProgressData { S3Key = Prefix + n, FileName = n, FilePath = Path.Combine(LocalDir, n + ".back") }).ToList();
            var titles = new List<string>();
            OnWindowThread(() =>
            {
                using (var answer = new System.Windows.Forms.Timer { Interval = 200 })
                {
                    answer.Tick += (s, e) =>
                    {
                        // ToList takes a snapshot because clicking OK closes the form and changes
                        // OpenForms. Each form seen at a tick is recorded once and then dismissed.
                        foreach (var form in Application.OpenForms.Cast<Form>().Where(f => !(f is S3Progress)).ToList())
                        {
                            titles.Add(form.Text);
                            form.Controls.OfType<Button>().First(b => b.Text.Replace("&", "") == "OK").PerformClick();
                        }
                    };
                    answer.Start();
                    S3.DownLoadFilePB(back);
                }
            });
            Assert.Equal(TransmissionResultState.FAILED, back[1].Result);
            // Across all ticks, exactly one dialog appears, and it has this title.
            Assert.Equal(new[] { "Error Downloading Files" }, titles);
        }

        /// <summary>
        /// The SDK hands every transfer's progress events to one thread of its own and drops them
        /// once 100 wait there. While the window's thread is busy for a moment (here a 6 second
        /// pause), that thread must not wait on the window, or the last event of a file is lost
        /// and a finished upload is counted as errored.
        /// </summary>
        [Fact]
        public void Progress_window_counts_every_file_of_a_busy_upload()
        {
            // Forty files of about 1 MB; the sizes run from 1,000,000 to 1,000,039 bytes, so no
            // two are the same length.
            var grid = Enumerable.Range(0, 40).Select(i => MakeFile("busy" + i + ".bin", 1000000 + i)).Select(p => new GridProgressData
            {
                FilePath = p, FileName = Path.GetFileName(p), S3Key = Prefix + Path.GetFileName(p), SizeInBytes = new FileInfo(p).Length
            }).ToList();
            OnWindowThread(() =>
            {
                using (var busy = new System.Windows.Forms.Timer { Interval = 1500 })
                {
                    // Stopping first makes the 6 second block happen once, 1.5 seconds in, while
                    // the uploads keep running.
                    busy.Tick += (s, e) => { busy.Stop(); Thread.Sleep(6000); };
                    busy.Start();
                    S3.UploadFilePB(grid);
                }
            });
            Assert.All(grid, g => Assert.Equal(TransmissionResultState.SUCCESSFUL, g.Result));
        }

        [Fact]
        public void Progress_window_keeps_apart_a_file_whose_key_is_part_of_an_earlier_one()
        {
            // The key of return.pdf is a leading part of the key of return.pdf.old. Both must end
            // SUCCESSFUL, so progress for one key is never credited to the other.
            var paths = new[] { MakeFile("return.pdf.old", 2000), MakeFile("return.pdf", 3000) };
            var grid = paths.Select(p => new GridProgressData
            {
                FilePath = p, FileName = Path.GetFileName(p), S3Key = Prefix + Path.GetFileName(p), SizeInBytes = new FileInfo(p).Length
            }).ToList();
            OnWindowThread(() => S3.UploadFilePB(grid));
            Assert.All(grid, g => Assert.Equal(TransmissionResultState.SUCCESSFUL, g.Result));
        }

        /// <summary>
        /// Runs a window the way the programs do: on the one STA thread that owns every window
        /// (Mono's WinForms serves a single UI thread), where the window's workers report back
        /// through the WinForms synchronization context. The test runner's own threads carry a
        /// context of their own, which WinForms does not replace.
        /// </summary>
        private static void OnWindowThread(Action action)
        {
            Exception error = null;
            var done = new ManualResetEventSlim();
            // The finally block sets done even when the action throws, so the wait below ends and
            // the error is rethrown on the test thread.
            WindowThread.Value.Add(() => { try { action(); } catch (Exception ex) { error = ex; } finally { done.Set(); } });
            // If the window never closes, the test fails after 60 seconds instead of hanging.
            Assert.True(done.Wait(TimeSpan.FromSeconds(60)), "the progress window did not close");
            if (error != null) throw error;
        }

        /// <summary>
        /// The Lazy is static, so one queue and one thread serve every window test in the process.
        /// Because the thread is a background thread, it does not keep the process alive while it
        /// waits for work.
        /// </summary>
        private static readonly Lazy<BlockingCollection<Action>> WindowThread = new Lazy<BlockingCollection<Action>>(() =>
        {
            var queue = new BlockingCollection<Action>();
            // GetConsumingEnumerable blocks until the next action arrives, so actions run one at a
            // time in the order they were queued.
            var thread = new Thread(() => { foreach (var action in queue.GetConsumingEnumerable()) action(); }) { IsBackground = true };
            thread.SetApartmentState(ApartmentState.STA);
            thread.Start();
            return queue;
        });

        private static void ClickYesOnPrompts()
        {
            // The & is removed because it marks a mnemonic in button text. Only buttons placed
            // directly on a form are searched.
            foreach (var form in Application.OpenForms.Cast<Form>().Where(f => !(f is S3Progress)).ToList())
                foreach (var button in form.Controls.OfType<Button>().Where(b => b.Text.Replace("&", "") == "Yes"))
                    button.PerformClick();
        }

        [Fact]
        public void Presigned_url_downloads_the_key()
        {
            var path = MakeFile("signed.zip", 500);
            S3.UploadFiles(new List<UploadDownloadFileInfo> { new UploadDownloadFileInfo { FilePath = path, S3Key = Prefix + "signed.zip" } });

            // The key is passed with backslashes, and the asserted URL has forward slashes, so the
            // generator converts them.
            var url = S3.GeneratePreSignedURL(Prefix.Replace('/', '\\') + "signed.zip");
            Assert.Contains("/securefilepro-dev/" + Prefix + "signed.zip?", url);
            Assert.Contains("Signature=", url);
            // The SDK writes https into presigned URLs; the stand-in serves plain http.
            var signed = new UriBuilder(url) { Scheme = "http", Port = new Uri(url).Port }.Uri;
            using (var web = new WebClient())
            {
                Assert.Equal(File.ReadAllBytes(path), web.DownloadData(signed));
                // An "attachment" disposition tells the client to save the body as a file rather
                // than display it.
                Assert.Equal("attachment", web.ResponseHeaders["Content-Disposition"]);
            }
        }
    }
}
