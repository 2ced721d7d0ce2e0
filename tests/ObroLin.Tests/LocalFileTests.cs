/*
 * Checks the readers of the tax program's local files: the setup record, the name index and an INI
 * file, along with the DLLTalk event relay. Sample files are read from a TaxProgram folder beside
 * the test assembly. Tests that change a file work on a temporary copy and delete it afterward.
 */
using System;
using System.IO;
using Xunit;

namespace ObroLin.Tests
{
    public class LocalFileTests
    {
        private static string Sample(string name) => Path.Combine(Path.GetDirectoryName(typeof(LocalFileTests).Assembly.Location), "TaxProgram", name);

        [Fact]
        public void TaxSetup_reads_the_sample_setup_file()
        {
            // With true, the setup selects the DDM. The second reader below, passed false, falls
            // back to Internal.
            var setup = new TaxSetup(Sample("config.19"), YearProperties.TaxYear, "FT", TaxSetup.WhoCalled.SFT);
            setup.ReadTaxSetupFile(true);
            Assert.Equal("1234567", setup.acctNum);
            Assert.Equal("1234567", setup.oSU.AccountNumber);
            Assert.Equal("ERO12345", setup.oSU.EROPW);
            Assert.Equal(string.Empty, setup.oSU.SharedDriveLetter);
            // Both paths end in a folder named for the setup file's year.
            Assert.EndsWith(@"\BELRITEC19\DATA", setup.pdataPath);
            Assert.EndsWith(@"\BELRITEC19\DBF", setup.DBFPath);
            Assert.Equal(TaxSetup.WhichDDM.DDM, setup.SelectedDDM);

            var withoutDdm = new TaxSetup(Sample("config.19"), "2019", "FT", TaxSetup.WhoCalled.PRO_BACKUP);
            withoutDdm.ReadTaxSetupFile(false);
            Assert.Equal(TaxSetup.WhichDDM.Internal, withoutDdm.SelectedDDM);
        }

        [Fact]
        public void TaxSetup_with_a_shared_drive_and_a_marked_data_path()
        {
            // Overwrites the first 256 characters with a data path carrying a "#\" part, and
            // writes "S:" at a fixed position in the record. The asserts then show what the reader
            // makes of each.
            var record = File.ReadAllText(Sample("config.19")).ToCharArray();
            @"S:\DATA\#\".PadRight(256).CopyTo(0, record, 0, 256);
            "S:".CopyTo(0, record, 4410, 2);
            var path = Path.GetTempFileName();
            File.WriteAllText(path, new string(record));
            var setup = new TaxSetup(path, "2019", "FT", TaxSetup.WhoCalled.eCLIENT);
            setup.ReadTaxSetupFile(false);
            File.Delete(path);
            // The "#\" part is dropped from the data path, and the DBF path is built from the
            // shared drive letter.
            Assert.Equal(@"S:\DATA\", setup.pdataPath);
            Assert.Equal("S:", setup.oSU.SharedDriveLetter);
            Assert.Equal(@"S:\BELRITEC19\DBF", setup.DBFPath);
        }

        [Fact]
        public void ReadNameNDX_reads_every_entry_of_the_sample_index()
        {
            // The year is passed here. The FileNotFound test below calls the same method without
            // it.
            var entries = new ReadNameNDX().ReadNameNDXFile(Sample("name_ndx"), "2019");
            Assert.Equal(2, entries.Count);
            Assert.Equal("Sample, Client", entries[0].TaxPayerName);
            Assert.Equal("", entries[0].ReturnType);
            Assert.Equal("123456789", entries[0].IDNumber);
            // The last four digits are taken from the end of the ID, so "12345" gives "2345".
            Assert.Equal("6789", entries[0].IDNumberLastFour);
            Assert.Equal("client@example.com", entries[0].Email);
            Assert.Equal("C", entries[1].ReturnType);
            Assert.Equal("12345", entries[1].IDNumber);
            Assert.Equal("2345", entries[1].IDNumberLastFour);
        }

        [Fact]
        public void Missing_setup_or_index_file_throws_FileNotFound()
        {
            var missing = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));
            Assert.Throws<FileNotFoundException>(() => new TaxSetup(missing, "2019", "FT", TaxSetup.WhoCalled.SFT).ReadTaxSetupFile(true));
            Assert.Throws<FileNotFoundException>(() => new ReadNameNDX().ReadNameNDXFile(missing));
        }

        [Fact]
        public void DLLTalk_Trigger_hands_all_three_statements_to_subscribers()
        {
            MyCustomEvent received = null;
            EventHandler<MyCustomEvent> handler = (s, e) => received = e;
            DLLTalk.RaiseEvent += handler;
            // The handler is removed in finally so this subscriber does not stay on the static
            // event for later tests.
            try { DLLTalk.Trigger("calnelix", "editclient", "Doe, John"); }
            finally { DLLTalk.RaiseEvent -= handler; }
            Assert.Equal(new[] { "calnelix", "editclient", "Doe, John" }, new[] { received.MyStatement, received.MyStatement2, received.MyStatement3 });
        }

        [Fact]
        public void IniFile_writes_then_reads_a_value_in_its_section()
        {
            var path = Path.GetTempFileName();
            // The same key exists only in [Other], so reading it from [CyveVan] must not find it.
            File.WriteAllLines(path, new[] { "[CyveVan]", "Data Path=\\BelritecDDM", "", "[Other]", "SFPUploadEmailOn=7" });
            // A key missing from the section reads as an empty string.
            Assert.Equal("", IniFile.Read("SFPUploadEmailOn", path, "CyveVan"));
            IniFile.Write("SFPUploadEmailOn", "1", path, "CyveVan");
            // The second write replaces the first value, so only "0" is read back.
            IniFile.Write("SFPUploadEmailOn", "0", path, "CyveVan");
            // The key is matched regardless of case.
            Assert.Equal("0", IniFile.Read("sfpuploademailon", path, "CyveVan"));
            Assert.Equal("\\BelritecDDM", IniFile.Read("Data Path", path, "CyveVan"));
            Assert.Equal("7", IniFile.Read("SFPUploadEmailOn", path, "Other"));
            // Writing to a section that does not exist yet creates it.
            IniFile.Write("Key", "v", path, "New");
            Assert.Equal("v", IniFile.Read("Key", path, "New"));
            File.Delete(path);
        }
    }
}
