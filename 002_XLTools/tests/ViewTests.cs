/*
 * Tests the list views on a real, shown MainForm. Each test fills a buffered ListView through a
 * Supervisor with the same calls a finished script makes: InitializeView, then DisplayItem for
 * each result, then ScriptCompleted. It then checks groups, item order, subitems, the status text
 * and whether export is offered. Column clicks are raised through OnColumnClick, so the views'
 * sorters regroup and reverse exactly as they would for a user. The directory view's static
 * group-key and comparison helpers are checked directly. Every test gets a fresh form, which
 * Dispose releases.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Xunit;
using XL.Tools.Data;
using XL.Tools.Forms;
using XL.Tools.Reflection;
using XL.Tools.Scripts;
using XL.Tools.Views;

namespace XL.Tools.Tests
{
    public class ViewTests : IDisposable
    {
        private readonly MainForm myForm = new MainForm();
        private readonly ListView myList = MainForm.CreateBufferedListView();
        private readonly MainForm.Supervisor mySupervisor;

        public ViewTests()
        {
            // The list is placed on the form and the form shown before the Supervisor is built
            // around both of them.
            myForm.Controls.Add(myList);
            myForm.Show();
            mySupervisor = new MainForm.Supervisor(myForm, myList);
        }

        public void Dispose() { myForm.Dispose(); }

        private string[] Groups() { return myList.Groups.Cast<ListViewGroup>().Select(g => g.Header).ToArray(); }

        private string[] Items() { return myList.Items.Cast<ListViewItem>().Select(i => i.Text).ToArray(); }

        private void Click(int column) { TestKit.Raise(myList, "OnColumnClick", new ColumnClickEventArgs(column)); }

        /// <summary>
        /// This is the Supervisor's status label, where ScriptCompleted writes the total count.
        /// </summary>
        private string Status { get { return mySupervisor.StatusLabel.Text; } }

        private bool ExportOffered
        {
            // Export counts as offered only when the Print to Excel menu item is enabled and the
            // export button is on the tool strip.
            get { return TestKit.Field<ToolStripMenuItem>(myForm, "myPrintToExcelMenu").Enabled && TestKit.Field<ToolStrip>(myForm, "myToolStrip").Items.Contains(TestKit.Field<ToolStripButton>(myForm, "myExportButton")); }
        }

        private string ShowFiles(params string[] files)
        {
            string root = TestKit.Tree(files);
            List<System.IO.FileInfo> results = DirectoryInfoScript.DoWork(null, new DirectoryPathData { DirectoryPath = root });
            DirectoryInfoView view = new DirectoryInfoView(mySupervisor);
            view.InitializeView(root);
            results.ForEach(view.DisplayItem);
            // ScriptCompleted comes after every DisplayItem call. It sets the status count and
            // offers export.
            view.ScriptCompleted(results);
            return root;
        }

        private AssemblyInfoView ShowMembers()
        {
            AssemblyPathData data = new AssemblyPathData { AssemblyPath = typeof(ViewTests).Assembly.Location, MemberTypesFilter = MemberTypes.All };
            data.BindingFlagsFilter = BindingFlags.DeclaredOnly | BindingFlags.Instance | BindingFlags.Static | BindingFlags.Public;
            data.NamespaceFilter.Add("XL.Tools.Tests.Sample");
            data.NamespaceFilter.Add("XL.Tools.Tests.Other");
            List<MemberInfoProbe> results = AssemblyInfoScript.DoWork(null, data);
            AssemblyInfoView view = new AssemblyInfoView(mySupervisor);
            view.InitializeView(data.AssemblyPath);
            results.ForEach(view.DisplayItem);
            view.ScriptCompleted(results);
            return view;
        }

        [Fact]
        public void J3_FilesAreListedByFolderWithTheirCount()
        {
            string root = ShowFiles("b.txt", "a.cs", "sub/c.txt");
            Assert.Equal(new[] { "a.cs", "b.txt", "c.txt" }, Items());
            // The first grouping is by folder: the root first, then each subfolder, with items
            // ordered by name.
            Assert.Equal(new[] { root, root + "/sub" }, Groups());
            Assert.Equal(new[] { "a.cs", ".cs" }, myList.Items[0].SubItems.Cast<ListViewItem.ListViewSubItem>().Take(2).Select(s => s.Text));
            // Subitem 0 is the file name, 1 is the extension and 5 is the full path.
            Assert.Equal(root + "/a.cs", myList.Items[0].SubItems[5].Text);
            Assert.Equal("Total Files: 3", Status);
            Assert.True(ExportOffered);
        }

        [Fact]
        public void J4_ColumnClicksRegroupAndTheSameColumnReverses()
        {
            string root = ShowFiles("b.txt", "a.cs", "sub/c.txt", "sub/9.txt");
            Click(0);
            // Column 0 groups by the first character of the name, and names starting with a digit
            // go under 0-9.
            Assert.Equal(new[] { "0-9", "A", "B", "C" }, Groups());
            Click(5);
            Assert.Equal(new[] { root, root + "/sub" }, Groups());
            Click(5);
            // A second click on the same column reverses the group order.
            Assert.Equal(new[] { root + "/sub", root }, Groups());
            Click(1);
            Assert.Equal(new[] { ".cs", ".txt" }, Groups());
            // Grouping by extension puts .cs first. Inside .txt the items are ordered by name,
            // with 9.txt before b.txt.
            Assert.Equal(new[] { "a.cs", "9.txt", "b.txt", "c.txt" }, Items());
            Click(1);
            // Clicking the extension column again reverses the item order.
            Assert.Equal(new[] { "c.txt", "b.txt", "9.txt", "a.cs" }, Items());
        }

        [Fact]
        public void J6_MembersAreListedByClassAndAFailureWithdrawsExport()
        {
            ShowMembers();
            // Groups are full class names in ascending order, so Other comes before Sample.
            Assert.Equal(new[] { "XL.Tools.Tests.Other.Elsewhere", "XL.Tools.Tests.Sample.Shape", "XL.Tools.Tests.Sample.Shape+Corner" }, Groups());
            // Items 0 and 1 are Elsewhere's default constructor and Here, and item 2 is Shape's
            // parameterless constructor, so item 3 is the second constructor.
            Assert.Equal("Shape.ctor(Int32 sides)", myList.Items[3].Text);
            // In the Returns column, a constructor shows Void.
            Assert.Equal(new[] { "Void", "Constructor", "Instance", "Public", "Shape", "XL.Tools.Tests.Sample" },
                myList.Items[3].SubItems.Cast<ListViewItem.ListViewSubItem>().Skip(1).Select(s => s.Text));
            Assert.Equal("Total Members: " + myList.Items.Count, Status);
            Assert.True(ExportOffered);
            // A failure reported after completion takes the export option away again.
            mySupervisor.ScriptFailed(null);
            Assert.False(ExportOffered);
        }

        [Fact]
        public void J7_ColumnClicksResortMembersAndGroups()
        {
            ShowMembers();
            Click(5);
            Assert.Equal(new[] { "XL.Tools.Tests.Other.Elsewhere", "XL.Tools.Tests.Sample.Shape", "XL.Tools.Tests.Sample.Shape+Corner" }, Groups());
            Click(5);
            Assert.Equal(new[] { "XL.Tools.Tests.Sample.Shape+Corner", "XL.Tools.Tests.Sample.Shape", "XL.Tools.Tests.Other.Elsewhere" }, Groups());
            Click(2);
            // On the first click of the Group column, Shape's kinds come out in descending order,
            // Property down to Constructor.
            Assert.Equal(new[] { "Property", "Property", "Method", "Field", "Event", "Constructor", "Constructor" },
                myList.Items.Cast<ListViewItem>().Where(i => i.SubItems[5].Text == "Shape").Select(i => i.SubItems[2].Text));
        }

        [Fact]
        public void DirectoryGroupKeys_FolderInitialMonthSizeBandAndExtension()
        {
            // The folder key is the directory part of the path.
            Assert.Equal("/a/b", DirectoryInfoView.GroupSorter.GenerateFolderGroupKey("/a/b/c.txt"));
            Assert.Equal("0-9", DirectoryInfoView.GroupSorter.GenerateInitialGroupKey("7up.txt"));
            Assert.Equal("Q", DirectoryInfoView.GroupSorter.GenerateInitialGroupKey("quote.txt"));
            // The month key reads the first field of the date text as the month and writes the
            // year first, as year-month.
            Assert.Equal("2025-03", DirectoryInfoView.GroupSorter.GenerateMonthGroupKey("03/04/2025"));
            // A size maps to the power of ten at or below it: 1,234 gives 1,000 and 123,456 gives
            // 100,000. An empty size maps to 100.
            Assert.Equal(new[] { "100", "1,000", "100,000", "1,000,000" },
                new[] { "", "1,234", "123,456", "1,234,567" }.Select(DirectoryInfoView.GroupSorter.GenerateSizeGroupKey));
            Assert.Equal(".txt", DirectoryInfoView.GroupSorter.GenerateExtensionGroupKey(".TXT"));
        }

        [Fact]
        public void DirectoryItemOrder_DatesByYearFirstAndSizesAsNumbers()
        {
            ListViewItem late = new ListViewItem(new[] { "x", "", "12/31/2021", "" });
            ListViewItem early = new ListViewItem(new[] { "y", "", "01/01/2022", "1,000" });
            // Years are compared before months and days, so the last day of one year sorts before
            // the first day of the next.
            Assert.True(DirectoryInfoView.ItemSorter.SortByDateOrder(late, early, 2) < 0);
            Assert.True(DirectoryInfoView.ItemSorter.SortNumerically(early, late, 3) > 0);
            // Sizes are compared as numbers with the commas removed, so 900 ranks below 1,000 even
            // though as text it would rank above.
            Assert.True(DirectoryInfoView.ItemSorter.SortNumerically(new ListViewItem(new[] { "", "", "", "900" }), early, 3) < 0);
        }
    }
}
