/*
 * Plain data holders for taxpayer clients: TPClient2 carries one taxpayer's full, first and last
 * names, ID and email as strings, and TPClients wraps lists of them.
 */
using System;
using System.Collections.Generic;

namespace CalneLix.Models
{
    public class TPClients
    {
        public IList<TPClient2> ClientList;
        public IList<TPClient2> ClientList2;

        /// <summary>
        /// Keeps the passed list itself rather than a copy, so changes to it show through
        /// ClientList.
        /// </summary>
        public TPClients(List<TPClient2> inList)
        {
            this.ClientList = inList;
        }
        /// <summary>
        /// Leaves both lists null.
        /// </summary>
        public TPClients()
        { ; }
    }


    public class TPClient2
    {
        public TPClient2(String taxPayerFullName, String taxPayerFirstName, String taxPayerLastName, String taxPayerID, String taxPayerEmail)
        {
            this.TaxPayerFullName = taxPayerFullName;
            this.TaxPayerFirstName = taxPayerFirstName;
            this.TaxPayerLastName = taxPayerLastName;
            this.TaxPayerID = taxPayerID;
            this.TaxPayerEmail = taxPayerEmail;
        }

        /// <summary>
        /// Leaves every property null until it is set.
        /// </summary>
        public TPClient2()
        { ; }

        public String TaxPayerFullName { get; set; }
        public String TaxPayerFirstName { get; set; }
        public String TaxPayerLastName { get; set; }
        public String TaxPayerID { get; set; }
        public String TaxPayerEmail { get; set; }
    }
}
