using System;
using System.Collections.Generic;

namespace BridaVia.TaxDev.Files.UP {
    /// <summary>
    /// Represents a screen in the .UP file
    /// </summary>
    public class UPEntry {
        private Int32 screenValue = 0;

        private Int32 optionValue = 0;

        /// <summary>
        /// Gets or sets the screen value
        /// </summary>
        public Int32 ScreenValue {
            get { return screenValue; }
            set { screenValue = value; }
        }

        /// <summary>
        ///  Gets or sets the screen number as a string rendered to three digits
        /// </summary>
        public string ScreenNumber {
            // D3 pads to at least three digits, so 7 becomes "007" and 1234 stays "1234"; a
            // negative value keeps its sign.
            get { return screenValue.ToString("D3"); }
            set {
                // Input that is not a whole number, including null, sets the screen to 0 instead
                // of throwing.
                if (Int32.TryParse(value, out Int32 result)) {
                    this.screenValue = result;
                } else {
                    this.screenValue = 0;
                }
            }
        }

        /// <summary>
        /// Gets or sets the option value
        /// </summary>
        public Int32 OptionValue {
            get { return optionValue; }
            set { optionValue = value; }
        }

        /// <summary>
        /// Gets or sets the option number
        /// </summary>
        public string OptionNumber {
            // Unlike ScreenNumber, the option is written without padding.
            get { return optionValue.ToString(); }
            set {
                // Input that is not a whole number, including null, sets the option to 0 instead
                // of throwing.
                if (Int32.TryParse(value, out Int32 result)) {
                    this.optionValue = result;
                } else {
                    this.optionValue = 0;
                }
            }
        }

        /// <summary>
        /// Gets or sets a counter for the instance of a particular screen
        /// that is this entry's screen.
        /// </summary>
        public Int32 ScreenOccurence { get; set; }

        /// <summary>
        /// Gets or sets the form name
        /// </summary>
        public string FormName { get; set; } = "";

        /// <summary>
        /// Gets the lines that belong to the screen
        /// </summary>
        public List<UPLine> UPLines { get; } = new List<UPLine>();

        /// <summary>
        /// Creates an empty entry
        /// </summary>
        public UPEntry() { }

        /// <summary>
        /// Creates an entry from the header line
        /// </summary>
        public UPEntry(string header) {
            //make sure the header is good
            if (String.IsNullOrEmpty(header)) {
                //error condition
                throw UPException.InvalidLineFormat(
                    "header",
                    "passed",
                    header == null ? "null" : "empty"
                );
            }
            // A form name that contains a comma yields more than three parts, and the header is
            // rejected.
            string[] parts = header.Split(',');
            if (parts.Length != 3) {
                //wrong number of delimiters
                throw UPException.InvalidLineFormat(
                    "invalid entry delimiter",
                    parts.Length.ToString(),
                    header
                );
            }
            //parts are correct
            //assign values to properties
            ScreenNumber = parts[0].Trim();
            // The form name is kept as text, so it is never checked or converted.
            FormName = parts[1].Trim();
            OptionNumber = parts[2].Trim();
        }

        /// <summary>
        /// Creates an entry from the required parts
        /// </summary>
        public UPEntry(string screeNumber, string formName, string optionNumber) {
            // A null part falls back to the same value the parsing setters give for bad input.
            ScreenNumber = screeNumber ?? "0";
            FormName = formName ?? "";
            OptionNumber = optionNumber ?? "0";
        }

        /// <summary>
        /// Converts the instance into a .UP line
        /// </summary>
        public string ToHeaderString() {
            // The parts are joined with ", ", so reading this back with Trim on each part gives
            // the same values.
            return $"{ScreenNumber}, {FormName}, {OptionNumber}";
        }
    }
}
