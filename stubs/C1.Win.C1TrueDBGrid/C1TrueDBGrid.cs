// Stand-in for C1.Win.C1TrueDBGrid.C1TrueDBGrid (ComponentOne True DBGrid for WinForms), built
// on DataGridView: it shows, edits and sorts its bound data source (a DataTable or any list)
// through C1-style data columns, display columns and a current row (Bookmark), and raises the C1
// grid events. The column layout that the designer stores in PropBag is read from it.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using System.Xml;

namespace C1.Win.C1TrueDBGrid
{
    public class C1TrueDBGrid : DataGridView
    {
        private object dataSource;
        private string dataMember = "";
        private bool building, extendRightColumn, allowSort = true, allowUpdate = true;
        private MultiSelectEnum multiSelect = MultiSelectEnum.Simple;
        private MarqueeEnum marqueeStyle = MarqueeEnum.DottedCellBorder;
        private RowSizingEnum allowRowSizing = RowSizingEnum.None;
        private int lastRow = -1, lastCol = -1;
        private string propBag = "";

        public event RowColChangeEventHandler RowColChange;
        public event CancelEventHandler SelChange;
        public event ColEventHandler HeadClick;
        public event BeforeColUpdateEventHandler BeforeColUpdate;
        public event ColEventHandler AfterColUpdate;
        public event EventHandler AfterUpdate;
        public event FormatTextEventHandler FormatText;
        public event FetchRowStyleEventHandler FetchRowStyle;
        public event FetchCellStyleEventHandler FetchCellStyle;
        public event ColEventHandler ButtonClick;
        public event ColEventHandler ComboSelect;
        public event EventHandler Change;

        public C1TrueDBGrid()
        {
            AutoGenerateColumns = false;
            AllowUserToAddRows = false;
            AllowUserToDeleteRows = false;
            RowHeadersVisible = false;
            Columns = new C1DataColumnCollection(this);
            Splits = new SplitCollection(this);
            SelectedRows = new SelectedRowCollection(this);
            SelectedCols = new SelectedColumnCollection(this);
            HeadingStyle.Changed = SelectedStyle.Changed = HighLightRowStyle.Changed = ApplyStyles;
            HeadingStyle.Inherited = SelectedStyle.Inherited = HighLightRowStyle.Inherited = () => Font;
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public new C1DataColumnCollection Columns { get; }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public SplitCollection Splits { get; }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public new SelectedRowCollection SelectedRows { get; }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public SelectedColumnCollection SelectedCols { get; }

        internal DataGridViewSelectedRowCollection BaseSelectedRows => base.SelectedRows;
        internal DataGridViewSelectedColumnCollection BaseSelectedColumns => base.SelectedColumns;

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Style HeadingStyle { get; } = new Style();
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Style SelectedStyle { get; } = new Style();
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Style HighLightRowStyle { get; } = new Style();

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public List<Image> Images { get; } = new List<Image>();
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public PrintInfo PrintInfo { get; } = new PrintInfo();
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public PreviewInfo PreviewInfo { get; } = new PreviewInfo();

        public int CaptionHeight { get; set; }
        public string GroupByCaption { get; set; } = "";
        public bool AllowColSelect { get; set; } = true;
        public bool AllowFilter { get; set; } = true;
        public bool AllowRowSelect { get; set; } = true;
        public bool FetchRowStyles { get; set; }
        public bool ScrollTips { get; set; }

        public bool AllowColMove
        {
            get { return AllowUserToOrderColumns; }
            set { AllowUserToOrderColumns = value; }
        }

        public bool RecordSelectors
        {
            get { return RowHeadersVisible; }
            set { RowHeadersVisible = value; }
        }

        public bool ColumnHeaders
        {
            get { return ColumnHeadersVisible; }
            set { ColumnHeadersVisible = value; }
        }

        public int RecordSelectorWidth
        {
            get { return RowHeadersWidth; }
        }

        /// <summary>Top of the row in grid coordinates.</summary>
        public int RowTop(int row)
        {
            return GetRowDisplayRectangle(row, false).Top;
        }

        public bool AllowUpdate
        {
            get { return allowUpdate; }
            set { allowUpdate = value; ApplyDisplay(); }
        }

        public bool AllowSort
        {
            get { return allowSort; }
            set { allowSort = value; ApplyDisplay(); }
        }

        public RowSizingEnum AllowRowSizing
        {
            get { return allowRowSizing; }
            set { allowRowSizing = value; AllowUserToResizeRows = value != RowSizingEnum.None; }
        }

        public bool ExtendRightColumn
        {
            get { return extendRightColumn; }
            set { extendRightColumn = value; ApplyDisplay(); }
        }

        public new MultiSelectEnum MultiSelect
        {
            get { return multiSelect; }
            set { multiSelect = value; base.MultiSelect = value != MultiSelectEnum.None; }
        }

        public MarqueeEnum MarqueeStyle
        {
            get { return marqueeStyle; }
            set
            {
                marqueeStyle = value;
                SelectionMode = value == MarqueeEnum.HighlightRow || value == MarqueeEnum.HighlightRowRaiseCell
                    ? DataGridViewSelectionMode.FullRowSelect : DataGridViewSelectionMode.RowHeaderSelect;
                EditMode = value == MarqueeEnum.FloatingEditor ? DataGridViewEditMode.EditOnEnter : DataGridViewEditMode.EditOnKeystrokeOrF2;
            }
        }

        /// <summary>Row height in pixels; 0 keeps the height that fits the font. Mono draws no line of
        /// text taller than its cell, so a row is at least the font's line high.</summary>
        public int RowHeight
        {
            get { return RowTemplate.Height; }
            set
            {
                RowTemplate.Height = value > 0 ? Math.Max(value, Font.Height + 3) : Font.Height + 6;
                foreach (DataGridViewRow r in Rows) r.Height = RowTemplate.Height;
            }
        }

        /// <summary>
        /// Layout saved by the designer: the C1DataColumn elements (attributes Caption, DataField,
        /// NumberFormat; a ValueItems child with Presentation, Translate and ValueItem children with
        /// Value and DisplayValue) and the first split's C1DisplayColumn elements (children Width,
        /// Visible, Locked, AllowSizing, AllowFocus, FetchStyle, Button).
        /// </summary>
        [Browsable(false)]
        public string PropBag
        {
            get { return propBag; }
            set { propBag = value ?? ""; LoadLayout(propBag); }
        }

        public new object DataSource
        {
            get { return dataSource; }
            set { SetDataBinding(value, "", false); }
        }

        public new string DataMember
        {
            get { return dataMember; }
            set { SetDataBinding(dataSource, value, true); }
        }

        /// <summary>Binds the grid; holdFields keeps the columns, otherwise they are made from the source,
        /// unless each column is bound to a field that the designer or the code gave it.</summary>
        public void SetDataBinding(object dataSource, string dataMember, bool holdFields)
        {
            this.dataSource = dataSource;
            this.dataMember = dataMember ?? "";
            bool bound = Columns.Count > 0;
            foreach (C1DataColumn c in Columns) bound &= c.DataField.Length > 0 && !c.Generated;
            if (!(holdFields || bound) || Columns.Count == 0)
            {
                var cols = new List<C1DataColumn>();
                foreach (PropertyDescriptor p in SourceProperties())
                    cols.Add(new C1DataColumn { DataField = p.Name, Caption = p.Name, DataType = p.PropertyType, Generated = true });
                foreach (C1DataColumn c in cols) c.Caption = c.DataField;
                Columns.Reset(cols);
            }
            base.DataSource = null;
            base.DataMember = this.dataMember;
            base.DataSource = dataSource;
            RebuildColumns();
        }

        public void SetDataBinding() => SetDataBinding(dataSource, dataMember, true);

        private PropertyDescriptorCollection SourceProperties()
        {
            if (dataSource == null) return PropertyDescriptorCollection.Empty;
            CurrencyManager cm = BindingContext == null ? null : BindingContext[dataSource, dataMember] as CurrencyManager;
            return cm != null ? cm.GetItemProperties() : ListBindingHelper.GetListItemProperties(dataSource);
        }

        // The DataGridView columns follow the C1 data columns.
        internal void RebuildColumns()
        {
            if (building) return;
            building = true;
            try
            {
                // An edit open on the old columns is dropped: committing it while they go fails.
                if (IsCurrentCellInEditMode) CancelEdit();
                CurrentCell = null;
                base.Columns.Clear();
                foreach (C1DataColumn c in Columns)
                {
                    DataGridViewColumn col;
                    switch (c.ValueItems.Presentation)
                    {
                        case PresentationEnum.CheckBox:
                            col = new DataGridViewCheckBoxColumn { CellTemplate = new ValueItemsCheckCell() };
                            break;
                        case PresentationEnum.ComboBox:
                        case PresentationEnum.SortedComboBox:
                            var combo = new DataGridViewComboBoxColumn { CellTemplate = new ValueItemsComboCell(), DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing, ValueType = typeof(object) };
                            var items = new List<object>();
                            foreach (ValueItem v in c.ValueItems.Values) items.Add(c.ValueItems.Translate ? v.DisplayValue : v.Value);
                            if (c.ValueItems.Presentation == PresentationEnum.SortedComboBox) items.Sort((a, b) => string.Compare(Convert.ToString(a), Convert.ToString(b), StringComparison.CurrentCulture));
                            combo.Items.AddRange(items.ToArray());
                            col = combo;
                            break;
                        default:
                            col = Splits[0].DisplayColumns[c].Button ? (DataGridViewColumn)new DataGridViewButtonColumn() : new DataGridViewTextBoxColumn();
                            break;
                    }
                    col.Tag = c;
                    col.HeaderText = c.Caption;
                    col.DataPropertyName = c.DataField;
                    col.Name = c.DataField.Length > 0 ? c.DataField : c.Caption;
                    base.Columns.Add(col);
                }
            }
            finally
            {
                building = false;
            }
            ApplyDisplay();
        }

        // No edit begins while the columns are rebuilt: Mono's grid makes a cell current at each column
        // added to a bound grid and, editing on enter, begins its edit, whose editor the next column leaves shown.
        public override bool BeginEdit(bool selectAll) => !building && base.BeginEdit(selectAll);

        internal void ColumnChanged(C1DataColumn c)
        {
            int i = Columns.IndexOf(c);
            if (i >= 0 && i < base.Columns.Count) base.Columns[i].HeaderText = c.Caption;
        }

        internal void ApplyDisplay()
        {
            for (int i = 0; i < base.Columns.Count && i < Columns.Count; i++)
            {
                C1DisplayColumn d = Splits[0].DisplayColumns[i];
                bool laterSplit = false;
                for (int s = 1; s < Splits.Count; s++)
                    if (Splits[s].DisplayColumns[i].Visible) { laterSplit = true; if (!d.Visible) d = Splits[s].DisplayColumns[i]; }
                DataGridViewColumn col = base.Columns[i];
                col.Visible = d.Visible;
                col.Frozen = false;
                col.ReadOnly = d.Locked || !allowUpdate;
                col.Resizable = d.AllowSizing && Splits[0].AllowHorizontalSizing ? DataGridViewTriState.True : DataGridViewTriState.False;
                col.SortMode = allowSort && !(col is DataGridViewButtonColumn) ? DataGridViewColumnSortMode.Automatic : DataGridViewColumnSortMode.NotSortable;
                col.AutoSizeMode = DataGridViewAutoSizeColumnMode.NotSet;
                if (d.Width > 0) { col.MinimumWidth = Math.Min(col.MinimumWidth, d.Width); col.Width = d.Width; }
                var style = new DataGridViewCellStyle();
                d.Style.ApplyTo(style);
                col.DefaultCellStyle = style;
                var head = new DataGridViewCellStyle();
                d.HeadingStyle.ApplyTo(head);
                col.HeaderCell.Style = head;
            }
            // Columns of the first split stay at the left when further splits show other columns.
            if (Splits.Count > 1)
                for (int i = base.Columns.Count - 1; i >= 0 && i < Columns.Count; i--)
                    if (Splits[0].DisplayColumns[i].Visible) { base.Columns[i].Frozen = true; break; }
            // The right column takes the room left, and keeps its width where there is none.
            if (extendRightColumn)
                for (int i = base.Columns.Count - 1; i >= 0; i--)
                    if (base.Columns[i].Visible) { base.Columns[i].MinimumWidth = base.Columns[i].Width; base.Columns[i].AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill; break; }
            // Hidden columns are placed after the shown ones: Mono's grid counts their width when
            // it works out the columns in view, and would scroll sideways to reach a cell in view.
            // Each column moved to the end takes int.MaxValue, which Mono's grid renumbers.
            var order = new List<DataGridViewColumn>();
            foreach (DataGridViewColumn col in base.Columns) if (col.Visible) order.Add(col);
            foreach (DataGridViewColumn col in base.Columns) if (!col.Visible) order.Add(col);
            int first = order.FindIndex(col => col.DisplayIndex != order.IndexOf(col));
            for (int i = first; i >= 0 && i < order.Count; i++) order[i].DisplayIndex = int.MaxValue;
        }

        private void ApplyStyles()
        {
            HeadingStyle.ApplyTo(ColumnHeadersDefaultCellStyle);
            EnableHeadersVisualStyles = false;
            Style s = marqueeStyle == MarqueeEnum.HighlightRow ? HighLightRowStyle : SelectedStyle;
            if (!s.ForeColor.IsEmpty) DefaultCellStyle.SelectionForeColor = s.ForeColor;
            if (!s.BackColor.IsEmpty) DefaultCellStyle.SelectionBackColor = s.BackColor;
        }

        private void LoadLayout(string xml)
        {
            if (xml.Trim().Length == 0) return;
            var doc = new XmlDocument();
            doc.LoadXml(xml);
            var cols = new List<C1DataColumn>();
            foreach (XmlElement e in doc.GetElementsByTagName("C1DataColumn"))
            {
                var c = new C1DataColumn { Caption = e.GetAttribute("Caption"), DataField = e.GetAttribute("DataField"), NumberFormat = e.GetAttribute("NumberFormat") };
                foreach (XmlElement v in e.GetElementsByTagName("ValueItems"))
                {
                    if (v.HasAttribute("Presentation")) c.ValueItems.Presentation = (PresentationEnum)Enum.Parse(typeof(PresentationEnum), v.GetAttribute("Presentation"));
                    if (v.HasAttribute("Translate")) c.ValueItems.Translate = bool.Parse(v.GetAttribute("Translate"));
                    foreach (XmlElement item in v.GetElementsByTagName("ValueItem"))
                        c.ValueItems.Values.Add(new ValueItem(item.GetAttribute("Value"), item.GetAttribute("DisplayValue")));
                }
                cols.Add(c);
            }
            Columns.Reset(cols);
            int i = 0;
            foreach (XmlElement e in doc.GetElementsByTagName("C1DisplayColumn"))
            {
                if (i >= cols.Count) break;
                C1DisplayColumn d = Splits[0].DisplayColumns[cols[i++]];
                foreach (XmlNode n in e.ChildNodes)
                {
                    switch (n.Name)
                    {
                        case "Width": d.Width = int.Parse(n.InnerText); break;
                        case "Visible": d.Visible = bool.Parse(n.InnerText); break;
                        case "Locked": d.Locked = bool.Parse(n.InnerText); break;
                        case "AllowSizing": d.AllowSizing = bool.Parse(n.InnerText); break;
                        case "AllowFocus": d.AllowFocus = bool.Parse(n.InnerText); break;
                        case "FetchStyle": d.FetchStyle = bool.Parse(n.InnerText); break;
                        case "Button": d.Button = bool.Parse(n.InnerText); break;
                    }
                }
            }
            RebuildColumns();
        }

        private CurrencyManager Manager =>
            dataSource == null || BindingContext == null ? null : BindingContext[dataSource, dataMember] as CurrencyManager;

        private int RowCountInternal => Rows.Count - (AllowUserToAddRows ? 1 : 0);

        /// <summary>Index of the current row, -1 when there is none.</summary>
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public int Bookmark
        {
            get { return CurrentCell != null ? CurrentCell.RowIndex : (Manager != null && Manager.Count > 0 ? Manager.Position : -1); }
            set { MoveTo(value, Col); }
        }

        /// <summary>Current row counted from the first row on screen.</summary>
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public int Row
        {
            get { return Bookmark < 0 ? -1 : Bookmark - Math.Max(0, FirstDisplayedScrollingRowIndex); }
            set { Bookmark = Math.Max(0, FirstDisplayedScrollingRowIndex) + value; }
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public int Col
        {
            get { return CurrentCell != null ? CurrentCell.ColumnIndex : 0; }
            set { MoveTo(Bookmark, value); }
        }

        /// <summary>Rows shown on screen (all rows while the grid is not displayed).</summary>
        [Browsable(false)]
        public int VisibleRows
        {
            get
            {
                int n = RowCountInternal;
                if (IsHandleCreated && Visible && DisplayedRowCount(true) > 0) n = Math.Min(n, DisplayedRowCount(true));
                return n;
            }
        }

        [Browsable(false)]
        public new int RowCount => RowCountInternal;

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public bool EditActive
        {
            get { return IsCurrentCellInEditMode; }
            set { if (value) BeginEdit(true); else EndEdit(); }
        }

        private void MoveTo(int row, int col)
        {
            if (row < 0 || row >= RowCountInternal) return;
            if (col < 0 || col >= base.Columns.Count || !base.Columns[col].Visible)
            {
                col = -1;
                for (int i = 0; i < base.Columns.Count; i++) if (base.Columns[i].Visible) { col = i; break; }
            }
            if (col >= 0) CurrentCell = this[col, row];
            else if (Manager != null) Manager.Position = row;
        }

        public void MoveFirst() => MoveTo(0, Col);
        public void MoveLast() => MoveTo(RowCountInternal - 1, Col);
        public void MoveNext() => MoveTo(Bookmark + 1, Col);
        public void MovePrevious() => MoveTo(Bookmark - 1, Col);
        public void MoveRelative(int offset) => MoveTo(Bookmark + offset, Col);
        public void MoveRelative(int offset, int bookmark) => MoveTo(bookmark + offset, Col);

        /// <summary>Redisplays the grid with the current data of its source.</summary>
        public override void Refresh()
        {
            // The current cell stays where it was (and in view), as in the C1 grid.
            Point cell = CurrentCellAddress;
            if (!repainting) Manager?.Refresh();
            if (cell != CurrentCellAddress && cell.X >= 0 && cell.X < base.Columns.Count && cell.Y >= 0 && cell.Y < RowCountInternal && base.Columns[cell.X].Visible) CurrentCell = this[cell.X, cell.Y];
            base.Refresh();
        }

        // Mono's Control repaints a control that is enabled or disabled through Refresh, and a message
        // box disables its form: that only repaints, no rows are reloaded under an edit being checked.
        private bool repainting;

        protected override void OnEnabledChanged(EventArgs e)
        {
            repainting = true;
            try
            {
                base.OnEnabledChanged(e);
            }
            finally
            {
                repainting = false;
            }
        }

        /// <summary>Writes the edited row to the data source.</summary>
        public new void Update()
        {
            UpdateData();
        }

        public void UpdateData()
        {
            if (IsCurrentCellInEditMode) EndEdit();
            Manager?.EndCurrentEdit();
        }

        public void RefetchRow()
        {
            if (Bookmark >= 0) InvalidateRow(Bookmark);
        }

        public void RefetchRow(int row)
        {
            if (row >= 0 && row < Rows.Count) InvalidateRow(row);
        }

        private object BoundItem(int row)
        {
            CurrencyManager cm = Manager;
            if (cm != null && row >= 0 && row < cm.Count) return cm.List[row];
            return null;
        }

        // The cell whose edit BeforeColUpdate is checking: its column's Value is the edited value
        // there, and a value the handler sets is the one the edit commits (set), as is the cell's
        // own value when the edit changed nothing (same).
        private int editRow = -1, editCol = -1, setRow = -1, setCol = -1, sameRow = -1, sameCol = -1;
        private object editValue;

        internal object GetCellValue(C1DataColumn c, int row)
        {
            if (row < 0) return null;
            if (row == editRow && Columns.IndexOf(c) == editCol) return editValue;
            object item = BoundItem(row);
            if (item != null && c.DataField.Length > 0)
            {
                PropertyDescriptor p = Manager.GetItemProperties().Find(c.DataField, true);
                if (p != null) return p.GetValue(item);
            }
            int i = Columns.IndexOf(c);
            return row < Rows.Count && i < base.Columns.Count ? this[i, row].Value : null;
        }

        internal void SetCellValue(C1DataColumn c, int row, object value)
        {
            if (row < 0) return;
            if (row == editRow && Columns.IndexOf(c) == editCol)
            {
                editValue = value;
                setRow = editRow;
                setCol = editCol;
                return;
            }
            object item = BoundItem(row);
            if (item != null && c.DataField.Length > 0)
            {
                PropertyDescriptor p = Manager.GetItemProperties().Find(c.DataField, true);
                if (p != null)
                {
                    if (value == null || (value is string && (string)value == "" && p.PropertyType != typeof(string) && p.PropertyType != typeof(object)))
                        value = DBNull.Value;
                    p.SetValue(item, value);
                    if (row < Rows.Count) InvalidateRow(row);
                    return;
                }
            }
            int i = Columns.IndexOf(c);
            if (row < Rows.Count && i < base.Columns.Count) this[i, row].Value = value;
        }

        internal string GetCellText(C1DataColumn c, int row)
        {
            return FormatValue(c, row, GetCellValue(c, row));
        }

        private string FormatValue(C1DataColumn c, int row, object value)
        {
            value = c.ValueItems.Display(value);
            string text;
            if (value == null || value is DBNull) text = "";
            else if (c.NumberFormat.Length > 0 && c.NumberFormat != "FormatText Event" && value is IFormattable)
                text = ((IFormattable)value).ToString(c.NumberFormat, null);
            else text = Convert.ToString(value);
            if (c.NumberFormat == "FormatText Event" && FormatText != null)
            {
                var e = new FormatTextEventArgs(Columns.IndexOf(c), c, row, text);
                FormatText(this, e);
                text = e.Value;
            }
            return text;
        }

        protected override void OnCellFormatting(DataGridViewCellFormattingEventArgs e)
        {
            base.OnCellFormatting(e);
            if (e.RowIndex < 0 || e.ColumnIndex < 0 || e.ColumnIndex >= Columns.Count) return;
            C1DataColumn c = Columns[e.ColumnIndex];
            if (!(base.Columns[e.ColumnIndex] is DataGridViewCheckBoxColumn))
            {
                // NumberFormat and FormatText format what is shown: the cell being edited holds its value.
                bool editing = IsCurrentCellInEditMode && CurrentCellAddress == new Point(e.ColumnIndex, e.RowIndex);
                e.Value = editing ? Convert.ToString(c.ValueItems.Display(e.Value)) : FormatValue(c, e.RowIndex, e.Value);
                e.FormattingApplied = true;
            }
            if (FetchRowStyles && FetchRowStyle != null)
            {
                var s = new Style();
                FetchRowStyle(this, new FetchRowStyleEventArgs(e.RowIndex, s));
                s.ApplyTo(e.CellStyle);
            }
            C1DisplayColumn d = Splits[0].DisplayColumns[c];
            if (d.FetchStyle && FetchCellStyle != null)
            {
                var s = new Style();
                FetchCellStyle(this, new FetchCellStyleEventArgs(e.RowIndex, e.ColumnIndex, d, s));
                s.ApplyTo(e.CellStyle);
            }
        }

        // A button cell shows its text on its style's background with the button at its right, as
        // in the C1 grid (Mono's button cell paints no background colour).
        protected override void OnCellPainting(DataGridViewCellPaintingEventArgs e)
        {
            base.OnCellPainting(e);
            if (e.Handled || e.RowIndex < 0 || e.ColumnIndex < 0 || !(base.Columns[e.ColumnIndex] is DataGridViewButtonColumn)) return;
            Rectangle r = e.CellBounds;
            int w = Math.Min(r.Width, 16);
            using (var back = new SolidBrush(e.CellStyle.BackColor)) e.Graphics.FillRectangle(back, r);
            e.Paint(e.ClipBounds, DataGridViewPaintParts.Border);
            TextRenderer.DrawText(e.Graphics, Convert.ToString(e.FormattedValue), e.CellStyle.Font, new Rectangle(r.Left + 2, r.Top, r.Width - w - 2, r.Height), e.CellStyle.ForeColor, TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis);
            ControlPaint.DrawButton(e.Graphics, new Rectangle(r.Right - w - 1, r.Top, w, r.Height - 1), ButtonState.Normal);
            e.Handled = true;
        }

        protected override void OnCellParsing(DataGridViewCellParsingEventArgs e)
        {
            base.OnCellParsing(e);
            if (e.ColumnIndex < 0 || e.ColumnIndex >= Columns.Count || e.ParsingApplied) return;
            // A translated value is stored as its value item, an empty text as no value.
            object value = Columns[e.ColumnIndex].ValueItems.Parse(e.Value);
            if (!Equals(value, e.Value)) { e.Value = value; e.ParsingApplied = true; return; }
            if (e.Value is string && (string)e.Value == "" && e.DesiredType != typeof(string) && e.DesiredType != typeof(object))
            {
                e.Value = DBNull.Value;
                e.ParsingApplied = true;
            }
        }

        protected override void OnCellValidating(DataGridViewCellValidatingEventArgs e)
        {
            base.OnCellValidating(e);
            if (!IsCurrentCellInEditMode || e.ColumnIndex >= Columns.Count) return;
            // An edit that changed nothing raises nothing (Mono's grid never marks the cell dirty),
            // and the cell keeps its value, not the text that showed it.
            sameRow = sameCol = -1;
            if (Equals(e.FormattedValue, this[e.ColumnIndex, e.RowIndex].FormattedValue))
            {
                editValue = this[e.ColumnIndex, e.RowIndex].Value;
                setRow = sameRow = e.RowIndex;
                setCol = sameCol = e.ColumnIndex;
                return;
            }
            ValueItems items = Columns[e.ColumnIndex].ValueItems;
            if (items.Validate && items.Values.Count > 0 && !items.Contains(e.FormattedValue))
            {
                e.Cancel = true;
                return;
            }
            // A value item typed as it is shown stands for its value, which the cell stores.
            editValue = items.Parse(e.FormattedValue);
            setRow = setCol = -1;
            if (!Equals(editValue, e.FormattedValue))
            {
                setRow = e.RowIndex;
                setCol = e.ColumnIndex;
            }
            if (BeforeColUpdate == null) return;
            var args = new BeforeColUpdateEventArgs(e.ColumnIndex, Columns[e.ColumnIndex], this[e.ColumnIndex, e.RowIndex].Value);
            editRow = e.RowIndex;
            editCol = e.ColumnIndex;
            try
            {
                BeforeColUpdate(this, args);
            }
            finally
            {
                editRow = editCol = -1;
            }
            // A refused value leaves the cell editing, its old value back in the editor.
            if (args.Cancel)
            {
                setRow = setCol = -1;
                e.Cancel = true;
                if (EditingControl != null) EditingControl.Text = Convert.ToString(this[e.ColumnIndex, e.RowIndex].FormattedValue);
            }
        }

        private bool rowDirty;

        protected override void OnCellValueChanged(DataGridViewCellEventArgs e)
        {
            base.OnCellValueChanged(e);
            if (e.RowIndex < 0 || e.ColumnIndex < 0 || e.ColumnIndex >= Columns.Count || building) return;
            // The edit committed, the cell takes the value that BeforeColUpdate's handler set.
            if (e.RowIndex == setRow && e.ColumnIndex == setCol)
            {
                setRow = setCol = -1;
                this[e.ColumnIndex, e.RowIndex].Value = editValue;
                return;
            }
            if (e.RowIndex == sameRow && e.ColumnIndex == sameCol) return;
            rowDirty = true;
            // Mono's grid never marks a combo cell dirty: the value picked or typed in its list is the
            // user's change.
            if (IsCurrentCellInEditMode && CurrentCell is DataGridViewComboBoxCell && CurrentCellAddress == new Point(e.ColumnIndex, e.RowIndex)) Change?.Invoke(this, EventArgs.Empty);
            // An edit being committed is reported once it has ended (CellEndEdit), as the C1 grid
            // does: a handler that refreshes the grid meanwhile would have it commit again.
            updatedCol = e.ColumnIndex;
            if (!IsCurrentCellInEditMode || CurrentCellAddress != new Point(e.ColumnIndex, e.RowIndex)) RaiseAfterColUpdate();
        }

        private int updatedCol = -1;

        private void RaiseAfterColUpdate()
        {
            int col = updatedCol;
            updatedCol = -1;
            if (col >= 0 && col < Columns.Count) AfterColUpdate?.Invoke(this, new ColEventArgs(col, Columns[col]));
        }

        protected override void OnCellEndEdit(DataGridViewCellEventArgs e)
        {
            base.OnCellEndEdit(e);
            setRow = setCol = sameRow = sameCol = -1;
            RaiseAfterColUpdate();
        }

        // The edit ends before the current cell moves, so that AfterColUpdate's handler, which may
        // reload the rows (Refresh), sees the edited row current and no move half done.
        protected override bool SetCurrentCellAddressCore(int columnIndex, int rowIndex, bool setAnchorCellAddress, bool validateCurrentCellAddress, bool throughMouseClick)
        {
            if (IsCurrentCellInEditMode && CurrentCellAddress != new Point(columnIndex, rowIndex) && !EndEdit()) return false;
            return base.SetCurrentCellAddressCore(columnIndex, rowIndex, setAnchorCellAddress, validateCurrentCellAddress, throughMouseClick);
        }

        protected override void OnRowValidated(DataGridViewCellEventArgs e)
        {
            base.OnRowValidated(e);
            if (!rowDirty) return;
            rowDirty = false;
            Manager?.EndCurrentEdit();
            AfterUpdate?.Invoke(this, EventArgs.Empty);
        }

        protected override void OnCurrentCellDirtyStateChanged(EventArgs e)
        {
            base.OnCurrentCellDirtyStateChanged(e);
            if (!IsCurrentCellDirty) return;
            Change?.Invoke(this, EventArgs.Empty);
            // Check boxes and combo lists take their value at once, as in the C1 grid.
            if (CurrentCell is DataGridViewCheckBoxCell || CurrentCell is DataGridViewComboBoxCell)
            {
                CommitEdit(DataGridViewDataErrorContexts.Commit);
                RaiseAfterColUpdate();
            }
        }

        protected override void OnEditingControlShowing(DataGridViewEditingControlShowingEventArgs e)
        {
            base.OnEditingControlShowing(e);
            var list = e.Control as ComboBox;
            if (list == null) return;
            list.SelectionChangeCommitted -= ListItemPicked;
            list.SelectionChangeCommitted += ListItemPicked;
            listTyped = "";
            list.KeyPress -= ListKeyTyped;
            list.KeyPress += ListKeyTyped;
        }

        // The keys typed in a row in a combo list: they pick the item that begins with them all, as
        // in the C1 grid (Mono's list has picked by the last key alone before its KeyPress event); a
        // key that no item continues with starts a new row of keys.
        private string listTyped = "";

        private void ListKeyTyped(object sender, KeyPressEventArgs e)
        {
            if (char.IsControl(e.KeyChar)) return;
            var list = (ComboBox)sender;
            int i = list.FindString(listTyped += e.KeyChar);
            if (i < 0) i = list.FindString(listTyped = e.KeyChar.ToString());
            if (i >= 0) list.SelectedIndex = i;
        }

        // An item picked in a combo list is the cell's value at once, and ComboSelect is raised.
        private void ListItemPicked(object sender, EventArgs e)
        {
            if (!(CurrentCell is DataGridViewComboBoxCell)) return;
            // ComboSelect names the column picked in, which AfterColUpdate's handler may have left (Refresh).
            int col = CurrentCell.ColumnIndex;
            CommitEdit(DataGridViewDataErrorContexts.Commit);
            RaiseAfterColUpdate();
            ComboSelect?.Invoke(this, new ColEventArgs(col, Columns[col]));
        }

        protected override void OnCurrentCellChanged(EventArgs e)
        {
            base.OnCurrentCellChanged(e);
            if (CurrentCell == null) return;
            if (CurrentCell.RowIndex == lastRow && CurrentCell.ColumnIndex == lastCol) return;
            var args = new RowColChangeEventArgs(lastRow, lastCol);
            lastRow = CurrentCell.RowIndex;
            lastCol = CurrentCell.ColumnIndex;
            RowColChange?.Invoke(this, args);
        }

        protected override void OnSelectionChanged(EventArgs e)
        {
            base.OnSelectionChanged(e);
            SelChange?.Invoke(this, new CancelEventArgs());
        }

        protected override void OnColumnHeaderMouseClick(DataGridViewCellMouseEventArgs e)
        {
            base.OnColumnHeaderMouseClick(e);
            if (e.ColumnIndex >= 0 && e.ColumnIndex < Columns.Count)
                HeadClick?.Invoke(this, new ColEventArgs(e.ColumnIndex, Columns[e.ColumnIndex]));
        }

        protected override void OnCellClick(DataGridViewCellEventArgs e)
        {
            base.OnCellClick(e);
            if (e.RowIndex < 0 || e.ColumnIndex < 0 || e.ColumnIndex >= Columns.Count || !allowUpdate) return;
            C1DataColumn c = Columns[e.ColumnIndex];
            if (!c.ValueItems.CycleOnClick || c.ValueItems.Values.Count == 0 || base.Columns[e.ColumnIndex].ReadOnly) return;
            object value = GetCellValue(c, e.RowIndex);
            int next = 0;
            for (int i = 0; i < c.ValueItems.Values.Count; i++)
                if (Convert.ToString(c.ValueItems.Values[i].Value) == Convert.ToString(value)) { next = (i + 1) % c.ValueItems.Values.Count; break; }
            SetCellValue(c, e.RowIndex, c.ValueItems.Values[next].Value);
        }

        protected override void OnCellContentClick(DataGridViewCellEventArgs e)
        {
            base.OnCellContentClick(e);
            if (e.RowIndex >= 0 && e.ColumnIndex >= 0 && base.Columns[e.ColumnIndex] is DataGridViewButtonColumn)
                ButtonClick?.Invoke(this, new ColEventArgs(e.ColumnIndex, Columns[e.ColumnIndex]));
            // Mono's check box ticks without marking the cell dirty, which left the tick to the cell's
            // end: it is the cell's value at once, as in the C1 grid.
            if (CurrentCell is ValueItemsCheckCell && IsCurrentCellInEditMode)
            {
                CommitEdit(DataGridViewDataErrorContexts.Commit);
                RaiseAfterColUpdate();
            }
        }

        protected override void OnDataError(bool displayErrorDialogIfNoHandler, DataGridViewDataErrorEventArgs e)
        {
            // A value the source refuses is shown to the user and the edit stays open.
            MessageBox.Show(this, e.Exception.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            e.ThrowException = false;
        }

        protected override void OnBindingContextChanged(EventArgs e)
        {
            base.OnBindingContextChanged(e);
            if (dataSource != null && Columns.Count == 0) SetDataBinding(dataSource, dataMember, false);
        }
    }

    /// <summary>A check box cell: the value that the code keeps (True or False, -1 or 0, or their
    /// text) is ticked as the Boolean that it stands for, which a tick stores.</summary>
    internal class ValueItemsCheckCell : DataGridViewCheckBoxCell
    {
        protected override object GetValue(int rowIndex)
        {
            object value = base.GetValue(rowIndex);
            if (value == null || value is DBNull || value is bool) return value;
            bool b;
            if (value is string && bool.TryParse((string)value, out b)) return b;
            return Convert.ToDouble(value) != 0;
        }
    }

    /// <summary>A cell of a combo list: the item picked is stored as its value item's value when the
    /// list shows translations (the grid shows the value translated).</summary>
    internal class ValueItemsComboCell : DataGridViewComboBoxCell
    {
        public override object ParseFormattedValue(object formattedValue, DataGridViewCellStyle cellStyle, TypeConverter formattedValueTypeConverter, TypeConverter valueTypeConverter)
        {
            var c = OwningColumn == null ? null : OwningColumn.Tag as C1DataColumn;
            object value = c == null ? formattedValue : c.ValueItems.Parse(formattedValue);
            if (!Equals(value, formattedValue)) return value;
            return base.ParseFormattedValue(formattedValue, cellStyle, formattedValueTypeConverter, valueTypeConverter);
        }
    }
}
