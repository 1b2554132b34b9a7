// Stand-in for DevExpress.XtraGrid.Columns (DevExpress grid columns): column settings that the
// grid stand-in maps onto its DataGridView columns.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using DevExpress.Data;
using DevExpress.Utils;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraGrid.Views.Base;

namespace DevExpress.XtraGrid.Columns
{
    public class OptionsColumn
    {
        public bool AllowEdit { get; set; } = true;
        public bool AllowFocus { get; set; } = true;
        public bool AllowIncrementalSearch { get; set; } = true;
        public bool AllowMove { get; set; } = true;
        public bool AllowSize { get; set; } = true;
        public DefaultBoolean AllowSort { get; set; } = DefaultBoolean.Default;
        public bool FixedWidth { get; set; }
        public bool ReadOnly { get; set; }
        public bool ShowCaption { get; set; } = true;
        public bool ShowInCustomizationForm { get; set; } = true;
    }

    public class OptionsColumnFilter
    {
        public bool AllowAutoFilter { get; set; } = true;
        public bool AllowFilter { get; set; } = true;
        public bool ImmediateUpdateAutoFilter { get; set; } = true;
    }

    public class GridColumn : Component
    {
        private static int _sortStamp;
        private bool _visible;
        private int _visibleIndex = -1;
        private int _width = 75;
        private ColumnSortOrder _sortOrder;
        private int _groupIndex = -1;
        private string _fieldName = string.Empty;
        private string _caption;

        public GridColumn()
        {
            AppearanceCell = new AppearanceObject();
            AppearanceHeader = new AppearanceObject();
            OptionsColumn = new OptionsColumn();
            OptionsFilter = new OptionsColumnFilter();
            DisplayFormat = new FormatInfo();
        }

        public ColumnView View { get; internal set; }
        public string Name { get; set; }
        public object Tag { get; set; }
        public AppearanceObject AppearanceCell { get; private set; }
        public AppearanceObject AppearanceHeader { get; private set; }
        public OptionsColumn OptionsColumn { get; private set; }
        public OptionsColumnFilter OptionsFilter { get; private set; }
        public FormatInfo DisplayFormat { get; private set; }
        public RepositoryItem ColumnEdit { get; set; }

        /// <summary>The editor the column uses: its ColumnEdit or a plain text editor.</summary>
        public RepositoryItem RealColumnEdit
        {
            get
            {
                if (ColumnEdit != null) return ColumnEdit;
                if (_defaultEdit == null) _defaultEdit = new RepositoryItemTextEdit();
                return _defaultEdit;
            }
        }
        private RepositoryItem _defaultEdit;

        public string FieldName { get { return _fieldName; } set { _fieldName = value ?? string.Empty; Changed(); } }
        public string Caption { get { return _caption ?? _fieldName; } set { _caption = value; Changed(); } }

        public Type ColumnType { get { return View != null ? View.GetFieldType(_fieldName) : typeof(object); } }

        public bool Visible
        {
            get { return _visible; }
            set
            {
                if (_visible == value) return;
                _visible = value;
                _visibleIndex = value ? (View != null ? View.NextVisibleIndex() : 0) : -1;
                Changed();
            }
        }

        public int VisibleIndex
        {
            get { return _visible ? _visibleIndex : -1; }
            set { _visibleIndex = value; _visible = value >= 0; Changed(); }
        }

        public int Width { get { return _width; } set { _width = value; Changed(); } }
        public int MinWidth { get { return _minWidth; } set { _minWidth = value; Changed(); } }
        private int _minWidth = 20;

        public ColumnSortOrder SortOrder
        {
            get { return _sortOrder; }
            set
            {
                _sortOrder = value;
                SortStamp = ++_sortStamp;
                if (View != null) View.OnSortChanged();
            }
        }

        public int SortIndex { get { return _sortOrder == ColumnSortOrder.None ? -1 : SortStamp; } }
        internal int SortStamp { get; private set; }

        public int GroupIndex
        {
            get { return _groupIndex; }
            set
            {
                _groupIndex = value;
                if (value >= 0 && _sortOrder == ColumnSortOrder.None) _sortOrder = ColumnSortOrder.Ascending;
                if (View != null) View.OnSortChanged();
            }
        }

        private void Changed()
        {
            if (View != null) View.OnColumnsChanged();
        }
    }

    public class GridColumnCollection : CollectionBase
    {
        private readonly ColumnView _view;

        public GridColumnCollection(ColumnView view) { _view = view; }

        public GridColumn this[int index] { get { return (GridColumn)List[index]; } }

        /// <summary>The column bound to fieldName, or null.</summary>
        public GridColumn this[string fieldName]
        {
            get
            {
                foreach (GridColumn column in List)
                    if (column.FieldName == fieldName) return column;
                return null;
            }
        }

        public int Add(GridColumn column) { return List.Add(column); }
        public void AddRange(GridColumn[] columns) { foreach (GridColumn column in columns) List.Add(column); }
        public int IndexOf(GridColumn column) { return List.IndexOf(column); }
        public void Remove(GridColumn column) { List.Remove(column); }

        protected override void OnInsertComplete(int index, object value)
        {
            ((GridColumn)value).View = _view;
            _view.OnColumnsChanged();
        }

        protected override void OnRemoveComplete(int index, object value)
        {
            ((GridColumn)value).View = null;
            _view.OnColumnsChanged();
        }

        protected override void OnClearComplete() { _view.OnColumnsChanged(); }
    }

    public class GridColumnSortInfo
    {
        public GridColumnSortInfo(GridColumn column, ColumnSortOrder sortOrder) { Column = column; SortOrder = sortOrder; }
        public GridColumn Column { get; private set; }
        public ColumnSortOrder SortOrder { get; private set; }
    }

    /// <summary>Sort list of a view; the first GroupCount entries group the rows.</summary>
    public class GridColumnSortInfoCollection : CollectionBase
    {
        private readonly Views.Grid.GridView _view;

        public GridColumnSortInfoCollection(Views.Grid.GridView view) { _view = view; }

        public GridColumnSortInfo this[int index] { get { return (GridColumnSortInfo)List[index]; } }

        public void AddRange(GridColumnSortInfo[] infos)
        {
            foreach (GridColumnSortInfo info in infos)
            {
                if (List.Count < _view.PendingGroupCount) info.Column.GroupIndex = List.Count;
                info.Column.SortOrder = info.SortOrder;
                List.Add(info);
            }
        }
    }
}
