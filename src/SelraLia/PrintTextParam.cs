/*
 * Settings for PrintContext text drawing: sizes in millimetres, colours as COLORREF ints, rotation
 * in degrees, and a frame that applies only when both sides are positive.
 */
using System.Drawing;

namespace SelraLia
{
    public class PrintTextParam
    {
        public SizeF Frame;
        public int TextColor;
        public int BackColor;
        public bool WhiteOnBlack;
        public int Rotation;
        public float FontHeight;
        public float FontWidth;
        public string FontName;
        public FontStyle Style;
        public StringAlignment Alignment;
        public StringAlignment LineAlignment;
    }
}
