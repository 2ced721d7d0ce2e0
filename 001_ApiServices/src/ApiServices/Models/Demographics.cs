/*
 * Holds one household's filing record: taxpayer and spouse filers, address and county, two
 * health-insurance flags, DataVerified, AmountDue, FromTS, PayStatus and a dependants list. The
 * full constructor copies each argument into its property. It puts a placeholder Filer in place of
 * a null taxpayer or spouse, so those two are never null after that call. The parameterless
 * constructor leaves every member at its default, so TaxPayer, Spouse and Dependants stay null
 * there.
 */
using System;
using System.Collections.Generic;
using System.Web;

namespace ApiServices.Models
{
    public class Demographics
    {
        public Filer TaxPayer { get; set; }
        public Filer Spouse { get; set; }
        public int UserID { get; set; }
        public string Address { get; set; }
        public string City { get; set; }
        public string State { get; set; }
        public string Zip { get; set; }
        public bool HealthInsuranceFullYear { get; set; }
        public bool HealthInsurancePurchasedFromHealthExchange { get; set; }
        public bool DataVerified { get; set; }
        public decimal AmountDue { get; set; }
        public int FromTS { get; set; }
        public int PayStatus { get; set; }
        public string County { get; set; }


        public List<Dependant> Dependants { get; set; }

        public Demographics()
        {
        }

        public Demographics(Filer TaxPayerIn, Filer SpouseIn, int UserIDIn, string AddressIn, string CityIn, string StateIN, string ZipIn, bool HealthInsuranceFullYearIn, bool HealthInsurancePurchasedFromHealthExchangeIn, bool dataverified, decimal amountdue, int fromts, int paystatus, string county, List<Dependant> DependantsIn)
        {
            // A missing taxpayer becomes a Filer built from three -1 ints, eight empty strings and
            // a default DateTime, so TaxPayer is non-null from here on.
            if (TaxPayerIn == null) TaxPayerIn = new Filer(-1, -1, -1, "", "", "", "", "", "", "", "", new DateTime());
            TaxPayer = TaxPayerIn;
            // The spouse gets the same placeholder, so a record with no spouse still holds a
            // Spouse object filled with -1 and empty values.
            if (SpouseIn == null) SpouseIn = new Filer(-1, -1, -1, "", "", "", "", "", "", "", "", new DateTime());
            Spouse = SpouseIn;
            UserID = UserIDIn;
            Address = AddressIn;
            City = CityIn;
            State = StateIN;
            Zip = ZipIn;
            HealthInsuranceFullYear = HealthInsuranceFullYearIn;
            HealthInsurancePurchasedFromHealthExchange = HealthInsurancePurchasedFromHealthExchangeIn;
            DataVerified = dataverified;
            // The list is stored by reference, not copied, and a null argument stays null.
            Dependants = DependantsIn;
            AmountDue = amountdue;
            FromTS = fromts;
            PayStatus = paystatus;
            County = county;
        }
    }
}
