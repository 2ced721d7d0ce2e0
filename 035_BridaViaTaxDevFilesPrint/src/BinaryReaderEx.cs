/*
 * Wraps BinaryReader reads so each one also adds its byte width to a counter the caller passes by
 * ref. The print file parser uses that counter to compare its position against form and buffer
 * ends. ReadBytesEx adds the requested count, not the length of the array returned.
 */
using System.IO;

namespace BridaVia.TaxDev.Files.Print
{
    public static class BinaryReaderEx
    {
        public static short ReadInt16Ex(this BinaryReader br, ref long bytesRead)
        {
            short ans = br.ReadInt16();
            bytesRead += 2;
            return ans;
        }

        public static int ReadInt32Ex(this BinaryReader br, ref long bytesRead)
        {
            int ans = br.ReadInt32();
            bytesRead += 4;
            return ans;
        }

        public static byte ReadByteEx(this BinaryReader br, ref long bytesRead)
        {
            byte ans = br.ReadByte();
            bytesRead += 1;
            return ans;
        }

        public static byte[] ReadBytesEx(this BinaryReader br, int count, ref long bytesRead)
        {
            byte[] ans = br.ReadBytes(count);
            bytesRead += count;
            return ans;
        }
    }
}
