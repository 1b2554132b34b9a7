// Stand-in for DevExpress.XtraGrid.GridControl (DevExpress data grid control): a container that
// shows its main view through a DataGridView in virtual mode, with the view's auto-filter row as
// editor controls above the column headers.
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.Data;
using DevExpress.XtraEditors.Container;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraGrid.Views.Base;
using DevExpress.XtraGrid.Views.Grid;

namespace DevExpress.XtraGrid
{
    public class GridControl : EditorContainer, ISupportInitialize
    {
        public const int InvalidRowHandle = int.MinValue;
        public const int NewItemRowHandle = int.MinValue + 1;
        public const int AutoFilterRowHandle = int.MinValue + 2;

        internal readonly GridTable Table = new GridTable();
        private BaseView _mainView;
        private object _dataSource;
        private string _dataMember = string.Empty;
        private int _updateCount;

        public GridControl()
        {
            ViewCollection = new ViewRepositoryCollection();
            RepositoryItems = new RepositoryItemCollection();
            EmbeddedNavigator = new GridControlNavigator();
            Table.Dock = DockStyle.Fill;
            Controls.Add(Table);
            ActiveControl = Table;
            Table.KeyDown += (s, e) => { if (!e.Handled) OnKeyDown(e); };
            Table.DoubleClick += (s, e) => OnDoubleClick(e);
            Table.Click += (s, e) => OnClick(e);
        }

        public GridControlNavigator EmbeddedNavigator { get; private set; }
        public ViewRepositoryCollection ViewCollection { get; private set; }
        public RepositoryItemCollection RepositoryItems { get; private set; }

        public BaseView MainView
        {
            get { return _mainView; }
            set
            {
                if (_mainView == value) return;
                if (_mainView != null) _mainView.Detach();
                _mainView = value;
                if (_mainView != null)
                {
                    if (!ViewCollection.Contains(_mainView)) ViewCollection.Add(_mainView);
                    _mainView.GridControl = this;
                    _mainView.Attach();
                }
            }
        }

        public object DataSource
        {
            get { return _dataSource; }
            set { _dataSource = value; RefreshDataSource(); }
        }

        public string DataMember
        {
            get { return _dataMember; }
            set { _dataMember = value ?? string.Empty; RefreshDataSource(); }
        }

        /// <summary>The list the data source gives for DataMember, or null.</summary>
        internal IList GetList()
        {
            if (_dataSource == null) return null;
            try { return ListBindingHelper.GetList(_dataSource, _dataMember) as IList; }
            catch (ArgumentException) { return null; }
        }

        public void RefreshDataSource()
        {
            if (_mainView != null) _mainView.OnDataSourceChanged();
        }

        public void BeginUpdate() { if (_updateCount++ == 0) Table.SuspendLayout(); }
        public void EndUpdate()
        {
            if (_updateCount > 0 && --_updateCount == 0)
            {
                Table.ResumeLayout();
                Table.Invalidate();
            }
        }

        public void BeginInit() { }
        public void EndInit() { if (_mainView != null) _mainView.Attach(); }

        protected override void OnGotFocus(EventArgs e)
        {
            base.OnGotFocus(e);
            Table.Focus();
        }

        protected override void OnLayout(LayoutEventArgs e)
        {
            base.OnLayout(e);
            GridView view = _mainView as GridView;
            if (view != null) view.LayoutFilterRow();
        }
    }

    /// <summary>The record navigator of the grid (kept for its settings; not shown).</summary>
    public class GridControlNavigator
    {
        public string Name { get; set; }
    }

    public class ViewRepositoryCollection : CollectionBase
    {
        public BaseView this[int index] { get { return (BaseView)List[index]; } }
        public int Add(BaseView view) { return List.Add(view); }
        public void AddRange(BaseView[] views) { foreach (BaseView view in views) if (!List.Contains(view)) List.Add(view); }
        public bool Contains(BaseView view) { return List.Contains(view); }
    }

    public class GridSummaryItem
    {
        public GridSummaryItem() : this(SummaryItemType.None, string.Empty, string.Empty) { }
        public GridSummaryItem(SummaryItemType summaryType, string fieldName, string displayFormat)
        {
            SummaryType = summaryType;
            FieldName = fieldName;
            DisplayFormat = displayFormat;
        }
        public SummaryItemType SummaryType { get; set; }
        public string FieldName { get; set; }
        public string DisplayFormat { get; set; }

        /// <summary>Computes the summary over the given values.</summary>
        internal object Calculate(IList values)
        {
            object result = null;
            switch (SummaryType)
            {
                case SummaryItemType.Count:
                    return values.Count;
                case SummaryItemType.Max:
                case SummaryItemType.Min:
                    foreach (object value in values)
                    {
                        if (value == null || value is DBNull) continue;
                        int compare = result == null ? 0 : Comparer.Default.Compare(value, result);
                        if (result == null || (SummaryType == SummaryItemType.Max ? compare > 0 : compare < 0)) result = value;
                    }
                    return result;
                case SummaryItemType.Sum:
                case SummaryItemType.Average:
                    decimal sum = 0; int count = 0;
                    foreach (object value in values)
                        if (value != null && !(value is DBNull)) { sum += Convert.ToDecimal(value); count++; }
                    return SummaryType == SummaryItemType.Sum ? (object)sum : (count == 0 ? null : (object)(sum / count));
            }
            return null;
        }

        internal string GetDisplayText(IList values)
        {
            object value = Calculate(values);
            if (value == null) return string.Empty;
            return string.IsNullOrEmpty(DisplayFormat) ? Convert.ToString(value) : string.Format(DisplayFormat, value);
        }
    }

    public class GridGroupSummaryItem : GridSummaryItem
    {
        public GridGroupSummaryItem() { }
        public GridGroupSummaryItem(SummaryItemType summaryType, string fieldName, Columns.GridColumn showInGroupColumnFooter, string displayFormat)
            : base(summaryType, fieldName, displayFormat) { }
    }

    public class GridGroupSummaryItemCollection : CollectionBase
    {
        public GridSummaryItem this[int index] { get { return (GridSummaryItem)List[index]; } }
        public int Add(GridSummaryItem item) { return List.Add(item); }
        public void AddRange(GridSummaryItem[] items) { foreach (GridSummaryItem item in items) List.Add(item); }
    }

    /// <summary>The DataGridView the grid paints its view with.</summary>
    internal class GridTable : DataGridView
    {
        public GridTable()
        {
            DoubleBuffered = true;
            VirtualMode = true;
            ReadOnly = true;
            AllowUserToAddRows = false;
            AllowUserToDeleteRows = false;
            AllowUserToResizeRows = false;
            SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            MultiSelect = false;
            RowHeadersVisible = false;
            BackgroundColor = SystemColors.Window;
            BorderStyle = System.Windows.Forms.BorderStyle.None;
            AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
            ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            StandardTab = true;
        }
    }
}
