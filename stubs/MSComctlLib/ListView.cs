// Stand-in for MSComctlLib (Microsoft Windows Common Controls 6.0, the ListView part) and its
// AxMSComctlLib wrapper: a WinForms ListView in report view with 1-based column headers and sub
// items, and sorting on one column (SortKey, SortOrder, Sorted).
using System;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;

namespace MSComctlLib
{
    public enum ListSortOrderConstants
    {
        lvwAscending = 0,
        lvwDescending = 1
    }

    public class ColumnHeader : System.Windows.Forms.ColumnHeader
    {
        /// <summary>1-based position of the column.</summary>
        public new int Index => base.Index + 1;
    }

    public class ColumnHeaders : IEnumerable
    {
        private readonly ListView view;

        public ColumnHeaders(ListView view)
        {
            this.view = view;
        }

        public int Count => view.Columns.Count;

        /// <summary>
        /// Column by 1-based index. The ActiveX control had its columns from the form's design state;
        /// a column asked for beyond the last one is created, with those before it.
        /// </summary>
        public ColumnHeader this[object Index]
        {
            get
            {
                int i = Convert.ToInt32(Index);
                if (i < 1) throw new ArgumentOutOfRangeException(nameof(Index), "Index out of bounds");
                while (view.Columns.Count < i) view.Columns.Add(new ColumnHeader { Width = 100 });
                return (ColumnHeader)view.Columns[i - 1];
            }
        }

        public IEnumerator GetEnumerator() => view.Columns.GetEnumerator();
    }

    public class ListSubItems
    {
        private readonly ListViewItem item;

        internal ListSubItems(ListViewItem item)
        {
            this.item = item;
        }

        /// <summary>Text of sub item Index (1 is the second column).</summary>
        public string this[int Index]
        {
            get { return Index < item.SubItems.Count ? item.SubItems[Index].Text : ""; }
            set
            {
                while (item.SubItems.Count <= Index) item.SubItems.Add("");
                item.SubItems[Index].Text = value;
            }
        }
    }

    public class ListItem : ListViewItem
    {
        public new ListSubItems SubItems => new ListSubItems(this);

        public string Key
        {
            get { return Name; }
            set { Name = value; }
        }
    }

    public class ListItems : IEnumerable
    {
        private readonly AxMSComctlLib.AxListView view;

        public ListItems(AxMSComctlLib.AxListView view)
        {
            this.view = view;
        }

        public int Count => view.Items.Count;

        public ListItem this[object Index]
        {
            get
            {
                string key = Index as string;
                if (key != null) return (ListItem)view.Items[key];
                return (ListItem)view.Items[Convert.ToInt32(Index) - 1];
            }
        }

        public ListItem Add(object Index = null, object Key = null, object Text = null, object Icon = null, object SmallIcon = null)
        {
            var item = new ListItem { Text = Text == null ? "" : Convert.ToString(Text) };
            if (Key != null) item.Key = Convert.ToString(Key);
            if (Index == null) view.Items.Add(item);
            else view.Items.Insert(Convert.ToInt32(Index) - 1, item);
            return item;
        }

        public void Clear()
        {
            view.Items.Clear();
        }

        public IEnumerator GetEnumerator() => view.Items.GetEnumerator();
    }
}

namespace AxMSComctlLib
{
    public class ListViewEvents_ColumnClickEvent
    {
        public MSComctlLib.ColumnHeader columnHeader;
        public ListViewEvents_ColumnClickEvent(MSComctlLib.ColumnHeader columnHeader) { this.columnHeader = columnHeader; }
    }

    public delegate void ListViewEvents_ColumnClickEventHandler(object sender, ListViewEvents_ColumnClickEvent e);

    public class AxListView : ListView, ISupportInitialize
    {
        private bool sorted;
        private short sortKey;
        private MSComctlLib.ListSortOrderConstants sortOrder;

        public new event ListViewEvents_ColumnClickEventHandler ColumnClick;

        public AxListView()
        {
            View = View.Details;
            FullRowSelect = true;
            ColumnHeaders = new MSComctlLib.ColumnHeaders(this);
            ListItems = new MSComctlLib.ListItems(this);
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public AxHost.State OcxState { get; set; }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public MSComctlLib.ColumnHeaders ColumnHeaders { get; }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public MSComctlLib.ListItems ListItems { get; }

        public bool Sorted
        {
            get { return sorted; }
            set { sorted = value; ApplySort(); }
        }

        public short SortKey
        {
            get { return sortKey; }
            set { sortKey = value; ApplySort(); }
        }

        public MSComctlLib.ListSortOrderConstants SortOrder
        {
            get { return sortOrder; }
            set { sortOrder = value; ApplySort(); }
        }

        private void ApplySort()
        {
            ListViewItemSorter = sorted ? new Comparer(sortKey, sortOrder == MSComctlLib.ListSortOrderConstants.lvwDescending) : null;
            if (sorted) Sort();
        }

        protected override void OnColumnClick(ColumnClickEventArgs e)
        {
            base.OnColumnClick(e);
            ColumnClick?.Invoke(this, new ListViewEvents_ColumnClickEvent(ColumnHeaders[e.Column + 1]));
        }

        public void BeginInit() { }

        public void EndInit() { }

        // Text order of the SortKey column, case-insensitive as in the ActiveX control.
        private class Comparer : IComparer
        {
            private readonly int column;
            private readonly bool descending;

            public Comparer(int column, bool descending)
            {
                this.column = column;
                this.descending = descending;
            }

            public int Compare(object x, object y)
            {
                int r = string.Compare(Text((ListViewItem)x), Text((ListViewItem)y), StringComparison.CurrentCultureIgnoreCase);
                return descending ? -r : r;
            }

            private string Text(ListViewItem item) => column < item.SubItems.Count ? item.SubItems[column].Text : "";
        }
    }
}
