using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using BridaVia.TaxDev.IO.Environment;

namespace BridaVia.TaxDev.Files.Print.Diagnostics
{
    /// <summary>
    /// Represents a message form in a Print File.
    /// </summary>
    public class MessageRecord
    {
        private readonly List<Form> forms;
        
        /// <summary>
        /// Gets the form name of this message form.
        /// xxMSG
        /// xx-EXMSG
        /// ES-MSG
        /// MESSAGES
        /// </summary>
        public string FormName { get; }

        /// <summary>
        /// Gets the product that the messages are for.
        /// </summary>
        public BelritecProduct Product { get; } = IO.Environment.BelritecProduct.None;

        /// <summary>
        /// Gets a value indicating if this form is to be printed for an extension transmission.
        /// </summary>
        public bool IsForExtension { get; set; }

        /// <summary>
        /// Gets a value indicating if this form is to be printed for an estimated transmission.
        /// </summary>
        public bool IsForEstimate { get; set; }

        /// <summary>
        /// Gets a dictionary of the key/message pairs in this message page.
        /// </summary>
        public Dictionary<string, string> Messages { get; } = new Dictionary<string, string>();

        /// <summary>
        /// Initializes a new instance of the <see cref="MessageRecord"/> class.
        /// </summary>
        /// <param name="form">The form to parse.</param>
        public MessageRecord(Form form) : this(new List<Form> {form})
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="MessageRecord"/> class.
        /// </summary>
        /// <param name="forms">The forms to parse.</param>
        public MessageRecord(List<Form> forms)
        {
            this.forms = forms;
            if (forms == null || forms.Count == 0)
            {
                FormName = "";
                return;
            }

            FormName = forms[0].FormName ?? "";
            Product = DetermineProduct();
            if (Product == IO.Environment.BelritecProduct.None)
                return;

            ParseMessages();
        }

        /// <summary>
        /// Gets the message ids associated with this record.
        /// </summary>
        /// <returns>Returns a list of message ids associated with this record.</returns>
        public List<string> MessageIds()
        {
            return Messages.Keys.ToList();
        }

        /// <summary>
        /// Gets the message ids associated with this record in numerical form.
        /// The message ids are not sorted.
        /// </summary>
        /// <returns>Returns a list of message values.</returns>
        public List<int> MessageIdValues()
        {
            var values = new List<int>();
            foreach (var kvp in Messages)
            {
                int idValue;
                if (int.TryParse(kvp.Key, out idValue))
                    values.Add(idValue);
            }
            return values; 
        }

        private void ParseMessages()
        {
            string key = null;
            foreach (var form in forms)
            {
                foreach (var field in form.Fields)
                {
                    // The left column, up to 700, holds a four-digit id followed by text. Columns
                    // 701 to 1200 hold continuation text for the most recent id.
                    if (field.Column <= 700)
                    {
                        var match = Regex.Match(field.Content, @"\s*(\d{4})\s+(.*)");
                        if (match.Success)
                        {
                            var messageId = match.Groups[1].Value;
                            var message = match.Groups[2].Value.Trim();
                            // A repeated id keeps its first text, but the key is not reset, so the
                            // following continuation lines still attach to the last new id.
                            if (!Messages.ContainsKey(messageId))
                            {
                                Messages.Add(messageId, message);
                                key = messageId;
                            }
                        }
                    }
                    else if (field.Column <= 1200)
                    {
                        if (key != null)
                        {
                            // Continuation text is appended on a new line, as it appears, without
                            // trimming.
                            Messages[key] = Messages[key] + Environment.NewLine + field.Content;
                        }
                    }
                }
            }
        }

        private BelritecProduct DetermineProduct()
        {
            // The same minimum length as IsMessagePageCandidate.
            if (FormName.Length < 6)
                return IO.Environment.BelritecProduct.None;

            if (FormName.Equals("MESSAGES", StringComparison.OrdinalIgnoreCase))
                return BelritecProduct.Federal;

            if (FormName.Equals("ETD_MSG", StringComparison.OrdinalIgnoreCase))
            {
                IsForExtension = true;
                return BelritecProduct.Federal;
            }

            var match = Regex.Match(FormName, @"([A-Z]{2})(.*)(\-(EX|)MSG)(.*)$", RegexOptions.IgnoreCase);
            if (match.Success)
            {
                // Group 2 is the text between the two-letter prefix and -MSG, so a name like
                // ES-MSG is not caught here, because group 2 is then empty.
                if (match.Groups[2].Value.ToUpper() == "ES")
                {
                    IsForEstimate = true;
                }
                else if (match.Groups[4].Value.ToUpper() == "EX" ||
                         match.Groups[5].Value.ToUpper() == "EX" || match.Groups[5].Value.ToUpper() == "X")
                {
                    IsForExtension = true;
                }

                // The two-letter prefix decides the product. An unknown prefix gives None, and
                // parsing is skipped.
                return BelritecProducts.ToBelritecProduct(match.Groups[1].Value);
            }

            return IO.Environment.BelritecProduct.None;
        }
    }
}
