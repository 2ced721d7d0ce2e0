using System;
using System.Collections.Generic;
using System.Text.RegularExpressions;
using BridaVia.TaxDev.IO.Environment;

namespace BridaVia.TaxDev.Files.Print.Diagnostics
{
    /// <summary>
    /// Provides static methods for parsing forms in Print Files to be used by the diagnostics API.
    /// </summary>
    public static class DiagnosticsUtils
    {
        /// <summary>
        /// Checks to see if the form is a candidate for being a message page.
        /// </summary>
        /// <param name="formName">The formname.</param>
        /// <returns>Returns true if and only if the formname is a candidate for being a message form page.</returns>
        public static bool IsMessagePageCandidate(this string formName)
        {
            if (string.IsNullOrEmpty(formName))
                return false;

            // Names shorter than six characters are rejected before any pattern test. Both fixed
            // names are at least seven characters long.
            if (formName.Length < 6)
                return false;

            if (formName.Equals("MESSAGES", StringComparison.OrdinalIgnoreCase)) return true;
            if (formName.Equals("ETD_MSG", StringComparison.OrdinalIgnoreCase)) return true;

            // Accepts names like xx...-MSG or xx...-EXMSG. The check must stay in sync with
            // MessageRecord.DetermineProduct, which uses the same pattern.
            return Regex.Match(formName, @"([A-Z]{2})(.*)(\-(EX|)MSG)(.*)$", RegexOptions.IgnoreCase).Success;
        }

        /// <summary>
        /// Gets a list of message records for the forms found in this Print File.
        /// 
        /// Note: Only message forms are added to this collection.
        /// </summary>
        /// <returns>Returns a list of message records.</returns>
        public static List<MessageRecord> GetMessageRecords(this PrintFile printFile)
        {
            var messagesRecords = new List<MessageRecord>();
            var messageFormsDict = new Dictionary<string, List<Form>>();

            foreach (var form in printFile.Forms)
            {
                // Once a name is accepted, later forms with the same name are appended without a
                // new check, so multi-page message forms join one record.
                if (messageFormsDict.ContainsKey(form.FormName))
                {
                    messageFormsDict[form.FormName].Add(form);
                }
                else if (form.FormName.IsMessagePageCandidate())
                {
                    messageFormsDict.Add(form.FormName, new List<Form> {form});
                }
            }

            foreach (var messages in messageFormsDict)
            {
                var messageRecord = new MessageRecord(messages.Value);
                // Records with no parsed messages are dropped, including those whose product
                // cannot be resolved.
                if (messageRecord.Messages.Count != 0)
                    messagesRecords.Add(messageRecord);
            }

            return messagesRecords;
        }

        /// <summary>
        /// Checks to see if the form is a candidate for being a notes page.
        /// </summary>
        /// <param name="formName">The formname.</param>
        /// <returns>Returns true if and only if the formname is a candidate for being a notes form page.</returns>
        public static bool IsNotesPageCandidate(this string formName)
        {
            if (string.IsNullOrEmpty(formName))
                return false;

            // The threshold of five matches the length of "NOTES".
            if (formName.Length < 5)
                return false;

            if (formName.Equals("NOTES", StringComparison.OrdinalIgnoreCase)) return true;

            // Uses the same pattern as NoteRecord.DetermineProduct; changing one without the other
            // splits what is accepted from what gets parsed.
            return Regex.Match(formName, @"([A-Z]{2}).*NOTE(S|)$", RegexOptions.IgnoreCase).Success;
        }

        /// <summary>
        /// Gets a list of note records for the forms found in this Print File.
        /// 
        /// Note: Only notes forms are added to this collection.
        /// </summary>
        /// <returns>Returns a list of note records.</returns>
        public static List<NoteRecord> GetNoteRecords(this PrintFile printFile)
        {
            var noteRecords = new List<NoteRecord>();
            var noteFormsDict = new Dictionary<string, List<Form>>();

            foreach (var form in printFile.Forms)
            {
                // Pages that share a name are grouped in document order, so continuation lines
                // follow their parent entry.
                if (noteFormsDict.ContainsKey(form.FormName))
                {
                    noteFormsDict[form.FormName].Add(form);
                }
                else if(form.FormName.IsNotesPageCandidate())
                {
                    noteFormsDict.Add(form.FormName, new List<Form> {form});
                }
            }

            foreach (var notes in noteFormsDict)
            {
                var noteRecord = new NoteRecord(notes.Value);
                if (noteRecord.Notes.Count != 0)
                    noteRecords.Add(noteRecord);
            }

            return noteRecords;
        }
    }
}
