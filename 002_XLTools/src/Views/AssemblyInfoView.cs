/*
 * Shows reflected assembly members in the supervisor's shared list view, one row per member,
 * grouped by namespace and class. InitializeView must run first: it makes this the current view,
 * rebuilds the columns and resets both sorters and the group table. During a run, DisplayItem adds
 * rows only up to MAX_DISPLAY_ITEMS but updates the status for every member, and ScriptCompleted
 * then appends the remainder in one batch; ScriptFailed reports the error instead. Column clicks
 * are handled only while this is the supervisor's current view, and each click re-sorts groups
 * with GroupSorter and then rows with ItemSorter.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;
using XL.Tools.Controls;
using XL.Tools.Reflection;

namespace XL.Tools.Views
{
	public class AssemblyInfoView : IAssemblyInfoView
	{
		#region [Constants]

		/// <summary>
		/// Cap on rows added one at a time during a run; ScriptCompleted resumes from this same
		/// index, so both rely on one value.
		/// </summary>
		internal const int MAX_DISPLAY_ITEMS = 60;
		internal const string FIELD_MEMBER_NAME = "Member Name";
		internal const string FIELD_RETURN_TYPE = "Return Type";
		internal const string FIELD_MEMBER_TYPE = "Member Type";
		internal const string FIELD_SCOPE = "Scope";
		internal const string FIELD_VISIBILITY = "Visibility";
		internal const string FIELD_CLASS_NAME = "Class Name";
		internal const string FIELD_NAMESPACE = "Namespace";

		#endregion

		#region [Variable Declarations]

		private ISupervisorView mySupervisor;
		private ItemSorter myItemSorter;
		private GroupSorter myGroupSorter;
		/// <summary>
		/// Supplies the small images and maps each member type to the image key a row uses.
		/// </summary>
		internal readonly MemberImageList MemberImageList = new MemberImageList();

		#endregion

		public AssemblyInfoView(ISupervisorView supervisor)
		{
			this.mySupervisor = supervisor;
			// Both sorters act on the supervisor's single list view, which other views may also
			// fill.
			this.myItemSorter = new ItemSorter(mySupervisor.ListView);
			this.myGroupSorter = new GroupSorter(mySupervisor.ListView);
			// Lets this view attach or detach its column-click handler whenever the supervisor
			// switches views.
			this.mySupervisor.CurrentViewChanged += this.Process_CurrentViewChanged;
		}

		public void InitializeView(string path)
		{
			mySupervisor.CurrentView	= this;
			mySupervisor.Caption		= Application.ProductName + " - " + path;
			mySupervisor.StatusLabel.Text = string.Empty;
			mySupervisor.ListView.BringToFront();

			// ListView.Clear inside CreateListViewColumns drops the old rows and columns, and
			// GroupSorter.Reset empties the groups and its lookup table, so no group from an
			// earlier run is reused.
			CreateListViewColumns(mySupervisor.ListView);
			myItemSorter.Reset();
			myGroupSorter.Reset();

			mySupervisor.ListView.SmallImageList = MemberImageList.Images;
		}

		public void DisplayItem(MemberInfoProbe member)
		{
			ListView view = mySupervisor.ListView;

			// Past the cap, rows are not added here but the status still tracks each member: the
			// 61st member only updates the label, and ScriptCompleted later adds it from
			// results[60].
			if (view.Items.Count < MAX_DISPLAY_ITEMS)
			{
				// The group is resolved first so the new row joins an existing or new
				// namespace.class group.
				ListViewGroup group = myGroupSorter.CreateListViewGroup(member);
				ListViewItem item = CreateListViewItem(member, group);
				view.Items.Add(item);
				view.Refresh();
			}

			mySupervisor.StatusLabel.Text = member.FullName;
			mySupervisor.StatusStrip.Refresh();
		}

		public void ScriptCompleted(List<MemberInfoProbe> results)
		{
			mySupervisor.ScriptCompleted(this);
			// The "#,##0" format gives 0 for an empty result.
			mySupervisor.StatusLabel.Text = "Total Members: " + results.Count.ToString("#,##0");
			ListView view = mySupervisor.ListView;

			view.SuspendLayout();

			// Precondition: results must hold the members in the order DisplayItem received them,
			// since only indices from MAX_DISPLAY_ITEMS onward are added. With 75 results, entries
			// 60 to 74 (15 rows) are built and added by one AddRange.
			if (results.Count > MAX_DISPLAY_ITEMS)
			{
				List<ListViewItem> items = new List<ListViewItem>(results.Count);

				for (int i = MAX_DISPLAY_ITEMS; i < results.Count; i++)
				{
					MemberInfoProbe member = results[i];
					ListViewGroup group = myGroupSorter.CreateListViewGroup(member);
					ListViewItem item = CreateListViewItem(member, group);
					items.Add(item);
				}
				
				view.Items.AddRange(items.ToArray());
			}
			// Selects and focuses the first row so keyboard navigation starts at the top; this is
			// skipped for an empty result.
			if (view.Items.Count > 0)
			{
				view.Items[0].Selected = true;
				view.Items[0].Focused = true;
				view.Focus();
			}

			view.ResumeLayout();
		}

		public void ScriptFailed(Exception error)
		{
			mySupervisor.ScriptFailed(this);
			mySupervisor.StatusLabel.Text = "An error occurred during script execution.";

			// Prefers the inner exception when one exists, so the box names the underlying type
			// and message rather than a wrapper's.
			Type type		= (error.InnerException == null) ? error.GetType() : error.InnerException.GetType();
			string message	= (error.InnerException == null) ? error.Message : error.InnerException.Message;

			string caption	= "Assembly Probe";
			string text		= type.FullName + " was thrown during script execution. " + message;

			MessageBox.Show(text, caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
		}

		private void Process_CurrentViewChanged(object sender, EventArgs e)
		{
			// Detaching first means the handler is never attached twice, even if this view becomes
			// current repeatedly; removing a handler that is not attached has no effect.
			mySupervisor.ListView.ColumnClick -= this.Process_ListViewColumnClick;
			
			if (mySupervisor.CurrentView == this)
			{
				mySupervisor.ListView.ColumnClick += this.Process_ListViewColumnClick;
			}
		}

		private void Process_ListViewColumnClick(object sender, ColumnClickEventArgs e)
		{
			mySupervisor.ListView.SuspendLayout();
			// Selection and focus are cleared so that neither stays on a row the sort moves
			// elsewhere.
			mySupervisor.ListView.SelectedItems.Clear();
			mySupervisor.ListView.SelectedIndices.Clear();
			
			if (mySupervisor.ListView.FocusedItem != null)
			{
				mySupervisor.ListView.FocusedItem.Focused = false;
			}
			// Groups are reordered first, then rows within them; GroupSorter ignores every column
			// except member name, class name and namespace.
			myGroupSorter.Sort(e.Column);
			myItemSorter.Sort(e.Column);

			mySupervisor.ListView.ResumeLayout();
		}


		#region [Helper Methods]

		internal static void CreateListViewColumns(ListView listview)
		{
			listview.SuspendLayout();
			listview.Clear();
			// The order of these Add calls fixes column indices 0 to 6, which the COLUMN_
			// constants in both sorters must match; widths are in pixels.
			listview.Columns.Add(FIELD_MEMBER_NAME, FIELD_MEMBER_NAME, 330);
			listview.Columns.Add(FIELD_RETURN_TYPE, FIELD_RETURN_TYPE, 110);
			listview.Columns.Add(FIELD_MEMBER_TYPE, FIELD_MEMBER_TYPE, 80);
			listview.Columns.Add(FIELD_SCOPE, FIELD_SCOPE, 70);
			listview.Columns.Add(FIELD_VISIBILITY, FIELD_VISIBILITY, 80);
			listview.Columns.Add(FIELD_CLASS_NAME, FIELD_CLASS_NAME, 150);
			listview.Columns.Add(FIELD_NAMESPACE, FIELD_NAMESPACE, 150);
			listview.ResumeLayout();
			listview.Refresh();
		}

		internal ListViewItem CreateListViewItem(MemberInfoProbe member, ListViewGroup group)
		{
			ListViewItem item				= new ListViewItem();
			// Row text joins class and member name, so class Sheet and member Save give
			// "Sheet.Save". The subitems follow the column order, so SubItems[n] matches column n.
			item.Text						= member.ClassName + "." + member.Name;
			item.SubItems.Add(member.ReturnTypeName);
			item.SubItems.Add(member.MemberType.ToString());
			item.SubItems.Add(member.Scope);
			item.SubItems.Add(member.Visibility);
			item.SubItems.Add(member.ClassName);
			item.SubItems.Add(member.Namespace);
			item.ImageKey					= MemberImageList.GetImageKey(member.MemberType);
			item.Group						= group;

			return item;
		}
		#endregion


		#region [Internal Classes]

		/// <summary>
		/// Orders rows by the clicked column with fixed tie-breakers, and remembers the last sorted
		/// column and direction.
		/// </summary>
		internal class ItemSorter : IComparer
		{
			private const int COLUMN_MEMBER_NAME = 0;
			private const int COLUMN_RETURN_TYPE = 1;
			private const int COLUMN_MEMBER_TYPE = 2;
			private const int COLUMN_SCOPE = 3;
			private const int COLUMN_VISIBILITY = 4;
			private const int COLUMN_CLASS_NAME = 5;
			private const int COLUMN_NAMESPACE = 6;


			public ItemSorter(ListView listview)
			{
				myListView = listview;
				myColumnIndex = COLUMN_MEMBER_NAME;
				mySortOrder = SortOrder.Ascending;
			}

			public void Reset()
			{
				myColumnIndex = COLUMN_MEMBER_NAME;
				mySortOrder = SortOrder.Ascending;
			}

			/// <summary>
			/// Clicking the same column again flips direction, and a new column usually starts
			/// ascending. Member Type also flips when the previous column was member name, class
			/// name or namespace, so right after Reset (member name, ascending) the first Member
			/// Type click sorts descending. Member name, class name and namespace always sort
			/// ascending.
			/// </summary>
			public void Sort(int columnIndex)
			{
				int newIndex = columnIndex;
				int oldIndex = myColumnIndex;

				if (newIndex == COLUMN_RETURN_TYPE)
				{
					if (oldIndex == COLUMN_RETURN_TYPE)
					{
						mySortOrder = (mySortOrder == SortOrder.Ascending) ? SortOrder.Descending : SortOrder.Ascending;
					}
					else
					{
						mySortOrder = SortOrder.Ascending;
					}
				}
				else if (newIndex == COLUMN_MEMBER_TYPE)
				{
					if (oldIndex == COLUMN_MEMBER_TYPE)
					{
						mySortOrder = (mySortOrder == SortOrder.Ascending) ? SortOrder.Descending : SortOrder.Ascending;
					}
					else if (oldIndex == COLUMN_MEMBER_NAME)
					{
						mySortOrder = (mySortOrder == SortOrder.Ascending) ? SortOrder.Descending : SortOrder.Ascending;
					}
					else if (oldIndex == COLUMN_CLASS_NAME)
					{
						mySortOrder = (mySortOrder == SortOrder.Ascending) ? SortOrder.Descending : SortOrder.Ascending;
					}
					else if (oldIndex == COLUMN_NAMESPACE)
					{
						mySortOrder = (mySortOrder == SortOrder.Ascending) ? SortOrder.Descending : SortOrder.Ascending;
					}
					else
					{
						mySortOrder = SortOrder.Ascending;
					}
				}
				else if (newIndex == COLUMN_SCOPE)
				{
					if (oldIndex == COLUMN_SCOPE)
					{
						mySortOrder = (mySortOrder == SortOrder.Ascending) ? SortOrder.Descending : SortOrder.Ascending;
					}
					else
					{
						mySortOrder = SortOrder.Ascending;
					}
				}
				else if (newIndex == COLUMN_VISIBILITY)
				{
					if (oldIndex == COLUMN_VISIBILITY)
					{
						mySortOrder = (mySortOrder == SortOrder.Ascending) ? SortOrder.Descending : SortOrder.Ascending;
					}
					else
					{
						mySortOrder = SortOrder.Ascending;
					}
				}
				else
				{
					mySortOrder = SortOrder.Ascending;
				}
				myColumnIndex = newIndex;
				// The sorter is attached only for this Sort call; clearing it afterwards keeps it
				// from acting on rows added later.
				myListView.ListViewItemSorter = this;
				myListView.Sort();
				myListView.ListViewItemSorter = null;
			}

			#region IComparer Implementation

			/// <summary>
			/// Clicks on member name, class name or namespace all order by scope, then member type,
			/// rather than by their own column. Visibility ascending puts "private" before "public"
			/// because 'r' sorts before 'u'. Member name is the final tie-breaker in every case.
			/// </summary>
			int IComparer.Compare(object x, object y)
			{
				ListViewItem firstItem = (ListViewItem)x;
				ListViewItem secondItem = (ListViewItem)y;
				int result = 0;

				if (myColumnIndex == COLUMN_MEMBER_NAME)
				{
					result = SortAlphabetically(firstItem, secondItem, COLUMN_SCOPE);
					if (result == 0)
					{
						result = SortAlphabetically(firstItem, secondItem, COLUMN_MEMBER_TYPE);
					}
				}
				else if (myColumnIndex == COLUMN_CLASS_NAME)
				{
					result = SortAlphabetically(firstItem, secondItem, COLUMN_SCOPE);
					if (result == 0)
					{
						result = SortAlphabetically(firstItem, secondItem, COLUMN_MEMBER_TYPE);
					}
				}
				else if (myColumnIndex == COLUMN_NAMESPACE)
				{
					result = SortAlphabetically(firstItem, secondItem, COLUMN_SCOPE);
					if (result == 0)
					{
						result = SortAlphabetically(firstItem, secondItem, COLUMN_MEMBER_TYPE);
					}
				}
				else if (myColumnIndex == COLUMN_MEMBER_TYPE)
				{
					result = SortAlphabetically(firstItem, secondItem, COLUMN_MEMBER_TYPE);
					if (result == 0)
					{
						result = SortAlphabetically(firstItem, secondItem, COLUMN_SCOPE);
					}
				}
				else if (myColumnIndex == COLUMN_SCOPE)
				{
					result = SortAlphabetically(firstItem, secondItem, COLUMN_SCOPE);
					if (result == 0)
					{
						result = SortAlphabetically(firstItem, secondItem, COLUMN_MEMBER_TYPE);
					}
				}
				else if (myColumnIndex == COLUMN_VISIBILITY)
				{
					result = SortAlphabetically(firstItem, secondItem, COLUMN_VISIBILITY);
					if (result == 0)
					{
						result = SortAlphabetically(firstItem, secondItem, COLUMN_SCOPE);
					}
					if (result == 0)
					{
						result = SortAlphabetically(firstItem, secondItem, COLUMN_MEMBER_TYPE);
					}
				}
				else
				{
					// Reached for return type (column 1) and for any index not handled above.
					result = SortAlphabetically(firstItem, secondItem, myColumnIndex);
				}
				if (result == 0)
				{
					result = SortAlphabetically(firstItem, secondItem, COLUMN_MEMBER_NAME);
				}
				// Descending negates the whole chain, tie-breakers included.
				result = (mySortOrder == SortOrder.Ascending) ? result : -result;

				return result;
			}
			#endregion

			#region [Helper Methods]

			/// <summary>
			/// Null text counts as empty, and the ordinal, case-insensitive compare makes "Method"
			/// and "method" tie.
			/// </summary>
			internal static int SortAlphabetically(ListViewItem x, ListViewItem y, int column)
			{
				string firstName	= x.SubItems[column].Text;
				string secondName	= y.SubItems[column].Text;

				if (firstName == null)
				{
					firstName		= string.Empty;
				}
				if (secondName == null)
				{
					secondName		= string.Empty;
				}

				return string.Compare(firstName, secondName, StringComparison.OrdinalIgnoreCase);
			}
			#endregion

			#region [Variable Declarations]

			private ListView			myListView;
			private int					myColumnIndex;
			private SortOrder			mySortOrder;

			#endregion
		}


		/// <summary>
		/// Keeps one ListViewGroup per namespace.class key and reorders the view's groups when
		/// member name, class name or namespace is clicked.
		/// </summary>
		internal class GroupSorter : IComparer
		{
			private const int COLUMN_MEMBER_NAME = 0;
			private const int COLUMN_CLASS_NAME = 5;
			private const int COLUMN_NAMESPACE = 6;


			public GroupSorter(ListView listview)
			{
				myListView = listview;
				myGroupTable = new Hashtable();
				mySortOrder = SortOrder.Ascending;
				myColumnIndex = COLUMN_MEMBER_NAME;
			}


			public void Reset()
			{
				myListView.Groups.Clear();
				myGroupTable.Clear();
				mySortOrder = SortOrder.Ascending;
				myColumnIndex = COLUMN_MEMBER_NAME;
			}

			public ListViewGroup CreateListViewGroup(MemberInfoProbe member)
			{
				// Namespace XL and class Sheet give the key "XL.Sheet", and a repeated key returns
				// the existing group. Tag keeps the bare class name for class-name ordering.
				string key = member.Namespace + "." + member.ClassName;

				if (myGroupTable.ContainsKey(key))
				{
					return (ListViewGroup)myGroupTable[key];
				}

				ListViewGroup group = new ListViewGroup();
				group.Header = member.Namespace + "." + member.ClassName;
				group.Tag = member.ClassName;
				myGroupTable.Add(key, group);
				myListView.Groups.Add(group);

				return group;
			}

			/// <summary>
			/// Other columns return early, leaving the stored column and order unchanged. Member
			/// name and namespace share one toggle: after Reset (member name, ascending), a
			/// Namespace click sorts descending. A switch between class name and either of those
			/// starts ascending.
			/// </summary>
			public void Sort(int columnIndex)
			{
				int newIndex = columnIndex;
				int oldIndex = myColumnIndex;

				if (newIndex == COLUMN_CLASS_NAME)
				{
					if (oldIndex == COLUMN_MEMBER_NAME)
					{
						mySortOrder = SortOrder.Ascending;
					}
					else
					{
						if (oldIndex == COLUMN_NAMESPACE)
						{
							mySortOrder = SortOrder.Ascending;
						}
						else
						{
							mySortOrder = (mySortOrder == SortOrder.Ascending) ? SortOrder.Descending : SortOrder.Ascending;
						}
					}
				}
				else if (newIndex == COLUMN_MEMBER_NAME)
				{
					if (oldIndex == COLUMN_CLASS_NAME)
					{
						mySortOrder = SortOrder.Ascending;
					}
					else
					{
						mySortOrder = (mySortOrder == SortOrder.Ascending) ? SortOrder.Descending : SortOrder.Ascending;
					}
				}
				else if (newIndex == COLUMN_NAMESPACE)
				{
					if (oldIndex == COLUMN_CLASS_NAME)
					{
						mySortOrder = SortOrder.Ascending;
					}
					else
					{
						mySortOrder = (mySortOrder == SortOrder.Ascending) ? SortOrder.Descending : SortOrder.Ascending;
					}
				}
				else
				{
					return;
				}

				myColumnIndex = newIndex;
				// Groups are copied out of the table, sorted, and re-added so the control shows
				// them in the new order.
				ListViewGroup[] groups = new ListViewGroup[myGroupTable.Count];
				myGroupTable.Values.CopyTo(groups, 0);
				Array.Sort(groups, this);
				myListView.Groups.Clear();
				myListView.Groups.AddRange(groups);
			}

			#region IComparer Implementation

			/// <summary>
			/// Member name and namespace both order by the full header. Class name orders by the
			/// bare class and then by header, so "B.Alpha" comes before "A.Beta".
			/// </summary>
			int IComparer.Compare(object x, object y)
			{
				ListViewGroup firstGroup = (ListViewGroup)x;
				ListViewGroup secondGroup = (ListViewGroup)y;
				string firstClassName = (string)firstGroup.Tag;
				string secondClassName = (string)secondGroup.Tag;
				int result = 0;

				if (myColumnIndex == COLUMN_MEMBER_NAME || myColumnIndex == COLUMN_NAMESPACE)
				{
					result = string.Compare(firstGroup.Header, secondGroup.Header);
				}
				else if (myColumnIndex == COLUMN_CLASS_NAME)
				{
					result = string.Compare(firstClassName, secondClassName);
					if (result == 0)
					{
						result = string.Compare(firstGroup.Header, secondGroup.Header);
					}
				}

				return (mySortOrder != SortOrder.Ascending) ? -result : result;
			}
			#endregion

			#region [Variable Declarations]

			private ListView			myListView;
			private Hashtable			myGroupTable;
			private SortOrder			mySortOrder;
			private int					myColumnIndex;

			#endregion
		}

		#endregion
	}
}
