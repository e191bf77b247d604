/*
 * Shows the results of a file search in the supervisor's shared list view, one row per file with
 * name, extension, date, size, attributes and full path, grouped by folder at first.
 * InitializeView must run first: it rebuilds the columns, which clears old rows, and resets both
 * sorters. While the search runs, DisplayItem adds rows only until 60 are shown but reports every
 * file in the status bar; ScriptCompleted then adds the remaining results in one batch. Column
 * clicks are handled only while this view is current. GroupSorter regroups rows by a key taken
 * from the clicked column, then ItemSorter orders the rows, and both toggle direction when the
 * same column is clicked again.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Windows.Forms;

using W32                       = XL.Tools.W32;

namespace XL.Tools.Views {

    public class DirectoryInfoView : IDirectoryInfoView {

        /// <summary>
        /// Header texts double as column keys, so the Columns[FILE_MODIFIED] and
        /// Columns[FILE_LENGTH] lookups below find the columns added with them.
        /// </summary>
        internal const String FILE_NAME        = "File Name";
        internal const String FILE_EXTENSION   = "Extension";
        internal const String FILE_MODIFIED    = "Modified";
        internal const String FILE_LENGTH      = "Size ";
        internal const String FILE_ATTRIBUTES  = "Attributes";
        internal const String FILE_PATH        = "Full Path";

        /// <summary>
        /// The supervisor owns the list view, status bar and caption; both sorters keep a reference
        /// to that same list view.
        /// </summary>
        private ISupervisorView mySupervisor;
        private ItemSorter      myItemSorter;
        private GroupSorter     myGroupSorter;

        public DirectoryInfoView(ISupervisorView supervisor) {
            this.mySupervisor   = supervisor;
            // Both sorters start on the path column, ascending, which matches the folder groups
            // that DisplayItem creates.
            this.myItemSorter   = new ItemSorter (this.mySupervisor.ListView);
            this.myGroupSorter  = new GroupSorter(this.mySupervisor.ListView);

            W32.SystemImage.SetImageList(this.mySupervisor.ListView);
            // The handler attaches column-click handling only while this view is the supervisor's
            // current view.
            this.mySupervisor.CurrentViewChanged += this.Process_CurrentViewChanged;
        }

        public void InitializeView(String path) {
            this.mySupervisor.CurrentView                   = this;
            this.mySupervisor.Caption                       = Application.ProductName + " - " + path;
            this.mySupervisor.StatusLabel.Text              = String.Empty;

            this.mySupervisor.ListView.BringToFront();

            // CreateListViewColumns clears the list view, removing earlier rows as well as
            // columns. The resets clear old groups and return both sorters to the path column,
            // ascending.
            CreateListViewColumns(this.mySupervisor.ListView);
            this.myItemSorter.Reset();
            this.myGroupSorter.Reset();
        }

        /// <summary>
        /// Caps the rows added while the search runs; ScriptCompleted adds results from this index
        /// onward.
        /// </summary>
        private const Int32 MAX_DISPLAY_ITEMS = 60;
        public void DisplayItem(FileInfo file) {

            ListView view = this.mySupervisor.ListView;
            
            // Files past the first 60 are not added here, but each still updates the status label
            // so progress shows.
            if (view.Items.Count < MAX_DISPLAY_ITEMS) {
                ListViewGroup group   = this.myGroupSorter.CreateListViewGroup(file);
                ListViewItem  newItem = CreateListViewItem(file, group);
                view.Items.Add(newItem);
                // Refresh repaints after every add, so rows appear as they arrive.
                view.Refresh();
            }
            this.mySupervisor.StatusLabel.Text = file.FullName;
            this.mySupervisor.StatusStrip.Refresh();
        }

        /// <summary>
        /// Expects results to hold every found file in the order DisplayItem received them, since
        /// the first 60 are taken as already shown. Example: 250 results add items 60 to 249, 190
        /// rows, in one AddRange; 45 results add nothing more.
        /// </summary>
        public void ScriptCompleted(List<FileInfo> results) {
            this.mySupervisor.ScriptCompleted(this);
            // "#,##0" prints 0 for an empty result.
            this.mySupervisor.StatusLabel.Text = "Total Files: " + results.Count.ToString("#,##0");
            this.mySupervisor.StatusStrip.Refresh();
            ListView view = this.mySupervisor.ListView;

            view.SuspendLayout();

            if (results.Count > MAX_DISPLAY_ITEMS) {
                var items = new List<ListViewItem>(results.Count);
                for (int index = MAX_DISPLAY_ITEMS; index < results.Count; index++) {
                    FileInfo      file  = results[index];
                    ListViewGroup group = this.myGroupSorter.CreateListViewGroup(file);
                    ListViewItem  item  = CreateListViewItem(file, group);
                    items.Add(item);
                }
                view.Items.AddRange(items.ToArray());
            }

            // An empty result list skips selection, since there is no row 0.
            if (view.Items.Count > 0) {
                view.Items[0].Selected = true;
                view.Items[0].Focused  = true;
                view.Focus();                   // keyboard support
            }
            view.ResumeLayout();
        }
        /// <summary>
        /// Reports a failed search: the supervisor is told first, then the status label and a
        /// warning box describe the error.
        /// </summary>
        public void ScriptFailed(Exception error) {
            this.mySupervisor.ScriptFailed(this);
            this.mySupervisor.StatusLabel.Text = "An error occurred during script execution.";

            // When the error wraps another exception, the inner exception's type and message are
            // shown instead of the wrapper's.
            Type   exceptionType = error.InnerException == null ? error.GetType() : error.InnerException.GetType();
            String exceptionText = error.InnerException == null ? error.Message   : error.InnerException.Message;
            String caption       = "Directory Search";
            String message       = exceptionType.FullName + " was thrown during script execution. " + exceptionText;

            MessageBox.Show(message, caption, MessageBoxButtons.OK, MessageBoxIcon.Warning);
        }

        private void Process_CurrentViewChanged(Object sender, EventArgs e) {

            // Removing first keeps the handler from being attached twice when this view becomes
            // current again. Removing a handler that was never added does nothing.
            this.mySupervisor.ListView.ColumnClick -= this.Process_ListViewColumnClick;

            if (this.mySupervisor.CurrentView == this) {
                this.mySupervisor.ListView.ColumnClick += this.Process_ListViewColumnClick;
            }
        }

        private void Process_ListViewColumnClick(Object sender, ColumnClickEventArgs e) {
            // BeginUpdate holds repainting while selection and focus are cleared and the rows are
            // regrouped and re-sorted.
            this.mySupervisor.ListView.BeginUpdate();
            this.mySupervisor.ListView.SelectedItems.Clear();
            this.mySupervisor.ListView.SelectedIndices.Clear();

            if (this.mySupervisor.ListView.FocusedItem != null) {
                this.mySupervisor.ListView.FocusedItem.Focused = false;
            }
            // Groups are rebuilt and ordered before the rows are sorted. Both sorters receive
            // every click and reset together, so their column and direction stay in step.
            this.myGroupSorter.Sort(e.Column);
            this.myItemSorter.Sort(e.Column);
            this.mySupervisor.ListView.EndUpdate();
        }

        internal static void CreateListViewColumns(ListView listview) {

            listview.SuspendLayout();
            // Clear removes every row and column, so calling this drops any earlier results.
            listview.Clear();

            // The column order here sets the sub-item indexes 0 to 5 that the GroupSorter and
            // ItemSorter constants refer to.
            listview.Columns.Add(FILE_NAME      , FILE_NAME      , 250); // the name of the item
            listview.Columns.Add(FILE_EXTENSION , FILE_EXTENSION ,  75);
            listview.Columns.Add(FILE_MODIFIED  , FILE_MODIFIED  ,  75);
            listview.Columns.Add(FILE_LENGTH    , FILE_LENGTH    ,  85);
            listview.Columns.Add(FILE_ATTRIBUTES, FILE_ATTRIBUTES, 155);
            listview.Columns.Add(FILE_PATH      , FILE_PATH      , 550);

            listview.Columns[FILE_MODIFIED].TextAlign = HorizontalAlignment.Center;
            listview.Columns[FILE_LENGTH  ].TextAlign = HorizontalAlignment.Right;

            listview.ResumeLayout();
            listview.Refresh();
        }

         /// <summary>
         /// Sub-items follow the column order, with index 0 being the item text. The date text puts
         /// the month at offset 0 and the year at offset 6, which GenerateMonthGroupKey and
         /// SortByDateOrder read by position. The "#,###,###" size format prints an empty string
         /// for a zero-length file and adds a separator every three digits, e.g. 1234567 as
         /// "1,234,567".
         /// </summary>
         internal static ListViewItem CreateListViewItem(FileInfo file, ListViewGroup group) {

            var item =
                new ListViewItem() {
                    Text         = file.Name,
                    SubItems = {
                        file.Extension,
                        file.LastWriteTime.ToString("MM/dd/yyyy"),
                        file.Length.ToString("#,###,###"),
                        file.Attributes.ToString(),
                        file.FullName
                    },
                    ImageIndex   =
                        W32.SystemImage.GetIconIndexFileExtension(file.Extension),
                    Group        = group
                };

            return item;
        }

        /// <summary>
        /// Keeps one ListViewGroup per key, both in myGroupTable and in the list view's Groups, and
        /// reorders those groups when a column is clicked. Keys come from the folder at first and
        /// from the clicked column's text after regrouping.
        /// </summary>
        internal class GroupSorter : IComparer {

            /// <summary>
            /// Column indexes matching the order in which CreateListViewColumns adds the columns.
            /// </summary>
            internal const Int32 FILE_NAME        = (0);
            internal const Int32 FILE_EXTENSION   = (1);
            internal const Int32 FILE_MODIFIED    = (2);
            internal const Int32 FILE_LENGTH      = (3);
            internal const Int32 FILE_ATTRIBUTES  = (4);
            internal const Int32 FILE_PATH        = (5);

            private ListView  myListView;
            /// <summary>
            /// Maps a key to its group so rows with the same key share one group. It must be
            /// cleared together with the list view's Groups to stay in step.
            /// </summary>
            private Hashtable myGroupTable;
            private Int32     mySortColumn;
            private SortOrder mySortOrder;

            public GroupSorter(ListView listview) {
                this.myListView    = listview;
                this.myGroupTable  = new Hashtable();
                this.mySortColumn  = FILE_PATH;
                this.mySortOrder   = SortOrder.Ascending;
            }

            /// <summary>
            /// Clears the groups and returns to the path column, ascending; InitializeView calls
            /// this after the columns are rebuilt.
            /// </summary>
            public void Reset() {
                this.myListView.Groups.Clear();
                this.myGroupTable.Clear();
                this.mySortOrder  = SortOrder.Ascending;
                this.mySortColumn = FILE_PATH;
            }

            public ListViewGroup CreateListViewGroup(FileInfo file) {
                // Rows from DisplayItem and ScriptCompleted are grouped by directory name, the
                // grouping for the default path column.
                String groupKey = file.DirectoryName;
                if (myGroupTable.ContainsKey(groupKey)) {
                    return (ListViewGroup)myGroupTable[groupKey];
                }
                else {
                    ListViewGroup group = new ListViewGroup(groupKey);

                    myGroupTable.Add(groupKey, group);
                    myListView.Groups.Add(group);

                    return group;
                }
            }
                
            internal ListViewGroup CreateListViewGroup(ListViewItem item) {
                String key = null;

                // The key depends on the current sort column; the attributes column uses its whole
                // text, such as "Archive, ReadOnly".
                switch (mySortColumn) {
                    case FILE_PATH      : key = GenerateFolderGroupKey(item.SubItems[FILE_PATH      ].Text); break;
                    case FILE_NAME      : key = GenerateInitialGroupKey(item.SubItems[FILE_NAME      ].Text); break;
                    case FILE_MODIFIED  : key = GenerateMonthGroupKey(item.SubItems[FILE_MODIFIED  ].Text); break;
                    case FILE_LENGTH    : key = GenerateSizeGroupKey(item.SubItems[FILE_LENGTH    ].Text); break;
                    case FILE_EXTENSION : key = GenerateExtensionGroupKey(item.SubItems[FILE_EXTENSION ].Text); break;
                    default             : key = GenerateTextGroupKey(item.SubItems[mySortColumn ].Text); break;
                }

                if (myGroupTable.ContainsKey(key)) {
                    return (ListViewGroup)myGroupTable[key];
                }
                else {
                    ListViewGroup group = new ListViewGroup(key);

                    myGroupTable.Add(key, group);
                    myListView.Groups.Add(group);

                    return group;
                }
            }

            public void Sort(Int32 columnIndex) {

                // A repeated click on the current column only flips the direction and keeps the
                // groups. A new column restarts in ascending order and regroups every row by the
                // new key.
                if (mySortColumn == columnIndex) {
                    mySortOrder = (mySortOrder == SortOrder.Ascending ? SortOrder.Descending : SortOrder.Ascending);
                }
                else {
                    mySortOrder  = SortOrder.Ascending;
                    mySortColumn = columnIndex;

                    this.myGroupTable.Clear();
                    this.myListView.Groups.Clear();

                    // determine primary grouping key
                    foreach (ListViewItem item in this.myListView.Items) {
                        item.Group = CreateListViewGroup(item);
                    }
                }
                
                // sort groups by key
                var sortable = new ListViewGroup[myGroupTable.Count];
                // The groups are copied from the table, sorted with this comparer, and re-added in
                // that order, since the list view shows groups in collection order.
                myGroupTable.Values.CopyTo(sortable, 0);
                Array.Sort(sortable, this);

                // repopulate the group collection
                myListView.Groups.Clear();
                myListView.Groups.AddRange(sortable);
            }

            int IComparer.Compare(Object x, Object y) {

                var xg = (ListViewGroup)x;
                var yg = (ListViewGroup)y;

                // Size group headers are compared as numbers. As text, "1,000" would sort before
                // "100" because ',' precedes '0', but parsed with AllowThousands they give 1000
                // and 100.
                if (mySortColumn == FILE_LENGTH) {

                    const NumberStyles STYLES = NumberStyles.AllowThousands;

                    Int64 xf = Int64.Parse(xg.Header, STYLES);
                    Int64 yf = Int64.Parse(yg.Header, STYLES);

                    if (xf == yf) {
                        return 0;
                    }

                    int  result = (xf > yf ? 1 : -1);

                    if (mySortOrder != SortOrder.Ascending) {
                        return (result * -1);
                    } else {
                        return (result);
                    }
                }

                // Other columns compare headers ordinally, ignoring case; because the month key
                // puts the year first, this order is chronological.
                int    sortResult = String.Compare(xg.Header, yg.Header, StringComparison.OrdinalIgnoreCase);

                if (mySortOrder != SortOrder.Ascending) {
                    return (sortResult * -1);
                } else {
                    return (sortResult);
                }
            }

            // "C:\Some\Folder\Name\FileName.ext" -> "C:\Some\Folder\Name", cut at this platform's separator
            internal static String GenerateFolderGroupKey(String text) => text.Substring(0, text.LastIndexOf(Path.DirectorySeparatorChar));
            // "Alpha.Epsilon.exe" -> "0" || "1" || ... || "9" || Uppercase Alpha
            internal static String GenerateInitialGroupKey(String text) {

                // Example: "readme.txt" gives "R" and "2notes.txt" gives "0-9", so all names
                // starting with a digit share one group.
                String token = text.Substring(0, 1).ToUpperInvariant();
                var   check  = new List<String> { "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"  };

                if (check.Contains(token)) {
                    token = "0-9";
                }
                return token;
            }
            // "MM/DD/YYYY" -> YYYY + "-" + MM
            internal static String GenerateMonthGroupKey(String text) => text.Substring(6, 4) + "-" + text.Substring(0, 2);
            // same key for 3 digit widths and so one + comma separator
            internal static String GenerateSizeGroupKey(String text) {
                // Groups by the length of the formatted size, so each key is the lowest value of
                // its range. The exception is "100", which covers 0 to 999 and also the empty text
                // of a zero-length file. Example: 1234567 prints as "1,234,567", 9 characters,
                // giving key "1,000,000"; 54321 prints as "54,321", 6 characters, giving key
                // "10,000".
                switch (text.Length) {
                    case 0  : case 1  : case 2  : case 3  : return "100"          ;
                    case 4  : case 5  :           return "1,000"        ;
                    case 6            :           return "10,000"       ;
                    case 7            :           return "100,000"      ;
                    case 8  : case 9  :           return "1,000,000"    ;
                    case 10           :           return "10,000,000"   ;
                    case 11           :           return "100,000,000"  ;
                    default           :           return "1,000,000,000";

                }
            }
            /// <summary>
            /// Lowercasing puts ".TXT" and ".txt" in one group; files without an extension share
            /// the empty key.
            /// </summary>
            internal static String GenerateExtensionGroupKey(String text) => text.ToLowerInvariant();
            internal static String GenerateTextGroupKey(String text) => text;
        }

        /// <summary>
        /// Orders items by the clicked column, breaking ties by file name and then full path, in
        /// the order that clicks on the same column toggle.
        /// </summary>
        internal class ItemSorter : IComparer {

            /// <summary>
            /// Same column indexes as GroupSorter, matching CreateListViewColumns.
            /// </summary>
            internal const Int32 FILE_NAME        = (0);
            internal const Int32 FILE_EXTENSION   = (1);
            internal const Int32 FILE_MODIFIED    = (2);
            internal const Int32 FILE_LENGTH      = (3);
            internal const Int32 FILE_ATTRIBUTES  = (4);
            internal const Int32 FILE_PATH        = (5);

            private ListView  myListView;
            private Int32     mySortColumn;
            private SortOrder mySortOrder;

            public ItemSorter(ListView listview) {
                this.myListView    = listview;
                this.mySortColumn  = FILE_PATH;
                this.mySortOrder   = SortOrder.Ascending;
            }

            public void Reset() {
                this.mySortColumn  = FILE_PATH;
                this.mySortOrder   = SortOrder.Ascending;
            }

            public void Sort(Int32 columnIndex) {

                if (mySortColumn == columnIndex) {
                    mySortOrder = (mySortOrder == SortOrder.Ascending ? SortOrder.Descending : SortOrder.Ascending);
                }
                else {
                    mySortOrder  = SortOrder.Ascending;
                    mySortColumn = columnIndex;
                }
                     // The comparer is attached only for this Sort call; clearing it afterwards
                     // means rows added later are not placed by it.
                     this.myListView.ListViewItemSorter = this;
                     this.myListView.Sort();
                     this.myListView.ListViewItemSorter = null;
            }

            int IComparer.Compare(Object x, Object y) {

                var xItem = (ListViewItem) x;
                var yItem = (ListViewItem) y;

                int compareTo = 0;

                // The path column is compared alone, and the name column falls back only to the
                // path.
                switch (mySortColumn) {
                    case FILE_PATH: {
                        compareTo = SortAlphabetically(xItem, yItem, FILE_PATH);
                        break;
                    }
                    case FILE_NAME: {
                        compareTo = SortAlphabetically(xItem, yItem, FILE_NAME);
                        if (compareTo == 0) {
                            compareTo = SortAlphabetically(xItem, yItem, FILE_PATH);
                        }
                        break;
                    }
                    case FILE_MODIFIED: {
                        compareTo = SortByDateOrder(xItem, yItem, mySortColumn);
                        if (compareTo == 0) {
                            compareTo = SortAlphabetically(xItem, yItem, FILE_NAME);
                        }
                        if (compareTo == 0) {
                            compareTo = SortAlphabetically(xItem, yItem, FILE_PATH);
                        }
                         break;
                    }
                    case FILE_LENGTH: {
                        compareTo = SortNumerically  (xItem, yItem, mySortColumn);
                        if (compareTo == 0) {
                            compareTo = SortAlphabetically(xItem, yItem, FILE_NAME);
                        }
                        if (compareTo == 0) {
                            compareTo = SortAlphabetically(xItem, yItem, FILE_PATH);
                        }
                        break;
                    }
                    default: {
                        compareTo = SortAlphabetically(xItem, yItem, mySortColumn);
                        if (compareTo == 0) {
                            compareTo = SortAlphabetically(xItem, yItem, FILE_NAME);
                        }
                        if (compareTo == 0) {
                            compareTo = SortAlphabetically(xItem, yItem, FILE_PATH);
                        }
                        break;
                    }
                }

                // A second click on the same column reverses the items as well as the groups.
                return (mySortOrder == SortOrder.Ascending ? compareTo : -compareTo);
            }

            /// <summary>
            /// Ordinal, case-insensitive comparison: "Zebra" and "zebra" tie, and the caller's
            /// tie-breakers then decide.
            /// </summary>
            internal static Int32 SortAlphabetically(ListViewItem x, ListViewItem y, Int32 column) {

                String xText = x.SubItems[column].Text;
                String yText = y.SubItems[column].Text;

                if (xText == null) {
                    xText = String.Empty;
                }
                if (yText == null) {
                    yText = String.Empty;
                }

                Int32 compareStatus = String.Compare(xText, yText, StringComparison.OrdinalIgnoreCase);

                return compareStatus;
            }
            internal static Int32 SortByDateOrder(ListViewItem x, ListViewItem y, Int32 column) {

                String xText    = x.SubItems[column].Text;
                String yText    = y.SubItems[column].Text;
                String xYear     = xText.Substring(6, 4);
                String yYear     = yText.Substring(6, 4);

                // Comparing the year first and then the whole text orders dates in MM/dd/yyyy
                // form, because within one year the text compares month, then day.
                Int32 compareStatus = String.Compare(xYear, yYear, StringComparison.Ordinal);

                if (compareStatus == 0) {
                     compareStatus  = String.Compare(xText, yText, StringComparison.Ordinal);
                }

                return compareStatus;
            }
            internal static Int32 SortNumerically(ListViewItem x, ListViewItem y, Int32 column) {

                const NumberStyles STYLES = NumberStyles.AllowThousands;

                String xText = x.SubItems[column].Text;
                String yText = y.SubItems[column].Text;

                // An empty text, which the size format gives a zero-length file, counts as 0;
                // AllowThousands lets "1,234" parse as 1234.
                Int64 xFile = (xText == String.Empty ? 0 : Int64.Parse(xText, STYLES));
                Int64 yFile = (yText == String.Empty ? 0 : Int64.Parse(yText, STYLES));

                if (xFile == yFile) {
                    return (0);
                }
                else if (xFile <= yFile) {
                    return (-1);
                }
                else {
                    return ( 1);
                }
            }

        }

    }

}
