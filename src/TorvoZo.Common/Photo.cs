using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.Security.Permissions;
using System.Runtime.Serialization;
using System.Diagnostics.CodeAnalysis;
using System.IO;

namespace TorvoZo.Common
{
	[Serializable]
	public class Photo : BusinessEntity, IComparable
	{
		private PhotoType _photoType;

		private long _height = 0;

		private long _width = 0;

		private long _dataLength = 0;

		private byte[] _data = null;

    private System.Drawing.Image _image = null;

		public PhotoType ImageType
    {
			get { return _photoType; }
      set { _photoType = value; }
    }

		public long Height
    {
      get { return _height; }
			set { _height = value; }
    }

		public long Width
    {
      get { return _width; }
			set { _width = value; }
    }

		public long DataLength
    {
      get { return _dataLength; }
      set { _dataLength = value; }
    }

    public byte[] GetData()
    {
      return _data;
    }

    public byte[] Data
    {
      get { return _data; }
      // Setting Data rebuilds the cached Image using the current ImageType, so set ImageType
      // first. For any type other than Jpeg or Bitmap, Image stays null.
      set { if (this._image != null) { this._image.Dispose(); } _data = value; this._image = this.ConvertToImage(); }
    }

		public System.Drawing.Image Image
    {
      get { return this._image; }
    }

		/// <summary>
		/// Each call decodes a new Bitmap from the data, separate from the cached Image.
		/// </summary>
		public System.Drawing.Image CreateImageFromPhoto()
		{
			System.Drawing.Image image = null;
			// The stream is left open because the Bitmap needs it for as long as the image lives.
			MemoryStream ms = new MemoryStream(this._data, false);
			image = new Bitmap(ms);
			return image;
		}

    private System.Drawing.Image ConvertToImage()
    {
      System.Drawing.Image image = null;
      try
      {
        if (this._photoType == PhotoType.Jpeg)
        {
          // The stream is left open because an image made by Image.FromStream needs its stream for
          // as long as the image lives.
          MemoryStream ms = new MemoryStream(this._data, false);
          image = System.Drawing.Image.FromStream(ms);
        }
        else if (this._photoType == PhotoType.Bitmap)
        {
          MemoryStream ms = new MemoryStream(this._data, false);
          image = System.Drawing.Image.FromStream(ms);
        }
      }
      catch{}
      
      return image;
    }

		/// <summary>
		/// Initializes a new instance of the <see cref="Photo"/> class.
		/// </summary>
		public Photo()
		{
		}


      [OnDeserialized]
      internal void OnDeserialized(StreamingContext context) 
      {
        this.ConvertToImage();
      }


    public Photo(System.Drawing.Image image)
    {
      if (image == null)
      {
        throw new ArgumentNullException("image");
      }
      using(MemoryStream ms = new MemoryStream())
      {
        image.Save(ms, ImageFormat.Jpeg);
        this._photoType = PhotoType.Jpeg;
        this._height = image.Height;
        this._width = image.Width;
        // The stream started empty, so its length equals the byte count of the saved data.
        this._dataLength = ms.Length;
        this._data = ms.ToArray();
        this._image = this.ConvertToImage();
      }
    }

		public Photo(PhotoType photoType, long height, long width, long length, byte[] data)
		{
			this._photoType = photoType;
			this._height = height;
			this._width = width;
			this._dataLength = length;
			this._data = data;
      this._image = this.ConvertToImage();
      // When the data decodes, the length and dimensions passed in are replaced by the real ones.
      // For example, a length of 0 passed with 2048 bytes gives DataLength 2048. When decoding
      // fails, the caller's values are kept.
      if(null != _image)
      {
        //be safe
        _dataLength = _data.Length;
        _width = _image.Width;
        _height = _image.Height;
      }
		}

		private static ImageCodecInfo GetImageEncoder(string imageType)
		{
			imageType = imageType.ToUpperInvariant();
			foreach (ImageCodecInfo encoder in ImageCodecInfo.GetImageEncoders())
			{
				// The match is on FormatDescription, for example "JPEG". Null means no such
				// encoder, and the caller then falls back to the default JPEG save.
				if (encoder.FormatDescription == imageType)
				{
					return encoder;
				}
			}
			return null;
		}

		public Photo(System.Drawing.Image image, byte compression)
		{
			if (image == null)
			{
				throw new ArgumentNullException("image");
			}
			using(MemoryStream ms = new MemoryStream())
			{
				ImageCodecInfo encoderInfo = GetImageEncoder("JPEG");
				if (null != encoderInfo)
				{
					EncoderParameters encoderParams = new EncoderParameters(1);
					encoderParams.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, (long)compression);
					image.Save(ms, encoderInfo, encoderParams);
				}
				else
				{
					image.Save(ms, ImageFormat.Jpeg);
				}

        this._photoType = PhotoType.Jpeg;
        this._height = image.Height;
        this._width = image.Width;
        this._dataLength = ms.Length;
        this._data = ms.ToArray();
        this._image = this.ConvertToImage();
      }
    }

		#region IComparable Members

		/// <summary>
		/// Compares the current instance with another object of the same type.
		/// </summary>
		/// <param name="obj">An object to compare with this instance.</param>
		/// <returns>A 32-bit signed integer that indicates the relative order of the comparands. The return value has the following meanings: Value Meaning Less than zero This instance is less than <paramref name="obj"></paramref>. Zero This instance is equal to <paramref name="obj"></paramref>. Greater than zero This instance is greater than <paramref name="obj"></paramref>.</returns>
		/// <exception cref="T:System.ArgumentException">Type could not be compared!</exception>
		public int CompareTo(object obj)
		{
			Photo photo = obj as Photo;
			if (null == photo)
			{
				throw new ArgumentException("Type could not be compared with TorvoZo.Common.Photo!");
			}
			// Photos of different types are ordered by their type.
			if (this.ImageType != photo.ImageType)
			{
				return this.ImageType.CompareTo(photo.ImageType);
			}

			int result;
			// Order is by DataLength, then Width, then bytes. Height is not compared.
			result = this.DataLength.CompareTo(photo.DataLength);
			if (result != 0)
			{
				return result;
			}
			result = this.Width.CompareTo(photo.Width);
			if (result != 0)
			{
				return result;
			}
			byte[] data1 = this.GetData();
			byte[] data2 = photo.GetData();
			if (data1 == null || data2 == null)
			{
				return (data1 == null ? 0 : 1) - (data2 == null ? 0 : 1);
			}
			result = data1.Length.CompareTo(data2.Length);
			if (result != 0)
			{
				return result;
			}
			for (int i = 0; i < data1.Length; ++i)
			{
				result = data1[i].CompareTo(data2[i]);
				if (result != 0)
				{
					return result;
				}
			}
			return 0;
		}

		#endregion

    [SuppressMessage("Microsoft.Performance", "CA1800:DoNotCastUnnecessarily")]
		public override bool Equals(object obj)
		{
			return obj is Photo && this == (Photo) obj;
		}

		public override int GetHashCode()
		{
			// Only the type is hashed, so photos that are equal by == always share a hash code.
			return this._photoType.GetHashCode();
		}

    public static bool operator == (Photo photo1, Photo photo2)
    {
      if (object.ReferenceEquals(photo1, photo2))
      {
        return true;
      }
      // The casts to object keep these null checks from calling this operator again.
      if (null == (object)photo1 || null == (object)photo2)
      {
        return false;
      }
      if (photo1.ImageType != photo2.ImageType)
      {
        return false;
      }
      if (photo1.Height != photo2.Height)
      {
        return false;
      }
      if (photo1.Width != photo2.Width)
      {
        return false;
      }
      if (photo1.DataLength != photo2.DataLength)
      {
        return false;
      }
      // The stored bytes are compared last, so photos built from the same data are equal.
      return photo1.CompareTo(photo2) == 0;
    }

		/// <summary>
		/// Implements the operator !=.
		/// </summary>
		/// <param name="photo1">The photo1.</param>
		/// <param name="photo2">The photo2.</param>
    public static bool operator != (Photo photo1, Photo photo2)
    {
      return !(photo1 == photo2);
    }

		/// <summary>
		/// Only DataLength is compared, and only within one type. The same reference gives false for
		/// both &gt; and &lt;.
		/// </summary>
		public static bool operator > (Photo photo1, Photo photo2)
		{
			if (object.ReferenceEquals(photo1, photo2))
			{
				return false;
			}
			if (null == (object)photo1 || null == (object)photo2)
			{
				return false;
			}
			if (photo1.ImageType != photo2.ImageType)
			{
				return false;
			}
			return photo1.DataLength > photo2.DataLength;
		}

		public static bool operator < (Photo photo1, Photo photo2)
		{
			if (object.ReferenceEquals(photo1, photo2))
			{
				return false;
			}
			if (null == (object)photo1 || null == (object)photo2)
			{
				return false;
			}
			if (photo1.ImageType != photo2.ImageType)
			{
				return false;
			}
			return photo1.DataLength < photo2.DataLength;
		}
  }
}
