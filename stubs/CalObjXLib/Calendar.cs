// Stand-in for CalObjXLib / AxCalObjXLib (the FarPoint Calendar ActiveX control): a month view
// with a date caption, month and week-day headers and day cells whose text and colours are set
// element by element (Element, ElementIndex, ElementText, ElementForeColor, ...).
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;

namespace CalObjXLib
{
    public enum ElementConstants
    {
        FpCElementMonth = 1,
        FpCElementMonthHead = 3,
        FpCElementWeekDayHead = 4,
        FpCElementDay = 6,
        CalendarDateElement = 6,
        FpCElementDateCaption = 8
    }

    public enum ElementTextStyleConstants
    {
        FpCStyleTextNormal = 0,
        FpCStyleTextWrapped = 4,
        smallElementText = 4
    }

    public enum FormatConstants
    {
        FpCMonth = 0,
        FpCMonthYear = 2
    }

    public enum WeekDayHdrConstants
    {
        FpCWDHShortName = 0,
        FpCWDHFullName = 2
    }

    public enum FirstDayOfWeekConstants
    {
        FpCFirstSunday = 0,
        FpCFirstMonday = 1
    }
}

namespace AxCalObjXLib
{
    public class _DfpCalendarEvents_ChangeEvent
    {
        public short oldDay, oldMonth, oldYear, newDay, newMonth, newYear;
    }

    public class _DfpCalendarEvents_DblClickEvent
    {
        public short currentDay, currentMonth, currentYear;
    }

    public class _DfpCalendarEvents_ViewChangeEvent
    {
        public short oldMonth, oldYear, newMonth, newYear;
    }

    public delegate void _DfpCalendarEvents_ChangeEventHandler(object sender, _DfpCalendarEvents_ChangeEvent e);
    public delegate void _DfpCalendarEvents_DblClickEventHandler(object sender, _DfpCalendarEvents_DblClickEvent e);
    public delegate void _DfpCalendarEvents_ViewChangeEventHandler(object sender, _DfpCalendarEvents_ViewChangeEvent e);

    /// <summary>Name list indexed from 1, as the control's LongMonthName/LongDayName properties.</summary>
    public class NameList
    {
        private readonly string[] names;
        private readonly Control owner;

        internal NameList(string[] names, Control owner)
        {
            this.names = names;
            this.owner = owner;
        }

        public string this[short Index]
        {
            get { return names[Index - 1]; }
            set { names[Index - 1] = value; owner.Invalidate(); }
        }
    }

    public class AxfpCalendar : Control, ISupportInitialize
    {
        // Look of one element (the day elements one each, indexed by day of the shown month).
        private class Look
        {
            public Color ForeColor = Color.Black;
            public Color BackColor = Color.Empty;
            public string Text = "";
            public CalObjXLib.ElementTextStyleConstants TextStyle;
            public bool TextWrap;
        }

        private readonly Dictionary<int, Look> looks = new Dictionary<int, Look>();
        private readonly string[] monthNames = new string[12];
        private readonly string[] dayNames = new string[7];
        private DateTime current = DateTime.Today;
        private DateTime dateMin = new DateTime(1900, 1, 1);
        private DateTime dateMax = new DateTime(2099, 12, 31);

        public event _DfpCalendarEvents_ChangeEventHandler Change;
        public new event _DfpCalendarEvents_DblClickEventHandler DblClick;
        public event _DfpCalendarEvents_ViewChangeEventHandler ViewChange;

        public AxfpCalendar()
        {
            DoubleBuffered = true;
            SetStyle(ControlStyles.ResizeRedraw | ControlStyles.Selectable, true);
            DateTimeFormatInfo dfi = CultureInfo.CurrentCulture.DateTimeFormat;
            for (int i = 0; i < 12; i++) monthNames[i] = dfi.MonthNames[i];
            for (int i = 0; i < 7; i++) dayNames[i] = dfi.DayNames[i];
            LongMonthName = new NameList(monthNames, this);
            LongDayName = new NameList(dayNames, this);
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public AxHost.State OcxState { get; set; }

        public CalObjXLib.ElementConstants Element { get; set; }
        public short ElementIndex { get; set; }
        public CalObjXLib.FormatConstants DisplayFormat { get; set; }
        public CalObjXLib.WeekDayHdrConstants WeekDayHeader { get; set; }

        public CalObjXLib.FirstDayOfWeekConstants FirstDayOfWeek
        {
            get { return firstDay; }
            set { firstDay = value; Invalidate(); }
        }
        private CalObjXLib.FirstDayOfWeekConstants firstDay;

        /// <summary>Month names, LongMonthName(1) being January.</summary>
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public NameList LongMonthName { get; }

        /// <summary>Day names, LongDayName(1) being Sunday.</summary>
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public NameList LongDayName { get; }

        public void set_LongMonthName(short Index, string Value) { LongMonthName[Index] = Value; }

        public void set_LongDayName(short Index, string Value) { LongDayName[Index] = Value; }

        public short Month => (short)current.Month;

        public short Year => (short)current.Year;

        /// <summary>Dates are given as "yyyyMMdd" strings.</summary>
        public string CurrentDate
        {
            get { return current.ToString("yyyyMMdd"); }
            set { SetCurrent(ParseDate(value), false); }
        }

        public string DateMin
        {
            get { return dateMin.ToString("yyyyMMdd"); }
            set { dateMin = ParseDate(value); }
        }

        public string DateMax
        {
            get { return dateMax.ToString("yyyyMMdd"); }
            set { dateMax = ParseDate(value); }
        }

        public Color ElementForeColor
        {
            get { return CurrentLook().ForeColor; }
            set { CurrentLook().ForeColor = value; Invalidate(); }
        }

        public Color ElementBackColor
        {
            get { return CurrentLook().BackColor; }
            set { CurrentLook().BackColor = value; Invalidate(); }
        }

        public string ElementText
        {
            get { return CurrentLook().Text; }
            set { CurrentLook().Text = value ?? ""; Invalidate(); }
        }

        public CalObjXLib.ElementTextStyleConstants ElementTextStyle
        {
            get { return CurrentLook().TextStyle; }
            set { CurrentLook().TextStyle = value; Invalidate(); }
        }

        public bool ElementTextWrap
        {
            get { return CurrentLook().TextWrap; }
            set { CurrentLook().TextWrap = value; Invalidate(); }
        }

        private static DateTime ParseDate(string s)
        {
            DateTime d;
            if (DateTime.TryParseExact(s, "yyyyMMdd", CultureInfo.InvariantCulture, DateTimeStyles.None, out d)) return d;
            return DateTime.Parse(s, CultureInfo.CurrentCulture);
        }

        private static int LookKey(CalObjXLib.ElementConstants element, int index)
        {
            return element == CalObjXLib.ElementConstants.FpCElementDay ? 1000 + index : (int)element;
        }

        private Look CurrentLook() => GetLook(LookKey(Element, ElementIndex));

        private Look GetLook(int key)
        {
            Look look;
            if (!looks.TryGetValue(key, out look)) looks[key] = look = new Look();
            return look;
        }

        private Look FindLook(int key)
        {
            Look look;
            return looks.TryGetValue(key, out look) ? look : null;
        }

        private void SetCurrent(DateTime d, bool fromUser)
        {
            if (d < dateMin) d = dateMin;
            if (d > dateMax) d = dateMax;
            DateTime old = current;
            current = d.Date;
            if (old.Month != current.Month || old.Year != current.Year)
            {
                // Day texts belong to the shown month.
                var dayKeys = new List<int>();
                foreach (int key in looks.Keys) if (key >= 1000) dayKeys.Add(key);
                foreach (int key in dayKeys) looks.Remove(key);
            }
            Invalidate();
            if (!fromUser) return;
            if (old != current)
                Change?.Invoke(this, new _DfpCalendarEvents_ChangeEvent
                {
                    oldDay = (short)old.Day, oldMonth = (short)old.Month, oldYear = (short)old.Year,
                    newDay = (short)current.Day, newMonth = (short)current.Month, newYear = (short)current.Year
                });
            if (old.Month != current.Month || old.Year != current.Year)
                ViewChange?.Invoke(this, new _DfpCalendarEvents_ViewChangeEvent
                {
                    oldMonth = (short)old.Month, oldYear = (short)old.Year,
                    newMonth = (short)current.Month, newYear = (short)current.Year
                });
        }

        // Layout: caption, month head (with previous/next arrows), week-day head, 6 rows of days.
        private Rectangle CaptionRect => new Rectangle(0, 0, Width, Font.Height * 2 + 4);
        private Rectangle MonthHeadRect => new Rectangle(0, CaptionRect.Bottom, Width, Font.Height + 6);
        private Rectangle WeekHeadRect => new Rectangle(0, MonthHeadRect.Bottom, Width, Font.Height + 4);

        private Rectangle DayRect(int cell)
        {
            int top = WeekHeadRect.Bottom;
            int w = Width / 7, h = Math.Max(1, (Height - top) / 6);
            return new Rectangle(cell % 7 * w, top + cell / 7 * h, w, h);
        }

        private int FirstCell()
        {
            var first = new DateTime(current.Year, current.Month, 1);
            return ((int)first.DayOfWeek - (int)firstDay + 7) % 7;
        }

        private int DayAt(Point p)
        {
            int days = DateTime.DaysInMonth(current.Year, current.Month), first = FirstCell();
            for (int cell = 0; cell < 42; cell++)
            {
                int day = cell - first + 1;
                if (day >= 1 && day <= days && DayRect(cell).Contains(p)) return day;
            }
            return 0;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            Graphics g = e.Graphics;
            Look month = FindLook((int)CalObjXLib.ElementConstants.FpCElementMonth) ?? new Look();
            using (var back = new SolidBrush(month.BackColor.IsEmpty ? BackColor : month.BackColor))
                g.FillRectangle(back, ClientRectangle);

            Look caption = FindLook((int)CalObjXLib.ElementConstants.FpCElementDateCaption) ?? new Look();
            DrawText(g, caption, current.ToString("D", CultureInfo.CurrentCulture) + " " + caption.Text.Trim('\r', '\n'),
                CaptionRect, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter | TextFormatFlags.WordBreak);

            Look head = FindLook((int)CalObjXLib.ElementConstants.FpCElementMonthHead) ?? new Look();
            string title = monthNames[current.Month - 1] + (DisplayFormat == CalObjXLib.FormatConstants.FpCMonthYear ? " " + current.Year : "");
            DrawText(g, head, "<", new Rectangle(0, MonthHeadRect.Top, 24, MonthHeadRect.Height), TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
            DrawText(g, head, title, new Rectangle(24, MonthHeadRect.Top, Width - 48, MonthHeadRect.Height), TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
            DrawText(g, head, ">", new Rectangle(Width - 24, MonthHeadRect.Top, 24, MonthHeadRect.Height), TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);

            Look week = FindLook((int)CalObjXLib.ElementConstants.FpCElementWeekDayHead) ?? new Look();
            int w = Width / 7;
            for (int i = 0; i < 7; i++)
            {
                string name = dayNames[(i + (int)firstDay) % 7];
                if (WeekDayHeader != CalObjXLib.WeekDayHdrConstants.FpCWDHFullName && name.Length > 3) name = name.Substring(0, 3);
                DrawText(g, week, name, new Rectangle(i * w, WeekHeadRect.Top, w, WeekHeadRect.Height), TextFormatFlags.HorizontalCenter | TextFormatFlags.EndEllipsis);
            }

            int days = DateTime.DaysInMonth(current.Year, current.Month), first = FirstCell();
            for (int cell = 0; cell < 42; cell++)
            {
                int day = cell - first + 1;
                if (day < 1 || day > days) continue;
                Rectangle r = DayRect(cell);
                Look look = FindLook(1000 + day) ?? new Look();
                if (day == current.Day)
                    g.FillRectangle(SystemBrushes.Highlight, r);
                else if (!look.BackColor.IsEmpty)
                    using (var b = new SolidBrush(look.BackColor)) g.FillRectangle(b, r);
                g.DrawRectangle(SystemPens.ControlDark, r.X, r.Y, r.Width - 1, r.Height - 1);
                TextRenderer.DrawText(g, day + look.Text, Font, Rectangle.Inflate(r, -2, -2),
                    day == current.Day ? SystemColors.HighlightText : look.ForeColor,
                    TextFormatFlags.Left | TextFormatFlags.Top | (look.TextWrap ? TextFormatFlags.WordBreak : TextFormatFlags.SingleLine));
            }
        }

        private void DrawText(Graphics g, Look look, string text, Rectangle r, TextFormatFlags flags)
        {
            if (!look.BackColor.IsEmpty)
                using (var b = new SolidBrush(look.BackColor)) g.FillRectangle(b, r);
            TextRenderer.DrawText(g, text, Font, r, look.ForeColor, flags);
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            Focus();
            if (MonthHeadRect.Contains(e.Location))
            {
                if (e.X < 24) SetCurrent(current.AddMonths(-1), true);
                else if (e.X > Width - 24) SetCurrent(current.AddMonths(1), true);
                return;
            }
            int day = DayAt(e.Location);
            if (day > 0) SetCurrent(new DateTime(current.Year, current.Month, day), true);
        }

        protected override void OnDoubleClick(EventArgs e)
        {
            base.OnDoubleClick(e);
            if (DayAt(PointToClient(MousePosition)) == 0) return;
            DblClick?.Invoke(this, new _DfpCalendarEvents_DblClickEvent
            {
                currentDay = (short)current.Day, currentMonth = (short)current.Month, currentYear = (short)current.Year
            });
        }

        protected override bool IsInputKey(Keys keyData)
        {
            Keys k = keyData & Keys.KeyCode;
            return k == Keys.Left || k == Keys.Right || k == Keys.Up || k == Keys.Down || base.IsInputKey(keyData);
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            switch (e.KeyCode)
            {
                case Keys.Left: SetCurrent(current.AddDays(-1), true); break;
                case Keys.Right: SetCurrent(current.AddDays(1), true); break;
                case Keys.Up: SetCurrent(current.AddDays(-7), true); break;
                case Keys.Down: SetCurrent(current.AddDays(7), true); break;
                case Keys.PageUp: SetCurrent(current.AddMonths(-1), true); break;
                case Keys.PageDown: SetCurrent(current.AddMonths(1), true); break;
            }
        }

        public void BeginInit() { }

        public void EndInit() { }
    }
}
