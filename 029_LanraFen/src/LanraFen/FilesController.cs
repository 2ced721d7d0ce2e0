/*
 * Browses a client's folder tree through ApiOperations, shows each folder's contents in a
 * multigrid and keeps a LinkLabel breadcrumb trail for the path. GetClientFoldersFiles starts a
 * session: it rebuilds breadCrumbStack with the client root as the bottom crumb, adds crumbs for
 * any deeper starting path, and loads that folder. Clicking a link cell in the grid loads the
 * child folder and pushes a crumb. Clicking a breadcrumb, or calling PopLastBreadCrumb, pops
 * crumbs back to a level and reloads it. Each fetch first calls ApiOperations.SetBaseApiCall with
 * values from ApplicationState, and crumb rendering leaves CurrentTableS3Key on the last crumb
 * drawn.
 */
using System.Windows.Forms;
using CyveVan;
using LanraFen.FormHandler;
using LanraFen.GlobalUtilities;
using System.Drawing;
using ApiServices;
using System;
using System.Collections.Generic;
using System.Linq;
using ApiServices.Models;

namespace LanraFen
{
    public class FilesController
    {
        public const string FolderTo = "Documents to Preparer";
        public const string FolderFrom = "Documents from Preparer";
        public const string FolderOffice = "Office Use Only";
        public const string FolderAFF = "AFF";
        public const string seperator = " \\ ";
        /// <summary>
        /// Equals the length of seperator (space, backslash, space); subtracting it keeps the
        /// separator text outside each crumb's clickable area.
        /// </summary>
        private int crumbLinkOffset = 3;
        public BreadCrumbsModel oBreadCrumbs;
        private IList<FolderContentModel> sortedlist = null;
        /// <summary>
        /// The bottom crumb is the client root and the top is the folder shown in the grid; Stack
        /// enumeration runs top to bottom, so the renderers call Reverse to draw the root first.
        /// </summary>
        public Stack<BreadCrumbsModel> breadCrumbStack;

        private ColumnHeader m_SortingColumn;
        public LinkLabel BreadCrumbs { get; set; }
        public multigrid DataGrid { get; set; }
        public string BaseApiUrl { get; set; }
        public string DomainName { get; set; }
        public string dataPath { get; set; }
        public string pdataPath { get; set; }
        public string portalLogin { get; set; }
        public string exeDir { get; set; }
        public string CurrentTableS3Key { get; set; }
        public List<FolderContentModel> oFolderContentList { get; set; }

        /// <summary>
        /// Grid column indices; dataGridClick reads a row's folder key from the S3Key column.
        /// </summary>
        public enum SFPTableColumns : int
        {
            Name = 0,
            Type = 1,
            Size = 2,
            UploadSate = 3,
            S3Key = 4,
        }

        public FilesController()
        {
        }

        public FilesController(ref LinkLabel breadcrumbs, ref multigrid datagrid, string baseapiurl, string domainname)
        {
            this.BreadCrumbs = breadcrumbs;
            this.DataGrid = datagrid;
            this.BaseApiUrl = baseapiurl;
            this.DomainName = domainname;
        }


        /// <summary>
        /// A blank or whitespace targetFolder opens the client root; otherwise the trail is rebuilt
        /// down to targetFolder and that folder is listed. Any row selection from the previous
        /// table is cleared afterwards.
        /// </summary>
        public void GetClientFoldersFiles(string clientportalname,string targetFolder)
        {
            ApiOperations.SetBaseApiCall(
                ApplicationState.frmLanraFen.Handle,
                ApplicationState.BaseApiUrl,
                ApplicationState.frmLanraFen.oConnect.AccountNumber,
                ApplicationState.frmLanraFen.oApiGlobals.oUserToken.UserName,
                ApplicationState.frmLanraFen.oConnect.loggedInPreparer);

            string s3ClientFolderkey = "";

            if (targetFolder.Trim() == "")
            {

                // Root keys take the form "/domain/Users/Clients/client/", with leading and
                // trailing slashes, matching the keys that dataGridClick produces.
                s3ClientFolderkey = "/"+this.DomainName+"/Users/Clients/" + clientportalname + "/";
      

            BreadCrumbsModel bc = new BreadCrumbsModel { FriendlyName = clientportalname, S3Key = s3ClientFolderkey };

            BreadCrumbSetup(bc);
            this.oFolderContentList = ApiOperations.GetFolderList(s3ClientFolderkey);
            }
            else
            {
                
                s3ClientFolderkey = targetFolder;

                // Backslashes become slashes so that BuildBCStackFromPath can split the path on
                // '/'.
                string combine = s3ClientFolderkey.Replace(@"\", "/");
                s3ClientFolderkey = "/" + this.DomainName + "/Users/Clients/" + clientportalname + "/";
                BreadCrumbsModel bc = new BreadCrumbsModel { FriendlyName = clientportalname, S3Key = s3ClientFolderkey };
                // BreadCrumbSetup must run first, because it creates the stack that
                // BuildBCStackFromPath pushes onto.
                BreadCrumbSetup(bc);
                BuildBCStackFromPath(combine, clientportalname);
                this.oFolderContentList = ApiOperations.GetFolderList(combine);
            }
            PopulateSFPTable( this.oFolderContentList );

            //if a row from  previous table was selected, clear it.
            if (DataGrid.SelectedRows.Count > 0)
            {
                DataGrid.ClearSelection();
            }            
        }

        /// <summary>
        /// Pushes one crumb for each path segment past the client folder, each keyed by the path up
        /// to and including it, then redraws the trail.
        /// </summary>
        private void BuildBCStackFromPath(string pathIn, string clientportalname)
        {
            string[] subs = pathIn.Split('/');
            
            int i = 0;
            string basepath = "/";
            foreach (var item in subs)
            {
                if (string.IsNullOrWhiteSpace(item))
                {
                    i++;
                    continue;
                }
                // The counter i also counts empty segments. For "/dom/Users/Clients/acme/sub/",
                // the leading "" and "dom", "Users", "Clients" and "acme" take i from 0 to 4, so
                // only "sub" (i = 5) is pushed, with key "/dom/Users/Clients/acme/sub/".
                if (i > 4)
                {
                    BreadCrumbsModel bc = new BreadCrumbsModel { FriendlyName = item};
                    bc.S3Key = basepath+item+"/";
                    breadCrumbStack.Push(bc);
                }
                basepath = basepath + item+"/";
                i++;
            }

            BreadCrumbRefresh();

        }
        public void BreadCrumbSetup(BreadCrumbsModel oBreadCrumbs)
        {

            // Replaces any earlier trail, so the given crumb becomes the only entry.
            breadCrumbStack = new Stack<BreadCrumbsModel>();

            this.breadCrumbStack.Push(oBreadCrumbs);

            this.BreadCrumbs.Text = "";

            this.BreadCrumbs.DisabledLinkColor = Color.Red;
            this.BreadCrumbs.VisitedLinkColor = Color.Blue;
            this.BreadCrumbs.LinkBehavior = LinkBehavior.HoverUnderline;
            this.BreadCrumbs.LinkColor = Color.Navy;
            this.BreadCrumbs.TabIndex = 0;
            this.BreadCrumbs.TabStop = true;
            this.BreadCrumbs.Links[0].Visited = true;

            foreach (BreadCrumbsModel _gotit in breadCrumbStack)
            {
                BreadCrumbs.Text = BreadCrumbs.Text + _gotit.FriendlyName + seperator;
                // With "Acme", Text is "Acme \ " (7 characters) and the link covers characters 0
                // to 3, the name only.
                BreadCrumbs.LinkArea = new LinkArea(0, BreadCrumbs.Text.Length - crumbLinkOffset);
                BreadCrumbs.Links[0].LinkData = _gotit.S3Key;
                this.CurrentTableS3Key = _gotit.S3Key;
            }
        }

        /// <summary>
        /// Appends to the current Text without clearing it. ToList gives top-first order, so
        /// walking the index downward draws the root first.
        /// </summary>
        public void BreadCrumbRefresh2()
        {
            List<BreadCrumbsModel> crumbs = this.breadCrumbStack.ToList();

            for (int i = crumbs.Count-1 ; i >= 0; i--)
            {

                
                    BreadCrumbs.Text = BreadCrumbs.Text + crumbs[i].FriendlyName + seperator;
                    BreadCrumbs.LinkArea = new LinkArea(0, BreadCrumbs.Text.Length - crumbLinkOffset);
                    BreadCrumbs.Links[0].LinkData = crumbs[i].S3Key;
                    this.CurrentTableS3Key = crumbs[i].S3Key;
                

            }
        }
        public void BreadCrumbPush(BreadCrumbsModel oBreadCrumbs)
        {
            breadCrumbStack.Push(oBreadCrumbs);
            int linklength = 0;
            int i = 0;
            this.BreadCrumbs.Text = "";

            // Removes every link except index 0, which the first crumb reuses.
            for (int t = this.BreadCrumbs.Links.Count - 1; t >= 1; t+=-1)
            {
                this.BreadCrumbs.Links.RemoveAt(t);
            }

            linklength = 0;

            // Reverse yields the root first and the top crumb last, so CurrentTableS3Key ends on
            // the top crumb.
            foreach (BreadCrumbsModel _gotit in breadCrumbStack.Reverse())// need to push from top of stack down order
            {
                if (i == 0)
                {
                    this.BreadCrumbs.Text = this.BreadCrumbs.Text + _gotit.FriendlyName + seperator;
                    this.BreadCrumbs.LinkArea = new LinkArea(0, this.BreadCrumbs.Text.Length - crumbLinkOffset);
                    this.BreadCrumbs.Links[i].LinkData = _gotit.S3Key;
                    this.BreadCrumbs.Links[i].Name = _gotit.FriendlyName;
                    CurrentTableS3Key = _gotit.S3Key;
                    // After the first crumb, linklength equals the Text length so far, which is
                    // where the next crumb's link starts.
                    linklength = linklength + _gotit.FriendlyName.Length + crumbLinkOffset;
                }
                else
                {
                    var linktxt = _gotit.FriendlyName + seperator;
                    this.BreadCrumbs.Text = this.BreadCrumbs.Text + linktxt;
                    // For a second crumb "AFF" after "Acme", linktxt is "AFF \ " (6 characters),
                    // the link is added at start 7 with length 3, and linklength becomes 13.
                    this.BreadCrumbs.Links.Add(linklength, Convert.ToInt32(linktxt.Length - crumbLinkOffset), _gotit.S3Key);
                    this.BreadCrumbs.Links[i].Name = _gotit.FriendlyName;
                    CurrentTableS3Key = _gotit.S3Key;
                    linklength = linklength + Convert.ToInt32(linktxt.Length);
                }
                i++;
            }
        }


        /// <summary>
        /// Redraws the whole trail from the current stack in the same way as BreadCrumbPush,
        /// without pushing a crumb.
        /// </summary>
        public void BreadCrumbRefresh()
        {
            int linklength = 0;
            int i = 0;
            this.BreadCrumbs.Text = "";

            for (int t = this.BreadCrumbs.Links.Count-1; t >= 1; t += -1)
            {
                this.BreadCrumbs.Links.RemoveAt(t);
            }

            linklength = 0;

            foreach (BreadCrumbsModel _gotit in breadCrumbStack.Reverse())// need to push from top of stack down order
            {
                if (i == 0)
                {
                    this.BreadCrumbs.Text = this.BreadCrumbs.Text + _gotit.FriendlyName + seperator;
                    this.BreadCrumbs.LinkArea = new LinkArea(0, this.BreadCrumbs.Text.Length - crumbLinkOffset);
                    this.BreadCrumbs.Links[i].LinkData = _gotit.S3Key;
                    this.BreadCrumbs.Links[i].Name = _gotit.FriendlyName;
                    CurrentTableS3Key = _gotit.S3Key;
                    linklength = linklength + _gotit.FriendlyName.Length + crumbLinkOffset;
                }
                else
                {
                    var linktxt = _gotit.FriendlyName + seperator;
                    this.BreadCrumbs.Text = this.BreadCrumbs.Text+linktxt;
                    this.BreadCrumbs.Links.Add(linklength, Convert.ToInt32(linktxt.Length - crumbLinkOffset),_gotit.S3Key);
                    this.BreadCrumbs.Links[i].Name = _gotit.FriendlyName;
                    CurrentTableS3Key = _gotit.S3Key;
                    linklength = linklength + Convert.ToInt32(linktxt.Length);
                }
                i++;
            }
        }

        public void BreadCrumbPop(LinkLabel.Link oLinkSelected)
        {
            this.BreadCrumbs.Text = "";

            // Works on a snapshot in top-first order and pops crumbs until it reaches the one
            // whose key matches the clicked link, so that crumb becomes the top of the stack.
            List<BreadCrumbsModel> crumbs = this.breadCrumbStack.ToList();
            foreach( var _gotit in crumbs)
            {
                if (_gotit.S3Key == oLinkSelected.LinkData.ToString())
                {
                    break;
                }
                else
                {
                    var quit = this.breadCrumbStack.Pop();
                }
            }

            // Loads the clicked folder's contents, then redraws the shortened trail.
            PopulateSFPTable(GetS3FolderContent(oLinkSelected.LinkData.ToString()));
            BreadCrumbRefresh();
        }

        public List <FolderContentModel> GetS3FolderContent(string S3Key)
        {
           
                // The API call context is set again before every listing, from the current
                // ApplicationState values.
                ApiOperations.SetBaseApiCall(
                ApplicationState.frmLanraFen.Handle,
                ApplicationState.BaseApiUrl,
                ApplicationState.frmLanraFen.oConnect.AccountNumber,
                ApplicationState.frmLanraFen.oApiGlobals.oUserToken.UserName,
                ApplicationState.frmLanraFen.oConnect.loggedInPreparer);

                return ApiOperations.GetFolderList(S3Key);
            
        }
 
        public void PopulateSFPTable(List<FolderContentModel> oFolderContentList)
        {
            var clientportalname = ApplicationState.frmLanraFen.oApiGlobals.SelectedClientPortalName;
            // A null list leaves the grid showing its previous contents.
            if (oFolderContentList == null)
            {
                return;
            }

            // Loops over a copy because RemoveAll changes oFolderContentList during the loop.
            foreach(FolderContentModel _got in oFolderContentList.ToList())
            {
                // Listing keys start with "firms/" and have no leading slash. When the client's
                // AFF folder appears in the listing, every entry named "AFF" is removed.
                if (_got.S3Key.Equals("firms/"+this.DomainName+"/Users/Clients/" +  clientportalname + "/AFF/"))
                {
                    oFolderContentList.RemoveAll(r => r.Name == LanraFen.FilesController.FolderAFF);
                }
            }
            // Binds a SortableBindingList copy of the list, which the grid then uses as its data
            // source.
            this.sortedlist = new SortableBindingList<FolderContentModel>();
            foreach (FolderContentModel folder in oFolderContentList)
            {
                this.sortedlist.Add(folder);
            }

            DataGrid.DataSource = this.sortedlist;
            

            //if a row from  previous table was selected, clear it.
            if (DataGrid.SelectedRows.Count > 0)
            {
                DataGrid.ClearSelection();
            }
        }

        public void dataGridClick(object sender, DataGridViewCellEventArgs e, multigrid datagrid)
        {
            // A row index of -1 is the header row.
            if (e.RowIndex == -1)
                return;
           
            if (datagrid.Rows[e.RowIndex].Cells[e.ColumnIndex] is DataGridViewLinkCell)
            {
                // Only link cells navigate. The row's key comes from the S3Key column, whatever
                // column was clicked.
                var s3Key = datagrid.Rows[e.RowIndex].Cells[Convert.ToInt32(SFPTableColumns.S3Key)].Value.ToString();

                // Removes every "firms" substring, so "firms/dom/Users/..." becomes
                // "/dom/Users/...", the same form as the root crumb key.
                s3Key = s3Key.Replace("firms", "");
                var linkname = datagrid.Rows[e.RowIndex].Cells[e.ColumnIndex].Value.ToString();
                // Loads the grid first, then pushes the crumb named after the clicked cell's text.
                PopulateSFPTable(GetS3FolderContent(s3Key));

                BreadCrumbsModel bc = new BreadCrumbsModel { FriendlyName = linkname, S3Key = s3Key };
                BreadCrumbPush(bc);
            }
        }

        public void BreadCrumbs_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            var something = Convert.ToString(e.Link.LinkData);
            
            // With only the root crumb on the stack, there is nothing to pop back to.
            if (breadCrumbStack.Count == 1)
                return;

            BreadCrumbPop(e.Link);
        }

        internal void PopLastBreadCrumb()
        {
            // The root crumb is never popped. After the pop, First() returns the new top of the
            // stack, whose folder is then reloaded.
            if (breadCrumbStack.Count > 1)
            {
                var quit = this.breadCrumbStack.Pop();
                PopulateSFPTable(GetS3FolderContent(breadCrumbStack.First().S3Key));
                BreadCrumbRefresh();
            }
               
           
        }

    }
}
