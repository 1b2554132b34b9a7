/*
 * Holds DisplayAsMandatory and PicturePath on top of the base manager and raises PropertyChanged
 * only when a setter actually changes a value. Both properties and CapturePhoto throw
 * ObjectDisposedException once the manager is disposed. CapturePhoto is a virtual hook that does
 * nothing here, and OnValueChanged is widened to internal so controls in this assembly can report
 * that the picture file was rewritten.
 */
using System;
using System.ComponentModel;

namespace Torvozo.PresentationLayer
{
    public class PictureControlManager : BaseControlManager, IPictureControlManager
    {
        public PictureControlManager()
            : this(null, null, false, false, null, false, null)
        { }

        /// <summary>
        /// Values are assigned through the setters, so a true displayAsMandatory or a non-null
        /// picturePath raises PropertyChanged during construction.
        /// </summary>
        public PictureControlManager(string text, object value, bool allowUpdate, bool useTouchScreenExtension, string sourceId, bool displayAsMandatory, string picturePath)
            : base(text, value, allowUpdate, useTouchScreenExtension, sourceId)
        {
            DisplayAsMandatory = displayAsMandatory;
            PicturePath = picturePath;
        }

        #region Additional properties

        private bool _displayAsMandatory;

        private string _picturePath;

        #endregion

        #region IPictureControlManager

        public virtual bool DisplayAsMandatory
        {
            get
            {
                if (Disposed == true)
                    throw new ObjectDisposedException(GetType().Name);

                return _displayAsMandatory;
            }

            set
            {
                if (Disposed == true)
                    throw new ObjectDisposedException(GetType().Name);

                // Comparing first means assigning the current value raises no event.
                if (DisplayAsMandatory != value)
                {
                    _displayAsMandatory = value;

                    OnPropertyChanged(new PropertyChangedEventArgs("DisplayAsMandatory"));
                }
            }
        }

        public virtual string PicturePath
        {
            get
            {
                if (Disposed == true)
                    throw new ObjectDisposedException(GetType().Name);

                return _picturePath;
            }

            set
            {
                if (Disposed == true)
                    throw new ObjectDisposedException(GetType().Name);

                if (PicturePath != value)
                {
                    _picturePath = value;

                    OnPropertyChanged(new PropertyChangedEventArgs("PicturePath"));
                }
            }
        }

        public virtual void CapturePhoto()
        {
            if (Disposed == true)
                throw new ObjectDisposedException(GetType().Name);

            // This is normally not done by this class
        }

        #endregion 

        #region Dispose

        /// <summary>
        /// Once set to true it never resets, so every guarded member throws from then on; repeated
        /// Dispose calls still reach base.Dispose.
        /// </summary>
        private bool Disposed { get; set; }

        protected override void Dispose(bool disposing)
        {
            if (Disposed == false)
            {
                Disposed = true;
            }

            base.Dispose(disposing);
        }

        #endregion

        /// <summary>
        /// Exposes the base notification to ControlPicture, which calls it after overwriting the
        /// picture file on a drop.
        /// </summary>
        internal void OnValueChanged(ValueChangedEventArgs e)
        {
            base.OnValueChanged(e);
        }
    }
}
