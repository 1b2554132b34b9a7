using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Xml.Serialization;
using System.Diagnostics.CodeAnalysis;
using TorvoZo.Common.Ticketing;

namespace TorvoZo.DataCarriers
{
	/// <summary>
	/// constructs BarcodePosition that is to be used
	/// - for rotation of the barcode field, it properly calculates which a BarcodePosition instance with x / y position of rotated upper left corner of bounds to be printed
	/// </summary>
    public static class BarcodePositionHelper
    {
        /// <summary>
        /// Turns an unrotated box into a BarcodePosition whose X/Y is where the top-left corner
        /// ends up after rotating by angle degrees.
        /// </summary>
        public static BarcodePosition CreateBarcodePosition(PointF pos, SizeF size, float angle, RotationMode rotationMode, StringAlignment alignment)
        {
            BarcodePosition result = new BarcodePosition();

            // if 0 then return unchanged position object
			
            if (angle == 0.0f)
            {
                // With no rotation the position is kept as given; print direction then comes from
                // the angle constructor.
                result = new BarcodePosition(pos, size, angle, alignment);
            }
		    else
            {
                //build rotation matrix
                using (Matrix mtx = new Matrix())
                {
                    // Center mode pivots around the middle of the box, so the top-left corner
                    // moves even though the box itself stays centered.
                    PointF rotationPoint = new PointF();

                    if (rotationMode == RotationMode.AroundTopLeftCorner)
                    {
                        // rotate at the top left corner
                        rotationPoint = new PointF(pos.X, pos.Y); ;
                    }
                    else
                    {
                        // -> RotationMode.AroundCenterOfBarcode
                        // calculate rotation point: center of given rectangle
                        rotationPoint = new PointF(pos.X + size.Width / 2, pos.Y + size.Height / 2);
                    }

                    // GDI+ RotateAt turns clockwise for a positive angle when Y points down, which
                    // matches 90 meaning TopToBottom.
                    mtx.RotateAt(angle, rotationPoint);

                    //apply transformation
                    PointF[] source = new PointF[1]; 
                    PointF destination;
                    source[0] = pos;
                    // Only the top-left corner is transformed; width and height are stored
                    // unrotated.
                    mtx.TransformPoints(source);
                    destination = source[0];
			
                    // Through this constructor, angles other than 0/90/180/270 give PrintDirection
                    // Unknown.
                    result = new BarcodePosition(destination, size, angle, alignment);
                }
            }
            return result;
        }
    }

	/// <summary>
	/// information about bounds wherein a barcode won't recognized to be printed
	/// </summary>
	[Serializable]
	public class BarcodePosition : ICloneable
	{
        private float _angle;

        public static BarcodePosition CreateMainBarcodeDefaultPosition()
        {
            return new BarcodePosition();
        }

        /// <summary>
        /// Starts from the main default position, so Y goes from 65 to 53, which puts it 12 units
        /// above the main barcode.
        /// </summary>
        public static BarcodePosition CreatePaymentBarcodeDefaultPosition()
        {
            BarcodePosition result = new BarcodePosition();

			result.X = 7.0f;
            // This uses the Y setter, so it would throw if the default Y were ever below 12.
            result.Y -= 12.0f;
			result.Width = 50.0f;
			result.Height = 10.0f;
            result.Alignment = StringAlignment.Near;

			return result;
        }

        private float _xPosition = 1.0f;
        private float _yPosition = 65.0f;
        private float _height = 10.0f;
        private float _width = 53.0f;
        private BarcodeDirection _printDirection = BarcodeDirection.LeftToRight;
        private StringAlignment _alignment = StringAlignment.Center;

		/// <summary>
		/// constructs BarcodePosition object
		/// </summary>
		public BarcodePosition()
		{
		}

        /// <summary>
        /// Unlike the direction-based constructors, this one accepts any angle, and it skips the
        /// non-negative checks of the setters.
        /// </summary>
        public BarcodePosition(PointF pos, SizeF size, float angle, StringAlignment alignment)
        {
            _alignment = alignment;
            _xPosition = pos.X;
            _yPosition = pos.Y;
            _width = size.Width;
            _height = size.Height;
            _angle = angle;
 
            // Only exact matches of 0, 90, 180 or 270 give a direction; -90 or 450 leave it
            // Unknown.
            _printDirection = BarcodeDirection.Unknown;

            // determine print direction by angle (north is top)
            if(angle == 0f)
            {
                _printDirection = BarcodeDirection.LeftToRight;	
            }
            else if(angle == 180f)
            {
                _printDirection = BarcodeDirection.RightToLeft;	
            }
            else if(angle == 90f)
            {
                _printDirection = BarcodeDirection.TopToBottom;	
            }
            else if(angle == 270f)
            {
                _printDirection = BarcodeDirection.BottomToTop;	
            }
        }

		/// <summary>
		/// constructs BarcodePosition object
		/// </summary>
		/// <param name="xPos">x-position of barcode printing</param>
		/// <param name="yPos">y-position of barcode printing</param>
		/// <param name="width">barcode width</param>
		/// <param name="height">barcode height</param>
		/// <param name="direction">printing direction of the barcode</param>
		/// <param name="alignment">alignment of barcode (left, center, right)</param>
		public BarcodePosition(float xPos, float yPos, float width, float height, BarcodeDirection direction, StringAlignment alignment)
		{
			// not allowed
			if (direction == BarcodeDirection.Unknown)
			{
				throw new ArgumentException("Printing direction \'BarcodeDirection.Unknown\' is not allowed!", "direction");
			}

			_alignment = alignment;
			_xPosition = xPos;
			_yPosition = yPos;
			_width = width;
			_height = height;
			_printDirection = direction;
            _angle = 0.0f;

            // Direction and angle are kept consistent: LeftToRight=0, TopToBottom=90,
            // RightToLeft=180, BottomToTop=270.
            switch (direction)
            {
                case BarcodeDirection.LeftToRight:
                    _angle = 0.0f;
                    break;
                case BarcodeDirection.RightToLeft:
                    _angle = 180.0f;
                    break;
                case BarcodeDirection.TopToBottom:
                    _angle = 90.0f;
                    break;
                case BarcodeDirection.BottomToTop:
                    _angle = 270.0f;
                    break;
            }
		}

        public BarcodePosition(PointF pos, SizeF size, BarcodeDirection direction, StringAlignment alignment)
        {
            // not allowed
            if (direction == BarcodeDirection.Unknown)
            {
                throw new ArgumentException("Printing direction \'BarcodeDirection.Unknown\' is not allowed!", "direction");
            }

            _alignment = alignment;
            _xPosition = pos.X;
            _yPosition = pos.Y;
            _width = size.Width;
            _height = size.Height;
            _printDirection = direction;
            _angle = 0.0f;

            switch (direction)
            {
                case BarcodeDirection.LeftToRight:
                    _angle = 0.0f;
                    break;
                case BarcodeDirection.RightToLeft:
                    _angle = 180.0f;
                    break;
                case BarcodeDirection.TopToBottom:
                    _angle = 90.0f;
                    break;
                case BarcodeDirection.BottomToTop:
                    _angle = 270.0f;
                    break;
            }
        }

		/// <summary>
		/// constructs copy of BarcodePosition object
		/// </summary>
		/// <param name="obj">BarcodePosition object to be copied</param>
		public BarcodePosition(BarcodePosition obj)
		{
			if (obj == null )
			{
				throw new ArgumentNullException("obj", "specified object must not be a null reference!");
			}

			_angle = obj._angle;
			_printDirection = obj._printDirection;
			_alignment = obj._alignment;
			_xPosition = obj._xPosition;
			_yPosition = obj._yPosition;
			_width = obj.Width;
			_height = obj.Height;
		}

        /// <summary>
        /// The angle is read-only so that it cannot drift away from PrintDirection; it is set only
        /// by the constructors.
        /// </summary>
        public float Angle
        {
            get { return _angle; }
        }

		/// <summary>
		/// x-position of barcode printing
		/// </summary>
		public float X
		{
			get{return _xPosition;}
			set
			{
				// Negative coordinates are refused here, but the constructors store positions
				// without this check.
				if (value < 0.0)
				{
					throw new ArgumentException("x-position must not be less than null", "value");
				}

				_xPosition = value;
			}
		}

		/// <summary>
		/// y-position of barcode printing
		/// </summary>
		public float Y
		{
			get{return _yPosition;}
			set
			{
				if (value < 0.0)
				{
					throw new ArgumentException("y-position must not be less than null", "value");
				}

				_yPosition = value;
			}
		}

		/// <summary>
		/// barcode height
		/// </summary>
		public float Height
		{
			get{return _height;}
			set
			{ 
				if (value < 0.0)
				{
					throw new ArgumentException("barcode height must not be less than 0", "value");
				}
				
				_height = value;
			}
		}

		/// <summary>
		/// barcode width
		/// </summary>
		public float Width
		{
			get{return _width;}
			set
			{
				if (value < 0.0)
				{
					throw new ArgumentException("barcode width must not be less than 0", "value");
				}

				_width = value;
			}
		}

		/// <summary>
		/// direction of barcode printing
		/// </summary>
		public BarcodeDirection PrintDirection
		{
			get{return _printDirection;}
		}

		/// <summary>
		/// alignment of barcode (left, center, right)
		/// </summary>
		public StringAlignment Alignment
		{
			get{return _alignment;}
			set{_alignment = value;}
		}

        /// <summary>
        /// creates a new BarcodePosition that is an exact copy of the instance
        /// </summary>
        /// <returns></returns>
		public object Clone()
		{
			return new BarcodePosition(this);
		}

	    object ICloneable.Clone()
	    {
	        return new BarcodePosition(this);
	    }
	}
}
