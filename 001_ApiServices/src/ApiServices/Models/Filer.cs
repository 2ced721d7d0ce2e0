/*
 * Holds one person's name, SSN, phone, email, occupation and birth-date data, tied to a firm by
 * FirmID and to another record by ParentDemographic. The parameterless constructor leaves strings
 * null, ints at zero and DateOfBirth at DateTime.MinValue, so properties are then set one by one.
 */
using System;
using System.Web;


namespace ApiServices.Models
{
    public class Filer
    {
        public int ID { get; set; }
        public int FirmID { get; set; }
        public int ParentDemographic { get; set; }
        public string FirstName { get; set; }
        public string LastName { get; set; }
        public string MiddleInitial { get; set; }
        public string Suffix { get; set; }
        public string SSN { get; set; }
        public string DaytimePhone { get; set; }
        public string EveningPhone { get; set; }
        public string CellPhone { get; set; }
        public string Email { get; set; }
        public string Occupation { get; set; }
        public DateTime DateOfBirth { get; set; }


        /// <summary>
        /// Each argument goes to the property of the same meaning. DaytimePhone and EveningPhone
        /// have no parameter and stay null unless set afterwards.
        /// </summary>
        public Filer(int IDIn, int FirmIDIn, int ParentDemographicIn, string FirstNameIn, string LastNameIn, string MiddleInitialIn, string SuffixIn,
        string SSNIn, string CellPhoneIn, string EmailIn, string occupation, DateTime dateofbirth)
        {
            this.ID = IDIn;
            this.FirmID = FirmIDIn;
            this.ParentDemographic = ParentDemographicIn;
            this.FirstName = FirstNameIn;
            this.LastName = LastNameIn;
            this.MiddleInitial = MiddleInitialIn;
            this.Suffix = SuffixIn;
            this.SSN = SSNIn;
            this.CellPhone = CellPhoneIn;
            this.Email = EmailIn;
            this.Occupation = occupation;
            this.DateOfBirth = dateofbirth;
        }

        public Filer()
        {
        }
    }
}
