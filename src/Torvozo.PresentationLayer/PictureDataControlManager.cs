/*
 * Extends the data control manager with a read-only PicturePath. ControlPictureData combines this
 * folder with the string Value to locate its picture file.
 */
using System;

namespace Torvozo.PresentationLayer
{
    public class PictureDataControlManager : DataControlManager, IPictureDataControlManager
    {
        // Private members

        private string _picturePath;

        // Constructor

        public PictureDataControlManager() : this(string.Empty) {}
        public PictureDataControlManager(string name) : this(name, null) {}
        /// <summary>
        /// The shorter constructors default to not modified, no touch-screen extension and an empty
        /// picture path. With an empty path, Path.Combine returns the file name unchanged, so the
        /// file resolves against the current directory.
        /// </summary>
        public PictureDataControlManager(string name, object value) : this(name, value, false, false, string.Empty) {}

        public PictureDataControlManager(string name, object value, bool modified,
                                         bool useTouchScreenExtension, string picturePath) :
            base(name, value, modified, useTouchScreenExtension)
        {
            this._picturePath = picturePath;
        }

        #region Public Properties

        public virtual string PicturePath
        {
            get
            {
                if (this.Disposed)
                {
                    throw new System.ObjectDisposedException(this.GetType().Name);
                }
                return this._picturePath;
            }
        }
        #endregion

        #region Dispose

        private bool Disposed { get; set; }

        /// <summary>
        /// Marks the instance disposed so later PicturePath reads throw, then calls base disposal.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // The guard makes repeated Dispose calls reach the base disposal only once.
            if (!this.Disposed)
            {
                this.Disposed = true;
                base.Dispose(disposing);
            }
        }
        #endregion
    }
}
