/*
 * Extends DataControlManager with a fixed date range and a DateTimeType, which the date controls
 * read to set picker visibility and bounds. All three are set only by the constructor and have no
 * setters, so they never raise PropertyChanged. Shorter constructors default to the full DateTime
 * range and DateTimeType.DateTime.
 */
using System;


namespace Torvozo.PresentationLayer
{
	/// <summary>
	/// DateTimeDataControlManager
	/// generic date and time Manager
	/// </summary>
	public class DateTimeDataControlManager : DataControlManager, IDateTimeDataControlManager
	{
        #region fields

        DateTimeTypeEnum _dateTimeType;

        #endregion fields

        #region constructor

        public DateTimeDataControlManager()
            : this(string.Empty)
        {
        }

        public DateTimeDataControlManager(string name)
            : this(name, null)
        {
        }

        public DateTimeDataControlManager(string name, object value)
            : this(name, value, false, false, DateTime.MinValue, DateTime.MaxValue, DateTimeTypeEnum.DateTime)
        {
        }
        /// <summary>
        /// Every constructor chains to the full one, which overwrites these initial values.
        /// </summary>
        DateTime _minDateTime = DateTime.MinValue;
        DateTime _maxDateTime = DateTime.MaxValue;

        /// <summary>
        /// The range is stored as given. When minDateTime is after maxDateTime, ControlDateData
        /// leaves Value unclamped.
        /// </summary>
        public DateTimeDataControlManager(string name, object value, bool modified, bool useTouchScreenExtension, DateTime minDateTime, DateTime maxDateTime, DateTimeTypeEnum dateTimeType)
            : base(name, value, modified, useTouchScreenExtension)
        {
            _minDateTime = minDateTime;
            _maxDateTime = maxDateTime;
            _dateTimeType = dateTimeType;
        }
        #endregion constructor

        #region properties

        public virtual DateTimeTypeEnum DateTimeType
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _dateTimeType;
            }
        }

        public virtual DateTime MinDateTime
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _minDateTime;
            }
        }

        public virtual DateTime MaxDateTime
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _maxDateTime;
            }
        }

        #endregion properties

        #region IDisposable Membres

        /// <summary>
        /// This is separate from the private base flag. base.Dispose is also called, so after
        /// Dispose the inherited Name, Value and Modified follow the base disposal rules, and
        /// the properties declared here throw.
        /// </summary>
        private bool Disposed { get; set; }

        /// <summary>
        /// The guard runs base disposal only once, so repeated Dispose calls do nothing further.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (!Disposed)
            {
                Disposed = true;
                base.Dispose(disposing);
            }
        }

        #endregion
    }
}
