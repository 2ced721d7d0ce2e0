/*
 * Builds a fixed docking layout as an XML string, line by line, with no input and no file access,
 * so every call returns the same text. The document lists four content forms, groups them into
 * three panes by RefID, and places each pane in a dock window, again by RefID. The ID
 * cross-references between these sections must stay consistent whenever any entry is edited.
 */
using System.Text;

namespace LanraFen
{
  public partial class ApplicationState
  {
    /// <summary>
    /// Static, so it can be called before any ApplicationState instance exists; each call allocates
    /// a new builder and a new string.
    /// </summary>
    public static string LoadXML()
    {
      StringBuilder sb = new StringBuilder();

      sb.AppendLine("<!--DockPanel configuration file. Author: Weifen Luo, all rights reserved.-->");
      sb.AppendLine("<!--!!! AUTOMATICALLY GENERATED FILE. DO NOT MODIFY !!!-->");
      // ActivePane="2" points at the DockLeft pane below, and ActiveDocumentPane="1" points at the
      // Document pane that holds content 1.
      sb.AppendLine("<DockPanel FormatVersion=\"1.0\" DockLeftPortion=\"0.224528820148749\" DockRightPortion=\"0.25\" DockTopPortion=\"0.183934890507804\" DockBottomPortion=\"0.25\" ActiveDocumentPane=\"1\" ActivePane=\"2\">");
      sb.AppendLine("  <Contents Count=\"4\">");
      // Content IDs 0 to 3 are what the panes' RefID attributes refer to; each Count attribute
      // matches its number of child elements and must be updated along with them.
      sb.AppendLine("    <Content ID=\"0\" PersistString=\"CyveVan.FrmTopMenu\" AutoHidePortion=\"0.160023170568687\" IsHidden=\"False\" IsFloat=\"False\" />");
      sb.AppendLine("    <Content ID=\"1\" PersistString=\"CyveVan.FrmListView\" AutoHidePortion=\"0.25\" IsHidden=\"False\" IsFloat=\"False\" />");
      sb.AppendLine("    <Content ID=\"2\" PersistString=\"CyveVan.FrmTreeView\" AutoHidePortion=\"0.224528820148749\" IsHidden=\"False\" IsFloat=\"False\" />");
      sb.AppendLine("    <Content ID=\"3\" PersistString=\"CyveVan.FrmSearchArchive\" AutoHidePortion=\"0.224528820148749\" IsHidden=\"False\" IsFloat=\"False\" />");
      sb.AppendLine("  </Contents>");
      sb.AppendLine("  <Panes Count=\"3\">");
      sb.AppendLine("    <Pane ID=\"0\" DockState=\"DockTop\" ActiveContent=\"0\">");
      sb.AppendLine("      <Contents Count=\"1\">");
      sb.AppendLine("        <Content ID=\"0\" RefID=\"0\" />");
      sb.AppendLine("      </Contents>");
      sb.AppendLine("    </Pane>");
      sb.AppendLine("    <Pane ID=\"1\" DockState=\"Document\" ActiveContent=\"1\">");
      sb.AppendLine("      <Contents Count=\"1\">");
      sb.AppendLine("        <Content ID=\"0\" RefID=\"1\" />");
      sb.AppendLine("      </Contents>");
      sb.AppendLine("    </Pane>");
      // This pane holds contents 2 and 3, and ActiveContent="3" selects the
      // CyveVan.FrmSearchArchive entry as its active content.
      sb.AppendLine("    <Pane ID=\"2\" DockState=\"DockLeft\" ActiveContent=\"3\">");
      sb.AppendLine("      <Contents Count=\"2\">");
      sb.AppendLine("        <Content ID=\"0\" RefID=\"2\" />");
      sb.AppendLine("        <Content ID=\"1\" RefID=\"3\" />");
      sb.AppendLine("      </Contents>");
      sb.AppendLine("    </Pane>");
      sb.AppendLine("  </Panes>");
      // Each NestedPanes RefID names a pane ID from the Panes section; for example, DockWindow 1
      // (DockLeft) holds pane 2, whose DockState is also DockLeft.
      sb.AppendLine("  <DockWindows>");
      sb.AppendLine("    <DockWindow ID=\"0\" DockState=\"Document\" ZOrderIndex=\"1\">");
      sb.AppendLine("      <NestedPanes Count=\"1\">");
      sb.AppendLine("        <Pane ID=\"0\" RefID=\"1\" PrevPane=\"-1\" Alignment=\"Right\" Proportion=\"0.5\" />");
      sb.AppendLine("      </NestedPanes>");
      sb.AppendLine("   </DockWindow>");
      sb.AppendLine("    <DockWindow ID=\"1\" DockState=\"DockLeft\" ZOrderIndex=\"2\">");
      sb.AppendLine("      <NestedPanes Count=\"1\">");
      sb.AppendLine("        <Pane ID=\"0\" RefID=\"2\" PrevPane=\"-1\" Alignment=\"Bottom\" Proportion=\"0.5\" />");
      sb.AppendLine("      </NestedPanes>");
      sb.AppendLine("    </DockWindow>");
      // The right and bottom dock windows declare zero nested panes, and FloatWindows declares
      // none, so no content is placed in them.
      sb.AppendLine("    <DockWindow ID=\"2\" DockState=\"DockRight\" ZOrderIndex=\"3\">");
      sb.AppendLine("      <NestedPanes Count=\"0\" />");
      sb.AppendLine("    </DockWindow>");
      sb.AppendLine("    <DockWindow ID=\"3\" DockState=\"DockTop\" ZOrderIndex=\"4\">");
      sb.AppendLine("      <NestedPanes Count=\"1\">");
      sb.AppendLine("        <Pane ID=\"0\" RefID=\"0\" PrevPane=\"-1\" Alignment=\"Right\" Proportion=\"0.5\" />");
      sb.AppendLine("      </NestedPanes>");
      sb.AppendLine("    </DockWindow>");
      sb.AppendLine("    <DockWindow ID=\"4\" DockState=\"DockBottom\" ZOrderIndex=\"5\">");
      sb.AppendLine("      <NestedPanes Count=\"0\" />");
      sb.AppendLine("    </DockWindow>");
      sb.AppendLine("  </DockWindows>");
      sb.AppendLine("  <FloatWindows Count=\"0\" />");
      sb.AppendLine("</DockPanel>");

      return sb.ToString();
    }
  }
}
