namespace main.belritec.taxdev.screen
{
    /// <summary>
    /// Marks a struct as one fixed-length record of a binary file, read and written through
    /// FixedLengthRecordIO and FixedLengthRecordFile.
    /// </summary>
    public interface FixedLengthRecord
    {
    }
}
