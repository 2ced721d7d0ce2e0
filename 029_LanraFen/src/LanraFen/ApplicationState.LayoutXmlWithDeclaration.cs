/*
 * Builds one fixed dock layout as XML text and returns it. Each element line is appended to a
 * StringBuilder in document order, and the joined text is returned. The layout lists five contents
 * by ID, then five panes that point back at those contents through RefID, then dock windows and
 * one float window that point at panes through RefID. Nothing is read from state or from the
 * parameter, so every call within a run returns the same text.
 */
namespace LanraFen
{/// <summary>This class manages global application state.</summary>
    public partial class ApplicationState
    {/// <summary>Builds the default dockPanel configuration XML.</summary>
     /// <param name="bSfp">Not used by the layout.</param>
     /// <returns>The dockPanel configuration as XML text.</returns>
        public static string LoadXML(bool bSfp)
        {
            System.Text.StringBuilder sb = new System.Text.StringBuilder();
            string strXML = @"";
            // The declaration names utf-16, which matches the in-memory .NET string returned here;
            // if the text is later saved with another encoding, the declaration no longer
            // describes the bytes.
            strXML = @"<?xml version=""1.0"" encoding=""utf-16""?>";
            sb.AppendLine(strXML);
            strXML = @"<!--DockPanel configuration file. Author: Weifen Luo, all rights reserved.-->";
            sb.AppendLine(strXML);
            strXML = @"<!--!!! AUTOMATICALLY GENERATED FILE. DO NOT MODIFY !!!-->";
            sb.AppendLine(strXML);

            // ActiveDocumentPane 1 and ActivePane 4 are pane IDs from the Panes section below:
            // pane 1 is the Document pane and pane 4 the DockBottom pane. DockTopPortion is
            // written as 78, while the left, right and bottom portions are fractions below 1.
            strXML = @"<DockPanel FormatVersion=""1.0"" DockLeftPortion=""0.224528820148749"" DockRightPortion=""0.25"" DockTopPortion=""78"" " +
                @"DockBottomPortion=""0.350567759010761"" ActiveDocumentPane=""1"" ActivePane=""4"">";
            sb.AppendLine(strXML);

            // Count must equal the number of Content children, and the IDs here are what every
            // RefID in the Panes section points to, so adding or removing a Content line means
            // updating both.
            strXML = @"  <Contents Count=""5"">";
            sb.AppendLine(strXML);

            strXML = @"    <Content ID=""0"" PersistString=""CyveVan.FrmTopMenu"" AutoHidePortion=""80"" IsHidden=""False"" IsFloat=""False"" />";
            sb.AppendLine(strXML);

            // Content 1 has AutoHidePortion 0.25, equal to DockRightPortion; contents 2 and 3
            // repeat the DockLeftPortion value 0.224528820148749, and content 4 repeats the
            // DockBottomPortion value 0.350567759010761.
            strXML = @"    <Content ID=""1"" PersistString=""CyveVan.FrmListView"" AutoHidePortion=""0.25"" IsHidden=""False"" IsFloat=""False"" />";
            sb.AppendLine(strXML);

            strXML = @"    <Content ID=""2"" PersistString=""CyveVan.FrmTreeView"" AutoHidePortion=""0.224528820148749"" IsHidden=""False"" IsFloat=""False"" />";
            sb.AppendLine(strXML);

            strXML = @"    <Content ID=""3"" PersistString=""CyveVan.FrmSearchArchive"" AutoHidePortion=""0.224528820148749"" IsHidden=""False"" IsFloat=""False"" />";
            sb.AppendLine(strXML);

            // Content 4 is the only content referenced by two panes: pane 3, which floats, and
            // pane 4, which docks at the bottom.
            strXML = @"    <Content ID=""4"" PersistString=""CyveVan.FrmSFPInterface"" AutoHidePortion=""0.350567759010761"" IsHidden=""False"" IsFloat=""False"" />";
            sb.AppendLine(strXML);


            strXML = @"  </Contents>";
            sb.AppendLine(strXML);
            // Each Pane lists its contents by RefID to a Content ID above, and ActiveContent names
            // one of those Content IDs; for example, pane 2 holds contents 2 and 3 and marks 2
            // active.
            strXML = @"  <Panes Count=""5"">";
            sb.AppendLine(strXML);

            strXML = @"    <Pane ID=""0"" DockState=""DockTop"" ActiveContent=""0"">";
            sb.AppendLine(strXML);

            strXML = @"      <Contents Count=""1"">";
            sb.AppendLine(strXML);
            strXML = @"        <Content ID=""0"" RefID=""0"" />";
            sb.AppendLine(strXML);
            strXML = @"      </Contents>";
            sb.AppendLine(strXML);

            strXML = @"    </Pane>";
            sb.AppendLine(strXML);
            strXML = @"    <Pane ID=""1"" DockState=""Document"" ActiveContent=""1"">";
            sb.AppendLine(strXML);

            strXML = @"      <Contents Count=""1"">";
            sb.AppendLine(strXML);
            strXML = @"        <Content ID=""0"" RefID=""1"" />";
            sb.AppendLine(strXML);
            strXML = @"      </Contents>";
            sb.AppendLine(strXML);

            strXML = @"    </Pane>";
            sb.AppendLine(strXML);
            strXML = @"    <Pane ID=""2"" DockState=""DockLeft"" ActiveContent=""2"">";
            sb.AppendLine(strXML);

            strXML = @"      <Contents Count=""2"">";
            sb.AppendLine(strXML);
            strXML = @"        <Content ID=""0"" RefID=""2"" />";
            sb.AppendLine(strXML);
            strXML = @"        <Content ID=""1"" RefID=""3"" />";
            sb.AppendLine(strXML);
            strXML = @"      </Contents>";
            sb.AppendLine(strXML);

            strXML = @"    </Pane>";
            sb.AppendLine(strXML);
            // Pane 3 lists content 4 but has ActiveContent -1, so no content is marked active in
            // it; no dock window below nests pane 3, only the float window does.
            strXML = @"    <Pane ID=""3"" DockState=""Float"" ActiveContent=""-1"">";
            sb.AppendLine(strXML);

            strXML = @"      <Contents Count=""1"">";
            sb.AppendLine(strXML);
            strXML = @"        <Content ID=""0"" RefID=""4"" />";
            sb.AppendLine(strXML);
            strXML = @"      </Contents>";
            sb.AppendLine(strXML);

            strXML = @"    </Pane>";
            sb.AppendLine(strXML);
            strXML = @"    <Pane ID=""4"" DockState=""DockBottom"" ActiveContent=""4"">";
            sb.AppendLine(strXML);

            strXML = @"      <Contents Count=""1"">";
            sb.AppendLine(strXML);
            strXML = @"        <Content ID=""0"" RefID=""4"" />";
            sb.AppendLine(strXML);
            strXML = @"      </Contents>";
            sb.AppendLine(strXML);

            strXML = @"    </Pane>";
            sb.AppendLine(strXML);
            strXML = @"  </Panes>";
            sb.AppendLine(strXML);

            // Dock windows nest panes by RefID to pane IDs; their ZOrderIndex values 1 to 5,
            // together with the float window's 0, give each window a distinct position.
            strXML = @"  <DockWindows>";
            sb.AppendLine(strXML);
            strXML = @"    <DockWindow ID=""0"" DockState=""Document"" ZOrderIndex=""1"">";
            sb.AppendLine(strXML);

            strXML = @"      <NestedPanes Count=""1"">";
            sb.AppendLine(strXML);
            // PrevPane -1 appears on every nested pane in this layout, each being the only pane in
            // its list.
            strXML = @"        <Pane ID=""0"" RefID=""1"" PrevPane=""-1"" Alignment=""Right"" Proportion=""0.5"" />";
            sb.AppendLine(strXML);
            strXML = @"      </NestedPanes>";
            sb.AppendLine(strXML);

            strXML = @"    </DockWindow>";
            sb.AppendLine(strXML);
            strXML = @"    <DockWindow ID=""1"" DockState=""DockLeft"" ZOrderIndex=""3"">";
            sb.AppendLine(strXML);

            strXML = @"      <NestedPanes Count=""1"">";
            sb.AppendLine(strXML);
            strXML = @"        <Pane ID=""0"" RefID=""2"" PrevPane=""-1"" Alignment=""Bottom"" Proportion=""0.5"" />";
            sb.AppendLine(strXML);
            strXML = @"      </NestedPanes>";
            sb.AppendLine(strXML);

            strXML = @"    </DockWindow>";
            sb.AppendLine(strXML);
            strXML = @"    <DockWindow ID=""2"" DockState=""DockRight"" ZOrderIndex=""4"">";
            sb.AppendLine(strXML);

            // The right dock window holds no panes, so its NestedPanes element is written empty
            // with Count 0 rather than left out.
            strXML = @"      <NestedPanes Count=""0"" />";
            sb.AppendLine(strXML);

            strXML = @"    </DockWindow>";
            sb.AppendLine(strXML);
            strXML = @"    <DockWindow ID=""3"" DockState=""DockTop"" ZOrderIndex=""5"">";
            sb.AppendLine(strXML);

            strXML = @"      <NestedPanes Count=""1"">";
            sb.AppendLine(strXML);
            strXML = @"        <Pane ID=""0"" RefID=""0"" PrevPane=""-1"" Alignment=""Right"" Proportion=""0.5"" />";
            sb.AppendLine(strXML);
            strXML = @"      </NestedPanes>";
            sb.AppendLine(strXML);

            strXML = @"    </DockWindow>";
            sb.AppendLine(strXML);
            strXML = @"    <DockWindow ID=""4"" DockState=""DockBottom"" ZOrderIndex=""2"">";
            sb.AppendLine(strXML);

            strXML = @"      <NestedPanes Count=""1"">";
            sb.AppendLine(strXML);
            strXML = @"        <Pane ID=""0"" RefID=""4"" PrevPane=""-1"" Alignment=""Right"" Proportion=""0.5"" />";
            sb.AppendLine(strXML);
            strXML = @"      </NestedPanes>";
            sb.AppendLine(strXML);

            strXML = @"    </DockWindow>";
            sb.AppendLine(strXML);
            strXML = @"  </DockWindows>";
            sb.AppendLine(strXML);

            // The single float window nests pane 3, the floating pane, and its Bounds is kept
            // exactly as written in the string.
            strXML = @"  <FloatWindows Count=""1"">";
            sb.AppendLine(strXML);
            strXML = @"    <FloatWindow ID=""0"" Bounds=""183, 362, 900, 750"" ZOrderIndex=""0"">";
            sb.AppendLine(strXML);

            strXML = @"      <NestedPanes Count=""1"">";
            sb.AppendLine(strXML);
            strXML = @"        <Pane ID=""0"" RefID=""3"" PrevPane=""-1"" Alignment=""Right"" Proportion=""0.5"" />";
            sb.AppendLine(strXML);
            strXML = @"      </NestedPanes>";
            sb.AppendLine(strXML);

            strXML = @"    </FloatWindow>";
            sb.AppendLine(strXML);
            strXML = @"  </FloatWindows>";
            sb.AppendLine(strXML);

            strXML = @"</DockPanel>";

            // The closing root tag is appended last with AppendLine, so the returned text ends
            // with a newline.
            sb.AppendLine(strXML);
            return sb.ToString();
        }//end method load XML

    }//////end class
}
