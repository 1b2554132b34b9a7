/*
 * Holds the preferences dialog's state: minutes between on-line status checks, deadline before
 * production in minutes, the dynamic-pricing flag and the control to focus. Each setter raises
 * PropertyChanged with the property's name only when the value differs, which ends the round trip
 * with the form. Every member throws ObjectDisposedException once Disposed is set.
 * IsPreferencesValid returns AllIsOK here; it and the properties are virtual for derived managers.
 */
using System;

using Torvozo.PresentationLayer;
using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskPresentationLayer
{
  /// <summary>
  /// Notes: Locale: Extern
  /// </summary>
  public class PreferencesWindowManager : SecondaryWindowManager, IPreferencesWindowManager
  {
    #region private variables

    private int _deadlineBeforeProductionInMinutes;
    private bool _isDynamicPricing;
    private Controls4PreferencesWindowEnum _focusedControl;
    /// <summary>
    /// The check interval starts at 1 minute; the other fields start at their type defaults.
    /// </summary>
    private int _checkOnLineStatusInMinutes = 1;

    #endregion

    #region private constructors

    #endregion

    #region constructors / destructor

    public PreferencesWindowManager()
    {
      // Uses the shared big secondary-window size.
      Size = PresentationLayerHelper.cSecondaryWindowBigSize;
    }

    #endregion

    #region public properties

    public virtual int CheckOnLineStatusInMinutes
    {
      get
      {
        if (Disposed)
        {
          throw new ObjectDisposedException(GetType().Name);
        }

        return _checkOnLineStatusInMinutes;
      }
      set
      {
        if (Disposed)
        {
          throw new ObjectDisposedException(GetType().Name);
        }

        // Compares through the getter, which repeats the disposed check; setting 5 when already 5
        // raises nothing.
        if (CheckOnLineStatusInMinutes != value)
        {
          _checkOnLineStatusInMinutes = value;
          // This name string must match what FormPreferences.Manager_PropertyChanged compares.
          OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("CheckOnLineStatusInMinutes"));
        }
      }
    }

    public virtual int DeadlineBeforeProductionInMinutes
    {
      get
      {
        if (Disposed)
        {
          throw new ObjectDisposedException(GetType().Name);
        }
        return _deadlineBeforeProductionInMinutes;
      }
      set
      {
        if (Disposed)
        {
          throw new ObjectDisposedException(GetType().Name);
        }

        // Equal values raise no event, so a form writing back the value it just received stops
        // here.
        if (DeadlineBeforeProductionInMinutes != value)
        {
          _deadlineBeforeProductionInMinutes = value;
          OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("DeadlineBeforeProductionInMinutes"));
        }
      }
    }

    public virtual bool IsDynamicPricing
    {
      get
      {
        if (Disposed)
        {
          throw new ObjectDisposedException(GetType().Name);
        }
        return _isDynamicPricing;
      }
      set
      {
        if (Disposed)
        {
          throw new ObjectDisposedException(GetType().Name);
        }

        if (IsDynamicPricing != value)
        {
          _isDynamicPricing = value;
          OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("IsDynamicPricing"));
        }
      }
    }

    public virtual Controls4PreferencesWindowEnum FocusedControl
    {
      get
      {
        if (Disposed)
        {
          throw new ObjectDisposedException(GetType().Name);
        }
        return _focusedControl;
      }
      set
      {
        if (Disposed)
        {
          throw new ObjectDisposedException(GetType().Name);
        }

        // Because equal values raise nothing, the form clears this to None before requesting a
        // control again.
        if (FocusedControl != value)
        {
          _focusedControl = value;
          OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("FocusedControl"));
        }
      }
    }

    #endregion

    #region protected methods

    #endregion

    #region private methods

    #endregion

    #region public methods

    /// <summary>
    /// A derived manager can return other results, which the form uses to cancel closing.
    /// </summary>
    public virtual PreferencesValidityEnum IsPreferencesValid()
    {
      if (Disposed)
      {
        throw new ObjectDisposedException(GetType().Name);
      }

      return PreferencesValidityEnum.AllIsOK;
    }

    #endregion
  }
}
