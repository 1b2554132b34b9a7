/*
 * Extends DataControlManager with an allow-null-item flag that is fixed at construction and an
 * overridable hook for choosing a new value. ControlObjectPadData reads the flag into
 * WithNullObject and calls the hook from its browse button. The shorter constructors fill in an
 * empty name, a null value and false for modified, touch-screen use and null items. After
 * disposal, both members throw ObjectDisposedException.
 */
using System;

namespace Torvozo.PresentationLayer
{
    public class ObjectPadDataControlManager : DataControlManager, IObjectPadDataControlManager
    {
        private readonly bool _allowNullItem;

        #region Constructors

        public ObjectPadDataControlManager()
            : this(string.Empty)
        {
        }
        public ObjectPadDataControlManager(string name)
            : this(name, null)
        {
        }
        public ObjectPadDataControlManager(string name, object value)
            : this(name, value, false, false, false)
        {
        }
        public ObjectPadDataControlManager(string name, object value, bool modified, bool useTouchScreenExtension, bool allowNullItem)
            : base(name, value, modified, useTouchScreenExtension)
        {
            // The field is readonly, so AllowNullItem never changes and raises no change notice.
            _allowNullItem = allowNullItem;
        }

        #endregion

        #region IObjectPadDataControlManager members

        public virtual bool AllowNullItem
        {
            get
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);
                return _allowNullItem;
            }
        }

        /// <summary>
        /// Does nothing beyond the disposal check; subclasses override it to let the user pick a
        /// value.
        /// </summary>
        public virtual void SelectNewValue()
        {
            if (Disposed) throw new ObjectDisposedException(GetType().Name);
        }

        #endregion

        #region Dispose

        private bool Disposed { get; set; }

        /// <summary>
        /// Sets the flag and disposes the base manager. After that, AllowNullItem and SelectNewValue throw
        /// ObjectDisposedException.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // The guard lets repeated Dispose calls reach base.Dispose only once.
            if (!Disposed)
            {
                Disposed = true;
                base.Dispose(disposing);
            }
        }

        #endregion
    }
}
