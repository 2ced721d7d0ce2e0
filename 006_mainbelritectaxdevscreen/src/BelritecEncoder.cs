/*
 * Decodes the raw byte fields of fixed-length records into strings, integers and decimals, and
 * encodes strings back to ASCII bytes. The integer readers call BitConverter at offset 0, so they
 * take the first 2, 4 or 8 bytes in the byte order of the machine running the code. They ignore
 * any later bytes and throw if the array is shorter.
 */
using System;
using System.Text;

namespace main.belritec.taxdev.screen
{
    public static class BelritecEncoder
    {
        /// <summary>
        /// Belritec ASCII String
        /// </summary>
        /// <param name="data"></param>
        /// <returns></returns>
        public static string GetString(byte[] data)
        {
            // Each byte becomes one character with nothing trimmed, so padding spaces or zero
            // bytes stay in the string. Bytes above 127 are not valid ASCII and come out as
            // question marks.
            ASCIIEncoding enc = new ASCIIEncoding();
            return enc.GetString(data);
            
        }

        /// <summary>
        /// Belritec decimal (equivilant of ZALDETEC4 field type)
        /// </summary>
        /// <param name="data"></param>
        /// <returns></returns>
        public static decimal GetDecimalFromTwosComplementInt64(byte[] data)
        {
            // The stored integer has four implied decimal places: 123456 decodes to 12.3456, and
            // -5 decodes to -0.0005.
            long value = GetTwosComplementInt64 (data);
            return ((decimal)value) / 10000;
        }

        /// <summary>
        /// Belritec values are 32 bit signed integers, in twos complement.
        /// </summary>
        /// <param name="data"></param>
        /// <returns></returns>
        public static Int32 GetTwosComplementInt32(byte[] data)
        {
            return BitConverter.ToInt32(data, 0);
        }

        public static UInt32 GetTwosComplementUInt32(byte[] data)
        {
            return BitConverter.ToUInt32(data, 0);
        }

        public static Int64 GetTwosComplementInt64(byte[] data)
        {
            return BitConverter.ToInt64(data, 0);
        }

        public static byte GetByte(byte[] data)
        {
            // Only the first byte is read; an empty array throws.
            return data[0];
        }

        public static byte GetByte(byte data)
        {
            return data;
        }

        public static byte[] GetBytes(string str)
        {
            return Encoding.ASCII.GetBytes(str);    
        }

        public static Int16 GetTwosComplementInt16(byte[] data)
        {
            return BitConverter.ToInt16(data, 0);
        }

    }
}
