using System;
using System.Collections.Generic;
using System.IO;
using System.Text;

namespace BridaVia.TaxDev.Files.UP {
    /// <summary>
    /// Represents the whole .UP file
    /// </summary>
    public class UPFile {
        private string upFilePath = "";
        private string upFileName = "";

        /// <summary>
        /// Gets the full path
        /// </summary>
        public string UPFilePath { get { return upFilePath ?? ""; } }
        /// <summary>
        /// Gets the file name
        /// </summary>
        public string UPFileName { get { return upFileName ?? ""; } }
        /// <summary>
        /// Gets whether the file is landscape orientation
        /// </summary>
        public bool IsLandscape { get; private set; }
        /// <summary>
        /// Gets accumulated of all exceptions encountered during read or write operations
        /// </summary>
        public List<UPException> UPExceptions { get; } = new List<UPException>();
        /// <summary>
        /// Gets the parsed entries
        /// </summary>
        public List<UPEntry> UPEntries { get; } = new List<UPEntry>();

        /// <summary>
        /// Creates an empty UP file
        /// </summary>
        public UPFile() { }

        /// <summary>
        /// Reads a file as part of constructor
        /// </summary>
        public UPFile(string path) {
            Read(path);
        }

        /// <summary>
        /// Reads the .UP based on path
        /// Any errors are returned and populated into the instance
        /// </summary>
        public List<UPException> Read(string path) {
            //clear out any data and reset everything
            UPExceptions.Clear();
            // Everything is reset first, so a failed read leaves an empty instance rather than
            // data from a previous read.
            UPEntries.Clear();
            upFilePath = "";
            upFileName = "";

            //verify incoming path isn't empty first
            if (String.IsNullOrEmpty(path)) {
                UPExceptions.Add(
                    UPException.InvalidFilePath("read", path == null ? "null" : "empty")
                );
                return UPExceptions;
            }

            //get absolute path
            try {
                // Only the file name is needed for the landscape check; the read itself still uses
                // the path as passed in.
                upFilePath = Path.GetFullPath(path);
                upFileName = Path.GetFileName(upFilePath);
            } catch (Exception ex) {
                UPExceptions.Add(
                    UPException.ProcessingError("pathing", path, ex)
                );
                return UPExceptions;
            }

            // The check ignores case, so "ABC~.up" is landscape and "ABC.UP" is not.
            IsLandscape = upFileName.ToUpper().Contains("~.UP");

            //read all lines
            string[] lines;
            try {
                lines = File.ReadAllLines(path);
            } catch (Exception ex) {
                UPExceptions.Add(
                    UPException.ProcessingError("ReadAllLines()", path, ex)
                );
                return UPExceptions;
            }

            //The UP file is organized around entry headers and UpLines,
            //which must be processed in sequence.
            //state variables:
            UPEntry entry = null;
            // These flags give three states: looking for a header, reading lines, or skipping a
            // broken screen until its delimiter.
            bool readingLines = false;
            bool entryIsBroken = false;
            //Screen Occurence is for tracking instances of the same screen number
            int screenValue = 0;
            // Equal screen numbers next to each other are counted 1, 2, 3...; a different number
            // in between resets the count, so 5, 5, 7, 5 gives 1, 2, 1, 1.
            int screenOccurence = 1;

            //iterate through file lines
            for (int i = 0; i < lines.Length; i++) {
                string line = lines[i];
                int lineNumber = i + 1;

                //skip empty and repeating EOF lines
                if ((line.Trim().Length == 0) || line.isFileDelimiter()) {
                    continue;
                }
                //process line
                if (entryIsBroken) {
                    //we are trying to find a new entry
                    if (line.IsEntryDelimiter()) {
                        // The delimiter that ends a broken screen is used up, so the next line
                        // that is not blank is read as a header.
                        entryIsBroken = false;
                    }
                } else if (readingLines) {
                    //we are processing UpLines for an entry
                    if (line.IsEntryDelimiter()) {
                        //if the line is the end for the entry, put it in
                        UPEntries.Add(entry);
                        //and set state to find next entry
                        readingLines = false;
                        // A screen is added only when its delimiter is seen; one still open at the
                        // end of the file is dropped.
                        entry = null;
                    } else {
                        //it is an uplines, try to process
                        try {
                            var upline = new UPLine(line);
                            entry.UPLines.Add(upline);
                        } catch (UPException ex) {
                            //failure, log it
                            ex.LineInFile = lineNumber;
                            // A bad field line is logged and skipped, but the rest of the screen
                            // is still read.
                            UPExceptions.Add(ex);
                        } catch (Exception ex) {
                            //had a problem processing the line
                            UPException wrapper = UPException.ProcessingError(
                                "processing line",
                                line,
                                ex
                            );
                            wrapper.LineInFile = lineNumber;
                            UPExceptions.Add(wrapper);
                        }
                    }
                } else {
                    //we are trying to process a header line
                    try {
                        entry = new UPEntry(line);
                        readingLines = true;
                        //Manage the screen occurence calculation here
                        if (entry.ScreenValue == screenValue) {
                            screenOccurence++;
                        } else {
                            screenOccurence = 1;
                            screenValue = entry.ScreenValue;
                        }
                        //assign screen occurence value
                        entry.ScreenOccurence = screenOccurence;
                    } catch (UPException ex) {
                        //failure, log it
                        ex.LineInFile = lineNumber;
                        // A bad header makes the screen's field lines unusable, so all of them are
                        // skipped up to the delimiter.
                        UPExceptions.Add(ex);

                        //skip lines until the next entry delimiter
                        entryIsBroken = true;
                    } catch (Exception ex) {
                        //some unknown issue
                        UPException wrapper = UPException.ProcessingError(
                            "processing header",
                            line,
                            ex
                        );
                        wrapper.LineInFile = lineNumber;
                        UPExceptions.Add(wrapper);

                        //skip lines until the next entry delimiter
                        entryIsBroken = true;
                    }
                }
            }

            //return exceptions, if any were found
            return UPExceptions;
        }

        /// <summary>
        /// Writes the instance to file at path.
        /// Will return an error if the path is empty and no value
        /// is currently set on UPFilePath.
        /// </summary>
        public List<UPException> Write(string path = "", bool sort = true) {
            //clear previous errors
            UPExceptions.Clear();

            //choose path
            if (String.IsNullOrEmpty(path)) {
                //empty path passed
                if ("".Equals(upFilePath)) {
                    //no path set
                    UPExceptions.Add(
                        UPException.InvalidFilePath("write", "empty")
                    );
                    return UPExceptions;
                }
            } else {
                //incoming path wins
                try {
                    upFilePath = Path.GetFullPath(path);
                    upFileName = Path.GetFileName(upFilePath);
                } catch (Exception ex) {
                    UPExceptions.Add(
                        UPException.ProcessingError("pathing", path, ex)
                    );
                    return UPExceptions;
                }
            }

            // Sorting changes UPEntries in place, so the order after Write is the sorted order.
            if (sort) {
                SortUpEntries();
            }

            //write the file
            try {
                // Encoding.Default is the system ANSI code page, so the output bytes depend on the
                // machine.
                using (var writer = new StreamWriter(UPFilePath, false, Encoding.Default)) {
                    foreach (var entry in UPEntries) {
                        //write the header line
                        writer.WriteLine(entry.ToHeaderString());
                        //write the uplines
                        foreach (var upline in entry.UPLines) {
                            writer.WriteLine(upline.ToUPString());
                        }
                        //write the entry delimiter
                        writer.WriteLine(UPUtils.UPEntryDelimiter);
                    }
                }
            } catch (Exception ex) {
                UPExceptions.Add(
                    UPException.ProcessingError("stream writing", upFilePath, ex)
                );
            }

            //return any exceptions found
            return UPExceptions;
        }

        private void SortUpEntries() {
            //Sort all the UPEntry in UPEntries by ScreenOccurence
            this.UPEntries.Sort(delegate (UPEntry entry1, UPEntry entry2) {
                // Screens are ordered by number and then by occurrence, so repeated screens keep
                // the order they were read in.
                int screenNumber = entry1.ScreenValue.CompareTo(entry2.ScreenValue);
                if (screenNumber == 0)
                    return entry1.ScreenOccurence.CompareTo(entry2.ScreenOccurence);
                else
                    return screenNumber;
            });

            //Sort all the UpLine in each upEntry by DataStart
            //Down to other value if there is an equal value
            foreach (var item in this.UPEntries) {
                item.UPLines.Sort(delegate (UPLine upline1, UPLine upline2) {
                    // Fields are ordered by data start, then row, then column.
                    int dataStart = upline1.DataStart.CompareTo(upline2.DataStart);
                    if (dataStart != 0)
                        return dataStart;
                    // Row and column are cast to int before comparing, so 3.2 and 3.7 count as
                    // equal and fall through to the column.
                    int row = ((int)upline1.Row).CompareTo((int)upline2.Row);
                    if (row != 0)
                        return row;
                    return ((int)upline1.Column).CompareTo((int)upline2.Column);
                });
            }
        }
    }
}
