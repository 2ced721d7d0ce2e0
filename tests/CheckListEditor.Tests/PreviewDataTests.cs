/*
 * Checks the checklist editor's data side without its windows. The sample and on-disk data files
 * are checked through their records, and checklist XML is read into the model types. The last
 * tests check the items' change events and the section combo's indented item list.
 */
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml.Serialization;
using CheckListEditor;
using main.belritec.BelritecDataFile;
using TaxDev.Files.Checklist;
using Xunit;

namespace CheckListEditor.Tests
{
    public class PreviewDataTests
    {
        // PreviewDataFile's header fields (masked id, names) go through App.addLog's class, an
        // Application, which cannot load under Mono; the sample file is checked at the offsets they read.
        [Fact]
        public void SampleDataFileHoldsTheHeaderFields()
        {
            // The sample file's header fields are read at their fixed offsets, as the preview
            // reads them.
            var dataFile = PreviewDataFile.getSampleDataFile();

            Assert.IsType<Belritec18DataFile>(dataFile);
            Assert.Equal("I", dataFile.Pacakge);
            var screen48 = dataFile.Records.Single(x => x.ScreenNumber == 48);
            // Screen 48 holds the ID at offset 7, four characters long, and the names in
            // 20-character fields at offsets 11, 229 and 250.
            Assert.Equal("1234", screen48.GetSubString(7, 4));
            Assert.Equal("JOHN", screen48.GetSubString(11, 20).Trim());
            Assert.Equal("JANE", screen48.GetSubString(229, 20).Trim());
            Assert.Equal("SAMPLE", screen48.GetSubString(250, 20).Trim());
            Assert.Equal(3, dataFile.Records.Count(x => x.ScreenNumber == 10));
        }

        [Fact]
        public void DataFileIsChosenByTheYearDigitAndPackageByTheExtension()
        {
            // getDataFile lower-cases the whole path before it opens the file.
            string dir = Path.Combine(Path.GetTempPath(), "checklisttests");
            Directory.CreateDirectory(dir);
            // The extension's last digit chooses the reader (7 gives Belritec17DataFile). The
            // blank line between records makes no record of its own.
            File.WriteAllBytes(Path.Combine(dir, "client.di7"), Encoding.ASCII.GetBytes("048  000009876ANN\r\n\r\n010 s SHORT\n"));
            File.WriteAllBytes(Path.Combine(dir, "client.di5"), Encoding.ASCII.GetBytes("048\n"));

            var dataFile = PreviewDataFile.getDataFile(Path.Combine(dir, "client.di7"));

            Assert.IsType<Belritec17DataFile>(dataFile);
            // The package letter comes from the lower-cased path, so it reads "i".
            Assert.Equal("i", dataFile.Pacakge);
            Assert.Equal(new[] { 48, 10 }, dataFile.Records.Select(x => x.ScreenNumber));
            // A field past the stored end of a record reads as blanks.
            Assert.Equal("SHORT     ", dataFile.Records[1].GetSubString(3, 10));
            // A .di5 file gets no reader and a missing .di8 file cannot be opened; both give null
            // rather than throwing.
            Assert.Null(PreviewDataFile.getDataFile(Path.Combine(dir, "client.di5")));
            Assert.Null(PreviewDataFile.getDataFile(Path.Combine(dir, "missing.di8")));
        }

        [Fact]
        public void ChecklistFileReadsEveryItemKindInOrder()
        {
            string xml = "<checklists><checklist name='Individual' pgname='CL1'>" +
                "<group title='Income' isBold='true' addNewLine='true'><checkbox title='W-2 forms'><text title='all copies'/></checkbox></group>" +
                "<doubleCheckbox title='Both'/>" +
                "<custom screen='10' tsj='2'><item index='3' length='30' pindex='3' plength='1'/></custom>" +
                "</checklist></checklists>";

            var file = (checklists)new XmlSerializer(typeof(checklists)).Deserialize(new StringReader(xml));

            var checklist = file.checklistList.Single();
            Assert.Equal("CL1", checklist.pgname);
            // Items of different kinds stay in the list in document order, each as its own type.
            Assert.Equal(new[] { typeof(checklistsGroup), typeof(checklistsDoubleCheckbox), typeof(checklistsCustom) }, checklist.items.Select(x => x.GetType()));
            var group = (checklistsGroup)checklist.items[0];
            Assert.True(group.isBold && group.addNewLine);
            Assert.IsType<checklistsText>(((checklistsCheckbox)group.items[0]).items[0]);
            var custom = (checklistsCustom)checklist.items[2];
            Assert.Equal(2, custom.tsj);
            Assert.Equal(30, custom.items[0].length);
        }

        [Fact]
        public void ItemsReportTheirChanges()
        {
            var text = new checklistsText { title = "a" };
            var changed = new List<string>();
            text.PropertyChanged += (s, e) => changed.Add(e.PropertyName);

            // Setting the same title twice raises a change only once, so exactly two names are
            // recorded.
            text.title = "b";
            text.title = "b";
            text.isBold = true;

            Assert.Equal(new[] { "title", "isBold" }, changed);
        }

        [Fact]
        public void SectionItemsIndentTheChildrenOnceOnEveryRead()
        {
            var section = new ComboBoxSection("Income");
            section.children.Add(new CustomDropDownItem { display = "Wages", value = "W" });

            // Reading items twice gives the same list each time: the header, then each child
            // indented by four spaces, with the indent not growing on the second read.
            foreach (var items in new[] { section.items, section.items })
            {
                Assert.Equal(new[] { "Income", "    Wages" }, items.Select(x => x.display));
                // The section header is listed but disabled, so it cannot be chosen.
                Assert.False(items[0].isEnabled);
            }
        }
    }
}
