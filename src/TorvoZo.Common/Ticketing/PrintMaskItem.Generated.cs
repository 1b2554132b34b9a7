/*
 * Abstract base for a printable mask element: it stores position and size in millimetres, a
 * rotation angle, a usage tag and an optional coloured frame, and converts the geometry to device
 * pixels from the Graphics resolution. Subclasses draw themselves in OnPaint and can reuse
 * DrawFrame and the Calculate helpers, which all go through the same millimetre-to-pixel formula.
 * For XML, the colour travels as a string through FrameColorString, and the frame flag is rebuilt
 * from it when the document is read.
 */
namespace TorvoZo.Common.Ticketing
{
    /// <summary>
    /// The XmlInclude attributes let XmlSerializer write and read the three listed subclasses
    /// wherever a member is typed as this abstract base.
    /// </summary>
    [System.Serializable()]
    [System.Xml.Serialization.XmlInclude(typeof(TorvoZo.Common.Ticketing.PrintMaskItemRectangle))]    
    [System.Xml.Serialization.XmlInclude(typeof(TorvoZo.Common.Ticketing.PrintMaskItemText))]    
    [System.Xml.Serialization.XmlInclude(typeof(TorvoZo.Common.Ticketing.PrintMaskItemBitmap))]    
    public abstract class PrintMaskItem : System.IDisposable
    {
        
        /// <summary>
        /// Location and size are in millimetres, and the default size is 56 by 8.
        /// </summary>
        private System.Drawing.PointF _location = new System.Drawing.PointF(0, 0);
        
        private System.Drawing.SizeF _size = new System.Drawing.SizeF(56, 8);
        
        private float _angle;
        
        private bool _applyFrame;
        
        private System.Drawing.Color _frameColor = System.Drawing.Color.Empty;
        
        /// <summary>
        /// Frame line width is in millimetres, converted to pixels only at draw time.
        /// </summary>
        private float _frameWidth = 0.2F;
        
        private TorvoZo.Common.Ticketing.RotationMode _rotationMode = TorvoZo.Common.Ticketing.RotationMode.Centered;
        
        private TorvoZo.Common.Ticketing.PrintMaskUsage _usage = TorvoZo.Common.Ticketing.PrintMaskUsage.Undefined;
        
        private bool disposed = false;
        
        protected PrintMaskItem()
        {
        }
        
        /// <summary>
        /// Copy constructor: copies every stored field except the disposed flag, so a copy always
        /// starts out undisposed.
        /// </summary>
        protected PrintMaskItem(PrintMaskItem printItem)
        {
            if ((printItem == null))
            {
                throw new System.ArgumentNullException("printItem");
            }
          _location = printItem._location;
          _size = printItem._size;
          _applyFrame = printItem._applyFrame;
          _frameColor = printItem._frameColor;
          _frameWidth = printItem._frameWidth;
          _angle = printItem.Angle;
          _rotationMode = printItem._rotationMode;
          _usage = printItem._usage;
        }
        
        /// <summary>
        /// Framing is switched on exactly when a non-empty frame colour is given, the same rule the
        /// FrameColor setters apply.
        /// </summary>
        protected PrintMaskItem(System.Drawing.PointF location, System.Drawing.SizeF size, float angle, TorvoZo.Common.Ticketing.RotationMode rotationMode, System.Drawing.Color frameColor, TorvoZo.Common.Ticketing.PrintMaskUsage usage)
        {
          _location = location;
          _size = size;
          _angle = angle;
          _frameColor = frameColor;
          _rotationMode = rotationMode;
          _usage = usage;
          _applyFrame = (frameColor != System.Drawing.Color.Empty);
        }
        
        protected bool Disposed
        {
            get
            {
                return this.disposed;
            }
        }
        
        public void Dispose()
        {
            this.Dispose(true);
            System.GC.SuppressFinalize(this);
        }
        
        /// <summary>
        /// Only raises the flag here; subclasses that own drawing resources can override this to
        /// release them.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            this.disposed = true;
        }
        
        /// <summary>
        /// The finalizer passes false, so overrides can tell a finalizer call from an explicit
        /// Dispose.
        /// </summary>
        ~PrintMaskItem()
        {
            this.Dispose(false);
        }
        
        /// <summary>
        /// Strokes the item's outline through GraphicsHelper, using the stored angle and the
        /// rotation mode given by the caller rather than the stored one.
        /// </summary>
        protected void DrawFrame(System.Drawing.Graphics graphics, TorvoZo.Common.Ticketing.RotationMode rotationMode)
        {
            if ((graphics == null))
            {
                throw new System.ArgumentNullException("graphics");
            }
            // A white frame is skipped even when framing is on. The test compares ARGB values, so
            // both the named White and an unnamed opaque white (ARGB -1) match.
            if ((this._frameColor.ToArgb() == System.Drawing.Color.White.ToArgb()))
            {
                return;
            }
            if (this._applyFrame)
            {
                System.Drawing.SolidBrush b = new System.Drawing.SolidBrush(this._frameColor);
                try
                {
                    // Converts millimetres to pixels: 0.2 mm at 300 DPI gives 0.2 * 300 / 25.4,
                    // about 2.36 pixels.
                    float width = ((this._frameWidth * graphics.DpiX) 
                                / 25.4F);
                    System.Drawing.Pen penFrame = new System.Drawing.Pen(b, width);
                    try
                    {
                        System.Drawing.Point loc = this.CalculateLocation(graphics.DpiX, graphics.DpiY);
                        System.Drawing.Rectangle rectangle = new System.Drawing.Rectangle(loc.X, this.CalculateLocation(graphics.DpiX, graphics.DpiY).Y, this.CalculateSize(graphics.DpiX, graphics.DpiY).Width, this.CalculateSize(graphics.DpiX, graphics.DpiY).Height);
                        TorvoZo.Common.Ticketing.GraphicsHelper.DrawRectangle(graphics, penFrame, rectangle, this._angle, rotationMode);
                    }
                    finally
                    {
                        if ((penFrame != null))
                        {
                            ((System.IDisposable)(penFrame)).Dispose();
                        }
                    }
                }
                finally
                {
                    if ((b != null))
                    {
                        ((System.IDisposable)(b)).Dispose();
                    }
                }
            }
        }
        
        public abstract void OnPaint(System.Drawing.Graphics graphics, System.Drawing.Imaging.PixelFormat pixelFormat);
        
        public abstract TorvoZo.Common.Ticketing.PrintMaskItem CreateCompleted(TorvoZo.Common.Ticketing.IPrintMaskDataProvider dataProvider);
        
        /// <summary>
        /// Pixel position is millimetres times DPI over 25.4, truncated by the int cast. For
        /// example, at 300 DPI, x = 10 mm gives 118.1, which becomes 118.
        /// </summary>
        protected System.Drawing.Point CalculateLocation(float xRes, float yRes)
        {
            System.Drawing.Point ret = new System.Drawing.Point(((int)(((_location.X * xRes) 
                                / 25.4F))), ((int)(((_location.Y * yRes) 
                                / 25.4F))));
            return ret;
        }
        
        /// <summary>
        /// Same formula as CalculateLocation. The default 56 by 8 mm at 300 DPI gives 661 by 94
        /// pixels.
        /// </summary>
        protected System.Drawing.Size CalculateSize(float xRes, float yRes)
        {
            System.Drawing.Size ret = new System.Drawing.Size(((int)(((_size.Width * xRes) 
                                / 25.4F))), ((int)(((_size.Height * yRes) 
                                / 25.4F))));
            return ret;
        }
        
        /// <summary>
        /// Combines the truncated pixel location and size. Because each is rounded down separately,
        /// the rectangle can differ by a pixel from converting its corners directly.
        /// </summary>
        protected System.Drawing.Rectangle CalculateRectangle(float xRes, float yRes)
        {
            System.Drawing.Rectangle ret = new System.Drawing.Rectangle(this.CalculateLocation(xRes, yRes), this.CalculateSize(xRes, yRes));
            return ret;
        }
        
        public System.Drawing.PointF Location
        {
            get
            {
                return _location;
            }
            set
            {
                _location = value;
            }
        }
        
        public System.Drawing.SizeF Size
        {
            get
            {
                return _size;
            }
            set
            {
                _size = value;
            }
        }
        
        /// <summary>
        /// Left out of XML because Location and Size already serialize the same data.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public System.Drawing.RectangleF Rectangle
        {
            get
            {
                return new System.Drawing.RectangleF(this._location, this._size);
            }
            set
            {
                _location = value.Location;
                _size = value.Size;
            }
        }
        
        public float Angle
        {
            get
            {
                return _angle;
            }
            set
            {
                _angle = value;
            }
        }
        
        /// <summary>
        /// Left out of XML; after reading, the flag is derived from the FrameColor element through
        /// FrameColorString.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool Frame
        {
            get
            {
                return _applyFrame;
            }
            set
            {
                _applyFrame = value;
            }
        }
        
        public TorvoZo.Common.Ticketing.RotationMode RotationCenter
        {
            get
            {
                return _rotationMode;
            }
            set
            {
                _rotationMode = value;
            }
        }
        
        public TorvoZo.Common.Ticketing.PrintMaskUsage Usage
        {
            get
            {
                return _usage;
            }
            set
            {
                _usage = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public System.Drawing.Color FrameColor
        {
            get
            {
                return _frameColor;
            }
            // Assigning a colour also decides framing: Color.Empty turns the frame off, and any
            // other value turns it on.
            set
            {
                _frameColor = value;
                _applyFrame = (_frameColor != System.Drawing.Color.Empty);
            }
        }
        
        /// <summary>
        /// Serialized form of the frame colour: an empty string for Color.Empty, the name for named
        /// colours, and otherwise the ARGB value as a signed decimal. For example, an unnamed pure
        /// red becomes "-65536".
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("FrameColor")]
        public string FrameColorString
        {
            get
            {
                if (_frameColor.IsEmpty)
                {
                    return string.Empty;
                }
                if (_frameColor.IsNamedColor)
                {
                    return _frameColor.Name;
                }
                else
                {
                    return _frameColor.ToArgb().ToString();
                }
            }
            set
            {
                if (string.IsNullOrEmpty(value))
                {
                    _frameColor = System.Drawing.Color.Empty;
                }
                else
                {
                    int argb;
                    // A whole number is read as an ARGB value first; a null provider means the
                    // current culture's number format. Only text that fails to parse is treated as
                    // a colour name.
                    if (int.TryParse(value, System.Globalization.NumberStyles.Integer, null, out argb))
                    {
                        _frameColor = System.Drawing.Color.FromArgb(argb);
                    }
                    else
                    {
                        _frameColor = System.Drawing.Color.FromName(value);
                    }
                }
                // Any non-empty string leads to a colour that differs from Color.Empty, so framing
                // is switched on. This matches the FrameColor setter.
                _applyFrame = (_frameColor != System.Drawing.Color.Empty);
            }
        }
        
        public float FrameWidth
        {
            get
            {
                return _frameWidth;
            }
            set
            {
                _frameWidth = value;
            }
        }
    }
}
