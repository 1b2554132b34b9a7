namespace Torvozo.CashDeskPresentationLayer
{
    using System;
    using System.ComponentModel;
    using TorvoZo.Resources.CashDeskServices;
    using TorvoZo.Windows.Forms;
    using System.Windows.Forms;

    /// <summary>
    /// Manages PreferencesWindow.
    /// </summary>
    public interface IPreferencesWindowManager
        : ISecondaryWindowManager, IWindowManager, INotifyPropertyChanged, IDisposable
    {
        #region Public Properties

        /// <summary>
        /// Gets or sets the frequency to check the on line status.
        /// </summary>
        int CheckOnLineStatusInMinutes
        {
            // Counted in minutes, and the only field with its own validity value,
            // CheckOnLineStatusInMinutesIsNotValid.
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the deadline before production.
        /// </summary>
        int DeadlineBeforeProductionInMinutes
        {
            // Also in minutes, but PreferencesValidityEnum has no value for it, so
            // IsPreferencesValid reports nothing about it.
            get;
            set;
        }

        /// <summary>
        /// Gets or sets whether the dynamic pricing is permitted.
        /// </summary>
        bool IsDynamicPricing
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets a value that identifies the control which should get the flocus.
        /// </summary>
        Controls4PreferencesWindowEnum FocusedControl
        {
            // Lets the manager move focus to the control behind a validity failure.
            get;
            set;
        }

        #endregion

        #region Public Functions

        /// <summary>
        /// Gets the preferences validity.
        /// </summary>
        /// <returns></returns>
        PreferencesValidityEnum IsPreferencesValid();

        #endregion

    }

    /// <summary>
    /// Describes the Preferences validity.
    /// </summary>
    public enum PreferencesValidityEnum
    {
        /// <summary>
        /// All is Ok.
        /// </summary>
        AllIsOK,
        /// <summary>
        /// CheckOnLineStatusInMinutes validity.
        /// </summary>
        CheckOnLineStatusInMinutesIsNotValid,
        InvalidValues,
        Valid,
    }
}
