/*
 * Static helpers that turn raw byte fields of marshalled record structs into strings and integers.
 * The integer readers use BitConverter, which takes the first 2, 4 or 8 bytes of the array in the
 * machine's byte order.
 */
using System;
using System.Text;


namespace main.belritec.taxdev.screen
{
    public static class BelritecEncoder
    {
        /// <summary>
        /// Decodes every byte as ASCII. Bytes above 127 become '?', and zero bytes stay in the
        /// string as NUL characters.
        /// </summary>
        public static string GetString(byte[] data)
        {
            ASCIIEncoding asciiEncoding = new ASCIIEncoding();
            return asciiEncoding.GetString(data);
        }

        /// <summary>
        /// Scales the stored integer by four decimal places, so a stored 12345 returns 1.2345.
        /// </summary>
        public static decimal GetDecimalFromTwosComplementInt64(byte[] data)
        {
            decimal dData = Convert.ToDecimal(GetTwosComplementInt64(data));

            return dData / 10000;
        }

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
