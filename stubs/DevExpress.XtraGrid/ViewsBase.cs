// Stand-in for DevExpress.XtraGrid.Views.Base (DevExpress grid view base classes and event
// arguments): data rows, focus, selection and the auto-filter values of a view.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.Data;
using DevExpress.Utils;
using DevExpress.Utils.Drawing;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraGrid.Columns;

namespace DevExpress.XtraGrid.Views.Base
{
    public enum ShowFilterPanelMode { Default, ShowAlways, Never }
    public enum ShowButtonModeEnum { Default, ShowAlways, ShowForFocusedCell, ShowForFocusedRow, ShowOnlyInEditor }
    public enum ScrollVisibility { Never, Always, Auto }

    /// <summary>A view of a grid control: its name, owner and the events shared by all views.</summary>
    public abstract class BaseView : Component, ISupportInitialize
    {
        private GridControl _gridControl;

        public string Name { get; set; }
        public string PaintStyleName { get; set; }
        public BorderStyles BorderStyle { get; set; }

        public GridControl GridControl
        {
            get { return _gridControl; }
            set
            {
                if (_gridControl == value) return;
                _gridControl = value;
                if (value != null && value.MainView == this) Attach();
            }
        }

        public event EventHandler Click;
        public event EventHandler DoubleClick;
        public event EventHandler DataSourceChanged;
        public event KeyEventHandler KeyDown;
        public event KeyPressEventHandler KeyPress;
        public event MouseEventHandler MouseDown;

        public void BeginInit() { }
        public void EndInit() { }

        internal abstract void Attach();
        internal abstract void Detach();
        internal abstract void OnDataSourceChanged();

        protected void RaiseDataSourceChanged() { if (DataSourceChanged != null) DataSourceChanged(this, EventArgs.Empty); }
        internal void RaiseClick() { if (Click != null) Click(this, EventArgs.Empty); }
        internal void RaiseDoubleClick() { if (DoubleClick != null) DoubleClick(this, EventArgs.Empty); }
        internal void RaiseKeyDown(KeyEventArgs e) { if (KeyDown != null) KeyDown(this, e); }
        internal void RaiseKeyPress(KeyPressEventArgs e) { if (KeyPress != null) KeyPress(this, e); }
        internal void RaiseMouseDown(MouseEventArgs e) { if (MouseDown != null) MouseDown(this, e); }
    }

    /// <summary>The active filter of a view (the auto-filter row values).</summary>
    public class ViewFilter
    {
        private readonly ColumnView _view;
        private int _updateCount;

        internal ViewFilter(ColumnView view) { _view = view; }

        public void BeginUpdate() { _updateCount++; }
        public void EndUpdate() { if (_updateCount > 0) _updateCount--; if (_updateCount == 0) _view.ApplyColumnsFilter(); }
        public void Clear() { _view.ClearFilterValues(); if (_updateCount == 0) _view.ApplyColumnsFilter(); }
    }

    /// <summary>A view whose rows come from the grid's data source and are shown in columns.</summary>
    public abstract class ColumnView : BaseView
    {
        internal readonly Dictionary<GridColumn, object> FilterValues = new Dictionary<GridColumn, object>();
        internal IList List;
        internal PropertyDescriptorCollection Properties;

        protected ColumnView()
        {
            Columns = new GridColumnCollection(this);
            ActiveFilter = new ViewFilter(this);
            ActiveFilterEnabled = true;
        }

        public GridColumnCollection Columns { get; private set; }
        public ViewFilter ActiveFilter { get; private set; }
        public bool ActiveFilterEnabled { get; set; }

        public event CustomColumnDisplayTextEventHandler CustomColumnDisplayText;
        public event EventHandler ColumnFilterChanged;

        internal abstract void OnColumnsChanged();
        internal abstract void OnSortChanged();

        internal int NextVisibleIndex()
        {
            int next = 0;
            foreach (GridColumn column in Columns) if (column.Visible) next = Math.Max(next, column.VisibleIndex + 1);
            return next;
        }

        internal Type GetFieldType(string fieldName)
        {
            PropertyDescriptor property = Properties != null ? Properties.Find(fieldName, false) : null;
            return property != null ? property.PropertyType : typeof(object);
        }

        /// <summary>Value of a field in the data source row at listIndex.</summary>
        internal object GetListValue(int listIndex, string fieldName)
        {
            if (List == null || listIndex < 0 || listIndex >= List.Count || Properties == null) return null;
            PropertyDescriptor property = Properties.Find(fieldName, false);
            return property != null ? property.GetValue(List[listIndex]) : null;
        }

        internal void SetListValue(int listIndex, string fieldName, object value)
        {
            if (List == null || listIndex < 0 || listIndex >= List.Count || Properties == null) return;
            PropertyDescriptor property = Properties.Find(fieldName, false);
            if (property != null) property.SetValue(List[listIndex], value);
        }

        /// <summary>Text shown for a value: the column format, then CustomColumnDisplayText.</summary>
        internal string GetDisplayText(GridColumn column, object value, int listIndex)
        {
            string text = value is Image ? string.Empty : column.DisplayFormat.Format(value);
            if (CustomColumnDisplayText != null)
            {
                CustomColumnDisplayTextEventArgs e = new CustomColumnDisplayTextEventArgs(column, value, text, listIndex);
                CustomColumnDisplayText(this, e);
                text = e.DisplayText;
            }
            return text;
        }

        /// <summary>Text shown for a summary: its format, then CustomColumnDisplayText with the
        /// column of its field (null when the view shows no column of that field).</summary>
        internal string GetSummaryDisplayText(DevExpress.XtraGrid.GridSummaryItem item, IList values, int listIndex)
        {
            object value = item.Calculate(values);
            string text = item.GetDisplayText(values);
            if (value != null && CustomColumnDisplayText != null)
            {
                CustomColumnDisplayTextEventArgs e = new CustomColumnDisplayTextEventArgs(Columns[item.FieldName], value, text, listIndex);
                CustomColumnDisplayText(this, e);
                text = e.DisplayText;
            }
            return text;
        }

        /// <summary>Fills the columns from the data source fields.</summary>
        public virtual void PopulateColumns()
        {
            Columns.Clear();
            if (Properties == null) return;
            int index = 0;
            foreach (PropertyDescriptor property in Properties)
            {
                if (typeof(IList).IsAssignableFrom(property.PropertyType) && property.PropertyType != typeof(byte[])) continue;
                GridColumn column = new GridColumn();
                column.FieldName = property.Name;
                column.Caption = property.DisplayName;
                column.Name = "col" + property.Name;
                column.VisibleIndex = index++;
                Columns.Add(column);
            }
        }

        // ---- auto-filter values
        protected virtual void ApplyColumnFilter(GridColumn column, Grid.FilterItem filterItem)
        {
            if (filterItem == null || filterItem.Value == null || (filterItem.Value is string && (string)filterItem.Value == string.Empty))
                FilterValues.Remove(column);
            else
                FilterValues[column] = filterItem.Value;
        }

        protected virtual object GetFilterRowValue(GridColumn column)
        {
            object value;
            return column != null && FilterValues.TryGetValue(column, out value) ? value : null;
        }

        /// <summary>Re-filters the rows with the current filter values.</summary>
        public virtual void ApplyColumnsFilter()
        {
            OnDataChanged(false);
            if (ColumnFilterChanged != null) ColumnFilterChanged(this, EventArgs.Empty);
        }

        public virtual void ClearColumnsFilter()
        {
            ClearFilterValues();
            ApplyColumnsFilter();
        }

        internal void ClearFilterValues() { FilterValues.Clear(); }

        /// <summary>Whether the data source row at listIndex passes the filter values: each
        /// filtered column's text starts with the filter text, case ignored.</summary>
        internal bool PassesFilter(int listIndex)
        {
            if (!ActiveFilterEnabled) return true;
            foreach (KeyValuePair<GridColumn, object> pair in FilterValues)
            {
                string filter = Convert.ToString(pair.Value);
                if (string.IsNullOrEmpty(filter)) continue;
                string text = GetDisplayText(pair.Key, GetListValue(listIndex, pair.Key.FieldName), listIndex);
                if (!text.StartsWith(filter, StringComparison.CurrentCultureIgnoreCase)) return false;
            }
            return true;
        }

        internal void ApplyFilterFromEditor(GridColumn column, object value)
        {
            ApplyColumnFilter(column, new Grid.FilterItem(Convert.ToString(value), value));
            if (column.OptionsFilter.ImmediateUpdateAutoFilter) ApplyColumnsFilter();
            else if (ColumnFilterChanged != null) ColumnFilterChanged(this, EventArgs.Empty);
        }

        internal abstract void OnDataChanged(bool resetSelection);
    }

    public class FocusedRowChangedEventArgs : EventArgs
    {
        public FocusedRowChangedEventArgs(int prevFocusedRowHandle, int focusedRowHandle)
        {
            PrevFocusedRowHandle = prevFocusedRowHandle;
            FocusedRowHandle = focusedRowHandle;
        }
        public int PrevFocusedRowHandle { get; private set; }
        public int FocusedRowHandle { get; private set; }
    }
    public delegate void FocusedRowChangedEventHandler(object sender, FocusedRowChangedEventArgs e);

    public class RowCellCustomDrawEventArgs : EventArgs
    {
        public RowCellCustomDrawEventArgs(Graphics graphics, Rectangle bounds, AppearanceObject appearance, int rowHandle, GridColumn column, object cellValue, string displayText)
        {
            Graphics = graphics;
            Cache = new GraphicsCache(graphics);
            Bounds = bounds;
            Appearance = appearance;
            RowHandle = rowHandle;
            Column = column;
            CellValue = cellValue;
            DisplayText = displayText;
        }
        public Graphics Graphics { get; private set; }
        public GraphicsCache Cache { get; private set; }
        public Rectangle Bounds { get; private set; }
        public AppearanceObject Appearance { get; private set; }
        public int RowHandle { get; private set; }
        public GridColumn Column { get; private set; }
        public object CellValue { get; set; }
        public string DisplayText { get; set; }
        public bool Handled { get; set; }
    }
    public delegate void RowCellCustomDrawEventHandler(object sender, RowCellCustomDrawEventArgs e);

    public class CustomColumnDisplayTextEventArgs : EventArgs
    {
        public CustomColumnDisplayTextEventArgs(GridColumn column, object value, string displayText, int listSourceRowIndex)
        {
            Column = column;
            Value = value;
            DisplayText = displayText;
            ListSourceRowIndex = listSourceRowIndex;
        }
        public GridColumn Column { get; private set; }
        public object Value { get; private set; }
        public string DisplayText { get; set; }
        public int ListSourceRowIndex { get; private set; }
    }
    public delegate void CustomColumnDisplayTextEventHandler(object sender, CustomColumnDisplayTextEventArgs e);

    public class RowEventArgs : EventArgs
    {
        public RowEventArgs(int rowHandle) { RowHandle = rowHandle; }
        public int RowHandle { get; private set; }
    }
    public delegate void RowEventHandler(object sender, RowEventArgs e);

    public class RowAllowEventArgs : RowEventArgs
    {
        public RowAllowEventArgs(int rowHandle, bool allow) : base(rowHandle) { Allow = allow; }
        public bool Allow { get; set; }
    }
    public delegate void RowAllowEventHandler(object sender, RowAllowEventArgs e);

    public class DragObjectDropEventArgs : EventArgs
    {
        public DragObjectDropEventArgs(object dragObject, bool canceled) { DragObject = dragObject; Canceled = canceled; }
        public object DragObject { get; private set; }
        public bool Canceled { get; private set; }
    }
    public delegate void DragObjectDropEventHandler(object sender, DragObjectDropEventArgs e);
}
