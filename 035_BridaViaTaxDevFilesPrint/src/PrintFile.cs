using System.Collections.Generic;

namespace BridaVia.TaxDev.Files.Print
{
    /// <summary>
    /// Represents a print file.
    /// These files contain the forms printed when printing a return from the tax software
    /// </summary>
    public class PrintFile : IBelritecFile
    {
        /// <summary>
        /// Path properties replace null with an empty string, so the reader can set them before any
        /// validation.
        /// </summary>
        private string filePath = "";
        /// <inheritdoc />
        public string FilePath
        {
            get { return filePath; }
            set { filePath = value ?? ""; }
        }

        private string fileName = "";
        /// <inheritdoc />
        public string FileName
        {
            get { return fileName; }
            set { fileName = value ?? ""; }
        }

        /// <inheritdoc />
        public List<BelritecFileException> Exceptions { get; } = new List<BelritecFileException>();

        /// <summary>
        /// Gets or sets the header.
        /// </summary>
        public Header Header { get; set; } = new Header();

        /// <summary>
        /// Gets a read-only collection of forms in this print file.
        /// </summary>
        public List<Form> Forms { get; } = new List<Form>();
    }
}
