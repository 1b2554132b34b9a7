/*
 * Converts millimetre positions and sizes into device dots and draws text and Interleaved 2 of 5
 * barcodes with GDI, either into a new 16-bit bitmap (PrintText) or directly onto a caller's
 * device context (PrintTextDirect, PrintBarcodeDirect). Every text path builds a GDI font with
 * MakeFont, selects it into a DC, draws, selects the previous font back and then deletes the one
 * it made. Text is measured either on a shared 1x1 bitmap DC or on the target DC with the font
 * already selected. GetBitmapPixelData turns a rendered bitmap into 1-bit rows padded to a
 * multiple of 16 bits, with the first pixel of each byte in its most significant bit.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;
using System.Drawing;
using System.Drawing.Printing;

namespace SelraLia
{
    public class PrintContext
    {
        /// <summary>
        /// Rectangle in Win32 RECT field order, passed by reference to ExtTextOut as the clipping
        /// rectangle.
        /// </summary>
        public struct RECT
        {
            public int Left;
            public int Top;
            public int Right;
            public int Bottom;

            public RECT(int left, int top, int right, int bottom)
            {
                Left = left;
                Top = top;
                Right = right;
                Bottom = bottom;
            }

            /// <summary>
            /// Right and Bottom are the far corner pt + sz, so (2,3) with size (5,4) gives Right 7
            /// and Bottom 7.
            /// </summary>
            public RECT(Point pt, Size sz)
            {
                Left = pt.X;
                Top = pt.Y;
                Point point2 = pt + sz;
                Right = point2.X;
                Bottom = point2.Y;
            }

            /// <summary>
            /// Normalises two opposite corners so that Left &lt;= Right and Top &lt;= Bottom. For
            /// example, ptA (10,5) and ptB (4,8) give a size of (-6,3), so the width becomes 6 and
            /// ptA.X moves to 4, yielding Left 4, Top 5, Right 10, Bottom 8.
            /// </summary>
            public RECT(Point ptA, Point ptB)
            {
                Size sz = new Size(ptB.X - ptA.X, ptB.Y - ptA.Y);
                if (sz.Width < 0)
                {
                    sz.Width = -sz.Width;
                    ptA.X -= sz.Width;
                }
                if (sz.Height < 0)
                {
                    sz.Height = -sz.Height;
                    ptA.Y -= sz.Height;
                }
                Left = ptA.X;
                Top = ptA.Y;
                ptB = ptA + sz;
                Right = ptB.X;
                Bottom = ptB.Y;
            }
        }

        /// <summary>
        /// Managed mirror of the Win32 LOGFONT, marshalled with a Unicode face name held inline in
        /// 32 characters.
        /// </summary>
        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
        private struct LOGFONT
        {
            public const int LF_FACESIZE = 32;
            private const int FW_DONTCARE = 0;
            private const int FW_THIN = 100;
            private const int FW_EXTRALIGHT = 200;
            private const int FW_LIGHT = 300;
            private const int FW_NORMAL = 400;
            private const int FW_MEDIUM = 500;
            private const int FW_SEMIBOLD = 600;

            private const int FW_BOLD = 700;
            private const int FW_EXTRABOLD = 800;
            private const int FW_HEAVY = 900;
            private const byte OUT_DEFAULT_PRECIS = 0;
            private const byte OUT_STRING_PRECIS = 1;
            private const byte OUT_CHARACTER_PRECIS = 2;
            private const byte OUT_STROKE_PRECIS = 3;
            private const byte OUT_TT_PRECIS = 4;
            private const byte OUT_DEVICE_PRECIS = 5;
            private const byte OUT_RASTER_PRECIS = 6;
            private const byte OUT_TT_ONLY_PRECIS = 7;
            private const byte OUT_OUTLINE_PRECIS = 8;
            private const byte OUT_SCREEN_OUTLINE_PRECIS = 9;
            private const byte CLIP_DEFAULT_PRECIS = 0;
            private const byte CLIP_CHARACTER_PRECIS = 1;
            private const byte CLIP_STROKE_PRECIS = 2;
            private const byte DEFAULT_QUALITY = 0;
            private const byte DRAFT_QUALITY = 1;
            private const byte PROOF_QUALITY = 2;
            private const byte NONANTIALIASED_QUALITY = 3;
            private const byte ANTIALIASED_QUALITY = 4;
            private const byte DEFAULT_PITCH = 0;
            private const byte FIXED_PITCH = 1;
            private const byte VARIABLE_PITCH = 2;
            private const byte ANSI_CHARSET = 0;
            private const byte DEFAULT_CHARSET = 1;
            private const byte FF_DONTCARE = 0;
            private const byte FF_ROMAN = 16;
            private const byte FF_SWISS = 32;
            private const byte FF_MODERN = 48;
            private const byte FF_SCRIPT = 64;
            private const byte FF_DECORATIVE = 80;

            public int lfHeight;
            public int lfWidth;
            public int lfEscapement;
            public int lfOrientation;
            public int lfWeight;
            public byte lfItalic;
            public byte lfUnderline;
            public byte lfStrikeOut;
            public byte lfCharSet;
            public byte lfOutPrecision;
            public byte lfClipPrecision;
            public byte lfQuality;
            public byte lfPitchAndFamily;
            [MarshalAs(UnmanagedType.ByValTStr, SizeConst = LF_FACESIZE)]
            public string lfFaceName;

            /// <summary>
            /// rotation &gt; 0 is stored in both escapement and orientation as (360 - rotation) *
            /// 10, so 90 becomes 2700. Zero, negative and 360 all give 0. A null or empty name
            /// falls back to Arial. Bold maps to weight 700, and anything else maps to 0, which
            /// leaves the weight to GDI.
            /// </summary>
            public LOGFONT(int nHeight, int nWidth, string name, FontStyle style, int rotation)
            {
                int orientation;
                if (rotation > 0)
                {
                    orientation = (360 - rotation) * 10; // Counter-clockwise rotation in 10th of degrees
                }
                else
                {
                    orientation = 0;
                }

                lfHeight = nHeight;
                lfWidth = nWidth;
                lfFaceName = string.IsNullOrEmpty(name) ? "Arial" : name;
                lfOrientation = orientation;
                lfEscapement = orientation;
                lfWeight = (style & FontStyle.Bold) != 0 ? FW_BOLD : 0;
                lfItalic = (byte)((style & FontStyle.Italic) != 0 ? 1 : 0);
                lfUnderline = (byte)((style & FontStyle.Underline) != 0 ? 1 : 0);
                lfStrikeOut = (byte)((style & FontStyle.Strikeout) != 0 ? 1 : 0);
                lfCharSet = DEFAULT_CHARSET;
                lfOutPrecision = OUT_DEFAULT_PRECIS;
                lfClipPrecision = CLIP_DEFAULT_PRECIS;
                lfQuality = NONANTIALIASED_QUALITY;
                lfPitchAndFamily = DEFAULT_PITCH;
            }
        }

        [DllImport("gdi32", SetLastError = true, CharSet = CharSet.Unicode)]
        private static extern IntPtr CreateFontIndirect(ref LOGFONT lpLogFont);

        [DllImport("gdi32", SetLastError = true)]
        private static extern IntPtr DeleteObject(IntPtr gdiobj);

        [DllImport("gdi32", SetLastError = true)]
        private static extern IntPtr SelectObject(IntPtr hdc, IntPtr gdiobj);
        [DllImport("gdi32", SetLastError = true)]
        private static extern int SetBkMode(IntPtr hDC, BkModeEnum bkmode);

        private enum BkModeEnum
        {
            Transparent = 1,
            Opaque = 2
        }

        [DllImport("gdi32", SetLastError = true)]
        private static extern int SetTextColor(IntPtr hDC, Int32 crColor);

        [DllImport("gdi32", SetLastError = true)]
        private static extern int SetBkColor(IntPtr hDC, Int32 crColor);

        /// <summary>
        /// Black and white read the same as COLORREF values in any byte order, so these casts can
        /// be passed straight to SetTextColor and SetBkColor.
        /// </summary>
        private enum GDIColor
        {
            Black = 0x000000,
            White = 0xFFFFFF,
        };

        [DllImport("gdi32", SetLastError = true, CharSet = CharSet.Unicode)]
        private static extern int TextOut(IntPtr hDC, int x, int y, string lpString, int nCount);

        [Flags]
        public enum ETOOptions : uint
        {
            ETO_CLIPPED = 0x0004,
            ETO_GLYPH_INDEX = 0x0010,
            ETO_IGNORELANGUAGE = 0x1000,
            ETO_NUMERICSLATIN = 0x0800,
            ETO_NUMERICSLOCAL = 0x0400,
            ETO_OPAQUE = 0x0002,
            ETO_PDY = 0x2000,
            ETO_RTLREADING = 0x0800,
        }

        [DllImport("gdi32", SetLastError = true, CharSet = CharSet.Unicode)]
        private static extern bool ExtTextOut(
            IntPtr hdc,
            int X,
            int Y,
            ETOOptions fuOptions,
            [In] ref RECT lprc,
            string lpString,
            int nCount,
            [In] int[] lpDx
        );

        /// <summary>
        /// TA_LEFT, TA_TOP and TA_NOUPDATECP are all 0, so naming them in a combination adds
        /// nothing.
        /// </summary>
        [Flags]
        enum SetTextAlignFlags
        {
            TA_BASELINE = 24,
            TA_BOTTOM = 8,
            TA_CENTER = 6,
            TA_LEFT = 0,
            TA_NOUPDATECP = 0,
            TA_RIGHT = 2,
            TA_TOP = 0,
            TA_UPDATECP = 1
        }

        [DllImport("gdi32", SetLastError = true)]
        private static extern int SetTextAlign(IntPtr hDC, SetTextAlignFlags wFlags);

        /// <summary>
        /// Same layout as the Win32 SIZE that GetTextExtentPoint32 fills.
        /// </summary>
        private struct GdiSize
        {
            public Int32 cx;
            public Int32 cy;
        }

        [DllImport("gdi32", SetLastError = true, CharSet = CharSet.Unicode)]
        private static extern int GetTextExtentPoint32(IntPtr hDC, string szText, int nTextLen, ref GdiSize sizeText);

        /// <summary>
        /// Paper limits in device dots; PrintText clips against them only when they are greater
        /// than 0.
        /// </summary>
        private int _XMax;
        private int _YMax;
        /// <summary>
        /// Scale used by every millimetre to dot conversion in this class.
        /// </summary>
        private float _DotPerMM;

        /// <summary>
        /// Shared by every instance and used only to obtain a DC for GetTextExtent; its HDC is
        /// acquired and released around each measurement.
        /// </summary>
        private static Graphics _grBase = Graphics.FromImage(new Bitmap(1, 1));

        public PrintContext(int xmax, int ymax, float dotPerMM)
        {
            _XMax = xmax;
            _YMax = ymax;
            _DotPerMM = dotPerMM;
        }

        protected int XMax { get { return _XMax; } }
        protected int YMax { get { return _YMax; } }
        public float DotPerMM { get { return _DotPerMM; } }

        /// <summary>
        /// Rounds to the nearest dot, and Math.Round sends midpoints to the even value. At 12
        /// dots/mm, 2.5 mm gives 30, while an exact 2.5 dots would give 2.
        /// </summary>
        protected int MMToDeviceUnit(double value)
        {
            return (int)Math.Round(value * DotPerMM);
        }
        /// <summary>
        /// Inverse conversion without rounding, so 30 dots at 12 dots/mm gives 2.5 mm.
        /// </summary>
        protected float DeviceUnitToMM(int value)
        {
            return value / DotPerMM;
        }
        /// <summary>
        /// Renders text into a new white 16bpp bitmap sized to the frame or to the text, clipped to
        /// the paper. Returns the bitmap with its device-dot position, or null when nothing remains
        /// after clipping. The font is created with rotation 0; the rotation is not applied to the
        /// pixels and is only carried in the answer.
        /// </summary>
        public PrintTextAnswer PrintText(string text, PointF location, PrintTextParam param)
        {
            var pos = new Point(MMToDeviceUnit(location.X), MMToDeviceUnit(location.Y));

            var hFont = MakeFont(param.FontHeight, param.FontWidth, param.FontName, param.Style, 0);
            // Measured on the shared bitmap DC in the same dot units as the font height.
            var textSize = GetTextExtent(text, hFont);

            Size sz;
            Point dstorg;

            // The frame takes effect only when both sides are positive; otherwise the bitmap is
            // exactly the text extent and the text starts at (0,0).
            if (param.Frame.Width > 0 && param.Frame.Height > 0)
            {
                // A frame is defined. We need to clip the resulting bitmap and apply alignment to the text.
                sz = new Size(MMToDeviceUnit(param.Frame.Width), MMToDeviceUnit(param.Frame.Height));

                int movex = 0;
                int movey = 0;

                // The offsets go negative when the text is wider than the frame, so the text is
                // cut on the right or on both sides. With a frame 100 wide and text 60 wide, Far
                // gives 40 and Center gives 20.
                switch (param.Alignment)
                {
                    case StringAlignment.Near:
                        movex = 0;
                        break;
                    case StringAlignment.Far:
                        movex = sz.Width - textSize.Width;
                        break;
                    case StringAlignment.Center:
                        movex = (sz.Width - textSize.Width) / 2;
                        break;
                }

                // Near puts the text against the bottom of the frame and Far against the top,
                // which matches the vertical placement in ComputePositionAndClipping.
                switch (param.LineAlignment)
                {
                    case StringAlignment.Near:
                        movey = sz.Height - textSize.Height;
                        break;
                    case StringAlignment.Far:
                        movey = 0;
                        break;
                    case StringAlignment.Center:
                        movey = (sz.Height - textSize.Height) / 2;
                        break;
                }

                dstorg = new Point(movex, movey);
            }
            else
            {
                // No frame is defined. We need to transmit the full text size.
                sz = textSize;
                dstorg = new Point(0, 0);
            }

            // From here until the second exchange, sz.Width is compared with the Y axis and
            // sz.Height with the X axis. For 90 and 270 this swap puts the text height on the Y
            // side; for 0 and 180 the text width stays there.
            sz = ExchangeSize(sz, param.Rotation);
            dstorg = ExchangePosition(dstorg, param.Rotation);

            // With some rotation angles, we have to add or substract some values...
            switch (param.Rotation)
            {
                case 90:
                    pos.X -= sz.Height;
                    break;
                case 180:
                    pos.Y -= sz.Width;
                    pos.X -= sz.Height;
                    break;
                case 270:
                    pos.Y -= sz.Width;
                    break;
            }

            // An origin above the page is pulled to 0, shortening the extent and shifting the
            // drawing origin by the same amount. With pos.Y -5 and sz.Width 40, sz.Width becomes
            // 35, dstorg.Y drops by 5 and pos.Y becomes 0.
            if (pos.Y < 0)
            {
                sz.Width += pos.Y;
                dstorg.Y += pos.Y;
                pos.Y = 0;
            }
            if (pos.X < 0)
            {
                sz.Height += pos.X;
                dstorg.X += pos.X;
                pos.X = 0;
            }

            // Clip the text to fit on the paper.
            if (YMax > 0 && pos.Y + sz.Width > YMax)
            {
                sz.Width = YMax - pos.Y;
            }

            if (XMax > 0 && pos.X + sz.Height > XMax)
            {
                sz.Height = XMax - pos.X;
            }

            // Swapping again restores bitmap orientation, because each exchange is its own
            // inverse.
            sz = ExchangeSize(sz, param.Rotation);
            dstorg = ExchangePosition(dstorg, param.Rotation);

            // Text lying wholly off the paper leaves a zero or negative size, so the font is freed
            // here because no bitmap is made.
            if (sz.Width <= 0 || sz.Height <= 0)
            {
                DeleteObject(hFont);
                return null;
            }

            // Format16bppRgb555 is one of the two formats GetBitmapPixelData accepts.
            var printTextBitmap = new Bitmap(sz.Width, sz.Height, System.Drawing.Imaging.PixelFormat.Format16bppRgb555);

            var graph = Graphics.FromImage(printTextBitmap);
            // White is non-zero in RGB555, so untouched pixels become 1 bits in
            // GetPictureBytes16bpp, while black pixels (0) become 0 bits.
            graph.Clear(Color.White);

            var hdc = graph.GetHdc();
            // White on black uses an opaque background so each character cell is filled black
            // behind the white glyphs; otherwise the transparent mode leaves the white clear.
            if (param.WhiteOnBlack)
            {
                SetBkMode(hdc, BkModeEnum.Opaque);
                SetTextColor(hdc, (int)GDIColor.White);
                SetBkColor(hdc, (int)GDIColor.Black);
            }
            else
            {
                SetBkMode(hdc, BkModeEnum.Transparent);
                SetTextColor(hdc, (int)GDIColor.Black);
                SetBkColor(hdc, (int)GDIColor.White);
            }

            var oldFont = SelectObject(hdc, hFont);
            // dstorg can be negative, which places part of the text outside the bitmap so that it
            // is cut off.
            TextOut(hdc, dstorg.X, dstorg.Y, text, text.Length);
            SelectObject(hdc, oldFont);

            // The HDC has to be released before the Graphics is disposed.
            graph.ReleaseHdc();
            graph.Dispose();

            // The font is deleted only after SelectObject has taken it out of the DC.
            DeleteObject(hFont);

            // Ownership of the bitmap passes to the answer together with the device-dot position.
            return new PrintTextAnswer(printTextBitmap, pos, param.Rotation);
        }

        /// <summary>
        /// Only 90 and 270 swap the two values.
        /// </summary>
        private static Size ExchangeSize(Size value, int rotation)
        {
            return (rotation == 90 || rotation == 270) ? new Size(value.Height, value.Width) : value;
        }
        private static Point ExchangePosition(Point value, int rotation)
        {
            return (rotation == 90 || rotation == 270) ? new Point(value.Y, value.X) : value;
        }
        /// <summary>
        /// Draws the barcode bitmap onto the caller's DC at a device-dot position derived from
        /// location and rotation. When humanReadableInfo is not empty, it then prints that text 3
        /// mm away through PrintTextDirect.
        /// </summary>
        public void PrintBarcodeDirect(IntPtr hdc, PointF location, int rotation, float fHeight, float magnify, string humanReadableInfo, string data)
        {
            // magnify is raised to at least 1. Bar width rounds half to even, so 1.5 becomes 2 and
            // 2.5 becomes 2. Bar height is ceil(magnify * 2.5), so 1 becomes 3 and 1.5 becomes 4.
            if (magnify < 1)
            {
                magnify = 1;
            }
            var magnifyBarWidth = Convert.ToInt32(magnify);
            var magnifyBarHeight = (int)Math.Ceiling(magnify * 2.5);

            var height = MMToDeviceUnit(fHeight);

            var transient = Barcode.DrawBarcode2Of5Interleaved(data, height, magnifyBarWidth, magnifyBarHeight);
            var x = MMToDeviceUnit(location.X);
            var y = MMToDeviceUnit(location.Y);
            // The shifts make location a different corner of the image for each angle. At 0 it is
            // the bottom-left, at 90 the top-left, at 180 the top-right and at 270 the
            // bottom-right. Any other angle draws unrotated with no shift.
            switch (rotation)
            {
                case 0:
                    y -= transient.Height;
                    break;
                case 90:
                    transient.RotateFlip(RotateFlipType.Rotate90FlipNone);
                    break;
                case 180:
                    transient.RotateFlip(RotateFlipType.Rotate180FlipNone);
                    x -= transient.Width;
                    break;
                case 270:
                    transient.RotateFlip(RotateFlipType.Rotate270FlipNone);
                    x -= transient.Width;
                    y -= transient.Height;
                    break;
            }

            // The Graphics wrapping the caller's hdc is disposed right after drawing; the barcode
            // bitmap is disposed after that.
            using (var graph = Graphics.FromHdc(hdc))
            {
                graph.DrawImage(transient, new Point(x, y));
            }

            transient.Dispose();

            if (!string.IsNullOrEmpty(humanReadableInfo))
            {
                var xHrText = location.X;
                var yHrText = location.Y;
                // The 3 mm offset is in millimetres, because location is converted again inside
                // PrintTextDirect.
                switch (rotation)
                {
                    case 0:
                        yHrText += 3;
                        break;
                    case 180:
                        yHrText -= 3;
                        break;
                    case 270:
                        xHrText += 3;
                        break;
                    case 90:
                        xHrText -= 3;
                        break;
                }

                var printTextParam = new PrintTextParam
                {
                    FontHeight = 2,
                    Alignment = StringAlignment.Near,
                    LineAlignment = StringAlignment.Near,
                    Rotation = rotation,
                    TextColor = (int)GDIColor.Black,
                    BackColor = (int)GDIColor.White,
                    WhiteOnBlack = false,
                    FontName = "Arial",
                    Style = FontStyle.Regular,
                };
                // Passing false selects bottom alignment rather than baseline alignment for the
                // human-readable line.
                PrintTextDirect(hdc, humanReadableInfo, new PointF(xHrText, yHrText), printTextParam, false);
            }
        }
        /// <summary>
        /// Draws text directly on hdc with the font rotated by GDI. When a frame is set, the text
        /// is aligned and clipped to it. The text colour, background mode and text alignment set
        /// here remain on hdc after return; only the font is restored.
        /// </summary>
        public void PrintTextDirect(IntPtr hdc, string text, PointF location, PrintTextParam param, bool alignTextOnBaseLine)
        {
            // Null or empty text draws nothing and creates no font.
            if (string.IsNullOrEmpty(text))
            {
                return;
            }

            var pos = new Point(MMToDeviceUnit(location.X), MMToDeviceUnit(location.Y));

            IntPtr hFont;

            hFont = MakeFont(param.FontHeight, param.FontWidth, param.FontName, param.Style, param.Rotation);

            if (!param.WhiteOnBlack)
            {
                // A white background, or one equal to the text colour, is treated as no
                // background, so the mode is transparent.
                if (param.BackColor == ColorTranslator.ToOle(Color.White) || param.BackColor == param.TextColor)
                {
                    SetBkMode(hdc, BkModeEnum.Transparent);
                }
                else
                {
                    SetBkMode(hdc, BkModeEnum.Opaque);
                    SetBkColor(hdc, param.BackColor);
                }
                SetTextColor(hdc, param.TextColor);
            }
            else
            {
                SetBkMode(hdc, BkModeEnum.Opaque);
                // Equal colours fall back to white on black. Otherwise the two colours swap roles,
                // so a red TextColor with a yellow BackColor draws yellow text on a red fill.
                if (param.BackColor == param.TextColor)
                {
                    SetTextColor(hdc, ColorTranslator.ToOle(Color.White));
                    SetBkColor(hdc, ColorTranslator.ToOle(Color.Black));
                }
                else
                {
                    SetTextColor(hdc, param.BackColor);
                    SetBkColor(hdc, param.TextColor);
                }
            }

            var oldFont = SelectObject(hdc, hFont);

            // Is a frame specified for alignement and clipping ?
            if (param.Frame.Width > 0 && param.Frame.Height > 0)
            {
                // yes it is. Compute the appropriate text position and clipping rectangle with this frame
                var framesize = new Size(MMToDeviceUnit(param.Frame.Width), MMToDeviceUnit(param.Frame.Height));

                // bottom alignment.
                SetTextAlign(hdc, SetTextAlignFlags.TA_BOTTOM);

                // ComputePositionAndClipping measures with whatever font hdc holds, so it has to
                // run after SelectObject.
                Point newpos;
                RECT clipRect;
                ComputePositionAndClipping(hdc, text, pos, framesize, param.Rotation, param.Alignment, param.LineAlignment, out newpos,
                    out clipRect);

                // ETO_CLIPPED keeps the glyphs inside clipRect, the frame rotated about pos.
                ExtTextOut(hdc, newpos.X, newpos.Y, ETOOptions.ETO_CLIPPED, ref clipRect, text, text.Length, null);
            }
            else
            {
                // no clipping....
                if (alignTextOnBaseLine)
                {
                    // Baseline alignment makes pos the text baseline instead of the bottom of the
                    // character cell.
                    SetTextAlign(hdc, SetTextAlignFlags.TA_BASELINE);
                }
                else
                {
                    SetTextAlign(hdc, SetTextAlignFlags.TA_BOTTOM);
                }

                TextOut(hdc, pos.X, pos.Y, text, text.Length);
            }

            // The previous font is restored before the created one is deleted.
            SelectObject(hdc, oldFont);

            DeleteObject(hFont);
        }
        /// <summary>
        /// Treats pos as the bottom-left corner of the unrotated frame. Returns the TA_BOTTOM
        /// drawing point and the normalised clip rectangle, both rotated about pos. At rotation 0,
        /// with pos (100,200), a 50x20 frame and 30x10 text aligned Far/Far, the offset is (20,10)
        /// before the Y flip, newpos is (120,190) and rc is Left 100, Top 180, Right 150, Bottom
        /// 200.
        /// </summary>
        public static void ComputePositionAndClipping(IntPtr hdc, string text, Point pos, Size frame, int rotation,
            StringAlignment alignement, StringAlignment lineAlignement, out Point newpos, out RECT rc)
        {
            GdiSize gdiSize = new GdiSize();
            // Uses the font currently selected in hdc; the result is in that DC's logical units.
            GetTextExtentPoint32(hdc, text, text.Length, ref gdiSize);
            var textExtend = new Size(gdiSize.cx, gdiSize.cy);

            var relativePos = new Point(0, 0);

            switch (alignement)
            {
                case StringAlignment.Near:
                    break;
                case StringAlignment.Far:
                    relativePos.X = frame.Width - textExtend.Width;
                    break;
                case StringAlignment.Center:
                    relativePos.X = (frame.Width - textExtend.Width) / 2;
                    break;
            }

            switch (lineAlignement)
            {
                case StringAlignment.Near:
                    break;
                case StringAlignment.Far:
                    relativePos.Y = frame.Height - textExtend.Height;
                    break;
                case StringAlignment.Center:
                    relativePos.Y = (frame.Height - textExtend.Height) / 2;
                    break;
            }

            // Since we are using TA_BOTTOM for text alignment,
            // we need to invert the Y text coordinate.
            relativePos.Y = -relativePos.Y;

            // Get the position of the 3 points of the RECT, and handle the rotation of the text.
            Point sizePT = new Point(0, -frame.Height);
            Point sizePB = new Point(frame.Width, 0);
            Size deltaPos = new Size(pos.X, pos.Y);

            sizePT = RotatePoint(sizePT, rotation) + deltaPos;
            sizePB = RotatePoint(sizePB, rotation) + deltaPos;
            newpos = RotatePoint(relativePos, rotation) + deltaPos;

            rc = new RECT(sizePT, sizePB);
        }

        /// <summary>
        /// Rotates about the origin in quarter turns, so (50,0) becomes (0,50) at 90 and (-50,0) at
        /// 180. Any other angle returns the point unchanged.
        /// </summary>
        private static Point RotatePoint(Point pt, int rotation)
        {
            switch (rotation)
            {
                case 90:
                    return new Point(-pt.Y, pt.X);

                case 180:
                    return new Point(-pt.X, -pt.Y);

                case 270:
                    return new Point(pt.Y, -pt.X);

                default:
                    return pt;
            }
        }

        /// <summary>
        /// Height in millimetres is scaled up by 1.5 and width scaled down by 1.5 before
        /// conversion, so 2 mm at 12 dots/mm gives a height of 36. A width of 0 stays 0, which lets
        /// GDI choose the width. The caller owns the returned handle and must DeleteObject it.
        /// </summary>
        private IntPtr MakeFont(float nHeight, float nWidth, string fontName, System.Drawing.FontStyle style, int rotation)
        {
            int nh;

            int nw = 0;
            if (nWidth != 0)
            {
                nw = MMToDeviceUnit(nWidth / 1.5);
            }

            nh = MMToDeviceUnit(nHeight * 1.5);

            var lFont = new LOGFONT(nh, nw, fontName, style, rotation);
            return CreateFontIndirect(ref lFont);
        }

        /// <summary>
        /// Selects the font into the shared bitmap DC only for the measurement and restores the
        /// previous font before releasing the DC.
        /// </summary>
        private static Size GetTextExtent(string text, IntPtr hFont)
        {
            GdiSize gdiSize = new GdiSize();

            var hdc = _grBase.GetHdc();

            var oldFont = SelectObject(hdc, hFont);
            GetTextExtentPoint32(hdc, text, text.Length, ref gdiSize);
            SelectObject(hdc, oldFont);

            _grBase.ReleaseHdc();

            return new Size(gdiSize.cx, gdiSize.cy);
        }

        /// <summary>
        /// Uses 12 dots/mm and no paper limits, which gives a static entry point access to the
        /// instance method MakeFont.
        /// </summary>
        private class _printContextTextExtent : PrintContext
        {
            public _printContextTextExtent() : base(0, 0, 12)
            { }

            public SizeF GetTextExtent(string text, float fontHeight, float fontWidth, string fontName, FontStyle fontStyle)
            {
                var hFont = this.MakeFont(fontHeight, fontWidth, fontName, fontStyle, 0);
                var sz = PrintContext.GetTextExtent(text, hFont);
                DeleteObject(hFont);

                // Dividing by the same 12 dots/mm turns dots back into millimetres, so 30 dots
                // gives 2.5 mm.
                return new SizeF(sz.Width / this.DotPerMM, sz.Height / this.DotPerMM);
            }
        }

        /// <summary>
        /// A new helper instance is created on every call.
        /// </summary>
        public static SizeF GetTextExtent(string text, float fontHeight, float fontWidth, string fontName, FontStyle fontStyle)
        {
            return new _printContextTextExtent().GetTextExtent(text, fontHeight, fontWidth, fontName, fontStyle);
        }


        /// <summary>
        /// Locks the whole bitmap read-only in its own format and converts it into rows of pitch
        /// bytes. UnlockBits runs in finally, so the bitmap is unlocked even when the format is
        /// rejected.
        /// </summary>
        public static byte[] GetBitmapPixelData(Bitmap bmp, int leftMargin)
        {
            var rect = new Rectangle(0, 0, bmp.Width, bmp.Height);
            var bmpData = bmp.LockBits(rect, System.Drawing.Imaging.ImageLockMode.ReadOnly, bmp.PixelFormat);

            byte[] imageData;
            try
            {
            if (bmp.PixelFormat == System.Drawing.Imaging.PixelFormat.Format1bppIndexed)
            {
                imageData = GetPictureBytes1bpp(bmpData, leftMargin);
            }
            else if (bmp.PixelFormat == System.Drawing.Imaging.PixelFormat.Format16bppRgb555)
            {
                imageData = GetPictureBytes16bpp(bmpData, leftMargin);
            }
            else
            {
                throw new FormatException("Invalid pixel format: it must be either 'Format1bppIndexed' or 'Format16bppRgb555'");
            }
            }
            finally
            {
                bmp.UnlockBits(bmpData);
            }

            return imageData;
        }

        private static byte[] GetPictureBytes16bpp(System.Drawing.Imaging.BitmapData bmpData, int leftMargin)
        {
            IntPtr Scan0 = bmpData.Scan0;
            int pitch;
            // Each row is rounded up to whole 16-bit words. A width of 100 with a 5-pixel margin
            // needs 105 bits, giving (120 / 16) * 2 = 14 bytes, or 112 bits.
            pitch = ((bmpData.Width + leftMargin + 15) / 16) * 2;    // container size: 16bit
            var image = new byte[pitch * bmpData.Height];

            var bitarray = new BitArray(pitch * 8);
            short[] pixelData = new short[bmpData.Width];
            for (int y = 0; y < bmpData.Height; y++)
            {
                // Stride is added per row using long arithmetic so the byte offset cannot overflow
                // int on tall images.
                Marshal.Copy(new IntPtr(Scan0.ToInt64() + ((long)y * bmpData.Stride)), pixelData, 0, bmpData.Width);

                // Margin and padding bits stay 1, matching a white pixel.
                bitarray.SetAll(true);
                for (int x = 0; x < bmpData.Width; x++)
                {
                    int k = x + leftMargin;
                    // Reverses the bit order within each byte so pixel 0 ends up in the most
                    // significant bit once BitArray writes bytes least-significant-bit first. For
                    // example, k 0 maps to 7 and k 9 maps to 14.
                    k = (k / 8 * 8) + 7 - (k % 8);
                    bitarray[k] = pixelData[x] != 0;
                }

                // The array holds exactly pitch * 8 bits, so each row fills pitch bytes starting
                // at pitch * y.
                bitarray.CopyTo(image, pitch * y);
            }

            return image;
        }

        private static byte[] GetPictureBytes1bpp(System.Drawing.Imaging.BitmapData bmpData, int leftMargin)
        {
            IntPtr Scan0 = bmpData.Scan0;
            // Only top-down layouts with a positive stride are read.
            if (bmpData.Stride <= 0)
            {
                throw new FormatException("cannot proceed with image because stride is negative");
            }

            var data = new byte[bmpData.Stride];
            var pitch = ((bmpData.Width + leftMargin + 15) / 16) * 2;    // container size: 16bit
            var image = new byte[pitch * bmpData.Height];
            for (int y = 0; y < bmpData.Height; y++)
            {
                Marshal.Copy(new IntPtr(Scan0.ToInt64() + (long)y * bmpData.Stride), data, 0, bmpData.Stride);

                // Bits are copied unchanged, so 0 and 1 keep whatever meaning the bitmap's palette
                // gives them.
                CopyPixelData(data, image, y * pitch, leftMargin, bmpData.Width, pitch);
            }

            return image;
        }

        /// <summary>
        /// Copies bitLength pixels from an MSB-first source row into a destination row of
        /// byteLength bytes, shifted right by leftMargin. Every other bit of that row is 1. When
        /// bitLength is 0 the destination is left untouched, so the row stays all zero bytes.
        /// </summary>
        private static void CopyPixelData(byte[] source, byte[] destination, int destinationIndex, int leftMargin, int bitLength, int byteLength)
        {
            if (bitLength == 0)
            {
                return;
            }

            int bitLengthEx = byteLength * 8;

            var sourceArray = new BitArray(source);
            var dataArray = new BitArray(bitLengthEx);

            dataArray.SetAll(true);

            for (int i = 0; i < bitLength; i++)
            {
                int sourceIndex = ConvPixelIndex(i);
                int destIndex = ConvPixelIndex(i + leftMargin);
                dataArray[destIndex] = sourceArray[sourceIndex];
            }

            dataArray.CopyTo(destination, destinationIndex);
        }

        /// <summary>
        /// Maps a pixel position to its BitArray index with MSB-first ordering inside each byte: 0
        /// maps to 7, 7 maps to 0, and 10 maps to 13.
        /// </summary>
        private static int ConvPixelIndex(int pixelIndex)
        {
            return (pixelIndex / 8 * 8) + 7 - (pixelIndex % 8);
        }
    }
}
