// Stand-in for MSDN.Html.Editor (see the .csproj): HtmlEditorControl edits the HTML of a document body.
// With no browser engine the body's HTML is shown and edited as text; HtmlContentsView shows it read-only
// and HtmlContentsEdit makes it editable again.
using System.Windows.Forms;

namespace MSDN.Html.Editor
{
    public class HtmlEditorControl : UserControl
    {
        private readonly TextBox text = new TextBox
        {
            Dock = DockStyle.Fill,
            Multiline = true,
            ScrollBars = ScrollBars.Both,
            AcceptsReturn = true,
            AcceptsTab = true
        };

        public HtmlEditorControl()
        {
            Controls.Add(text);
        }

        /// <summary>The HTML inside the body element.</summary>
        public string BodyHtml
        {
            get => text.Text;
            set => text.Text = value ?? "";
        }

        /// <summary>Whether the body can be edited.</summary>
        public bool ReadOnly => text.ReadOnly;

        /// <summary>Shows the contents read-only.</summary>
        public void HtmlContentsView() => text.ReadOnly = true;

        /// <summary>Lets the user edit the contents.</summary>
        public void HtmlContentsEdit() => text.ReadOnly = false;
    }

    /// <summary>The editor's document type (030 names it in an alias only).</summary>
    public class Document
    {
    }
}
