// Stand-in for WeifenLuo.WinFormsUI.Docking (see the .csproj): the content interface and the
// callback DockPanel.LoadFromXml uses to turn a persist string back into a content.
namespace WeifenLuo.WinFormsUI.Docking
{
    public interface IDockContent
    {
        DockContentHandler DockHandler { get; }
    }

    /// <summary>Returns the content for a persist string of a layout file, or null to leave it out.</summary>
    public delegate IDockContent DeserializeDockContent(string persistString);
}
