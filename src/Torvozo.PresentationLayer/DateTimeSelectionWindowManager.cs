/*
 * Holds the state of a date/time selection window: which kind of value is picked, the allowed
 * minimum and maximum, the selected value, a group box header and a "now instead of today" flag.
 * Each property setter throws once the object is disposed, ignores unchanged values and raises
 * PropertyChanged with the property's name so a bound form can update its controls. Changing
 * DateTimeType also swaps the localized title, definition text and window size. Localized strings
 * are found by a key made of the class name plus an enum member name.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using Torvozo.Internationalization;
using TorvoZo.Resources;

namespace Torvozo.PresentationLayer
{
  public class DateTimeSelectionWindowManager : TorvoZo.Windows.Forms.SecondaryWindowManager, IDateTimeSelectionWindowManager
  {
    /// <summary>
    /// Each member's ToString is appended to the prefix to form the lookup key, so renaming a
    /// member changes which text is found.
    /// </summary>
    private enum LocalizedTextEnum
    { DateAndTimeSelection, DateAndTimeSelectionDefinitionText, DateSelection, DateSelectionDefinitionText, TimeSelection, TimeSelectionDefinitionText }
    /// <summary>
    /// Evaluates to "DateTimeSelectionWindowManager_", so the DateSelection member looks up
    /// "DateTimeSelectionWindowManager_DateSelection".
    /// </summary>
    private static string _localizationPrefix = typeof(DateTimeSelectionWindowManager).Name + "_";

    /// <summary>
    /// Field initializers run before this body, so _defaultIcon and _defaultImage are already
    /// loaded here.
    /// </summary>
    public DateTimeSelectionWindowManager()
    {
      this.TitleIcon = _defaultIcon;
      // Title and size are set directly because _dateTimeType already starts at Date, so assigning
      // Date below never enters the setter's switch.
      TitleText = GetLocalizedText(LocalizedTextEnum.DateSelection);
      DefinitionImage = _defaultImage;
      DefinitionText = GetLocalizedText(LocalizedTextEnum.DateSelectionDefinitionText);

      DateTimeType = DateTimeTypeEnum.Date;
      Size = PresentationLayerHelper.cDateSelectionWindowSize;
    }

    /// <summary>
    /// the GetLocalizedText(LocalizedTextEnum) method returns the localized string for the given key
    /// </summary> 
    private static string GetLocalizedText(LocalizedTextEnum localizedText)
    {
      // An empty default means a missing text shows as an empty string.
      return GetLocalizedText(localizedText, string.Empty);
    } // GetLocalizedText()


    /// <summary>
    /// the GetLocalizedText(LocalizedTextEnum, string) method returns the localized string for the given key
    /// </summary>
    private static string GetLocalizedText(LocalizedTextEnum localizedText, string defaultValue)
    {
      string key = _localizationPrefix + localizedText.ToString();
      string ret;
      try
      {
        // The culture argument is passed as null, so no explicit culture is requested.
        ret = LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, key, default(LocalizedCultureEnum?), defaultValue);
      }
      catch (ObjectDisposedException)
      {
        // If the localization source throws ObjectDisposedException, the default is returned
        // instead of the exception propagating.
        ret = defaultValue;
      } // try - catch

      return (ret);
    } // GetLocalizedText()




    /// <summary>
    /// Loaded once per instance and owned by it; both are released in Dispose.
    /// </summary>
    private Icon _defaultIcon = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Date");
    private Image _defaultImage = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Date", 32, 32);
    private DateTimeTypeEnum _dateTimeType = DateTimeTypeEnum.Date;
    private bool _useNowInsteadOfToday = true;
    private string _groupBoxHeader = String.Empty;
    private DateTime _minDate = DateTime.MinValue;
    private DateTime _maxDate = DateTime.MaxValue;
    /// <summary>
    /// Starts at the moment the manager is constructed, not the moment the window is shown.
    /// </summary>
    private DateTime _selectedDateTime = DateTime.Now;


    public virtual DateTimeTypeEnum DateTimeType
    {
      get
      {
        if (Disposed)
        {
          throw (new ObjectDisposedException(GetType().Name));
        }//if
        return (_dateTimeType);
      }
      set
      {
        if (Disposed)
        {
          throw (new ObjectDisposedException(GetType().Name));
        }//if

        // The comparison goes through the getter, which re-checks disposal; an equal value raises
        // no event and leaves title and size alone.
        if (DateTimeType != value)
        {
          _dateTimeType = value;
          // The event is raised before the title, definition and size change, so a handler that
          // reads them at that point sees the previous texts.
          OnPropertyChanged(new PropertyChangedEventArgs("DateTimeType"));

          switch (DateTimeType)
          {
            case DateTimeTypeEnum.DateTime:
              TitleText = GetLocalizedText(LocalizedTextEnum.DateAndTimeSelection);
              DefinitionText = GetLocalizedText(LocalizedTextEnum.DateAndTimeSelectionDefinitionText);
              Size = PresentationLayerHelper.cDateTimeSelectionWindowSize;
              break;

            case DateTimeTypeEnum.Date:
            case DateTimeTypeEnum.DateUsingNowInsteadOfToday:
              TitleText = GetLocalizedText(LocalizedTextEnum.DateSelection);
              DefinitionText = GetLocalizedText(LocalizedTextEnum.DateSelectionDefinitionText);
              Size = PresentationLayerHelper.cDateSelectionWindowSize;
              break;

            case DateTimeTypeEnum.Time:
              TitleText = GetLocalizedText(LocalizedTextEnum.TimeSelection);
              DefinitionText = GetLocalizedText(LocalizedTextEnum.TimeSelectionDefinitionText);
              Size = PresentationLayerHelper.cDateTimeSelectionWindowSize;
              break;

            // Other values, such as the constrained date-only types the form handles, keep the
            // title, definition and size already set.
            default:
              break;
          } // switch
        } // if
      }
    } // DateTimeType{}


    public virtual bool UseNowInsteadOfToday
    {
      get
      {
        if (Disposed)
        {
          throw (new ObjectDisposedException(GetType().Name));
        }//if
        return (_useNowInsteadOfToday);
      }
      set
      {
        if (Disposed)
        {
          throw (new ObjectDisposedException(GetType().Name));
        }//if

        if (UseNowInsteadOfToday != value)
        {
          _useNowInsteadOfToday = value;
          OnPropertyChanged(new PropertyChangedEventArgs("UseNowInsteadOfToday"));
        } // if
      }
    } // UseNowInsteadOfToday{}


    public virtual string GroupBoxHeader
    {
      get
      {
        if (Disposed)
        {
          throw (new ObjectDisposedException(GetType().Name));
        }//if
        return (_groupBoxHeader);
      }
      set
      {
        if (Disposed)
        {
          throw (new ObjectDisposedException(GetType().Name));
        }//if

        if (GroupBoxHeader != value)
        {
          _groupBoxHeader = value;
          OnPropertyChanged(new PropertyChangedEventArgs("GroupBoxHeader"));
        } // if
      }
    } // GroupBoxHeader{}


    /// <summary>
    /// The minimum and maximum are stored independently; the form reconciles the pair when it
    /// applies them to its controls.
    /// </summary>
    public virtual DateTime MinDateTime
    {
      get
      {
        if (Disposed)
        {
          throw (new ObjectDisposedException(GetType().Name));
        }//if
        return (_minDate);
      }
      set
      {
        if (Disposed)
        {
          throw (new ObjectDisposedException(GetType().Name));
        }//if

        if (MinDateTime != value)
        {
          _minDate = value;
          OnPropertyChanged(new PropertyChangedEventArgs("MinDateTime"));
        } // if
      }
    } // MinDateTime{}


    public virtual DateTime MaxDateTime
    {
      get
      {
        if (Disposed)
        {
          throw (new ObjectDisposedException(GetType().Name));
        }//if
        return (_maxDate);
      }
      set
      {
        if (Disposed)
        {
          throw (new ObjectDisposedException(GetType().Name));
        }//if

        if (MaxDateTime != value)
        {
          _maxDate = value;
          OnPropertyChanged(new PropertyChangedEventArgs("MaxDateTime"));
        } // if
      }
    } // MaxDateTime{}


    public virtual DateTime SelectedDateTime
    {
      get
      {
        if (Disposed)
        {
          throw (new ObjectDisposedException(GetType().Name));
        }//if
        return (_selectedDateTime);
      }
      set
      {
        if (Disposed)
        {
          throw (new ObjectDisposedException(GetType().Name));
        }//if

        if (SelectedDateTime != value)
        {
          _selectedDateTime = value;
          OnPropertyChanged(new PropertyChangedEventArgs("SelectedDateTime"));
        } // if
      }
    } // SelectedDateTime{}



    protected override void Dispose(bool disposing)
    {
      // Resources are released only on the first call and only from Dispose, not from a finalizer.
      if (!Disposed)
      {
        if (disposing)
        {
          _defaultIcon.Dispose();
          _defaultImage.Dispose();
        }//if
      }//if

      // The base class is always called, so its own cleanup and Disposed flag are handled there.
      base.Dispose(disposing);
    }




  } // class
} // namespace
