/*
 * Manages a masked string field. It adds a read-only Format to the string data manager, set once
 * through the constructor, and passes the other settings on to the base. Format throws after
 * disposal, which is tracked by a private flag set in Dispose.
 */
using System;

namespace Torvozo.PresentationLayer
{
    #region (class) FormatedStringDataControlManager

    public class FormatedStringDataControlManager : StringDataControlManager, IFormatedStringDataControlManager
    {
        #region constructor

        public FormatedStringDataControlManager()
            : this(string.Empty)
        {
        }

        public FormatedStringDataControlManager(string name)
            : this(name, null)
        {
        }

        /// <summary>
        /// Defaults: not modified, no touch-screen extension, empty format and MaxLength 0.
        /// </summary>
        public FormatedStringDataControlManager(string name, object value)
            : this(name, value, false, false, String.Empty, 0)
        {
        }

        public FormatedStringDataControlManager(string name, object value, bool modified, bool useTouchScreenExtension, string format, int maxLength)
            : base(name, value, modified, useTouchScreenExtension, maxLength)
        {
            _format = format;
        }

        #endregion

        #region properties

        /// <summary>
        /// There is no setter, so a bound control only ever sees the format given at construction;
        /// with an empty format the control uses MaxLength instead.
        /// </summary>
        public virtual string Format
        {
            get
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);

                return _format;
            }
        }

        #endregion

        #region private
        #region fields

        private string _format;
        #endregion
        #endregion

        #region protected
        #region properties

        /// <summary>
        /// Only members of this class read this flag.
        /// </summary>
        private bool Disposed
        {
            get;
            set;
        }
        #endregion

        #region methods

        /// <summary>
        /// Marks the instance disposed so Format throws afterwards, then calls base disposal.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Repeated calls do nothing, so base disposal runs at most once through this override.
            if (!Disposed)
            {
                Disposed = true;
                base.Dispose(disposing);
            }
        }
        #endregion
        #endregion
    }
    #endregion
}
