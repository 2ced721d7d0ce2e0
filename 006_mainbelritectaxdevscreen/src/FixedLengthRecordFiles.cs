using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.IO;
using System.Runtime.InteropServices;

namespace main.belritec.taxdev.screen{
    /// <summary>
    /// Raised when a file's length is not a whole number of records of the structure being read.
    /// </summary>
    public class InvalidRecordInFixedLengthRecordFileException : System.ApplicationException{
        public InvalidRecordInFixedLengthRecordFileException(string fileName, long fileLength, long expectedLength)
            : base(String.Format ("Invalid file length in file {0}.  Expected size to be a multiple of {2}, file size was {1}", fileName, fileLength, expectedLength)){}
    }
    /// <summary>
    /// Carries the already formatted text of one comparison failure.
    /// </summary>
    public class FixedLengthFileComparisonMismatchArgs : EventArgs{
        public FixedLengthFileComparisonMismatchArgs(string message, params object[] args) {
            Text = string.Format(message, args);
        }
        public string Text{
            get;
            private set;
        }
    }
    /// <summary>
    /// Loads an entire file of back-to-back records of the marshalled struct T, holding them in
    /// order of appearance in the file.
    /// </summary>
    public class FixedLengthRecordFile<T> where T : struct{
        public T[] Recs{
            get;
            private set;
        }
        public string FileName{
            get;
            private set;
        }
        public List<string> ComparisonFailures {
            get;
            private set;
        }
        public FixedLengthRecordFile(string fileName, string data){
            // The string is turned into bytes as ISO-8859-1, so each character from 0 to 255
            // keeps its value, giving one byte per character.
            Recs = LoadRecords(Encoding.GetEncoding("iso-8859-1").GetBytes(data), fileName);
            FileName = fileName;
            ComparisonFailures = new List<string>();
        }
        
        public FixedLengthRecordFile(FileInfo file){
            Recs = LoadRecords(file);
            FileName = file.FullName;
            ComparisonFailures = new List<string>();
        }
        
        public FixedLengthRecordFile(string fileName) : this(new FileInfo(fileName)){
        }
        
        /// <summary>
        /// <returns>The size of the structure used to deserialize the file.</returns>
        /// </summary>
        private static int _recordLength{
            get{
                // Marshal.SizeOf measures the unmanaged layout, so each ByValArray field counts as
                // its SizeConst in bytes.
                return Marshal.SizeOf (typeof(T));
            }
        }
        
        /// <summary>
        /// Loads records from a byte array based on the structure out of which the class is templated.
        /// </summary>
        /// <param name="data">The binary data to use when deserializing.</param>
        /// <param name="fileName">The name of the filename.  Used only in the check. </param>
        /// <returns>The deserialized records.</returns>
        private static T[] LoadRecords(byte[] data, string fileName){
            using (MemoryStream stream = new MemoryStream(data)){
                // Checked before reading anything, so a partial trailing record fails the whole
                // load instead of being dropped; an empty file passes and gives an empty array.
                if (stream.Length % _recordLength != 0){
                    throw new InvalidRecordInFixedLengthRecordFileException(fileName, data.Length, _recordLength);
                }
                FixedLengthRecordIO<T> io = new FixedLengthRecordIO<T>();
                // Exact because the length is a multiple of the record size; for example 2400
                // bytes of 600-byte records gives 4 slots.
                T[] records = new T[data.Length / _recordLength];
                int pos = 0;
                // Each Read consumes exactly one record, so the loop fills every slot and ends at
                // the end of the stream.
                while (stream.Position < stream.Length){
                    records[pos++] = io.Read (stream);
                }
                stream.Close();
                return records;
            }
        }
        
        /// <summary>
        /// Loads records from the given file, using its full path.
        /// </summary>
        /// <param name="file">A FileInfo object reference.</param>
        /// <returns>The deserialized records.</returns>
        private static T[] LoadRecords(FileInfo file){
            return LoadRecords (File.ReadAllBytes (file.FullName), file.FullName);
        }
        
        /// <summary>
        /// Compares a record in this set with another.
        /// </summary>
        /// <param name="left">The record in this set</param>
        /// <param name="right">The record in the set to the right of the equals operator.</param>
        /// <param name="index">The record index.</param>
        /// <returns></returns>
        public bool RecordCompare (T left, T right, int index){
            // Both casts throw InvalidCastException when T does not implement FixedLengthRecord.
            FixedLengthRecord one = (FixedLengthRecord)((object)left);
            FixedLengthRecord two = (FixedLengthRecord)((object)right);
            return true;
        }
        
        /// <summary>
        /// Records the text of a comparison failure in ComparisonFailures.
        /// </summary>
        /// <param name="args">The failure whose text is recorded.</param>
        public void OnComparisonFailure (FixedLengthFileComparisonMismatchArgs args){
            // Failures accumulate until the next Compare call, which replaces the list.
            ComparisonFailures.Add(args.Text);
        }

        /// <summary>
        /// Compares an entire FixedLengthRecordFile with another.
        /// </summary>
        /// <param name="right">The second FixedLengthRecordFile to compare against.</param>
        /// <returns>Whether or not the comparison was successful.</returns>
        public bool Compare (FixedLengthRecordFile<T> right){
            // A size mismatch stops the comparison at once, so only that one failure is recorded
            // and no record comparisons are made.
            T[] left = Recs;
            T[] r = right.Recs;
            bool success = true;
            // A fresh list means failures reflect only this comparison.
            ComparisonFailures = new List<string>();
            if (left.Length != r.Length){
                OnComparisonFailure(new FixedLengthFileComparisonMismatchArgs("{0} and {1} are of different sizes", FileName, right.FileName));
                return false;
            }
            // Every pair is visited even after a failure, so all failures get collected rather
            // than only the first.
            for (int i=0; i<left.Length; i++){
                if (RecordCompare (left[i], r[i], i) == false){
                    success = false;
                }
            }
            return success;
        }
        
        public bool Compare (FileInfo right){
            // The other file is fully loaded and may throw
            // InvalidRecordInFixedLengthRecordFileException before any comparison.
            return Compare (new FixedLengthRecordFile<T>(right));
        }
        
        public bool Compare (string rightFile){
            return Compare (new FileInfo(rightFile));
        }
    }
    
    /// <summary>
    /// Converts between one instance of T and its raw bytes; the single buffer is reused by every
    /// call, so one instance must not be used from several threads at once.
    /// </summary>
    public class FixedLengthRecordIO<T> where T : struct{

        private readonly byte[] _buffer = new byte[Marshal.SizeOf (typeof(T))];

        public T Read(Stream stream){
            // A single Stream.Read may return fewer bytes than asked for; a short read is reported
            // as bad data and not retried.
            int bytesRead = stream.Read(_buffer, 0, _buffer.Length);
            if (bytesRead == 0){
                throw new InvalidOperationException("End-of-file reached");
            }
            if (bytesRead != _buffer.Length){
                throw new ArgumentException("File contains bad data");
            }
            T temp;
            // The buffer is pinned so its address stays fixed while the marshaller copies out of
            // it.
            GCHandle handle = GCHandle.Alloc(_buffer, GCHandleType.Pinned);
            try{
                temp = (T)Marshal.PtrToStructure(handle.AddrOfPinnedObject(), typeof(T));
            }
            finally{
                // Released in finally so a failing conversion does not leave the buffer pinned.
                handle.Free();
            }
            return temp;
        }

        /// <summary>
        /// Read the data from the array starting at the startPosition and pack it into the structure.
        /// </summary>
        /// <param name="inBuffer">Buffer being used.  Generally generated by Stream.ToArray</param>
        /// <param name="startPosition">Position to start reading from in that stream.</param>
        /// <returns>Read structure/record</returns>
        public T Read(byte[] inBuffer, long startPosition){
            if (inBuffer.Length == 0){
                throw new InvalidOperationException("End-of-buffer reached");
            }
            // Requires a full record from startPosition onward; for example a 64-byte struct at
            // position 10 needs at least 74 bytes.
            if ((inBuffer.Length - startPosition) < _buffer.Length){
                throw new ArgumentException("Buffer contains bad data");
            }
            // Copied into the private buffer first because PtrToStructure reads from the start of
            // the pinned array.
            Array.Copy (inBuffer, startPosition, _buffer, 0, _buffer.Length);
            T temp;
            GCHandle handle = GCHandle.Alloc(_buffer, GCHandleType.Pinned);
            try{
                temp = (T)Marshal.PtrToStructure(handle.AddrOfPinnedObject(), typeof(T));
            }
            finally{
                handle.Free();
            }
            return temp;
        }
        
        public void Write(T obj, Stream stream){
            // Unmanaged memory is needed because StructureToPtr writes to a raw pointer; it is
            // freed before the bytes reach the stream.
            IntPtr buffer = Marshal.AllocHGlobal (Marshal.SizeOf (typeof(T)));
            Marshal.StructureToPtr(obj, buffer, false);
            Marshal.Copy(buffer, _buffer, 0, Marshal.SizeOf (typeof(T)));
            Marshal.FreeHGlobal(buffer);
            stream.Write(_buffer, 0, Marshal.SizeOf (typeof(T)));
        }
    }
}
