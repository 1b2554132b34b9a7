/*
 * Holds the settings a date/time capture control reads: the allowed range, whether a date, a time
 * or both are entered, and whether a value is required. These sit on top of the text, value and
 * update state handled by BaseControlManager. Each setter raises PropertyChanged with the
 * property's name only when the value actually changes. Each accessor of these four properties
 * throws ObjectDisposedException once Dispose has run. Values are stored exactly as given, with no
 * range check here.
 */
using System;
using System.ComponentModel;

using Torvozo.Helpers;

namespace Torvozo.PresentationLayer
{
  public class DateTimeSmallControlManager : BaseControlManager, IDateTimeSmallControlManager
  {
    private DateTime _minDateTime = DateTime.MinValue;
    private DateTime _maxDateTime = DateTime.MaxValue;
    private DateTypeEnum _dateType = DateTypeEnum.Date;
    private bool _isMandatory = false;

    /// <summary>
    /// The defaults match the field initializers, so for these four properties the parameterless
    /// constructor raises no change notifications.
    /// </summary>
    public DateTimeSmallControlManager()
      : this(null, null, false, false, null, DateTime.MinValue, DateTime.MaxValue, DateTypeEnum.Date, false)
    {
    }

    public DateTimeSmallControlManager(string text, object value, bool allowUpdate, bool useTouchScreenExtension, string sourceId, DateTime minDateTime, DateTime maxDateTime, DateTypeEnum dateType, bool isMandatory)
      : base(text, value, allowUpdate, useTouchScreenExtension, sourceId)
    {
      // These are assigned through the setters, so non-default arguments raise PropertyChanged
      // during construction.
      this.MinDateTime = minDateTime;
      this.MaxDateTime = maxDateTime;
      this.DateType = dateType;
      this.IsMandatory = isMandatory;
    }

    public virtual DateTime MinDateTime
    {
      get
      {
        if (this.Disposed)
        {
          throw new ObjectDisposedException(this.GetType().Name);
        }

        return _minDateTime;
      }
      set
      {
        if (this.Disposed)
        {
          throw new ObjectDisposedException(this.GetType().Name);
        }

        // Skipping equal assignments keeps listeners from refreshing when nothing has changed.
        if (this.MinDateTime != value)
        {
          _minDateTime = value;

          this.OnPropertyChanged(new PropertyChangedEventArgs("MinDateTime"));
        }
      }
    }

    public virtual DateTime MaxDateTime
    {
      get
      {
        if (this.Disposed)
        {
          throw new ObjectDisposedException(this.GetType().Name);
        }

        return _maxDateTime;
      }
      set
      {
        if (this.Disposed)
        {
          throw new ObjectDisposedException(this.GetType().Name);
        }

        if (this.MaxDateTime != value)
        {
          _maxDateTime = value;

          this.OnPropertyChanged(new PropertyChangedEventArgs("MaxDateTime"));
        }
      }
    }

    public virtual DateTypeEnum DateType
    {
      get
      {
        if (this.Disposed)
        {
          throw new ObjectDisposedException(this.GetType().Name);
        }

        return _dateType;
      }
      set
      {
        if (this.Disposed)
        {
          throw new ObjectDisposedException(this.GetType().Name);
        }

        if (this.DateType != value)
        {
          _dateType = value;

          this.OnPropertyChanged(new PropertyChangedEventArgs("DateType"));
        }
      }
    }

    public virtual bool IsMandatory
    {
      get
      {
        if (this.Disposed)
        {
          throw new ObjectDisposedException(this.GetType().Name);
        }

        return _isMandatory;
      }
      set
      {
        if (this.Disposed)
        {
          throw new ObjectDisposedException(this.GetType().Name);
        }

        if (this.IsMandatory != value)
        {
          _isMandatory = value;

          this.OnPropertyChanged(new PropertyChangedEventArgs("IsMandatory"));
        }
      }
    }

    /// <summary>
    /// Set by Dispose and checked by every accessor of this class's four properties.
    /// </summary>
    private bool Disposed
    {
      get;
      set;
    }

    protected override void Dispose(bool disposing)
    {
      // Repeated Dispose calls leave the flag set and still call the base Dispose.
      if (!this.Disposed)
      {
        this.Disposed = true;
      }

      base.Dispose(disposing);
    }
  }
}
