using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;

namespace TorvoZo.Common.Ticketing
{
    /// <summary>
    /// How a rotated print item or barcode is turned.
    /// </summary>
    public enum RotationMode
    {
        Centered,
        AroundTopLeftCorner,
        AroundCenterOfBarcode,
        NoFlip
    }

    /// <summary>
    /// What a print mask item is used for.
    /// </summary>
    public enum PrintMaskUsage
    {
        Undefined
    }

    /// <summary>
    /// Supplies the values a print mask item is completed with before printing.
    /// </summary>
    public interface IPrintMaskDataProvider
    {
        string GetText(string key);
        Image GetImage(string key);
    }

    /// <summary>
    /// Drawing helpers for rotated print mask items.
    /// </summary>
    public static class GraphicsHelper
    {
        /// <summary>
        /// Draws a rectangle turned by angle degrees, around its centre or its top left corner.
        /// </summary>
        public static void DrawRectangle(Graphics graphics, Pen pen, Rectangle rectangle, float angle, RotationMode rotationMode)
        {
            GraphicsState state = graphics.Save();
            try
            {
                PointF pivot = rotationMode == RotationMode.AroundTopLeftCorner
                    ? new PointF(rectangle.X, rectangle.Y)
                    : new PointF(rectangle.X + rectangle.Width / 2F, rectangle.Y + rectangle.Height / 2F);
                graphics.TranslateTransform(pivot.X, pivot.Y);
                graphics.RotateTransform(angle);
                graphics.TranslateTransform(-pivot.X, -pivot.Y);
                graphics.DrawRectangle(pen, rectangle);
            }
            finally
            {
                graphics.Restore(state);
            }
        }

        /// <summary>
        /// Draws an image into a rectangle turned by angle degrees, around its top left corner or
        /// its centre (NoFlip: around the centre, without flipping the image upside down).
        /// </summary>
        public static void DrawBitmap(Graphics graphics, Image image, Rectangle rectangle, float angle, RotationMode rotationMode)
        {
            GraphicsState state = graphics.Save();
            try
            {
                PointF pivot = rotationMode == RotationMode.AroundTopLeftCorner
                    ? new PointF(rectangle.X, rectangle.Y)
                    : new PointF(rectangle.X + rectangle.Width / 2F, rectangle.Y + rectangle.Height / 2F);
                if (rotationMode == RotationMode.NoFlip && Math.Abs(angle % 360) > 90 && Math.Abs(angle % 360) < 270)
                    angle -= 180;
                graphics.TranslateTransform(pivot.X, pivot.Y);
                graphics.RotateTransform(angle);
                graphics.TranslateTransform(-pivot.X, -pivot.Y);
                graphics.DrawImage(image, rectangle);
            }
            finally
            {
                graphics.Restore(state);
            }
        }
    }

    /// <summary>
    /// A framed rectangle on a print mask.
    /// </summary>
    [Serializable]
    public class PrintMaskItemRectangle : PrintMaskItem
    {
        public PrintMaskItemRectangle()
        {
        }

        public PrintMaskItemRectangle(PrintMaskItemRectangle item) : base(item)
        {
        }

        public override void OnPaint(Graphics graphics, PixelFormat pixelFormat)
        {
            DrawFrame(graphics, RotationCenter);
        }

        public override PrintMaskItem CreateCompleted(IPrintMaskDataProvider dataProvider)
        {
            return new PrintMaskItemRectangle(this);
        }
    }

    /// <summary>
    /// A text on a print mask; Key names the value taken from the data provider.
    /// </summary>
    [Serializable]
    public class PrintMaskItemText : PrintMaskItem
    {
        private string _text = string.Empty;
        private string _key;

        public PrintMaskItemText()
        {
        }

        public PrintMaskItemText(PrintMaskItemText item) : base(item)
        {
            _text = item._text;
            _key = item._key;
        }

        public string Text
        {
            get { return _text; }
            set { _text = value; }
        }

        public string Key
        {
            get { return _key; }
            set { _key = value; }
        }

        public override void OnPaint(Graphics graphics, PixelFormat pixelFormat)
        {
            Rectangle r = CalculateRectangle(graphics.DpiX, graphics.DpiY);
            using (Font font = new Font(FontFamily.GenericSansSerif, Math.Max(1F, Size.Height * 72F / 25.4F * 0.7F), GraphicsUnit.Point))
            {
                graphics.DrawString(_text, font, Brushes.Black, r);
            }
            DrawFrame(graphics, RotationCenter);
        }

        public override PrintMaskItem CreateCompleted(IPrintMaskDataProvider dataProvider)
        {
            PrintMaskItemText item = new PrintMaskItemText(this);
            if (dataProvider != null && _key != null)
                item._text = dataProvider.GetText(_key);
            return item;
        }
    }

    /// <summary>
    /// An image on a print mask; Key names the image taken from the data provider.
    /// </summary>
    [Serializable]
    public class PrintMaskItemBitmap : PrintMaskItem
    {
        private string _key;
        [NonSerialized]
        private Image _image;

        public PrintMaskItemBitmap()
        {
        }

        public PrintMaskItemBitmap(PrintMaskItemBitmap item) : base(item)
        {
            _key = item._key;
            _image = item._image;
        }

        public string Key
        {
            get { return _key; }
            set { _key = value; }
        }

        public override void OnPaint(Graphics graphics, PixelFormat pixelFormat)
        {
            if (_image != null)
                graphics.DrawImage(_image, CalculateRectangle(graphics.DpiX, graphics.DpiY));
            DrawFrame(graphics, RotationCenter);
        }

        public override PrintMaskItem CreateCompleted(IPrintMaskDataProvider dataProvider)
        {
            PrintMaskItemBitmap item = new PrintMaskItemBitmap(this);
            if (dataProvider != null && _key != null)
                item._image = dataProvider.GetImage(_key);
            return item;
        }
    }
}
