/*
 * Tests the fixed-length record reader and the screen record decoder against byte images built in
 * a temporary folder for each test. Screen<T> lays out one record using field offsets looked up in
 * the marshalled struct T, and Write joins records into a file. The tests load that file through
 * FixedLengthRecordFile, then decode records with ScreenRecord or read them directly with
 * FixedLengthRecordIO. Both the current and legacy layouts are covered, along with rejection of
 * short input, label text that runs past the image, and the results of comparing files.
 */
using System;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text;
using main.belritec.taxdev.screen;
using main.belritec.taxdev.screen.legacy;
using Xunit;

namespace main.belritec.taxdev.screen.Tests
{
    public class ScreenRecordTests : IDisposable
    {
        /// <summary>
        /// xUnit builds one instance per test, so each test gets its own folder, created by the
        /// constructor and deleted with its contents by Dispose.
        /// </summary>
        readonly string dir = Path.Combine(Path.GetTempPath(), "screen-tests-" + Guid.NewGuid().ToString("N"));

        public ScreenRecordTests() { Directory.CreateDirectory(dir); }

        public void Dispose() { Directory.Delete(dir, true); }

        /// <summary>
        /// Takes the field's byte offset from T's marshalled layout, so the built records follow
        /// whichever struct is passed instead of fixed numbers.
        /// </summary>
        static int Offset<T>(string field) { return (int)Marshal.OffsetOf(typeof(T), field); }

        /// <summary>
        /// One screen record: field slot 0 has text max 12, type 3 and required group 2, and the
        /// image holds two labels (header size 16 now, 15 in the legacy layout) then padding.
        /// </summary>
        static byte[] Screen<T>(int headerSize)
        {
            var rec = new byte[Marshal.SizeOf(typeof(T))];
            BitConverter.GetBytes((short)12).CopyTo(rec, Offset<T>("_TEXTMAX"));
            rec[Offset<T>("_FLDTYPE")] = 3;
            rec[Offset<T>("_FLDREQGRP")] = 2;
            int j = Offset<T>("_SCREENIMAGE");
            foreach (var label in new[] { new[] { "Name", "Nombre" }, new[] { "Age", "" } })
            {
                rec[j] = (byte)'T';
                // Each label header has 'T' at byte 0, the English text length at byte 10 and the
                // Spanish length at byte 13.
                BitConverter.GetBytes((short)label[0].Length).CopyTo(rec, j + 10);
                BitConverter.GetBytes((short)label[1].Length).CopyTo(rec, j + 13);
                // The text starts right after the header: with size 16, "Name"+"Nombre" ends at
                // image offset 26, so the second label starts there, and with 15 it starts at 25.
                j += headerSize;
                // GetBytes returns the count of bytes written, which moves j past the text.
                j += Encoding.ASCII.GetBytes(label[0] + label[1], 0, label[0].Length + label[1].Length, rec, j);
            }
            rec[j] = (byte)' ';
            return rec;
        }

        string Write(string name, params byte[][] records)
        {
            string file = Path.Combine(dir, name);
            File.WriteAllBytes(file, records.SelectMany(r => r).ToArray());
            return file;
        }

        [Fact]
        public void LoadsAFileOfScreenRecordsAndDecodesDataLocationsAndLabels()
        {
            // The zero array is a second whole record, since ScreenRecordRaw marshals to 16384
            // bytes, so the file splits into exactly two records.
            var file = new FixedLengthRecordFile<ScreenRecordRaw>(Write("a.scr", Screen<ScreenRecordRaw>(16), new byte[16384]));
            Assert.Equal(2, file.Recs.Length);

            var screen = new ScreenRecord<ScreenRecordRaw>(file.Recs[0]);
            Assert.Equal(170, screen.DataLocationInfos.Length);
            Assert.Equal(12, screen.DataLocationInfos[0].TextMax);
            Assert.Equal(3, screen.DataLocationInfos[0].FldType);
            Assert.Equal(2, screen.DataLocationInfos[0].ReqFldGrp);
            Assert.Equal(new[] { "Name|Nombre", "Age|" }, screen.Labels.Select(l => l.EnglishCaption + "|" + l.SpanishCaption));
            // An all-zero record decodes to no labels.
            Assert.Empty(new ScreenRecord<ScreenRecordRaw>(file.Recs[1]).Labels);
        }

        [Fact]
        public void DecodesTheLegacyLayoutWithItsShorterLabelHeader()
        {
            Assert.Equal(16384, Marshal.SizeOf(typeof(ScreenRecordRawLegacy)));
            // A 15-byte header matches the legacy label layout, and the same captions must come
            // out.
            var file = new FixedLengthRecordFile<ScreenRecordRawLegacy>(Write("l.scr", Screen<ScreenRecordRawLegacy>(15)));

            var screen = new ScreenRecord<ScreenRecordRawLegacy>(file.Recs[0]);
            Assert.Equal(12, screen.DataLocationInfos[0].TextMax);
            Assert.Equal(2, screen.DataLocationInfos[0].ReqFldGrp);
            Assert.Equal(new[] { "Name|Nombre", "Age|" }, screen.Labels.Select(l => l.EnglishCaption + "|" + l.SpanishCaption));
        }

        [Fact]
        public void ALabelRunningPastTheImageThrows()
        {
            var rec = Screen<ScreenRecordRaw>(16);
            // Sets the first label's English length at image byte 10 to 20000, more than the
            // 16384-byte record can hold.
            BitConverter.GetBytes((short)20000).CopyTo(rec, Offset<ScreenRecordRaw>("_SCREENIMAGE") + 10);
            // Reads the struct straight from the array at offset 0, without going through the file
            // loader.
            var raw = new FixedLengthRecordIO<ScreenRecordRaw>().Read(rec, 0);
            Assert.ThrowsAny<ArgumentException>(() => new ScreenRecord<ScreenRecordRaw>(raw));
        }

        [Fact]
        public void RecordsGivenAsAStringKeepBytesAbove127()
        {
            // A label header whose left position is -1 (bytes FF FF).
            var file = new FixedLengthRecordFile<LabelHeader>("s", "T\0\u00FF\u00FF" + new string('\0', 12));
            // The string is 16 chars, exactly one LabelHeader, and the 17-char string below is
            // rejected.
            Assert.Equal(-1, file.Recs.Single().NLEFT);
        }

        [Fact]
        public void AFileThatIsNotAWholeNumberOfRecordsIsRejected()
        {
            string file = Write("bad.scr", new byte[16384 + 1]);
            var ex = Assert.Throws<InvalidRecordInFixedLengthRecordFileException>(() => new FixedLengthRecordFile<ScreenRecordRaw>(file));
            Assert.Contains("multiple of 16384, file size was 16385", ex.Message);
            Assert.Throws<InvalidRecordInFixedLengthRecordFileException>(() => new FixedLengthRecordFile<LabelHeader>("s", "0123456789ABCDEF0"));
        }

        [Fact]
        public void CompareMatchesEqualFilesAndReportsChangedRecordsAndDifferentSizes()
        {
            string one = Write("one.scr", new byte[16384], Screen<ScreenRecordRaw>(16));
            string two = Write("two.scr", new byte[16384]);
            var left = new FixedLengthRecordFile<ScreenRecordRaw>(one);

            // A byte-identical file compares equal and leaves no failures.
            Assert.True(left.Compare(Write("one-b.scr", new byte[16384], Screen<ScreenRecordRaw>(16))));
            Assert.Empty(left.ComparisonFailures);
            // A 15-byte header in record 1 shifts its label text, so only that record is reported,
            // counted from zero.
            Assert.False(left.Compare(Write("one-c.scr", new byte[16384], Screen<ScreenRecordRaw>(15))));
            Assert.Equal("Record 1 differs", left.ComparisonFailures.Single());
            Assert.False(left.Compare(two));
            // A size mismatch gives one message naming both paths, and the failure from the
            // previous call is gone.
            Assert.Equal(one + " and " + two + " are of different sizes", left.ComparisonFailures.Single());
        }

        [Fact]
        public void RecordIOWritesBackWhatItReads()
        {
            // Bytes 1..32 form two 16-byte headers, and reading at 16 takes the second one, so its
            // DATALEN at header byte 10 comes from array bytes 26 and 27.
            var bytes = Enumerable.Range(1, 32).Select(i => (byte)i).ToArray();
            var io = new FixedLengthRecordIO<LabelHeader>();
            var header = io.Read(bytes, 16);
            Assert.Equal(BitConverter.ToInt16(bytes, 26), header.DATALEN);

            var stream = new MemoryStream();
            io.Write(header, stream);
            Assert.Equal(bytes.Skip(16), stream.ToArray());
            stream.Position = 0;
            Assert.Equal(header.SPANISHDATALEN, io.Read(stream).SPANISHDATALEN);
        }

        [Fact]
        public void RecordIOReadsRejectShortAndEmptyInput()
        {
            var io = new FixedLengthRecordIO<LabelHeader>();
            // Offset 5 leaves 15 bytes, one short of a header, which gives ArgumentException,
            // while wholly empty input gives InvalidOperationException, for arrays and streams
            // alike.
            Assert.Throws<ArgumentException>(() => io.Read(new byte[20], 5));
            Assert.Throws<InvalidOperationException>(() => io.Read(new byte[0], 0));
            Assert.Throws<ArgumentException>(() => io.Read(new MemoryStream(new byte[15])));
            Assert.Throws<InvalidOperationException>(() => io.Read(new MemoryStream()));
        }
    }
}
