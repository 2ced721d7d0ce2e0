using System;
using System.Globalization;

namespace BridaVia.TaxDev.Files.UP {
    /// <summary>
    ///  Represents an input field in a screen in the .UP file
    /// </summary>
    public class UPLine {
        /// <summary>
        /// Gets or sets the starting point of the data value
        /// </summary>
        public Int32 DataStart { get; set; }
        /// <summary>
        /// Gets or sets the length of the data value
        /// </summary>
        public Int32 DataLength { get; set; }
        /// <summary>
        /// Gets or sets the row of the entry
        /// </summary>
        public Double Row { get; set; }
        /// <summary>
        /// Gets or sets the column of the entry
        /// </summary>
        public Double Column { get; set; }
        /// <summary>
        /// Gets or sets the data format
        /// </summary>
        public string DataFormat { get; set; } = "";
        /// <summary>
        /// Gets or sets the font size of the line
        /// </summary>
        public string FontSize { get; set; } = "";
        /// <summary>
        /// Gets or sets the length of the field as it appears on the screen
        /// </summary>
        public Int32 Length { get; set; }
        /// <summary>
        /// Gets or sets the index
        /// </summary>
        public Int32 Index { get; set; }
        /// <summary>
        /// Gets or sets ScreenGuid
        /// </summary>
        public string ScreenGuid { get; set; } = "";
        /// <summary>
        /// Gets or sets efId
        /// </summary>
        public string EfId { get; set; } = "";
        /// <summary>
        /// Gets or sets the tab order
        /// </summary>
        public Int32 TabOrder { get; set; }
        /// <summary>
        /// Gets or sets Guid
        /// </summary>
        public string Guid { get; set; } = "";
        /// <summary>
        /// Gets or sets whether the line's value is read only
        /// </summary>
        public bool IsReadOnly { get; set; }
        /// <summary>
        /// Gets or sets whether the line is a check box
        /// </summary>
        public bool IsCheckBox { get; set; }

        /// <summary>
        /// Creates an empty line
        /// </summary>
        public UPLine() { }

        /// <summary>
        /// Creates a line from an incoming string
        /// </summary>
        public UPLine(string line) {
            //verify incoming string
            if (String.IsNullOrEmpty(line)) {
                throw UPException.InvalidLineFormat(
                    "line",
                    "passed",
                    line == null ? "null" : "empty"
                );
            }

            //separate the parts
            var parts = line.Split(',');
            // Seven parts is the short form; anything from eight upward must have all fourteen
            // parts, which is checked below.
            if (parts.Length < 7) {
                //error condition
                throw UPException.InvalidLineFormat(
                    "missing delimiter",
                    parts.Length.ToString(),
                    line
                );
            }

            //assign values from the parts

            //DataStart
            if (!Int32.TryParse(parts[0], out var iResult)) {
                //error condition
                throw UPException.InvalidLineValue(
                    "data start",
                    parts[0],
                    line
                );
            }
            this.DataStart = iResult;

            //DataLength
            if (!Int32.TryParse(parts[1], out iResult)) {
                //error condition
                throw UPException.InvalidLineValue(
                    "data length",
                    parts[1],
                    line
                );
            }
            this.DataLength = iResult;

            //Row
            if (!Double.TryParse(parts[2], NumberStyles.Float | NumberStyles.AllowThousands, CultureInfo.InvariantCulture, out var dResult)) {
                //error condition
                throw UPException.InvalidLineValue(
                    "row",
                    parts[2],
                    line
                );
            }
            this.Row = dResult;

            //Column
            if (!Double.TryParse(parts[3], out dResult)) {
                //error condition
                throw UPException.InvalidLineValue(
                    "column",
                    parts[3],
                    line
                );
            }
            this.Column = dResult;

            // Format and font size are free text and are never checked.
            this.DataFormat = parts[4].Trim();
            this.FontSize = parts[5].Trim();

            //Length
            if (!Int32.TryParse(parts[6], out iResult)) {
                //error condition
                throw UPException.InvalidLineValue(
                    "length",
                    parts[6],
                    line
                );
            }
            this.Length = iResult;

            // A short line keeps the defaults for index, ids, tab order and flags.
            if (parts.Length == 7) {
                //exit point
                return;
            }

            // An extended line with fewer than fourteen parts fails at the first missing index;
            // that is turned into a UPException so Read logs it along with its line number.
            try {
                if (!Int32.TryParse(parts[7], out iResult)) {
                    //error condition
                    throw UPException.InvalidLineValue(
                        "index",
                        parts[7],
                        line
                    );
                }
                this.Index = iResult;

                //these are all OutSystems specific properties
                //and should not break anything
                ScreenGuid = parts[8].Trim();
                EfId = parts[9].Trim();

                if (!Int32.TryParse(parts[10], out iResult)) {
                    //error condition
                    throw UPException.InvalidLineValue(
                        "tab order",
                        parts[10],
                        line
                    );
                }
                this.TabOrder = iResult;
                Guid = parts[11].Trim();

                //bool part fails parsing even if by some OutSystems chance
                //it doesn't contain the correct value
                if (!Boolean.TryParse(parts[12].Trim(), out var bResult)) {
                    //error condition
                    throw UPException.InvalidLineValue(
                        "is read only",
                        parts[12],
                        line
                    );
                }
                this.IsReadOnly = bResult;

                if (!Boolean.TryParse(parts[13].Trim(), out bResult)) {
                    //error condition
                    throw UPException.InvalidLineValue(
                        "is checkbox",
                        parts[13],
                        line
                    );
                }
                this.IsCheckBox = bResult;
            } catch (IndexOutOfRangeException ex) {
                throw UPException.ProcessingError(
                    "missing delimiter",
                    line,
                    ex
                );
            }
        }

        /// <summary>
        /// Converts the line to a .UP string
        /// </summary>
        /// <returns></returns>
        public string ToUPString() {
            // The format 000.0 keeps one decimal place, so a row of 3.25 is written back rounded
            // as "003.3"; a column of 4.6 becomes "05", so row and column may not survive a round
            // trip.
            return
                FormattableString.Invariant($"{this.DataStart,3:D3}, {this.DataLength,3:D3}, {this.Row,5:000.0}, {this.Column,2:00}, ") +
                $"{this.DataFormat}, {this.FontSize}, {this.Length}, {this.Index,3:D3}, {this.ScreenGuid}, " +
                $"{this.EfId}, {this.TabOrder}, {this.Guid}, {this.IsReadOnly}, {this.IsCheckBox}";
        }
    }
}
