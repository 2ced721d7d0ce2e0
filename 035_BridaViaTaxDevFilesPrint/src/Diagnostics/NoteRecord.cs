using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using BridaVia.TaxDev.IO.Environment;

namespace BridaVia.TaxDev.Files.Print.Diagnostics
{
    /// <summary>
    /// Represents a general notes form in a Print File.
    /// </summary>
    public class NoteRecord
    {
        private readonly List<Form> forms;
        
        /// <summary>
        /// Gets the form name of this notes form.
        /// xxNOTES
        /// NOTES
        /// </summary>
        public string FormName { get; }

        /// <summary>
        /// Gets the product that the notes are for.
        /// </summary>
        public BelritecProduct Product { get; } = IO.Environment.BelritecProduct.None;

        /// <summary>
        /// Gets a dictionary of the key/note pairs in this notes form.
        /// </summary>
        public Dictionary<string, string> Notes { get; } = new Dictionary<string, string>();

        /// <summary>
        /// Initializes a new instance of the <see cref="NoteRecord"/> class.
        /// </summary>
        /// <param name="form">The form to parse.</param>
        public NoteRecord(Form form) : this(new List<Form> { form })
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="NoteRecord"/> class.
        /// </summary>
        /// <param name="forms">The form to parse.</param>
        public NoteRecord(List<Form> forms)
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

            ParseNotes();
        }

        /// <summary>
        /// Gets the note ids associated with this record.
        /// </summary>
        /// <returns>Returns a list of note ids associated with this record.</returns>
        public List<string> NoteIds()
        {
            return Notes.Keys.ToList();
        }

        /// <summary>
        /// Gets the note ids associated with this record in numerical form.
        /// The note ids are not sorted.
        /// </summary>
        /// <returns>Returns a list of note values.</returns>
        public List<int> NoteIdValues()
        {
            var values = new List<int>();
            foreach (var kvp in Notes)
            {
                int idValue;
                if (int.TryParse(kvp.Key, out idValue))
                    values.Add(idValue);
            }
            return values;
        }

        private void ParseNotes()
        {
            string key = null;
            foreach (var form in forms)
            {
                foreach (var field in form.Fields)
                {
                    if (field.Column <= 700)
                    {
                        var match = Regex.Match(field.Content, @"^\s*(\d{1,4})\s+(.*)");
                        if (match.Success)
                        {
                            var noteId = match.Groups[1].Value;
                            var note = match.Groups[2].Value.Trim();
                            // Unlike messages, a duplicate note id clears the key, so its
                            // continuation lines are discarded rather than attached to an earlier
                            // note.
                            if (Notes.ContainsKey(noteId))
                            {
                                key = null;
                                continue;
                            }

                            Notes.Add(noteId, note);
                            key = noteId;
                        }
                        else if (field.Content.Contains("* Preparer Notes *"))
                        {
                            key = null;
                        }
                    }
                    else if (field.Column <= 1100)
                    {
                        if (key != null)
                        {
                            Notes[key] = Notes[key] + Environment.NewLine + field.Content;
                        }
                    }
                }
            }
        }

        private BelritecProduct DetermineProduct()
        {
            if (FormName.Length < 5)
                return IO.Environment.BelritecProduct.None;

            if (FormName.Equals("NOTES", StringComparison.OrdinalIgnoreCase))
                return BelritecProduct.Federal;

            var match = Regex.Match(FormName, @"([A-Z]{2}).*NOTE(S|)$", RegexOptions.IgnoreCase);
            if (match.Success)
            {
                // The two-letter prefix sets the product. For names such as xxNOTES, the prefix is
                // the first two letters matched anywhere in the name.
                return BelritecProducts.ToBelritecProduct(match.Groups[1].Value);
            }

            return IO.Environment.BelritecProduct.None;
        }
    }
}
