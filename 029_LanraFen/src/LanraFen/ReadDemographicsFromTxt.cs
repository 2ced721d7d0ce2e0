/*
 * Turns text exports of a tax return into application objects. FileHelpers engines parse each
 * export into a list of typed records, and the Bind methods map those records onto a Demographics
 * object or onto the inputs of a CheckList. GetCurrentDemographics runs the whole demographics
 * path: it calls the export, reads and deletes the file it names, rejects non-1040 returns, then
 * binds. Checklist building depends on call order. Headers go in first, the four BindCheckList
 * parts then add children numbered from a shared dCount and linked by ParentID, and
 * RemoveHeadersWOChildren drops headers that have no children.
 */
using ApiServices.Models;
using FileHelpers;
using MVCWEBAPI.Models;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace LanraFen
{
    /// <summary>
    /// GetCurrentDemographics creates a fresh instance for each lookup, so the lists cached below
    /// belong to whichever instance did the reading.
    /// </summary>
    class ReadDemographicsFromTxt
    {
        /// <summary>
        /// Entry point of the native export library. The four strings are ANSI BSTRs passed by ref,
        /// the return value is a 32-bit int, and the code below treats zero as failure.
        /// </summary>
        // NETTOPB.DLL is the tax program's native library; Mono cannot pass its AnsiBStr strings, so the
        // call goes to the managed stand-in (stubs/NETTOPB).
        public static Int32 GetLanraFenReport(ref string passedString, ref string taxYearIn, ref string reportNumer, ref string OutReportPath) =>
            NETTOPB.TaxProgram.GetLanraFenReport(ref passedString, ref taxYearIn, ref reportNumer, ref OutReportPath);
        public string filePath { get; private set; }
        public string filename { get; private set; }

        /// <summary>
        /// Set only by ReadFile on success and left unchanged on failure. BindData tests it for
        /// null as a gate even though it binds the list passed to it, so ReadFile must have
        /// succeeded on the same instance first.
        /// </summary>
        public List<DemographicsText> oDemoTextData { get; private set; }
        /// <summary>
        /// Set only by ReadPriorYearFile on success. The Part2 to Part4 readers cache nothing, and
        /// the Bind methods take their lists as arguments.
        /// </summary>
        public List<PriorYearData> oPriorYearData { get; private set; }

        public void GetRecord()
        {
            var oReadFile = new FileHelperAsyncEngine<DemographicsText>();
            using (oReadFile.BeginReadFile("YourFile.txt"))
            {
                foreach (DemographicsText record in oReadFile)
                {
                }
            }
        }
        /// <summary>
        /// Parses a demographics export into one DemographicsText per record, using the layout
        /// declared on that type. On success it returns the list and caches it in oDemoTextData. It
        /// returns null when the file holds any bad record or reading throws. An empty file gives
        /// an empty list, not null.
        /// </summary>
        public List<DemographicsText> ReadFile(string fileName)
        {
            try
            {
                FileHelperEngine<DemographicsText> engine = new FileHelperEngine<DemographicsText>();
                // SaveAndContinue makes the engine collect malformed lines in ErrorManager instead
                // of throwing on the first one, so the count below sees every bad line.
                engine.ErrorManager.ErrorMode = ErrorMode.SaveAndContinue;
                DemographicsText[] res = engine.ReadFile(fileName);

                // One bad line discards the whole result: with 100 lines and 1 error the caller
                // still gets null, and oDemoTextData keeps whatever value it held before.
                if (engine.ErrorManager.ErrorCount > 0)
                {
                    // The relative name resolves against the process's current directory. All four
                    // readers target this same file name when they find bad records.
                    engine.ErrorManager.SaveErrors("Errors.txt");
                    return null;
                }

                oDemoTextData = res.ToList();
                return oDemoTextData;
            }
            catch (Exception ex)
            {
                // Exceptions such as a missing or unreadable file land here. The inner exception's
                // message is appended when there is one, and null then signals failure just as a
                // bad record does.
                if (ex.InnerException != null)
                {
                    MessageBox.Show("Something happened:" + ex.Message + " " + ex.InnerException.Message);
                }
                else
                {
                    MessageBox.Show("Something happened:" + ex.Message);
                }
                return null;
            }
        }

        /// <summary>
        /// Same read, validate and return flow as ReadFile for the first prior-year layout; on
        /// success the list is also cached in oPriorYearData. A null passed on to BindCheckList
        /// makes its foreach throw, which ends in that method's catch block with a false result.
        /// </summary>
        public List<PriorYearData> ReadPriorYearFile(string fileName)
        {
            try
            {
                FileHelperEngine<PriorYearData> engine = new FileHelperEngine<PriorYearData>();
                engine.ErrorManager.ErrorMode = ErrorMode.SaveAndContinue;
                PriorYearData[] res = engine.ReadFile(fileName);

                if (engine.ErrorManager.ErrorCount > 0)
                {
                    engine.ErrorManager.SaveErrors("Errors.txt");
                    return null;
                }

                oPriorYearData = res.ToList();
                return oPriorYearData;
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
                return null;
            }
        }

        /// <summary>
        /// Reads the second prior-year layout. Unlike the first two readers it caches nothing, so
        /// the result lives only in the caller; BindCheckListPart2 and BindCheckListPart4 both take
        /// this list.
        /// </summary>
        public List<PriorYearDataPart2> ReadPriorYearFilePart2(string fileName)
        {
            try
            {
                FileHelperEngine<PriorYearDataPart2> engine = new FileHelperEngine<PriorYearDataPart2>();
                engine.ErrorManager.ErrorMode = ErrorMode.SaveAndContinue;
                PriorYearDataPart2[] res = engine.ReadFile(fileName);

                if (engine.ErrorManager.ErrorCount > 0)
                {
                    engine.ErrorManager.SaveErrors("Errors.txt");
                    return null;
                }

                return res.ToList();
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
                return null;
            }
        }

        /// <summary>
        /// Reads the third prior-year layout for BindCheckListPart3. Bad records are logged to the
        /// same Errors.txt and yield null, exactly as in the other readers.
        /// </summary>
        public List<PriorYearDataPart3> ReadPriorYearFilePart3(string fileName)
        {
            try
            {
                FileHelperEngine<PriorYearDataPart3> engine = new FileHelperEngine<PriorYearDataPart3>();
                engine.ErrorManager.ErrorMode = ErrorMode.SaveAndContinue;
                PriorYearDataPart3[] res = engine.ReadFile(fileName);

                if (engine.ErrorManager.ErrorCount > 0)
                {
                    engine.ErrorManager.SaveErrors("Errors.txt");
                    return null;
                }

                return res.ToList();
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
                return null;
            }
        }

        /// <summary>
        /// Reads the fourth prior-year layout for BindCheckListPart4. It caches nothing and returns
        /// null on any bad record or exception.
        /// </summary>
        public List<PriorYearDataPart4> ReadPriorYearFilePart4(string fileName)
        {
            try
            {
                FileHelperEngine<PriorYearDataPart4> engine = new FileHelperEngine<PriorYearDataPart4>();
                engine.ErrorManager.ErrorMode = ErrorMode.SaveAndContinue;
                PriorYearDataPart4[] res = engine.ReadFile(fileName);

                if (engine.ErrorManager.ErrorCount > 0)
                {
                    engine.ErrorManager.SaveErrors("Errors.txt");
                    return null;
                }

                return res.ToList();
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
                return null;
            }
        }

        /// <summary>
        /// Writes the records out in the DemographicsText layout. Returns true once the engine call
        /// returns, and false after showing a message if it throws.
        /// </summary>
        public bool WriteFile(string fileName, List<DemographicsText> demographics)
        {
            try
            {
                // The non-generic engine takes the record type at runtime. It is given the same
                // DemographicsText type whose layout ReadFile parses.
                FileHelperEngine engine = new FileHelperEngine(typeof(DemographicsText));

                // To Write use:
                engine.WriteFile(fileName, demographics);

                return true;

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
        /// Adds one header item per dictionary entry, named by its key, and bumps dCount once per
        /// header. It must run before the BindCheckList parts so that child numbers start after the
        /// headers and RemoveHeadersWOChildren has headers to examine. Example: dCount 1 with four
        /// headers leaves dCount at 5, and the first child added later gets InputNumber 5. Returns
        /// false only if an exception is thrown.
        /// </summary>
        public bool BindCheckListHeaders(ref CheckList oCheckList, Dictionary<string, double> CheckListHeaders, ref double dCount)
        {
            try
            {
                CheckListItem oCheckListItem;
                // Every Bind method sets this same title, so the order of calls does not change
                // it.
                oCheckList.Title = "Check List";

                if (oCheckList != null)
                {
                    // Headers are added in the dictionary's enumeration order. The Part3 and Part4
                    // binders later sort all inputs by name, so this order does not survive to the
                    // end.
                    foreach (var checkListItem in CheckListHeaders)
                    {
                        oCheckListItem = new CheckListItem();

                        oCheckListItem.DisplayName = checkListItem.Key;
                        // Every item built in this class has Type 3, Value false and an empty
                        // UniqueIdentifier; only DisplayName, ParentID and InputNumber tell items
                        // apart.
                        oCheckListItem.Type = 3;
                        oCheckListItem.Value = false;
                        oCheckListItem.UniqueIdentifier = "";
                        // InputNumber 0 marks an item as a header: RemoveHeadersWOChildren finds
                        // headers by InputNumber == 0 and their children by InputNumber > 0.
                        oCheckListItem.InputNumber = 0;
                        // A header's ParentID holds its own dictionary value. Children store that
                        // same value in their ParentID, and that match is the only link between a
                        // header and its children.
                        oCheckListItem.ParentID = checkListItem.Value;

                        oCheckList.inputs.Add(oCheckListItem);
                        // The counter advances even though headers keep InputNumber 0, so child
                        // numbers start past the header count. If dCount starts at 0 and no header
                        // is added, the first child gets InputNumber 0 and is then treated as a
                        // header.
                        dCount++;
                    }
                }
                return true;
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
        /// Deletes each of the four named headers (Income, Deductions, Credits/Payments, Other)
        /// that has no child, changing the list passed in and returning it. A child is any item
        /// with InputNumber &gt; 0 whose ParentID equals the header's dictionary value. Call it
        /// after all BindCheckList parts so every child is already present. Returns null after a
        /// message if anything throws.
        /// </summary>
        public CheckList RemoveHeadersWOChildren(CheckList oCheckList, Dictionary<string, double> CheckListHeaders)
        {
            try
            {
                CheckList oCheckListOut = new CheckList();

                oCheckList.Title = "Check List";

                if (oCheckList != null)
                {
                    // The header name is looked up through the dictionary with Where rather than
                    // the indexer, so a missing key yields null instead of throwing. A null name
                    // is then compared against DisplayName, and the header must also carry
                    // InputNumber 0.
                    var oCheckListItemIncomeHdr = oCheckList.inputs.Find(x => x.InputNumber == 0 && x.DisplayName == CheckListHeaders.Where(kvp => kvp.Key == "Income").Select(kvp => kvp.Key).FirstOrDefault());
                    var oCheckListItemDeductionsHdr = oCheckList.inputs.Find(x => x.InputNumber == 0 && x.DisplayName == CheckListHeaders.Where(kvp => kvp.Key == "Deductions").Select(kvp => kvp.Key).FirstOrDefault());
                    var oCheckListItemCreditsHdr = oCheckList.inputs.Find(x => x.InputNumber == 0 && x.DisplayName == CheckListHeaders.Where(kvp => kvp.Key == "Credits/Payments").Select(kvp => kvp.Key).FirstOrDefault());
                    var oCheckListItemOthersHdr = oCheckList.inputs.Find(x => x.InputNumber == 0 && x.DisplayName == CheckListHeaders.Where(kvp => kvp.Key == "Other").Select(kvp => kvp.Key).FirstOrDefault());

                    // Only the existence of one child matters, so FirstOrDefault stops at the
                    // first match. A missing key yields 0 as the ParentID to match. Example: with
                    // Other mapped to 4 and no item with InputNumber > 0 carrying ParentID 4,
                    // oCheckListItemOthers is null and the Other header is removed below.
                    CheckListItem oCheckListItemIncome = oCheckList.inputs.FirstOrDefault(x => x.InputNumber > 0 && x.ParentID == CheckListHeaders.Where(kvp => kvp.Key == "Income").Select(kvp => kvp.Value).FirstOrDefault());
                    CheckListItem oCheckListItemDeductions = oCheckList.inputs.FirstOrDefault(x => x.InputNumber > 0 && x.ParentID == CheckListHeaders.Where(kvp => kvp.Key == "Deductions").Select(kvp => kvp.Value).FirstOrDefault());
                    CheckListItem oCheckListItemCredits = oCheckList.inputs.FirstOrDefault(x => x.InputNumber > 0 && x.ParentID == CheckListHeaders.Where(kvp => kvp.Key == "Credits/Payments").Select(kvp => kvp.Value).FirstOrDefault());
                    CheckListItem oCheckListItemOthers = oCheckList.inputs.FirstOrDefault(x => x.InputNumber > 0 && x.ParentID == CheckListHeaders.Where(kvp => kvp.Key == "Other").Select(kvp => kvp.Value).FirstOrDefault());

                    // List.Remove returns false instead of throwing when the header reference is
                    // null or not in the list, so a header that was never found is simply left
                    // alone.
                    if (oCheckListItemIncome == null)
                    {
                        oCheckList.inputs.Remove(oCheckListItemIncomeHdr);
                    }
                    if (oCheckListItemDeductions == null)
                    {
                        oCheckList.inputs.Remove(oCheckListItemDeductionsHdr);
                    }
                    if (oCheckListItemCredits == null)
                    {
                        oCheckList.inputs.Remove(oCheckListItemCreditsHdr);
                    }
                    if (oCheckListItemOthers == null)
                    {
                        oCheckList.inputs.Remove(oCheckListItemOthersHdr);
                    }
                }
                // The object that came in is returned, already modified, so the caller's reference
                // and the return value point to the same checklist.
                return oCheckList;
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
                return null;
            }
        }

        /// <summary>
        /// Fills oDemographics from demographic export rows. The first row supplies the taxpayer,
        /// spouse and address, and every row, the first included, may add one dependant. The object
        /// passed in must already hold TaxPayer and Spouse instances, since fields are written
        /// straight onto them. Returns true even when the gate below skips all work. Returns false
        /// after a message if a row throws, and any assignments made before the failure stay in
        /// place.
        /// </summary>
        public bool BindData(ref Demographics oDemographics, List<DemographicsText> demographicsTextListIn)
        {
            try
            {
                // Binding runs only when this instance's oDemoTextData is set, that is, after a
                // successful ReadFile on the same object. The rows themselves come from
                // demographicsTextListIn. GetCurrentDemographics meets this condition by reading
                // and binding on one instance.
                if (oDemoTextData != null)
                {
                    int iCount = 0;

                    // Dependants is replaced with a fresh empty list on each call, so binding
                    // twice does not double the dependants. An empty row list leaves it empty and
                    // the people untouched.
                    oDemographics.Dependants = null;
                    oDemographics.Dependants = new List<Dependant>();
                    foreach (var demoTextItem in demographicsTextListIn)
                    {
                        Dependant oDependant;
                        DateTime dtOutTest;
                        bool bVerifyDep;

                        // iCount counts rows seen, not dependants added, so only the very first
                        // row fills the household fields, even when that row's own dependant is
                        // dropped.
                        if (iCount == 0)
                        {
                            oDemographics.TaxPayer.FirstName = demoTextItem.tpfirst;
                            oDemographics.TaxPayer.LastName = demoTextItem.tplast;
                            oDemographics.TaxPayer.SSN = demoTextItem.tpid;
                            oDemographics.TaxPayer.CellPhone = demoTextItem.tpcell;
                            // A date keeps its parsed value only when it parses and its year is
                            // after 1900; in any other case the current date and time is stored.
                            // Examples: "1980-03-15" keeps that date. "1900-01-01" gives
                            // DateTime.Now because 1900 is not greater than 1900. An empty string
                            // fails to parse and also gives DateTime.Now.
                            if (DateTime.TryParse(demoTextItem.tpdob, out dtOutTest))
                            {
                                if (Convert.ToDateTime(demoTextItem.tpdob).Year > 1900)
                                {
                                    oDemographics.TaxPayer.DateOfBirth = Convert.ToDateTime(demoTextItem.tpdob);
                                }
                                else
                                {
                                    oDemographics.TaxPayer.DateOfBirth = DateTime.Now;
                                }
                            }
                            else
                            {
                                // When TryParse fails, dtOutTest holds default(DateTime), whose
                                // year is 1, so this branch always ends in the DateTime.Now
                                // assignment.
                                if (dtOutTest.Year > 1900)
                                {
                                    oDemographics.TaxPayer.DateOfBirth = Convert.ToDateTime(demoTextItem.tpdob);
                                }
                                else
                                {
                                    oDemographics.TaxPayer.DateOfBirth = DateTime.Now;
                                }
                            }
                            oDemographics.TaxPayer.Email = demoTextItem.tpemail;

                            // Spouse fields come from the same first row and follow the same date
                            // rule. Blank columns are copied as they are rather than cleared.
                            oDemographics.Spouse.FirstName = demoTextItem.spfirst;
                            oDemographics.Spouse.LastName = demoTextItem.splast;
                            oDemographics.Spouse.SSN = demoTextItem.spid;
                            oDemographics.Spouse.CellPhone = demoTextItem.spcell;
                            if (DateTime.TryParse(demoTextItem.spdob, out dtOutTest))
                            {
                                if (Convert.ToDateTime(demoTextItem.spdob).Year > 1900)
                                {
                                    oDemographics.Spouse.DateOfBirth = Convert.ToDateTime(demoTextItem.spdob);
                                }
                                else
                                {
                                    oDemographics.Spouse.DateOfBirth = DateTime.Now;
                                }
                            }
                            else
                            {
                                if (dtOutTest.Year > 1900)
                                {
                                    oDemographics.Spouse.DateOfBirth = Convert.ToDateTime(demoTextItem.spdob);
                                }
                                else
                                {
                                    oDemographics.Spouse.DateOfBirth = DateTime.Now;
                                }
                            }
                            oDemographics.Spouse.Email = demoTextItem.spemail;
                            // Address fields are taken only from the first row; the address
                            // columns of later rows are ignored.
                            oDemographics.Address = demoTextItem.address;
                            oDemographics.City = demoTextItem.city;
                            oDemographics.County = demoTextItem.county;
                            oDemographics.State = demoTextItem.state;
                            oDemographics.Zip = demoTextItem.zip;
                        }

                        // Each row yields one candidate dependant, built from its dependant
                        // columns whether or not the household fields were read from that row.
                        oDependant = new Dependant();
                        oDependant.FirstName = demoTextItem.depfirst;
                        oDependant.LastName = demoTextItem.deplast;
                        oDependant.SSN = demoTextItem.depid;
                        // Dependant birth dates use the same 1900 cutoff and DateTime.Now fallback
                        // as the taxpayer's.
                        if (DateTime.TryParse(demoTextItem.depdob, out dtOutTest))
                        {
                            if (Convert.ToDateTime(demoTextItem.depdob).Year > 1900)
                            {
                                oDependant.DateOfBirth = Convert.ToDateTime(demoTextItem.depdob);
                            }
                            else
                            {
                                oDependant.DateOfBirth = DateTime.Now;
                            }
                        }
                        else
                        {
                            if (dtOutTest.Year > 1900)
                            {
                                oDependant.DateOfBirth = Convert.ToDateTime(demoTextItem.depdob);
                            }
                            else
                            {
                                oDependant.DateOfBirth = DateTime.Now;
                            }
                        }
                        // Only "x" or "X" marks the dependant as living with the taxpayer all
                        // year; any other text, blank included, sets false.
                        if (demoTextItem.depwith.ToLower() == "x")
                        {
                            oDependant.LiveWithTaxPayerAllYear = true;
                        }
                        else
                        {
                            oDependant.LiveWithTaxPayerAllYear = false;
                        }

                        //add if at least one relevant item exists
                        bVerifyDep = true;
                        // A row counts as a dependant only if its first name, last name or SSN has
                        // non-blank text after trimming. Example: a row holding only a birth date
                        // and an "x" is dropped.
                        if (oDependant.FirstName.Trim() == "" && oDependant.LastName.Trim() == "" && oDependant.SSN.Trim() == "")
                        {
                            bVerifyDep = false;
                        }
                        if (bVerifyDep)
                        {
                            oDemographics.Dependants.Add(oDependant);
                        }
                        // The row counter moves on for every row, whether its dependant was kept
                        // or dropped.
                        iCount++;
                    }
                }

                return true;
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
        /// Adds child items for the first prior-year layout. Each row is tested against a fixed
        /// list of fields. A field adds an item when it is filled in and no existing item's
        /// DisplayName contains the item's search text. Names repeated across rows, or left by
        /// earlier calls on the same list, therefore add only one item. Each new item takes the
        /// current dCount as InputNumber and bumps it. Example: dCount 5 and a row with an employer
        /// and a 1099-R payer gives items 5 and 6 and leaves dCount at 7.
        /// </summary>
        public bool BindCheckList(ref CheckList oCheckList, List<PriorYearData> priorYearFileTextList, ref double dCount, Dictionary<string, double> CheckListHeaders)
        {
            try
            {
                CheckListItem oCheckListItem;
                oCheckList.Title = "Check List";

                if (oCheckList != null)
                {
                    // Rows are processed in file order, and within a row the checks run top to
                    // bottom. That order decides which item is added when two search texts
                    // overlap.
                    foreach (var priorYearItem in priorYearFileTextList)
                    {
                        // This duplicate test searches for the employer name alone, without the
                        // "W2 - " prefix. Any existing item whose name contains it, of any kind,
                        // suppresses the W-2 item. Example: an existing "1099-R - Employer X"
                        // keeps a W-2 from employer "Employer X" out.
                        if (oCheckList.inputs.FindIndex(item => item.DisplayName.Contains(priorYearItem.W2EmployerName)) == -1 && priorYearItem.W2EmployerName != "")
                        {
                            oCheckListItem = new CheckListItem();
                            oCheckListItem.DisplayName = "W2 - " + priorYearItem.W2EmployerName;
                            oCheckListItem.Type = 3;
                            oCheckListItem.Value = false;
                            oCheckListItem.UniqueIdentifier = "";
                            // The dictionary indexer throws KeyNotFoundException when "Income" is
                            // missing. That lands in the catch block and returns false, and the
                            // items added so far are kept.
                            oCheckListItem.ParentID = CheckListHeaders["Income"];
                            // InputNumber is read before dCount advances, so numbers are
                            // consecutive. As long as the same counter is passed to every part,
                            // they are also unique across the whole list.
                            oCheckListItem.InputNumber = dCount;
                            oCheckList.inputs.Add(oCheckListItem);
                            dCount++;
                        }
                        // For the other named items the search text includes the prefix, so only
                        // an item of the same kind and name counts as a duplicate.
                        if(oCheckList.inputs.FindIndex(item => item.DisplayName.Contains("1099-R - " + priorYearItem.PayerName1099R)) == -1 && priorYearItem.PayerName1099R != "")
                        {
                            oCheckListItem = new CheckListItem();
                            oCheckListItem.DisplayName = "1099-R - " + priorYearItem.PayerName1099R;
                            oCheckListItem.Type = 3;
                            oCheckListItem.Value = false;
                            oCheckListItem.UniqueIdentifier = "";
                            oCheckListItem.ParentID = CheckListHeaders["Income"];
                            oCheckListItem.InputNumber = dCount;

                            oCheckList.inputs.Add(oCheckListItem);
                            dCount++;
                        }
                        if (oCheckList.inputs.FindIndex(item => item.DisplayName.Contains("Business income - " + priorYearItem.SchCName)) == -1 && priorYearItem.SchCName != "")
                        {
                            oCheckListItem = new CheckListItem();
                            oCheckListItem.DisplayName = "Business income - " + priorYearItem.SchCName;
                            oCheckListItem.Type = 3;
                            oCheckListItem.Value = false;
                            oCheckListItem.UniqueIdentifier = "";
                            oCheckListItem.ParentID = CheckListHeaders["Income"];
                            oCheckListItem.InputNumber = dCount;

                            oCheckList.inputs.Add(oCheckListItem);
                            dCount++;
                        }
                        // The three K-1 sources share one prefix, so the same name appearing as
                        // 1041, 1065 and 1120S produces a single "Schedule K-1 - name" item.
                        if (oCheckList.inputs.FindIndex(item => item.DisplayName.Contains("Schedule K-1 - " + priorYearItem.SchK1Name1041)) == -1 && priorYearItem.SchK1Name1041 != "")
                        {
                            oCheckListItem = new CheckListItem();
                            oCheckListItem.DisplayName = "Schedule K-1 - " + priorYearItem.SchK1Name1041;
                            oCheckListItem.Type = 3;
                            oCheckListItem.Value = false;
                            oCheckListItem.UniqueIdentifier = "";
                            oCheckListItem.ParentID = CheckListHeaders["Income"];
                            oCheckListItem.InputNumber = dCount;
                            oCheckList.inputs.Add(oCheckListItem);
                            dCount++;
                        }
                        if (oCheckList.inputs.FindIndex(item => item.DisplayName.Contains("Schedule K-1 - " + priorYearItem.SchK1Name1065)) == -1 && priorYearItem.SchK1Name1065 != "")
                        {
                            oCheckListItem = new CheckListItem();
                            oCheckListItem.DisplayName = "Schedule K-1 - " + priorYearItem.SchK1Name1065;
                            oCheckListItem.Type = 3;
                            oCheckListItem.Value = false;
                            oCheckListItem.UniqueIdentifier = "";
                            oCheckListItem.ParentID = CheckListHeaders["Income"];
                            oCheckListItem.InputNumber = dCount;

                            oCheckList.inputs.Add(oCheckListItem);
                            dCount++;
                        }
                        if (oCheckList.inputs.FindIndex(item => item.DisplayName.Contains("Schedule K-1 - " + priorYearItem.SchK1Name1120S)) == -1 && priorYearItem.SchK1Name1120S != "")
                        {
                            oCheckListItem = new CheckListItem();
                            oCheckListItem.DisplayName = "Schedule K-1 - " + priorYearItem.SchK1Name1120S;
                            oCheckListItem.Type = 3;
                            oCheckListItem.Value = false;
                            oCheckListItem.UniqueIdentifier = "";
                            oCheckListItem.ParentID = CheckListHeaders["Income"];
                            oCheckListItem.InputNumber = dCount;

                            oCheckList.inputs.Add(oCheckListItem);
                            dCount++;
                        }
                        // Amount fields are tested as text, and both "0" and empty mean there is
                        // nothing to list. A value such as "0.00" is not "0" and still adds the
                        // item.
                        if (oCheckList.inputs.FindIndex(item => item.DisplayName.Contains("RRB-1099-R")) == -1 && priorYearItem.RRB != "0" && priorYearItem.RRB != "")
                        {
                            oCheckListItem = new CheckListItem();
                            oCheckListItem.DisplayName = "RRB-1099-R Distributions";
                            oCheckListItem.Type = 3;
                            oCheckListItem.Value = false;
                            oCheckListItem.UniqueIdentifier = "";
                            oCheckListItem.ParentID = CheckListHeaders["Income"];
                            oCheckListItem.InputNumber = dCount;

                            oCheckList.inputs.Add(oCheckListItem);
                            dCount++;
                        }
                        // Unlike the amount checks around it, only an empty value is skipped here,
                        // so "0" still adds Alimony Received.
                        if (oCheckList.inputs.FindIndex(item => item.DisplayName.Contains("Alimony Received")) == -1 && priorYearItem.AlimonyReceived != "")
                        {
                            oCheckListItem = new CheckListItem();
                            oCheckListItem.DisplayName = "Alimony Received";
                            oCheckListItem.Type = 3;
                            oCheckListItem.Value = false;
                            oCheckListItem.UniqueIdentifier = "";
                            oCheckListItem.ParentID = CheckListHeaders["Income"];
                            oCheckListItem.InputNumber = dCount;

                            oCheckList.inputs.Add(oCheckListItem);
                            dCount++;
                        }
                        // Taxpayer and spouse variants are separate items. The search text
                        // includes the "Spouse - " or "Taxpayer - " prefix, so one does not
                        // suppress the other.
                        if (oCheckList.inputs.FindIndex(item => item.DisplayName.Contains("Spouse - Educator")) == -1 && priorYearItem.EducatorExpenseSP != "0" && priorYearItem.EducatorExpenseSP != "")
                        {
                            oCheckListItem = new CheckListItem();
                            oCheckListItem.DisplayName = "Spouse - Educator Expense Deduction";
                            oCheckListItem.Type = 3;
                            oCheckListItem.Value = false;
                            oCheckListItem.UniqueIdentifier = "";
                            oCheckListItem.ParentID = CheckListHeaders["Deductions"];
                            oCheckListItem.InputNumber = dCount;

                            oCheckList.inputs.Add(oCheckListItem);
                            dCount++;
                        }
                        if (oCheckList.inputs.FindIndex(item => item.DisplayName.Contains("Taxpayer - Educator")) == -1 && priorYearItem.EducatorExpenseTP != "0" && priorYearItem.EducatorExpenseTP != "")
                        {
                            oCheckListItem = new CheckListItem();
                            oCheckListItem.DisplayName = "Taxpayer - Educator Expense Deduction";
                            oCheckListItem.Type = 3;
                            oCheckListItem.Value = false;
                            oCheckListItem.UniqueIdentifier = "";
                            oCheckListItem.ParentID = CheckListHeaders["Deductions"];
                            oCheckListItem.InputNumber = dCount;

                            oCheckList.inputs.Add(oCheckListItem);
                            dCount++;
                        }
                        if (oCheckList.inputs.FindIndex(item => item.DisplayName.Contains("Spouse - Simplified")) == -1 && priorYearItem.SEPSIMPLESpouse != "0" && priorYearItem.SEPSIMPLESpouse != "")
                        {
                            oCheckListItem = new CheckListItem();
                            oCheckListItem.DisplayName = "Spouse - Simplified Employee Pension";
                            oCheckListItem.Type = 3;
                            oCheckListItem.Value = false;
                            oCheckListItem.UniqueIdentifier = "";
                            // SEP items are filed under the Income header, while the educator and
                            // alimony-paid items in this method go under Deductions.
                            oCheckListItem.ParentID = CheckListHeaders["Income"];
                            oCheckListItem.InputNumber = dCount;

                            oCheckList.inputs.Add(oCheckListItem);
                            dCount++;
                        }
                        if (oCheckList.inputs.FindIndex(item => item.DisplayName.Contains("Taxpayer - Simplified")) == -1 && priorYearItem.SEPSIMPLETaxpayer != "0" && priorYearItem.SEPSIMPLETaxpayer != "")
                        {
                            oCheckListItem = new CheckListItem();
                            oCheckListItem.DisplayName = "Taxpayer - Simplified Employee Pension";
                            oCheckListItem.Type = 3;
                            oCheckListItem.Value = false;
                            oCheckListItem.UniqueIdentifier = "";
                            oCheckListItem.ParentID = CheckListHeaders["Income"];
                            oCheckListItem.InputNumber = dCount;

                            oCheckList.inputs.Add(oCheckListItem);
                            dCount++;
                        }
                        // The search is a substring match, and "Spouse - Alimony Paid #2" contains
                        // "Spouse - Alimony Paid". If a #2 item was added from an earlier row, a
                        // later row with a first alimony amount finds it and adds nothing. Within
                        // one row the first-payment check runs before #2, so both items appear.
                        if (oCheckList.inputs.FindIndex(item => item.DisplayName.Contains("Spouse - Alimony Paid")) == -1 && priorYearItem.AlimonyPaid1Spouse != "0" && priorYearItem.AlimonyPaid1Spouse != "")
                        {
                            oCheckListItem = new CheckListItem();
                            oCheckListItem.DisplayName = "Spouse - Alimony Paid";
                            oCheckListItem.Type = 3;
                            oCheckListItem.Value = false;
                            oCheckListItem.UniqueIdentifier = "";
                            oCheckListItem.ParentID = CheckListHeaders["Deductions"];
                            oCheckListItem.InputNumber = dCount;

                            oCheckList.inputs.Add(oCheckListItem);
                            dCount++;
                        }
                        if (oCheckList.inputs.FindIndex(item => item.DisplayName.Contains("Taxpayer - Alimony Paid")) == -1 && priorYearItem.AlimonyPaid1Taxpayer != "0" && priorYearItem.AlimonyPaid1Taxpayer != "")
                        {
                            oCheckListItem = new CheckListItem();
                            oCheckListItem.DisplayName = "Taxpayer - Alimony Paid";
                            oCheckListItem.Type = 3;
                            oCheckListItem.Value = false;
                            oCheckListItem.UniqueIdentifier = "";
                            oCheckListItem.ParentID = CheckListHeaders["Deductions"];
                            oCheckListItem.InputNumber = dCount;

                            oCheckList.inputs.Add(oCheckListItem);
                            dCount++;
                        }
                        // The #2 search text is longer, so an existing first-payment item does not
                        // block it.
                        if (oCheckList.inputs.FindIndex(item => item.DisplayName.Contains("Spouse - Alimony Paid #2")) == -1 && priorYearItem.AlimonyPaid2Spouse != "0" && priorYearItem.AlimonyPaid2Spouse != "")
                        {
                            oCheckListItem = new CheckListItem();
                            oCheckListItem.DisplayName = "Spouse - Alimony Paid #2";
                            oCheckListItem.Type = 3;
                            oCheckListItem.Value = false;
                            oCheckListItem.UniqueIdentifier = "";
                            oCheckListItem.ParentID = CheckListHeaders["Deductions"];
                            oCheckListItem.InputNumber = dCount;

                            oCheckList.inputs.Add(oCheckListItem);
                            dCount++;
                        }
                        if (oCheckList.inputs.FindIndex(item => item.DisplayName.Contains("Taxpayer - Alimony Paid #2")) == -1 && priorYearItem.AlimonyPaid2Taxpayer != "0" && priorYearItem.AlimonyPaid2Taxpayer != "")
                        {
                            oCheckListItem = new CheckListItem();
                            oCheckListItem.DisplayName = "Taxpayer - Alimony Paid #2";
                            oCheckListItem.Type = 3;
                            oCheckListItem.Value = false;
                            oCheckListItem.UniqueIdentifier = "";
                            oCheckListItem.ParentID = CheckListHeaders["Deductions"];
                            oCheckListItem.InputNumber = dCount;

                            oCheckList.inputs.Add(oCheckListItem);
                            dCount++;
                        }

                    }
                }

                // True means the loop ran without an exception, not that any item was added. An
                // empty row list returns true with dCount unchanged.
                return true;
            }
            catch (Exception ex)
            {
                // Items added before the exception stay in oCheckList and dCount keeps their
                // count, so a false result leaves the checklist partly filled.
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
        /// Adds child items for the second prior-year layout with the same fill, duplicate-search
        /// and numbering rules as BindCheckList. Payer-named forms and the rental, farm and
        /// gambling items go under Income, and the amount-based items under Deductions. This method
        /// does not sort; the Part3 and Part4 binders reorder the list afterwards.
        /// </summary>
        public bool BindCheckListPart2(ref CheckList oCheckList, List<PriorYearDataPart2> priorYearFileTextList, ref double dCount, Dictionary<string, double> CheckListHeaders)
        {
            try
            {
                CheckListItem oCheckListItem;
                oCheckList.Title = "Check List";

                if (oCheckList != null)
                {
                    foreach (var priorYearItem in priorYearFileTextList)
                    {
                        // Named items use the prefixed text as their duplicate key. Two rows with
                        // the same 1099-MISC payer add one item, while the same payer on a
                        // 1099-DIV still adds its own item.
                        if (oCheckList.inputs.FindIndex(item => item.DisplayName.Contains("1099-MISC - " + priorYearItem.Form1099MISCPayerName)) == -1 && priorYearItem.Form1099MISCPayerName != "")
                        {
                            oCheckListItem = new CheckListItem();
                            oCheckListItem.DisplayName = "1099-MISC - " +priorYearItem.Form1099MISCPayerName;
                            oCheckListItem.Type = 3;
                            oCheckListItem.Value = false;
                            oCheckListItem.UniqueIdentifier = "";
                            oCheckListItem.ParentID = CheckListHeaders["Income"];
                            oCheckListItem.InputNumber = dCount;
                            oCheckList.inputs.Add(oCheckListItem);
                            dCount++;
                        }
                        if (oCheckList.inputs.FindIndex(item => item.DisplayName.Contains("1099-DIV - " + priorYearItem.Form1099DIVPayerName)) == -1 && priorYearItem.Form1099DIVPayerName != "")
                        {
                            oCheckListItem = new CheckListItem();
                            oCheckListItem.DisplayName = "1099-DIV - " + priorYearItem.Form1099DIVPayerName;
                            oCheckListItem.Type = 3;
                            oCheckListItem.Value = false;
                            oCheckListItem.UniqueIdentifier = "";
                            oCheckListItem.ParentID = CheckListHeaders["Income"];
                            oCheckListItem.InputNumber = dCount;

                            oCheckList.inputs.Add(oCheckListItem);
                            dCount++;
                        }
                        if (oCheckList.inputs.FindIndex(item => item.DisplayName.Contains("1099-INT - " + priorYearItem.Form1099INTPayerName)) == -1 && priorYearItem.Form1099INTPayerName != "")
                        {
                            oCheckListItem = new CheckListItem();
                            oCheckListItem.DisplayName = "1099-INT - "+priorYearItem.Form1099INTPayerName;
                            oCheckListItem.Type = 3;
                            oCheckListItem.Value = false;
                            oCheckListItem.UniqueIdentifier = "";
                            oCheckListItem.ParentID = CheckListHeaders["Income"];
                            oCheckListItem.InputNumber = dCount;
                            oCheckList.inputs.Add(oCheckListItem);
                            dCount++;
                        }
                        if (oCheckList.inputs.FindIndex(item => item.DisplayName.Contains("99G (1099-G Unemployment) - " + priorYearItem.Form1099GPayerName)) == -1 && priorYearItem.Form1099GPayerName != "")
                        {
                            oCheckListItem = new CheckListItem();
                            oCheckListItem.DisplayName = "99G (1099-G Unemployment) - "+priorYearItem.Form1099GPayerName;
                            oCheckListItem.Type = 3;
                            oCheckListItem.Value = false;
                            oCheckListItem.UniqueIdentifier = "";
                            oCheckListItem.ParentID = CheckListHeaders["Income"];
                            oCheckListItem.InputNumber = dCount;

                            oCheckList.inputs.Add(oCheckListItem);
                            dCount++;
                        }
                        if (oCheckList.inputs.FindIndex(item => item.DisplayName.Contains("Rental income - " + priorYearItem.SchEPropertyName)) == -1 && priorYearItem.SchEPropertyName != "")
                        {
                            oCheckListItem = new CheckListItem();
                            oCheckListItem.DisplayName = "Rental income - " + priorYearItem.SchEPropertyName;
                            oCheckListItem.Type = 3;
                            oCheckListItem.Value = false;
                            oCheckListItem.UniqueIdentifier = "";
                            oCheckListItem.ParentID = CheckListHeaders["Income"];
                            oCheckListItem.InputNumber = dCount;
                            oCheckList.inputs.Add(oCheckListItem);
                            dCount++;
                        }
                        // Farm items are keyed by the principal product rather than by a name, so
                        // two farms with the same product share one item.
                        if (oCheckList.inputs.FindIndex(item => item.DisplayName.Contains("Farm income - " + priorYearItem.SchFPrincipalProduct)) == -1 && priorYearItem.SchFPrincipalProduct != "")
                        {
                            oCheckListItem = new CheckListItem();
                            oCheckListItem.DisplayName = "Farm income - "+priorYearItem.SchFPrincipalProduct;
                            oCheckListItem.Type = 3;
                            oCheckListItem.Value = false;
                            oCheckListItem.UniqueIdentifier = "";
                            oCheckListItem.ParentID = CheckListHeaders["Income"];
                            oCheckListItem.InputNumber = dCount;
                            oCheckList.inputs.Add(oCheckListItem);
                            dCount++;
                        }
                        if (oCheckList.inputs.FindIndex(item => item.DisplayName.Contains("W-2G (Gambling) - " + priorYearItem.W2GPayerName)) == -1 && priorYearItem.W2GPayerName != "")
                        {
                            oCheckListItem = new CheckListItem();
                            oCheckListItem.DisplayName = "W-2G (Gambling) - "+priorYearItem.W2GPayerName;
                            oCheckListItem.Type = 3;
                            oCheckListItem.Value = false;
                            oCheckListItem.UniqueIdentifier = "";
                            oCheckListItem.ParentID = CheckListHeaders["Income"];
                            oCheckListItem.InputNumber = dCount;
                            oCheckList.inputs.Add(oCheckListItem);
                            dCount++;
                        }
                        // Amount-based items carry fixed names and appear at most once per
                        // checklist, however many rows hold a nonzero value; both "0" and empty
                        // count as absent.
                        if (oCheckList.inputs.FindIndex(item => item.DisplayName.Contains("Medical Savings Account (MSA)")) == -1 && priorYearItem.Form8853 != "0" && priorYearItem.Form8853 != "")
                        {
                            oCheckListItem = new CheckListItem();
                            oCheckListItem.DisplayName = "Medical Savings Account (MSA)";
                            oCheckListItem.Type = 3;
                            oCheckListItem.Value = false;
                            oCheckListItem.UniqueIdentifier = "";
                            oCheckListItem.ParentID = CheckListHeaders["Deductions"];
                            oCheckListItem.InputNumber = dCount;

                            oCheckList.inputs.Add(oCheckListItem);
                            dCount++;
                        }
                        if (oCheckList.inputs.FindIndex(item => item.DisplayName.Contains("Sales Tax")) == -1 && priorYearItem.STAX != "0" && priorYearItem.STAX != "")
                        {
                            oCheckListItem = new CheckListItem();
                            oCheckListItem.DisplayName = "Sales Tax";
                            oCheckListItem.Type = 3;
                            oCheckListItem.Value = false;
                            oCheckListItem.UniqueIdentifier = "";
                            oCheckListItem.ParentID = CheckListHeaders["Deductions"];
                            oCheckListItem.InputNumber = dCount;
                            oCheckList.inputs.Add(oCheckListItem);
                            dCount++;
                        }
                        if (oCheckList.inputs.FindIndex(item => item.DisplayName.Contains("Personal Property taxes")) == -1 && priorYearItem.SchAPropertyTaxes != "0" && priorYearItem.SchAPropertyTaxes != "")
                        {
                            oCheckListItem = new CheckListItem();
                            oCheckListItem.DisplayName = "Personal Property taxes";
                            oCheckListItem.Type = 3;
                            oCheckListItem.Value = false;
                            oCheckListItem.UniqueIdentifier = "";
                            oCheckListItem.ParentID = CheckListHeaders["Deductions"];
                            oCheckListItem.InputNumber = dCount;
                            oCheckList.inputs.Add(oCheckListItem);
                            dCount++;
                        }
                        // The search text "Mortgage Interest" also matches the "Form 1098 -
                        // Mortgage Interest ..." items that BindCheckListPart4 adds. If Part4 has
                        // already run on this list, this item is kept out; if this runs first,
                        // both can appear.
                        if (oCheckList.inputs.FindIndex(item => item.DisplayName.Contains("Mortgage Interest")) == -1 && priorYearItem.SchAMortgageInterest != "0" && priorYearItem.SchAMortgageInterest != "")
                        {
                            oCheckListItem = new CheckListItem();
                            oCheckListItem.DisplayName = "Mortgage Interest";
                            oCheckListItem.Type = 3;
                            oCheckListItem.Value = false;
                            oCheckListItem.UniqueIdentifier = "";
                            oCheckListItem.ParentID = CheckListHeaders["Deductions"];
                            oCheckListItem.InputNumber = dCount;

                            oCheckList.inputs.Add(oCheckListItem);
                            dCount++;
                        }
                        // "Non-Cash contribution" contains "Cash contribution", so a non-cash item
                        // added from an earlier row keeps a later row's cash item out. Within one
                        // row the cash check runs first and both can appear.
                        if (oCheckList.inputs.FindIndex(item => item.DisplayName.Contains("Cash contribution")) == -1 && priorYearItem.SchACash != "0" && priorYearItem.SchACash != "")
                        {
                            oCheckListItem = new CheckListItem();
                            oCheckListItem.DisplayName = "Cash contribution";
                            oCheckListItem.Type = 3;
                            oCheckListItem.Value = false;
                            oCheckListItem.UniqueIdentifier = "";
                            oCheckListItem.ParentID = CheckListHeaders["Deductions"];
                            oCheckListItem.InputNumber = dCount;

                            oCheckList.inputs.Add(oCheckListItem);
                            dCount++;
                        }
                        if (oCheckList.inputs.FindIndex(item => item.DisplayName.Contains("Non-Cash contribution")) == -1 && priorYearItem.SchANonCash != "0" && priorYearItem.SchANonCash != "")
                        {
                            oCheckListItem = new CheckListItem();
                            oCheckListItem.DisplayName = "Non-Cash contribution";
                            oCheckListItem.Type = 3;
                            oCheckListItem.Value = false;
                            oCheckListItem.UniqueIdentifier = "";
                            oCheckListItem.ParentID = CheckListHeaders["Deductions"];
                            oCheckListItem.InputNumber = dCount;

                            oCheckList.inputs.Add(oCheckListItem);
                            dCount++;
                        }

                    }
                }

                return true;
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
        /// Adds child items for the third prior-year layout: estimated payments, dependent care
        /// providers, non-cash donations and education expenses, plus one overpayment item filed
        /// under Deductions. After the loop it sorts every input, headers included, by DisplayName
        /// and installs the sorted list.
        /// </summary>
        public bool BindCheckListPart3(ref CheckList oCheckList, List<PriorYearDataPart3> priorYearFileTextList, ref double dCount, Dictionary<string, double> CheckListHeaders)
        {
            try
            {
                CheckListItem oCheckListItem;
                oCheckList.Title = "Check List";

                if (oCheckList != null)
                {
                    // The label is rebuilt from each row before use, so its value never carries
                    // over from one row to the next.
                    String form8863displayname = "";

                    foreach (var priorYearItem in priorYearFileTextList)
                    {
                        // Only an empty value is skipped, so any text, "0" included, adds the
                        // single overpayment item.
                        if (oCheckList.inputs.FindIndex(item => item.DisplayName.Contains("Form 1040ES - Overpayment applied")) == -1 && priorYearItem.Form1040ESApplied != "")
                        {
                            oCheckListItem = new CheckListItem();
                            oCheckListItem.DisplayName = "Form 1040ES - Overpayment applied";
                            oCheckListItem.Type = 3;
                            oCheckListItem.Value = false;
                            oCheckListItem.UniqueIdentifier = "";
                            oCheckListItem.ParentID = CheckListHeaders["Deductions"];
                            oCheckListItem.InputNumber = dCount;

                            oCheckList.inputs.Add(oCheckListItem);
                            dCount++;
                        }
                        // One shared item stands for all four quarterly payment fields. Any
                        // non-empty field in any row is enough to add it, and later rows find it
                        // and add nothing.
                        if (oCheckList.inputs.FindIndex(item => item.DisplayName.Contains("Estimated Tax Payment")) == -1 &&
                            (priorYearItem.Form1040ESTaxPayment1 != "" || priorYearItem.Form1040ESTaxPayment2 != "" || priorYearItem.Form1040ESTaxPayment3 != "" || priorYearItem.Form1040ESTaxPayment4 != ""))
                        {
                            oCheckListItem = new CheckListItem();
                            oCheckListItem.DisplayName = "Estimated Tax Payment";
                            oCheckListItem.Type = 3;
                            oCheckListItem.Value = false;
                            oCheckListItem.UniqueIdentifier = "";
                            oCheckListItem.ParentID = CheckListHeaders["Credits/Payments"];
                            oCheckListItem.InputNumber = dCount;

                            oCheckList.inputs.Add(oCheckListItem);
                            dCount++;
                        }

                        // Each of the four provider columns is checked separately, so one row can
                        // add up to four providers. A provider already listed from another column
                        // or row is not added again.
                        if (oCheckList.inputs.FindIndex(item => item.DisplayName.Contains("Dependent Care - " + priorYearItem.Form2441ProviderName1)) == -1 && priorYearItem.Form2441ProviderName1 != "")
                        {
                            oCheckListItem = new CheckListItem();
                            oCheckListItem.DisplayName = "Dependent Care - "+priorYearItem.Form2441ProviderName1;
                            oCheckListItem.Type = 3;
                            oCheckListItem.Value = false;
                            oCheckListItem.UniqueIdentifier = "";
                            oCheckListItem.ParentID = CheckListHeaders["Credits/Payments"];
                            oCheckListItem.InputNumber = dCount;
                            oCheckList.inputs.Add(oCheckListItem);
                            dCount++;
                        }
                        if (oCheckList.inputs.FindIndex(item => item.DisplayName.Contains("Dependent Care - " + priorYearItem.Form2441ProviderName2)) == -1 && priorYearItem.Form2441ProviderName2 != "")
                        {
                            oCheckListItem = new CheckListItem();
                            oCheckListItem.DisplayName = "Dependent Care - "+priorYearItem.Form2441ProviderName2;
                            oCheckListItem.Type = 3;
                            oCheckListItem.Value = false;
                            oCheckListItem.UniqueIdentifier = "";
                            oCheckListItem.ParentID = CheckListHeaders["Credits/Payments"];
                            oCheckListItem.InputNumber = dCount;
                            oCheckList.inputs.Add(oCheckListItem);
                            dCount++;
                        }
                        if (oCheckList.inputs.FindIndex(item => item.DisplayName.Contains("Dependent Care - " + priorYearItem.Form2441ProviderName3)) == -1 && priorYearItem.Form2441ProviderName3 != "")
                        {
                            oCheckListItem = new CheckListItem();
                            oCheckListItem.DisplayName = "Dependent Care - "+priorYearItem.Form2441ProviderName3;
                            oCheckListItem.Type = 3;
                            oCheckListItem.Value = false;
                            oCheckListItem.UniqueIdentifier = "";
                            oCheckListItem.ParentID = CheckListHeaders["Credits/Payments"];
                            oCheckListItem.InputNumber = dCount;
                            oCheckList.inputs.Add(oCheckListItem);
                            dCount++;
                        }
                        if (oCheckList.inputs.FindIndex(item => item.DisplayName.Contains("Dependent Care - " + priorYearItem.Form2441ProviderName4)) == -1 && priorYearItem.Form2441ProviderName4 != "")
                        {
                            oCheckListItem = new CheckListItem();
                            oCheckListItem.DisplayName = "Dependent Care - "+priorYearItem.Form2441ProviderName4;
                            oCheckListItem.Type = 3;
                            oCheckListItem.Value = false;
                            oCheckListItem.UniqueIdentifier = "";
                            oCheckListItem.ParentID = CheckListHeaders["Credits/Payments"];
                            oCheckListItem.InputNumber = dCount;
                            oCheckList.inputs.Add(oCheckListItem);
                            dCount++;
                        }
                        // Donee name and description together form the key, and only the
                        // description must be filled in. Example: an empty donee with description
                        // D gives "Non-cash Donation -  - D", with two spaces, because both
                        // separators are kept.
                        if (oCheckList.inputs.FindIndex(item => item.DisplayName.Contains("Non-cash Donation - " + priorYearItem.Form8283DoneeName + " - " + priorYearItem.Form8283Description)) == -1 && 
                            priorYearItem.Form8283Description != "")
                        {
                            oCheckListItem = new CheckListItem();
                            oCheckListItem.DisplayName = "Non-cash Donation - "+priorYearItem.Form8283DoneeName + " - "+priorYearItem.Form8283Description;
                            oCheckListItem.Type = 3;
                            oCheckListItem.Value = false;
                            oCheckListItem.UniqueIdentifier = "";
                            oCheckListItem.ParentID = CheckListHeaders["Deductions"];
                            oCheckListItem.InputNumber = dCount;

                            oCheckList.inputs.Add(oCheckListItem);
                            dCount++;
                        }

                        form8863displayname = priorYearItem.Form8863StudentFirstName + " " + priorYearItem.Form8863StudentLastName + ", " + priorYearItem.Form8863EducationInstitutionName;
                        // Any one of the three fields is enough to add the item. The same student
                        // at the same institution on several rows adds one item.
                        if (oCheckList.inputs.FindIndex(item => item.DisplayName.Contains("Education Expenses: " + form8863displayname)) == -1 &&
                            (priorYearItem.Form8863EducationInstitutionName != "" || priorYearItem.Form8863StudentFirstName != "" || priorYearItem.Form8863StudentLastName != ""))
                        {
                            oCheckListItem = new CheckListItem();
                            oCheckListItem.DisplayName = "Education Expenses: "+form8863displayname;
                            oCheckListItem.Type = 3;
                            oCheckListItem.Value = false;
                            oCheckListItem.UniqueIdentifier = "";
                            oCheckListItem.ParentID = CheckListHeaders["Credits/Payments"];
                            oCheckListItem.InputNumber = dCount;

                            oCheckList.inputs.Add(oCheckListItem);
                            dCount++;
                        }
                    }
                    // OrderBy is stable and compares strings with the current culture. The sorted
                    // copy replaces inputs, so headers and children mix alphabetically, and only
                    // ParentID still ties a child to its header.
                    List<CheckListItem> lstSortedInputs = oCheckList.inputs.OrderBy(o => o.DisplayName).ToList();
                    oCheckList.inputs = lstSortedInputs;
                }

                return true;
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
        /// Adds child items for the fourth prior-year layout, then sorts all inputs by name as
        /// Part3 does. The Part2 rows are used only to decide whether a taxpayer-occupation expense
        /// item may be added; if null is passed, that item never appears.
        /// </summary>
        public bool BindCheckListPart4(ref CheckList oCheckList, List<PriorYearDataPart4> priorYearFileTextList, ref double dCount, List<PriorYearDataPart2> priorYearFileTextList2, Dictionary<string, double> CheckListHeaders)
        {
            try
            {
                CheckListItem oCheckListItem;
                oCheckList.Title = "Check List";

                if (oCheckList != null)
                {
                    foreach (var priorYearItem in priorYearFileTextList)
                    {
                        // The lender name follows "Mortgage Interest " directly, and that whole
                        // text is the duplicate key, so each lender adds one item.
                        if (oCheckList.inputs.FindIndex(item => item.DisplayName.Contains("Form 1098 - Mortgage Interest " + priorYearItem.Form1098LenderName)) == -1 && priorYearItem.Form1098LenderName != "")
                        {
                            oCheckListItem = new CheckListItem();
                            oCheckListItem.DisplayName = "Form 1098 - Mortgage Interest "+priorYearItem.Form1098LenderName;
                            oCheckListItem.Type = 3;
                            oCheckListItem.Value = false;
                            oCheckListItem.UniqueIdentifier = "";
                            oCheckListItem.ParentID = CheckListHeaders["Deductions"];
                            oCheckListItem.InputNumber = dCount;
                            oCheckList.inputs.Add(oCheckListItem);
                            dCount++;
                        }
                        //add an Employee Business Expenses for each PriorYearDataPart4.Form2106Occupation and PriorYearDataPart4.TaxpayerOccupation
                        //Form2106Occupation
                        if (oCheckList.inputs.FindIndex(item => item.DisplayName.Contains("Employee Business Expenses - " + priorYearItem.Form2106Occupation)) == -1 && priorYearItem.Form2106Occupation != "")
                        {
                            oCheckListItem = new CheckListItem();
                            oCheckListItem.DisplayName = "Employee Business Expenses - " + priorYearItem.Form2106Occupation;
                            oCheckListItem.Type = 3;
                            oCheckListItem.Value = false;
                            oCheckListItem.UniqueIdentifier = "";
                            oCheckListItem.ParentID = CheckListHeaders["Deductions"];
                            oCheckListItem.InputNumber = dCount;
                            oCheckList.inputs.Add(oCheckListItem);
                            dCount++;
                        }
                        //TaxpayerOccupation
                        if (oCheckList.inputs.FindIndex(item => item.DisplayName.Contains("Employee Business Expenses - " + priorYearItem.TaxpayerOccupation)) == -1 
                            && priorYearItem.TaxpayerOccupation != "" && priorYearItem.Form2106Occupation == "")
                        {
                            // The taxpayer's occupation is used only for rows without a Form 2106
                            // occupation, so one row never adds both occupation items.
                            oCheckListItem = new CheckListItem();
                            oCheckListItem.DisplayName = "Employee Business Expenses - " + priorYearItem.TaxpayerOccupation;
                            oCheckListItem.Type = 3;
                            oCheckListItem.Value = false;
                            oCheckListItem.UniqueIdentifier = "";
                            oCheckListItem.ParentID = CheckListHeaders["Deductions"];
                            oCheckListItem.InputNumber = dCount;

                            // The item is built before this test but added only when some Part2
                            // row has a Form 2106 value other than "0" or empty. Otherwise it is
                            // dropped and dCount does not move, so numbering stays consecutive.
                            if (priorYearFileTextList2 != null)
                            {
                                // The test scans the whole Part2 list, not a matching row, so one
                                // qualifying row anywhere lets the occupation of every Part4 row
                                // through.
                                var priorYearItemPart2 = priorYearFileTextList2.FirstOrDefault(s => s.Form2106 != "0" && s.Form2106 != "");
                                if (priorYearItemPart2 != null)
                                {
                                    oCheckList.inputs.Add(oCheckListItem);
                                    dCount++;
                                }
                            }
                        }
                        // Fixed-name amount items follow the Part2 rule: at most one each, with
                        // "0" and empty treated as absent.
                        if (oCheckList.inputs.FindIndex(item => item.DisplayName.Contains("Health Savings Account Contributions to HAS")) == -1 && priorYearItem.HSAContributions != "0" && priorYearItem.HSAContributions != "")
                        {
                            oCheckListItem = new CheckListItem();
                            oCheckListItem.DisplayName = "Health Savings Account Contributions to HAS";
                            oCheckListItem.Type = 3;
                            oCheckListItem.Value = false;
                            oCheckListItem.UniqueIdentifier = "";
                            oCheckListItem.ParentID = CheckListHeaders["Deductions"];
                            oCheckListItem.InputNumber = dCount;

                            oCheckList.inputs.Add(oCheckListItem);
                            dCount++;
                        }
                        if (oCheckList.inputs.FindIndex(item => item.DisplayName.Contains("Individual Retirement Account")) == -1 && priorYearItem.IRAContrubutions != "0" && priorYearItem.IRAContrubutions != "")
                        {
                            oCheckListItem = new CheckListItem();
                            oCheckListItem.DisplayName = "Individual Retirement Account";
                            oCheckListItem.Type = 3;
                            oCheckListItem.Value = false;
                            oCheckListItem.UniqueIdentifier = "";
                            oCheckListItem.ParentID = CheckListHeaders["Deductions"];
                            oCheckListItem.InputNumber = dCount;

                            oCheckList.inputs.Add(oCheckListItem);
                            dCount++;
                        }
                        // Social Security benefits and the taxable refund are the only items in
                        // this method filed under Income; the rest go under Deductions.
                        if (oCheckList.inputs.FindIndex(item => item.DisplayName.Contains("1099-SSA Social Security Benefits")) == -1 && priorYearItem.SSANet != "0" && priorYearItem.SSANet != "")
                        {
                            oCheckListItem = new CheckListItem();
                            oCheckListItem.DisplayName = "1099-SSA Social Security Benefits";
                            oCheckListItem.Type = 3;
                            oCheckListItem.Value = false;
                            oCheckListItem.UniqueIdentifier = "";
                            oCheckListItem.ParentID = CheckListHeaders["Income"];
                            oCheckListItem.InputNumber = dCount;

                            oCheckList.inputs.Add(oCheckListItem);
                            dCount++;
                        }
                        // Only an empty value is skipped here, so a "0" real estate tax value
                        // still adds the statement item.
                        if (oCheckList.inputs.FindIndex(item => item.DisplayName.Contains("Real Estate Tax Statement")) == -1 && priorYearItem.SchARealEstateTaxes != "")
                        {
                            oCheckListItem = new CheckListItem();
                            oCheckListItem.DisplayName = "Real Estate Tax Statement";
                            oCheckListItem.Type = 3;
                            oCheckListItem.Value = false;
                            oCheckListItem.UniqueIdentifier = "";
                            oCheckListItem.ParentID = CheckListHeaders["Deductions"];
                            oCheckListItem.InputNumber = dCount;
                            oCheckList.inputs.Add(oCheckListItem);
                            dCount++;
                        }
                        if (oCheckList.inputs.FindIndex(item => item.DisplayName.Contains("State Income Taxes")) == -1 && priorYearItem.SchAStateTaxes != "0" && priorYearItem.SchAStateTaxes != "")
                        {
                            oCheckListItem = new CheckListItem();
                            oCheckListItem.DisplayName = "State Income Taxes";
                            oCheckListItem.Type = 3;
                            oCheckListItem.Value = false;
                            oCheckListItem.UniqueIdentifier = "";
                            oCheckListItem.ParentID = CheckListHeaders["Deductions"];
                            oCheckListItem.InputNumber = dCount;

                            oCheckList.inputs.Add(oCheckListItem);
                            dCount++;
                        }
                        if (oCheckList.inputs.FindIndex(item => item.DisplayName.Contains("Taxes Paid")) == -1 && priorYearItem.SchATaxes != "0" && priorYearItem.SchATaxes != "")
                        {
                            oCheckListItem = new CheckListItem();
                            oCheckListItem.DisplayName = "Taxes Paid";
                            oCheckListItem.Type = 3;
                            oCheckListItem.Value = false;
                            oCheckListItem.UniqueIdentifier = "";
                            oCheckListItem.ParentID = CheckListHeaders["Deductions"];
                            oCheckListItem.InputNumber = dCount;
                            oCheckList.inputs.Add(oCheckListItem);
                            dCount++;
                        }
                        // Spouse and taxpayer student loan items have different full names, so
                        // each is added independently.
                        if (oCheckList.inputs.FindIndex(item => item.DisplayName.Contains("Deduction Student Loan - Interest Spouse")) == -1 &&priorYearItem.StudentLoanInterestSpouse != "0" && priorYearItem.StudentLoanInterestSpouse != "")
                        {
                            oCheckListItem = new CheckListItem();
                            oCheckListItem.DisplayName = "Deduction Student Loan - Interest Spouse";
                            oCheckListItem.Type = 3;
                            oCheckListItem.Value = false;
                            oCheckListItem.UniqueIdentifier = "";
                            oCheckListItem.ParentID = CheckListHeaders["Deductions"];
                            oCheckListItem.InputNumber = dCount;
                            oCheckList.inputs.Add(oCheckListItem);
                            dCount++;
                        }
                        if (oCheckList.inputs.FindIndex(item => item.DisplayName.Contains("Deduction Student Loan - Interest Taxpayer")) == -1 &&priorYearItem.StudentLoanInterestTaxpayer != "0" && priorYearItem.StudentLoanInterestTaxpayer != "")
                        {
                            oCheckListItem = new CheckListItem();
                            oCheckListItem.DisplayName = "Deduction Student Loan - Interest Taxpayer";
                            oCheckListItem.Type = 3;
                            oCheckListItem.Value = false;
                            oCheckListItem.UniqueIdentifier = "";
                            oCheckListItem.ParentID = CheckListHeaders["Deductions"];
                            oCheckListItem.InputNumber = dCount;

                            oCheckList.inputs.Add(oCheckListItem);
                            dCount++;
                        }
                        if (oCheckList.inputs.FindIndex(item => item.DisplayName.Contains("State/local taxable refund")) == -1 && priorYearItem.TaxableRefund != "0" && priorYearItem.TaxableRefund != "")
                        {
                            oCheckListItem = new CheckListItem();
                            oCheckListItem.DisplayName = "State/local taxable refund";
                            oCheckListItem.Type = 3;
                            oCheckListItem.Value = false;
                            oCheckListItem.UniqueIdentifier = "";
                            oCheckListItem.ParentID = CheckListHeaders["Income"];
                            oCheckListItem.InputNumber = dCount;
                            oCheckList.inputs.Add(oCheckListItem);
                            dCount++;
                        }
                        if (oCheckList.inputs.FindIndex(item => item.DisplayName.Contains("ROTH IRA")) == -1 && priorYearItem.ROTHContributions != "0" && priorYearItem.ROTHContributions != "")
                        {
                            oCheckListItem = new CheckListItem();
                            oCheckListItem.DisplayName = "ROTH IRA";
                            oCheckListItem.Type = 3;
                            oCheckListItem.Value = false;
                            oCheckListItem.UniqueIdentifier = "";
                            oCheckListItem.ParentID = CheckListHeaders["Deductions"];
                            oCheckListItem.InputNumber = dCount;

                            oCheckList.inputs.Add(oCheckListItem);
                            dCount++;
                        }
                    }
                    // This is the same stable name sort as Part3, so after this call the inputs
                    // are in alphabetical order. Items added by any later call go at the end until
                    // the list is sorted again.
                    List<CheckListItem> lstSortedInputs = oCheckList.inputs.OrderBy(o => o.DisplayName).ToList();
                    oCheckList.inputs = lstSortedInputs;
                }
                return true;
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
        /// Holds the result of the latest GetCurrentDemographics call on this instance. It is
        /// replaced on each call that gets past the return-type check and left unchanged when the
        /// call returns null earlier.
        /// </summary>
        Demographics oDemographicsFromTax = null;

        /// <summary>
        /// Fetches demographics for one tax ID. The export writes a report file, which is read,
        /// deleted and bound into a new Demographics. Returns null when the export reports failure,
        /// the file can't be read, the return type is not 1040 (sSSN is then set to "not 1040"), or
        /// anything throws. sSSN is passed by ref only to carry that marker back.
        /// </summary>
        public Demographics GetCurrentDemographics(ref string sSSN)
        {
            try
            {
                // A separate instance does the reading and binding, so ReadFile's cache meets
                // BindData's oDemoTextData check on the same object. The cached lists of this
                // instance are not touched.
                ReadDemographicsFromTxt oReadDemoFromTxt = new ReadDemographicsFromTxt();
                // The value this variable holds after the export call is used as the report file's
                // path; the initial text is only what is passed in.
                string sOutReportPath = "ddm";
                // The export receives a copy of the tax ID, so whatever it does to its ref
                // argument never reaches the caller's sSSN.
                string sssn = sSSN;
                string staxYear = ApplicationState.GetTaxYear(false);
                // The report number is passed as text, like every other argument of the export.
                string sreportNumer = "5";

                int iCopyFileSuccessfully = GetLanraFenReport(ref sssn, ref staxYear, ref sreportNumer, ref sOutReportPath);
                // A zero result stops here before any path is used, and sSSN is left unchanged, as
                // on a read failure.
                if(iCopyFileSuccessfully == 0)
                {
                    return null;
                }
                string sfileName = sOutReportPath;
                string appbasepath = AppDomain.CurrentDomain.BaseDirectory;
                // The returned path is joined to the root of the drive that holds the application
                // folder. Example: base directory C:\App\ has root C:\, which is trimmed to C:, so
                // a returned \reports\demo.txt becomes C:\reports\demo.txt.
                string path = Path.GetPathRoot(appbasepath).TrimEnd(new char[] { '\\' });
                string sdemofile = path + sfileName;
                // The fresh instance's ReadFile also sets its oDemoTextData, which BindData
                // requires below.
                List<DemographicsText> oDemographicsTextList = oReadDemoFromTxt.ReadFile(sdemofile);
                // A read failure returns before the delete, so the report file stays on disk in
                // that case. Details of any bad records are in Errors.txt.
                if (oDemographicsTextList == null)
                {
                    return null;
                }
                // A failed delete is swallowed, so a locked or missing file does not discard the
                // data already read.
                try
                {
                    if(!String.IsNullOrEmpty(sdemofile))
                        System.IO.File.Delete(sdemofile);
                }
                catch (Exception)
                {

                }
                // Only the first record's returntype is checked. An empty file skips the check and
                // goes on to produce an empty Demographics with no dependants.
                if (oDemographicsTextList.Count > 0)
                {
                    if (!oDemographicsTextList[0].returntype.Contains("1040"))
                    {
                        // The marker text in sSSN is what lets the caller tell this rejection
                        // apart from the other null results.
                        sSSN = "not 1040";
                        return null;
                    }
                }
                // A new object is created on every call, so a Demographics returned by an earlier
                // call is not changed by this binding.
                oDemographicsFromTax = new Demographics(null, null, 0, "", "", "", "", false, false, false, 0.00m, 0, 0, "", null);
                if (oDemographicsFromTax != null)
                {
                    if (oDemographicsTextList != null)
                    {
                        // BindData's bool result is not checked, so an object it filled only
                        // partly is still returned.
                        oReadDemoFromTxt.BindData(ref oDemographicsFromTax, oDemographicsTextList);
                    }
                }
                return oDemographicsFromTax;
            }
            catch (Exception ex)
            {
                // Exceptions with an inner exception show both raw messages. All others are
                // reported with a fixed tax-ID-not-found warning, whatever caused them, and null
                // is returned.
                if (ex.InnerException != null)
                {
                    MessageBox.Show("Something happened:" + ex.Message + " " + ex.InnerException.Message);
                }
                else
                {
                    string sMessage = "The tax ID was not found.  Verify that a return with the ID exists in Belritec Tax.";
                    MessageBox.Show(sMessage, "Connect - Upload", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
                return null;
            }
        }
    }
}
