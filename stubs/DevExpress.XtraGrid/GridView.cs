// Stand-in for DevExpress.XtraGrid.Views.Grid.GridView (DevExpress grid view): rows of the data
// source sorted, filtered and grouped, shown, focused and selected through the grid control's
// DataGridView, with its custom-draw, focus, selection and group events.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.Data;
using DevExpress.Utils;
using DevExpress.Utils.Drawing;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Base;
using DevExpress.XtraGrid.Views.Grid.ViewInfo;

namespace DevExpress.XtraGrid.Views.Grid
{
    public enum DrawFocusRectStyle { None, CellFocus, RowFocus, RowFullFocus }
    public enum GroupFooterShowMode { Hidden, VisibleIfExpanded, VisibleAlways }
    [Flags] public enum ScrollStyleFlags { None = 0, LiveVertScroll = 1, LiveHorzScroll = 2 }

    public class FilterItem
    {
        public FilterItem(string text, object value) { Text = text; Value = value; }
        public string Text { get; private set; }
        public object Value { get; private set; }
    }

    public class ColumnHeaderCustomDrawEventArgs : EventArgs
    {
        public ColumnHeaderCustomDrawEventArgs(Graphics graphics, GridColumn column, HeaderObjectInfoArgs info, ObjectPainter painter)
        {
            Graphics = graphics;
            Cache = info.Cache;
            Column = column;
            Info = info;
            Painter = painter;
        }
        public Graphics Graphics { get; private set; }
        public GraphicsCache Cache { get; private set; }
        public Rectangle Bounds { get { return Info.Bounds; } }
        public GridColumn Column { get; private set; }
        public HeaderObjectInfoArgs Info { get; private set; }
        public ObjectPainter Painter { get; private set; }
        public AppearanceObject Appearance { get { return Info.Appearance; } }
        public bool Handled { get; set; }
    }
    public delegate void ColumnHeaderCustomDrawEventHandler(object sender, ColumnHeaderCustomDrawEventArgs e);

    public class GridMenuEventArgs : EventArgs
    {
        public GridMenuEventArgs(GridHitInfo hitInfo) { HitInfo = hitInfo; Allow = true; }
        public GridHitInfo HitInfo { get; private set; }
        public bool Allow { get; set; }
    }
    public delegate void GridMenuEventHandler(object sender, GridMenuEventArgs e);

    // ---- option sets (designer settings; those the stand-in acts on are read by GridView)
    public class GridOptionsBehavior
    {
        public bool Editable { get; set; } = true;
        public bool AllowPartialRedrawOnScrolling { get; set; } = true;
        public bool AutoSelectAllInEditor { get; set; } = true;
        public bool AutoUpdateTotalSummary { get; set; } = true;
        public bool ImmediateUpdateRowPosition { get; set; } = true;
        public bool KeepFocusedRowOnUpdate { get; set; } = true;
        public bool KeepGroupExpandedOnSorting { get; set; } = true;
    }
    public class GridOptionsCustomization
    {
        public bool AllowColumnMoving { get; set; } = true;
        public bool AllowColumnResizing { get; set; } = true;
        public bool AllowFilter { get; set; } = true;
        public bool AllowGroup { get; set; } = true;
        public bool AllowSort { get; set; } = true;
    }
    public class GridOptionsDetail
    {
        public bool AllowZoomDetail { get; set; } = true;
        public bool EnableMasterViewMode { get; set; } = true;
        public bool ShowDetailTabs { get; set; } = true;
        public bool SmartDetailExpand { get; set; } = true;
    }
    public class GridOptionsFilter
    {
        public bool AllowColumnMRUFilterList { get; set; } = true;
        public bool AllowMRUFilterList { get; set; } = true;
    }
    public class GridOptionsHint
    {
        public bool ShowCellHints { get; set; } = true;
        public bool ShowColumnHeaderHints { get; set; } = true;
    }
    public class OptionsColumnLayout
    {
        public bool AddNewColumns { get; set; } = true;
        public bool RemoveOldColumns { get; set; } = true;
    }
    public class GridOptionsLayout
    {
        public GridOptionsLayout() { Columns = new OptionsColumnLayout(); }
        public OptionsColumnLayout Columns { get; private set; }
        public bool StoreDataSettings { get; set; } = true;
        public bool StoreVisualOptions { get; set; } = true;
    }
    public class GridOptionsMenu
    {
        public bool EnableColumnMenu { get; set; } = true;
        public bool EnableFooterMenu { get; set; } = true;
        public bool EnableGroupPanelMenu { get; set; } = true;
    }
    public class GridOptionsNavigation
    {
        public bool UseTabKey { get; set; } = true;
    }
    public class GridOptionsPrint
    {
        public bool UsePrintStyles { get; set; }
        public bool PrintVertLines { get; set; } = true;
    }
    public class GridOptionsSelection
    {
        public bool EnableAppearanceFocusedCell { get; set; } = true;
        public bool EnableAppearanceHideSelection { get; set; } = true;
        public bool MultiSelect { get; set; }
        public bool UseIndicatorForSelection { get; set; } = true;
    }
    public class GridOptionsView
    {
        internal Action Changed;
        private bool _showAutoFilterRow, _showColumnHeaders = true, _showIndicator = true, _showHorzLines = true, _showVertLines = true;

        public bool EnableAppearanceEvenRow { get; set; }
        public bool RowAutoHeight { get; set; }
        public bool ShowDetailButtons { get; set; } = true;
        public bool ShowGroupPanel { get; set; } = true;
        public bool ShowPreviewLines { get; set; } = true;
        public ShowFilterPanelMode ShowFilterPanelMode { get; set; }
        public bool ShowAutoFilterRow { get { return _showAutoFilterRow; } set { _showAutoFilterRow = value; OnChanged(); } }
        public bool ShowColumnHeaders { get { return _showColumnHeaders; } set { _showColumnHeaders = value; OnChanged(); } }
        public bool ShowIndicator { get { return _showIndicator; } set { _showIndicator = value; OnChanged(); } }
        public bool ShowHorzLines { get { return _showHorzLines; } set { _showHorzLines = value; OnChanged(); } }
        public bool ShowVertLines { get { return _showVertLines; } set { _showVertLines = value; OnChanged(); } }

        private void OnChanged() { if (Changed != null) Changed(); }
    }

    public class GridViewAppearances
    {
        public AppearanceObject ColumnFilterButton { get; } = new AppearanceObject();
        public AppearanceObject Empty { get; } = new AppearanceObject();
        public AppearanceObject EvenRow { get; } = new AppearanceObject();
        public AppearanceObject FocusedRow { get; } = new AppearanceObject();
        public AppearanceObject GroupRow { get; } = new AppearanceObject();
        public AppearanceObject HeaderPanel { get; } = new AppearanceObject();
        public AppearanceObject HorzLine { get; } = new AppearanceObject();
        public AppearanceObject Row { get; } = new AppearanceObject();
        public AppearanceObject RowSeparator { get; } = new AppearanceObject();
        public AppearanceObject SelectedRow { get; } = new AppearanceObject();
        public AppearanceObject VertLine { get; } = new AppearanceObject();
    }

    /// <summary>One group row: the rows of _dataRows from First on, Count long.</summary>
    internal class GroupInfo
    {
        public object Value;
        public int First;
        public int Count;
    }

    public class GridView : ColumnView
    {
        private readonly List<int> _dataRows = new List<int>();       // data row handle -> list index
        private readonly List<GroupInfo> _groups = new List<GroupInfo>(); // group handle -1-i
        private readonly List<int> _visible = new List<int>();        // display row -> handle
        private readonly List<GridColumn> _shown = new List<GridColumn>(); // display column -> column
        private readonly HashSet<object> _expanded = new HashSet<object>();
        private readonly HashSet<int> _selection = new HashSet<int>();
        private readonly Dictionary<GridColumn, BaseEdit> _filterEditors = new Dictionary<GridColumn, BaseEdit>();
        private IBindingList _boundList;
        private int _focused = GridControl.InvalidRowHandle;
        private int _dataUpdateCount, _updateCount, _selectionCount;
        private bool _selectionChanged, _syncing, _attached;
        private int _rowHeight = -1, _groupRowHeight = -1, _columnPanelRowHeight = -1;
        private GridColumn _focusedColumn;

        public GridView()
        {
            Appearance = new GridViewAppearances();
            OptionsBehavior = new GridOptionsBehavior();
            OptionsCustomization = new GridOptionsCustomization();
            OptionsDetail = new GridOptionsDetail();
            OptionsFilter = new GridOptionsFilter();
            OptionsHint = new GridOptionsHint();
            OptionsLayout = new GridOptionsLayout();
            OptionsMenu = new GridOptionsMenu();
            OptionsNavigation = new GridOptionsNavigation();
            OptionsPrint = new GridOptionsPrint();
            OptionsSelection = new GridOptionsSelection();
            OptionsView = new GridOptionsView();
            OptionsView.Changed = ApplyViewOptions;
            GroupSummary = new GridGroupSummaryItemCollection();
            SortInfo = new GridColumnSortInfoCollection(this);
            GroupFormat = "{0}: [#image]{1} {2}";
        }

        public GridViewAppearances Appearance { get; private set; }
        public GridOptionsBehavior OptionsBehavior { get; private set; }
        public GridOptionsCustomization OptionsCustomization { get; private set; }
        public GridOptionsDetail OptionsDetail { get; private set; }
        public GridOptionsFilter OptionsFilter { get; private set; }
        public GridOptionsHint OptionsHint { get; private set; }
        public GridOptionsLayout OptionsLayout { get; private set; }
        public GridOptionsMenu OptionsMenu { get; private set; }
        public GridOptionsNavigation OptionsNavigation { get; private set; }
        public GridOptionsPrint OptionsPrint { get; private set; }
        public GridOptionsSelection OptionsSelection { get; private set; }
        public GridOptionsView OptionsView { get; private set; }
        public GridGroupSummaryItemCollection GroupSummary { get; private set; }
        public GridColumnSortInfoCollection SortInfo { get; private set; }
        public DrawFocusRectStyle FocusRectStyle { get; set; }
        public GroupFooterShowMode GroupFooterShowMode { get; set; }
        public ScrollStyleFlags ScrollStyle { get; set; }
        public ShowButtonModeEnum ShowButtonMode { get; set; }
        public string GroupFormat { get; set; }

        public ScrollVisibility VertScrollVisibility
        {
            get { return _vertScroll; }
            set { _vertScroll = value; ApplyViewOptions(); }
        }
        private ScrollVisibility _vertScroll = ScrollVisibility.Auto;

        public event RowCellCustomDrawEventHandler CustomDrawCell;
        public event ColumnHeaderCustomDrawEventHandler CustomDrawColumnHeader;
        public event FocusedRowChangedEventHandler FocusedRowChanged;
        public event SelectionChangedEventHandler SelectionChanged;
        public event GridMenuEventHandler ShowGridMenu;
        public event DragObjectDropEventHandler DragObjectDrop;
        public event RowEventHandler GroupRowExpanded;
        public event RowEventHandler GroupRowCollapsed;
        public event RowAllowEventHandler GroupRowExpanding;
        public event EventHandler TopRowChanged;
        public event EventHandler ShownEditor;
        public event EventHandler HiddenEditor;

        private GridTable Table { get { return GridControl != null ? GridControl.Table : null; } }

        // ================= wiring to the grid control
        internal override void Attach()
        {
            GridTable table = Table;
            if (table == null || _attached) return;
            _attached = true;
            table.CellPainting += TableCellPainting;
            table.RowPostPaint += TableRowPostPaint;
            table.CellValueNeeded += TableCellValueNeeded;
            table.CurrentCellChanged += TableCurrentCellChanged;
            table.CellMouseDown += TableCellMouseDown;
            table.CellMouseDoubleClick += TableCellMouseDoubleClick;
            table.MouseDown += TableMouseDown;
            table.Click += TableClick;
            table.DoubleClick += TableDoubleClick;
            table.KeyDown += TableKeyDown;
            table.KeyPress += TableKeyPress;
            table.Scroll += TableScroll;
            table.ColumnWidthChanged += TableColumnWidthChanged;
            table.ColumnDisplayIndexChanged += TableColumnDisplayIndexChanged;
            OnDataSourceChanged();
        }

        internal override void Detach()
        {
            GridTable table = Table;
            if (table == null || !_attached) return;
            _attached = false;
            table.CellPainting -= TableCellPainting;
            table.RowPostPaint -= TableRowPostPaint;
            table.CellValueNeeded -= TableCellValueNeeded;
            table.CurrentCellChanged -= TableCurrentCellChanged;
            table.CellMouseDown -= TableCellMouseDown;
            table.CellMouseDoubleClick -= TableCellMouseDoubleClick;
            table.MouseDown -= TableMouseDown;
            table.Click -= TableClick;
            table.DoubleClick -= TableDoubleClick;
            table.KeyDown -= TableKeyDown;
            table.KeyPress -= TableKeyPress;
            table.Scroll -= TableScroll;
            table.ColumnWidthChanged -= TableColumnWidthChanged;
            table.ColumnDisplayIndexChanged -= TableColumnDisplayIndexChanged;
        }

        internal override void OnDataSourceChanged()
        {
            if (_boundList != null) _boundList.ListChanged -= BoundListChanged;
            _boundList = null;
            List = GridControl != null ? GridControl.GetList() : null;
            Properties = List != null ? ListBindingHelper.GetListItemProperties(List) : null;
            _boundList = List as IBindingList;
            if (_boundList != null) _boundList.ListChanged += BoundListChanged;
            if (Columns.Count == 0 && Properties != null) PopulateColumns();
            _focused = GridControl.InvalidRowHandle;
            OnDataChanged(true);
            RaiseDataSourceChanged();
        }

        private void BoundListChanged(object sender, ListChangedEventArgs e)
        {
            if (e.ListChangedType == ListChangedType.PropertyDescriptorAdded || e.ListChangedType == ListChangedType.PropertyDescriptorDeleted
                || e.ListChangedType == ListChangedType.PropertyDescriptorChanged)
                Properties = ListBindingHelper.GetListItemProperties(List);
            OnDataChanged(e.ListChangedType != ListChangedType.ItemChanged);
        }

        // ================= rows
        internal override void OnDataChanged(bool resetSelection)
        {
            if (_dataUpdateCount > 0) return;
            int prevFocused = _focused;
            object focusedGroup = IsGroupRow(_focused) ? _groups[-1 - _focused].Value : null;
            BuildRows();
            if (resetSelection && _selection.Count > 0)
            {
                _selection.Clear();
                RaiseSelectionChanged(CollectionChangeAction.Refresh, GridControl.InvalidRowHandle);
            }
            if (focusedGroup != null)
            {
                int index = _groups.FindIndex(g => Equals(g.Value, focusedGroup));
                _focused = index >= 0 ? -1 - index : _focused;
            }
            if (_focused != GridControl.AutoFilterRowHandle && !IsValidRowHandle(_focused))
                _focused = _visible.Count > 0 ? _visible[0] : GridControl.InvalidRowHandle;
            if (_focused >= _dataRows.Count) _focused = _dataRows.Count - 1;
            SyncTable();
            if (prevFocused != _focused) RaiseFocusedRowChanged(prevFocused, _focused);
        }

        private void BuildRows()
        {
            _dataRows.Clear();
            _groups.Clear();
            if (List != null)
                for (int i = 0; i < List.Count; i++)
                    if (PassesFilter(i)) _dataRows.Add(i);
            List<GridColumn> sortColumns = new List<GridColumn>();
            foreach (GridColumn column in Columns)
                if (column.GroupIndex >= 0 || column.SortOrder != ColumnSortOrder.None) sortColumns.Add(column);
            sortColumns.Sort((a, b) =>
            {
                int ga = a.GroupIndex < 0 ? int.MaxValue : a.GroupIndex, gb = b.GroupIndex < 0 ? int.MaxValue : b.GroupIndex;
                return ga != gb ? ga.CompareTo(gb) : a.SortStamp.CompareTo(b.SortStamp);
            });
            if (sortColumns.Count > 0)
            {
                List<int> rows = new List<int>(_dataRows);
                Comparison<int> comparison = (x, y) =>
                {
                    foreach (GridColumn column in sortColumns)
                    {
                        int result = CompareValues(GetListValue(x, column.FieldName), GetListValue(y, column.FieldName));
                        if (result != 0) return column.SortOrder == ColumnSortOrder.Descending ? -result : result;
                    }
                    return x.CompareTo(y);
                };
                rows.Sort(comparison);
                _dataRows.Clear();
                _dataRows.AddRange(rows);
            }
            GridColumn groupColumn = GroupColumn;
            if (groupColumn != null)
            {
                for (int handle = 0; handle < _dataRows.Count; handle++)
                {
                    object value = GetListValue(_dataRows[handle], groupColumn.FieldName);
                    if (_groups.Count == 0 || !Equals(_groups[_groups.Count - 1].Value, value))
                        _groups.Add(new GroupInfo { Value = value, First = handle });
                    _groups[_groups.Count - 1].Count++;
                }
            }
            BuildVisible();
        }

        private void BuildVisible()
        {
            _visible.Clear();
            if (_groups.Count == 0)
            {
                for (int handle = 0; handle < _dataRows.Count; handle++) _visible.Add(handle);
                return;
            }
            for (int g = 0; g < _groups.Count; g++)
            {
                _visible.Add(-1 - g);
                if (_expanded.Contains(_groups[g].Value ?? DBNull.Value))
                    for (int i = 0; i < _groups[g].Count; i++) _visible.Add(_groups[g].First + i);
            }
        }

        private static int CompareValues(object a, object b)
        {
            bool na = a == null || a is DBNull, nb = b == null || b is DBNull;
            if (na || nb) return na == nb ? 0 : (na ? -1 : 1);
            if (a is string && b is string) return string.Compare((string)a, (string)b, StringComparison.CurrentCulture);
            try { return Comparer.Default.Compare(a, b); }
            catch (ArgumentException) { return string.Compare(Convert.ToString(a), Convert.ToString(b), StringComparison.CurrentCulture); }
        }

        private GridColumn GroupColumn
        {
            get
            {
                GridColumn result = null;
                foreach (GridColumn column in Columns)
                    if (column.GroupIndex >= 0 && (result == null || column.GroupIndex < result.GroupIndex)) result = column;
                return result;
            }
        }

        internal int PendingGroupCount { get; private set; }

        public int GroupCount
        {
            get { int count = 0; foreach (GridColumn column in Columns) if (column.GroupIndex >= 0) count++; return count; }
            set { PendingGroupCount = value; }
        }

        internal override void OnColumnsChanged() { if (_dataUpdateCount == 0) { BuildRows(); SyncTable(); } }
        internal override void OnSortChanged() { OnDataChanged(false); }

        public int RowCount { get { return _visible.Count; } }
        public int DataRowCount { get { return _dataRows.Count; } }

        public bool IsDataRow(int rowHandle) { return rowHandle >= 0 && rowHandle < _dataRows.Count; }
        public bool IsGroupRow(int rowHandle) { return rowHandle < 0 && rowHandle >= -_groups.Count; }
        public bool IsValidRowHandle(int rowHandle) { return IsDataRow(rowHandle) || IsGroupRow(rowHandle); }

        public int GetVisibleRowHandle(int rowVisibleIndex)
        {
            return rowVisibleIndex >= 0 && rowVisibleIndex < _visible.Count ? _visible[rowVisibleIndex] : GridControl.InvalidRowHandle;
        }

        /// <summary>Row handle of the data source row at dataSourceIndex.</summary>
        public int GetRowHandle(int dataSourceIndex)
        {
            int handle = _dataRows.IndexOf(dataSourceIndex);
            return handle >= 0 ? handle : GridControl.InvalidRowHandle;
        }

        public int GetDataSourceRowIndex(int rowHandle) { return IsDataRow(rowHandle) ? _dataRows[rowHandle] : -1; }

        public object GetRowCellValue(int rowHandle, string fieldName)
        {
            if (IsGroupRow(rowHandle))
            {
                GridColumn group = GroupColumn;
                return group != null && group.FieldName == fieldName ? _groups[-1 - rowHandle].Value : null;
            }
            return IsDataRow(rowHandle) ? GetListValue(_dataRows[rowHandle], fieldName) : null;
        }

        public object GetRowCellValue(int rowHandle, GridColumn column)
        {
            return column == null ? null : GetRowCellValue(rowHandle, column.FieldName);
        }

        public object GetFocusedRowCellValue(string fieldName) { return GetRowCellValue(_focused, fieldName); }
        public object GetFocusedRowCellValue(GridColumn column) { return GetRowCellValue(_focused, column); }

        public void SetRowCellValue(int rowHandle, string fieldName, object value)
        {
            if (IsDataRow(rowHandle)) SetListValue(_dataRows[rowHandle], fieldName, value);
            if (Table != null) Table.Invalidate();
        }

        public void SetRowCellValue(int rowHandle, GridColumn column, object value) { SetRowCellValue(rowHandle, column.FieldName, value); }

        public DataRow GetDataRow(int rowHandle)
        {
            if (!IsDataRow(rowHandle)) return null;
            object item = List[_dataRows[rowHandle]];
            DataRowView view = item as DataRowView;
            return view != null ? view.Row : item as DataRow;
        }

        /// <summary>First data row from startRowHandle on whose column value equals value.</summary>
        public int LocateByValue(int startRowHandle, GridColumn column, object value)
        {
            for (int handle = Math.Max(0, startRowHandle); handle < _dataRows.Count; handle++)
                if (Equals(GetRowCellValue(handle, column), value)) return handle;
            return GridControl.InvalidRowHandle;
        }

        // ================= groups
        public object GetGroupRowValue(int rowHandle) { return IsGroupRow(rowHandle) ? _groups[-1 - rowHandle].Value : null; }
        public int GetChildRowCount(int rowHandle) { return IsGroupRow(rowHandle) ? _groups[-1 - rowHandle].Count : 0; }

        public int GetChildRowHandle(int rowHandle, int index)
        {
            return IsGroupRow(rowHandle) && index >= 0 && index < _groups[-1 - rowHandle].Count ? _groups[-1 - rowHandle].First + index : GridControl.InvalidRowHandle;
        }

        public int GetParentRowHandle(int rowHandle)
        {
            if (!IsDataRow(rowHandle)) return GridControl.InvalidRowHandle;
            for (int g = 0; g < _groups.Count; g++)
                if (rowHandle >= _groups[g].First && rowHandle < _groups[g].First + _groups[g].Count) return -1 - g;
            return GridControl.InvalidRowHandle;
        }

        public bool GetRowExpanded(int rowHandle)
        {
            return IsGroupRow(rowHandle) && _expanded.Contains(_groups[-1 - rowHandle].Value ?? DBNull.Value);
        }

        public void ExpandGroupRow(int rowHandle) { SetExpanded(rowHandle, true); }
        public void CollapseGroupRow(int rowHandle) { SetExpanded(rowHandle, false); }

        private void SetExpanded(int rowHandle, bool expand)
        {
            if (!IsGroupRow(rowHandle) || GetRowExpanded(rowHandle) == expand) return;
            if (expand && GroupRowExpanding != null)
            {
                RowAllowEventArgs allow = new RowAllowEventArgs(rowHandle, true);
                GroupRowExpanding(this, allow);
                if (!allow.Allow) return;
            }
            object key = _groups[-1 - rowHandle].Value ?? DBNull.Value;
            if (expand) _expanded.Add(key); else _expanded.Remove(key);
            if (!expand && IsDataRow(_focused) && GetParentRowHandle(_focused) == rowHandle) FocusedRowHandle = rowHandle;
            BuildVisible();
            SyncTable();
            RowEventHandler handler = expand ? GroupRowExpanded : GroupRowCollapsed;
            if (handler != null) handler(this, new RowEventArgs(rowHandle));
        }

        public void ExpandAllGroups()
        {
            if (GroupRowExpanding != null)
            {
                RowAllowEventArgs allow = new RowAllowEventArgs(GridControl.InvalidRowHandle, true);
                GroupRowExpanding(this, allow);
                if (!allow.Allow) return;
            }
            foreach (GroupInfo group in _groups) _expanded.Add(group.Value ?? DBNull.Value);
            BuildVisible();
            SyncTable();
            if (GroupRowExpanded != null) GroupRowExpanded(this, new RowEventArgs(GridControl.InvalidRowHandle));
        }

        public void CollapseAllGroups()
        {
            _expanded.Clear();
            if (IsDataRow(_focused)) FocusedRowHandle = GetParentRowHandle(_focused);
            BuildVisible();
            SyncTable();
            if (GroupRowCollapsed != null) GroupRowCollapsed(this, new RowEventArgs(GridControl.InvalidRowHandle));
        }

        // ================= focus
        public int FocusedRowHandle
        {
            get { return _focused; }
            set
            {
                if (value != GridControl.AutoFilterRowHandle && !IsValidRowHandle(value)) value = GridControl.InvalidRowHandle;
                if (IsDataRow(value))
                {
                    int parent = GetParentRowHandle(value);
                    if (parent != GridControl.InvalidRowHandle && !GetRowExpanded(parent)) SetExpanded(parent, true);
                }
                if (value == _focused) return;
                int prev = _focused;
                _focused = value;
                if (!OptionsSelection.MultiSelect) _selection.Clear();
                SyncCurrentRow();
                RaiseFocusedRowChanged(prev, value);
                if (!OptionsSelection.MultiSelect) RaiseSelectionChanged(CollectionChangeAction.Refresh, value);
            }
        }

        public GridColumn FocusedColumn
        {
            get { return _focusedColumn; }
            set { _focusedColumn = value; }
        }

        public ColumnViewVisibleColumns VisibleColumns { get { return new ColumnViewVisibleColumns(ShownColumns()); } }

        public void MoveNext() { Move(1); }
        public void MovePrev() { Move(-1); }

        private void Move(int delta)
        {
            int index = _visible.IndexOf(_focused) + delta;
            if (index >= 0 && index < _visible.Count) FocusedRowHandle = _visible[index];
        }

        public int TopRowIndex
        {
            get { return Table != null && Table.RowCount > 0 ? Math.Max(0, Table.FirstDisplayedScrollingRowIndex) : 0; }
            set
            {
                if (Table == null || Table.RowCount == 0) return;
                Table.FirstDisplayedScrollingRowIndex = Math.Max(0, Math.Min(value, Table.RowCount - 1));
                if (TopRowChanged != null) TopRowChanged(this, EventArgs.Empty);
            }
        }

        /// <summary>Number of rows one page shows (read by touch pads through reflection).</summary>
        internal int ScrollPageSize { get { return Table != null ? Math.Max(1, Table.DisplayedRowCount(false)) : 1; } }

        public void MakeRowVisible(int rowHandle, bool invalidate)
        {
            int index = _visible.IndexOf(rowHandle);
            if (Table == null || index < 0) return;
            int first = Math.Max(0, Table.FirstDisplayedScrollingRowIndex), shown = Table.DisplayedRowCount(false);
            if (index < first || index >= first + shown) TopRowIndex = index < first ? index : index - shown + 1;
            if (invalidate) Table.Invalidate();
        }

        // ================= selection
        public int SelectedRowsCount { get { return GetSelectedRows().Length; } }

        public int[] GetSelectedRows()
        {
            if (!OptionsSelection.MultiSelect)
                return IsValidRowHandle(_focused) ? new[] { _focused } : new int[0];
            List<int> rows = new List<int>(_selection);
            rows.Sort((a, b) => OrderOf(a).CompareTo(OrderOf(b)));
            return rows.ToArray();
        }

        private int OrderOf(int handle)
        {
            return IsGroupRow(handle) ? (_groups[-1 - handle].First * 2 - 1) : handle * 2;
        }

        public bool IsRowSelected(int rowHandle)
        {
            return OptionsSelection.MultiSelect ? _selection.Contains(rowHandle) : rowHandle == _focused && IsValidRowHandle(rowHandle);
        }

        public void SelectRow(int rowHandle)
        {
            if (!OptionsSelection.MultiSelect || !IsValidRowHandle(rowHandle) || !_selection.Add(rowHandle)) return;
            RaiseSelectionChanged(CollectionChangeAction.Add, rowHandle);
        }

        public void UnselectRow(int rowHandle)
        {
            if (!_selection.Remove(rowHandle)) return;
            RaiseSelectionChanged(CollectionChangeAction.Remove, rowHandle);
        }

        public void ClearSelection()
        {
            if (_selection.Count == 0) return;
            _selection.Clear();
            RaiseSelectionChanged(CollectionChangeAction.Refresh, GridControl.InvalidRowHandle);
        }

        public void BeginSelection() { _selectionCount++; }

        public void EndSelection()
        {
            if (_selectionCount > 0 && --_selectionCount == 0 && _selectionChanged)
                RaiseSelectionChanged(CollectionChangeAction.Refresh, GridControl.InvalidRowHandle);
        }

        private void RaiseSelectionChanged(CollectionChangeAction action, int rowHandle)
        {
            if (Table != null) Table.Invalidate();
            if (_selectionCount > 0) { _selectionChanged = true; return; }
            _selectionChanged = false;
            if (SelectionChanged != null) SelectionChanged(this, new SelectionChangedEventArgs(action, rowHandle));
        }

        private void RaiseFocusedRowChanged(int prev, int focused)
        {
            if (Table != null) Table.Invalidate();
            if (FocusedRowChanged != null) FocusedRowChanged(this, new FocusedRowChangedEventArgs(prev, focused));
        }

        // ================= updates
        public void BeginUpdate() { if (_updateCount++ == 0 && Table != null) Table.SuspendLayout(); }
        public void EndUpdate()
        {
            if (_updateCount > 0 && --_updateCount == 0 && Table != null) { Table.ResumeLayout(); Table.Invalidate(); }
        }

        public void BeginDataUpdate() { _dataUpdateCount++; }
        public void EndDataUpdate() { if (_dataUpdateCount > 0 && --_dataUpdateCount == 0) OnDataChanged(false); }

        public void RefreshData() { OnDataChanged(false); }
        public void RefreshRow(int rowHandle) { DoInternalLayout(); if (Table != null) Table.Invalidate(); }

        protected void DoInternalLayout()
        {
            foreach (KeyValuePair<GridColumn, BaseEdit> pair in _filterEditors)
                if (!pair.Value.ContainsFocus) pair.Value.EditValue = GetFilterRowValue(pair.Key);
            LayoutFilterRow();
        }

        /// <summary>Height of data rows; -1 for the default.</summary>
        public int RowHeight
        {
            get { return _rowHeight; }
            set { _rowHeight = value; SyncTable(); }
        }

        /// <summary>Height of group rows; -1 for the data row height.</summary>
        public int GroupRowHeight
        {
            get { return _groupRowHeight; }
            set { _groupRowHeight = value; SyncTable(); }
        }

        /// <summary>Height of the column headers; -1 for the default.</summary>
        public int ColumnPanelRowHeight
        {
            get { return _columnPanelRowHeight; }
            set { _columnPanelRowHeight = value; ApplyViewOptions(); }
        }

        private int DataRowHeight { get { return _rowHeight > 0 ? _rowHeight : (GridControl != null ? GridControl.Font.Height + 7 : 22); } }

        // ================= editors (auto-filter row)
        public BaseEdit ActiveEditor { get; private set; }
        public bool IsEditing { get { return ActiveEditor != null; } }
        public bool IsSizingState { get { return Table != null && Table.Cursor == Cursors.SizeWE; } }

        /// <summary>Opens the editor of the focused cell: in the auto-filter row, that column's
        /// filter editor.</summary>
        public void ShowEditor()
        {
            BaseEdit editor;
            if (_focused == GridControl.AutoFilterRowHandle && _focusedColumn != null && _filterEditors.TryGetValue(_focusedColumn, out editor))
                editor.Focus();
        }

        public void HideEditor()
        {
            if (ActiveEditor != null && Table != null) Table.Focus();
        }

        protected virtual RepositoryItem GetFilterRowRepositoryItem(GridColumn column, RepositoryItem current)
        {
            return current ?? column.RealColumnEdit;
        }

        /// <summary>Places one filter editor per shown column above the headers.</summary>
        internal void LayoutFilterRow()
        {
            GridControl grid = GridControl;
            if (grid == null) return;
            bool show = OptionsView.ShowAutoFilterRow;
            int height = show ? DataRowHeight : 0;
            if (grid.Padding.Top != height) grid.Padding = new Padding(0, height, 0, 0);
            List<GridColumn> shown = show ? ShownColumns() : new List<GridColumn>();
            // Removing an editor moves the focus, which can lay the row out again and remove others.
            foreach (GridColumn column in new List<GridColumn>(_filterEditors.Keys))
            {
                BaseEdit old;
                if (_filterEditors.TryGetValue(column, out old) && (!shown.Contains(column) || GetFilterRowRepositoryItem(column, column.ColumnEdit) != old.Properties))
                {
                    _filterEditors.Remove(column);
                    if (old == ActiveEditor) ActiveEditor = null;
                    grid.Controls.Remove(old);
                    old.Dispose();
                }
            }
            for (int i = 0; i < shown.Count; i++)
            {
                GridColumn column = shown[i];
                BaseEdit editor;
                if (!_filterEditors.TryGetValue(column, out editor))
                {
                    if (!column.OptionsFilter.AllowAutoFilter) continue;
                    editor = GetFilterRowRepositoryItem(column, column.ColumnEdit).CreateEditor();
                    editor.EditValue = GetFilterRowValue(column);
                    GridColumn owner = column;
                    editor.Enter += (s, e) => OnFilterEditorEnter(owner, (BaseEdit)s);
                    editor.Leave += (s, e) => OnFilterEditorLeave((BaseEdit)s);
                    editor.EditValueChanged += (s, e) => ApplyFilterFromEditor(owner, ((BaseEdit)s).EditValue);
                    _filterEditors[column] = editor;
                    grid.Controls.Add(editor);
                }
                Rectangle cell = grid.Table.GetColumnDisplayRectangle(i, false);
                editor.Visible = cell.Width > 0;
                editor.Bounds = new Rectangle(grid.Table.Left + cell.X, 0, cell.Width, height);
            }
        }

        private void OnFilterEditorEnter(GridColumn column, BaseEdit editor)
        {
            _focusedColumn = column;
            if (_focused != GridControl.AutoFilterRowHandle)
            {
                int prev = _focused;
                _focused = GridControl.AutoFilterRowHandle;
                RaiseFocusedRowChanged(prev, _focused);
            }
            ActiveEditor = editor;
            if (ShownEditor != null) ShownEditor(this, EventArgs.Empty);
        }

        private void OnFilterEditorLeave(BaseEdit editor)
        {
            if (ActiveEditor != editor) return;
            ActiveEditor = null;
            if (HiddenEditor != null) HiddenEditor(this, EventArgs.Empty);
        }

        // ================= hit test
        public GridHitInfo CalcHitInfo(int x, int y) { return CalcHitInfo(new Point(x, y)); }

        /// <summary>What lies at pt, given in grid control client coordinates.</summary>
        public GridHitInfo CalcHitInfo(Point pt)
        {
            GridHitInfo info = new GridHitInfo();
            GridTable table = Table;
            if (table == null) return info;
            if (pt.Y < table.Top)
            {
                info.HitTest = GridHitTest.RowCell;
                info.RowHandle = GridControl.AutoFilterRowHandle;
                foreach (KeyValuePair<GridColumn, BaseEdit> pair in _filterEditors)
                    if (pair.Value.Bounds.Contains(pt)) info.Column = pair.Key;
                return info;
            }
            DataGridView.HitTestInfo hit = table.HitTest(pt.X - table.Left, pt.Y - table.Top);
            switch (hit.Type)
            {
                case DataGridViewHitTestType.ColumnHeader:
                    info.HitTest = hit.ColumnIndex >= 0 && Cursor.Current != Cursors.SizeWE ? GridHitTest.Column : GridHitTest.ColumnEdge;
                    info.Column = hit.ColumnIndex >= 0 && hit.ColumnIndex < _shown.Count ? _shown[hit.ColumnIndex] : null;
                    break;
                case DataGridViewHitTestType.Cell:
                    info.RowHandle = _visible[hit.RowIndex];
                    info.HitTest = IsGroupRow(info.RowHandle) ? GridHitTest.Row : GridHitTest.RowCell;
                    info.Column = hit.ColumnIndex < _shown.Count ? _shown[hit.ColumnIndex] : null;
                    break;
                case DataGridViewHitTestType.RowHeader:
                    info.RowHandle = _visible[hit.RowIndex];
                    info.HitTest = GridHitTest.RowIndicator;
                    break;
                default:
                    info.HitTest = GridHitTest.EmptyRow;
                    break;
            }
            return info;
        }

        // ================= table synchronisation
        private List<GridColumn> ShownColumns()
        {
            List<GridColumn> shown = new List<GridColumn>();
            foreach (GridColumn column in Columns) if (column.Visible && column.GroupIndex < 0) shown.Add(column);
            shown.Sort((a, b) => a.VisibleIndex != b.VisibleIndex ? a.VisibleIndex.CompareTo(b.VisibleIndex) : Columns.IndexOf(a).CompareTo(Columns.IndexOf(b)));
            return shown;
        }

        private void ApplyViewOptions()
        {
            GridTable table = Table;
            if (table == null) return;
            table.ColumnHeadersVisible = OptionsView.ShowColumnHeaders;
            table.RowHeadersVisible = OptionsView.ShowIndicator;
            table.CellBorderStyle = OptionsView.ShowHorzLines && OptionsView.ShowVertLines ? DataGridViewCellBorderStyle.Single
                : OptionsView.ShowHorzLines ? DataGridViewCellBorderStyle.SingleHorizontal
                : OptionsView.ShowVertLines ? DataGridViewCellBorderStyle.SingleVertical : DataGridViewCellBorderStyle.None;
            table.ScrollBars = _vertScroll == ScrollVisibility.Never ? ScrollBars.Horizontal : ScrollBars.Both;
            table.ColumnHeadersHeight = _columnPanelRowHeight > 0 ? _columnPanelRowHeight : DataRowHeight;
            table.AllowUserToResizeColumns = OptionsCustomization.AllowColumnResizing;
            LayoutFilterRow();
        }

        private void SyncTable()
        {
            GridTable table = Table;
            if (table == null) return;
            _syncing = true;
            try
            {
                List<GridColumn> shown = ShownColumns();
                bool same = shown.Count == _shown.Count && table.Columns.Count == shown.Count;
                for (int i = 0; same && i < shown.Count; i++) same = shown[i] == _shown[i];
                if (!same)
                {
                    table.RowCount = 0;
                    table.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None;
                    table.Columns.Clear();
                    _shown.Clear();
                    _shown.AddRange(shown);
                    foreach (GridColumn column in shown)
                    {
                        DataGridViewTextBoxColumn tableColumn = new DataGridViewTextBoxColumn();
                        tableColumn.SortMode = DataGridViewColumnSortMode.NotSortable;
                            table.Columns.Add(tableColumn);
                    }
                }
                table.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
                table.AllowUserToOrderColumns = OptionsCustomization.AllowColumnMoving;
                for (int i = 0; i < _shown.Count; i++)
                {
                    GridColumn column = _shown[i];
                    DataGridViewColumn tableColumn = table.Columns[i];
                    tableColumn.HeaderText = column.OptionsColumn.ShowCaption ? column.Caption : string.Empty;
                    tableColumn.Resizable = column.OptionsColumn.AllowSize && !column.OptionsColumn.FixedWidth ? DataGridViewTriState.True : DataGridViewTriState.False;
                    tableColumn.AutoSizeMode = column.OptionsColumn.FixedWidth ? DataGridViewAutoSizeColumnMode.None : DataGridViewAutoSizeColumnMode.Fill;
                    tableColumn.MinimumWidth = Math.Max(2, column.MinWidth);
                    tableColumn.FillWeight = Math.Max(1, column.Width);
                    tableColumn.Width = Math.Max(tableColumn.MinimumWidth, column.Width);
                }
                table.RowTemplate.Height = DataRowHeight;
                table.RowCount = table.Columns.Count > 0 ? _visible.Count : 0;
                for (int i = 0; i < table.RowCount; i++)
                {
                    int height = IsGroupRow(_visible[i]) && _groupRowHeight > 0 ? _groupRowHeight : DataRowHeight;
                    if (table.Rows.SharedRow(i).Height != height) table.Rows[i].Height = height;
                }
                SyncCurrentRow();
                table.Invalidate();
            }
            finally { _syncing = false; }
            ApplyViewOptions();
        }

        private void SyncCurrentRow()
        {
            GridTable table = Table;
            if (table == null || table.Columns.Count == 0) return;
            int index = _visible.IndexOf(_focused);
            bool syncing = _syncing;
            _syncing = true;
            try
            {
                if (index < 0) table.CurrentCell = null;
                else if (table.CurrentCell == null || table.CurrentCell.RowIndex != index)
                {
                    int column = table.CurrentCell != null ? table.CurrentCell.ColumnIndex : 0;
                    if (table.Columns[column].Visible) table.CurrentCell = table.Rows[index].Cells[column];
                }
            }
            finally { _syncing = syncing; }
            table.Invalidate();
        }

        // ================= table events
        private void TableCurrentCellChanged(object sender, EventArgs e)
        {
            if (_syncing || Table.CurrentCell == null) return;
            int handle = _visible[Table.CurrentCell.RowIndex];
            if (Table.CurrentCell.ColumnIndex < _shown.Count) _focusedColumn = _shown[Table.CurrentCell.ColumnIndex];
            int prev = _focused;
            if (OptionsSelection.MultiSelect)
            {
                Keys modifiers = Control.ModifierKeys;
                if ((modifiers & Keys.Shift) == Keys.Shift && _visible.Contains(prev))
                {
                    _selection.Clear();
                    int a = _visible.IndexOf(prev), b = Table.CurrentCell.RowIndex;
                    for (int i = Math.Min(a, b); i <= Math.Max(a, b); i++) _selection.Add(_visible[i]);
                }
                else if ((modifiers & Keys.Control) == Keys.Control)
                {
                    if (!_selection.Remove(handle)) _selection.Add(handle);
                }
                else
                {
                    _selection.Clear();
                    _selection.Add(handle);
                }
            }
            _focused = handle;
            if (prev != handle) RaiseFocusedRowChanged(prev, handle);
            RaiseSelectionChanged(CollectionChangeAction.Refresh, handle);
        }

        private void TableCellMouseDown(object sender, DataGridViewCellMouseEventArgs e)
        {
            if (e.Button != MouseButtons.Left) return;
            if (e.RowIndex < 0 && e.ColumnIndex >= 0 && e.ColumnIndex < _shown.Count)
            {
                SortByHeader(_shown[e.ColumnIndex]);
                return;
            }
            if (e.RowIndex < 0) return;
            int handle = _visible[e.RowIndex];
            if (IsGroupRow(handle) && e.ColumnIndex == 0 && e.X < 16)
            {
                SetExpanded(handle, !GetRowExpanded(handle));
                return;
            }
            // A click on the current row gives no CurrentCellChanged: select it alone here, or toggle
            // it with Ctrl.
            if (OptionsSelection.MultiSelect && handle == _focused && (Control.ModifierKeys & Keys.Shift) != Keys.Shift)
            {
                if ((Control.ModifierKeys & Keys.Control) != Keys.Control) _selection.Clear();
                else if (_selection.Remove(handle)) { RaiseSelectionChanged(CollectionChangeAction.Refresh, handle); return; }
                _selection.Add(handle);
                RaiseSelectionChanged(CollectionChangeAction.Refresh, handle);
            }
        }

        /// <summary>Header click: ascending, then descending; other sorts cleared unless Ctrl.</summary>
        private void SortByHeader(GridColumn column)
        {
            if (!OptionsCustomization.AllowSort || column.OptionsColumn.AllowSort == DefaultBoolean.False || IsSizingState) return;
            ColumnSortOrder order = column.SortOrder == ColumnSortOrder.Ascending ? ColumnSortOrder.Descending : ColumnSortOrder.Ascending;
            _dataUpdateCount++;
            if ((Control.ModifierKeys & Keys.Control) != Keys.Control)
                foreach (GridColumn other in Columns)
                    if (other != column && other.GroupIndex < 0 && other.SortOrder != ColumnSortOrder.None) other.SortOrder = ColumnSortOrder.None;
            column.SortOrder = order;
            EndDataUpdate();
        }

        private void TableCellMouseDoubleClick(object sender, DataGridViewCellMouseEventArgs e)
        {
            if (e.RowIndex >= 0 && IsGroupRow(_visible[e.RowIndex]) && e.X >= 16)
                SetExpanded(_visible[e.RowIndex], !GetRowExpanded(_visible[e.RowIndex]));
        }

        private void TableMouseDown(object sender, MouseEventArgs e)
        {
            GridControl grid = GridControl;
            MouseEventArgs args = new MouseEventArgs(e.Button, e.Clicks, e.X + Table.Left, e.Y + Table.Top, e.Delta);
            RaiseMouseDown(args);
            if (e.Button != MouseButtons.Right) return;
            GridMenuEventArgs menu = new GridMenuEventArgs(CalcHitInfo(args.Location));
            if (ShowGridMenu != null) ShowGridMenu(this, menu);
            if (!menu.Allow) return;
            if (grid.ContextMenuStrip != null) grid.ContextMenuStrip.Show(grid, args.Location);
            else if (grid.ContextMenu != null) grid.ContextMenu.Show(grid, args.Location);
        }

        private void TableClick(object sender, EventArgs e) { RaiseClick(); }
        private void TableDoubleClick(object sender, EventArgs e) { RaiseDoubleClick(); }
        private void TableKeyPress(object sender, KeyPressEventArgs e) { RaiseKeyPress(e); }

        private void TableKeyDown(object sender, KeyEventArgs e)
        {
            RaiseKeyDown(e);
            if (e.Handled) return;
            if (IsGroupRow(_focused) && (e.KeyCode == Keys.Right || e.KeyCode == Keys.Add || e.KeyCode == Keys.Left || e.KeyCode == Keys.Subtract))
            {
                SetExpanded(_focused, e.KeyCode == Keys.Right || e.KeyCode == Keys.Add);
                e.Handled = true;
            }
        }

        private void TableScroll(object sender, ScrollEventArgs e)
        {
            if (e.ScrollOrientation == ScrollOrientation.HorizontalScroll) LayoutFilterRow();
            else if (TopRowChanged != null) TopRowChanged(this, EventArgs.Empty);
        }

        private void TableColumnWidthChanged(object sender, DataGridViewColumnEventArgs e)
        {
            LayoutFilterRow();
        }

        private void TableColumnDisplayIndexChanged(object sender, DataGridViewColumnEventArgs e)
        {
            if (_syncing || e.Column.Index >= _shown.Count) return;
            GridColumn column = _shown[e.Column.Index];
            column.VisibleIndex = e.Column.DisplayIndex;
            LayoutFilterRow();
            if (DragObjectDrop != null) DragObjectDrop(this, new DragObjectDropEventArgs(column, false));
        }

        private void TableCellValueNeeded(object sender, DataGridViewCellValueEventArgs e)
        {
            if (e.RowIndex >= _visible.Count || e.ColumnIndex >= _shown.Count) return;
            int handle = _visible[e.RowIndex];
            if (IsDataRow(handle))
                e.Value = GetDisplayText(_shown[e.ColumnIndex], GetRowCellValue(handle, _shown[e.ColumnIndex]), _dataRows[handle]);
        }

        private void TableCellPainting(object sender, DataGridViewCellPaintingEventArgs e)
        {
            if (e.ColumnIndex < 0 || e.ColumnIndex >= _shown.Count) return;
            GridColumn column = _shown[e.ColumnIndex];
            if (e.RowIndex < 0)
            {
                PaintHeader(e, column);
                return;
            }
            if (e.RowIndex >= _visible.Count) return;
            int handle = _visible[e.RowIndex];
            if (IsGroupRow(handle))
            {
                Color back = Appearance.GroupRow.BackColor.IsEmpty ? SystemColors.Control : Appearance.GroupRow.BackColor;
                if (IsRowSelected(handle)) back = SystemColors.Highlight;
                using (SolidBrush brush = new SolidBrush(back)) e.Graphics.FillRectangle(brush, e.CellBounds);
                e.Handled = true;
                return;
            }
            AppearanceObject appearance = new AppearanceObject();
            Appearance.Row.ApplyTo(appearance);
            if (OptionsView.EnableAppearanceEvenRow && handle % 2 == 1) Appearance.EvenRow.ApplyTo(appearance);
            column.AppearanceCell.ApplyTo(appearance);
            if (IsRowSelected(handle) || (handle == _focused && FocusRectStyle != DrawFocusRectStyle.None))
            {
                appearance.BackColor = SystemColors.Highlight;
                appearance.ForeColor = SystemColors.HighlightText;
                Appearance.SelectedRow.ApplyTo(appearance);
            }
            object value = GetRowCellValue(handle, column);
            RowCellCustomDrawEventArgs args = new RowCellCustomDrawEventArgs(e.Graphics, e.CellBounds, appearance, handle, column, value,
                GetDisplayText(column, value, _dataRows[handle]));
            if (CustomDrawCell != null) CustomDrawCell(this, args);
            if (!args.Handled) DrawCell(args, e);
            e.Handled = true;
        }

        private void DrawCell(RowCellCustomDrawEventArgs args, DataGridViewCellPaintingEventArgs e)
        {
            Graphics g = args.Graphics;
            Rectangle r = args.Bounds;
            Color back = args.Appearance.BackColor;
            if (back.IsEmpty || back.A == 0) back = Table.BackgroundColor;
            using (SolidBrush brush = new SolidBrush(back)) g.FillRectangle(brush, r);
            Image image = args.CellValue as Image;
            Rectangle content = Rectangle.Inflate(r, -2, 0);
            if (image != null)
            {
                HorzAlignment h = args.Appearance.TextOptions.HAlignment;
                int x = h == HorzAlignment.Far ? content.Right - image.Width : h == HorzAlignment.Near ? content.X : content.X + (content.Width - image.Width) / 2;
                g.DrawImage(image, x, r.Y + (r.Height - image.Height) / 2, image.Width, image.Height);
            }
            else
            {
                HorzAlignment defaultH = args.Column.ColumnType != null && IsNumeric(args.Column.ColumnType) ? HorzAlignment.Far : HorzAlignment.Near;
                if (args.Appearance.TextOptions.HAlignment == HorzAlignment.Default && defaultH == HorzAlignment.Far)
                    args.Appearance.TextOptions.HAlignment = HorzAlignment.Far;
                args.Column.RealColumnEdit.DrawValue(g, content, args.CellValue, args.DisplayText, args.Appearance);
            }
            Color line = Appearance.HorzLine.BorderColor.IsEmpty ? SystemColors.ControlLight : Appearance.HorzLine.BorderColor;
            using (Pen pen = new Pen(line))
            {
                if (OptionsView.ShowHorzLines) g.DrawLine(pen, r.Left, r.Bottom - 1, r.Right - 1, r.Bottom - 1);
                if (OptionsView.ShowVertLines) g.DrawLine(pen, r.Right - 1, r.Top, r.Right - 1, r.Bottom - 1);
            }
        }

        private static bool IsNumeric(Type type)
        {
            return type == typeof(int) || type == typeof(short) || type == typeof(long) || type == typeof(decimal) || type == typeof(double) || type == typeof(float);
        }

        private void PaintHeader(DataGridViewCellPaintingEventArgs e, GridColumn column)
        {
            HeaderObjectInfoArgs info = new HeaderObjectInfoArgs();
            info.Graphics = e.Graphics;
            info.Cache = new GraphicsCache(e.Graphics);
            info.Bounds = e.CellBounds;
            info.Caption = column.OptionsColumn.ShowCaption ? column.Caption : string.Empty;
            Appearance.HeaderPanel.ApplyTo(info.Appearance);
            column.AppearanceHeader.ApplyTo(info.Appearance);
            Rectangle caption = Rectangle.Inflate(e.CellBounds, -4, 0);
            if (column.SortOrder != ColumnSortOrder.None)
            {
                Rectangle sort = new Rectangle(e.CellBounds.Right - 16, e.CellBounds.Y, 12, e.CellBounds.Height);
                info.InnerElements.Add(new SortedShapeObjectPainter(), new SortedShapeObjectInfoArgs { Ascending = column.SortOrder == ColumnSortOrder.Ascending, Bounds = sort });
                caption.Width -= 16;
            }
            info.CaptionRect = caption;
            HeaderObjectPainter painter = new HeaderObjectPainter();
            ColumnHeaderCustomDrawEventArgs args = new ColumnHeaderCustomDrawEventArgs(e.Graphics, column, info, painter);
            if (CustomDrawColumnHeader != null) CustomDrawColumnHeader(this, args);
            if (!args.Handled) painter.DrawObject(info);
            e.Handled = true;
        }

        /// <summary>The text of a group row: GroupFormat with the group column's caption, its value's
        /// display text and the group summaries' texts.</summary>
        public string GetGroupRowDisplayText(int rowHandle)
        {
            if (!IsGroupRow(rowHandle)) return string.Empty;
            GroupInfo group = _groups[-1 - rowHandle];
            GridColumn column = GroupColumn;
            List<object> values = new List<object>();
            List<string> summaries = new List<string>();
            foreach (GridSummaryItem item in GroupSummary)
            {
                values.Clear();
                for (int i = 0; i < group.Count; i++) values.Add(GetListValue(_dataRows[group.First + i], item.FieldName));
                string text = GetSummaryDisplayText(item, values, _dataRows[group.First]);
                if (text.Length > 0) summaries.Add(text);
            }
            string valueText = column != null ? GetDisplayText(column, group.Value, _dataRows[group.First]) : Convert.ToString(group.Value);
            return string.Format((GroupFormat ?? "{1}").Replace("[#image]", string.Empty), column != null ? column.Caption : string.Empty, valueText, string.Join(", ", summaries.ToArray()));
        }

        /// <summary>Group rows: expand mark and the GroupFormat text over the whole row.</summary>
        private void TableRowPostPaint(object sender, DataGridViewRowPostPaintEventArgs e)
        {
            if (e.RowIndex >= _visible.Count || !IsGroupRow(_visible[e.RowIndex])) return;
            int handle = _visible[e.RowIndex];
            Rectangle r = new Rectangle(e.RowBounds.X + (Table.RowHeadersVisible ? Table.RowHeadersWidth : 0) - Table.HorizontalScrollingOffset, e.RowBounds.Y,
                                        Math.Max(Table.Columns.GetColumnsWidth(DataGridViewElementStates.Visible), Table.ClientSize.Width), e.RowBounds.Height);
            Rectangle box = new Rectangle(r.X + 3, r.Y + (r.Height - 9) / 2, 9, 9);
            e.Graphics.DrawRectangle(SystemPens.ControlDark, box);
            e.Graphics.DrawLine(SystemPens.ControlText, box.X + 2, box.Y + 4, box.Right - 2, box.Y + 4);
            if (!GetRowExpanded(handle)) e.Graphics.DrawLine(SystemPens.ControlText, box.X + 4, box.Y + 2, box.X + 4, box.Bottom - 2);
            string caption = GetGroupRowDisplayText(handle);
            Color fore = IsRowSelected(handle) ? SystemColors.HighlightText : (Appearance.GroupRow.ForeColor.IsEmpty ? SystemColors.ControlText : Appearance.GroupRow.ForeColor);
            using (SolidBrush brush = new SolidBrush(fore))
            using (StringFormat format = new StringFormat(StringFormatFlags.NoWrap) { LineAlignment = StringAlignment.Center, Trimming = StringTrimming.EllipsisCharacter })
                e.Graphics.DrawString(caption, Appearance.GroupRow.Font, brush, new Rectangle(r.X + 16, r.Y, r.Width - 16, r.Height), format);
        }
    }
}

namespace DevExpress.XtraGrid.Views.Base
{
    /// <summary>The shown columns of a view, in display order.</summary>
    public class ColumnViewVisibleColumns : IEnumerable
    {
        private readonly List<GridColumn> _columns;
        internal ColumnViewVisibleColumns(List<GridColumn> columns) { _columns = columns; }
        public int Count { get { return _columns.Count; } }
        public GridColumn this[int index] { get { return _columns[index]; } }
        public IEnumerator GetEnumerator() { return _columns.GetEnumerator(); }
    }
}

namespace DevExpress.XtraGrid.Views.Grid.ViewInfo
{
    public enum GridHitTest { None, Column, ColumnEdge, RowCell, Row, RowIndicator, EmptyRow, Footer }

    public class GridHitInfo
    {
        public GridHitInfo() { RowHandle = GridControl.InvalidRowHandle; }
        public GridHitTest HitTest { get; internal set; }
        public int RowHandle { get; internal set; }
        public GridColumn Column { get; internal set; }
        public bool InRow { get { return HitTest == GridHitTest.RowCell || HitTest == GridHitTest.Row || HitTest == GridHitTest.RowIndicator; } }
        public bool InRowCell { get { return HitTest == GridHitTest.RowCell; } }
    }
}
