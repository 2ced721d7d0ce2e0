using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using SfpPaneHost;
using Xunit;

namespace SfpTests
{
    /// <summary>
    /// Signs in to the running portal stand-in (stubs/SfpPortal; SFP_API_URL or http://127.0.0.1:61372/api/)
    /// as the seeded preparer1 of firm 12345 through the pane stand-in; reaches a form's controls and handlers.
    /// Shared by the CalneLix and GuestExchange tests.
    /// </summary>
    internal static class PaneSession
    {
        public static readonly string Url = Environment.GetEnvironmentVariable("SFP_API_URL") ?? "http://127.0.0.1:61372/api/";
        private const BindingFlags Members = BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public;

        static PaneSession()
        {
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(Path.GetTempPath(), "sfp-tests-" + Guid.NewGuid().ToString("N")));
            if (string.IsNullOrEmpty(Environment.GetEnvironmentVariable("AWS_ENDPOINT_URL_S3")))
                Environment.SetEnvironmentVariable("AWS_ENDPOINT_URL_S3", "http://127.0.0.1:4569");
        }

        public static PaneHost SignIn()
        {
            var host = new PaneHost(Url, "12345", "PREP1");
            Assert.Null(host.SignIn("preparer1", "Secret#1"));
            host.CreateControl();
            return host;
        }

        public static T Field<T>(object form, string name) => (T)form.GetType().GetField(name, Members).GetValue(form);

        public static void Call(object form, string method, params object[] args) => form.GetType().GetMethod(method, Members).Invoke(form, args);

        /// <summary>
        /// Until disposed, acts on each modal window with this caption the code opens (a message box, a
        /// dialog), e.g. pressing its Yes button, as the user would.
        /// </summary>
        public static IDisposable Answer(string caption, Action<Form> act)
        {
            var timer = new Timer { Interval = 50 };
            timer.Tick += (s, e) =>
            {
                Form dialog = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Modal && f.Visible && f.Text == caption);
                if (dialog != null) act(dialog);
            };
            timer.Start();
            return timer;
        }

        /// <summary>Clicks the window's button with this text.</summary>
        public static void Press(Form form, string text)
        {
            Func<Control, System.Collections.Generic.IEnumerable<Control>> all = null;
            all = c => c.Controls.Cast<Control>().SelectMany(x => new[] { x }.Concat(all(x)));
            all(form).OfType<Button>().First(b => b.Text.Replace("&", "") == text).PerformClick();
        }

        public static string Unique(string prefix) => prefix + Guid.NewGuid().ToString("N").Substring(0, 6);
    }
}
