using System;
using System.Linq;
using System.Runtime.InteropServices;
using System.IO;

namespace main.belritec.taxdev.screen
{
    /// <summary>
    /// Reads and writes fixed-length structures
    /// </summary>
    /// <typeparam name="T">File Type, must be a CLR compliant struct</typeparam>
    public class FixedLengthRecordIO<T> where T : struct
    {
        /// <summary>
        /// This scratch buffer is reused on every call, so one instance must not be shared across
        /// threads.
        /// </summary>
        private readonly byte[] _buffer = new byte[Marshal.SizeOf(typeof(T))];

        /// <summary>
        /// Read an instance from an opened stream
        /// </summary>
        /// <param name="stream">A stream at the start of the fixed length structure</param>
        /// <returns>The structure</returns>
        public T Read(Stream stream)
        {
            // A single Read call can return fewer bytes than requested on some streams, and that
            // short read is treated as bad data.
            int bytesRead = stream.Read(_buffer, 0, _buffer.Length);

            // A read of zero bytes means end of stream. This is reported separately from a partial
            // record.
            if (bytesRead == 0) throw new InvalidOperationException("End-of-file reached");
            if (bytesRead != _buffer.Length) throw new ArgumentException("File contains bad data");

            T t;

            // The buffer is pinned so the garbage collector cannot move it while PtrToStructure
            // reads from its address.
            GCHandle h = GCHandle.Alloc(_buffer, GCHandleType.Pinned);

            try
            {
                t = (T)Marshal.PtrToStructure(h.AddrOfPinnedObject(), typeof(T));
            }

            finally
            {
                // The handle is always freed, even if marshalling throws, so the buffer does not
                // stay pinned.
                h.Free();
            }

            return t;
        }

        /// <summary>
        /// Reads and structure off of a buffer
        /// </summary>
        /// <param name="inBuffer"></param>
        /// <param name="startPosition"></param>
        /// <returns></returns>
        public T Read(byte[] inBuffer, long startPosition)
        {
            // Reads one T starting at startPosition. Enough bytes must remain after that position,
            // or this throws.
            if (inBuffer.Length == 0) throw new InvalidOperationException("End-of-buffer reached");
            if (inBuffer.Length - startPosition < _buffer.Length) throw new ArgumentException("Buffer contains bad data");

            // The bytes are copied into the scratch buffer, so the returned struct does not alias
            // inBuffer.
            Array.Copy(inBuffer, startPosition, _buffer, 0, _buffer.Length);

            T t;

            GCHandle h = GCHandle.Alloc(_buffer, GCHandleType.Pinned);

            try
            {
                t = (T)Marshal.PtrToStructure(h.AddrOfPinnedObject(), typeof(T));
            }

            finally
            {
                h.Free();
            }

            return t;
        }

        /// <summary>
        /// Writes an instance to an open stream
        /// </summary>
        /// <param name="obj">The structure to write</param>
        /// <param name="stream">An open stream</param>
        public void Write(T obj, Stream stream)
        {
            // Unmanaged memory is allocated here. If StructureToPtr throws, FreeHGlobal is never
            // reached.
            IntPtr pStruct = Marshal.AllocHGlobal(Marshal.SizeOf(typeof(T)));

            Marshal.StructureToPtr(obj, pStruct, false);

            Marshal.Copy(pStruct, _buffer, 0, Marshal.SizeOf(typeof(T)));

            Marshal.FreeHGlobal(pStruct);

            // Always writes exactly one record's size in bytes.
            stream.Write(_buffer, 0, Marshal.SizeOf(typeof(T)));
        }
    }
}
