/*
 * Reads a 1-bit indexed or 16-bit RGB555 bitmap, copies its rows into a managed array, and answers
 * on/off queries for single pixels as if the image were rotated. The constructor locks the pixels,
 * checks the format and stride, copies them, and unlocks. Width, Height and GetPixel then work in
 * the rotated frame.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.Runtime.InteropServices;


namespace GDrvPF4USB
{
    // Black & white bitmap reader that returns pixels as if the original image
    // were rotated by 0, 90, 180 or 270 degrees.

    #region WritableBitmap

    internal class BWBitmap
    {
        private int _rotation;
        private int _width;
        private int _height;
        private int _stride;
        private byte[] _rawBytes;
        private Int16[] _rawInts;

        /// <summary>
        /// The constructor copies the pixels, so the Bitmap can be disposed in the finally block
        /// even when construction throws.
        /// </summary>
        static public BWBitmap CreateFromImageFile(string filename, int rotation)
        {
            Bitmap bmp = new Bitmap(filename);
            try
            {
                return new BWBitmap(bmp, rotation);
            }
            finally
            {
                bmp.Dispose();
            }
        }

        public BWBitmap(Bitmap bmp, int rotation)
        {
            _rotation = rotation;
            _width = bmp.Width;
            _height = bmp.Height;

            Rectangle r = new Rectangle(0, 0, bmp.Width, bmp.Height);
            // The bits are locked in the bitmap's own format, so nothing is converted and the
            // format check below decides what is accepted.
            BitmapData info = bmp.LockBits(r, ImageLockMode.ReadOnly, bmp.PixelFormat);
            if (bmp.PixelFormat != PixelFormat.Format1bppIndexed &&
                info.PixelFormat != PixelFormat.Format16bppRgb555)
            {
                bmp.UnlockBits(info);
                throw new FormatException("Invalid pixel format: it must be '" + 
                    PixelFormat.Format1bppIndexed.ToString() + "' (black&white) or '" + 
                    PixelFormat.Format16bppRgb555.ToString() + "'");
            }

            IntPtr pScan = info.Scan0;

            if (info.Stride <= 0)
            {
                bmp.UnlockBits(info);
                throw new FormatException("cannot proceed with image because stride is negative");
            }

            if (bmp.PixelFormat == PixelFormat.Format1bppIndexed)
            {
                _stride = info.Stride;
                int cbMem = _stride * bmp.Height;
                _rawBytes = new byte[cbMem];
                Marshal.Copy(pScan, _rawBytes, 0, cbMem);
            }
            else
            {
                // Stride is counted in bytes, and halving it gives the row length in 16-bit
                // elements, which is how _rawInts is indexed.
                _stride = info.Stride / 2;
                int cbMem = _stride * bmp.Height;
                _rawInts = new Int16[cbMem];
                Marshal.Copy(pScan, _rawInts, 0, cbMem);
            }
            bmp.UnlockBits(info);
        }


        static private byte[] _mask = new byte[] { 0x80, 0x40, 0x20, 0x10, 0x08, 0x04, 0x02, 0x01 };

        public int Width { get { return (_rotation == 90 || _rotation == 270) ? _height : _width; } }
        public int Height { get { return (_rotation == 90 || _rotation == 270) ? _width : _height; } }

        /// <summary>
        /// The rotated coordinates are mapped back to stored ones. For 90 on a 100x50 image,
        /// GetPixel(0,0) reads stored (0,49). For 1bpp, xnew=10 reads byte 1 of the row with mask
        /// 0x20. For 16bpp, bit 0 of the pixel gives the result. Rotations other than 90, 180 and
        /// 270 read the image unrotated.
        /// </summary>
        public bool GetPixel(int x, int y)
        {
            int xnew, ynew;
            switch (_rotation)
            {
                case 90: xnew = y; ynew = _height - x - 1; break;
                case 180: xnew = _width - x - 1; ynew = _height - y - 1; break;
                case 270: xnew = _width - y - 1; ynew = x; break;
                default: xnew = x; ynew = y; break;
            }

            if (_rawBytes != null)
                return (_rawBytes[ynew * _stride + xnew / 8] & _mask[xnew % 8]) != 0;
            else
                return (_rawInts[ynew * _stride + xnew] & 1) != 0;
        }
    }

    #endregion
}
