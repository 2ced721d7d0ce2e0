/*
 * Fetches the selected user's demographics from the web API and turns them into a text import file
 * of keyed lines. GetDemographics sets up ApiOperations from the main form's session state and
 * returns the record. BuildDFile takes that record and writes lines keyed by nameTaxScreenDict for
 * the taxpayer, spouse and address, then by depTaxScreenDict once for each dependent. It writes
 * the lines to a file named from the SSN and then posts an updated Amount for the user. Both
 * methods show any exception in a message box and return null or false instead of rethrowing.
 */
using ApiServices;
using System;
using System.Collections.Generic;
using System.IO;
using ApiServices.Models;
using System.Linq;
using System.Windows.Forms;

namespace LanraFen
{
    public class ImportFromAff
    {
        List<string> DFileItems;
        /// <summary>
        /// Returns the API's demographics for oApiGlobals.SelectedUserID, or null after showing the
        /// error. The caller has to check for null before passing the result to BuildDFile. The
        /// SetBaseApiCall setup with the form's handle, URL, account, user name and preparer comes
        /// before each ApiOperations call in this file.
        /// </summary>
        public ApiServices.Models.Demographics GetDemographics()
        {
            try
            {
                ApiOperations.SetBaseApiCall(ApplicationState.frmLanraFen.Handle, ApplicationState.frmLanraFen.BaseApiUrl,
                          ApplicationState.frmLanraFen.oConnect.AccountNumber, ApplicationState.frmLanraFen.oApiGlobals.oUserToken.UserName,
                          ApplicationState.frmLanraFen.oConnect.loggedInPreparer);

                ApiServices.Models.Demographics oDemographicsFromAFF = ApiOperations.GetDemographics(ApplicationState.frmLanraFen.oApiGlobals.SelectedUserID.ToString());

                // Looks up "firstname" in depTaxScreenDict and echoes any hit to the console; the
                // returned object does not depend on it.
                string value;
                if (depTaxScreenDict.TryGetValue("firstname", out value))
                {
                    Console.WriteLine(value);
                }

                return oDemographicsFromAFF;
            }

            catch (Exception ex)
            {
                // The inner exception's message is appended when there is one, so a wrapped error
                // shows its underlying cause.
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
        /// Maps each import line key to a field tag. BuildDFile switches on the tag, the value, and
        /// writes the key, a space, and the field. Tags with no case there, such as taxreturntype,
        /// tpmiddle, tpsuffix, hcfullyear and hcexchange, produce no line.
        /// </summary>
        public Dictionary<string, string> nameTaxScreenDict = new Dictionary<string, string>
           {
           { "Name, ,1, 1, 0, ", "taxreturntype" },
           { "Name, ,1, 2, 0, ", "tpssn" },
           { "Name, ,1, 3, 0, ", "tpfirstname" },
           { "Name, ,1, 4, 0, ", "tpmiddle" },
           { "Name, ,1, 5, 0, ", "tplast" },
           { "Name, ,1, 6, 0, ", "tpsuffix" },
           { "Name, ,1, 7, 0, ", "tpdob" },
           { "Name, ,1, 10, 0, ", "tpcell" },
           { "Name, ,1, 11, 0, ", "tphomeext" },
           { "Name, ,1, 18, 0, ", "tpemail" },
           { "Name, ,1, 24, 0, ", "spousessn" },
           { "Name, ,1, 25, 0, ", "spousefirstname" },
           { "Name, ,1, 26, 0, ", "spousemiddle" },
           { "Name, ,1, 27, 0, ", "spouselast" },
           { "Name, ,1, 28, 0, ", "spousesuffix" },
           { "Name, ,1, 29, 0, ", "spousedob" },
           { "Name, ,1, 32, 0, ", "spousecell" },
           { "Name, ,1, 40, 0, ", "spouseemail" },
           { "Name, ,1, 49, 0, ", "address" },
           { "Name, ,1, 51, 0, ", "city" },
           { "Name, ,1, 52, 0, ", "state" },
           { "Name, ,1, 53, 0, ", "zip" },
           { "Name, ,1, 54, 0, ", "county" },
           { "HC, ,1, 5, 0, ", "hcfullyear" },
           { "NOTE, ,0, 29, 0, ", "hcexchange" }
        };

           /// <summary>
           /// Keys for one dependent, each starting with "Dep, ,1,". BuildDFile rewrites that
           /// prefix with the dependent's 1-based index. The middle and suffix tags have no case,
           /// so they add no line.
           /// </summary>
           public Dictionary<string, string> depTaxScreenDict = new Dictionary<string, string>
          {
            { "Dep, ,1, 1, 0, ", "firstname" },
            { "Dep, ,1, 2, 0, ", "middle" },
            { "Dep, ,1, 3, 0, ", "last" },
            { "Dep, ,1, 4, 0, ", "suffix" },
            { "Dep, ,1, 5, 0, ", "ssn" },
            { "Dep, ,1, 7, 0, ", "monthsinhome" },
            { "Dep, ,1, 8, 0, ", "dob" },
            { "Dep, ,1, 57, 0, ", "childlivedwith" }
            };
       

        /// <summary>
        /// Returns false only when an exception is caught. It returns true even when sSSN is not
        /// nine characters and nothing is written. A null demographics object ends in the catch;
        /// null Dependants writes no dependent lines.
        /// </summary>
        public bool BuildDFile(ApiServices.Models.Demographics oDemographicsFromAFF, string sSSN)
        {

            bool bRetVal = true;

            try

            {

                // A local list that both loops fill and that is then written out; the field of the
                // same name is not touched here.
                List<string> DFileItems = new List<string>();
               
                // Set Taxpayer demogaraphics
                foreach (var AffVar in nameTaxScreenDict)
                {
                    string DFileItem = "";
                    string AffValue = "";
                    // Lines follow the dictionary's enumeration order, not the order of the cases
                    // below.
                    switch (AffVar.Value)
                    {
                        case "tpssn":
                            // When TaxPayer is null the line is still written with nothing after
                            // it. For example, "Name, ,1, 2, 0, " plus " " gives the key followed
                            // by two spaces.
                            if (oDemographicsFromAFF.TaxPayer != null)
                            {
                                AffValue = oDemographicsFromAFF.TaxPayer.SSN;
                            }
                            DFileItem = AffVar.Key + " " + AffValue;
                            DFileItems.Add(DFileItem);
                            break;
                        case "tpfirstname":
                            if (oDemographicsFromAFF.TaxPayer != null)
                            {
                                AffValue = oDemographicsFromAFF.TaxPayer.FirstName;
                            }
                            DFileItem = AffVar.Key + " " + AffValue;
                            DFileItems.Add(DFileItem);
                            break;
                        case "tplast":
                            if (oDemographicsFromAFF.TaxPayer != null)
                            {
                                AffValue = oDemographicsFromAFF.TaxPayer.LastName;
                            }
                            DFileItem = AffVar.Key + " " + AffValue;
                            DFileItems.Add(DFileItem);
                            break;
                        case "tpdob":
                            if (oDemographicsFromAFF.TaxPayer != null)
                            {
                                // The date is formatted month/day/year, so a birth date of March
                                // 5, 1980 becomes "03/05/1980".
                                AffValue = oDemographicsFromAFF.TaxPayer.DateOfBirth.ToString("MM/dd/yyyy");
                            }
                            DFileItem = AffVar.Key + " " + AffValue;
                            DFileItems.Add(DFileItem);
                            break;
                        case "tpcell":
                            if (oDemographicsFromAFF.TaxPayer != null)
                            {
                                AffValue = oDemographicsFromAFF.TaxPayer.CellPhone;
                            }
                            DFileItem = AffVar.Key + " " + AffValue;
                            DFileItems.Add(DFileItem);
                            break;
                        // This key is always written with an empty value, whatever the record
                        // holds.
                        case "tphomeext":
                            AffValue = "";
                            DFileItem = AffVar.Key + " " + AffValue;
                            DFileItems.Add(DFileItem);
                            break;
                        case "tpemail":
                            if (oDemographicsFromAFF.TaxPayer != null)
                            {
                                AffValue = oDemographicsFromAFF.TaxPayer.Email;
                            }
                            DFileItem = AffVar.Key + " " + AffValue;
                            DFileItems.Add(DFileItem);
                            break;
                        // Spouse lines follow the taxpayer pattern: a null Spouse still writes
                        // each key with an empty value.
                        case "spousessn":
                            if (oDemographicsFromAFF.Spouse != null)
                            {
                                AffValue = oDemographicsFromAFF.Spouse.SSN;
                            }
                            DFileItem = AffVar.Key + " " + AffValue;
                            DFileItems.Add(DFileItem);
                            break;
                        case "spousefirstname":
                            if (oDemographicsFromAFF.Spouse != null)
                            {
                                AffValue = oDemographicsFromAFF.Spouse.FirstName;
                            }
                            DFileItem = AffVar.Key + " " + AffValue;
                            DFileItems.Add(DFileItem);
                            break;
                        case "spouselast":
                            if (oDemographicsFromAFF.Spouse != null)
                            {
                                AffValue = oDemographicsFromAFF.Spouse.LastName;
                            }
                            DFileItem = AffVar.Key + " " + AffValue;
                            DFileItems.Add(DFileItem);
                            break;
                        case "spousedob":
                            if (oDemographicsFromAFF.Spouse != null)
                            {
                                // A spouse birth date is written only when it is at least 365 days
                                // before now. A date 100 days ago gives an empty value; a date ten
                                // years ago is written.
                                if (oDemographicsFromAFF.Spouse.DateOfBirth <= DateTime.Now.AddDays(-365))
                                {
                                    AffValue = oDemographicsFromAFF.Spouse.DateOfBirth.ToString("MM/dd/yyyy");
                                }
                                else
                                {
                                    AffValue = "";
                                }

                            }
                            DFileItem = AffVar.Key + " " + AffValue;
                            DFileItems.Add(DFileItem);
                            break;
                        case "spousecell":
                            if (oDemographicsFromAFF.Spouse != null)
                            {
                                AffValue = oDemographicsFromAFF.Spouse.CellPhone;
                            }
                            DFileItem = AffVar.Key + " " + AffValue;
                            DFileItems.Add(DFileItem);
                            break;
                        case "spouseemail":
                            if (oDemographicsFromAFF.Spouse != null)
                            {
                                AffValue = oDemographicsFromAFF.Spouse.Email;
                            }
                            DFileItem = AffVar.Key + " " + AffValue;
                            DFileItems.Add(DFileItem);
                            break;
                        case "address":
                            // The address fields have no null guard of their own. A null Address
                            // concatenates as an empty string, so the line ends in the separating
                            // space.
                            AffValue = oDemographicsFromAFF.Address;
                            DFileItem = AffVar.Key + " " + AffValue;
                            DFileItems.Add(DFileItem);
                            break;
                        case "city":
                            AffValue = oDemographicsFromAFF.City;
                            DFileItem = AffVar.Key + " " + AffValue;
                            DFileItems.Add(DFileItem);
                            break;
                        case "county":
                            AffValue = oDemographicsFromAFF.County;
                            DFileItem = AffVar.Key + " " + AffValue;
                            DFileItems.Add(DFileItem);
                            break;
                        case "state":
                            AffValue = oDemographicsFromAFF.State;
                            DFileItem = AffVar.Key + " " + AffValue;
                            DFileItems.Add(DFileItem);
                            break;
                        case "zip":
                            AffValue = oDemographicsFromAFF.Zip;
                            DFileItem = AffVar.Key + " " + AffValue;
                            DFileItems.Add(DFileItem);
                            break;
                    }
                }
                // Set dependands
                int i = 1;
                // This prefix is replaced in every dependent key to insert the dependent's number.
                string sDefaultvalue = "Dep, ,1,";
                // A null Dependants list is treated as empty, so no dependent lines are written.
                foreach (var taxDependent in oDemographicsFromAFF.Dependants ?? new List<Dependant>())
                {
                    foreach (var depVar in depTaxScreenDict)
                    {
                        string DFileItem1 = "";
                        string AffValue = "";
                        string tempVar = "";
                        switch (depVar.Value)
                        {
                            case "firstname":
                                AffValue = taxDependent.FirstName;
                                tempVar = "Dep, , " + i.ToString() +",";
                                // Worked example for the second dependent: the key "Dep, ,1, 1, 0,
                                // " becomes "Dep, , 2, 1, 0, ", followed by a space and the first
                                // name. Note the extra space the replacement puts before the
                                // number.
                                DFileItem1 = depVar.Key.Replace(sDefaultvalue, tempVar) + " " + AffValue;
                                DFileItems.Add(DFileItem1);
                                break;
                            case "last":
                                AffValue = taxDependent.LastName;
                                tempVar = "Dep, , " + i.ToString() + ",";
                                DFileItem1 = depVar.Key.Replace(sDefaultvalue, tempVar) + " " + AffValue;
                                DFileItems.Add(DFileItem1);
                                break;
                            case "ssn":
                                AffValue = taxDependent.SSN;
                                tempVar = "Dep, , " + i.ToString() + ",";
                                DFileItem1 = depVar.Key.Replace(sDefaultvalue, tempVar) + " " + AffValue;
                                DFileItems.Add(DFileItem1);
                                break;
                            case "monthsinhome":
                                // Only true gives "12"; any other value writes an empty months
                                // value.
                                if (taxDependent.LiveWithTaxPayerAllYear == true)
                                {
                                    AffValue = "12";
                                }
                                else
                                {
                                    AffValue = "";
                                }
                                
                                tempVar = "Dep, , " + i.ToString() + ",";
                                DFileItem1 = depVar.Key.Replace(sDefaultvalue, tempVar) + " " + AffValue;
                                DFileItems.Add(DFileItem1);
                                break;
                            case "dob":
                                AffValue = taxDependent.DateOfBirth.ToString("MM/dd/yyyy");
                                tempVar = "Dep, , " + i.ToString() + ",";
                                DFileItem1 = depVar.Key.Replace(sDefaultvalue, tempVar) + " " + AffValue;
                                DFileItems.Add(DFileItem1);
                                break;
                            case "childlivedwith":
                                // This mirrors monthsinhome but writes "X" or a single space,
                                // never an empty value.
                                if (taxDependent.LiveWithTaxPayerAllYear == true)
                                {
                                    AffValue = "X";
                                }
                                else
                                {
                                    AffValue = " ";
                                }
                                tempVar = "Dep, , " + i.ToString() + ",";
                                DFileItem1 = depVar.Key.Replace(sDefaultvalue, tempVar) + " " + AffValue;
                                DFileItems.Add(DFileItem1);
                                break;

                        }

                    }
                    i = i + 1;
                }
                // Now write out file to import folder.
                string sFileWithPath = "";
                string sFilename = "";
                string startupPath = System.AppDomain.CurrentDomain.BaseDirectory;
                // The base directory is upper-cased, every "DDM" in it becomes "IMPORT", and
                // exactly one trailing backslash is kept. For example, "C:\App\DDM\" becomes
                // "C:\APP\IMPORT\".
                sFileWithPath = startupPath.ToUpper().Replace("DDM", "IMPORT").TrimEnd('\\') + "\\";
                // The import folder the host passed with the client, when it passed one.
                string importPath = ApplicationState.frmLanraFen.oConnect.DataImportPath;
                // A non-empty DataImportPath replaces the derived folder completely.
                if (!string.IsNullOrEmpty(importPath))
                    sFileWithPath = importPath.TrimEnd('\\') + "\\";
                // Writing the file and posting the amount both happen only for a nine-character
                // SSN. Any other length skips both and still returns true. A null sSSN throws here
                // and returns false.
                if (sSSN.Length == 9)
                {
                    // A dot goes before the last character and "D9" is appended, so "123456789"
                    // gives "12345678.9D9".
                    sFilename = sSSN.Substring(0, 8) + "." + sSSN.Substring(8, 1) + "D9";
                    sFileWithPath = sFileWithPath + sFilename;
                    // StreamWriter overwrites any file already at this path, and the using block
                    // closes it before any API call runs.
                    using (TextWriter tw = new StreamWriter(sFileWithPath))
                    {
                        foreach (String s in DFileItems)
                            tw.WriteLine(s);
                    }

                    string sUserID = ApplicationState.frmLanraFen.oApiGlobals.SelectedUserID.ToString();
                    Amount oAmount = new Amount();
                    // SelectedUserID is turned into a string and back to an int. A value that does
                    // not parse throws and lands in the catch.
                    oAmount.UserID = Convert.ToInt32(sUserID);
                    ApiOperations.SetBaseApiCall(ApplicationState.frmLanraFen.Handle, ApplicationState.frmLanraFen.BaseApiUrl,
                    ApplicationState.frmLanraFen.oConnect.AccountNumber, ApplicationState.frmLanraFen.oApiGlobals.oUserToken.UserName,
                    ApplicationState.frmLanraFen.oConnect.loggedInPreparer);
                    // The fetched record replaces the local object, and FromTS is then set on that
                    // fetched record before posting.
                    oAmount = ApiOperations.GetAmount(sUserID);
                    oAmount.FromTS = ApplicationState.frmConnect.profileStatusDict.GetValue("Downloaded",0);
                    var oPostAmountResult = ApiOperations.PostAmount(oAmount, "n");
                    // A non-negative result counts as success. A result that does not convert to
                    // an int throws after the file was already written.
                    if (Convert.ToInt32(oPostAmountResult) >= 0)
                    {
                        // This takes the first status name whose value equals PayStatus, or null
                        // when no entry matches.
                        var sStatus = ApplicationState.frmConnect.profileStatusDict.Where(kvp => kvp.Value == oAmount.PayStatus).Select(kvp => kvp.Key).FirstOrDefault();
                    }
                }
                
                return bRetVal;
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
                // False can come back after the import file already exists, because the API steps
                // run after the write.
                return false ;
            }
        }
    }
}
