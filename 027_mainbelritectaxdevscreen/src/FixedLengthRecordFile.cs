using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.IO;


namespace main.belritec.taxdev.screen
{
    /// <summary>
    /// Exception for an invalid fixed length record file.
    /// </summary>
    public class InvalidRecordInFixedLengthRecordFileException : ApplicationException
    {
        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="fileName">The name of the invalid file.</param>
        /// <param name="fileLength">The actual length of the file.</param>
        /// <param name="expectedLength">The expected length of the file.</param>
        public InvalidRecordInFixedLengthRecordFileException(string fileName, long fileLength, long expectedLength) : base(string.Format("Invalid file length in file {0}.  Expected size to be a multiple of {2}, file size was {1}", fileName, fileLength, expectedLength))
        {
        }
    }

    /// <summary>
    /// Event args for comparing fixed length files
    /// </summary>
    public class FixedLengthFileComparisonMismatchArgs : EventArgs
    {
        /// <summary>
        /// Mismatch text
        /// </summary>
        public string Text { get; private set; }

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="message">The text.</param>
        /// <param name="args">The format arguments.</param>
        public FixedLengthFileComparisonMismatchArgs(string message, params object[] args)
        {
            this.Text = string.Format(message, args);
        }
    }

    /// <summary>
    /// Represents a fixed lenght record file of an arbitrary record type.
    /// </summary>
    /// <typeparam name="T">The record struct type.  Must be of type struct.</typeparam>
    public class FixedLengthRecordFile<T> where T : struct
    {
        /// <summary>
        /// The records.
        /// </summary>
        public T[] Recs { get; private set; }

        /// <summary>
        /// The name of the file.
        /// </summary>
        public string FileName { get; private set; }

        /// <summary>
        /// List of comparison failures, from the most recent comparison
        /// </summary>
        public List<string> ComparisonFailures { get; private set; }

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="fileName">The name of the file.</param>
        /// <param name="data">The records.</param>
        public FixedLengthRecordFile(string fileName, string data)
        {
            // The string is encoded as ISO-8859-1, so each character from 0 to 255 keeps its
            // value as one byte, and its length must be a whole number of records.
            this.Recs = LoadRecords(Encoding.GetEncoding("iso-8859-1").GetBytes(data), fileName);
            this.FileName = fileName;
            this.ComparisonFailures = new List<string>();
        }

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="file">The info of the file.</param>
        public FixedLengthRecordFile(FileInfo file)
        {
            // The whole file is read into memory before any record is parsed.
            this.Recs = LoadRecords(file);
            this.FileName = file.FullName;
            this.ComparisonFailures = new List<string>();
        }

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="fileName">The name of the file.</param>
        public FixedLengthRecordFile(string fileName) : this(new FileInfo(fileName))
        {
        }

        /// <summary>
        /// The marshalled size of T, which is also the length of one record in the file. For
        /// ScreenRecordRaw this is 16384 bytes.
        /// </summary>
        private static int _recordLength
        {
            get
            {
                return System.Runtime.InteropServices.Marshal.SizeOf(typeof (T));
            }
        }

        /// <summary>
        /// Splits the bytes into consecutive records of exactly _recordLength bytes each. Empty
        /// data gives an empty array.
        /// </summary>
        private static T[] LoadRecords(byte[] data, string fileName)
        {
            //Load the bytes

            using (MemoryStream ms = new MemoryStream(data))
            {
                //Validate the length of the file is as expected as a sanity check.

                if (ms.Length % _recordLength != 0)
                {
                    // Any leftover partial record rejects the whole file rather than dropping the
                    // tail.
                    throw new InvalidRecordInFixedLengthRecordFileException(fileName, data.Length, _recordLength);
                }

                //Parse the records.

                FixedLengthRecordIO<T> reader = new FixedLengthRecordIO<T>();
                // The length check above guarantees this division is exact, so the loop fills
                // every slot and never overruns.
                T[] records = new T[data.Length / _recordLength];
                int i = 0;

                // Each Read consumes exactly one record, so the stream position advances in
                // whole-record steps.
                while (ms.Position < ms.Length)
                {
                    records[i++] = reader.Read(ms);
                }

                ms.Close();
                return records;
            }
        }

        private static T[] LoadRecords(System.IO.FileInfo file)
        {
            return LoadRecords(System.IO.File.ReadAllBytes(file.FullName), file.FullName);
        }

        /// <summary>
        /// Compares the left record to the right, and returns true in case of a match.
        /// </summary>
        /// <param name="left">Left.</param>
        /// <param name="right">Right.</param>
        /// <param name="index">The index of the record.</param>
        /// <returns>True in case the records matches for the purpose of comparing files.</returns>
        public bool RecordCompare(T left, T right, int index)
        {
            // These casts require T to implement FixedLengthRecord. Any other T throws
            // InvalidCastException here.
            FixedLengthRecord left2 = (FixedLengthRecord)(object)left;
            FixedLengthRecord right2 = (FixedLengthRecord)(object)right;

            // The records match when their bytes, as FixedLengthRecordIO writes them, are equal.
            FixedLengthRecordIO<T> writer = new FixedLengthRecordIO<T>();
            MemoryStream leftBytes = new MemoryStream();
            MemoryStream rightBytes = new MemoryStream();
            writer.Write(left, leftBytes);
            writer.Write(right, rightBytes);

            if (!leftBytes.ToArray().SequenceEqual(rightBytes.ToArray()))
            {
                this.OnComparisonFailure(new FixedLengthFileComparisonMismatchArgs("Record {0} differs", index));
                return false;
            }

            return true;
        }

        /// <summary>
        /// Called when a comparison fails.
        /// </summary>
        /// <param name="args">The argumens.</param>
        public void OnComparisonFailure(FixedLengthFileComparisonMismatchArgs args)
        {
            // Failures build up in ComparisonFailures until the next Compare call resets the list.
            this.ComparisonFailures.Add(args.Text);
        }

        /// <summary>
        /// Compares this file to a rightFile.  Invokes the OnComparisonFailure event for each difference.
        /// </summary>
        /// <param name="right">The file to compare.</param>
        /// <returns>True in case the two fixed length files match exactly.</returns>
        public bool Compare(FixedLengthRecordFile<T> right)
        {
            T[] left = this.Recs;
            T[] rightRecs = right.Recs;
            bool bRetVal = true;

            // The list is replaced, not cleared, so lists handed out from earlier comparisons keep
            // their contents.
            this.ComparisonFailures = new List<string>();

            //File sizes need to match exactly.

            if (left.Length != rightRecs.Length)
            {
                this.OnComparisonFailure(new FixedLengthFileComparisonMismatchArgs("{0} and {1} are of different sizes", this.FileName, right.FileName));
                // A record-count mismatch ends the comparison immediately, before any records are
                // compared.
                return false;
            }

            //Compare all records.

            for (int i = 0; i < left.Length; i++)
            {
                // The loop keeps going after a mismatch so that every differing record gets a
                // chance to report.
                if (!this.RecordCompare(left[i], rightRecs[i], i))
                {
                    bRetVal = false;
                }
            }

            return bRetVal;
        }

        /// <summary>
        /// Compares this file with rightFile.
        /// </summary>
        /// <param name="right">The file to compare to.</param>
        /// <returns>True in case the two fixed length files match exactly.</returns>
        public bool Compare(FileInfo right)
        {
            // The right-hand file is loaded in full and must pass the same length check, or this
            // throws.
            return this.Compare(new FixedLengthRecordFile<T>(right));
        }

        /// <summary>
        /// Compares this file to rightFile.
        /// </summary>
        /// <param name="rightFile">The file to compare to, by name.</param>
        /// <returns>True in case the two fixed length files match exactly.</returns>
        public bool Compare(string rightFile)
        {
            return this.Compare(new FileInfo(rightFile));
        }
    }
}
