// Stand-in for C1.Win.C1TrueDBGrid (ComponentOne True DBGrid for WinForms): data columns with
// their value items, display columns and splits, styles, selected rows and columns, print and
// preview settings, enums and event arguments.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;

namespace C1.Win.C1TrueDBGrid
{
    public enum MultiSelectEnum { None = 0, Simple = 1, Extended = 2 }

    public enum MarqueeEnum
    {
        DottedCellBorder = 0, SolidCellBorder = 1, HighlightCell = 2, HighlightRow = 3,
        HighlightRowRaiseCell = 4, NoMarquee = 5, FloatingEditor = 6, DottedRowBorder = 7
    }

    public enum RowSizingEnum { None = 0, False = 0, AllRows = 1, IndividualRows = 2 }

    public enum PresentationEnum { Normal = 0, RadioButton = 1, ComboBox = 2, SortedComboBox = 3, CheckBox = 4 }

    public enum AlignHorzEnum { General = 0, Near = 1, Center = 2, Far = 3, Justify = 4 }

    public class Style
    {
        internal Action Changed;
        // The font a style without its own inherits (its grid's).
        internal Func<Font> Inherited;
        private Font font;
        private Color foreColor = Color.Empty, backColor = Color.Empty;
        private AlignHorzEnum horizontalAlignment;

        public Font Font { get { return font ?? Inherited?.Invoke(); } set { font = value; Changed?.Invoke(); } }
        public Color ForeColor { get { return foreColor; } set { foreColor = value; Changed?.Invoke(); } }
        public Color BackColor { get { return backColor; } set { backColor = value; Changed?.Invoke(); } }
        public AlignHorzEnum HorizontalAlignment { get { return horizontalAlignment; } set { horizontalAlignment = value; Changed?.Invoke(); } }

        internal void ApplyTo(System.Windows.Forms.DataGridViewCellStyle s)
        {
            if (font != null) s.Font = font;
            if (!foreColor.IsEmpty) s.ForeColor = foreColor;
            if (!backColor.IsEmpty) s.BackColor = backColor;
            switch (horizontalAlignment)
            {
                case AlignHorzEnum.Near: s.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft; break;
                case AlignHorzEnum.Center: s.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter; break;
                case AlignHorzEnum.Far: s.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight; break;
            }
        }
    }

    public class ValueItem
    {
        public object Value { get; set; }
        public object DisplayValue { get; set; }

        public ValueItem() { }

        public ValueItem(object value, object displayValue)
        {
            Value = value;
            DisplayValue = displayValue;
        }
    }

    public class ValueItemCollection : IEnumerable
    {
        private readonly List<ValueItem> items = new List<ValueItem>();
        internal Action Changed;

        public int Count => items.Count;
        public ValueItem this[int index] => items[index];
        public int Add(ValueItem item) { items.Add(item); Changed?.Invoke(); return items.Count - 1; }
        public void Clear() { items.Clear(); Changed?.Invoke(); }
        public void RemoveAt(int index) { items.RemoveAt(index); Changed?.Invoke(); }
        public IEnumerator GetEnumerator() => items.GetEnumerator();
    }

    /// <summary>Value items of a column: a translation of stored values to shown values.</summary>
    public class ValueItems
    {
        private PresentationEnum presentation;
        private bool translate;
        internal Action Changed;

        public ValueItems()
        {
            Values.Changed = () => Changed?.Invoke();
        }

        public ValueItemCollection Values { get; } = new ValueItemCollection();
        public PresentationEnum Presentation { get { return presentation; } set { presentation = value; Changed?.Invoke(); } }
        public bool Translate { get { return translate; } set { translate = value; Changed?.Invoke(); } }

        /// <summary>Only the values of the list may be entered.</summary>
        public bool Validate { get; set; }

        /// <summary>A click on the cell moves to the next value of the list.</summary>
        public bool CycleOnClick { get; set; }

        internal bool Contains(object value)
        {
            foreach (ValueItem item in Values)
                if (Convert.ToString(item.Value) == Convert.ToString(value) || Convert.ToString(item.DisplayValue) == Convert.ToString(value)) return true;
            return false;
        }

        internal object Display(object value)
        {
            if (!translate) return value;
            foreach (ValueItem item in Values)
                if (Equals(Convert.ToString(item.Value), Convert.ToString(value))) return item.DisplayValue;
            return value;
        }

        /// <summary>The value that a shown (translated) value stands for.</summary>
        internal object Parse(object display)
        {
            if (!translate) return display;
            foreach (ValueItem item in Values)
                if (Convert.ToString(item.DisplayValue) == Convert.ToString(display)) return item.Value;
            return display;
        }
    }

    public class C1DataColumn
    {
        internal C1TrueDBGrid Grid;
        private string caption = "", dataField = "", numberFormat = "";

        public C1DataColumn()
        {
            ValueItems.Changed = () => Grid?.RebuildColumns();
        }

        public C1DataColumn(string caption, Type dataType) : this()
        {
            this.caption = caption;
            DataType = dataType;
        }

        public Type DataType { get; set; } = typeof(string);
        public ValueItems ValueItems { get; } = new ValueItems();

        public string Caption
        {
            get { return caption; }
            set { caption = value ?? ""; Grid?.ColumnChanged(this); }
        }

        public string DataField
        {
            get { return dataField; }
            set { dataField = value ?? ""; Generated = false; Grid?.RebuildColumns(); }
        }

        /// <summary>Made by the grid from the fields of its source (not by the designer or the code).</summary>
        internal bool Generated;

        /// <summary>.NET format of the shown values; "FormatText Event" has the grid raise FormatText.</summary>
        public string NumberFormat
        {
            get { return numberFormat; }
            set { numberFormat = value ?? ""; Grid?.Invalidate(); }
        }

        /// <summary>Value of this column in the current row.</summary>
        public object Value
        {
            get { return Grid == null ? null : Grid.GetCellValue(this, Grid.Bookmark); }
            set { Grid?.SetCellValue(this, Grid.Bookmark, value); }
        }

        /// <summary>Shown text of this column in the current row.</summary>
        public string Text
        {
            get { return Grid == null ? "" : Grid.GetCellText(this, Grid.Bookmark); }
            set { Value = value; }
        }

        public string CellText(int row) => Grid == null ? "" : Grid.GetCellText(this, row);

        public object CellValue(int row) => Grid?.GetCellValue(this, row);
    }

    public class C1DataColumnCollection : IEnumerable
    {
        private readonly C1TrueDBGrid grid;
        private readonly List<C1DataColumn> list = new List<C1DataColumn>();

        internal C1DataColumnCollection(C1TrueDBGrid grid)
        {
            this.grid = grid;
        }

        public int Count => list.Count;

        public C1DataColumn this[int index] => list[index];

        public C1DataColumn this[string name]
        {
            get
            {
                foreach (C1DataColumn c in list)
                    if (string.Equals(c.DataField, name, StringComparison.OrdinalIgnoreCase) || string.Equals(c.Caption, name, StringComparison.OrdinalIgnoreCase)) return c;
                throw new ArgumentException("No column named " + name);
            }
        }

        public int IndexOf(C1DataColumn column) => list.IndexOf(column);

        public int Add(C1DataColumn column)
        {
            Insert(list.Count, column);
            return list.Count - 1;
        }

        public void Insert(int index, C1DataColumn column)
        {
            column.Grid = grid;
            list.Insert(index, column);
            grid.RebuildColumns();
        }

        public void RemoveAt(int index)
        {
            list.RemoveAt(index);
            grid.RebuildColumns();
        }

        public void Remove(C1DataColumn column)
        {
            list.Remove(column);
            grid.RebuildColumns();
        }

        public void Clear()
        {
            list.Clear();
            grid.RebuildColumns();
        }

        internal void Reset(IEnumerable<C1DataColumn> columns)
        {
            list.Clear();
            foreach (C1DataColumn c in columns) { c.Grid = grid; list.Add(c); }
        }

        public IEnumerator GetEnumerator() => list.GetEnumerator();
    }

    /// <summary>How one data column shows in a split.</summary>
    public class C1DisplayColumn
    {
        internal C1TrueDBGrid Grid;
        private int width = 100;
        private bool visible = true, locked, allowSizing = true, allowFocus = true, fetchStyle, button;

        public C1DisplayColumn(C1DataColumn dataColumn)
        {
            DataColumn = dataColumn;
            Style.Changed = HeadingStyle.Changed = () => Grid?.ApplyDisplay();
            Style.Inherited = HeadingStyle.Inherited = () => Grid?.Font;
        }

        public C1DataColumn DataColumn { get; }
        public Style Style { get; } = new Style();
        public Style HeadingStyle { get; } = new Style();

        public int Width { get { return width; } set { width = value; Grid?.ApplyDisplay(); } }
        public bool Visible { get { return visible; } set { visible = value; Grid?.ApplyDisplay(); } }
        public bool Locked { get { return locked; } set { locked = value; Grid?.ApplyDisplay(); } }
        public bool AllowSizing { get { return allowSizing; } set { allowSizing = value; Grid?.ApplyDisplay(); } }
        public bool AllowFocus { get { return allowFocus; } set { allowFocus = value; Grid?.ApplyDisplay(); } }
        public bool FetchStyle { get { return fetchStyle; } set { fetchStyle = value; Grid?.Invalidate(); } }
        public bool Button { get { return button; } set { button = value; Grid?.RebuildColumns(); } }
    }

    public class C1DisplayColumnCollection : IEnumerable
    {
        private readonly C1TrueDBGrid grid;
        private readonly Dictionary<C1DataColumn, C1DisplayColumn> map = new Dictionary<C1DataColumn, C1DisplayColumn>();

        internal C1DisplayColumnCollection(C1TrueDBGrid grid)
        {
            this.grid = grid;
        }

        public int Count => grid.Columns.Count;

        public C1DisplayColumn this[int index] => this[grid.Columns[index]];

        public C1DisplayColumn this[string name] => this[grid.Columns[name]];

        public C1DisplayColumn this[C1DataColumn column]
        {
            get
            {
                C1DisplayColumn dc;
                if (!map.TryGetValue(column, out dc)) map[column] = dc = new C1DisplayColumn(column) { Grid = grid };
                return dc;
            }
        }

        public IEnumerator GetEnumerator()
        {
            foreach (C1DataColumn c in grid.Columns) yield return this[c];
        }
    }

    public class Split
    {
        private readonly C1TrueDBGrid grid;
        private bool allowHorizontalSizing = true;

        internal Split(C1TrueDBGrid grid)
        {
            this.grid = grid;
            DisplayColumns = new C1DisplayColumnCollection(grid);
        }

        public C1DisplayColumnCollection DisplayColumns { get; }

        public bool AllowHorizontalSizing
        {
            get { return allowHorizontalSizing; }
            set { allowHorizontalSizing = value; grid.ApplyDisplay(); }
        }

        public bool AllowVerticalSizing { get; set; } = true;

        public bool RecordSelectors
        {
            get { return grid.RecordSelectors; }
            set { grid.RecordSelectors = value; }
        }

        public RowSizingEnum AllowRowSizing
        {
            get { return grid.AllowRowSizing; }
            set { grid.AllowRowSizing = value; }
        }

        public bool ExtendRightColumn
        {
            get { return grid.ExtendRightColumn; }
            set { grid.ExtendRightColumn = value; }
        }
    }

    /// <summary>
    /// Splits of the grid (the designer layout may hold several). The grid shows one set of
    /// columns: a column shows when a split shows it, and with several splits the columns of the
    /// first split stay fixed at the left while the others scroll.
    /// </summary>
    public class SplitCollection : IEnumerable
    {
        private readonly List<Split> splits = new List<Split>();
        private readonly C1TrueDBGrid grid;

        internal SplitCollection(C1TrueDBGrid grid)
        {
            this.grid = grid;
            splits.Add(new Split(grid));
        }

        public int Count => splits.Count;

        public Split this[int index]
        {
            get
            {
                while (splits.Count <= index) splits.Add(new Split(grid));
                return splits[index];
            }
        }

        public IEnumerator GetEnumerator() => splits.GetEnumerator();
    }

    /// <summary>Indexes (bookmarks) of the selected rows, in row order.</summary>
    public class SelectedRowCollection : IEnumerable
    {
        private readonly C1TrueDBGrid grid;

        internal SelectedRowCollection(C1TrueDBGrid grid)
        {
            this.grid = grid;
        }

        private List<int> Rows()
        {
            var rows = new List<int>();
            foreach (System.Windows.Forms.DataGridViewRow r in grid.BaseSelectedRows)
                if (!r.IsNewRow) rows.Add(r.Index);
            rows.Sort();
            return rows;
        }

        public int Count => Rows().Count;
        public int this[int index] => Rows()[index];
        public int IndexOf(int row) => Rows().IndexOf(row);
        public bool Contains(int row) => IndexOf(row) >= 0;

        public int Add(int row)
        {
            if (row >= 0 && row < grid.Rows.Count) grid.Rows[row].Selected = true;
            return IndexOf(row);
        }

        public void Remove(int row)
        {
            if (row >= 0 && row < grid.Rows.Count) grid.Rows[row].Selected = false;
        }

        public void RemoveAt(int index) => Remove(this[index]);

        public void Clear() => grid.ClearSelection();

        public IEnumerator GetEnumerator() => Rows().GetEnumerator();
    }

    public class SelectedColumnCollection : IEnumerable
    {
        private readonly C1TrueDBGrid grid;

        internal SelectedColumnCollection(C1TrueDBGrid grid)
        {
            this.grid = grid;
        }

        private List<C1DataColumn> Columns()
        {
            var cols = new List<C1DataColumn>();
            foreach (System.Windows.Forms.DataGridViewColumn c in grid.BaseSelectedColumns)
                if (c.Tag is C1DataColumn) cols.Add((C1DataColumn)c.Tag);
            return cols;
        }

        public int Count => Columns().Count;
        public C1DataColumn this[int index] => Columns()[index];
        public void Clear() => grid.ClearSelection();
        public IEnumerator GetEnumerator() => Columns().GetEnumerator();
    }

    public class PrintInfo
    {
        public System.Drawing.Printing.PageSettings PageSettings { get; set; } = new System.Drawing.Printing.PageSettings();
    }

    public class PreviewInfo
    {
        public Point Location { get; set; }
        public Size Size { get; set; }
        public double ZoomFactor { get; set; } = 100;
    }

    public class RowColChangeEventArgs : EventArgs
    {
        public int LastRow { get; }
        public int LastCol { get; }
        public RowColChangeEventArgs(int lastRow, int lastCol) { LastRow = lastRow; LastCol = lastCol; }
    }

    public class CancelEventArgs : System.ComponentModel.CancelEventArgs { }

    public class ColEventArgs : EventArgs
    {
        public int ColIndex { get; }
        public C1DataColumn Column { get; }
        public ColEventArgs(int colIndex, C1DataColumn column) { ColIndex = colIndex; Column = column; }
    }

    public class BeforeColUpdateEventArgs : ColEventArgs
    {
        /// <summary>The cell's value before the edit; a handler may set it to the value to keep.</summary>
        public object OldValue { get; set; }
        public bool Cancel { get; set; }
        public BeforeColUpdateEventArgs(int colIndex, C1DataColumn column, object oldValue) : base(colIndex, column) { OldValue = oldValue; }
    }

    public class FormatTextEventArgs : EventArgs
    {
        public int ColIndex { get; }
        public C1DataColumn Column { get; }
        public int Row { get; }
        public string Value { get; set; }
        public FormatTextEventArgs(int colIndex, C1DataColumn column, int row, string value) { ColIndex = colIndex; Column = column; Row = row; Value = value; }
    }

    public class FetchRowStyleEventArgs : EventArgs
    {
        public int Row { get; }
        public Style CellStyle { get; }
        public FetchRowStyleEventArgs(int row, Style style) { Row = row; CellStyle = style; }
    }

    public class FetchCellStyleEventArgs : EventArgs
    {
        public int Row { get; }
        public int Col { get; }
        public C1DisplayColumn Column { get; }
        public Style CellStyle { get; }
        public FetchCellStyleEventArgs(int row, int col, C1DisplayColumn column, Style style) { Row = row; Col = col; Column = column; CellStyle = style; }
    }

    public delegate void RowColChangeEventHandler(object sender, RowColChangeEventArgs e);
    public delegate void CancelEventHandler(object sender, CancelEventArgs e);
    public delegate void ColEventHandler(object sender, ColEventArgs e);
    public delegate void BeforeColUpdateEventHandler(object sender, BeforeColUpdateEventArgs e);
    public delegate void FormatTextEventHandler(object sender, FormatTextEventArgs e);
    public delegate void FetchRowStyleEventHandler(object sender, FetchRowStyleEventArgs e);
    public delegate void FetchCellStyleEventHandler(object sender, FetchCellStyleEventArgs e);
}
