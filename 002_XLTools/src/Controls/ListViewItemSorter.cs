/*
 * Orders ListView items by the text of one sub-item, compared ordinally and ignoring case. Setting
 * SortAscending to false reverses the result. A ListView uses it once it is assigned as that
 * list's item sorter. Defaults are column 0, which is the item's own text, and ascending order.
 */
using System;
using System.Collections;
using System.Windows.Forms;

namespace XL.Tools.Controls {

    public class ListViewItemSorter : IComparer {

        private int  myColumnIndex;
        private bool mySortAscending;

        public ListViewItemSorter() {
            this.myColumnIndex   = 0;
            this.mySortAscending = true;
        }

        public Int32 ColumnIndex {
            get { return myColumnIndex; }
            set { myColumnIndex = value;}
        }

        public Boolean SortAscending {
            get { return mySortAscending; }
            set { mySortAscending = value; }
        }

        public int Compare(Object x, Object y) {

            var xItem = (ListViewItem)x;
            var yItem = (ListViewItem)y;

            // ColumnIndex must be a valid sub-item index for both items; otherwise the SubItems
            // indexer throws.
            ListViewItem.ListViewSubItem xSubItem = xItem.SubItems[myColumnIndex];
            ListViewItem.ListViewSubItem ySubItem = yItem.SubItems[myColumnIndex];

            Int32 comparison = String.Compare(xSubItem.Text, ySubItem.Text, StringComparison.OrdinalIgnoreCase);

            if (!mySortAscending) {
                return (comparison * -1);
            } else {
                return (comparison);
            }
        }

    }

}
