/*
 * Helpers that open the Guest Exchange window for a signed-in PaneHost and bring one of its docked
 * tabs to the front. SignIn, Field, Call and Unique pass straight through to PaneSession. Open
 * needs the host that SignIn returned, and Tab then searches the window that Open returned. The
 * assembly attribute below makes every test in this assembly run one at a time.
 */
using System.Linq;
using System.Windows.Forms;
using SfpPaneHost;
using SfpTests;
using WeifenLuo.WinFormsUI.Docking;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace GuestExchange.Tests
{
    /// <summary>Opens the Guest Exchange window for a signed-in pane (PaneSession) and shows one of its tabs.</summary>
    internal static class Host
    {
        public static PaneHost SignIn() => PaneSession.SignIn();
        public static T Field<T>(object form, string name) => PaneSession.Field<T>(form, name);
        public static void Call(object form, string method, params object[] args) => PaneSession.Call(form, method, args);
        public static string Unique(string prefix) => PaneSession.Unique(prefix);

        public static global::GuestExchange.GuestExchange Open(PaneHost host)
        {
            // The window is built from the host's handle, its logged-in user and the host itself.
            var window = new global::GuestExchange.GuestExchange("", host.Handle, host.LoggedInUser, host);
            window.Show();
            // DoEvents drains the queued window messages, so loading and first layout are done
            // before the caller touches any controls.
            Application.DoEvents();
            return window;
        }

        public static T Tab<T>(global::GuestExchange.GuestExchange window) where T : DockContent
        {
            // Single throws unless the window has exactly one DockPanel among its direct children
            // and that panel holds exactly one content of type T, so a missing or duplicated tab
            // fails right here.
            var tab = window.Controls.OfType<DockPanel>().Single().Contents.OfType<T>().Single();
            // After Activate, DoEvents lets the tab switch finish before the tab is returned.
            tab.Activate();
            Application.DoEvents();
            return tab;
        }
    }
}
