/*
 * Result of PrintContext.PrintText: the rendered bitmap, its top-left page position in device dots
 * after rotation shifts and clipping, and the rotation angle passed in.
 */
using System.Drawing;

namespace SelraLia
{
    public class PrintTextAnswer
    {
        private Bitmap _bmp;
        private Point _location;
        private int _rotation;

        public PrintTextAnswer(Bitmap bmp, Point location, int rotation)
        {
            _bmp = bmp;
            _location = location;
            _rotation = rotation;
        }

        #region Public Properties

        public Bitmap bmp { get { return _bmp; } }
        public Point Location { get { return _location; } }
        public int Rotation { get { return _rotation; } }

        #endregion
    }
}
