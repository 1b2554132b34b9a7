// Stand-in for DevExpress.Utils and DevExpress.Utils.Drawing (DevExpress appearance and painter
// classes): cell/header appearances and the header painter that the grid stand-in draws with.
using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;

namespace DevExpress.Utils
{
    public enum HorzAlignment { Default, Near, Center, Far }
    public enum VertAlignment { Default, Top, Center, Bottom }
    public enum DefaultBoolean { True, False, Default }
    public enum FormatType { None, Numeric, DateTime, Custom }

    public class FormatInfo
    {
        public FormatType FormatType { get; set; }
        public string FormatString { get; set; } = string.Empty;

        internal string Format(object value)
        {
            if (value == null || value is DBNull) return string.Empty;
            if (FormatType == FormatType.None || string.IsNullOrEmpty(FormatString)) return Convert.ToString(value);
            if (FormatString.Contains("{0")) return string.Format(FormatString, value);
            IFormattable formattable = value as IFormattable;
            return formattable != null ? formattable.ToString(FormatString, null) : Convert.ToString(value);
        }
    }

    public class TextOptions
    {
        public HorzAlignment HAlignment { get; set; }
        public VertAlignment VAlignment { get; set; }

        internal StringFormat ToStringFormat(HorzAlignment defaultH)
        {
            StringFormat format = new StringFormat(StringFormatFlags.NoWrap);
            format.Trimming = StringTrimming.EllipsisCharacter;
            HorzAlignment h = HAlignment == HorzAlignment.Default ? defaultH : HAlignment;
            format.Alignment = h == HorzAlignment.Center ? StringAlignment.Center : h == HorzAlignment.Far ? StringAlignment.Far : StringAlignment.Near;
            format.LineAlignment = VAlignment == VertAlignment.Top ? StringAlignment.Near : VAlignment == VertAlignment.Bottom ? StringAlignment.Far : StringAlignment.Center;
            return format;
        }
    }

    public class AppearanceOptions
    {
        public bool UseBackColor { get; set; }
        public bool UseForeColor { get; set; }
        public bool UseFont { get; set; }
        public bool UseBorderColor { get; set; }
        public bool UseTextOptions { get; set; }
    }

    /// <summary>Colours, font and text alignment of one painted element.</summary>
    public class AppearanceObject
    {
        private Color _backColor = Color.Empty;
        private Color _foreColor = Color.Empty;
        private Font _font;
        private int _updateCount;

        public AppearanceObject() { Options = new AppearanceOptions(); TextOptions = new TextOptions(); BorderColor = Color.Empty; }

        public event EventHandler Changed;

        public AppearanceOptions Options { get; private set; }
        public TextOptions TextOptions { get; private set; }
        public Color BorderColor { get; set; }
        public Color BackColor { get { return _backColor; } set { _backColor = value; Options.UseBackColor = true; OnChanged(); } }
        public Color ForeColor { get { return _foreColor; } set { _foreColor = value; Options.UseForeColor = true; OnChanged(); } }
        public Font Font { get { return _font ?? Control.DefaultFont; } set { _font = value; Options.UseFont = value != null; OnChanged(); } }

        public void BeginUpdate() { _updateCount++; }
        public void EndUpdate() { if (_updateCount > 0 && --_updateCount == 0) OnChanged(); }

        private void OnChanged()
        {
            if (_updateCount == 0 && Changed != null) Changed(this, EventArgs.Empty);
        }

        /// <summary>Copies the values this appearance sets onto target.</summary>
        internal void ApplyTo(AppearanceObject target)
        {
            if (Options.UseBackColor || !_backColor.IsEmpty) target._backColor = _backColor;
            if (Options.UseForeColor || !_foreColor.IsEmpty) target._foreColor = _foreColor;
            if (_font != null) target._font = _font;
            if (!BorderColor.IsEmpty) target.BorderColor = BorderColor;
            if (TextOptions.HAlignment != HorzAlignment.Default) target.TextOptions.HAlignment = TextOptions.HAlignment;
            if (TextOptions.VAlignment != VertAlignment.Default) target.TextOptions.VAlignment = TextOptions.VAlignment;
        }
    }
}

namespace DevExpress.Utils.Drawing
{
    public enum ObjectState { Normal = 0, Hot = 1, Pressed = 2, Disabled = 4, Selected = 8 }

    /// <summary>Graphics holder handed to painters.</summary>
    public class GraphicsCache
    {
        public GraphicsCache(Graphics graphics) { Graphics = graphics; }
        public Graphics Graphics { get; private set; }

        private static readonly Hashtable fonts = new Hashtable();

        /// <summary>The font in the given style, made once and kept for every later paint (the caller doesn't dispose it).</summary>
        public Font GetFont(Font font, FontStyle style)
        {
            string key = font.Name + "|" + font.Size + "|" + font.Unit + "|" + style;
            lock (fonts)
            {
                Font cached = (Font)fonts[key];
                if (cached == null) fonts[key] = cached = new Font(font, style);
                return cached;
            }
        }
    }

    public class ObjectInfoArgs
    {
        public Rectangle Bounds { get; set; }
        public ObjectState State { get; set; }
        public GraphicsCache Cache { get; set; }
        public Graphics Graphics { get; set; }
    }

    public abstract class ObjectPainter
    {
        public abstract void DrawObject(ObjectInfoArgs e);
    }

    public class SortedShapeObjectInfoArgs : ObjectInfoArgs
    {
        public bool Ascending { get; set; }
    }

    /// <summary>Draws the little sort triangle of a header.</summary>
    public class SortedShapeObjectPainter : ObjectPainter
    {
        public override void DrawObject(ObjectInfoArgs e)
        {
            SortedShapeObjectInfoArgs args = e as SortedShapeObjectInfoArgs;
            Graphics g = e.Graphics ?? (e.Cache != null ? e.Cache.Graphics : null);
            if (args == null || g == null || e.Bounds.Width <= 0 || e.Bounds.Height <= 0) return;
            int size = Math.Min(8, Math.Min(e.Bounds.Width, e.Bounds.Height));
            int x = e.Bounds.X + (e.Bounds.Width - size) / 2;
            int y = e.Bounds.Y + (e.Bounds.Height - size / 2) / 2;
            Point[] points = args.Ascending
                ? new[] { new Point(x, y + size / 2), new Point(x + size, y + size / 2), new Point(x + size / 2, y) }
                : new[] { new Point(x, y), new Point(x + size, y), new Point(x + size / 2, y + size / 2) };
            g.FillPolygon(SystemBrushes.ControlDark, points);
        }
    }

    public class DrawElementInfo
    {
        public DrawElementInfo(ObjectPainter elementPainter, ObjectInfoArgs elementInfo)
        {
            ElementPainter = elementPainter;
            ElementInfo = elementInfo;
        }
        public ObjectPainter ElementPainter { get; private set; }
        public ObjectInfoArgs ElementInfo { get; private set; }
    }

    public class DrawElementInfoCollection : CollectionBase
    {
        public DrawElementInfo this[int index] { get { return (DrawElementInfo)List[index]; } }

        public DrawElementInfo Add(ObjectPainter painter, ObjectInfoArgs info)
        {
            DrawElementInfo element = new DrawElementInfo(painter, info);
            List.Add(element);
            return element;
        }
    }

    public class HeaderObjectInfoArgs : ObjectInfoArgs
    {
        public HeaderObjectInfoArgs() { InnerElements = new DrawElementInfoCollection(); Appearance = new AppearanceObject(); }
        public string Caption { get; set; }
        public Rectangle CaptionRect { get; set; }
        public AppearanceObject Appearance { get; set; }
        public DrawElementInfoCollection InnerElements { get; private set; }
    }

    /// <summary>Draws a column header: background, caption, then the inner elements (sort mark)
    /// whose bounds are not empty.</summary>
    public class HeaderObjectPainter : ObjectPainter
    {
        public override void DrawObject(ObjectInfoArgs e)
        {
            HeaderObjectInfoArgs args = e as HeaderObjectInfoArgs;
            Graphics g = e.Graphics ?? (e.Cache != null ? e.Cache.Graphics : null);
            if (args == null || g == null) return;
            Rectangle r = args.Bounds;
            Color back = args.Appearance.BackColor.IsEmpty ? SystemColors.Control : args.Appearance.BackColor;
            if (args.State == ObjectState.Pressed) back = ControlPaint.Dark(back, 0.05f);
            using (SolidBrush brush = new SolidBrush(back)) g.FillRectangle(brush, r);
            ControlPaint.DrawBorder3D(g, r, args.State == ObjectState.Pressed ? Border3DStyle.SunkenOuter : Border3DStyle.RaisedInner);
            Color fore = args.Appearance.ForeColor.IsEmpty ? SystemColors.ControlText : args.Appearance.ForeColor;
            using (StringFormat format = args.Appearance.TextOptions.ToStringFormat(HorzAlignment.Near))
            using (SolidBrush brush = new SolidBrush(fore))
                g.DrawString(args.Caption ?? string.Empty, args.Appearance.Font, brush, args.CaptionRect, format);
            foreach (DrawElementInfo element in args.InnerElements)
            {
                if (element.ElementInfo.Bounds.IsEmpty) continue;
                element.ElementInfo.Graphics = g;
                element.ElementInfo.Cache = args.Cache;
                element.ElementPainter.DrawObject(element.ElementInfo);
            }
        }
    }
}
