/*
 * Tests the pricing tools on temporary files: XML and fixed-length UDT load and save, building UDT
 * files and update maps from a folder of XML, bulk fill, zero and backup of a UDT folder,
 * reordering and resizing lists of forms, and the label converters. Sample builds a pricing with
 * one form per name, numbered from 1, with an item price of 1.5 times that number and a form price
 * of 12.3456, so round trips check doubles that are not whole. Each test works in its own
 * directory, which Dispose removes.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using BridaVia.TaxDev.Files.Pricing;
using Xunit;

namespace BridaVia.TaxDev.Files.Pricing.Tests
{
    public class PricingToolsTests : IDisposable
    {
        readonly string dir = Path.Combine(Path.GetTempPath(), "pricing-tests-" + Guid.NewGuid().ToString("N"));

        public PricingToolsTests() { Directory.CreateDirectory(dir); }

        public void Dispose() { Directory.Delete(dir, true); }

        static pricing Sample(params string[] names)
        {
            var p = new pricing();
            for (int i = 0; i < names.Length; i++)
            {
                var f = PricingTools.newPricingItem(i + 1);
                f.name = names[i];
                f.description = names[i] + " form";
                f.itemPrice = 1.5 * (i + 1);
                f.formPrice = 12.3456;
                f.pgName = "PG" + i;
                f.lastyear = 20 + i;
                p.form.Add(f);
            }
            return p;
        }

        [Fact]
        public void XmlSaveAndLoadRoundTripAndNumberTheForms()
        {
            var p = Sample("1040", "SCH A");
            // An allowperitem of 3 is the value the converter labels "Both", and after loading,
            // both price switches are on.
            p.form[1].allowperitem = 3;
            p.form[1].notes = "note";
            p.groups.Add(new pricingGroup { title = "G", records = { new pricingGroupRecord { uid = "u1", notes = "n", order = 2 } } });
            string file = Path.Combine(dir, "FED_PER.xml");

            PricingTools.savePricing(file, p);
            var back = PricingTools.loadPricing(file);

            Assert.Equal(new[] { "1040", "SCH A" }, back.form.Select(f => f.name));
            // num comes back as 1 and 2, in the order the forms were saved.
            Assert.Equal(new[] { 1, 2 }, back.form.Select(f => f.num));
            Assert.Equal(12.3456, back.form[0].formPrice);
            Assert.Equal("note", back.form[1].notes);
            Assert.True(back.form[1].enableItemPrice && back.form[1].enableFormPrice);
            Assert.Equal("u1", back.groups.Single().records.Single().uid);
            Assert.Equal(2, back.groups[0].records[0].order);
        }

        [Fact]
        public void XmlLoadTurnsEmptyCopyCountsIntoZeroAndThrowsOnMissingOnes()
        {
            // Each copy-count element is present but empty, which loads as the string "0".
            string copies = "<pages /><signcopy /><estcopy /><clientcopy /><prepcopy /><fedcopy /><statecopy /><k1copy />";
            string file = Path.Combine(dir, "a.xml");
            File.WriteAllText(file, "<pricing><form><name>A</name>" + copies + "</form></pricing>");
            var form = PricingTools.loadPricing(file).form.Single();
            Assert.Equal("0", form.pages);
            Assert.Equal("0", form.k1copy);

            File.WriteAllText(file, "<pricing><form><name>A</name></form></pricing>");
            // With the copy-count elements left out, the load throws instead of defaulting them.
            Assert.Throws<NullReferenceException>(() => PricingTools.loadPricing(file));
        }

        [Fact]
        public void UdtSaveAndLoadRoundTripIn152ByteRecords()
        {
            var p = Sample("1040", "A name longer than twenty-five characters");
            p.form[0].duplex = true;
            p.form[0].category = 4;
            p.form[0].unusedbytes = new byte[] { 1, 2, 3, 4 };
            string file = Path.Combine(dir, "FED.PER");

            PricingTools.savePricingUDT(file, p);
            // Each form takes one 152-byte record whatever its content, so two forms make 304
            // bytes.
            Assert.Equal(2 * 152, new FileInfo(file).Length);
            var back = PricingTools.loadPricingUDT(file);

            Assert.Equal("1040", back.form[0].name);
            // Names are cut to 25 characters, so the saved name loses everything after "twenty".
            Assert.Equal("A name longer than twenty", back.form[1].name);
            Assert.Equal(1.5, back.form[0].itemPrice);
            Assert.Equal(12.3456, back.form[0].formPrice);
            Assert.True(back.form[0].duplex);
            Assert.Equal(4, back.form[0].category);
            Assert.Equal(new byte[] { 1, 2, 3, 4 }, back.form[0].unusedbytes);
            // pgName comes back padded with NUL characters to 22, its fixed width in the record.
            Assert.Equal("PG1".PadRight(22, '\0'), back.form[1].pgName);
            Assert.Equal(2, back.form[1].ordermain);
        }

        [Fact]
        public void UdtLoadRejectsAPartialRecordAndSaveAnOrderOverflow()
        {
            string file = Path.Combine(dir, "BAD.PER");
            // 162 bytes is one record plus 10 stray bytes, and the loader rejects the file instead
            // of reading a short record.
            File.WriteAllBytes(file, new byte[152 + 10]);
            Assert.ThrowsAny<ArgumentException>(() => PricingTools.loadPricingUDT(file));

            var p = Sample("X");
            // 40000 does not fit the field that holds the order number, so the save throws
            // OverflowException.
            p.form[0].ordermain = 40000;
            Assert.Throws<OverflowException>(() => PricingTools.savePricingUDT(file, p));
        }

        [Fact]
        public void BuildBinaryFilesWritesUdtFilesAndBothUpdateMaps()
        {
            string xml = Directory.CreateDirectory(Path.Combine(dir, "xml")).FullName;
            string udt = Directory.CreateDirectory(Path.Combine(dir, "udt")).FullName;
            // The update path keeps a trailing separator because the map files are found by
            // appending their names to it.
            string update = Directory.CreateDirectory(Path.Combine(dir, "update")).FullName + Path.DirectorySeparatorChar;
            var fed = Sample("1040", "SCH A");
            // statecopy is set to 2 so the test can show that the build resets it: the built
            // records hold 0.
            fed.form[0].statecopy = "2";
            PricingTools.savePricing(Path.Combine(xml, "FED_PER.xml"), fed);
            PricingTools.savePricing(Path.Combine(xml, "AL_CRP.xml"), Sample("AL1"));

            // The XML names FED_PER.xml and AL_CRP.xml give UDT files named FED.PER and AL.CRP,
            // with the underscore becoming the extension dot.
            PricingTools.buildBinaryFiles(xml, udt, update);

            var built = PricingTools.loadPricingUDT(Path.Combine(udt, "FED.PER"));
            // The built files carry no form price and fixed copy counts, whatever the XML held.
            Assert.All(built.form, f => { Assert.Equal(0, f.formPrice); Assert.Equal("1", f.fastcopy); Assert.Equal("0", f.statecopy); });
            Assert.Equal(0, PricingTools.loadPricingUDT(Path.Combine(udt, "AL.CRP")).form[0].itemPrice);

            // FED header: package 1 (PER), entry 1; then lastyear and count for each form.
            Assert.Equal(new byte[] { 1, 1, 0, 20, 0, 1, 0, 21, 0, 2, 0 }, File.ReadAllBytes(update + "PriceUpF.Map"));
            // State header: product 1 (AL), package 2 (CRP), entry 1.
            Assert.Equal(new byte[] { 1, 2, 1, 0, 20, 0, 1, 0 }, File.ReadAllBytes(update + "PriceUp.Map"));
        }

        [Fact]
        public void UpdateMapperRefusesMixedHeaderTypes()
        {
            var map = new PricingTools.UpdateMapper();
            map.addPricing("FED", "PER", Sample("1040"));
            // Once a federal entry is in, adding a state entry throws, since the federal and state
            // maps start with different headers.
            Assert.Throws<Exception>(() => map.addPricing("AL", "PER", Sample("AL1")));
        }

        [Fact]
        public void BackupFillAndZeroWorkOnEveryUdtFileButDat()
        {
            string udt = Directory.CreateDirectory(Path.Combine(dir, "udt")).FullName;
            PricingTools.savePricingUDT(Path.Combine(udt, "FED.PER"), Sample("a", "b"));
            // A 3-byte .dat file is not a whole 152-byte record; fill and zero must skip it, while
            // the backup copies it.
            File.WriteAllBytes(Path.Combine(udt, "x.dat"), new byte[3]);

            PricingTools.fillRecords(udt);
            var filled = PricingTools.loadPricingUDT(Path.Combine(udt, "FED.PER"));
            // Filling sets both prices of each record to 1 and 2 here, the same numbers as the
            // records' num values.
            Assert.Equal(new[] { 1d, 2d }, filled.form.Select(f => f.formPrice));
            Assert.Equal(new[] { 1d, 2d }, filled.form.Select(f => f.itemPrice));

            string backup = Path.Combine(dir, "backup");
            PricingTools.copyFilesToBackupFolder(udt, backup);
            Assert.Equal(new[] { "FED.PER", "x.dat" }, Directory.GetFiles(backup).Select(Path.GetFileName).OrderBy(n => n, StringComparer.Ordinal));

            PricingTools.zeroRecords(udt);
            Assert.All(PricingTools.loadPricingUDT(Path.Combine(udt, "FED.PER")).form, f => Assert.Equal(0, f.formPrice + f.itemPrice));
            // The backup, taken before zeroing, keeps its 304 bytes.
            Assert.Equal(2 * 152, new FileInfo(Path.Combine(backup, "FED.PER")).Length);
        }

        [Fact]
        public void MoveRecordShiftsTheEntriesBetween()
        {
            var forms = Sample("A", "B", "C", "D").form.ToArray();
            // Worked: moving index 1 to 3 takes B out and shifts C and D left, giving ACDB; moving
            // index 3 back to 0 shifts the rest right, giving BACD.
            PricingTools.moveRecord(forms, 1, 3);
            Assert.Equal("ACDB", string.Concat(forms.Select(f => f.name)));
            PricingTools.moveRecord(forms, 3, 0);
            Assert.Equal("BACD", string.Concat(forms.Select(f => f.name)));
        }

        [Fact]
        public void AddAndRemoveItemsKeepNumbersAndOrdersDense()
        {
            var list = Sample("A", "", "C").form;
            // Growing the list from 3 to 5 adds two items and numbers orderbill from 1 to 5.
            PricingTools.adjustPricingSize(list, 5);
            Assert.Equal(new[] { 1, 2, 3, 4, 5 }, list.Select(f => f.orderbill));

            list[3].name = "D";
            list[4].name = "E";
            // The blank row at num 2 goes first, then the last row.
            PricingTools.adjustPricingSize(list, 3);
            // Worked: shrinking 5 items to 3 removes the blank-named item and then E, leaving A, C
            // and D, renumbered 1 to 3 in both num and ordermain.
            Assert.Equal("ACD", string.Concat(list.Select(f => f.name)));
            Assert.Equal(new[] { 1, 2, 3 }, list.Select(f => f.num));
            Assert.Equal(new[] { 1, 2, 3 }, list.Select(f => f.ordermain));

            // An empty list has nothing to remove, so the call throws.
            Assert.Throws<InvalidOperationException>(() => PricingTools.removePricingItem(new List<pricingForm>()));
        }

        /// <summary>
        /// The empty subclasses give the tests instances of the converter bases to call Convert and
        /// ConvertBack on.
        /// </summary>
        class Category : CategoryConverterBase { }
        class AllowPerItem : AllowPerItemConverterBase { }

        [Fact]
        public void LabelConvertersMapBothWaysAndFallBackToTheFirstLabel()
        {
            Assert.Equal("EF", new Category().Convert(3, null, null, null));
            // The static convert takes the same codes as the instance Convert, and 11 maps to "All
            // forms only".
            Assert.Equal("All forms only", CategoryConverterBase.convert(11));
            Assert.Equal(10, new Category().ConvertBack("Per Item Charges", null, null, null));
            // ConvertBack matches labels case-sensitively: "All Forms Only" differs from "All
            // forms only" in case and gives -1.
            Assert.Equal(-1, new Category().ConvertBack("All Forms Only", null, null, null));

            Assert.Equal("Both", new AllowPerItem().Convert(3, null, null, null));
            // -1 has no label of its own, so the first label, "Per Item", is used.
            Assert.Equal("Per Item", AllowPerItemConverterBase.convert(-1));
            Assert.Equal(2, new AllowPerItem().ConvertBack("Per Form", null, null, null));
        }
    }
}
