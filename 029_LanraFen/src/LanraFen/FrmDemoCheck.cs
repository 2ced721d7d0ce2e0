/*
 * Compares a taxpayer's demographics read from the tax return with the profile stored on the
 * portal, and separately uploads return data and a prior-year checklist to that portal. The
 * comparison path runs from the four-argument constructor into CompareDemo, which builds DemoCheck
 * rows for each section and binds them to the three designer grids plus one generated grid per
 * dependent; showChangedDataOnly then narrows every grid to its differing rows. The full row lists
 * stay in fields, so LabelSeeAll_Click can switch between all rows and changed rows, and
 * ResizeForm fits the form to whichever grids are still visible. The upload path is LoadTaxData
 * calling ReadCurrentDemographics, which confirms with the user, replaces the portal profile, runs
 * four numbered reports through GetLanraFenReport and posts a checklist built from their files or
 * a fixed default list. Each method here that calls ApiOperations first calls SetBaseApiCall with
 * state read from ApplicationState.frmLanraFen.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using ApiServices;
using ApiServices.Models;
using System.IO;
using MVCWEBAPI.Models;
using LanraFen.Models;
using System.Runtime.InteropServices;
using System.Net.NetworkInformation;
using FileHelpers;

namespace LanraFen
{
    public partial class FrmDemoCheck : Form
    {
        /// <summary>
        /// Only InfoLine is used in this file. Its value 99 goes into the first field of a
        /// section-heading DemoCheck, and every row-colouring loop tests cell 0 for 99 to paint
        /// those rows light gray. The other members' values equal the column indexes that
        /// SetupColumnsLayout hides (0 and 4) and labels (1 to 3).
        /// </summary>
        private enum DemoCheckTable : int
        {
            DemoPropName = 0,
            PropertyHeader = 1,
            TAXValue = 2,
            AFFValue = 3,
            NotTheSame = 4,
            /// <summary>
            /// InfoLine rows are always built with the differs flag set to true, so the
            /// changed-only filter keeps them as the first row of each grid.
            /// </summary>
            InfoLine = 99
        }
        /// <summary>
        /// Builds only the designer controls. No comparison runs, so the grids stay unbound and the
        /// row-list fields stay null; ReadCurrentDemographics, reached through LoadTaxData, does
        /// not use the grids.
        /// </summary>
        public FrmDemoCheck()
        {
            InitializeComponent();
        }

        /// <summary>
        /// All four strings are marshalled as ANSI BSTRs by ref, so the native call can replace any
        /// of them. ssn and sTaxyear are reused across the four calls, so a value rewritten by one
        /// call is what the next call sees.
        /// </summary>
        // NETTOPB.DLL is the tax program's native library; Mono cannot pass its AnsiBStr strings, so the
        // call goes to the managed stand-in (stubs/NETTOPB).
        public static int GetLanraFenReport(ref string passedString, ref string taxYearIn, ref string reportNumer, ref string OutReportPath) =>
            NETTOPB.TaxProgram.GetLanraFenReport(ref passedString, ref taxYearIn, ref reportNumer, ref OutReportPath);

        public string BaseApiUrl = "";
        /// <summary>
        /// Return-side profile. The comparison constructor replaces it with its argument, and
        /// ReadCurrentDemographics replaces it with what it reads from the return before posting it
        /// to the portal.
        /// </summary>
        public Demographics oDemographicsFromTax = new Demographics();
        /// <summary>
        /// Portal-side profile fetched in the comparison constructor and written out by
        /// btnImport_Click_1. When the selected user ID is negative it stays this default instance.
        /// </summary>
        public Demographics oDemographicsFromAFF = new Demographics();

        /// <summary>
        /// Full, unfiltered row lists of the three fixed sections. showChangedDataOnly binds
        /// filtered copies made from them and LabelSeeAll_Click rebinds them whole, so they must
        /// keep every row, unchanged ones included.
        /// </summary>
        IList<LanraFen.Models.DemoCheck> sortedlisttaxpayer = null;
        IList<LanraFen.Models.DemoCheck> sortedlistspouse = null;
        IList<LanraFen.Models.DemoCheck> sortedlistaddress = null;
        /// <summary>
        /// Holds only the list of the most recently built dependent grid; later rebinding goes
        /// through dependentLists instead.
        /// </summary>
        IList<LanraFen.Models.DemoCheck> sortedlistdependents = null;
        /// <summary>
        /// One row list for each generated dependent grid, in creation order. Entry i-1 belongs to
        /// the grid named "DGVDependent" + i, and LabelSeeAll_Click and showChangedDataOnly use
        /// that pairing to find each grid.
        /// </summary>
        IList<List<LanraFen.Models.DemoCheck>> dependentLists = null;

        /// <summary>
        /// Result message of the last LoadTaxData call. It is an empty string when
        /// ReadCurrentDemographics ended in its exception handler.
        /// </summary>
        public string Status = "";
        /// <summary>
        /// Return SSN handed to the comparison constructor. btnImport_Click_1 passes it to
        /// BuildDFile together with the portal profile.
        /// </summary>
        private string sSSN = "";
        /// <summary>
        /// True when no grid has a differing row. LabelSeeAll_Click reads it to keep the Download
        /// button disabled and the notice shown after switching to all rows.
        /// </summary>
        bool bNoChanges = false;
        /// <summary>
        /// Maps each section title to a fractional number. ReadDemographicsFromTxt's header, bind
        /// and header-pruning calls all receive this same map.
        /// </summary>
        Dictionary<string, double> CheckListHeaders = new System.Collections.Generic.Dictionary<string, double>()
        {
            {"Income", 1.1},
            {"Deductions", 2.1},
            {"Credits/Payments", 3.1},
            {"Other", 4.1}
        };

        /// <summary>
        /// Runs the whole comparison during construction, so the form is ready to show once the
        /// constructor returns. profileNotChecked receives the portal profile's DataVerified flag
        /// whenever a portal profile is present. demoCheckList receives CompareDemo's result, which
        /// is null if that method failed. It is left as passed when either TaxPayer object is null.
        /// </summary>
        public FrmDemoCheck(Demographics oDemographicsFromTaxIn, ref bool profileNotChecked, string sSSNIn, ref List<DemoCheck> demoCheckList)
        {
            InitializeComponent();
            oDemographicsFromTax = oDemographicsFromTaxIn;
            sSSN = sSSNIn;

            if (oDemographicsFromTax != null)
            {
                // The selected user ID is formatted as text and parsed back to an int. A negative
                // value skips the portal fetch and leaves the default portal profile in place.
                string sSelectedUserID = ApplicationState.frmLanraFen.oApiGlobals.SelectedUserID.ToString();
                if (Convert.ToInt32(sSelectedUserID) > -1)
                {
                    ApiOperations.SetBaseApiCall(ApplicationState.frmLanraFen.Handle, ApplicationState.frmLanraFen.BaseApiUrl, ApplicationState.frmLanraFen.oConnect.AccountNumber, 
                        ApplicationState.frmLanraFen.oApiGlobals.oUserToken.UserName, ApplicationState.frmLanraFen.oConnect.loggedInPreparer);
                    // GetDemographics can return null. In that case the checks below skip both the
                    // flag and the comparison.
                    oDemographicsFromAFF = ApiOperations.GetDemographics(sSelectedUserID);
                }

                if (oDemographicsFromAFF != null)
                {
                    profileNotChecked = oDemographicsFromAFF.DataVerified;
                }

                // oDemographicsFromTax is already known to be non-null here. The comparison also
                // needs both TaxPayer objects, because CompareDemo reads their fields directly.
                // Any other null member it reads, such as Spouse or a field string, throws inside
                // CompareDemo's try block and ends in its message box with a null result.
                if (oDemographicsFromTax != null && oDemographicsFromAFF != null)
                {
                    if (oDemographicsFromTax.TaxPayer != null && oDemographicsFromAFF.TaxPayer != null)
                    {
                        demoCheckList = CompareDemo();
                    }
                }
            }
            
        }

        /// <summary>
        /// The parameter sSSN hides the field of the same name. This path therefore leaves the
        /// field untouched, and only Status records the outcome.
        /// </summary>
        public void LoadTaxData (string sSSN)
        {
            Status = ReadCurrentDemographics(sSSN);
        }

        /// <summary>
        /// Runs the upload for one return and returns a message for the user. The order matters:
        /// confirm with the user, read the existing portal profile, remove it, post the new profile
        /// and amount, then run reports 2 to 4 and build the checklist from whichever report files
        /// exist. When every report call returns 0, the default checklist is posted instead of one
        /// built from files.
        /// </summary>
        private string ReadCurrentDemographics(string sSSN)
        {
            try
            {
                ReadDemographicsFromTxt rdt = new ReadDemographicsFromTxt();
                // GetCurrentDemographics takes sSSN by ref and can rewrite it. The rewritten value
                // is tested for the "not 1040" text and then copied into ssn for the report calls.
                oDemographicsFromTax = rdt.GetCurrentDemographics(ref sSSN);

                // This test runs before the null check. An ID rewritten to contain that text stops
                // the upload even when demographics were returned.
                if (sSSN.Contains("not 1040"))
                {
                    return "Uploads are for 1040 returns only.";
                }

                if (oDemographicsFromTax != null)
                {
                    string sSelectedUserID = ApplicationState.frmLanraFen.oApiGlobals.SelectedUserID.ToString();
                    // A negative selected user ID skips every report and portal call and ends with
                    // the invalid-UserID message below.
                    if (Convert.ToInt32(sSelectedUserID) > -1)
                    {
                        // Each report variable is passed by ref as the output-path buffer for
                        // GetLanraFenReport. Later code reads it back as a path below the drive
                        // root.
                        string sReport1 = "ddm";
                        string sReport2 = "ddm";
                        string sReport3 = "ddm";
                        string sReport4 = "ddm";
                        string ssn = sSSN;
                        string sTaxyear = ApplicationState.GetTaxYear(true);
                        string reportNumber = "1";

                        int rs = -1;
                        // Report 1 runs before the confirmation dialog because its return code
                        // chooses the sentence shown there. A code of 0 announces the generic
                        // summary; any other code announces the regular one.
                        rs = GetLanraFenReport(ref ssn, ref sTaxyear, ref reportNumber, ref sReport1);

                        string sReportMessage = "";
                        if (rs == 0)
                        {
                            sReportMessage = "Generic Prior Year Summary will be sent.";
                        }
                        else
                        {
                            sReportMessage = "Prior Year Summary will be sent.";
                        }

                        StringBuilder sbTaxPayerInfo = new StringBuilder();
                        sbTaxPayerInfo.AppendLine("Confirm Taxpayer's Information:");
                        sbTaxPayerInfo.AppendLine(" ");
                        sbTaxPayerInfo.AppendLine("  SSN:            " + oDemographicsFromTax.TaxPayer.SSN);
                        sbTaxPayerInfo.AppendLine("  First name: " + oDemographicsFromTax.TaxPayer.FirstName);
                        sbTaxPayerInfo.AppendLine("  Last name:  " + oDemographicsFromTax.TaxPayer.LastName);
                        sbTaxPayerInfo.AppendLine("  Address:     " + oDemographicsFromTax.Address);
                        sbTaxPayerInfo.AppendLine(" ");
                        sbTaxPayerInfo.AppendLine(sReportMessage);
                        sbTaxPayerInfo.AppendLine(" ");
                        sbTaxPayerInfo.AppendLine("Do you want to continue this upload?");

                        // Answering No returns before any portal write, so nothing is removed or
                        // posted.
                        if (MessageBox.Show(sbTaxPayerInfo.ToString(), "Confirm Taxpayer", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.No)
                        {
                            return "Profile data was not uploaded.";
                        }

                        // amt stays null when there is no existing portal profile, and then
                        // PostAmount is skipped further down.
                        Amount amt = null;
                        oDemographicsFromTax.UserID = Convert.ToInt32(sSelectedUserID);
                        ApiOperations.SetBaseApiCall(ApplicationState.frmLanraFen.Handle, ApplicationState.frmLanraFen.BaseApiUrl, ApplicationState.frmLanraFen.oConnect.AccountNumber,
                            ApplicationState.frmLanraFen.oApiGlobals.oUserToken.UserName, ApplicationState.frmLanraFen.oConnect.loggedInPreparer);
                        // The existing portal profile and its amount are read before
                        // RemoveProfile, so HealthInsuranceFullYear, the exchange flag and the amount can be
                        // carried into the profile posted afterwards.
                        Demographics oDemoGraphicFromDB = ApiOperations.GetDemographics(sSelectedUserID);
                        if (oDemoGraphicFromDB != null)
                        {
                            oDemographicsFromTax.HealthInsuranceFullYear = oDemoGraphicFromDB.HealthInsuranceFullYear;
                            oDemographicsFromTax.HealthInsurancePurchasedFromHealthExchange = oDemoGraphicFromDB.HealthInsurancePurchasedFromHealthExchange;
                            amt = new ApiServices.Models.Amount();
                            amt.UserID = Convert.ToInt32(sSelectedUserID);
                            amt = ApiOperations.GetAmount(sSelectedUserID);
                            // The string that RemoveProfile returns is not examined, so the post
                            // below runs whatever it reports.
                            string sFromTS = ApiOperations.RemoveProfile(sSelectedUserID);
                        }

                        // The profile and the amount are both tagged from profileStatusDict's
                        // "Sent" entry, looked up with the same arguments each time.
                        oDemographicsFromTax.FromTS = ApplicationState.frmConnect.profileStatusDict.GetValue("Sent", 0);
                        // The second argument is "y" for the profile post and "n" for the amount
                        // post. Neither response is checked before the reports continue.
                        Demographics oResponse = ApiOperations.PostDemographics(oDemographicsFromTax, "y");
                        if (amt != null)
                        {
                            amt.FromTS = ApplicationState.frmConnect.profileStatusDict.GetValue("Sent", 0);
                            string amtResponse = ApiOperations.PostAmount(amt, "n");
                        }

                        sReportMessage = "";

                        // reportNumber is reset before each call because it is passed by ref and
                        // the previous call may have rewritten it.
                        reportNumber = "2";
                        int rs2 = GetLanraFenReport(ref ssn, ref sTaxyear, ref reportNumber, ref sReport2);

                        reportNumber = "3";
                        int rs3 = GetLanraFenReport(ref ssn, ref sTaxyear, ref reportNumber, ref sReport3);

                        reportNumber = "4";
                        int rs4 = GetLanraFenReport(ref ssn, ref sTaxyear, ref reportNumber, ref sReport4);

                        // If all four codes are 0, the nine-item default checklist is posted and
                        // the method returns. If any one code is nonzero, control continues, and
                        // report 1's file is read from here on.
                        if (rs == 0 && rs2 == 0 && rs3 == 0 && rs4 == 0)
                        {
                            CreateDefaultChecklist();
                            return "Profile data was uploaded.";
                        }

                        // Each report path is joined onto the root of the drive that holds the
                        // application. For a base directory of C:\App\, GetPathRoot gives C:\ and
                        // the trim leaves C:. A returned path of \x\y.txt then becomes C:\x\y.txt.
                        string prompt = sReport1;
                        string system = AppDomain.CurrentDomain.BaseDirectory;
                        string root = System.IO.Path.GetPathRoot(system).TrimEnd('\\');
                        string fullPath = root + prompt;
                        // The part-1 list decides whether a file-based checklist is built. A null
                        // list ends the method at the check further down, still reporting the
                        // upload as done.
                        List<PriorYearData> li1 = rdt.ReadPriorYearFile(fullPath);

                        // The report file is deleted once it has been read. Any exception from the
                        // delete is swallowed, so the upload still finishes.
                        try
                        {
                            if (!String.IsNullOrEmpty(fullPath))
                            {
                                System.IO.File.Delete(fullPath);
                            }
                        }
                        catch (Exception) { }

                        //Part 2
                        List<PriorYearDataPart2> li2 = null;
                        // Parts 2 to 4 are read only when their own report returned a nonzero
                        // code. A code of 0 leaves that list null, and its bind step below is
                        // skipped.
                        if (rs2 != 0)
                        {
                            prompt = sReport2;
                            fullPath = root + prompt;
                            li2 = rdt.ReadPriorYearFilePart2(fullPath);
                            try
                            {
                                if (!String.IsNullOrEmpty(fullPath))
                                {
                                    System.IO.File.Delete(fullPath);
                                }
                            }
                            catch (Exception) { }
                        }

                        //Part 3
                        List<PriorYearDataPart3> li3 = null;
                        if (rs3 != 0)
                        {
                            prompt = sReport3;
                            fullPath = root + prompt;
                            li3 = rdt.ReadPriorYearFilePart3(fullPath);
                            try
                            {
                                if (!String.IsNullOrEmpty(fullPath))
                                {
                                    System.IO.File.Delete(fullPath);
                                }
                            }
                            catch (Exception) { }
                        }

                        //Part 4
                        List<PriorYearDataPart4> li4 = null;
                        if (rs4 != 0)
                        {
                            prompt = sReport4;
                            fullPath = root + prompt;
                            li4 = rdt.ReadPriorYearFilePart4(fullPath);
                            try
                            {
                                if (!String.IsNullOrEmpty(fullPath))
                                {
                                    System.IO.File.Delete(fullPath);
                                }
                            }
                            catch (Exception) { }
                        }

                        // Returns here even if parts 2 to 4 were read, because checklist building
                        // starts by binding the part-1 list.
                        if (li1 == null)
                        {
                            return "Profile data was uploaded.";
                        }

                        // passedInLineNumber is passed by ref through every bind call, so
                        // numbering carries on from one part to the next instead of restarting at
                        // 1.
                        double passedInLineNumber = (double)1;
                        CheckList oCheckList = new CheckList();

                        // Section headers go in before any part is bound, and the parts follow in
                        // order 1 to 4. BindCheckListPart4 also receives li2, which is null when
                        // report 2 returned 0.
                        rdt.BindCheckListHeaders(ref oCheckList, CheckListHeaders, ref passedInLineNumber);
                        rdt.BindCheckList(ref oCheckList, li1, ref passedInLineNumber, CheckListHeaders);
                        if (li2 != null)
                        {
                            rdt.BindCheckListPart2(ref oCheckList, li2, ref passedInLineNumber, CheckListHeaders);
                        }
                        if (li3 != null)
                        {
                            rdt.BindCheckListPart3(ref oCheckList, li3, ref passedInLineNumber, CheckListHeaders);
                        }
                        if (li4 != null)
                        {
                            rdt.BindCheckListPart4(ref oCheckList, li4, ref passedInLineNumber, li2, CheckListHeaders);
                        }

                        // An empty input list falls back to the default checklist rather than
                        // posting an empty one.
                        if (oCheckList.inputs.Count > 0)
                        {
                            CheckList updatedCheckList = rdt.RemoveHeadersWOChildren(oCheckList, CheckListHeaders);

                            // Items are sorted by ParentID, then InputNumber, and the sorted list
                            // replaces inputs before posting. For example, items with ParentID 1
                            // and InputNumbers 3 and 2 go out as 2 then 3, ahead of any item with
                            // ParentID 2.
                            List <CheckListItem> orderedItemList = oCheckList.inputs.OrderBy(o => o.ParentID).ThenBy(o => o.InputNumber).ToList();
                            oCheckList.inputs = orderedItemList;
                            string sClientPortalName = ApplicationState.frmLanraFen.oApiGlobals.SelectedClientPortalName;
                            // The storage key is built from the logged-in user's domain name and
                            // the selected client's portal name. CreateDefaultChecklist builds the
                            // same key, so both kinds of checklist go to one location per client.
                            string S3StorageKeyPath = "firms/" + ApplicationState.frmLanraFen.oApiGlobals.LoggedInUserDomainName + "/Users/Clients/" + sClientPortalName + "/AFF/PriorYearList.XML";
                            oCheckList.S3StorageKey = S3StorageKeyPath;

                            CheckList postCheckListResult = ApiOperations.PostCheckListUpload(oCheckList);
                        }
                        else
                        {
                            CreateDefaultChecklist();
                        }

                        return "Profile data was uploaded.";
                    }
                    // Reached when the selected user ID is negative.
                    return "Profile data was not uploaded <invalid UserID>.";
                }
                // Reached when GetCurrentDemographics returned null.
                return "The tax ID was not found.  Verify that a return with the ID exists in Belritec Tax.";
            }
            catch (Exception ex)
            {
                // An exception with an inner exception shows both messages; any other exception
                // shows the not-found warning. Either way the method falls through to return an
                // empty status.
                if (ex.InnerException != null)
                {
                    MessageBox.Show("Something happened:" + ex.Message + " " + ex.InnerException.Message);
                }
                else
                {
                    string sMsg = "The tax ID was not found.  Verify that a return with the ID exists in Belritec Tax.";

                    MessageBox.Show(sMsg, "Connect - Upload",
                                            System.Windows.Forms.MessageBoxButtons.OK,
                                            System.Windows.Forms.MessageBoxIcon.Warning);
                }
            }
            return "";
        }

        /// <summary>
        /// Posts a fixed checklist of nine unchecked checkbox items with empty identifiers,
        /// numbered 1 to 9 in list order, to the same storage key that the file-based checklist
        /// uses. It calls SetBaseApiCall itself, so it works from either of its two call sites in
        /// ReadCurrentDemographics.
        /// </summary>
        private void CreateDefaultChecklist()
        {
            ApiOperations.SetBaseApiCall(ApplicationState.frmLanraFen.Handle, ApplicationState.frmLanraFen.BaseApiUrl, ApplicationState.frmLanraFen.oConnect.AccountNumber,
                ApplicationState.frmLanraFen.oApiGlobals.oUserToken.UserName, ApplicationState.frmLanraFen.oConnect.loggedInPreparer);

            // Each item takes the current counter value before the counter is bumped, so the first
            // item is 1 and the ninth is 9.
            double passedInLineNumber = (double)1;
            CheckList oCheckList = new CheckList();
            CheckListItem oCheckListItem = new CheckListItem();
            oCheckListItem.DisplayName = "Social Security Number(s)";
            oCheckListItem.Type = CheckListFormItemTypes.CheckBox;
            oCheckListItem.Value = false;
            oCheckListItem.UniqueIdentifier = "";
            oCheckListItem.InputNumber = passedInLineNumber;
            oCheckList.inputs.Add(oCheckListItem);

            passedInLineNumber++;
            oCheckListItem = new CheckListItem();
            oCheckListItem.DisplayName = "Healthcare coverage";
            oCheckListItem.Type = CheckListFormItemTypes.CheckBox;
            oCheckListItem.Value = false;
            oCheckListItem.UniqueIdentifier = "";
            oCheckListItem.InputNumber = passedInLineNumber;
            oCheckList.inputs.Add(oCheckListItem);

            passedInLineNumber++;
            oCheckListItem = new CheckListItem();
            oCheckListItem.DisplayName = "Last year's return";
            oCheckListItem.Type = CheckListFormItemTypes.CheckBox;
            oCheckListItem.Value = false;
            oCheckListItem.UniqueIdentifier = "";
            oCheckListItem.InputNumber = passedInLineNumber;
            oCheckList.inputs.Add(oCheckListItem);

            passedInLineNumber++;
            oCheckListItem = new CheckListItem();
            oCheckListItem.DisplayName = "W-2(s)";
            oCheckListItem.Type = CheckListFormItemTypes.CheckBox;
            oCheckListItem.Value = false;
            oCheckListItem.UniqueIdentifier = "";
            oCheckListItem.InputNumber = passedInLineNumber;
            oCheckList.inputs.Add(oCheckListItem);

            passedInLineNumber++;
            oCheckListItem = new CheckListItem();
            oCheckListItem.DisplayName = "1099(s)";
            oCheckListItem.Type = CheckListFormItemTypes.CheckBox;
            oCheckListItem.Value = false;
            oCheckListItem.UniqueIdentifier = "";
            oCheckListItem.InputNumber = passedInLineNumber;
            oCheckList.inputs.Add(oCheckListItem);

            passedInLineNumber++;
            oCheckListItem = new CheckListItem();
            oCheckListItem.DisplayName = "1098(s)";
            oCheckListItem.Type = CheckListFormItemTypes.CheckBox;
            oCheckListItem.Value = false;
            oCheckListItem.UniqueIdentifier = "";
            oCheckListItem.InputNumber = passedInLineNumber;
            oCheckList.inputs.Add(oCheckListItem);

            passedInLineNumber++;
            oCheckListItem = new CheckListItem();
            oCheckListItem.DisplayName = "Other income source documents";
            oCheckListItem.Type = CheckListFormItemTypes.CheckBox;
            oCheckListItem.Value = false;
            oCheckListItem.UniqueIdentifier = "";
            oCheckListItem.InputNumber = passedInLineNumber;
            oCheckList.inputs.Add(oCheckListItem);

            passedInLineNumber++;
            oCheckListItem = new CheckListItem();
            oCheckListItem.DisplayName = "Bank account information";
            oCheckListItem.Type = CheckListFormItemTypes.CheckBox;
            oCheckListItem.Value = false;
            oCheckListItem.UniqueIdentifier = "";
            oCheckListItem.InputNumber = passedInLineNumber;
            oCheckList.inputs.Add(oCheckListItem);

            passedInLineNumber++;
            oCheckListItem = new CheckListItem();
            oCheckListItem.DisplayName = "Records to support tax breaks";
            oCheckListItem.Type = CheckListFormItemTypes.CheckBox;
            oCheckListItem.Value = false;
            oCheckListItem.UniqueIdentifier = "";
            oCheckListItem.InputNumber = passedInLineNumber;
            oCheckList.inputs.Add(oCheckListItem);

            passedInLineNumber++;
            string sClientPortalName = ApplicationState.frmLanraFen.oApiGlobals.SelectedClientPortalName;
            string S3StorageKeyPath = "firms/" + ApplicationState.frmLanraFen.oApiGlobals.LoggedInUserDomainName + "/Users/Clients/" + sClientPortalName + "/AFF/PriorYearList.XML";
            oCheckList.S3StorageKey = S3StorageKeyPath;

            CheckList postCheckListResult = ApiOperations.PostCheckListUpload(oCheckList);
        }

        /// <summary>
        /// Builds the comparison rows for taxpayer, spouse, address and each dependent, binds them,
        /// then switches every grid to changed rows only and sizes the form. Each section begins
        /// with an InfoLine heading row. One row per field follows, carrying the return value, the
        /// portal value and whether they differ. Dependent grids are created here and added to
        /// flowLayoutPanel1 in order. Any exception shows a message and returns null.
        /// </summary>
        private List<DemoCheck> CompareDemo()
        {
            try
            {
                List<DemoCheck> listtaxpayer = new List<DemoCheck>();
                List<DemoCheck> listspouse = new List<DemoCheck>();
                List<DemoCheck> listaddress = new List<DemoCheck>();
                List<DemoCheck> listdependents = new List<DemoCheck>();
                List<DemoCheck> listresult = new List<DemoCheck>();
                dependentLists = new List<List<DemoCheck>>();
                DemoCheck dc = null;
                DemoCheck currentItem1 = null;
                string sData1 = "";
                string sData2 = "";
                string sData3 = "";

                // Clears the shared label first, so a warning from an earlier run does not stay
                // visible when this run's SSNs match.
                DisplayWarning("", false, System.Drawing.Color.Black);

                // Heading rows are created with the differs flag set, so the changed-only filter
                // keeps them.
                currentItem1 = new DemoCheck((int)DemoCheckTable.InfoLine, "Taxpayer", "", "", true);
                listtaxpayer.Add(currentItem1);

                // Text fields are compared after trimming both sides, and the comparison is
                // case-sensitive: "Ann " and "Ann" count as equal, "ann" and "Ann" do not. A null
                // field on either side throws into the catch block.
                if (oDemographicsFromTax.TaxPayer.FirstName.Trim() != oDemographicsFromAFF.TaxPayer.FirstName.Trim())
                {
                    dc = new DemoCheck(1, "First Name", oDemographicsFromTax.TaxPayer.FirstName, oDemographicsFromAFF.TaxPayer.FirstName, true);
                    listtaxpayer.Add(dc);
                }
                else
                {
                    dc = new DemoCheck(1, "First Name", oDemographicsFromTax.TaxPayer.FirstName, oDemographicsFromAFF.TaxPayer.FirstName, false);
                    listtaxpayer.Add(dc);
                }
                if (oDemographicsFromTax.TaxPayer.LastName.Trim() != oDemographicsFromAFF.TaxPayer.LastName.Trim())
                {
                    dc = new DemoCheck(2, "Last Name", oDemographicsFromTax.TaxPayer.LastName, oDemographicsFromAFF.TaxPayer.LastName, true);
                    listtaxpayer.Add(dc);
                }
                else
                {
                    dc = new DemoCheck(2, "Last Name", oDemographicsFromTax.TaxPayer.LastName, oDemographicsFromAFF.TaxPayer.LastName, false);
                    listtaxpayer.Add(dc);
                }
                if (oDemographicsFromTax.TaxPayer.SSN.Trim() != oDemographicsFromAFF.TaxPayer.SSN.Trim())
                {
                    dc = new DemoCheck(5, "SSN", oDemographicsFromTax.TaxPayer.SSN, oDemographicsFromAFF.TaxPayer.SSN, true);
                    listtaxpayer.Add(dc);

                    // The red warning stays in the shared label unless the no-changes notice at
                    // the end replaces it.
                    DisplayWarning("Warning: The inputted SSN is not the same as the Client SSN!", true, System.Drawing.Color.Red);
                }
                else
                {
                    dc = new DemoCheck(5, "SSN", oDemographicsFromTax.TaxPayer.SSN, oDemographicsFromAFF.TaxPayer.SSN, false);
                    listtaxpayer.Add(dc);
                }
                if (oDemographicsFromTax.TaxPayer.CellPhone.Trim() != oDemographicsFromAFF.TaxPayer.CellPhone.Trim())
                {
                    dc = new DemoCheck(8, "Daytime Phone", oDemographicsFromTax.TaxPayer.CellPhone, oDemographicsFromAFF.TaxPayer.CellPhone, true);
                    listtaxpayer.Add(dc);
                }
                else
                {
                    dc = new DemoCheck(8, "Daytime Phone", oDemographicsFromTax.TaxPayer.CellPhone, oDemographicsFromAFF.TaxPayer.CellPhone, false);
                    listtaxpayer.Add(dc);
                }
                if (oDemographicsFromTax.TaxPayer.Email.Trim() != oDemographicsFromAFF.TaxPayer.Email.Trim())
                {
                    dc = new DemoCheck(9, "Email", oDemographicsFromTax.TaxPayer.Email, oDemographicsFromAFF.TaxPayer.Email, true);
                    listtaxpayer.Add(dc);
                }
                else
                {
                    dc = new DemoCheck(9, "Email", oDemographicsFromTax.TaxPayer.Email, oDemographicsFromAFF.TaxPayer.Email, false);
                    listtaxpayer.Add(dc);
                }
                // Taxpayer dates are compared as DateTime values, so a difference in time of day
                // alone also counts. When the dates differ, a return-side date printing as
                // 01/01/1900 or 1/1/0001 is blanked; 1/1/0001 is how DateTime's default value
                // prints in that form.
                if (oDemographicsFromTax.TaxPayer.DateOfBirth != oDemographicsFromAFF.TaxPayer.DateOfBirth)
                {
                    sData1 = oDemographicsFromTax.TaxPayer.DateOfBirth.ToShortDateString();
                    if (sData1 == "01/01/1900") sData1 = "";
                    if (sData1 == "1/1/0001") sData1 = "";

                    dc = new DemoCheck(11, "Date of birth", sData1, oDemographicsFromAFF.TaxPayer.DateOfBirth.ToShortDateString(), true);
                    listtaxpayer.Add(dc);
                }
                else
                {
                    dc = new DemoCheck(11, "Date of birth", oDemographicsFromTax.TaxPayer.DateOfBirth.ToShortDateString(), oDemographicsFromAFF.TaxPayer.DateOfBirth.ToShortDateString(), false);
                    listtaxpayer.Add(dc);
                }

                currentItem1 = new DemoCheck((int)DemoCheckTable.InfoLine, "Spouse", "", "", true);
                listspouse.Add(currentItem1);

                if (oDemographicsFromTax.Spouse.FirstName.Trim() != oDemographicsFromAFF.Spouse.FirstName.Trim())
                {
                    dc = new DemoCheck(12, "First Name", oDemographicsFromTax.Spouse.FirstName, oDemographicsFromAFF.Spouse.FirstName, true);
                    listspouse.Add(dc);
                }
                else
                {
                    dc = new DemoCheck(12, "First Name", oDemographicsFromTax.Spouse.FirstName, oDemographicsFromAFF.Spouse.FirstName, false);
                    listspouse.Add(dc);
                }
                if (oDemographicsFromTax.Spouse.LastName.Trim() != oDemographicsFromAFF.Spouse.LastName.Trim())
                {
                    dc = new DemoCheck(13, "Last Name", oDemographicsFromTax.Spouse.LastName, oDemographicsFromAFF.Spouse.LastName, true);
                    listspouse.Add(dc);
                }
                else
                {
                    dc = new DemoCheck(13, "Last Name", oDemographicsFromTax.Spouse.LastName, oDemographicsFromAFF.Spouse.LastName, false);
                    listspouse.Add(dc);
                }
                if (oDemographicsFromTax.Spouse.SSN.Trim() != oDemographicsFromAFF.Spouse.SSN.Trim())
                {
                    dc = new DemoCheck(16, "SSN", oDemographicsFromTax.Spouse.SSN, oDemographicsFromAFF.Spouse.SSN, true);
                    listspouse.Add(dc);
                }
                else
                {
                    dc = new DemoCheck(16, "SSN", oDemographicsFromTax.Spouse.SSN, oDemographicsFromAFF.Spouse.SSN, false);
                    listspouse.Add(dc);
                }
                if (oDemographicsFromTax.Spouse.CellPhone.Trim() != oDemographicsFromAFF.Spouse.CellPhone.Trim())
                {
                    dc = new DemoCheck(19, "Daytime Phone", oDemographicsFromTax.Spouse.CellPhone, oDemographicsFromAFF.Spouse.CellPhone, true);
                    listspouse.Add(dc);
                }
                else
                {
                    dc = new DemoCheck(19, "Daytime Phone", oDemographicsFromTax.Spouse.CellPhone, oDemographicsFromAFF.Spouse.CellPhone, false);
                    listspouse.Add(dc);
                }
                if (oDemographicsFromTax.Spouse.Email.Trim() != oDemographicsFromAFF.Spouse.Email.Trim())
                {
                    dc = new DemoCheck(20, "Email", oDemographicsFromTax.Spouse.Email, oDemographicsFromAFF.Spouse.Email, true);
                    listspouse.Add(dc);
                }
                else
                {
                    dc = new DemoCheck(20, "Email", oDemographicsFromTax.Spouse.Email, oDemographicsFromAFF.Spouse.Email, false);
                    listspouse.Add(dc);
                }
                // Unlike the taxpayer's, the spouse dates are compared by their short-date text,
                // so two values on the same day with different times count as equal.
                if (oDemographicsFromTax.Spouse.DateOfBirth.ToShortDateString() != oDemographicsFromAFF.Spouse.DateOfBirth.ToShortDateString())
                {
                    sData1 = oDemographicsFromTax.Spouse.DateOfBirth.ToShortDateString();
                    if (sData1 == "01/01/1900") sData1 = "";
                    if (sData1 == "1/1/0001") sData1 = "";
                    sData2 = oDemographicsFromAFF.Spouse.DateOfBirth.ToShortDateString();
                    if (sData2 == "01/01/1900") sData2 = "";
                    if (sData2 == "1/1/0001") sData2 = "";

                    // A differing spouse date of birth is flagged only when the portal date is more
                    // than one year before now. A later portal date, which the import writes
                    // blank, is shown as unchanged even though the values differ.
                    DateTime oneYearAgo = DateTime.Now.AddYears(-1);
                    if (oDemographicsFromAFF.Spouse.DateOfBirth > oneYearAgo)
                    {
                        dc = new DemoCheck(22, "Date of birth", oDemographicsFromTax.Spouse.DateOfBirth.ToShortDateString(), oDemographicsFromAFF.Spouse.DateOfBirth.ToShortDateString(), false);
                        listspouse.Add(dc);
                    }
                    else
                    {
                        // Only this branch shows the blanked texts. Example: portal 5/3/1980 and
                        // return 1/1/0001 give a row showing "" against "5/3/1980", flagged as
                        // different.
                        dc = new DemoCheck(22, "Date of birth", sData1, sData2, true);
                        listspouse.Add(dc);
                    }
                }
                else
                {
                    dc = new DemoCheck(22, "Date of birth", oDemographicsFromTax.Spouse.DateOfBirth.ToShortDateString(), oDemographicsFromAFF.Spouse.DateOfBirth.ToShortDateString(), false);
                    listspouse.Add(dc);
                }

                currentItem1 = new DemoCheck((int)DemoCheckTable.InfoLine, "Taxpayer Address", "", "", true);
                listaddress.Add(currentItem1);

                // Address rows are added in the order street, city, county, state, zip. The first
                // constructor argument is a separate per-field number, so County's 35 does not
                // move its row after State.
                if (oDemographicsFromTax.Address.Trim() != oDemographicsFromAFF.Address.Trim())
                {
                    dc = new DemoCheck(23, "Street Address", oDemographicsFromTax.Address, oDemographicsFromAFF.Address, true);
                    listaddress.Add(dc);
                }
                else
                {
                    dc = new DemoCheck(23, "Street Address", oDemographicsFromTax.Address, oDemographicsFromAFF.Address, false);
                    listaddress.Add(dc);
                }
                if (oDemographicsFromTax.City.Trim() != oDemographicsFromAFF.City.Trim())
                {
                    dc = new DemoCheck(24, "City", oDemographicsFromTax.City, oDemographicsFromAFF.City, true);
                    listaddress.Add(dc);
                }
                else
                {
                    dc = new DemoCheck(24, "City", oDemographicsFromTax.City, oDemographicsFromAFF.City, false);
                    listaddress.Add(dc);
                }
                if (oDemographicsFromTax.County.Trim() != oDemographicsFromAFF.County.Trim())
                {
                    dc = new DemoCheck(35, "County", oDemographicsFromTax.County, oDemographicsFromAFF.County, true);
                    listaddress.Add(dc);
                }
                else
                {
                    dc = new DemoCheck(35, "County", oDemographicsFromTax.County, oDemographicsFromAFF.County, false);
                    listaddress.Add(dc);
                }
                if (oDemographicsFromTax.State.Trim() != oDemographicsFromAFF.State.Trim())
                {
                    dc = new DemoCheck(25, "State", oDemographicsFromTax.State, oDemographicsFromAFF.State, true);
                    listaddress.Add(dc);
                }
                else
                {
                    dc = new DemoCheck(25, "State", oDemographicsFromTax.State, oDemographicsFromAFF.State, false);
                    listaddress.Add(dc);
                }
                if (oDemographicsFromTax.Zip.Trim() != oDemographicsFromAFF.Zip.Trim())
                {
                    dc = new DemoCheck(26, "Zip", oDemographicsFromTax.Zip, oDemographicsFromAFF.Zip, true);
                    listaddress.Add(dc);
                }
                else
                {
                    dc = new DemoCheck(26, "Zip", oDemographicsFromTax.Zip, oDemographicsFromAFF.Zip, false);
                    listaddress.Add(dc);
                }

                // dcount numbers the generated grids across both dependent loops, so the names
                // DGVDependent1, DGVDependent2 and so on stay unique and follow the order of
                // dependentLists.
                int dcount = 1;
                Dependant taxDependent1 = null;
                if (oDemographicsFromTax.Dependants != null)
                {
                    // Each return dependent is matched to a portal dependent first by SSN, then by
                    // first and last name. If neither matches, a placeholder whose text says the
                    // return will not change is used, also when the portal lists no dependents.
                    foreach (Dependant dependent in oDemographicsFromTax.Dependants)
                    {
                        // The SSN lookup uses exact equality without trimming. The name fallback
                        // is also untrimmed and case-sensitive.
                        taxDependent1 = oDemographicsFromAFF.Dependants?.FirstOrDefault(person => person.SSN == dependent.SSN);

                        if (taxDependent1 == null)
                        {
                            taxDependent1 = oDemographicsFromAFF.Dependants?.FirstOrDefault(person => person.FirstName == dependent.FirstName && person.LastName == dependent.LastName);

                            if (taxDependent1 == null)
                            {
                                DateTime oDateVal = Convert.ToDateTime("01/01/1900");
                                taxDependent1 = new Dependant((int)0, (int)0, "Will not remove dependent from Belritec tax software", "", "", "Will not change data in Belritec tax software.", "", oDateVal, false, false);
                            }
                        }

                        DataGridView tableLayoutPanel1 = new DataGridView();

                        // taxDependent1 is always non-null here after the placeholder fallback, so
                        // every return dependent gets its own grid.
                        if (taxDependent1 != null)
                        {
                            // A new grid copies the address grid's size; SetupColumnsLayout then
                            // resets its height from its row count.
                            tableLayoutPanel1.Size = new System.Drawing.Size(dataGridViewAddress.Size.Width, dataGridViewAddress.Size.Height);
                            tableLayoutPanel1.Name = "DGVDependent" + dcount.ToString();
                            tableLayoutPanel1.ReadOnly = true;
                            tableLayoutPanel1.ScrollBars = ScrollBars.Both;
                            tableLayoutPanel1.RowHeadersVisible = false;
                            tableLayoutPanel1.BackgroundColor = System.Drawing.Color.White;

                            // The grid is added to the panel before binding and then looked up
                            // again by name. The binding below is done on that looked-up control.
                            flowLayoutPanel1.Controls.Add(tableLayoutPanel1);
                            DataGridView dg1 = (DataGridView)flowLayoutPanel1.Controls[tableLayoutPanel1.Name];

                            // The heading row names the dependent by SSN. Its portal column reads
                            // "Does not exist on client view" whether or not a match was found.
                            currentItem1 = new DemoCheck((int)DemoCheckTable.InfoLine, "ID - " + dependent.SSN, "", "Does not exist on client view", true);
                            listdependents.Add(currentItem1);

                            if (dependent.FirstName.Trim() != taxDependent1.FirstName.Trim())
                            {
                                dc = new DemoCheck(27, "First Name", dependent.FirstName, taxDependent1.FirstName, true);
                                listdependents.Add(dc);
                            }
                            else
                            {
                                dc = new DemoCheck(27, "First Name", dependent.FirstName, taxDependent1.FirstName, false);
                                listdependents.Add(dc);
                            }
                            if (dependent.LastName.Trim() != taxDependent1.LastName.Trim())
                            {
                                dc = new DemoCheck(28, "Last Name", dependent.LastName, taxDependent1.LastName, true);
                                listdependents.Add(dc);
                            }
                            else
                            {
                                dc = new DemoCheck(28, "Last Name", dependent.LastName, taxDependent1.LastName, false);
                                listdependents.Add(dc);
                            }

                            if (dependent.SSN.Trim() != taxDependent1.SSN.Trim())
                            {
                                dc = new DemoCheck(31, "SSN", dependent.SSN, taxDependent1.SSN, true);
                                listdependents.Add(dc);
                            }
                            else
                            {
                                dc = new DemoCheck(31, "SSN", dependent.SSN, taxDependent1.SSN, false);
                                listdependents.Add(dc);
                            }

                            // Dependent dates are compared as short-date text. When they differ, a
                            // portal-side date printing as 01/01/1900 is blanked.
                            if (dependent.DateOfBirth.ToShortDateString() != taxDependent1.DateOfBirth.ToShortDateString())
                            {
                                sData1 = taxDependent1.DateOfBirth.ToShortDateString();
                                if (sData1 == "01/01/1900") sData1 = "";

                                dc = new DemoCheck(32, "Date of birth", dependent.DateOfBirth.ToShortDateString(), sData1, true);
                                listdependents.Add(dc);
                            }
                            else
                            {
                                dc = new DemoCheck(32, "Date of birth", dependent.DateOfBirth.ToShortDateString(), taxDependent1.DateOfBirth.ToShortDateString(), false);
                                listdependents.Add(dc);
                            }
                            if (dependent.LiveWithTaxPayerAllYear != taxDependent1.LiveWithTaxPayerAllYear)
                            {
                                dc = new DemoCheck(33, "Lived with Taxpayer All Year", dependent.LiveWithTaxPayerAllYear.ToString(), taxDependent1.LiveWithTaxPayerAllYear.ToString(), true);
                                listdependents.Add(dc);
                            }
                            else
                            {
                                dc = new DemoCheck(33, "Lived with Taxpayer All Year", dependent.LiveWithTaxPayerAllYear.ToString(), taxDependent1.LiveWithTaxPayerAllYear.ToString(), false);
                                listdependents.Add(dc);
                            }

                            sortedlistdependents = new SortableBindingList<DemoCheck>();
                            sortedlistdependents = listdependents;
                            // The list is stored in dependentLists in the same step that binds the
                            // grid, which keeps list index and grid number in step.
                            dependentLists.Add(listdependents);

                            dg1.AutoGenerateColumns = true;
                            dg1.DataSource = sortedlistdependents;

                            SetupColumnsLayout(dg1, sortedlistdependents.Count);

                            // These generated grids have no DataBindingComplete handler attached,
                            // so their heading rows are painted gray here, right after binding.
                            foreach (DataGridViewRow row in dg1.Rows)
                            { if ((int)row.Cells[0].Value == 99) row.DefaultCellStyle.BackColor = System.Drawing.Color.LightGray; }

                            dcount++;
                            // A fresh list starts for the next dependent, so the list already
                            // stored is not touched again here.
                            listdependents = new List<DemoCheck>();
                        }
                    }
                }

                taxDependent1 = null;
                // Walks the portal dependents with the same SSN-then-name lookup against the
                // return, building a grid only where the lookup fell back to the placeholder.
                // Matched portal dependents already got a grid in the first loop.
                if (oDemographicsFromAFF.Dependants != null)
                {
                    foreach (Dependant dependent in oDemographicsFromAFF.Dependants)
                    {
                        taxDependent1 = oDemographicsFromTax.Dependants?.FirstOrDefault(person => person.SSN == dependent.SSN);

                        if (taxDependent1 == null)
                        {
                            taxDependent1 = oDemographicsFromTax.Dependants?.FirstOrDefault(person => person.FirstName == dependent.FirstName && person.LastName == dependent.LastName);

                            if (taxDependent1 == null)
                            {
                                DateTime oDateVal = Convert.ToDateTime("1/1/1900");
                                taxDependent1 = new Dependant((int)0, (int)0, "", "", "", "", "New From AFF", oDateVal, false, false);
                            }
                        }

                        DataGridView tableLayoutPanel1 = new DataGridView();

                        // The placeholder made just above is recognised by the "new from aff" text
                        // that this test looks for in its SSN.
                        if (taxDependent1 != null && taxDependent1.SSN.ToLower().Contains("new from aff"))
                        {
                            tableLayoutPanel1.Size = new System.Drawing.Size(dataGridViewAddress.Size.Width, dataGridViewAddress.Size.Height);
                            tableLayoutPanel1.Name = "DGVDependent" + dcount.ToString();
                            tableLayoutPanel1.ReadOnly = true;
                            tableLayoutPanel1.ScrollBars = ScrollBars.Both;
                            tableLayoutPanel1.RowHeadersVisible = false;
                            tableLayoutPanel1.BackgroundColor = System.Drawing.Color.White;

                            flowLayoutPanel1.Controls.Add(tableLayoutPanel1);
                            DataGridView dg1 = (DataGridView)flowLayoutPanel1.Controls[tableLayoutPanel1.Name];

                            // Column meaning is the same as in the first loop: taxDependent1, here
                            // the return-side placeholder, fills the Current column, and the
                            // portal dependent fills Updated. The heading's portal column is left
                            // empty here.
                            currentItem1 = new DemoCheck((int)DemoCheckTable.InfoLine, "ID - " + dependent.SSN, "", "", true);
                            listdependents.Add(currentItem1);

                            // These comparisons do not trim, unlike those in the first loop.
                            if (dependent.FirstName != taxDependent1.FirstName)
                            {
                                dc = new DemoCheck(27, "First Name", taxDependent1.FirstName, dependent.FirstName, true);
                                listdependents.Add(dc);
                            }
                            else
                            {
                                dc = new DemoCheck(27, "First Name", taxDependent1.FirstName, dependent.FirstName, false);
                                listdependents.Add(dc);
                            }
                            if (dependent.LastName != taxDependent1.LastName)
                            {
                                dc = new DemoCheck(28, "Last Name", taxDependent1.LastName, dependent.LastName, true);
                                listdependents.Add(dc);
                            }
                            else
                            {
                                dc = new DemoCheck(28, "Last Name", taxDependent1.LastName, dependent.LastName, false);
                                listdependents.Add(dc);
                            }

                            // When the SSNs differ, the placeholder's SSN text is blanked before
                            // the row is built, so the Current column shows an empty value instead
                            // of that text.
                            if (dependent.SSN != taxDependent1.SSN)
                            {
                                taxDependent1.SSN = "";
                                dc = new DemoCheck(31, "SSN", taxDependent1.SSN, dependent.SSN, true);
                                listdependents.Add(dc);
                            }
                            else
                            {
                                dc = new DemoCheck(31, "SSN", taxDependent1.SSN, dependent.SSN, false);
                                listdependents.Add(dc);
                            }

                            // The return-side date is blanked when it prints as 1/1/1900, the
                            // value given to the placeholder above.
                            if (dependent.DateOfBirth.ToShortDateString() != taxDependent1.DateOfBirth.ToShortDateString())
                            {
                                sData2 = taxDependent1.DateOfBirth.ToShortDateString();
                                if (sData2 == "1/1/1900") sData2 = "";

                                dc = new DemoCheck(32, "Date of birth", sData2, dependent.DateOfBirth.ToShortDateString(), true);
                                listdependents.Add(dc);
                            }
                            else
                            {
                                dc = new DemoCheck(32, "Date of birth", taxDependent1.DateOfBirth.ToShortDateString(), dependent.DateOfBirth.ToShortDateString(), false);
                                listdependents.Add(dc);
                            }
                            if (dependent.LiveWithTaxPayerAllYear != taxDependent1.LiveWithTaxPayerAllYear)
                            {
                                dc = new DemoCheck(33, "Lived with Taxpayer All Year", taxDependent1.LiveWithTaxPayerAllYear.ToString(), dependent.LiveWithTaxPayerAllYear.ToString(), true);
                                listdependents.Add(dc);
                            }
                            else
                            {
                                dc = new DemoCheck(33, "Lived with Taxpayer All Year", taxDependent1.LiveWithTaxPayerAllYear.ToString(), dependent.LiveWithTaxPayerAllYear.ToString(), false);
                                listdependents.Add(dc);
                            }

                            sortedlistdependents = new SortableBindingList<DemoCheck>();
                            sortedlistdependents = listdependents;
                            dependentLists.Add(listdependents);

                            dg1.AutoGenerateColumns = true;
                            dg1.DataSource = sortedlistdependents;

                            SetupColumnsLayout(dg1, sortedlistdependents.Count);

                            foreach (DataGridViewRow row in dg1.Rows)
                            { if ((int)row.Cells[0].Value == 99) row.DefaultCellStyle.BackColor = System.Drawing.Color.LightGray; }

                            dcount++;
                            listdependents = new List<DemoCheck>();
                        }
                    }
                }

                // The three fixed grids are first bound to their full lists. showChangedDataOnly
                // then rebinds them to filtered copies, while these fields keep the full lists for
                // LabelSeeAll_Click.
                sortedlisttaxpayer = new SortableBindingList<DemoCheck>();
                sortedlisttaxpayer = listtaxpayer;
                dataGridViewTaxPayer.DataSource = sortedlisttaxpayer;
                dataGridViewTaxPayer.Invalidate();
                SetupColumnsLayout(dataGridViewTaxPayer, sortedlisttaxpayer.Count);

                sortedlistspouse = new SortableBindingList<DemoCheck>();
                sortedlistspouse = listspouse;
                dataGridViewSpouse.DataSource = sortedlistspouse;
                dataGridViewSpouse.Invalidate();
                SetupColumnsLayout(dataGridViewSpouse, sortedlistspouse.Count);

                sortedlistaddress = new SortableBindingList<DemoCheck>();
                sortedlistaddress = listaddress;
                dataGridViewAddress.DataSource = sortedlistaddress;
                dataGridViewAddress.Invalidate();
                SetupColumnsLayout(dataGridViewAddress, sortedlistaddress.Count);

                // The form therefore opens in changed-only view, which matches the label's initial
                // "See All Data" text.
                bNoChanges = showChangedDataOnly();

                // ResizeForm runs after filtering, so it measures the heights that
                // SetupColumnsLayout set for the filtered grids.
                ResizeForm();
                // With no differences, the notice text replaces any SSN warning in the shared
                // label and Download is disabled.
                if (bNoChanges)
                {
                    labelNoChanges.Visible = true;
                    DisplayWarning("There are no changes between the tax return and the taxpayer data.", true, System.Drawing.Color.Black);
                    btnImport.Enabled = false;
                }
                else
                {
                    btnImport.Enabled = true;
                }

                return listresult;
            }
            catch (Exception ex)
            {
                if (ex.InnerException != null)
                {
                    MessageBox.Show("FrmDemoCheck problem:" + ex.Message + " " + ex.InnerException.Message);
                }
                else
                {
                    MessageBox.Show("FrmDemoCheck problem:" + ex.Message);
                }
                return null;
            }
        }

        /// <summary>
        /// Hides a grid that has at most one row, which after filtering means only its heading row
        /// or none. Otherwise it shows the grid, hides columns 0 and 4, labels and sizes columns 1
        /// to 3, and sets the height from iRowCount. With bSetWordWrap true, the default and the
        /// only form called here, the height is (iRowCount + 2) × row height + 5: six rows of 22
        /// pixels give 8 × 22 + 5 = 181. Columns are addressed by index, so this depends on the
        /// order of the columns generated from DemoCheck.
        /// </summary>
        private void SetupColumnsLayout(DataGridView dataview, int iRowCount, bool bSetWordWrap = true)
        {
            if (!(dataview.Rows.Count > 1))
            {
                dataview.Hide();
            }
            else
            {
                dataview.Show();
                dataview.ReadOnly = true;
                dataview.ScrollBars = ScrollBars.Both;
                // Only the field label and the two values stay visible; the numeric code and the
                // differs flag are hidden.
                dataview.Columns[0].Visible = false;
                dataview.Columns[4].Visible = false;

                dataview.Columns[1].HeaderText = "";
                dataview.Columns[1].FillWeight = 30;
                dataview.Columns[1].Width = 125;
                dataview.Columns[2].HeaderText = "Current (From Belritec Tax)";
                dataview.Columns[2].FillWeight = 35;
                dataview.Columns[2].Width = 190;
                dataview.Columns[3].HeaderText = "Updated (By Taxpayer)";
                dataview.Columns[3].FillWeight = 35;
                dataview.Columns[3].Width = 190;

                int iHeight = 0;
                if (bSetWordWrap)
                {
                    iHeight = dataview.Rows[0].Height;
                    dataview.Height = ((iRowCount + 2) * iHeight) + 5;
                }
                else
                {
                    iHeight = dataview.Rows[0].Height;
                    dataview.Height = ((iRowCount + 1) * iHeight);
                }
            }
        }

        /// <summary>
        /// Fires after every rebind of the taxpayer grid, in both views, so heading rows stay gray.
        /// The cast expects the first cell to hold a boxed int.
        /// </summary>
        private void dataGridViewTaxPayer_DataBindingComplete(object sender, DataGridViewBindingCompleteEventArgs e)
        {
            foreach (DataGridViewRow row in dataGridViewTaxPayer.Rows)
            { if ((int)row.Cells[0].Value == 99) row.DefaultCellStyle.BackColor = System.Drawing.Color.LightGray; }
        }

        /// <summary>
        /// Same gray-heading pass for the spouse grid after each rebind.
        /// </summary>
        private void dataGridViewSpouse_DataBindingComplete(object sender, DataGridViewBindingCompleteEventArgs e)
        {
            foreach (DataGridViewRow row in dataGridViewSpouse.Rows)
            { if ((int)row.Cells[0].Value == 99) row.DefaultCellStyle.BackColor = System.Drawing.Color.LightGray; }
        }

        /// <summary>
        /// Same gray-heading pass for the address grid after each rebind.
        /// </summary>
        private void dataGridViewAddress_DataBindingComplete(object sender, DataGridViewBindingCompleteEventArgs e)
        {
            foreach (DataGridViewRow row in dataGridViewAddress.Rows)
            { if ((int)row.Cells[0].Value == 99) row.DefaultCellStyle.BackColor = System.Drawing.Color.LightGray; }
        }

        private void dataGridViewDependents_DataBindingComplete(object sender, DataGridViewBindingCompleteEventArgs e)
        {
        }

        /// <summary>
        /// Closes the form without writing any file.
        /// </summary>
        private void btnCancel_Click_2(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Toggles on the label's own text. Any text containing "all", in any case, switches to all
        /// rows and sets "See changed data only", which has no "all", so the next click takes the
        /// other branch. Starting from "See All Data", the first click shows all rows and the
        /// second filters again and sets "See all data".
        /// </summary>
        private void LabelSeeAll_Click(object sender, EventArgs e)
        {
            Label labelSeeAll = (Label)sender;

            if (labelSeeAll.Text.ToLower().Contains("all"))
            {
                labelSeeAll.Text = "See changed data only";
                dataGridViewTaxPayer.DataSource = sortedlisttaxpayer;
                dataGridViewTaxPayer.Invalidate();
                SetupColumnsLayout(dataGridViewTaxPayer, sortedlisttaxpayer.Count);

                dataGridViewSpouse.DataSource = sortedlistspouse;
                dataGridViewSpouse.Invalidate();
                SetupColumnsLayout(dataGridViewSpouse, sortedlistspouse.Count);

                dataGridViewAddress.DataSource = sortedlistaddress;
                dataGridViewAddress.Invalidate();
                SetupColumnsLayout(dataGridViewAddress, sortedlistaddress.Count);

                // dg2 only carries the name being looked up. Grid i is bound to the list at index
                // i-1 of dependentLists.
                DataGridView dg2 = new DataGridView();
                int i = 1;
                foreach (List<DemoCheck> dc in dependentLists)
                {
                    dg2.Name = "DGVDependent" + i.ToString();
                    DataGridView dg1 = (DataGridView)flowLayoutPanel1.Controls[dg2.Name];
                    dg1.AutoGenerateColumns = true;
                    dg1.DataSource = dc;

                    SetupColumnsLayout(dg1, dc.Count);

                    i++;
                }

                ResizeForm();

                // Download is enabled in the all-rows view, then disabled again if the last filter
                // found no changes. bNoChanges is not recomputed in this branch.
                btnImport.Enabled = true;
                labelNoChanges.Visible = false;
                if (bNoChanges)
                {
                    labelNoChanges.Visible = true;
                    DisplayWarning("There are no changes between the tax return and the taxpayer data.", true, System.Drawing.Color.Black);
                    btnImport.Enabled = false;
                }

                // Refresh and DoEvents repaint the form before the handler returns.
                Refresh();
                Application.DoEvents();
            }
            else
            {
                labelSeeAll.Text = "See all data";
                // Filtering again recomputes bNoChanges. When nothing differs the form height
                // drops to 130; otherwise the current size is kept.
                bNoChanges = showChangedDataOnly();

                if (bNoChanges)
                {
                    labelNoChanges.Visible = true;
                    btnImport.Enabled = false;
                    Height = 130;
                }
            }
        }

        /// <summary>
        /// Rebinds every grid to a new list of its rows whose differs flag is set, then reports
        /// whether no grid has more than one row left. Each heading row passes the filter, so a
        /// section with no differences keeps exactly one row and SetupColumnsLayout hides it.
        /// Returns true when nothing differs. It returns false both when differences exist and when
        /// an exception occurs.
        /// </summary>
        private bool showChangedDataOnly()
        {
            bool theSame = true;

            try
            {
                IEnumerable<DemoCheck> list = sortedlisttaxpayer;
                list = list.Where(d => d.NotTheSame);
                dataGridViewTaxPayer.DataSource = list.ToList();
                dataGridViewTaxPayer.Invalidate();
                SetupColumnsLayout(dataGridViewTaxPayer, list.ToList().Count);

                IEnumerable<DemoCheck> list2 = sortedlistspouse;
                list2 = list2.Where(d => d.NotTheSame);
                dataGridViewSpouse.DataSource = list2.ToList();
                dataGridViewSpouse.Invalidate();
                SetupColumnsLayout(dataGridViewSpouse, list2.ToList().Count);

                IEnumerable<DemoCheck> list3 = sortedlistaddress;
                list3 = list3.Where(d => d.NotTheSame);
                dataGridViewAddress.DataSource = list3.ToList();
                dataGridViewAddress.Invalidate();
                SetupColumnsLayout(dataGridViewAddress, list3.ToList().Count);

                DataGridView dg2 = new DataGridView();
                int i = 1;
                foreach (List<DemoCheck> dc in dependentLists)
                {
                    dg2.Name = "DGVDependent" + i.ToString();
                    DataGridView dg1 = (DataGridView)flowLayoutPanel1.Controls[dg2.Name];

                    IEnumerable<DemoCheck> listD = dc;
                    listD = listD.Where(d => d.NotTheSame);
                    dg1.AutoGenerateColumns = true;
                    dg1.DataSource = listD.ToList();
                    SetupColumnsLayout(dg1, listD.ToList().Count);

                    i++;
                }

                // The scan covers every grid in the panel, the three fixed ones and the dependent
                // grids alike. Any grid with two or more rows means at least one field differs.
                foreach (DataGridView dv in flowLayoutPanel1.Controls.OfType<DataGridView>())
                {
                    if (dv.RowCount > 1)
                    {
                        theSame = false;
                        break;
                    }
                }

                Refresh();
                Application.DoEvents();
                return theSame;
            }
            catch (Exception ex)
            {
                if (ex.InnerException != null)
                {
                    MessageBox.Show("Something happened:" + ex.Message + " " + ex.InnerException.Message);
                }
                else
                {
                    MessageBox.Show("Something happened:" + ex.Message);
                }
                return false;
            }
        }

        /// <summary>
        /// Passes the portal profile and the return SSN to BuildDFile and reports its boolean
        /// result in a message box. The form closes in either case.
        /// </summary>
        private void btnImport_Click_1(object sender, EventArgs e)
        {
            string sMessage = "The download was successful." + System.Environment.NewLine + "To import, reopen the return in Belritec Tax.";

            ImportFromAff iff = new ImportFromAff();

            if (iff.BuildDFile(oDemographicsFromAFF, sSSN))
            {
                MessageBox.Show(sMessage, "Download Profile",
                                     MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            else
            {
                sMessage = "The import was not successful.";
                MessageBox.Show(sMessage, "Download Profile",
                                     MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            Close();
        }

        /// <summary>
        /// Sums the heights of grids with more than one row. The form is set to the taxpayer grid's
        /// width plus 45, and to that sum plus 130 in height. Example: grids of 181 and 203 pixels
        /// give 384 + 130 = 514 high and 515 + 45 = 560 wide. A sum above 800 is replaced by 775,
        /// so the form is at most 905 high.
        /// </summary>
        private void ResizeForm()
        {
            int iHeightLow = 130;
            int iWidth = 45;
            int iTotalHeight = 0;
            foreach (var c in flowLayoutPanel1.Controls)
            {
                if (c is DataGridView)
                {
                    if (((DataGridView)c).RowCount > 1)
                    {
                        iTotalHeight += ((DataGridView)c).Height;
                    }
                }
            }
            // cap the height so the panel shows scroll bars
            if (iTotalHeight > 800)
            {
                iTotalHeight = 775;

            }

            Size = new System.Drawing.Size(dataGridViewTaxPayer.Width + iWidth, iTotalHeight + iHeightLow);
        }

        /// <summary>
        /// labelNoChanges serves both the SSN warning and the no-changes notice. The last call
        /// decides its text, colour and visibility.
        /// </summary>
        private void DisplayWarning(string sMessage, bool bShow, System.Drawing.Color setColor)
        {
            labelNoChanges.Text = sMessage;
            labelNoChanges.ForeColor = setColor;
            labelNoChanges.Visible = bShow;
        }

        /// <summary>
        /// Attached to the taxpayer grid's CellContentClick; it does nothing.
        /// </summary>
        private void dataGridViewTaxPayer_CellContentClick(object sender, DataGridViewCellEventArgs e)
        {

        }
    }
}
