// Stand-in for WeifenLuo.WinFormsUI.Docking (see the .csproj): the dock states and document styles.
namespace WeifenLuo.WinFormsUI.Docking
{
    /// <summary>Where a content is shown. The names are the ones the layout files of 029 use.</summary>
    public enum DockState
    {
        Unknown = 0,
        Float = 1,
        DockTopAutoHide = 2,
        DockLeftAutoHide = 3,
        DockBottomAutoHide = 4,
        DockRightAutoHide = 5,
        Document = 6,
        DockTop = 7,
        DockLeft = 8,
        DockBottom = 9,
        DockRight = 10,
        Hidden = 11
    }

    /// <summary>How documents are shown. This stand-in shows them as tabs in the panel for every style.</summary>
    public enum DocumentStyle
    {
        DockingMdi = 0,
        DockingWindow = 1,
        DockingSdi = 2,
        SystemMdi = 3
    }
}
