using System;
using System.Collections.Generic;

namespace BridaVia.TaxDev.Files.UP {
    /// <summary>
    /// Extension methods like .UP library
    /// </summary>
    public static class UPUtils {
        /// <summary>
        /// Gets the UP format for entry delimiter
        /// </summary>
        public const string UPEntryDelimiter = "0,0,0,0,0,0";
        /// <summary>
        /// Gets the UP format for file delimiter
        /// </summary>
        public const string UPFileDelimiter = "0,0,0,0";

        /// <summary>
        /// Convenience method to check if a string follows the UP entry delimiter format
        /// <code>"0,0,0,0,0,0"</code>
        /// </summary>
        public static bool IsEntryDelimiter(this string line) {
            if (String.IsNullOrEmpty(line)) {
                return false;
            }
            // Any line that contains the six zeros counts as a delimiter, even with more text
            // around them.
            return line.Contains(UPEntryDelimiter);
        }

        /// <summary>
        /// Convenience method to check if a string follows the UP file delimiter format
        /// <code>"0,0,0,0"</code>
        /// </summary>
        public static bool isFileDelimiter(this string line) {
            if (String.IsNullOrEmpty(line)) {
                return false;
            }
            // The test needs the whole trimmed line to match, unlike IsEntryDelimiter.
            return line.Trim().Equals(UPFileDelimiter);
        }

        /// <summary>
        /// Gives a new guid to every line in the file whose guid is empty
        /// or already used by an earlier line.
        /// Returns the number of guids that were replaced.
        /// </summary>
        public static int GenerateDeduplicateGuids(this UPFile upFile) {
            int replaced = 0;
            var usedGuids = new List<string>();
            foreach (var upEntry in upFile.UPEntries) {
                foreach (var upLine in upEntry.UPLines) {
                    // Empty is tested on the trimmed value, but duplicates compare the exact text,
                    // so " x" and "x" count as different.
                    if ("".Equals(upLine.Guid.Trim()) || usedGuids.Contains(upLine.Guid)) {
                        upLine.Guid = Guid.NewGuid().ToString();
                        replaced++;
                    }

                    // The replacement is recorded, so a later line with the same original guid is
                    // not marked as a duplicate of it.
                    usedGuids.Add(upLine.Guid);
                }
            }
            return replaced;
        }
    }
}
