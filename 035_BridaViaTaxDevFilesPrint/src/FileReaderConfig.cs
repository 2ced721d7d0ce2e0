using System;
using System.Collections.Generic;

namespace BridaVia.TaxDev.Files.Print
{
    /// <summary>
    /// Specifies the base implementation for file configurations for Print File readers.
    /// </summary>
    public class FileReaderConfig
    {
        /// <summary>
        /// Gets a read only collection of forms to ignore.
        /// </summary>
        public List<string> IgnoredForms { get; } = new List<string>();

        /// <summary>
        /// Returns a value indicating if the form name is to be ignored when reading in the Print File
        /// into a structured manner. This function can be overridden to provide logic for how forms get
        /// ignored.
        /// </summary>
        /// <param name="formName">The form name to compare against the ignored forms.</param>
        /// <returns>Returns true if the formName is considered to be ignored, false otherwise.</returns>
        public virtual bool IsIgnoredForm(string formName)
        {
            // A linear, case-insensitive scan. Duplicate entries in the list do no harm.
            foreach (string name in IgnoredForms)
                if (name.Equals(formName, StringComparison.OrdinalIgnoreCase))
                    return true;
            return false;
        }
    }
}
