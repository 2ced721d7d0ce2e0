/*
 * Holds one dependant's name, SSN, birth date and two yes/no facts, tied to a parent record by an
 * int key. The ten-argument constructor copies each argument into its matching property. The
 * parameterless one leaves the strings null and DateOfBirth at its default.
 */
using System;
using System.Web;


namespace ApiServices.Models
{
    public class Dependant
    {

        public int ID { get; set; }
        /// <summary>
        /// An int key stored as given, and nothing here checks that it exists.
        /// </summary>
        public int ParentDemographic { get; set; }
        public string FirstName { get; set; }
        public string LastName { get; set; }
        public string MiddleInitial { get; set; }
        public string Suffix { get; set; }
        public string SSN { get; set; }
        public DateTime DateOfBirth { get; set; }
        public bool LiveWithTaxPayerAllYear { get; set; }
        public bool CareExpenses { get; set; }

        public Dependant(int id, int parentdemographic, string firstname, string lastname, string middleinitial, string suffix, string ssn, DateTime dateofbirth, bool livewith, bool careexp)
        {

            ID = id;
            ParentDemographic = parentdemographic;
            FirstName = firstname;
            LastName = lastname;
            MiddleInitial = middleinitial;
            Suffix = suffix;
            SSN = ssn;
            DateOfBirth = dateofbirth;
            // livewith and careexp fill LiveWithTaxPayerAllYear and CareExpenses, in that order.
            LiveWithTaxPayerAllYear = livewith;
            CareExpenses = careexp;
        }


        public Dependant()
        {
        }
    }
}
