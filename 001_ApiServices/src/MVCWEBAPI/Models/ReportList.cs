/*
 * One activity record: who acted and their login, the action, transaction date and type, file name
 * and path, storage key and firm. SearchDate is text, kept apart from the DateTime Transdate.
 */
using System;

namespace MVCWEBAPI.Models
{
    public class ReportList
    {
        public string Name { get; set; }
        public string Action { get; set; }
        public DateTime Transdate { get; set; }
        public string Filename { get; set; }
        public string Filepath { get; set; }
        public int ID { get; set; }
        public string ActionLoginID { get; set; }
        public string Description { get; set; }
        public int FirmID { get; set; }
        public string TransType { get; set; }
        public string SearchDate { get; set; }
        public string S3Key { get; set; }


    }
}
