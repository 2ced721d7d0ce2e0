/*
 * Carries one outgoing file exchange: where the file sits, its name and long size, a return
 * message, a recipient list and name, LastFour, a message, an expiry held as text, a new GUID
 * folder and a send-email flag. ExpireDate stays a string, so parsing it is up to the reader.
 */
using System.Security.AccessControl;
using System.Web;
using ApiServices;

namespace ApiServices.Models
{
    public class OutgoingExchangeModel
    {
        public string path { get; set; }

        public string filename { get; set; }

        public long filesize { get; set; }

        public string returnmessage { get; set; }
        
        public string EmailToList { get; set; }
        
        public string LastFour { get; set; }
        
        public string Message { get; set; }
        
        public string NameTo { get; set; }
        
        public string ExpireDate { get; set; }
        
        public string newGuidFolder { get; set; }

		public bool SendEmail { get; set; }

		public OutgoingExchangeModel()
        {
        }

        /// <summary>
        /// Sets the ten listed fields only. SendEmail has no parameter and stays false unless it is
        /// set afterwards.
        /// </summary>
        public OutgoingExchangeModel(string pathIn, string filenameIn, long filesizeIn, string returnmessageIn, string EmailToListIn, string LastFourIn, string MessageIn, string NameToIn, string ExpireDateIn, string newGuidFolderIn)
        {
            path = pathIn;
            filename = filenameIn;
            filesize = filesizeIn;
            returnmessage = returnmessageIn;
            EmailToList = EmailToListIn;
            LastFour = LastFourIn;
            Message = MessageIn;
            NameTo = NameToIn;
            ExpireDate = ExpireDateIn;
            newGuidFolder = newGuidFolderIn;
        }
    }
}
