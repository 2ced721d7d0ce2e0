/*
 * Describes one pipe-delimited FileHelpers record with two text fields.
 */
using FileHelpers;

namespace WelraRio
{
    [DelimitedRecordAttribute("|")]
    public class ScriptelSigFile
    {
    public string ImageToCoordinates { get; set; }
        public string ImageToString { get; set; }
    }
}
