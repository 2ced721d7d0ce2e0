using System;
using System.Collections.Generic;
using System.IO;
using System.Text;

namespace ObroLin
{
    /// <summary>
    /// One entry of the returns' name index file (DBF\name_ndx), and its reader. Each entry is a
    /// 127-byte record: taxpayer name (50 characters), return type (1 character: C, S, P, F, T, E
    /// or blank for 1040), ID number (unsigned 32-bit, little-endian), email (50 characters) and
    /// 22 characters of extra data. A partial record at the end of the file is dropped.
    /// </summary>
    public class ReadNameNDX
    {
        private const int NameLength = 50, EmailLength = 50, ExtraLength = 22;
        private const int RecordLength = NameLength + 1 + 4 + EmailLength + ExtraLength;

        public string TaxPayerName { get; set; } = string.Empty;
        public string ReturnType { get; set; } = string.Empty;
        public string IDNumber { get; set; } = string.Empty;
        /// <summary>The last four digits of the ID number padded to nine digits.</summary>
        public string IDNumberLastFour { get; set; } = string.Empty;
        public string Email { get; set; } = string.Empty;
        public string Extra { get; set; } = string.Empty;

        public List<ReadNameNDX> ReadNameNDXFile(string nameNdxPath)
        {
            var entries = new List<ReadNameNDX>();
            byte[] data = File.ReadAllBytes(nameNdxPath);
            for (int at = 0; at + RecordLength <= data.Length; at += RecordLength)
            {
                uint id = BitConverter.ToUInt32(data, at + NameLength + 1);
                entries.Add(new ReadNameNDX
                {
                    TaxPayerName = Text(data, at, NameLength),
                    ReturnType = Text(data, at + NameLength, 1),
                    IDNumber = id.ToString(),
                    IDNumberLastFour = id.ToString("000000000").Substring(5),
                    Email = Text(data, at + NameLength + 5, EmailLength),
                    Extra = Text(data, at + NameLength + 5 + EmailLength, ExtraLength)
                });
            }
            return entries;
        }

        /// <summary>
        /// The index has the same record layout in every tax year, so the year does not change
        /// how the file is read.
        /// </summary>
        public List<ReadNameNDX> ReadNameNDXFile(string nameNdxPath, string taxYear)
        {
            return ReadNameNDXFile(nameNdxPath);
        }

        private static string Text(byte[] data, int at, int length)
        {
            return Encoding.GetEncoding("iso-8859-1").GetString(data, at, length).TrimEnd('\0', ' ');
        }
    }
}
