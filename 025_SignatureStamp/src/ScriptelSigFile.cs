/*
 * Describes a pipe-delimited record of two text fields for FileHelpers parsing.
 */
using FileHelpers;

namespace SignatureStamp
{
    [DelimitedRecord("|")]
    public class ScriptelSigFile
    {
        public string ImageToCoordinates { get; set; }
        public string ImageToString { get; set; }
    }
}
