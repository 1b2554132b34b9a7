// Stand-in for SCHEDOCXLib / AxSCHEDOCXLib (the Schedule/OCX time-bar scheduler ActiveX
// control): rows of resources and time bars (begin, end, resource) kept in numbered slots, drawn
// on a day scale; the user draws a new bar by dragging in a row, moves or stretches a bar with the
// mouse, and right-clicks bars and row labels.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using Microsoft.VisualBasic.CompilerServices;

namespace SCHEDOCXLib
{
    /// <summary>Values of an indexed property of the control (e.g. TBBeg(i)).</summary>
    public class Indexed<T>
    {
        private readonly Func<int, T> get;
        private readonly Action<int, T> set;

        internal Indexed(Func<int, T> get, Action<int, T> set)
        {
            this.get = get;
            this.set = set;
        }

        public T this[int Index]
        {
            get { return get(Index); }
            set { set(Index, value); }
        }
    }

    public class Indexed2<T>
    {
        private readonly Dictionary<long, T> values = new Dictionary<long, T>();

        public T this[int Index1, int Index2]
        {
            get { T v; return values.TryGetValue(((long)Index1 << 32) | (uint)Index2, out v) ? v : default(T); }
            set { values[((long)Index1 << 32) | (uint)Index2] = value; }
        }
    }
}

namespace AxSCHEDOCXLib
{
    using SCHEDOCXLib;

    public class _DSchedOCXEvents_BarMidRightSingleClickEvent { public int timeBlock; }
    public class _DSchedOCXEvents_CellRightSingleClickEvent { public int col; public int row; }
    public class _DSchedOCXEvents_TBChangedEvent { public int timeBlock; }
    public class _DSchedOCXEvents_TBPullDownEvent { public int resource; }
    public class _DSchedOCXEvents_TBPullDownEndEvent { public int tBChanged; public int timeBlock; }

    public delegate void _DSchedOCXEvents_BarMidRightSingleClickEventHandler(object sender, _DSchedOCXEvents_BarMidRightSingleClickEvent e);
    public delegate void _DSchedOCXEvents_CellRightSingleClickEventHandler(object sender, _DSchedOCXEvents_CellRightSingleClickEvent e);
    public delegate void _DSchedOCXEvents_TBChangedEventHandler(object sender, _DSchedOCXEvents_TBChangedEvent e);
    public delegate void _DSchedOCXEvents_TBPullDownEventHandler(object sender, _DSchedOCXEvents_TBPullDownEvent e);
    public delegate void _DSchedOCXEvents_TBPullDownEndEventHandler(object sender, _DSchedOCXEvents_TBPullDownEndEvent e);

    public class AxSchedOCX : Control, ISupportInitialize
    {
        private class Bar { public string Beg = "", End = ""; public int Resource; }
        private class Res { public string Name = ""; public int BarStyle; }

        private static readonly Color[] BarColors =
        {
            Color.SteelBlue, Color.IndianRed, Color.SeaGreen, Color.Goldenrod,
            Color.MediumPurple, Color.DarkOrange, Color.Teal, Color.SlateGray
        };

        private readonly List<Bar> bars = new List<Bar>();
        private readonly List<Res> resources = new List<Res>();
        private readonly Dictionary<string, int> tsValues = new Dictionary<string, int>();
        private readonly string[] tsBeg = new string[2], tsEnd = new string[2], tsView = new string[2];
        private readonly HScrollBar scroll = new HScrollBar();
        private bool redraw = true;

        private const int LabelWidth = 140, RowHeight = 22, HeadHeight = 36, DayWidth = 20;

        public event _DSchedOCXEvents_BarMidRightSingleClickEventHandler BarMidRightSingleClick;
        public event _DSchedOCXEvents_CellRightSingleClickEventHandler CellRightSingleClick;
        public event _DSchedOCXEvents_TBChangedEventHandler TBChanged;
        public event _DSchedOCXEvents_TBPullDownEventHandler TBPullDown;
        public event _DSchedOCXEvents_TBPullDownEndEventHandler TBPullDownEnd;

        public AxSchedOCX()
        {
            DoubleBuffered = true;
            SetStyle(ControlStyles.ResizeRedraw, true);
            scroll.Dock = DockStyle.Bottom;
            scroll.Scroll += (s, e) => { tsView[0] = Conversions.ToString(ScaleStart.AddDays(scroll.Value)); Invalidate(); };
            Controls.Add(scroll);

            TBBeg = new Indexed<string>(i => bars[i].Beg, (i, v) => { bars[i].Beg = v; Changed(); });
            TBEnd = new Indexed<string>(i => bars[i].End, (i, v) => { bars[i].End = v; Changed(); });
            TBResource = new Indexed<int>(i => bars[i].Resource, (i, v) => { bars[i].Resource = v; Changed(); });
            TBIsEmpty = new Indexed<bool>(i => IsEmpty(bars[i]), null);
            TBDelete = new Indexed<int>(null, (i, v) => { if (v != 0) { bars.RemoveAt(i); bars.Add(new Bar()); Changed(); } });
            ResName = new Indexed<string>(i => resources[i].Name, (i, v) => { resources[i].Name = v ?? ""; Changed(); });
            ResBarDefault = new Indexed<int>(i => resources[i].BarStyle, (i, v) => { resources[i].BarStyle = v; Changed(); });
            ResIsEmpty = new Indexed<bool>(i => resources[i].Name.Length == 0, null);
            ResDelete = new Indexed<int>(null, (i, v) => { if (v != 0) DeleteResource(i); });
            ResInsert = new Indexed<int>(null, (i, v) => { if (v != 0) InsertResource(i); });
            TSDateTimeBeg = new Indexed<string>(i => tsBeg[i], (i, v) => { tsBeg[i] = v; UpdateScroll(); });
            TSDateTimeEnd = new Indexed<string>(i => tsEnd[i], (i, v) => { tsEnd[i] = v; UpdateScroll(); });
            TSDateTimeView = new Indexed<string>(i => tsView[i] ?? tsBeg[i], (i, v) => { tsView[i] = v; UpdateScroll(); });
            TSMajor = TimeScale("Major");
            TSMajorFormat = TimeScale("MajorFormat");
            TSMajorFontOrient = TimeScale("MajorFontOrient");
            TSMinor = TimeScale("Minor");
            TSMinorFormat = TimeScale("MinorFormat");
            TSMajorPercent = TimeScale("MajorPercent");
            TSMinorFontSizePercent = TimeScale("MinorFontSizePercent");
            TSThumbWindow = TimeScale("ThumbWindow");
        }

        private Indexed<int> TimeScale(string name)
        {
            return new Indexed<int>(i => { int v; return tsValues.TryGetValue(name + i, out v) ? v : 0; },
                (i, v) => { tsValues[name + i] = v; Changed(); });
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public AxHost.State OcxState { get; set; }

        public bool Redraw
        {
            get { return redraw; }
            set { redraw = value; if (value) Invalidate(); }
        }

        public int DisplayMode { get; set; }
        public int ResSort { get; set; }
        public string LegendTitle { get; set; }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)] public Indexed<string> TBBeg { get; }
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)] public Indexed<string> TBEnd { get; }
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)] public Indexed<int> TBResource { get; }
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)] public Indexed<bool> TBIsEmpty { get; }
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)] public Indexed<int> TBDelete { get; }
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)] public Indexed<string> ResName { get; }
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)] public Indexed<int> ResBarDefault { get; }
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)] public Indexed<bool> ResIsEmpty { get; }
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)] public Indexed<int> ResDelete { get; }
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)] public Indexed<int> ResInsert { get; }
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)] public Indexed<string> TSDateTimeBeg { get; }
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)] public Indexed<string> TSDateTimeEnd { get; }
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)] public Indexed<string> TSDateTimeView { get; }
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)] public Indexed<int> TSMajor { get; }
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)] public Indexed<int> TSMajorFormat { get; }
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)] public Indexed<int> TSMajorFontOrient { get; }
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)] public Indexed<int> TSMinor { get; }
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)] public Indexed<int> TSMinorFormat { get; }
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)] public Indexed<int> TSMajorPercent { get; }
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)] public Indexed<int> TSMinorFontSizePercent { get; }
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)] public Indexed<int> TSThumbWindow { get; }
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)] public Indexed2<string> MonthNameStrings { get; } = new Indexed2<string>();
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)] public Indexed2<string> WeekDayStrings { get; } = new Indexed2<string>();
        private readonly Indexed2<string> TimeUnitStringsTable = new Indexed2<string>();
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)] public Indexed<string> TimeUnitStrings => new Indexed<string>(i => TimeUnitStringsTable[i, 0], (i, v) => TimeUnitStringsTable[i, 0] = v);
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)] public Indexed<string> ResColLabel => new Indexed<string>(i => colLabels[i, 0], (i, v) => { colLabels[i, 0] = v; Changed(); });
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)] public Indexed<string> TBColLabel => new Indexed<string>(i => colLabels[i, 1], (i, v) => colLabels[i, 1] = v);
        private readonly Indexed2<string> colLabels = new Indexed2<string>();

        public string get_TBEnd(int Index) => TBEnd[Index];
        public void set_TBEnd(int Index, string Value) { TBEnd[Index] = Value; }
        public void set_TBBeg(int Index, string Value) { TBBeg[Index] = Value; }
        public string get_TBBeg(int Index) => TBBeg[Index];
        public bool get_TBIsEmpty(int Index) => TBIsEmpty[Index];
        public int get_TBResource(int Index) => TBResource[Index];
        public void set_TBResource(int Index, int Value) { TBResource[Index] = Value; }
        public void set_TBDelete(int Index, int Value) { TBDelete[Index] = Value; }

        /// <summary>Number of time-bar slots.</summary>
        public int TBMax
        {
            get { return bars.Count; }
            set
            {
                while (bars.Count < value) bars.Add(new Bar());
                if (bars.Count > value) bars.RemoveRange(value, bars.Count - value);
                Changed();
            }
        }

        /// <summary>First free time-bar slot, -1 when all are used.</summary>
        public int TBNextEmpty
        {
            get
            {
                for (int i = 0; i < bars.Count; i++) if (IsEmpty(bars[i])) return i;
                return -1;
            }
        }

        /// <summary>Number of resource rows.</summary>
        public int ResMax
        {
            get { return resources.Count; }
            set
            {
                while (resources.Count < value) resources.Add(new Res());
                if (resources.Count > value) resources.RemoveRange(value, resources.Count - value);
                Changed();
            }
        }

        /// <summary>First resource row without a name, -1 when all have one.</summary>
        public int ResNextEmpty
        {
            get
            {
                for (int i = 0; i < resources.Count; i++) if (resources[i].Name.Length == 0) return i;
                return -1;
            }
        }

        /// <summary>Row of the resource of that name, -1 when there is none.</summary>
        public int ResourceNum(string Name)
        {
            for (int i = 0; i < resources.Count; i++) if (resources[i].Name == Name) return i;
            return -1;
        }

        private static bool IsEmpty(Bar bar) => bar.Beg.Length == 0 && bar.End.Length == 0;

        // A row inserted or deleted moves the bars of the rows below it with them; the bars of a
        // deleted row go too. The number of rows stays the same.
        private void InsertResource(int row)
        {
            resources.Insert(row, new Res());
            resources.RemoveAt(resources.Count - 1);
            foreach (Bar bar in bars) if (!IsEmpty(bar) && bar.Resource >= row) bar.Resource++;
            Changed();
        }

        private void DeleteResource(int row)
        {
            resources.RemoveAt(row);
            resources.Add(new Res());
            for (int i = bars.Count - 1; i >= 0; i--)
            {
                if (IsEmpty(bars[i])) continue;
                if (bars[i].Resource == row) { bars.RemoveAt(i); bars.Add(new Bar()); }
                else if (bars[i].Resource > row) bars[i].Resource--;
            }
            Changed();
        }

        private void Changed()
        {
            if (redraw) Invalidate();
        }

        private static DateTime? ToDate(string s)
        {
            if (string.IsNullOrEmpty(s)) return null;
            DateTime d;
            return DateTime.TryParse(s, CultureInfo.CurrentCulture, DateTimeStyles.None, out d) ? d : (DateTime?)null;
        }

        private DateTime ScaleStart => (ToDate(tsBeg[0]) ?? DateTime.Today.AddDays(-DateTime.Today.DayOfYear + 1)).Date;
        private DateTime ScaleEnd => (ToDate(tsEnd[0]) ?? ScaleStart.AddYears(1)).Date;
        private DateTime ViewStart => (ToDate(tsView[0]) ?? ScaleStart).Date;

        private void UpdateScroll()
        {
            int days = Math.Max(1, (int)(ScaleEnd - ScaleStart).TotalDays + 1);
            scroll.Minimum = 0;
            scroll.LargeChange = Math.Max(1, (Width - LabelWidth) / DayWidth);
            scroll.Maximum = days + scroll.LargeChange - 1;
            scroll.Value = Math.Max(0, Math.Min(days, (int)(ViewStart - ScaleStart).TotalDays));
            Changed();
        }

        private int XOf(DateTime d) => LabelWidth + (int)Math.Round((d - ViewStart).TotalDays * DayWidth);

        private DateTime DateAt(int x) => ViewStart.AddDays(Math.Floor((double)(x - LabelWidth) / DayWidth + 0.5));

        private int RowAt(int y) => y < HeadHeight ? -1 : (y - HeadHeight) / RowHeight;

        private Rectangle BarRect(Bar bar)
        {
            DateTime? b = ToDate(bar.Beg), e = ToDate(bar.End);
            if (b == null || e == null) return Rectangle.Empty;
            int x1 = XOf(b.Value), x2 = XOf(e.Value);
            return new Rectangle(x1, HeadHeight + bar.Resource * RowHeight + 3, Math.Max(2, x2 - x1), RowHeight - 6);
        }

        private int BarAt(Point p)
        {
            for (int i = bars.Count - 1; i >= 0; i--)
                if (!IsEmpty(bars[i]) && BarRect(bars[i]).Contains(p)) return i;
            return -1;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            Graphics g = e.Graphics;
            g.Clear(BackColor);
            int right = Width, bottom = Height - scroll.Height;
            g.SetClip(new Rectangle(0, 0, right, bottom));

            // Time scale: months above, days below.
            string label = colLabels[1, 0];
            TextRenderer.DrawText(g, label ?? "", Font, new Rectangle(0, HeadHeight / 2, LabelWidth, HeadHeight / 2), ForeColor, TextFormatFlags.Left);
            for (DateTime d = ViewStart; XOf(d) < right; d = d.AddDays(1))
            {
                int x = XOf(d);
                if (d.Day == 1 || d == ViewStart)
                {
                    string month = MonthNameStrings[d.Month - 1, 0] ?? CultureInfo.CurrentCulture.DateTimeFormat.GetMonthName(d.Month);
                    TextRenderer.DrawText(g, month + " " + d.Year, Font, new Point(x + 2, 2), ForeColor);
                    g.DrawLine(SystemPens.ControlDark, x, 0, x, bottom);
                }
                TextRenderer.DrawText(g, d.Day.ToString(), Font, new Rectangle(x, HeadHeight / 2, DayWidth, HeadHeight / 2), ForeColor, TextFormatFlags.HorizontalCenter);
                g.DrawLine(SystemPens.ControlLight, x, HeadHeight, x, bottom);
            }

            for (int r = 0; r < resources.Count; r++)
            {
                int y = HeadHeight + r * RowHeight;
                g.FillRectangle(SystemBrushes.Control, 0, y, LabelWidth, RowHeight);
                TextRenderer.DrawText(g, resources[r].Name, Font, new Rectangle(2, y, LabelWidth - 4, RowHeight), ForeColor, TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis);
                g.DrawLine(SystemPens.ControlDark, 0, y + RowHeight, right, y + RowHeight);
            }
            g.DrawLine(SystemPens.ControlDarkDark, LabelWidth, 0, LabelWidth, bottom);

            g.SetClip(new Rectangle(LabelWidth + 1, HeadHeight, Math.Max(0, right - LabelWidth - 1), Math.Max(0, bottom - HeadHeight)));
            foreach (Bar bar in bars)
            {
                if (IsEmpty(bar) || bar.Resource < 0 || bar.Resource >= resources.Count) continue;
                Rectangle rect = BarRect(bar);
                if (rect.IsEmpty) continue;
                using (var brush = new SolidBrush(BarColors[Math.Abs(resources[bar.Resource].BarStyle) % BarColors.Length]))
                    g.FillRectangle(brush, rect);
                g.DrawRectangle(Pens.Black, rect);
            }
            if (drag != null && dragBar < 0)
            {
                Rectangle r = new Rectangle(Math.Min(dragFrom.X, dragTo.X), HeadHeight + dragRow * RowHeight + 3, Math.Abs(dragTo.X - dragFrom.X), RowHeight - 6);
                g.DrawRectangle(Pens.Black, r);
            }
        }

        // Mouse: drag in an empty part of a row draws a new bar, drag on a bar moves it, drag on
        // its ends stretches it.
        private string drag;
        private int dragBar = -1, dragRow = -1;
        private Point dragFrom, dragTo;

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            int row = RowAt(e.Y);
            int bar = BarAt(e.Location);
            if (e.Button == MouseButtons.Right)
            {
                if (bar >= 0)
                    BarMidRightSingleClick?.Invoke(this, new _DSchedOCXEvents_BarMidRightSingleClickEvent { timeBlock = bar });
                else if (e.X < LabelWidth && row >= 0 && row < resources.Count)
                    CellRightSingleClick?.Invoke(this, new _DSchedOCXEvents_CellRightSingleClickEvent { col = 1, row = row });
                return;
            }
            if (e.Button != MouseButtons.Left || e.X <= LabelWidth || row < 0 || row >= resources.Count) return;
            dragFrom = dragTo = e.Location;
            dragRow = row;
            dragBar = bar;
            if (bar >= 0)
            {
                Rectangle r = BarRect(bars[bar]);
                drag = e.X - r.Left < 5 ? "beg" : r.Right - e.X < 5 ? "end" : "move";
            }
            else
            {
                drag = "new";
                TBPullDown?.Invoke(this, new _DSchedOCXEvents_TBPullDownEvent { resource = row });
            }
            Capture = true;
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            if (drag == null) return;
            dragTo = e.Location;
            Invalidate();
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            if (drag == null) return;
            string kind = drag;
            drag = null;
            Capture = false;
            int days = (int)Math.Round((double)(dragTo.X - dragFrom.X) / DayWidth);
            if (kind == "new")
            {
                DateTime a = DateAt(Math.Min(dragFrom.X, dragTo.X)), b = DateAt(Math.Max(dragFrom.X, dragTo.X));
                int changed = 0, slot = -1;
                if (b > a)
                {
                    slot = TBNextEmpty;
                    if (slot < 0) { bars.Add(new Bar()); slot = bars.Count - 1; }
                    bars[slot].Resource = dragRow;
                    bars[slot].Beg = Conversions.ToString(a);
                    bars[slot].End = Conversions.ToString(b);
                    changed = 1;
                }
                Invalidate();
                TBPullDownEnd?.Invoke(this, new _DSchedOCXEvents_TBPullDownEndEvent { tBChanged = changed, timeBlock = slot });
                return;
            }
            if (days == 0) return;
            Bar bar = bars[dragBar];
            DateTime beg = ToDate(bar.Beg).Value, end = ToDate(bar.End).Value;
            if (kind != "end") beg = beg.AddDays(days);
            if (kind != "beg") end = end.AddDays(days);
            if (end <= beg) return;
            bar.Beg = Conversions.ToString(beg);
            bar.End = Conversions.ToString(end);
            Invalidate();
            TBChanged?.Invoke(this, new _DSchedOCXEvents_TBChangedEvent { timeBlock = dragBar });
        }

        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);
            UpdateScroll();
        }

        public void BeginInit() { }

        public void EndInit() { }
    }
}
