using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Windows.Forms;

namespace SignaturePadTests
{
  /// <summary>
  /// Test helper: answers the windows a program opens while a test runs (message boxes and
  /// dialogs, which are modal). Every new window's caption is recorded; a handler named for the
  /// caption acts on it once it is ready, from the window's own message loop, and any other window
  /// is closed.
  /// </summary>
  public sealed class Modals : IDisposable
  {
    private readonly System.Windows.Forms.Timer timer = new System.Windows.Forms.Timer { Interval = 50 };
    private readonly HashSet<Form> handled = new HashSet<Form>();
    private readonly Dictionary<string, Tuple<Func<Form, bool>, Action<Form>>> handlers = new Dictionary<string, Tuple<Func<Form, bool>, Action<Form>>>();
    public readonly List<string> Captions = new List<string>();

    public Modals(params Form[] ignore)
    {
      handled.UnionWith(ignore);
      timer.Tick += (s, e) => Answer();
      timer.Start();
    }

    public void Ignore(Form form) => handled.Add(form);

    public Modals On(string caption, Action<Form> handler, Func<Form, bool> ready = null)
    {
      handlers[caption] = Tuple.Create(ready ?? (f => true), handler);
      return this;
    }

    private void Answer()
    {
      foreach (Form form in Application.OpenForms.Cast<Form>().ToList())
      {
        if (handled.Contains(form) || !form.Visible)
          continue;
        if (handlers.TryGetValue(form.Text, out Tuple<Func<Form, bool>, Action<Form>> handler))
        {
          if (!handler.Item1(form))
            continue;
          Answered(form);
          form.BeginInvoke(handler.Item2, form);
        }
        else
        {
          Answered(form);
          form.Close();
        }
      }
    }

    /// <summary>A window shown again once hidden (a dialog the program reuses) is answered again.</summary>
    private void Answered(Form form)
    {
      handled.Add(form);
      Captions.Add(form.Text);
      form.VisibleChanged += (s, e) => { if (!form.Visible) handled.Remove(form); };
    }

    public static void PumpUntil(Func<bool> done, int milliseconds = 10000)
    {
      DateTime end = DateTime.Now.AddMilliseconds(milliseconds);
      while (!done() && DateTime.Now < end)
      {
        Application.DoEvents();
        Thread.Sleep(10);
      }
      Assert(done());
    }

    private static void Assert(bool condition)
    {
      if (!condition)
        throw new TimeoutException("The program did not reach the expected state.");
    }

    public static T Find<T>(Control parent, string name) where T : Control => (T)parent.Controls.Find(name, true).FirstOrDefault();

    public static void Click(Control parent, string name) => Find<Button>(parent, name).PerformClick();

    public void Dispose()
    {
      timer.Stop();
      timer.Dispose();
    }
  }
}
