/*
 * Holds the text blocks of an account's emails: new- and existing-client instructions, footer,
 * organizer and exchange-client text, and their Connect variants, plus DomainName and UpdateItem.
 * AccountEmailSettingsDefault repeats these members as a separate type, so neither type can stand
 * in for the other, and a new field must be added to both.
 */
using System.Web;

namespace MVCWEBAPI.Models
{
    public class AccountEmailSettings
    {
        public string NewClientInstruction { get; set; }
        public string ExistingClientInstruction { get; set; }
        public string Footer { get; set; }
        public string Organizer { get; set; }
        public string ExchangeClientIstructions { get; set; }
        public string NewClientInstructionConnect { get; set; }
        public string ExistingClientInstructionConnect { get; set; }
        public string ProfileConnect { get; set; }
        public string OrganizerConnect { get; set; }
        public string DomainName { get; set; }

        public string UpdateItem { get; set; }
    }

    public class AccountEmailSettingsDefault
    {
        public string NewClientInstruction { get; set; }
        public string ExistingClientInstruction { get; set; }
        public string Footer { get; set; }
        public string Organizer { get; set; }
        public string ExchangeClientIstructions { get; set; }
        public string NewClientInstructionConnect { get; set; }
        public string ExistingClientInstructionConnect { get; set; }
        public string ProfileConnect { get; set; }
        public string OrganizerConnect { get; set; }
        public string DomainName { get; set; }
        public string UpdateItem { get; set; }
    }
}
