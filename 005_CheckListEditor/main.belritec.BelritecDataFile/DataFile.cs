using System;
using System.Collections.Generic;
using System.IO;
using System.Text;

namespace main.belritec.BelritecDataFile
{
    /// <summary>
    /// A client return data file. The file is text, one byte a character, one record a line: the
    /// first three characters hold the screen number and the rest is the record's fixed-length
    /// field area. Its name ends in D, the package letter and the last digit of the year, so
    /// "CE2CBEB.DI8" is an individual ("I") return of 2018.
    /// </summary>
    public abstract class DataFile
    {
        static readonly Encoding encoding = Encoding.GetEncoding(28591);

        public string Pacakge { get; private set; }

        public string FileName { get; private set; }

        public List<DataFileRecord> Records { get; } = new List<DataFileRecord>();

        protected DataFile(string path) : this(packageOf(path), File.ReadAllBytes(path), Path.GetFileName(path))
        {
        }

        protected DataFile(string package, byte[] data, string fileName)
        {
            Pacakge = package;
            FileName = fileName;
            using (var reader = new StringReader(encoding.GetString(data)))
            {
                string line;
                while ((line = reader.ReadLine()) != null)
                {
                    if (line.Trim().Length == 0) continue;
                    Records.Add(new DataFileRecord(int.Parse(line.Substring(0, 3)), line.Substring(3)));
                }
            }
        }

        /// <summary>
        /// The package letter is the second character of the extension, "" when there is none.
        /// </summary>
        static string packageOf(string path)
        {
            string extension = Path.GetExtension(path).TrimStart('.');
            return extension.Length >= 2 ? extension.Substring(1, 1) : "";
        }
    }

    /// <summary>
    /// One record of a data file: the screen it belongs to and its field area.
    /// </summary>
    public class DataFileRecord
    {
        public DataFileRecord(int screenNumber, string data)
        {
            ScreenNumber = screenNumber;
            Data = data;
        }

        public int ScreenNumber { get; private set; }

        public string Data { get; private set; }

        /// <summary>
        /// The field at a 0-based offset; trailing blanks of a record need not be stored, so a
        /// field past the end of the line reads as blanks.
        /// </summary>
        public string GetSubString(int start, int length)
        {
            return Data.PadRight(start + length).Substring(start, length);
        }
    }

    /// <summary>
    /// Data file of tax year 2016 (".D?6").
    /// </summary>
    public class Belritec16DataFile : DataFile
    {
        public Belritec16DataFile(string path) : base(path) { }
    }

    /// <summary>
    /// Data file of tax year 2017 (".D?7").
    /// </summary>
    public class Belritec17DataFile : DataFile
    {
        public Belritec17DataFile(string path) : base(path) { }
    }

    /// <summary>
    /// Data file of tax year 2018 (".D?8"), read from disk or from bytes already in memory.
    /// </summary>
    public class Belritec18DataFile : DataFile
    {
        public Belritec18DataFile(string path) : base(path) { }

        public Belritec18DataFile(string package, byte[] data, string fileName) : base(package, data, fileName) { }
    }
}
