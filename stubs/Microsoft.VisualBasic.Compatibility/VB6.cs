// Stand-in for Microsoft.VisualBasic.Compatibility.VB6 (the VB6 upgrade support library): the
// VB6 Format function, list item data, default buttons and the shift-key constants.
using System;
using System.Globalization;
using System.Text;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace Microsoft.VisualBasic.Compatibility.VB6
{
    public enum ShiftConstants : short
    {
        ShiftMask = 1,
        CtrlMask = 2,
        AltMask = 4
    }

    /// <summary>A list or combo item carrying the VB6 ItemData number beside its text.</summary>
    public class ListBoxItem
    {
        public string ItemString;
        public int ItemData;

        public ListBoxItem(string ItemString, int ItemData)
        {
            this.ItemString = ItemString;
            this.ItemData = ItemData;
        }

        public override string ToString()
        {
            return ItemString;
        }
    }

    [StandardModule]
    public static class Support
    {
        public static string Format(object Expression, string Style = "",
            FirstDayOfWeek DayOfWeek = FirstDayOfWeek.Sunday, FirstWeekOfYear WeekOfYear = FirstWeekOfYear.Jan1)
        {
            return VB6Format.Format(Expression, Style, DayOfWeek, WeekOfYear);
        }

        public static string GetItemString(ListControl LB, int Index)
        {
            object item = Items(LB)[Index];
            ListBoxItem lbi = item as ListBoxItem;
            return lbi != null ? lbi.ItemString : LB.GetItemText(item);
        }

        public static int GetItemData(ListControl LB, int Index)
        {
            ListBoxItem lbi = Items(LB)[Index] as ListBoxItem;
            return lbi != null ? lbi.ItemData : 0;
        }

        public static void SetDefault(Button Btn, bool Default)
        {
            Form form = Btn.FindForm();
            if (form == null) return;
            if (Default) form.AcceptButton = Btn;
            else if (form.AcceptButton == Btn) form.AcceptButton = null;
        }

        private static System.Collections.IList Items(ListControl LB)
        {
            ComboBox cb = LB as ComboBox;
            if (cb != null) return cb.Items;
            return ((ListBox)LB).Items;
        }
    }

    // The VB6 Format rules (VB6 formats, not .NET ones: "mm" is the month, "nn" the minutes,
    // "@" a character placeholder) on the current culture.
    internal static class VB6Format
    {
        public static string Format(object expr, string style, FirstDayOfWeek dow, FirstWeekOfYear woy)
        {
            if (expr == null || expr is DBNull) return "";
            if (string.IsNullOrEmpty(style)) return Conversions.ToString(expr);

            bool hasDigit = HasAny(style, "0#");
            bool isText = expr is string || expr is char;
            if (!hasDigit && HasAny(style, "@&<>!") && !HasAny(style, "dmyhnsqwc"))
                return FormatString(Conversions.ToString(expr), style);

            if (expr is DateTime)
                return hasDigit ? Conversions.ToString(expr) : FormatDate((DateTime)expr, style, dow, woy);

            bool numeric = !isText || Information.IsNumeric(expr);
            if (numeric && !hasDigit && HasAny(style, "dmyhnsqwc"))
                return FormatDate(DateTime.FromOADate(Conversions.ToDouble(expr)), style, dow, woy);
            if (numeric && (hasDigit || style.IndexOf('%') >= 0))
                return FormatNumber(Conversions.ToDouble(expr), style);
            if (isText && !numeric && Information.IsDate(expr) && HasAny(style, "dmyhnsqwc"))
                return FormatDate(Conversions.ToDate(expr), style, dow, woy);
            if (HasAny(style, "@&<>!")) return FormatString(Conversions.ToString(expr), style);
            return Conversions.ToString(expr);
        }

        // True when one of chars appears outside quotes and escapes.
        private static bool HasAny(string style, string chars)
        {
            bool quoted = false;
            for (int i = 0; i < style.Length; i++)
            {
                char c = style[i];
                if (c == '"') quoted = !quoted;
                else if (quoted) continue;
                else if (c == '\\') i++;
                else if (chars.IndexOf(char.ToLowerInvariant(c)) >= 0) return true;
            }
            return false;
        }

        private static string FormatString(string s, string style)
        {
            bool leftToRight = false;
            int casing = 0;
            var parts = new StringBuilder();
            int holders = 0;
            for (int i = 0; i < style.Length; i++)
            {
                char c = style[i];
                if (c == '!') leftToRight = true;
                else if (c == '<') casing = -1;
                else if (c == '>') casing = 1;
                else
                {
                    if (c == '@' || c == '&') holders++;
                    parts.Append(c);
                }
            }
            if (casing < 0) s = s.ToLower();
            else if (casing > 0) s = s.ToUpper();
            string fmt = parts.ToString();
            if (holders == 0) return s + Literal(fmt);

            // Characters beyond the placeholders go before the result (right-to-left fill) or
            // after it (left-to-right fill).
            var slots = new char?[holders];
            string extra;
            if (leftToRight)
            {
                for (int k = 0; k < holders && k < s.Length; k++) slots[k] = s[k];
                extra = s.Length > holders ? s.Substring(holders) : "";
            }
            else
            {
                int start = s.Length - holders;
                for (int k = 0; k < holders; k++)
                    if (start + k >= 0) slots[k] = s[start + k];
                extra = start > 0 ? s.Substring(0, start) : "";
            }
            var sb = new StringBuilder();
            if (!leftToRight) sb.Append(extra);
            int slot = 0;
            for (int i = 0; i < fmt.Length; i++)
            {
                char c = fmt[i];
                if (c == '@' || c == '&')
                {
                    char? v = slots[slot++];
                    if (v.HasValue) sb.Append(v.Value);
                    else if (c == '@') sb.Append(' ');
                }
                else if (c == '\\' && i + 1 < fmt.Length) sb.Append(fmt[++i]);
                else if (c == '"')
                {
                    int end = fmt.IndexOf('"', i + 1);
                    if (end < 0) end = fmt.Length;
                    sb.Append(fmt, i + 1, end - i - 1);
                    i = end;
                }
                else sb.Append(c);
            }
            if (leftToRight) sb.Append(extra);
            return sb.ToString();
        }

        private static string Literal(string fmt)
        {
            return fmt.Replace("\\", "").Replace("\"", "");
        }

        private static string FormatDate(DateTime d, string style, FirstDayOfWeek dow, FirstWeekOfYear woy)
        {
            DateTimeFormatInfo dfi = CultureInfo.CurrentCulture.DateTimeFormat;
            bool twelve = style.IndexOf("AM/PM", StringComparison.OrdinalIgnoreCase) >= 0
                || style.IndexOf("A/P", StringComparison.OrdinalIgnoreCase) >= 0
                || style.IndexOf("AMPM", StringComparison.OrdinalIgnoreCase) >= 0;
            var sb = new StringBuilder();
            bool afterHour = false;
            int i = 0;
            while (i < style.Length)
            {
                char c = style[i];
                char lc = char.ToLowerInvariant(c);
                int n = 1;
                while (i + n < style.Length && char.ToLowerInvariant(style[i + n]) == lc) n++;
                switch (lc)
                {
                    case 'd':
                        if (n == 1) sb.Append(d.Day);
                        else if (n == 2) sb.Append(d.Day.ToString("00"));
                        else if (n == 3) sb.Append(dfi.GetAbbreviatedDayName(d.DayOfWeek));
                        else if (n == 4) sb.Append(dfi.GetDayName(d.DayOfWeek));
                        else if (n == 5) sb.Append(d.ToString(dfi.ShortDatePattern, dfi));
                        else sb.Append(d.ToString(dfi.LongDatePattern, dfi));
                        break;
                    case 'm':
                        if (afterHour && n <= 2)
                            sb.Append(n == 1 ? d.Minute.ToString() : d.Minute.ToString("00"));
                        else if (n == 1) sb.Append(d.Month);
                        else if (n == 2) sb.Append(d.Month.ToString("00"));
                        else if (n == 3) sb.Append(dfi.GetAbbreviatedMonthName(d.Month));
                        else sb.Append(dfi.GetMonthName(d.Month));
                        break;
                    case 'y':
                        if (n == 1) sb.Append(d.DayOfYear);
                        else if (n == 2) sb.Append((d.Year % 100).ToString("00"));
                        else if (n == 4) sb.Append(d.Year.ToString("0000"));
                        else { n = 1; sb.Append(d.DayOfYear); }
                        break;
                    case 'h':
                        {
                            int h = d.Hour;
                            if (twelve) { h %= 12; if (h == 0) h = 12; }
                            n = Math.Min(n, 2);
                            sb.Append(n == 1 ? h.ToString() : h.ToString("00"));
                        }
                        break;
                    case 'n':
                        n = Math.Min(n, 2);
                        sb.Append(n == 1 ? d.Minute.ToString() : d.Minute.ToString("00"));
                        break;
                    case 's':
                        n = Math.Min(n, 2);
                        sb.Append(n == 1 ? d.Second.ToString() : d.Second.ToString("00"));
                        break;
                    case 'w':
                        if (n == 1) sb.Append(DateAndTime.Weekday(d, dow));
                        else { n = 2; sb.Append(DateAndTime.DatePart(DateInterval.WeekOfYear, d, dow, woy)); }
                        break;
                    case 'q':
                        n = 1;
                        sb.Append((d.Month - 1) / 3 + 1);
                        break;
                    case 'c':
                        n = 1;
                        sb.Append(Conversions.ToString(d));
                        break;
                    case 't':
                        if (n >= 5) { n = 5; sb.Append(d.ToString(dfi.LongTimePattern, dfi)); }
                        else sb.Append(style, i, n);
                        break;
                    case '/':
                        n = 1;
                        sb.Append(dfi.DateSeparator);
                        break;
                    case ':':
                        n = 1;
                        sb.Append(dfi.TimeSeparator);
                        break;
                    case 'a':
                        if (string.Compare(style, i, "AM/PM", 0, 5, StringComparison.OrdinalIgnoreCase) == 0)
                        {
                            bool upper = char.IsUpper(c);
                            string s = d.Hour < 12 ? "AM" : "PM";
                            sb.Append(upper ? s : s.ToLower());
                            n = 5;
                        }
                        else if (string.Compare(style, i, "AMPM", 0, 4, StringComparison.OrdinalIgnoreCase) == 0)
                        {
                            sb.Append(d.Hour < 12 ? dfi.AMDesignator : dfi.PMDesignator);
                            n = 4;
                        }
                        else if (string.Compare(style, i, "A/P", 0, 3, StringComparison.OrdinalIgnoreCase) == 0)
                        {
                            string s = d.Hour < 12 ? "A" : "P";
                            sb.Append(char.IsUpper(c) ? s : s.ToLower());
                            n = 3;
                        }
                        else { n = 1; sb.Append(c); }
                        break;
                    case '\\':
                        n = 1;
                        if (i + 1 < style.Length) { sb.Append(style[i + 1]); n = 2; }
                        break;
                    case '"':
                        {
                            int end = style.IndexOf('"', i + 1);
                            if (end < 0) end = style.Length;
                            sb.Append(style, i + 1, end - i - 1);
                            n = end - i + 1;
                        }
                        break;
                    default:
                        n = 1;
                        sb.Append(c);
                        break;
                }
                // "m" right after "h" (separators between allowed) means minutes.
                if (lc == 'h') afterHour = true;
                else if (lc != ':' && lc != ' ' && lc != '.') afterHour = false;
                i += Math.Max(n, 1);
            }
            return sb.ToString();
        }

        private static string FormatNumber(double value, string style)
        {
            string[] sections = SplitSections(style);
            string section = sections[0];
            bool minus = value < 0;
            if (value < 0 && sections.Length > 1 && sections[1].Length > 0) { section = sections[1]; minus = false; value = -value; }
            else if (value == 0 && sections.Length > 2 && sections[2].Length > 0) section = sections[2];
            if (value < 0) value = -value;

            NumberFormatInfo nfi = CultureInfo.CurrentCulture.NumberFormat;
            // Split the section into the integer and the fraction part of the format.
            var intFmt = new StringBuilder();
            var fracFmt = new StringBuilder();
            bool inFrac = false, grouping = false, percent = false;
            for (int i = 0; i < section.Length; i++)
            {
                char c = section[i];
                if (c == '"')
                {
                    int end = section.IndexOf('"', i + 1);
                    if (end < 0) end = section.Length;
                    foreach (char q in section.Substring(i + 1, end - i - 1)) (inFrac ? fracFmt : intFmt).Append('\u0001').Append(q);
                    i = end;
                    continue;
                }
                if (c == '\\' && i + 1 < section.Length) { (inFrac ? fracFmt : intFmt).Append('\u0001').Append(section[++i]); continue; }
                if (c == '.' && !inFrac) { inFrac = true; continue; }
                if (c == ',' && !inFrac) { grouping = true; continue; }
                if (c == '%') percent = true;
                (inFrac ? fracFmt : intFmt).Append(c);
            }
            if (percent) value *= 100;

            int fracHolders = 0, fracMin = 0;
            string ff = fracFmt.ToString();
            for (int i = 0; i < ff.Length; i++)
            {
                if (ff[i] == '\u0001') { i++; continue; }
                if (ff[i] == '0' || ff[i] == '#') { fracHolders++; if (ff[i] == '0') fracMin = fracHolders; }
            }
            value = Math.Round(value, fracHolders, MidpointRounding.AwayFromZero);
            string digits = value.ToString("F" + fracHolders, CultureInfo.InvariantCulture);
            string intDigits = digits, fracDigits = "";
            int dot = digits.IndexOf('.');
            if (dot >= 0) { intDigits = digits.Substring(0, dot); fracDigits = digits.Substring(dot + 1); }
            if (intDigits == "0") intDigits = "";
            while (fracDigits.Length > fracMin && fracDigits.EndsWith("0")) fracDigits = fracDigits.Substring(0, fracDigits.Length - 1);

            string fi = intFmt.ToString();
            int intMin = 0, intHolders = 0;
            bool seenZero = false;
            for (int i = 0; i < fi.Length; i++)
            {
                if (fi[i] == '\u0001') { i++; continue; }
                if (fi[i] == '0' || fi[i] == '#') { intHolders++; if (fi[i] == '0') seenZero = true; if (seenZero) intMin++; }
            }
            intDigits = intDigits.PadLeft(intMin, '0');

            var result = new StringBuilder();
            if (grouping)
            {
                // Literals before the first placeholder stay in front, the rest go behind.
                int first = IndexOfHolder(fi), last = LastIndexOfHolder(fi);
                result.Append(Unmark(first < 0 ? fi : fi.Substring(0, first)));
                result.Append(Group(intDigits, nfi.NumberGroupSeparator));
                if (last >= 0) result.Append(Unmark(fi.Substring(last + 1)));
            }
            else
            {
                // Right to left: each placeholder takes the next digit; the leftmost one takes the
                // remaining digits.
                var chars = new System.Collections.Generic.List<string>();
                int di = intDigits.Length;
                int holdersLeft = intHolders;
                for (int i = fi.Length - 1; i >= 0; i--)
                {
                    char c = fi[i];
                    if (i > 0 && fi[i - 1] == '\u0001') { chars.Add(c.ToString()); i--; continue; }
                    if (c == '0' || c == '#')
                    {
                        holdersLeft--;
                        if (holdersLeft == 0) { chars.Add(intDigits.Substring(0, di)); di = 0; }
                        else if (di > 0) { chars.Add(intDigits[di - 1].ToString()); di--; }
                    }
                    else chars.Add(c.ToString());
                }
                if (intHolders == 0) chars.Insert(0, intDigits);
                for (int k = chars.Count - 1; k >= 0; k--) result.Append(chars[k]);
            }
            if (inFrac)
            {
                result.Append(nfi.NumberDecimalSeparator);
                int k = 0;
                for (int i = 0; i < ff.Length; i++)
                {
                    if (ff[i] == '\u0001') { result.Append(ff[++i]); continue; }
                    if (ff[i] == '0' || ff[i] == '#') { if (k < fracDigits.Length) result.Append(fracDigits[k]); k++; }
                    else result.Append(ff[i]);
                }
            }
            string text = result.ToString();
            if (minus && HasDigit(text)) text = "-" + text;
            return text;
        }

        private static bool HasDigit(string s)
        {
            foreach (char c in s) if (c >= '1' && c <= '9') return true;
            return false;
        }

        private static int IndexOfHolder(string f)
        {
            for (int i = 0; i < f.Length; i++) { if (f[i] == '\u0001') { i++; continue; } if (f[i] == '0' || f[i] == '#') return i; }
            return -1;
        }

        private static int LastIndexOfHolder(string f)
        {
            int last = -1;
            for (int i = 0; i < f.Length; i++) { if (f[i] == '\u0001') { i++; continue; } if (f[i] == '0' || f[i] == '#') last = i; }
            return last;
        }

        private static string Unmark(string f)
        {
            var sb = new StringBuilder();
            for (int i = 0; i < f.Length; i++)
            {
                if (f[i] == '\u0001') { if (i + 1 < f.Length) sb.Append(f[++i]); continue; }
                if (f[i] != '0' && f[i] != '#') sb.Append(f[i]);
            }
            return sb.ToString();
        }

        private static string Group(string digits, string sep)
        {
            var sb = new StringBuilder();
            for (int i = 0; i < digits.Length; i++)
            {
                if (i > 0 && (digits.Length - i) % 3 == 0) sb.Append(sep);
                sb.Append(digits[i]);
            }
            return sb.ToString();
        }

        private static string[] SplitSections(string style)
        {
            var list = new System.Collections.Generic.List<string>();
            var sb = new StringBuilder();
            bool quoted = false;
            for (int i = 0; i < style.Length; i++)
            {
                char c = style[i];
                if (c == '"') quoted = !quoted;
                if (c == '\\' && !quoted && i + 1 < style.Length) { sb.Append(c).Append(style[++i]); continue; }
                if (c == ';' && !quoted) { list.Add(sb.ToString()); sb.Clear(); continue; }
                sb.Append(c);
            }
            list.Add(sb.ToString());
            return list.ToArray();
        }
    }
}
