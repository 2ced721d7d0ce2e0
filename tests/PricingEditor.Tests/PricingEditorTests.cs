/*
 * Tests for the pricing editor: the lists that Tools builds and its save permission, the row view
 * models that wrap a pricingForm, and a save and reload of group edits through PricingTools. The
 * view model tests check that setters write through to the wrapped form and that changes made on
 * the form come back as PropertyChanged events from the row. The group test works in a temporary
 * directory that is created per test and deleted on Dispose.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using BridaVia.TaxDev.Files.Pricing;
using PricingEditor;
using Xunit;

namespace PricingEditor.Tests
{
    public class ToolsTests
    {
        [Fact]
        public void EveryViewFilterNamesACategory()
        {
            // The window turns the chosen value back into a category number; -1 would show nothing.
            foreach (var item in Tools.getViewFilterList().Where(x => x.value != ""))
                Assert.True(CategoryConverterBase.categories.IndexOf(item.value) > -1, item.value);
        }

        [Fact]
        public void FormOrdersNameTheRowProperties()
        {
            var row = typeof(RecordViewModelClient);
            foreach (var item in Tools.getFormOrderList().Where(x => x.isEnabled))
            {
                // Reordering writes value2 by reflection; the copy filter reads value as text.
                Assert.True(row.GetProperty(item.value2)?.CanWrite == true, item.value2);
                // Apart from all, bill and fedstcopy, the value of every enabled entry must name a
                // string property.
                if (item.value != "all" && item.value != "bill" && item.value != "fedstcopy")
                    Assert.Equal(typeof(string), row.GetProperty(item.value).PropertyType);
            }
        }

        [Fact]
        public void ProductListGroupsProductsWithSortedPackages()
        {
            // FED.CRP and FED.PER merge into one FED product with two packages. ORGS is listed
            // under Federal as Summary Organizer. DT falls under a Michigan Cities heading, and
            // README has no row in the output.
            var list = Tools.buildProductList(new[] { "NY.PER", "FED.CRP", "FED.PER", "DT.PER", "ORGS.PER", "README" });

            Assert.Equal(new[] { "Federal", "    Federal", "    Summary Organizer", "States", "    NY - New York", "Michigan Cities", "    DT - Detroit" },
                list.Select(x => x.display));
            // Heading rows are disabled and product rows, indented by four spaces, are enabled.
            Assert.Equal(new[] { false, true, true, false, true, false, true }, list.Select(x => x.isEnabled));
            var fed = list.Single(x => x.value == "FED");
            // Packages are sorted: Individual comes before Corporate even though FED.CRP is given
            // first.
            Assert.Equal(new[] { "Individual", "Corporate" }, fed.packageList.Select(x => x.display));
            // Products that share a package share its item.
            Assert.Same(fed.packageList[0], list.Single(x => x.value == "NY").packageList[0]);
        }

        [Fact]
        public void OnlyListedUsersSaveLongProductNames()
        {
            Assert.True(Tools.canUserSave("NY"));
            // The answer for FED follows whether the current OS user is in federalUsers, so the
            // test holds for any user. NY is savable regardless.
            Assert.Equal(Tools.federalUsers.Contains(System.Environment.UserName), Tools.canUserSave("FED"));
        }
    }

    public class RecordViewModelTests
    {
        /// <summary>
        /// pgName starts null, so the comparer sees no pgName change until one is set.
        /// </summary>
        static pricingForm form(string name, int ordermain) =>
            new pricingForm { name = name, description = "d", pages = "1", pgName = null, ordermain = ordermain };

        [Fact]
        public void ClientRowWritesThroughAndRelaysChanges()
        {
            var f = form("1040", 1);
            var row = new RecordViewModelClient(f);
            var changed = new List<(object, string)>();
            row.PropertyChanged += (s, e) => changed.Add((s, e.PropertyName));

            row.ordersetef = 5;
            f.name = "1040X";

            Assert.Equal(5, f.ordersetef);
            Assert.Equal("1040X", row.name);
            Assert.Contains((row, "ordersetef"), changed);
            Assert.Contains((row, "name"), changed);
            // Equals compares the row with the form it wraps.
            Assert.True(row.Equals(f));
        }

        [Fact]
        public void ComparerShowsBothValuesAndOrderMoves()
        {
            var oldForm = form("1040", 3);
            var newForm = form("1040", 1);
            var row = new RecordViewModelComparer(oldForm, newForm);
            var changed = new List<string>();
            row.PropertyChanged += (s, e) => changed.Add(e.PropertyName);

            // The order moves from 3 to 1, which is 3 − 1 = 2 places up. Later it moves from 3 to
            // 4, which is one place down.
            Assert.Equal("Up 2", row.ordermain);
            Assert.False(row.nameChanged);
            Assert.False(row.pgNameChanged);

            newForm.name = "1040-SR";
            newForm.pgName = "P1";

            // A changed name shows the old and new values on separate lines joined by
            // Environment.NewLine.
            Assert.Equal("1040\r\n1040-SR".Replace("\r\n", System.Environment.NewLine), row.name);
            Assert.True(row.pgNameChanged);
            Assert.Contains("nameChanged", changed);
            newForm.ordermain = 4;
            Assert.Equal("Down 1", row.ordermain);
        }

        [Fact]
        public void CheckboxItemReportsCheckedChanges()
        {
            var item = new CustomCheckboxDropDownItem { display = "Forms", value = "Forms" };
            var changed = new List<string>();
            item.PropertyChanged += (s, e) => changed.Add(e.PropertyName);

            item.isChecked = null;
            item.isChecked = null;

            // Setting null a second time raises nothing, so only a real change is reported.
            Assert.Equal(new[] { "isChecked" }, changed);
            // Equals matches the given string without regard to case.
            Assert.True(item.Equals("forms"));
        }
    }

    /// <summary>The "groups" and "history" starts: the XML file loaded into PricingData, edited by the window, saved when it closes.</summary>
    public class GroupsAndHistoryStartTests : IDisposable
    {
        /// <summary>
        /// xUnit makes a new instance for each test, so each test gets its own directory.
        /// </summary>
        readonly string dir = Path.Combine(Path.GetTempPath(), "pricing-start-" + Guid.NewGuid().ToString("N"));

        public GroupsAndHistoryStartTests() { Directory.CreateDirectory(dir); }

        public void Dispose() { Directory.Delete(dir, true); }

        [Fact]
        public void GroupEditsAreInTheFileSavedOnClose()
        {
            string file = Path.Combine(dir, "FED_PER.xml");
            var start = new pricing();
            start.form.Add(PricingTools.newPricingItem(1));
            start.form[0].name = "1040";
            start.form[0].uid = "u1040";
            PricingTools.savePricing(file, start);

            var pricingData = new PricingData { filePath = file, data = PricingTools.loadPricing(file) };
            // Add Group, then a form dropped on it and edited in its grid, as the group editor does.
            var group = new pricingGroup { title = "Mailing", columns = new List<pricingGroupColumnProperties>(), records = new List<pricingGroupRecord>() };
            pricingData.data.groups.Add(group);
            var record = new pricingGroupRecord { uid = "u1040", notes = "", order = 1 };
            group.records.Add(record);
            // The view model is built only to run its setters: groupNotes lands in record.notes
            // and description in the form, as the reloaded file shows.
            new GroupRecordViewModel(pricingData.data.form[0], record) { groupNotes = "sign first", description = "Individual return" };
            PricingTools.savePricing(pricingData.filePath, pricingData.data);

            // Reading the file again proves the edits were written to disk, not just held in
            // memory.
            var saved = PricingTools.loadPricing(file);
            Assert.Equal("Mailing", saved.groups.Single().title);
            Assert.Equal("sign first", saved.groups[0].records.Single().notes);
            Assert.Equal("Individual return", saved.form.Single().description);
        }
    }
}
